' Shows Windows Forms dialogs for picking a file or a folder, returning the chosen path or an
' empty string when the user cancels. It also creates, deletes and checks a shortcut to the
' running executable in the user's SendTo folder. All three SendTo functions build the same link
' path: the SendTo folder, then pGetApp2RouteExecuteName(), then the optional suffix, then ".lnk".
' A suffix used when creating a link must therefore also be passed when checking or deleting it,
' or a different file is addressed. Creation goes through the WScript.Shell COM object, while
' deletion and checking use System.IO.File.
Option Explicit On
Imports valsaLio.basComm

Module basFileForm
    Private mRetVal As basComm.eRetCode = eRetCode.failed

    '
    '  機能      : ファイル選択処理
    '  返り値    : file path string
    '  機能説明  : ファイル選択のダイアログを表示し、選択結果を返す
    '  引数説明  :
    '              [in]strFileDefault ：初期表示のパス
    '              [in]strFileExtend  ：拡張子
    '              [in]strFolder      ：初期フォルダパス
    '  備考      :
    '
    Public Function pOpenFileDialog(Optional ByVal strFileDefault As String = "", Optional ByVal strFileExtend As String = "", Optional ByVal strFolder As String = "") As String
        Dim objFileDlg As New System.Windows.Forms.OpenFileDialog()
        Dim strExtend As String = ""            '   OpenFileDialogのfilterに登録する拡張子
        ' Splits the extension list on commas, so "txt,csv" becomes {"txt","csv"}; spaces are
        ' kept, so "txt, csv" would give a second entry of " csv". An empty input still yields a
        ' one-element array, but that case is caught by the strFileExtend = "" branch before ary
        ' is read.
        Dim ary() As String = strFileExtend.Split(CChar(","))
        Dim idx As Integer = 0
        ' Stays empty unless the dialog ends with OK, so callers treat "" as cancelled.
        pOpenFileDialog = "" ' null入力ならnull

        ' はじめのファイル名を指定する
        ' はじめに「ファイル名」で表示される文字列を指定する
        If pIn2String(strFileDefault, False, "", False) = "" Then '指定が無ければ
        Else
            ' FileName is set only when pIn2String returns a non-empty value; otherwise the empty
            ' Then branch leaves the dialog's own default.
            objFileDlg.FileName = strFileDefault
        End If

        ' はじめに表示されるフォルダを指定する
        ' 指定しない（strFolderに""を指定する）場合は、デスクトップにする.
        If strFolder.Length = 0 Then
            objFileDlg.InitialDirectory = pGetPath2DeskTop()
        Else
            objFileDlg.InitialDirectory = strFolder
        End If

        ' [ファイルの種類]に表示される選択肢を指定する
        If strFileExtend = "" Then
            objFileDlg.Filter = "すべてのファイル(*.*)|*.*"
        Else
            If ary.Length = 1 Then
                ' With a single extension such as "txt", the filter becomes "指定の拡張子(*.txt)|*.txt":
                ' the display text, a pipe, then the match pattern.
                objFileDlg.Filter = "指定の拡張子(*." & strFileExtend & ")|*." & strFileExtend
            Else
                ' Joins the patterns with semicolons, so "txt,csv" builds "*.txt;*.csv". This
                ' forms one filter entry that matches both extensions, not one entry per
                ' extension.
                For idx = 0 To ary.Length - 1
                    If (idx = 0) Then
                        strExtend = "*." & ary(idx)
                    Else
                        strExtend = strExtend & ";*." & ary(idx)
                    End If
                Next
                ' FilterIndex is 1-based, so setting it to 1 below selects this single combined
                ' entry.
                objFileDlg.Filter = "指定の拡張子(" & strExtend & ")|" & strExtend
            End If
        End If

        ' [ファイルの種類]ではじめに選択されるものを指定する
        objFileDlg.FilterIndex = 1

        ' デフォルトメッセージ文字列
        objFileDlg.Title = "ファイルを選択してください"

        ' ダイアログボックスを閉じる前に
        ' カレントディレクトリを復元するための設定
        objFileDlg.RestoreDirectory = True

        ' 存在するファイルのみ選択可とする
        objFileDlg.CheckFileExists = True

        ' 存在するパスを指定しないとエラーを発生させる
        objFileDlg.CheckPathExists = True

        '小ダイアログを表示する
        If objFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' FileName holds the full path of the chosen file, which CheckFileExists has already
            ' required to exist.
            pOpenFileDialog = objFileDlg.FileName
        End If
        objFileDlg.Dispose()
    End Function


    '
    '  機能      : フォルダ選択処理
    '  返り値    : folder path string
    '  機能説明  : フォルダ選択のダイアログを表示し、選択結果を返す
    '  引数説明  : 
    '           [in]strTitle　　：案内文字列
    '           [in]strDefPath　：初期パス
    '           [in]bolNewFolder：true  →　新規フォルダを作成出来る （In:既定値=False)
    '                             false →　新規フォルダを作成出来ない 
    '  備考      :
    '
    Public Function pOpenFolderDialog(Optional ByVal strTitle As String = "フォルダを選択して下さい.", Optional ByVal strDefPath As String = "" _
                                              , Optional ByVal bolNewFolder As Boolean = False) As String
        Dim objFolderDlg As New System.Windows.Forms.FolderBrowserDialog()

        ' Stays empty unless the dialog ends with OK, matching the empty-on-cancel rule of
        ' pOpenFileDialog.
        pOpenFolderDialog = "" ' null入力ならnull
        objFolderDlg.Description = strTitle

        ' 初期表示フォルダの設定
        If strDefPath = "" Then
            strDefPath = ""
        End If
        ' An empty SelectedPath leaves the dialog at its default starting location; a non-empty
        ' path is preselected when it opens.
        objFolderDlg.SelectedPath = strDefPath

        ' Microsoft Windows フォルダ ダイアログ ボックスで
        ' [新しいフォルダの作成]ボタンを表示する
        objFolderDlg.ShowNewFolderButton = bolNewFolder

        ' ダイアログ表示
        If objFolderDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            pOpenFolderDialog = objFolderDlg.SelectedPath
        End If

        objFolderDlg.Dispose()
    End Function

    '
    '  機能      : ユーザーの「送る」に表示するSendtoファイルの作成処理
    '  返り値    : valsaLio.basComm.eRetCode
    '  機能説明  : 
    '                  .exeファイルに対するショートカットファイルを作成する.
    '                  
    '  引数説明  : 
    '             [in]strLinkAdd  :ショートカットの追加名.(In:既定値="")
    '                              ""→追記なし(デフォルトフォルダ＋追記なし）
    '             [in]strCommand  :ショートカットの実行コマンド.(コマンドライン引数を設定する） (In:既定値="")
    '                              
    '  備考      : 
    '
    Public Function pCreateApp2SendTo(Optional ByVal strLinkAdd As String = "", Optional ByVal strCommand As String = "") As eRetCode
        ' Starts as failed and becomes ok only after the shortcut has been saved, so any exception
        ' leaves failed.
        pCreateApp2SendTo = eRetCode.failed
        Dim strErr As String
        Dim strPathThisSendto As String
        Dim strExeThisApp As String
        Dim strLink As String

        strErr = ""
        ' デフォルトのSendToフォルダを取得する
        strPathThisSendto = System.Environment.GetFolderPath(System.Environment.SpecialFolder.SendTo)
        ' 実行しているアプリケーションのパスを取得する
        strExeThisApp = System.Windows.Forms.Application.ExecutablePath
        ' リンク（.lnkファイル）のパスを取得する
        strLink = pAdd_PathFile(strPathThisSendto, (pGetApp2RouteExecuteName() & ".lnk"))
        Dim hSendtoLink As IntPtr = 0&
        ' A non-empty suffix goes between the executable name and ".lnk", e.g. suffix "_x" gives
        ' "<name>_x.lnk", so several links to the same executable can exist side by side.
        If Not IsNull(strLinkAdd, True) Then
            strLink = pAdd_PathFile(strPathThisSendto, (pGetApp2RouteExecuteName() & strLinkAdd & ".lnk"))
        End If
        ' Any failure, from creating the COM object through Save, is caught here, shown to the
        ' user in a critical message box with the exception text, and leaves the return value at
        ' failed.
        Try
            'WScript.Shell オブジェクトを作成する
            With CreateObject("WScript.Shell")
                'ショートカットオブジェクトを作成する
                With .CreateShortcut(strLink)
                    '説明を設定する
                    .Description = pGetApp2RouteExecuteName()
                    '実際の実行ファイルのパスを設定する
                    .TargetPath = strExeThisApp
                    'コマンドライン引数
                    If Not IsNull(strCommand, True) Then
                        ' Arguments are stored in the shortcut and passed to the executable when
                        ' it is started through SendTo, ahead of the paths of the items sent.
                        .Arguments = strCommand
                    End If
                    'ファイルとして保存する
                    .Save()
                    ' Set only after Save returns; if the file already exists, CreateShortcut
                    ' loads it and Save overwrites it.
                    pCreateApp2SendTo = eRetCode.ok
                End With
            End With
        Catch exExcp As Exception
            strErr = "スタートアップ登録に失敗しました."
            strErr = strErr & vbNewLine & " " & exExcp.Message
            strErr = strErr & vbNewLine & "のエラーがありました."
            MsgBox(strErr, MsgBoxStyle.Critical, "確認")
        End Try
    End Function


    '
    '  機能      : ユーザーの「送る」に表示するSendtoファイルの削除処理
    '  返り値    : valsaLio.basComm.eRetCode
    '  機能説明  : 
    '                  .exeファイルに対するショートカットファイルを削除する.
    '                  
    '  引数説明  : 
    '             [in]strLinkAdd  :ショートカットの追加名.(In:既定値="") 
    '                              ""→追記なし
    '                              
    '  備考      : 
    '
    Public Function pDelApp2SendTo(Optional ByVal strLinkAdd As String = "") As eRetCode
        Dim strPathThisSendto As String
        Dim strLink As String

        ' デフォルトのSendToフォルダを取得する
        strPathThisSendto = System.Environment.GetFolderPath(System.Environment.SpecialFolder.SendTo)
        ' リンク（.lnkファイル）のパスを取得する
        strLink = pAdd_PathFile(strPathThisSendto, (pGetApp2RouteExecuteName() & ".lnk"))
        ' Uses the same suffix rule as pCreateApp2SendTo, so the same suffix must be passed to
        ' reach the link that was created.
        If Not IsNull(strLinkAdd, True) Then
            strLink = pAdd_PathFile(strPathThisSendto, (pGetApp2RouteExecuteName() & strLinkAdd & ".lnk"))
        End If

        ' valsaLioのショートカットが存在する場合
        If System.IO.File.Exists(strLink) = True Then
            Try
                ' ショートカットリンクを削除する
                System.IO.File.Delete(strLink)
                ' 削除完了時
                pDelApp2SendTo = eRetCode.ok
            Catch ex As Exception
                ' 削除失敗時
                pDelApp2SendTo = eRetCode.failed
            End Try
        Else
            '既に存在しない場合
            pDelApp2SendTo = eRetCode.ok
        End If
    End Function


    '
    '  機能      : ユーザーの「送る」に表示するSendtoのファイル存在チェック処理
    '  返り値    : valsaLio.basComm.eRetCode
    '  機能説明  : 
    '                  .exeファイルに対するショートカットファイルを存在チェックを行う.
    '                  
    '  引数説明  : 
    '             [in]strLinkAdd  :ショートカットの追加名.(In:既定値="")
    '                              ""→追記なし
    '                              
    '  備考      : 
    '
    Public Function pChkApp2SendTo(Optional ByVal strLinkAdd As String = "") As eRetCode
        Dim strPathThisSendto As String
        Dim strLink As String

        ' デフォルトのSendToフォルダを取得する
        strPathThisSendto = System.Environment.GetFolderPath(System.Environment.SpecialFolder.SendTo)
        ' リンク（.lnkファイル）のパスを取得する
        strLink = pAdd_PathFile(strPathThisSendto, (pGetApp2RouteExecuteName() & ".lnk"))
        ' Uses the same suffix rule as pCreateApp2SendTo and pDelApp2SendTo, so the same suffix
        ' must be passed to find the link that was created.
        If Not IsNull(strLinkAdd, True) Then
            strLink = pAdd_PathFile(strPathThisSendto, (pGetApp2RouteExecuteName() & strLinkAdd & ".lnk"))
        End If
        ' valsaLioのショートカットが存在する場合
        If System.IO.File.Exists(strLink) = True Then
            ' Reports only whether the .lnk file exists; its target and arguments are not compared
            ' with the current executable.
            Return eRetCode.ok
        Else
            Return eRetCode.failed
        End If
    End Function


End Module
