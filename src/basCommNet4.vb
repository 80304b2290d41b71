''' <summary>
''' Two helpers: a wait that keeps processing the Windows Forms message queue, and a URL
''' percent-decoder that falls back to its input.
''' </summary>
Module basCommNet4

    ''' <summary>
    ''' sleep メソッドに加え、アプリケーションのメッセージキューを全て処理する
    ''' </summary>
    Public Sub pSleepDoEvents(ByVal mSec As Long)

        Dim mStart As Long
        ' Waits in 10 ms slices, rounding up: mSec=25 runs 0,10,20, about 30 ms; mSec<=0 never
        ' waits.
        For mStart = 0 To mSec - 1L Step 10L
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        Next

    End Sub
    ''' <summary>
    ''' 文字コードパーセント(%xx)→文字コード
    ''' </summary>
    Public Function pURLDecode(ByVal strIn As String) As String

        ' If decoding throws, the input is returned unchanged.
        pURLDecode = strIn

        Try
            pURLDecode = System.Net.WebUtility.UrlDecode(strIn)

        Catch ex As System.Exception

        End Try

    End Function

End Module
