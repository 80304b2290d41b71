''' <summary>
''' A small SMTP listener on 127.0.0.1 for the notification tests: it takes each mail and keeps its
''' sender, recipients and message text (headers and body as sent).
''' </summary>
Friend Class SmtpListener
    Implements IDisposable

    ''' <summary>
    ''' Port 0 lets the system choose a free port, which pPort reads back once the listener has
    ''' started.
    ''' </summary>
    Private ReadOnly mListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
    ''' <summary>
    ''' A concurrent queue, because the listener thread adds mails while the test thread reads them.
    ''' </summary>
    Public ReadOnly pMails As New Concurrent.ConcurrentQueue(Of String)

    Public Sub New()
        mListener.Start()
        ' A background thread, so that it never keeps the test process alive.
        Dim objThread As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        objThread.Start()
    End Sub

    Public ReadOnly Property pPort As Integer
        Get
            Return CType(mListener.LocalEndpoint, Net.IPEndPoint).Port
        End Get
    End Property

    Private Sub Serve()
        Try
            Do
                ' Clients are served one at a time: the next is accepted only after the previous
                ' one sends QUIT or closes.
                Using objClient = mListener.AcceptTcpClient(), objStream = objClient.GetStream(),
                      objReader As New IO.StreamReader(objStream, Text.Encoding.ASCII),
                      objWriter As New IO.StreamWriter(objStream, Text.Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                    Dim strMail As New Text.StringBuilder
                    objWriter.WriteLine("220 localhost")
                    Do
                        Dim strLine As String = objReader.ReadLine()
                        If strLine Is Nothing Then Exit Do
                        Dim strCommand As String = strLine.ToUpperInvariant
                        If strCommand.StartsWith("DATA") Then
                            objWriter.WriteLine("354 go on")
                            strLine = objReader.ReadLine()
                            ' The message text runs until a line holding only ".", and the lines
                            ' are kept as they are.
                            Do While strLine IsNot Nothing AndAlso strLine <> "."
                                strMail.AppendLine(strLine)
                                strLine = objReader.ReadLine()
                            Loop
                            ' Each mail holds the MAIL FROM and RCPT TO lines first, then the
                            ' message text.
                            pMails.Enqueue(strMail.ToString)
                            objWriter.WriteLine("250 ok")
                        ElseIf strCommand.StartsWith("QUIT") Then
                            ' Only this connection ends, and the outer loop waits for the next
                            ' client.
                            objWriter.WriteLine("221 bye")
                            Exit Do
                        Else
                            ' Only sender and recipient lines are kept; every other command just
                            ' gets "250 ok".
                            If strCommand.StartsWith("MAIL FROM") OrElse strCommand.StartsWith("RCPT TO") Then strMail.AppendLine(strLine)
                            objWriter.WriteLine("250 ok")
                        End If
                    Loop
                End Using
            Loop
        Catch ex As Exception
            ' Stopped by Dispose.
        End Try
    End Sub

    ''' <summary>
    ''' The text of a mail after its headers, decoded where it came in base64.
    ''' </summary>
    Public Shared Function pBody(ByVal strMail As String) As String
        ' The headers end at the first empty line, so the recorded MAIL FROM and RCPT TO lines
        ' count as part of them.
        Dim intBody As Integer = strMail.IndexOf(vbLf & vbLf)
        Dim strBody As String = strMail.Substring(intBody + 2)
        If strMail.Substring(0, intBody).Contains("Content-Transfer-Encoding: base64") Then
            ' Line breaks are removed before decoding, since base64 text comes split over lines,
            ' and the bytes are read as UTF-8.
            strBody = Text.Encoding.UTF8.GetString(Convert.FromBase64String(strBody.Replace(vbLf, "")))
        End If
        Return strBody
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mListener.Stop()
    End Sub

End Class
