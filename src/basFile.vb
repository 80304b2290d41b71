' Wraps the file-system work of a Windows Forms program: path splitting and joining, per-program
' folders under AppData and the temp directory, attribute changes, copy, move and delete, folder
' listings, an ini file and a network-share connection. Many methods return eRetCode (ok or
' failed) and swallow exceptions, some showing a message box instead of throwing. The per-program
' settings folder, temp folder and ini file all take their name from pGetApp2RouteExecuteName, and
' the ini path is cached in miniFileName on first use. The recursive listers pGetPath2FileList and
' pGetPath2MatchFileList share the public pStopFileSerch cancel flag and pass their own buffer
' down as the output of each nested call. Several methods also write the shared basComm.pRetVal as
' a scratch result.
Option Explicit On
Imports System.IO
Imports System.Data.OleDb
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Threading

Module basFile

    ''' <summary>
    ''' Shell call used by pOpenFileProperties to open the Properties dialog of an object; the kind
    ''' of object is chosen by one of the SHOP_ flags below and the name is passed as a wide string.
    ''' </summary>
    Public Declare Function SHObjectProperties Lib "shell32.dll" (ByVal hwnd As UInteger, ByVal shopObjectType As UInteger, <MarshalAs(UnmanagedType.LPWStr)> ByVal pszObjectName As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal pszPropertyPage As String) As Boolean

    ''' <summary>
    ''' Object-type selectors for SHObjectProperties; only SHOP_FILEPATH is passed in this module.
    ''' </summary>
    Private Const SHOP_PRINTERNAME As Integer = &H1
    Private Const SHOP_FILEPATH As Integer = &H2
    Private Const SHOP_VOLUMEGUID As Integer = &H4

    ''' <summary>
    ''' ANSI profile write used by pAPISaveIni; it returns zero on failure. The VBByRefStr strings
    ''' are marshalled the way classic VB passed strings to declared functions.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpKeyName As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpString As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFileName As String) As Integer

    ''' <summary>
    ''' ANSI profile read used by pAPIGetIni: the value of the key in the section, or lpDefault when
    ''' absent, is copied null-terminated into lpReturnedString, at most nSize characters including
    ''' the terminator.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpAppName As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpKeyName As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpDefault As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpReturnedString As String,
            ByVal nSize As Integer,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFileName As String) As IntPtr

    ''' <summary>
    ''' Module-wide scratch result; pGetPath2AppData and the recursive listing calls write it and
    ''' read it straight back, so it carries no meaning from one call to the next.
    ''' </summary>
    Dim mRetVal As eRetCode = eRetCode.failed

    ''' <summary>
    ''' Cancel flag shared by pGetPath2FileList and pGetPath2MatchFileList: when set, their loops
    ''' stop, and every later call to them returns failed at once until something sets it back to
    ''' False.
    ''' </summary>
    Public pStopFileSerch As Boolean = False
    ''' <summary>
    ''' Full ini path, filled by the first pAPIGetIni or pAPISaveIni call and reused afterwards, so
    ''' a later change of the settings folder during the run is not picked up.
    ''' </summary>
    Private miniFileName As String = ""

    ''' <summary>
    ''' Windowsのファイル名に使用できない文字が含まれるかチェックする
    ''' </summary>
    Public Function pChkFileName2InvalidChar(strFile As String, Optional bolPutMessage As Boolean = False) As eRetCode
        ' ok means the name holds none of the characters the platform forbids in file names; any
        ' hit gives failed, with a message only when bolPutMessage is True. A null strFile throws,
        ' because IndexOfAny is called on it.
        Dim buf() As Char = Path.GetInvalidFileNameChars()
        Dim strMsg As String = ""

        If strFile.IndexOfAny(buf) < 0 Then
            Return eRetCode.ok
        End If

        If bolPutMessage = True Then
            strMsg = "設定名に使えない文字が含まれています."
            strMsg = strMsg & vbCrLf & "\ / : * ? "" < > | "
            strMsg = strMsg & vbCrLf & "は使えません"
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
        End If
        Return eRetCode.failed
    End Function
    ''' <summary>
    ''' Windowsのファイル名に使用できない文字を置換する
    ''' </summary>
    Public Function pReplaceInvalidChar(strIn As String) As String
        ' Each forbidden character is swapped for its full-width form via StrConv, so the text
        ' stays readable while becoming a legal name, unlike pReplaceInvalidCharA, which drops
        ' several characters outright.
        Dim buf() As Char = Path.GetInvalidFileNameChars()
        Dim rBuf As String = strIn
        Dim strFileName As String = pGetFileName2ExtendNameNet(strIn)
        For i As Integer = 0 To buf.Length - 1
            rBuf = Replace(rBuf, buf(i).ToString(), StrConv(buf(i).ToString, vbWide), , , CompareMethod.Binary)
        Next

        rBuf = Replace(rBuf, "\", "￥", , , CompareMethod.Binary)
        ' Square brackets are not in the forbidden set, yet they are widened here as well.
        rBuf = Replace(rBuf, "[", StrConv("[", vbWide), , , CompareMethod.Binary)
        rBuf = Replace(rBuf, "]", StrConv("]", vbWide), , , CompareMethod.Binary)
        Return rBuf
    End Function
    ''' <summary>
    ''' Windowsのファイル名に使用できない文字を置換する
    ''' </summary>
    Public Function pReplaceInvalidCharA(strName As String) As String
        ' A name with no forbidden character comes back unchanged, brackets included; brackets are
        ' only removed when some forbidden character is also present.
        Dim buf() As Char = Path.GetInvalidFileNameChars()
        Dim rBuf As String = strName
        Dim strChrJ As String
        Dim i As Integer = 0
        Dim str As String = ""

        If strName.IndexOfAny(buf) < 0 Then
            Return strName
        End If

        Try

            ' These characters are dropped instead of widened, e.g. a:b*c becomes abc.
            rBuf = Replace(rBuf, """", "", , , CompareMethod.Binary)
            rBuf = Replace(rBuf, "[", "", , , CompareMethod.Binary)
            rBuf = Replace(rBuf, "]", "", , , CompareMethod.Binary)
            rBuf = Replace(rBuf, ":", "", , , CompareMethod.Binary)
            rBuf = Replace(rBuf, "\", "", , , CompareMethod.Binary)
            rBuf = Replace(rBuf, "?", "", , , CompareMethod.Binary)
            rBuf = Replace(rBuf, "/", "", , , CompareMethod.Binary)
            rBuf = Replace(rBuf, "*", "", , , CompareMethod.Binary)

            ' Whatever forbidden characters are left, such as < > or |, are widened. The test
            ' looks at the original strName, and widening a character already removed above simply
            ' finds nothing to replace. An exception leaves rBuf as built so far.
            For i = 0 To buf.Length - 1
                str = buf(i).ToString()
                If strName.IndexOf(str) > -1 Then
                    rBuf = Replace(rBuf, str, StrConv(str, vbWide), , , CompareMethod.Binary)
                End If
            Next
        Catch ex As Exception
        End Try

        Return rBuf
    End Function
    ''' <summary>
    ''' ファイルのリードオンリーチェック
    ''' </summary>
    ''' <remarks>リードオンリー true   </remarks>
    Public Function pChkFile2ReadOnly(strfile As String) As eRetCode
        ' ok means the file exists and carries the ReadOnly attribute; a missing file and a
        ' writable file both give failed.
        Dim retCode As eRetCode = eRetCode.failed

        If File.Exists(strfile) Then
            ' ファイルはある
            Dim fileAttributes As System.IO.FileAttributes = File.GetAttributes(strfile)
            If (fileAttributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                retCode = eRetCode.ok
            Else
            End If

        End If
        Return retCode
    End Function
    ''' <summary>
    ''' Readonly属性解除
    ''' </summary>
    Public Function pFile2SetNotReadOnly(strFile As String) As eRetCode
        ' ok only when the flag was set and has been cleared; a missing file, an already writable
        ' file or a failing SetAttributes all give failed.
        Dim retCode As eRetCode = eRetCode.failed
        If File.Exists(strFile) Then
            Dim fileAttributes As System.IO.FileAttributes = File.GetAttributes(strFile)
            If (fileAttributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                Try
                    ' 属性から書込禁止(ReadOnly属性)を消している
                    fileAttributes = fileAttributes And Not IO.FileAttributes.ReadOnly
                    File.SetAttributes(strFile, fileAttributes)
                    retCode = eRetCode.ok
                Catch ex As Exception

                End Try
            Else
            End If

        End If
        Return retCode
    End Function
    ''' <summary>
    ''' File　ReadOnly,Hidden
    ''' </summary>
    Public Function pFile2SetReadOnly(strFile As String, Optional bolHidden As Boolean = False) As eRetCode
        ' ok only when ReadOnly is newly added; for a file that is already read-only nothing is
        ' written, so bolHidden is not applied and the result is failed.
        Dim retCode As eRetCode = eRetCode.failed
        If File.Exists(strFile) Then
            Dim fileAttributes As System.IO.FileAttributes = File.GetAttributes(strFile)
            ' ReadOnly属性付加
            If (fileAttributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
            Else
                Try
                    ' 属性から書込禁止(ReadOnly属性)を付加
                    fileAttributes = fileAttributes Or IO.FileAttributes.ReadOnly
                    If bolHidden = True Then
                        fileAttributes = fileAttributes Or IO.FileAttributes.Hidden
                    End If
                    File.SetAttributes(strFile, fileAttributes)
                    retCode = eRetCode.ok
                Catch ex As Exception

                End Try
            End If
        End If
        Return retCode
    End Function
    ''' <summary>
    ''' Both wrappers return the same per-program settings folder, creating it when absent.
    ''' </summary>
    Public Function pGetPath2AppDataRoamingGalratecAppExeRoute() As String
        Return pGetPath2GalratecAppSettingExeRoute()
    End Function
    Public Function pGetPath2GalratecAppExeRoute() As String
        Return pGetPath2GalratecAppSettingExeRoute()
    End Function
    ''' <summary>
    ''' アプリケーション Execute Name
    ''' </summary>
    Public Function pGetApp2RouteName() As String
        Return pGetApp2RouteExecuteName()
    End Function
    ''' <summary>
    ''' 実行ファイルパス
    ''' </summary>
    Public Function pAppPath() As String
        Dim strPath As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetName().CodeBase)
        If InStr(LCase(strPath), "file:\") = 1 Then
            ' Dropping the six-character prefix leaves C:\Tools. An exe at a drive root leaves
            ' only C:, so a backslash is appended to make it a root path.
            strPath = Mid(strPath, 7)
            If Right(strPath, "1") = ":" Then
                strPath = strPath & "\"
            End If
            If strPath.IndexOf(":") > -1 Then
            Else
                strPath = "\\" & strPath
            End If
        ElseIf InStr(LCase(strPath), "file:/") = 1 Then
            ' This branch removes five characters when the prefix kept a forward slash.
            strPath = Mid(strPath, 6)
        End If
        Return strPath
    End Function
    ''' <summary>
    ''' 実行ファイルパス
    ''' </summary>
    Public Function pGetAppPath() As String
        Return pAppPath()
    End Function
    ''' <summary>
    ''' 実行ファイルパス
    ''' </summary>
    Public Function pGetPath2Exe() As String
        Return pAppPath()
    End Function
    ''' <summary>
    ''' パスとファイル名を結合する
    ''' </summary>
    ''' <param name="strPath">パス名</param>
    ''' <param name="strFile">File名</param>
    Public Function pAdd_PathFile(strPath As String, strFile As String) As String
        ' Adds a separator only when strPath does not end with one: C:\A plus b.txt and C:\A\ plus
        ' b.txt both give C:\A\b.txt. An empty strPath yields \b.txt, and a leading backslash on
        ' strFile is kept as is.
        Dim strLast As String = ""

        strLast = Right(strPath, 1)
        If strLast = "\" Then
            Return strPath & strFile
        ElseIf strLast = "\" Then
            Return strPath & strFile
        End If
        Return strPath & "\" & strFile
    End Function
    ''' <summary>
    ''' パスとファイル名を結合する
    ''' </summary>
    ''' <param name="strPath">パス名</param>
    ''' <param name="strFile">File名</param>
    Public Function pAdd_PathFileNet(strPath As String, strFile As String) As String
        Dim strWork As String = ""

        Try
            ' Path.Combine returns strFile alone when it is rooted; a null or illegal argument
            ' makes it throw, and the empty string is then returned.
            strWork = Path.Combine(strPath, strFile)
        Catch ex As Exception

        End Try


        Return strWork
    End Function
    ''' <summary>
    ''' ファイルの存在チェック
    ''' </summary>
    Public Function pChk_File(strFile As String) As eRetCode
        If File.Exists(strFile) Then
            Return eRetCode.ok
        Else
            Return eRetCode.failed
        End If
    End Function
    ''' <summary>
    ''' ファイルがロックされているかチェックする
    ''' </summary>
    Public Function pChk_FileUsing(strFileFull As String) As eRetCode
        Dim rRetCode As eRetCode
        ' ok means the file could not be renamed, which is taken as locked; failed means it is
        ' free or does not exist. The test renames the file to a timestamped _BK_ name and back,
        ' because a rename fails while another process holds the file open.
        Dim fileInfo As New System.IO.FileInfo(strFileFull)
        Dim strWork As String = strFileFull

        If Not (fileInfo.Exists) Then
            rRetCode = eRetCode.failed
            Return rRetCode
        End If
        Try
            fileInfo.MoveTo(Path.Combine(fileInfo.DirectoryName, fileInfo.Name & "_BK_" & Format(Now, "yyyyMMddhhmmss")))
            ' strWork is the full original path, so Path.Combine returns it unchanged and the file
            ' goes back to its old name; after the first MoveTo, fileInfo already refers to the
            ' _BK_ name.
            fileInfo.MoveTo(Path.Combine(fileInfo.DirectoryName, strWork))

            'ここまでに例外が発生しなければ、ロックされていない
            rRetCode = eRetCode.failed
        Catch ex As Exception
            '例外が発生すればロックされている
            rRetCode = eRetCode.ok
        End Try

        Return rRetCode

    End Function
    ''' <summary>
    ''' フォルダーの存在チェック
    ''' </summary>
    Public Function pChk_Folder(strFoloder As String) As eRetCode
        If Directory.Exists(strFoloder) Then
            Return eRetCode.ok
        Else
            Return eRetCode.failed
        End If
    End Function
    ''' <summary>
    ''' ショートカットファイルの存在チェック
    ''' </summary>
    Public Function pChk_ShortcutMyApp(strShotCutNameJPN As String) As eRetCode
        ' Looks only for name.lnk on the current user's desktop, e.g. Tool gives Desktop\Tool.lnk;
        ' ok when that file exists.
        Dim retCode As eRetCode = eRetCode.failed
        Dim strWork As String = ""

        strWork = Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), strShotCutNameJPN & ".lnk")
        retCode = pChk_File(strWork)
        Return retCode
    End Function
    ''' <summary>
    ''' フォルダーの作成
    ''' </summary>
    Public Sub pCreateFolder(strFolder As String)
        pCreatePath(strFolder)
    End Sub
    ''' <summary>
    ''' 実行可能ファイルの拡張子かどうか
    ''' </summary>
    Public Function pChkExecuteExtend(strExtend As String) As eRetCode
        ' The extension is compared without its dot and case-insensitively: EXE or ps1 give ok,
        ' while .exe with the dot or any extension not listed gives failed.
        Dim retCode As eRetCode = eRetCode.ok
        Select Case strExtend.ToLower
            Case "exe" ' Windows実行プログラム
            Case "com" ' Windows実行プログラム
            Case "bat" ' バッチファイル
            Case "cmd" ' Windowsコマンドファイル
            Case "vbs" ' VBScript拡張子
            Case "vbe" ' Script Encoder 拡張子
            Case "js" ' JScript拡張子
            Case "jse" ' Script Encoder 拡張子
            Case "wsf" ' Windowsスクリプトファイル
            Case "wsh" ' Windowsスクリプト　ホストファイル
            Case "msc" ' コンソールファイル
            Case "jar" ' Java拡張子
            Case "hta" ' HTAアプリケーション
            Case "ps1" ' PowerShellスクリプトファイル
            Case Else
                retCode = eRetCode.failed
        End Select
        Return retCode
    End Function
    ''' <summary>
    ''' パス（フォルダー）の作成
    ''' </summary>
    Public Sub pCreatePath(strPath As String)
        ' CreateDirectory also builds every missing parent; any failure, such as an illegal path
        ' or denied access, is swallowed, so a caller that needs the folder must check that it
        ' exists afterwards.
        If Directory.Exists(strPath) Then
        Else
            Try
                Directory.CreateDirectory(strPath)
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' AppDataバスを取得する
    ''' </summary>
    Public Function pGetPath2AppData() As String
        Dim rinfOs As basSystemInfo.pinfOs

        ' When basSystemInfo reports winXP, data lives under the exe folder in a subfolder named
        ' by basComm.pGetUserName instead of the roaming AppData folder.
        mRetVal = basSystemInfo.pGetOSVersionInfo(rinfOs)
        If rinfOs.OSver = basSystemInfo.eOsVersion.winXP Then
            Return pAdd_PathFile(pAppPath(), basComm.pGetUserName())
        End If

        Return System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    End Function
    ''' <summary>
    ''' DeskTopパスを取得
    ''' </summary>
    Public Function pGetPath2DeskTop() As String
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    End Function
    ''' <summary>
    ''' Document　パスを取得
    ''' </summary>
    Public Function pGetPath2MyDocuments() As String
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    End Function
    ''' <summary>
    ''' MyPictures　パスを取得
    ''' </summary>
    Public Function pGetPath2MyPictures() As String
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
    End Function
    ''' <summary>
    ''' Tempパスを取得
    ''' </summary>
    Public Function pGetPath2Temp() As String
        Return System.IO.Path.GetTempPath()
    End Function
    ''' <summary>
    ''' 拡張子を返す
    ''' </summary>
    Public Function pGetFileName2ExtendName(ByVal FileName As String) As String
        ' Extension without its dot, e.g. a.tar.gz gives gz; a name with no extension gives an
        ' empty string.
        Return Mid(System.IO.Path.GetExtension(FileName), 2)
    End Function
    Public Function pGetFilePathName2FileNameNet(strFileFull As String) As String
        Dim strWork As String
        Try
            ' On an exception the whole input is returned in place of the part asked for; the
            ' sibling Net helpers below use the same fallback.
            strWork = System.IO.Path.GetFileName(strFileFull)
        Catch ex As Exception
            strWork = strFileFull
        End Try
        Return strWork
    End Function
    ''' <summary>
    ''' パス名を返す
    ''' </summary>
    Public Function pGetFilePathName2PathNameNet(strFileFull As String) As String
        Dim strWork As String
        Try
            strWork = System.IO.Path.GetDirectoryName(strFileFull)
        Catch ex As Exception
            strWork = strFileFull
        End Try
        Return strWork
    End Function
    ''' <summary>
    ''' 拡張子を除くファイル名を返す
    ''' </summary>
    Public Function pGetFileName2NoExtendNet(strFileFull As String) As String
        Dim strWork As String
        Try
            strWork = System.IO.Path.GetFileNameWithoutExtension(strFileFull)
        Catch ex As Exception
            strWork = strFileFull
        End Try
        Return strWork
    End Function
    ''' <summary>
    ''' 拡張子を返す
    ''' </summary>
    Public Function pGetFileName2ExtendNameNet(strFileFull As String) As String
        Dim strWork As String
        Try
            strWork = System.IO.Path.GetExtension(strFileFull)
            ' Only a leading dot is removed, so .txt becomes txt.
            If InStr(strWork, ".") = 1 Then
                strWork = Mid(strWork, 2, Len(strWork))
            End If
        Catch ex As Exception
            strWork = strFileFull
        End Try
        Return strWork
    End Function
    ''' <summary>
    ''' 一つ上のフォルダー名を返す
    ''' </summary>
    Public Function pGetFilePathName2LastPathNameNet(strFileFull As String) As String
        Dim strWork As String
        Try
            ' Name of the containing folder, e.g. C:\a\b\c.txt gives b; for a file at a drive root
            ' GetFileName of C:\ gives an empty string.
            strWork = System.IO.Path.GetDirectoryName(strFileFull)
            strWork = System.IO.Path.GetFileName(strWork)
        Catch ex As Exception
            strWork = strFileFull
        End Try
        Return strWork
    End Function
    ''' <summary>
    ''' ファイル名を返す
    ''' </summary>
    Public Function pGetFilePathName2FileName(ByVal filePathName As String) As String
        '最後に「\」が見つかった場所  
        Dim foundIndex As Integer = 0
        Dim count As Integer = 0
        '最後に「\」が出現した場所  
        Dim foundLast As Integer = 0
        Dim path As String = ""
        Dim fileName As String = ""
        Dim length As Integer = 0

        ' Text after the last separator, e.g. C:\a\b.txt gives b.txt and C:\a\ gives an empty
        ' string.
        Return System.IO.Path.GetFileName(filePathName)
    End Function
    ''' <summary>
    ''' Nasubyのapplicationdataのフォルダを返す
    ''' </summary>
    Public Function pGetPath2Galratec() As String
        Dim rPath As String = ""
        Dim strMsg As String = ""
        ' The fixed subfolder under the pGetPath2AppData path is created when missing; if creation
        ' fails a message is shown but the path is still returned, so a caller may get a folder
        ' that does not exist.
        rPath = pGetPath2AppData() & "\Galratec"
        If Directory.Exists(rPath) Then
        Else
            Try
                Directory.CreateDirectory(rPath)
            Catch ex As Exception
                strMsg = "pGetPath2Nasubyで処理エラーがありました."
                strMsg = strMsg & vbCrLf & " " & ex.Message
                strMsg = strMsg & vbCrLf & "のエラーがありました."
                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            End Try
        End If
        Return rPath
    End Function
    ''' <summary>
    ''' 自アプリの AppDataパスを取得
    ''' </summary>
    Public Function pGetPath2GalratecAppSettingExeRoute() As String
        Dim rPath As String

        ' Per-program settings folder: AppData, then Galratec, then the exe name without its
        ' extension. It is created if absent.
        rPath = pGetPath2AppData() & "\Galratec\" & pGetApp2RouteExecuteName()
        pCreatePath(rPath)

        Return rPath
    End Function
    ''' <summary>
    ''' 自アプリの Tempパスを取得
    ''' </summary>
    Public Function pGetPath2AppTemp() As String
        Dim rPath As String

        ' GetTempPath already ends with a backslash, so no separator is added before "Galratec".
        rPath = pGetPath2Temp() & "Galratec\" & pGetApp2RouteExecuteName()
        pCreatePath(rPath)

        Return rPath
    End Function
    Public Function pGetPath2SendTo() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.SendTo)
    End Function
    Public Function pGetPath2InternetCache() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.InternetCache)
    End Function

    ''' <summary>
    ''' ファイルパス部からファイル部の名称を返す
    ''' </summary>
    ''' <param name="filePathName">ファイルパス</param>
    Public Function pGetFilePathName2LastPathName(ByVal filePathName As String) As String
        ' GetAttr throws for a path that does not exist; On Error then jumps to ErrDsp and the
        ' function returns Nothing.
        On Error GoTo ErrDsp

        ' ■ここから
        '_/_/_/_/_/_/_/_/_/_/

        Dim Folder As String     ' フォルダー部
        Dim FileNm As String     ' ファイル部
        Dim IsDir1 As Boolean    ' ファイル1はフォルダーならTrue

        ' ファイル1がフォルダー
        Dim intAttr As Integer = GetAttr(filePathName)
        ' For a folder the last segment is returned directly, e.g. C:\a\b gives b.
        IsDir1 = ((intAttr And vbDirectory) = vbDirectory)
        If (IsDir1 = True) Then
            ' ファイル部取得
            FileNm = pGetFilePathName2FileName(filePathName)
            Return FileNm
        End If

        ' フォルダー取得
        Folder = pGetFilePathName2PathName(filePathName)

        '_/_/_/_/_/_/_/_/_/_/

        ' ファイル部取得
        FileNm = pGetFilePathName2FileName(Folder)

        ' For a file the parent folder's name is returned: C:\a\b\c.txt gives the folder C:\a\b,
        ' and from that b.
        Return FileNm

ErrDsp:

    End Function
    ''' <summary>
    ''' ファイルパス部からパスを返す
    ''' </summary>
    ''' <param name="filePathName">ファイルパス</param>
    Public Function pGetFilePathName2PathName(ByVal filePathName As String) As String
        '最後に「\」が見つかった場所  
        Dim foundIndex As Integer
        Dim count As Integer
        '最後に「\」が出現した場所  
        Dim foundLast As Integer
        Dim path As String
        ' Finds the last backslash by repeated InStr and keeps everything before it; unlike the
        ' Net variant it never throws on illegal characters.
        Dim fileName As String = filePathName

        path = filePathName

        foundIndex = 1
        foundLast = -1

        '\円マークを一つだけ出現する位置からしか探すことが出来ない  
        While True
            count = InStr(foundIndex, fileName, "\")
            '\円マークが見つかればその場所を参照する  
            If count <> 0 Then
                foundLast = count
                foundIndex = count + 1
                If foundIndex > Len(fileName) Then
                    Exit While
                End If
            Else
                Exit While
            End If
        End While

        ' With no backslash at all foundLast stays -1 and the input is returned unchanged.
        If foundLast <> -1 Then
            path = Mid(fileName, 1, foundLast - 1)
            ' e.g. C:\b.txt gives C:, and the backslash is put back to make the root C:\.
            If InStr(path, "\") = 0 Then
                'パス部にドライブ名のみしかない場合  
                path = path & "\"
            End If
        End If

        Return path
    End Function
    Public Function pGetFilePathName2PathNameTop(strFileFull As String) As String

        Dim strWork As String = strFileFull
        Dim intPos As Integer = 0
        ' A UNC path keeps everything before the next backslash after the leading pair, e.g.
        ' \\server\share\x gives \\server; \\server with no further backslash is returned whole.
        If strFileFull.IndexOf("\\") = 0 Then
            intPos = strFileFull.IndexOf("\", 3)
            If intPos < 0 Then
                strWork = strFileFull
            Else
                strWork = strFileFull.Substring(0, intPos)
            End If
        Else
            ' Otherwise the first three characters are taken, e.g. C:\a\b gives C:\; a string
            ' shorter than three characters makes Substring throw.
            strWork = strFileFull.Substring(0, 3)
        End If

        Return strWork
    End Function
    ''' <summary>
    ''' 自分の実行exeのファイル名を返す
    ''' </summary>
    Public Function pGetAppExeName() As String
        Dim rstr As String = ""
        Try
            ' Location is the path of the loaded assembly file; an exception leaves the empty
            ' string.
            rstr = System.IO.Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Catch ex As Exception

        End Try
        Return rstr
    End Function
    ''' <summary>
    ''' 自分の実行exeのファルパス名を返す
    ''' </summary>
    Public Function pGetAppExeNameFull() As String
        Dim rstr As String = ""
        Try
            rstr = System.Reflection.Assembly.GetExecutingAssembly().Location
        Catch ex As Exception

        End Try
        Return rstr
    End Function

    ''' <summary>
    ''' 拡張子を除くファイル名を返す
    ''' </summary>
    Public Function pGetFileName2NoExtend(ByVal FileName As String) As String
        Dim parentheseBegin As Integer
        Dim quotBegin As Integer
        Dim dotPos As Integer
        Dim isOddQuot As Boolean
        Dim IsOddpara As Boolean
        Dim buf As String
        Dim Errcnt As Integer = 0

        ' Cuts at the last dot found anywhere in the string, not only in the final segment.
        buf = FileName
        dotPos = InStr(FileName, ".")

        If dotPos <> 0 Then
            ' Trace for a.b.c: first dot at 2 gives a, the next at 4 gives a.b, no further dot, so
            ' a.b is returned. A trailing dot as in name. stops on the length check and gives
            ' name, a leading dot as in .ini gives an empty string, and no dot returns the input.
            ' A dot in a folder name also counts, so pass a bare file name.
            Do While True
                buf = Mid(FileName, 1, dotPos - 1)

                If Len(FileName) < dotPos + 1 Then
                    Exit Do
                ElseIf InStr(dotPos + 1, FileName, ".") = 0 Then
                    Exit Do
                Else
                    dotPos = InStr(dotPos + 1, FileName, ".")
                End If
                Errcnt += 1
                ' Iteration cap; each pass moves past one dot, so any real string ends long before
                ' it.
                If Errcnt > 10000000 Then
                    Exit Do
                End If
            Loop

        Else
        End If

        Return buf
    End Function

    ''' <summary>
    ''' 実行中のプログラム名称取得
    ''' </summary>
    Public Function pGetApp2RouteExecuteName() As String

        ' e.g. Tool.exe gives Tool. This name ties together the per-program settings folder, the
        ' temp folder and the ini file.
        Return pGetFileName2NoExtend(pGetAppExeName())
    End Function

    ''' <summary>
    ''' ファイルを実行する
    ''' </summary>
    Public Sub pExecuteFile(stFrile As String)
        Dim msg As String = ""
        ' An empty path does nothing; a start failure, such as a missing file, is shown in a
        ' message box rather than reaching the caller.
        If stFrile = "" Then
            Exit Sub
        End If
        Try
            Process.Start(stFrile)
        Catch ex As Exception
            msg = "pExecuteFile.でエラーがありました."
            msg = msg & vbCrLf & " " & ex.Message
            msg = msg & vbCrLf & "のエラーがありました."
            MsgBox(msg, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' ファイル(Bat)を実行する
    ''' </summary>
    Public Sub pExecuteFileBatHidden(strFile As String, Optional bolPutMsg As Boolean = True)
        Dim msg As String = ""

        ' The existence check goes through the shared basComm.pRetVal, which therefore holds this
        ' result after the call.
        basComm.pRetVal = pChk_File(strFile)
        If pRetVal = eRetCode.failed Then
            msg = "pExecuteFileBatHidden.でエラーがありました."
            msg = msg & vbCrLf & " 指定のファイルが存在しません."
            msg = msg & vbCrLf & " フォルダ:" & pGetFilePathName2PathNameNet(strFile)
            msg = msg & vbCrLf & " ファイル:" & pGetFilePathName2FileNameNet(strFile)
            msg = msg & vbCrLf & "のエラーがありました."
            MsgBox(msg, MsgBoxStyle.Critical)
            Exit Sub
        End If
        Try
            ' CreateNoWindow only takes effect with UseShellExecute False, so both are set; the
            ' call then blocks the calling thread until the batch ends.
            Dim p As New ProcessStartInfo()
            p.FileName = strFile
            ' bat実行時にウィンドウ無しでの実行オプション
            p.CreateNoWindow = True
            ' シェル機能を使用しない
            p.UseShellExecute = False
            ' プロセス開始
            Dim p1 As System.Diagnostics.Process
            p1 = System.Diagnostics.Process.Start(p)
            ' プロセス終了まで待機する
            p1.WaitForExit()
            p1.Dispose()
        Catch ex As Exception
            msg = "pExecuteFileBatHidden.でエラーがありました."
            msg = msg & vbCrLf & " " & ex.Message
            msg = msg & vbCrLf & "のエラーがありました."
            MsgBox(msg, MsgBoxStyle.Critical)
        End Try


    End Sub
    ''' <summary>
    ''' Explorerを開く
    ''' </summary>
    Public Sub pOpenExplorer(strPath As String)
        ' Starting a folder path shows it; on any failure C:\ is opened instead.
        If strPath = "" Then
            Exit Sub
        End If
        Try
            Process.Start(strPath)
        Catch ex As Exception
            Process.Start("C:\")
        End Try
    End Sub
    Public Sub pOpenFileProperties(strFile As String)

        Dim msg As String = ""

        Try
            ' The path goes in as a file path with an empty page name; False from the shell is
            ' reported by a message, and nothing is thrown.
            If SHObjectProperties(IntPtr.Zero, SHOP_FILEPATH, strFile, String.Empty) = True Then

            Else
                msg = "pOpenFileProperties.でエラーがありました."
                MsgBox(msg, MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            msg = "pExecuteFile.でエラーがありました."
            msg = msg & vbCrLf & " " & ex.Message
            msg = msg & vbCrLf & "のエラーがありました."
            MsgBox(msg, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Fills one pinfFile. retCode becomes ok only when all basic FileInfo fields were read; the
    ''' version block runs separately, so version fields can be filled even while retCode is failed.
    ''' A missing file gives a record with only FullName set.
    ''' </summary>
    Public Function pGetFileInfo(strFile As String, Optional bolWait As Boolean = False, Optional bolFileVer As Boolean = True) As pinfFile
        Dim rInfF As pinfFile
        Dim strExtend As String = UCase(pGetFileName2ExtendName(strFile))
        Dim strBelowRoot As String = ""
        Dim strDrive As String = ""
        Dim strRoot As String = ""
        Dim strNM As String = ""
        Dim pos As Integer = 0

        rInfF = Nothing
        rInfF.retCode = eRetCode.failed
        rInfF.FullName = strFile
        If File.Exists(strFile) Then
            Try
                Dim fileInfo As System.IO.FileInfo
                fileInfo = New System.IO.FileInfo(strFile)

                rInfF.Size = fileInfo.Length
                rInfF.Name = fileInfo.Name
                rInfF.DateAccess = fileInfo.LastAccessTime
                rInfF.DateCreate = fileInfo.CreationTime
                rInfF.DateWrite = fileInfo.LastWriteTime
                rInfF.IsReadOnly = fileInfo.IsReadOnly
                rInfF.Attributes = fileInfo.Attributes
                ' Extend is stored lower-case without its dot, e.g. REPORT.TXT gives txt, which is
                ' the form the listing methods compare against.
                If basComm.IsNull(fileInfo.Extension, True) = True Then
                    rInfF.Extend = ""
                Else
                    rInfF.Extend = LCase(fileInfo.Extension)
                    If Left(rInfF.Extend, 1) = "." Then
                        rInfF.Extend = Mid(rInfF.Extend, 2)
                    End If
                End If
                ' フォルダ
                rInfF.Folder = pGetFilePathName2PathNameNet(rInfF.FullName)
                ' FolderTop is the root plus the first folder: for C:\a\b\c.txt the root is C:\,
                ' the rest a\b\c.txt, the first backslash sits at 1, so C:\a; a file directly
                ' under C:\ gives C:\.
                strRoot = System.IO.Path.GetPathRoot(rInfF.FullName)
                strBelowRoot = rInfF.FullName.Replace(strRoot, "")
                pos = strBelowRoot.IndexOf("\")
                If pos = -1 Then
                    rInfF.FolderTop = strRoot
                Else
                    rInfF.FolderTop = strRoot & strBelowRoot.Substring(0, pos)
                End If

                rInfF.retCode = eRetCode.ok
            Catch ex As Exception
            End Try

            If bolFileVer = True Then
                Try
                    '	バージョン情報
                    Dim FilVerInfo As System.Diagnostics.FileVersionInfo
                    ' FileVersionStr is built only when FileVersion is non-empty, from pIn2Number
                    ' of FileVersion, FileMajorPart and FileMinorPart joined by dots.
                    FilVerInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(strFile)
                    rInfF.FileVersion = pIn2String(FilVerInfo.FileVersion, False, "", False)
                    rInfF.FileMajorPart = pIn2String(FilVerInfo.FileMajorPart, False, "", False)
                    rInfF.FileMinorPart = pIn2String(FilVerInfo.FileMinorPart, False, "", False)
                    rInfF.FilePrivatePart = pIn2String(FilVerInfo.FilePrivatePart, False, "", False)
                    rInfF.FileBuildPart = pIn2String(FilVerInfo.FileBuildPart, False, "", False)
                    If rInfF.FileVersion.Length = 0 Then
                        rInfF.FileVersionStr = ""
                    Else
                        rInfF.FileVersionStr = pIn2Number(rInfF.FileVersion).ToString("0") & "." & pIn2Number(rInfF.FileMajorPart).ToString("0") & "." & pIn2Number(rInfF.FileMinorPart).ToString("0")
                    End If
                    rInfF.bolGetFileVerInfo = True
                    rInfF.PrivateBuild = pIn2String(FilVerInfo.PrivateBuild, False, "", False)
                    rInfF.SpecialBuild = pIn2String(FilVerInfo.SpecialBuild, False, "", False)
                    rInfF.FileDescription = pIn2String(FilVerInfo.FileDescription, False, "", False)
                    rInfF.LegalCopyright = pIn2String(FilVerInfo.LegalCopyright, False, "", False)
                    rInfF.CompanyName = pIn2String(FilVerInfo.CompanyName, False, "", False)
                    rInfF.Comments = pIn2String(FilVerInfo.Comments, False, "", False)
                    rInfF.InternalName = pIn2String(FilVerInfo.InternalName, False, "", False)
                    rInfF.Language = pIn2String(FilVerInfo.Language, False, "", False)
                    rInfF.LegalTrademarks = pIn2String(FilVerInfo.LegalTrademarks, False, "", False)
                    rInfF.OriginalFilename = pIn2String(FilVerInfo.OriginalFilename, False, "", False)
                    '	製品バージョン
                    rInfF.ProductName = pIn2String(FilVerInfo.ProductName, False, "", False)
                    rInfF.ProductVersion = pIn2String(FilVerInfo.ProductVersion, False, "", False)
                    rInfF.ProductMajorPart = pIn2String(FilVerInfo.ProductMajorPart, False, "", False)
                    rInfF.ProductMinorPart = pIn2String(FilVerInfo.ProductMinorPart, False, "", False)
                    rInfF.ProductPrivatePart = pIn2String(FilVerInfo.ProductPrivatePart, False, "", False)
                    rInfF.ProductBuildPart = pIn2String(FilVerInfo.ProductBuildPart, False, "", False)
                    If rInfF.ProductVersion.Length = 0 Then
                        rInfF.ProductVersionStr = ""
                    Else
                        ' The product string is built the same way from ProductVersion and its
                        ' major and minor parts.
                        rInfF.ProductVersionStr = pIn2Number(rInfF.ProductVersion).ToString("0") & "." & pIn2Number(rInfF.ProductMajorPart).ToString("0") & "." & pIn2Number(rInfF.ProductMinorPart).ToString("0")
                    End If
                    rInfF.bolGetProductInfo = True
                Catch ex As Exception
                End Try
            End If
        End If
        ' An optional 20 ms pause per file lets long listings yield the CPU; the listing methods
        ' pass their bolWaitMode here.
        If bolWait = True Then
            ' バッファを解放しCPUを他プロセスへ開放
            Thread.Sleep(20)
        End If
        Return rInfF
    End Function
    Public Function pGetPath2FileCount(strPath As String, strExtend As String, bolSubFolder As Boolean) As Long
        ' Counts files matching *.ext, optionally through all subfolders; any error, such as a
        ' missing or unreadable folder, gives 0 rather than a partial count.
        Dim lngRet As Long = 0
        Dim cntFiles() As String = Nothing
        Try
            If bolSubFolder = True Then
                cntFiles = Directory.GetFiles(strPath, "*." & strExtend, System.IO.SearchOption.AllDirectories)
            Else
                cntFiles = Directory.GetFiles(strPath, "*." & strExtend, System.IO.SearchOption.TopDirectoryOnly)
            End If
            lngRet = cntFiles.Length
        Catch ex As Exception
        End Try
        Return lngRet
    End Function
    Public Function pGetPath2FileListNet(strPath As String, ByRef rInfFiles() As pinfFile, ByRef rTimeSecond As Double, Optional bolSubFolder As Boolean = False, Optional strExtend As String = "", Optional bolSaiki As Boolean = False, Optional bolWaitMode As Boolean = True, Optional lblMessage As Object = Nothing, Optional datWhere As Date = #12:00:00 AM#, Optional ByRef rMsg As String = "") As eRetCode
        Dim rRetCode As eRetCode = eRetCode.failed
        Dim i1 As Integer = 0
        Dim i2 As Integer = 0
        Dim i3 As Integer = 0
        Dim buf() As String = Nothing
        Dim strExtends() As String = Nothing
        Dim dirFiles() As String = Nothing
        Dim n As Integer
        ' strExtend is a comma list such as txt,csv, turned into the patterns *.txt and *.csv;
        ' empty means *.*. A trailing comma is cut before the split, and an empty entry between
        ' two commas becomes *. and is skipped below.
        If strExtend = "" Then
            ReDim buf(0)
            buf(0) = "*.*"
        Else
            If Mid(strExtend, LenB(strExtend), 1) = "," Then
                strExtend = Mid(strExtend, 1, LenB(strExtend) - 1)
            End If
            strExtends = Split(strExtend, ",")
            ReDim buf(UBound(strExtends))
            For i1 = 0 To UBound(strExtends)
                buf(i1) = "*." + strExtends(i1)
            Next
        End If
        For i1 = 0 To UBound(buf)
            If buf(i1) = "*." Then
                Continue For
            End If
            Try
                If bolSubFolder = True Then
                    dirFiles = Directory.GetFiles(strPath, buf(i1), System.IO.SearchOption.AllDirectories)
                Else
                    dirFiles = Directory.GetFiles(strPath, buf(i1), System.IO.SearchOption.TopDirectoryOnly)
                End If
                If dirFiles.Length = 0 Then
                    Continue For
                End If
                ' The output grows per pattern: with 3 txt files then 2 csv files it is resized to
                ' 0..2, i3 becomes 3, then to 0..4. A file that matches two patterns is listed
                ' twice.
                ReDim Preserve rInfFiles(i3 + UBound(dirFiles))
                For i2 = 0 To UBound(dirFiles)
                    rInfFiles(i3 + i2) = pGetFileInfo(dirFiles(i2), False, True)
                Next
                i3 = i3 + UBound(dirFiles) + 1
                ' ok once any pattern produced files; a failure on one pattern shows a message,
                ' leaves its text in rMsg, and the loop goes on with the next pattern.
                rRetCode = eRetCode.ok
            Catch ex As Exception
                rMsg = "pGetPath2FileListNet.でエラーがありました."
                rMsg = rMsg & vbCrLf & " " & ex.Message
                rMsg = rMsg & vbCrLf & "のエラーがありました."
                MessageBox.Show(rMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        Next

        Return rRetCode
    End Function
    Public Function pGetPath2FileListNetA(strPath As String, ByRef rFileNms() As String, Optional ByRef rTimeSecond As Double = 0.0, Optional bolSubFolder As Boolean = False, Optional strExtend As String = "", Optional bolSaiki As Boolean = False, Optional bolWaitMode As Boolean = True, Optional lblMessage As Object = Nothing, Optional datWhere As Date = #12:00:00 AM#, Optional ByRef rMsg As String = "") As eRetCode
        Dim rRetCode As eRetCode = eRetCode.failed
        Dim i1 As Integer = 0
        Dim i2 As Integer = 0
        Dim i3 As Integer = 0
        Dim i4 As Integer = 0


        Dim buf() As String = Nothing
        Dim strExtends() As String = Nothing
        Dim strSubFolders() As String = Nothing
        Dim dirFiles() As String = Nothing
        If strExtend = "" Then
            ReDim buf(0)
            buf(0) = "*.*"
        Else
            If Mid(strExtend, LenB(strExtend), 1) = "," Then
                strExtend = Mid(strExtend, 1, LenB(strExtend) - 1)
            End If
            strExtends = Split(strExtend, ",")
            ReDim buf(UBound(strExtends))
            For i1 = 0 To UBound(strExtends)
                buf(i1) = "*." + strExtends(i1)
            Next
        End If
        For i1 = 0 To UBound(buf)
            If buf(i1) = "*." Then
                Continue For
            End If
            Try
                ' The pattern is applied to folder names first: only subfolders of strPath whose
                ' names match it are searched, and files lying directly in strPath are not listed.
                ' Inside each such folder the same pattern selects files, through its whole tree
                ' when bolSubFolder is True.
                strSubFolders = Directory.GetDirectories(strPath, buf(i1), System.IO.SearchOption.TopDirectoryOnly)
                If strSubFolders.Length = 0 Then
                    Continue For
                End If
                For i2 = 0 To strSubFolders.Length - 1

                    If bolSubFolder = True Then
                        dirFiles = Directory.GetFiles(strSubFolders(i2), buf(i1), System.IO.SearchOption.AllDirectories)
                    Else
                        dirFiles = Directory.GetFiles(strSubFolders(i2), buf(i1), System.IO.SearchOption.TopDirectoryOnly)
                    End If
                    If dirFiles.Length = 0 Then
                        Continue For
                    End If
                    ' Paths are appended after the i4 already stored; i4 is the running total, and
                    ' the result is ok exactly when it ends above zero.
                    ReDim Preserve rFileNms(i4 + UBound(dirFiles))
                    For i3 = 0 To UBound(dirFiles)
                        rFileNms(i4 + i3) = dirFiles(i3)
                    Next
                    i4 = i4 + UBound(dirFiles) + 1

                Next i2
            Catch ex As Exception
                rMsg = "pGetPath2FileListNetA.でエラーがありました."
                rMsg = rMsg & vbCrLf & " " & ex.Message
                rMsg = rMsg & vbCrLf & "のエラーがありました."
                MessageBox.Show(rMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try


        Next
        If i4 = 0 Then
            rRetCode = eRetCode.failed
        Else
            rRetCode = eRetCode.ok
        End If

        Return rRetCode
    End Function
    Public Function pGetPath2FileListNetAInfo(strPath As String,
                                              ByRef rFileinf() As pinfFile,
                                              Optional ByRef rTimeSecond As Double = 0.0,
                                              Optional bolSubFolder As Boolean = False,
                                              Optional strExtend As String = "",
                                              Optional bolSaiki As Boolean = False,
                                              Optional bolWaitMode As Boolean = True,
                                              Optional lblMessage As Object = Nothing,
                                              Optional datWhere As Date = #12:00:00 AM#,
                                              Optional ByRef rMsg As String = "") As eRetCode
        Dim rRetCode As eRetCode = eRetCode.failed
        Dim i1 As Integer = 0
        Dim i2 As Integer = 0
        Dim i3 As Integer = 0
        Dim i4 As Integer = 0


        Dim buf() As String = Nothing
        Dim strExtends() As String = Nothing
        Dim strSubFolders() As String = Nothing
        Dim dirFiles() As String = Nothing
        If strExtend = "" Then
            ReDim buf(0)
            buf(0) = "*.*"
        Else
            If Mid(strExtend, LenB(strExtend), 1) = "," Then
                strExtend = Mid(strExtend, 1, LenB(strExtend) - 1)
            End If
            strExtends = Split(strExtend, ",")
            ReDim buf(UBound(strExtends))
            For i1 = 0 To UBound(strExtends)
                buf(i1) = "*." + strExtends(i1)
            Next
        End If
        For i1 = 0 To UBound(buf)
            If buf(i1) = "*." Then
                Continue For
            End If
            Try
                ' 自路線ファイル
                dirFiles = Directory.GetFiles(strPath, buf(i1), System.IO.SearchOption.TopDirectoryOnly)
                If dirFiles.Length = 0 Then
                Else
                    ReDim Preserve rFileinf(i4 + dirFiles.Length - 1)
                    For i3 = 0 To dirFiles.Length - 1
                        rFileinf(i4 + i3) = pGetFileInfo(dirFiles(i3), False, True)
                    Next
                    i4 = i4 + dirFiles.Length
                End If

                ' サブのルートに有るファイル
                strSubFolders = Directory.GetDirectories(strPath, buf(i1), System.IO.SearchOption.TopDirectoryOnly)
                If strSubFolders.Length = 0 Then
                Else
                    For i2 = 0 To strSubFolders.Length - 1

                        If bolSubFolder = True Then
                            dirFiles = Directory.GetFiles(strSubFolders(i2), buf(i1), System.IO.SearchOption.AllDirectories)
                        Else
                            dirFiles = Directory.GetFiles(strSubFolders(i2), buf(i1), System.IO.SearchOption.TopDirectoryOnly)
                        End If
                        If dirFiles.Length = 0 Then
                            Continue For
                        End If
                        ReDim Preserve rFileinf(i4 + UBound(dirFiles))
                        For i3 = 0 To UBound(dirFiles)
                            rFileinf(i4 + i3) = pGetFileInfo(dirFiles(i3), False, True)
                        Next
                        i4 = i4 + UBound(dirFiles) + 1

                    Next i2
                End If
            Catch ex As Exception
                rMsg = "pGetPath2FileListNetA.でエラーがありました."
                rMsg = rMsg & vbCrLf & " " & ex.Message
                rMsg = rMsg & vbCrLf & "のエラーがありました."
                MessageBox.Show(rMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try


        Next
        If i4 = 0 Then
            rRetCode = eRetCode.failed
        Else
            rRetCode = eRetCode.ok
        End If

        Return rRetCode
    End Function
    Public Function pGetPath2FileFullNameListNet(strPath As String, ByRef rfileFull() As String, ByRef rTimeSecond As Double, Optional bolSubFolder As Boolean = False, Optional strExtend As String = "", Optional bolSaiki As Boolean = False, Optional bolWaitMode As Boolean = True, Optional lblMessage As Object = Nothing, Optional datWhere As Date = #12:00:00 AM#) As eRetCode
        Dim rRetCode As eRetCode = eRetCode.failed
        Dim i1 As Integer = 0
        Dim i2 As Integer = 0
        Dim i3 As Integer = 0
        Dim buf() As String = Nothing
        Dim strExtends() As String = Nothing
        If strExtend = "" Then
            ReDim buf(0)
            buf(0) = "*.*"
        Else
            If Mid(strExtend, LenB(strExtend), 1) = "," Then
                strExtend = Mid(strExtend, 1, LenB(strExtend) - 1)
            End If
            strExtends = Split(strExtend, ",")
            ReDim buf(UBound(strExtends))
            For i1 = 0 To UBound(strExtends)
                buf(i1) = "*." + strExtends(i1)
            Next
        End If
        ' The output starts as an empty array, so a call without hits returns zero elements rather
        ' than earlier data.
        rfileFull = New String() {}
        For i1 = 0 To UBound(buf)
            If buf(i1) = "*." Then
                Continue For
            End If
            Try
                If bolSubFolder = True Then
                    ' Each pattern's result is added to those of the patterns before it.
                    rfileFull = rfileFull.Concat(Directory.GetFiles(strPath, buf(i1), System.IO.SearchOption.AllDirectories)).ToArray
                Else
                    rfileFull = rfileFull.Concat(Directory.GetFiles(strPath, buf(i1), System.IO.SearchOption.TopDirectoryOnly)).ToArray
                End If
                ' The length test is on the running total, so once an earlier pattern found files
                ' every later pattern also sets ok.
                If rfileFull.Length = 0 Then
                    Continue For
                End If
                rRetCode = eRetCode.ok
            Catch ex As Exception
                Dim strMsg As String = ""
                strMsg = "pGetPath2FileFullNameListNet.でエラーがありました."
                strMsg = strMsg & vbCrLf & " " & ex.Message
                strMsg = strMsg & vbCrLf & "のエラーがありました."
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        Next

        Return rRetCode
    End Function
    Public Function pGetPath2FileFullNameListNetEnum(strPath As String, ByRef rfileFull() As String, ByRef rTimeSecond As Double, Optional bolSubFolder As Boolean = False, Optional strExtend As String = "", Optional bolSaiki As Boolean = False, Optional bolWaitMode As Boolean = True, Optional lblMessage As Object = Nothing, Optional datWhere As Date = #12:00:00 AM#) As eRetCode
        Dim rRetCode As eRetCode = eRetCode.failed

        Dim buf() As String = Nothing
        Dim intMaxBuf As Integer = -1
        Dim strFiles() As String = Nothing
        Dim intCnt As Integer = 0
        Dim intCnt2 As Integer = 0
        Dim dblCnt As Double = -1
        Dim etor As IEnumerable(Of String) = Nothing
        Dim StrFolderWork As String = ""
        Dim lowerStr() As String = Nothing
        Dim strExtendWork As String = ""
        Dim bolOK As Boolean = False
        ' Here extensions are kept bare and lower-case, e.g. TXT,csv gives txt and csv, and files
        ' are matched by comparing their own extension rather than by a search pattern; intMaxBuf
        ' of -1 means no filter.
        If strExtend = "" Then
            ReDim buf(0)
            buf(0) = "*.*"
            intMaxBuf = -1
        Else
            If Mid(strExtend, LenB(strExtend), 1) = "," Then
                strExtend = Mid(strExtend, 1, LenB(strExtend) - 1)
            End If
            lowerStr = Split(strExtend, ",")
            intMaxBuf = lowerStr.Length - 1
            ReDim buf(intMaxBuf)
            For intCnt = 0 To intMaxBuf
                buf(intCnt) = lowerStr(intCnt).ToLower

            Next
        End If
        ' The array starts with one empty slot and dblCnt at -1, so the first hit lands in slot 0;
        ' with no hits the caller gets a single Nothing element and failed.
        ReDim rfileFull(0)
        ' トップフォルダパスから、配下のファイル一覧を取得する
        strFiles = Directory.GetFiles(strPath, "*", System.IO.SearchOption.TopDirectoryOnly)
        Try
            For intCnt = 0 To strFiles.Length - 1
                If intMaxBuf = -1 Then
                    bolOK = True
                Else
                    bolOK = False
                    '拡張子を取得する
                    strExtendWork = pGetFileName2ExtendNameNet(strFiles(intCnt)).ToLower

                    ' もし拡張⼦があったら、拡張⼦部だけを別の変数に⼊れる
                    ' もし拡張⼦がなかったら、空の⽂字列を別の変数に⼊れる
                    For intCnt2 = 0 To intMaxBuf
                        If strExtendWork = buf(intCnt2) Then
                            bolOK = True
                            Exit For
                        End If
                    Next
                End If
                If bolOK = True Then
                    dblCnt += 1
                    ReDim Preserve rfileFull(dblCnt)
                    rfileFull(dblCnt) = strFiles(intCnt)
                End If
            Next
        Catch ex As Exception

        End Try

        ' フォルダを順に処理
        If bolSubFolder = True Then
            ' Each immediate subfolder is walked with AllDirectories, so bolSubFolder covers the
            ' whole tree below strPath, with the same extension filter.
            etor = Directory.EnumerateDirectories(strPath, "*", System.IO.SearchOption.TopDirectoryOnly)
            For Each StrFolderWork In etor
                Dim di As New IO.DirectoryInfo(StrFolderWork)
                ' NOTE: 検索オプションに注意
                For Each fi As System.IO.FileInfo In di.EnumerateFiles("*", System.IO.SearchOption.AllDirectories)

                    bolOK = False
                    '拡張子を取得する
                    strExtendWork = pGetFileName2ExtendNameNet(fi.Name).ToLower

                    If intMaxBuf = -1 Then
                        bolOK = True
                    Else

                        ' もし拡張⼦があったら、拡張⼦部だけを別の変数に⼊れる
                        ' もし拡張⼦がなかったら、空の⽂字列を別の変数に⼊れる
                        For intCnt2 = 0 To intMaxBuf
                            If strExtendWork = buf(intCnt2) Then
                                bolOK = True
                                Exit For
                            End If
                        Next
                    End If
                    If bolOK = True Then
                        dblCnt += 1
                        ReDim Preserve rfileFull(dblCnt)
                        rfileFull(dblCnt) = fi.FullName
                    End If
                Next fi
            Next ' StrFolderWork
        End If

        If dblCnt >= 0 Then
            rRetCode = eRetCode.ok
        End If

        Return rRetCode
    End Function
    ''' <summary>
    ''' rfileFull must already be a List: results are added to it and it is never cleared.
    ''' lblMessage is late-bound, so any object with visible and text members works; its state is
    ''' saved below and restored at the end.
    ''' </summary>
    Public Function pGetPath2FileFullNameListNetEnumerateFiles(strPath As String, ByRef rfileFull As List(Of String), ByRef rTimeSecond As Double, Optional bolSubFolder As Boolean = False, Optional strExtend As String = "", Optional bolSaiki As Boolean = False, Optional bolWaitMode As Boolean = True, Optional lblMessage As Object = Nothing, Optional datWhere As Date = #12:00:00 AM#) As eRetCode
        Dim rRetCode As eRetCode = eRetCode.failed

        Dim intCnt As Integer = 0
        Dim intCnt2 As Integer = 0
        Dim lngCnt As Long = 0
        Dim intMaxBuf As Integer = 0

        Dim buf() As String = Nothing
        Dim strExtends() As String = Nothing
        Dim etor As IEnumerable(Of String) = Nothing
        Dim strWork() As String = Nothing

        Dim pinfF As pinfFile
        pinfF = Nothing

        Dim dtStart As Double = 0
        Dim dtEnd As Double = 0
        Dim bolGetMsg As Boolean = False
        Dim bolGetMsgValue As Boolean = False
        Dim strGetMsgStart As String = ""
        Dim strExtendWork As String = ""
        Dim bolExtend As Boolean = False
        Dim bolOK As Boolean = False

        Dim strMsg As String = ""
        If strExtend = "" Then
            ReDim buf(0)
            ' Without a filter the pattern is *; with one, buf holds bare lower-case extensions.
            buf(0) = "*"

        Else
            bolExtend = True
            If Mid(strExtend, LenB(strExtend), 1) = "," Then
                strExtend = Mid(strExtend, 1, LenB(strExtend) - 1)
            End If
            strExtends = Split(strExtend, ",")
            ReDim buf(UBound(strExtends))
            For intCnt = 0 To UBound(strExtends)
                buf(intCnt) = strExtends(intCnt).ToLower
            Next
        End If
        If Not IsNothing(lblMessage) Then
            bolGetMsg = True
            bolGetMsgValue = lblMessage.visible
            lblMessage.visible = True
            strGetMsgStart = lblMessage.text
            ' DoEvents lets the label repaint while the long scan runs on the UI thread.
            Application.DoEvents()
        End If

        Try
            For intCnt = 0 To buf.Length - 1
                ' An extension in buf is searched as "*." & extension.
                If bolSubFolder = False Then

                    ' Both branches search the top folder only; subfolders are handled separately
                    ' below.
                    strWork = Directory.GetFiles(strPath, If(bolExtend, "*." & buf(intCnt), buf(intCnt)), System.IO.SearchOption.TopDirectoryOnly)
                Else
                    strWork = Directory.GetFiles(strPath, If(bolExtend, "*." & buf(intCnt), buf(intCnt)), System.IO.SearchOption.TopDirectoryOnly)
                End If
                If strWork.Length = 0 Then
                    Continue For
                End If
                For intCnt2 = 0 To strWork.Length - 1
                    rfileFull.Add(strWork(intCnt2))
                Next
            Next
            ' ok is set once the top folder was read, even when it matched nothing.
            rRetCode = eRetCode.ok
        Catch ex As Exception
            strMsg = "pGetPath2FileFullNameListNetEnumerateFiles.TopFolder.でエラーがありました."
            strMsg = strMsg & vbCrLf & " " & ex.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        ' フォルダを順に処理
        If bolSubFolder = False Then
        Else
            Try
                etor = Directory.EnumerateDirectories(strPath, "*", System.IO.SearchOption.TopDirectoryOnly)

                For Each StrFolderWork As String In etor
                    ' An error in one subfolder, such as denied access, skips only that folder and
                    ' the loop goes on.
                    Try
                        If bolGetMsg = True Then
                            lblMessage.text = "[..\" & pGetFilePathName2FileNameNet(StrFolderWork) & "]処理中..."
                            lblMessage.visible = True
                            Application.DoEvents()
                        End If

                        ' Each subfolder tree is read in one GetFiles call; the label shows the
                        ' folder name and then its file count, e.g. [..\docs]-(1,234).
                        strWork = Directory.GetFiles(StrFolderWork, "*", System.IO.SearchOption.AllDirectories)
                        If strWork.Length = 0 Then
                            Continue For
                        End If
                        If bolGetMsg = True Then
                            lblMessage.text = "[..\" & pGetFilePathName2FileNameNet(StrFolderWork) & "]-" & "(" & strWork.Length.ToString("#,##0") & ")"

                            lblMessage.visible = True
                            Application.DoEvents()
                        End If
                        For lngCnt = 0 To strWork.Length - 1
                            bolOK = False
                            ' Files below the top folder are filtered by comparing extensions,
                            ' because the search itself used *.
                            If bolExtend = False Then
                                bolOK = True
                            Else
                                '拡張子を取得する
                                strExtendWork = pGetFileName2ExtendNameNet(strWork(lngCnt)).ToLower
                                For intCnt = 0 To buf.Length - 1

                                    ' もし拡張⼦があったら、拡張⼦部だけを別の変数に⼊れる
                                    ' もし拡張⼦がなかったら、空の⽂字列を別の変数に⼊れる

                                    If buf(intCnt) = strExtendWork Then
                                        bolOK = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If bolOK = False Then
                                Continue For
                            End If
                            rfileFull.Add(strWork(lngCnt))

                        Next

                    Catch ex As Exception

                    End Try
                Next ' StrFolderWork
                rRetCode = eRetCode.ok
            Catch ex As Exception
                strMsg = "pGetPath2FileFullNameListNetEnumerateFiles.SubFolder.でエラーがありました."
                strMsg = strMsg & vbCrLf & " " & ex.Message
                strMsg = strMsg & vbCrLf & "のエラーがありました."
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End If
        ' The label gets back the visibility and text it had before the call.
        If bolGetMsg = True Then
            lblMessage.visible = bolGetMsgValue
            lblMessage.text = strGetMsgStart
            Application.DoEvents()
        End If


        Return rRetCode
    End Function
    ''' <summary>
    ''' FileList
    ''' </summary>
    Public Function pGetPath2FileList(strPath As String, ByRef rInfFiles() As pinfFile, ByRef rTimeSecond As Double, Optional bolSubFolder As Boolean = False, Optional strExtend As String = "", Optional bolSaiki As Boolean = False, Optional bolWaitMode As Boolean = True, Optional lblMessage As Object = Nothing, Optional datWhere As Date = #12:00:00 AM#) As eRetCode
        ' Recursive listing: the outer call (bolSaiki False) resets rInfFiles, the cancel flag and
        ' the timer, while each nested call (bolSaiki True) receives the parent's buffer pinfF as
        ' rInfFiles and appends its hits to it.
        Dim FullName As String = ""
        Dim BufNO As Integer = 0
        Dim intNo As Integer = 0
        Dim pinfF() As pinfFile

        Dim pinfWorkF As New pinfFile
        Dim pos As Integer = -1
        Dim i As Integer = 0
        Dim extend() As String

        Dim bolExtend As Boolean = False
        Dim bolHit As Boolean = False

        Dim bolGetDay As Boolean = False
        Dim datFrom As Date = Nothing
        Dim datTo As Date = Nothing
        Dim TimeSecondWork As Double = 0.0
        Dim RetCodeWork As eRetCode
        Dim bolChkWhere As Boolean = False
        Dim datWhereDate As Date = Now()
        Dim datWhereSet As Date = CType("00:00:00", Date)

        Dim bolGetMsg As Boolean = False

        ' A still-set pStopFileSerch makes the call fail before the reset further down, so a
        ' cancelled search must be cleared by whoever set it before a new one will run.
        If pStopFileSerch = True Then
            Return eRetCode.failed
        End If
        If Not IsNothing(lblMessage) Then
            bolGetMsg = True
            lblMessage.Text = "Serch : " & strPath
            lblMessage.refresh()
        End If
        ' datWhere is a Date value, so IsNothing is False here; the filter is switched off instead
        ' when its date equals that of the time-only literal 00:00:00, which is also the default
        ' argument.
        If Not IsNothing(datWhere) Then
            bolChkWhere = True
            datWhereDate = datWhere.Date
            If datWhereSet = datWhereDate Then
                bolChkWhere = False
            End If
        End If
        ReDim pinfF(0)
        ReDim extend(0)
        rTimeSecond = 0
        ' Extensions are lower-cased and split on commas without trimming, so each must equal
        ' pinfFile.Extend exactly, e.g. txt,csv; a space after a comma makes that entry never
        ' match.
        If strExtend <> "" Then
            strExtend = LCase(strExtend)
            bolExtend = True
            extend = Split(strExtend, ",")
        End If
        pos = -1
        If bolSaiki = False Then
            ReDim rInfFiles(0)
            datFrom = Now
            pStopFileSerch = False
            Application.DoEvents()
        End If
        Try

            Dim strFiles As String() = Directory.GetFiles(strPath)
            For i = 0 To UBound(strFiles)
                FullName = strFiles(i)
                ' pGetFileInfo also reads version data and, with bolWaitMode, sleeps 20 ms per
                ' file.
                pinfWorkF = pGetFileInfo(FullName, bolWaitMode, True)
                If pinfWorkF.retCode = eRetCode.failed Then
                Else
                    bolHit = False
                    If bolExtend = False Then
                        bolHit = True
                    Else
                        For intNo = 0 To UBound(extend)
                            If pinfWorkF.Extend = extend(intNo) Then
                                ' 検索対象
                                bolHit = True
                                Exit For
                            End If
                        Next
                    End If
                    If bolHit = True And bolChkWhere = True Then
                        ' Keeps files last written on or before the datWhere day: a file written
                        ' the day after compares greater and is dropped.
                        bolGetDay = System.DateTime.Compare(pinfWorkF.DateWrite.Date, datWhereDate.Date) > 0
                        If bolGetDay = True Then
                            bolHit = False
                        End If
                    End If
                    If bolHit = True Then
                        pos = pos + 1
                        ReDim Preserve pinfF(pos)
                        pinfF(pos) = pinfWorkF
                        ' The label shows the current file only on every tenth hit, at pos 0, 10,
                        ' 20 and so on.
                        If pos Mod 10 = 0 Then
                            If bolGetMsg = True Then
                                lblMessage.Text = "Files : " & FullName
                            End If
                        End If
                    End If
                End If
                If pStopFileSerch = True Then
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        If bolSubFolder = True Then
            Try
                For Each DirName As String In Directory.GetDirectories(strPath)
                    Dim a_info As IO.FileAttributes = File.GetAttributes(DirName)
                    If (a_info And IO.FileAttributes.Directory) = IO.FileAttributes.Directory Then
                        ' The nested call writes its hits into pinfF behind those already there,
                        ' so pos moves to the new upper bound when it reports any.
                        mRetVal = pGetPath2FileList(DirName, pinfF, TimeSecondWork, bolSubFolder, strExtend, True, bolWaitMode, lblMessage, datWhere)
                        If mRetVal = eRetCode.ok Then
                            pos = UBound(pinfF)
                        End If
                    Else
                        ' An entry whose attributes lack the Directory flag has its files filtered
                        ' here without recursion.
                        Dim dirFiles As String() = Directory.GetFiles(DirName)
                        For i = 0 To UBound(dirFiles)
                            FullName = dirFiles(i)
                            pinfWorkF = pGetFileInfo(FullName, bolWaitMode, True)
                            If pinfWorkF.retCode = eRetCode.ok Then
                                bolHit = False
                                If bolExtend = False Then
                                    bolHit = True
                                Else
                                    For intNo = 0 To UBound(extend)
                                        If pinfWorkF.Extend = extend(intNo) Then
                                            ' 検索対象
                                            bolHit = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                If bolHit = True And bolChkWhere = True Then
                                    bolGetDay = System.DateTime.Compare(pinfWorkF.DateWrite.Date, datWhereDate) > 0
                                    If bolGetDay = True Then
                                        bolHit = False
                                    End If
                                End If
                                If bolHit = True Then
                                    pos = pos + 1
                                    ReDim Preserve pinfF(pos)
                                    pinfF(pos) = pinfWorkF
                                End If
                            End If
                            If pStopFileSerch = True Then
                                Exit For
                            End If
                        Next
                    End If
                    If pStopFileSerch = True Then
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        End If

        If pos >= 0 Then
            Dim i2 As Integer
            If bolSaiki = True Then
                Try
                    ' A default record's Name is Nothing, which VB's = treats as equal to an empty
                    ' string, so an empty buffer is filled from slot 0 rather than after the
                    ' placeholder. A buffer holding 2 hits plus 3 from here gives slots 0..4.
                    If rInfFiles(0).Name = "" Then
                        i2 = -1
                    Else
                        i2 = UBound(rInfFiles)
                    End If
                Catch ex As Exception

                End Try
            Else
                i2 = -1
            End If

            For i = 0 To pos
                i2 = i2 + 1
                ReDim Preserve rInfFiles(i2)
                rInfFiles(i2) = pinfF(i)
            Next
        End If
        If bolSaiki = False Then
            datTo = Now
            ' Elapsed time is in whole seconds from DateDiff and is measured only by the outer
            ' call.
            rTimeSecond = DateDiff(DateInterval.Second, datFrom, datTo)
        End If
        ' Nested calls report ok whenever they found something, even after a stop; the outer call
        ' reports failed when the stop flag is set, although rInfFiles already holds what was
        ' found.
        If bolSaiki = True Then
            If pos >= 0 Then
                Return eRetCode.ok
            Else
                Return eRetCode.failed
            End If
        Else
            If pStopFileSerch = True Then
                Return eRetCode.failed
            End If
            If pos >= 0 Then
                Return eRetCode.ok
            Else
                Return eRetCode.failed
            End If
        End If
    End Function
    ''' <summary>
    ''' FileList
    ''' </summary>
    Public Function pGetPath2MatchFileList(strPath As String, ByRef rInfFiles() As pinfFile, ByRef rTimeSecond As Double, Optional bolSubFolder As Boolean = False, Optional strMatchFile As String = "", Optional bolSaiki As Boolean = False, Optional bolWaitMode As Boolean = True, Optional lblMessage As Object = Nothing, Optional datWhere As Date = #12:00:00 AM#) As eRetCode
        Dim FullName As String = ""
        Dim BufNO As Integer = 0
        Dim intNo As Integer = 0
        Dim pinfF() As pinfFile

        Dim pinfWorkF As New pinfFile
        Dim pos As Integer = -1
        Dim i As Integer = 0
        Dim extend() As String

        Dim bolExtend As Boolean = False
        Dim bolHit As Boolean = False

        Dim bolGetDay As Boolean = False
        Dim datFrom As Date = Nothing
        Dim datTo As Date = Nothing
        Dim TimeSecondWork As Double = 0.0
        Dim RetCodeWork As eRetCode
        Dim bolChkWhere As Boolean = False
        Dim datWhereDate As Date = Now()
        Dim datWhereSet As Date = CType("00:00:00", Date)

        If pStopFileSerch = True Then
            Return eRetCode.failed
        End If
        ' Unlike pGetPath2FileList, progress shows only the folder being searched.
        If Not IsNothing(lblMessage) Then
            lblMessage.Text = "Serch : " & strPath
            lblMessage.refresh()
            Application.DoEvents()
        End If
        If Not IsNothing(datWhere) Then
            bolChkWhere = True
            datWhereDate = datWhere.Date
            If datWhereSet = datWhereDate Then
                bolChkWhere = False
            End If
        End If
        ReDim pinfF(0)
        rTimeSecond = 0
        pos = -1
        If bolSaiki = False Then
            ReDim rInfFiles(0)
            datFrom = Now
            pStopFileSerch = False
            Application.DoEvents()
        End If
        Try

            ' Same flow as pGetPath2FileList, but files are picked by the search pattern
            ' strMatchFile, such as *.log or report*, and every readable match is a hit before the
            ' date filter.
            Dim strFiles As String() = Directory.GetFiles(strPath, strMatchFile)
            For i = 0 To UBound(strFiles)
                FullName = strFiles(i)
                pinfWorkF = pGetFileInfo(FullName, bolWaitMode, True)
                If pinfWorkF.retCode = eRetCode.ok Then
                    bolHit = True
                Else
                    bolHit = False
                End If
                If bolHit = True And bolChkWhere = True Then
                    bolGetDay = System.DateTime.Compare(pinfWorkF.DateWrite.Date, datWhereDate.Date) > 0
                    If bolGetDay = True Then
                        bolHit = False
                    End If
                End If
                If bolHit = True Then
                    pos = pos + 1
                    ReDim Preserve pinfF(pos)
                    pinfF(pos) = pinfWorkF
                End If
                If pStopFileSerch = True Then
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        If bolSubFolder = True Then
            Try
                For Each DirName As String In Directory.GetDirectories(strPath)
                    Dim a_info As IO.FileAttributes = File.GetAttributes(DirName)
                    If (a_info And IO.FileAttributes.Directory) = IO.FileAttributes.Directory Then
                        ' Nested calls get the same pattern and date and append into pinfF as in
                        ' pGetPath2FileList.
                        mRetVal = pGetPath2MatchFileList(DirName, pinfF, TimeSecondWork, bolSubFolder, strMatchFile, True, bolWaitMode, lblMessage, datWhere)
                        If mRetVal = eRetCode.ok Then
                            pos = UBound(pinfF)
                        End If
                    Else
                        Dim dirFiles As String() = Directory.GetFiles(DirName, strMatchFile)
                        For i = 0 To UBound(dirFiles)
                            FullName = dirFiles(i)
                            pinfWorkF = pGetFileInfo(FullName, bolWaitMode, True)
                            If pinfWorkF.retCode = eRetCode.ok Then
                                bolHit = True
                                If bolHit = True And bolChkWhere = True Then
                                    bolGetDay = System.DateTime.Compare(pinfWorkF.DateWrite.Date, datWhereDate) > 0
                                    If bolGetDay = True Then
                                        bolHit = False
                                    End If
                                End If
                                If bolHit = True Then
                                    pos = pos + 1
                                    ReDim Preserve pinfF(pos)
                                    pinfF(pos) = pinfWorkF
                                End If
                            End If
                            If pStopFileSerch = True Then
                                Exit For
                            End If
                        Next
                    End If
                    If pStopFileSerch = True Then
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        End If

        If pos >= 0 Then
            Dim i2 As Integer
            If bolSaiki = True Then
                Try
                    If rInfFiles(0).Name = "" Then
                        i2 = -1
                    Else
                        i2 = UBound(rInfFiles)
                    End If
                Catch ex As Exception

                End Try
            Else
                i2 = -1
            End If

            For i = 0 To pos
                i2 = i2 + 1
                ReDim Preserve rInfFiles(i2)
                rInfFiles(i2) = pinfF(i)
            Next
        End If
        If bolSaiki = False Then
            datTo = Now
            rTimeSecond = DateDiff(DateInterval.Second, datFrom, datTo)
        End If
        If bolSaiki = True Then
            If pos >= 0 Then
                Return eRetCode.ok
            Else
                Return eRetCode.failed
            End If
        Else
            If pStopFileSerch = True Then
                Return eRetCode.failed
            End If
            If pos >= 0 Then
                Return eRetCode.ok
            Else
                Return eRetCode.failed
            End If
        End If
    End Function

    ''' <summary>
    ''' Collects folder paths depth-first, each folder before its own subfolders, e.g. A, A\A1, B.
    ''' bolMoto False starts a new list; True, used by the recursion, appends after the current
    ''' upper bound.
    ''' </summary>
    Public Function pGetPath2PathList(strPathRoot As String, ByRef rPath() As String, bolMoto As Boolean, Optional bolGetSubPath As Boolean = False) As eRetCode
        Dim retCode As eRetCode = eRetCode.ok
        Dim strFullName As String = ""
        Dim i1 As Integer = -1
        Dim i2 As Integer = 0
        If bolMoto = False Then
            ' The single empty slot is overwritten by the first folder, since i1 starts at -1.
            ReDim rPath(0)
            rPath(0) = ""
            i1 = -1
        Else
            i1 = UBound(rPath)
        End If
        Try
            For Each DirName As String In Directory.GetDirectories(strPathRoot)
                i1 = i1 + 1
                ReDim Preserve rPath(i1)
                rPath(i1) = DirName
                If bolGetSubPath = True Then
                    pGetPath2PathList(DirName, rPath, True, True)
                    ' After the nested call has appended, i1 follows the new upper bound so the
                    ' next sibling goes after those entries.
                    i1 = UBound(rPath)
                End If
            Next
        Catch ex As Exception
        End Try
        ' Only the outer call can return failed, when it found no folder; an unreadable folder is
        ' skipped silently.
        If bolMoto = False Then
            If i1 = -1 Then
                retCode = eRetCode.failed
            End If
        End If
        Return retCode
    End Function
    ''' <summary>
    ''' IniファイルのＰＡＴＨ
    ''' </summary>
    Public Function pGetIniFileNameFull() As String
        Dim strPath As String
        Dim strIniName As String

        ' The folder comes from basComm.pPath2GalratecAppSettingDataRoute and is created before
        ' use. The file is named after the exe, e.g. "App.exe" gives "App.ini".
        strPath = basComm.pPath2GalratecAppSettingDataRoute
        strIniName = pGetApp2RouteExecuteName() & ".ini"
        pCreatePath(strPath)

        Return pAdd_PathFile(strPath, strIniName)
    End Function
    Public Function pAPIGetIni(ByVal strSectionName As String, ByVal strKeyName As String) As String

        ' 255-character buffer; the API copies the value, or the empty default for a missing key,
        ' followed by a null character.
        Dim strPBuffer As String = Space(255)
        Dim strpWork As String = ""
        Dim pRetVal As Integer = 0

        If miniFileName = "" Then
            miniFileName = pGetIniFileNameFull()
        End If

        pRetVal = CInt(GetPrivateProfileString(strSectionName, strKeyName, strpWork, strPBuffer, Len(strPBuffer), miniFileName))

        If strPBuffer <> "" Then
            ' The buffer starts as spaces and is never empty, so the value is always cut at the
            ' first null: abc, a null and trailing spaces give abc.
            strPBuffer = Left(strPBuffer, InStr(strPBuffer, vbNullChar) - 1)
        End If
        Return strPBuffer

    End Function
    ''' <summary>
    ''' 設定ファイルへデータを保存する
    ''' </summary>
    Public Function pAPISaveIni(ByVal strSectionName As String, ByVal strKeyName As String, ByVal strData As String) As eRetCode
        Dim pRetVal As Integer = 0

        If miniFileName = "" Then
            miniFileName = pGetIniFileNameFull()
        End If

        ' A zero result from the API means the write failed.
        pRetVal = WritePrivateProfileString(strSectionName, strKeyName, strData, miniFileName)
        If pRetVal = 0 Then
            Return eRetCode.failed
        End If

        Return eRetCode.ok
    End Function

    Public Function pFileCopy(strfileFrom As String, strFileTo As String, Optional bolReplace As Boolean = True) As eRetCode
        Dim rRetCode As eRetCode = eRetCode.failed
        Dim bolOK As Boolean = True
        ' An existing target with bolReplace False gives failed without copying; otherwise Copy
        ' overwrites. The assignments to pFileCopy inside are replaced by the last line, so the
        ' result is rRetCode.
        Try
            'Copy the file to the new location.
            pRetVal = pChk_File(strFileTo)
            If pRetVal = eRetCode.ok Then
                If bolReplace = False Then
                    bolOK = False
                    pFileCopy = eRetCode.failed
                Else
                    bolOK = True
                End If
            Else
            End If
            If bolOK = False Then
            Else
                System.IO.File.Copy(strfileFrom, strFileTo, True)
                rRetCode = eRetCode.ok
            End If
        Catch ex As Exception
            pFileCopy = eRetCode.failed
        End Try

        pFileCopy = rRetCode
    End Function
    ''' <summary>
    ''' ファイル存在なら削除後のコピー
    ''' </summary>
    Public Function pFileDeleteCopy(strfileFrom As String, strFileTo As String) As eRetCode
        ' An existing target is deleted first because the Copy below does not overwrite; if that
        ' delete fails, Copy throws and the result is failed.
        pRetVal = pChk_File(strFileTo)
        If pRetVal = eRetCode.ok Then
            pRetVal = pFileDelete(strFileTo)
        Else
        End If
        Try
            'Copy the file to the new location.
            System.IO.File.Copy(strfileFrom, strFileTo)
            pFileDeleteCopy = eRetCode.ok
        Catch ex As Exception
            pFileDeleteCopy = eRetCode.failed
        End Try
    End Function
    Public Function pFileChkDelete(strFile As String, Optional ByRef rErrMsg As String = "") As eRetCode
        Dim rRetCode As eRetCode = eRetCode.failed
        ' A missing file gives failed, whereas pFileDelete alone reports ok for it.
        rRetCode = pChk_File(strFile)

        If rRetCode = eRetCode.failed Then
            Return rRetCode
        End If

        rRetCode = pFileDelete(strFile, rErrMsg)
        Return rRetCode
    End Function
    Public Function pFileDelete(strfile As String, Optional ByRef rErrMsg As String = "") As eRetCode
        Dim rRetCode As eRetCode = eRetCode.failed

        ' Without a wildcard File.Delete is used, which does not fail for a file that is already
        ' gone, so the result is ok then too.
        If strfile.IndexOf("*") = -1 Then

            Try
                System.IO.File.Delete(strfile)
                rRetCode = eRetCode.ok
            Catch ex As Exception
                rErrMsg = ex.Message
                rRetCode = eRetCode.failed
            End Try
        Else
            Dim shfo As NativeMethods.SHFILEOPSTRUCT
            shfo = New NativeMethods.SHFILEOPSTRUCT

            ' A pattern such as C:\tmp\*.log goes to the shell delete with no progress,
            ' confirmation or error UI; FOF_ALLOWUNDO is absent, so files are removed rather than
            ' recycled.
            shfo.wFunc = NativeMethods.FileFuncFlags.FO_DELETE
            shfo.fFlags = NativeMethods.FILEOP_FLAGS.FOF_NOERRORUI Or NativeMethods.FILEOP_FLAGS.FOF_SILENT Or NativeMethods.FILEOP_FLAGS.FOF_NOCONFIRMATION
            ' pFrom is a list ended by two nulls: one is appended here and the marshaller adds the
            ' string terminator.
            shfo.pFrom = strfile & vbNullChar


            Dim iRet As Integer = NativeMethods.SHFileOperation(shfo)
            If iRet = 0 Then
                rRetCode = eRetCode.ok
            Else
                ' A nonzero shell result is handed back as text in rErrMsg.
                rErrMsg = iRet.ToString
                rRetCode = eRetCode.failed
            End If
        End If
        Return rRetCode
    End Function

    Public Function pFileDeleteDustBox(strfile As String) As eRetCode
        Try
            ' AllDialogs shows the shell confirmation and progress; cancelling raises an
            ' exception, so a cancel also returns failed.
            My.Computer.FileSystem.DeleteFile(strfile, Microsoft.VisualBasic.FileIO.UIOption.AllDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            pFileDeleteDustBox = eRetCode.ok
        Catch ex As Exception
            pFileDeleteDustBox = eRetCode.failed
        End Try
    End Function
    Public Function pFolderFileDelete(strPath As String) As eRetCode
        Dim rRetCode As eRetCode = eRetCode.ok

        ' Only files directly in strPath are deleted; a file that resists sets failed while the
        ' rest are still tried. GetFiles sits outside the Try, so a missing folder throws.
        For Each strFullName As String In System.IO.Directory.GetFiles(strPath)
            Try
                System.IO.File.Delete(strFullName)
            Catch ex As Exception
                rRetCode = eRetCode.failed
            End Try
        Next

        Return rRetCode
    End Function
    Public Function pFileMove(strfileFrom As String, strFileTo As String) As eRetCode

        Try
            ' 移動先にファイルがあれば、失敗とする
            pRetVal = pChk_File(strFileTo)
            If pRetVal = eRetCode.ok Then
                pFileMove = eRetCode.failed
            Else
                System.IO.File.Move(strfileFrom, strFileTo)
                pFileMove = eRetCode.ok
            End If

        Catch ex As Exception
            pFileMove = eRetCode.failed
        End Try
    End Function

    Public Function pFileRename(strfileFrom As String, strFileTo As String, Optional bolMsg As Boolean = False) As eRetCode

        Dim rRetCode As eRetCode = eRetCode.failed
        Dim msg As String = ""

        Try
            ' VB's Rename both renames and moves; an IOException, such as an existing target, and
            ' any other error are caught separately, and a message appears only when bolMsg is
            ' True.
            Rename(strfileFrom, strFileTo)
            rRetCode = eRetCode.ok
        Catch ex As IO.IOException

            If bolMsg = True Then
                msg = "pFileRename.でエラーがありました."
                msg = msg & vbCrLf & "System.IO.IOException."
                msg = msg & vbCrLf & " " & ex.Message
                msg = msg & vbCrLf & "のエラーがありました."
                MsgBox(msg)
            End If
        Catch ex As Exception
            If bolMsg = True Then
                msg = "pFileRename.でエラーがありました."
                msg = msg & vbCrLf & " " & ex.Message
                msg = msg & vbCrLf & "のエラーがありました."
                MsgBox(msg)
            End If
        End Try
        Return rRetCode


    End Function
    Public Function pFolderDelete(strFolder As String) As eRetCode
        Try
            ' Removes the folder with all its contents; a read-only file or an open handle inside
            ' makes it throw and the result is failed.
            System.IO.Directory.Delete(strFolder, True)
            pFolderDelete = eRetCode.ok
        Catch ex As Exception
            pFolderDelete = eRetCode.failed
        End Try
    End Function
    ''' <summary>
    ''' フォルダ　Hidden属性
    ''' </summary>
    Public Function pFolderHidden(strFolder As String, bolHidden As Boolean) As eRetCode
        Dim rRetCode As eRetCode = eRetCode.failed
        Dim pos As Integer = 0
        Dim bolHiddenSrc As Boolean = False
        Dim bolChg As Boolean = False
        Try
            ' ok also when the folder already has the requested state and nothing is written; a
            ' missing folder or a failing attribute write gives failed.
            pRetVal = pChk_Folder(strFolder)
            If pRetVal = eRetCode.failed Then
                Return rRetCode
            End If
            Dim di As IO.DirectoryInfo = New IO.DirectoryInfo(strFolder)

            If (di.Attributes And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden Then
                bolHiddenSrc = True
            Else
                bolHiddenSrc = False
            End If
            If bolHidden = False Then
                If bolHiddenSrc = False Then
                Else
                    di.Attributes = di.Attributes And Not IO.FileAttributes.Hidden
                    bolChg = True
                End If
            Else
                If bolHiddenSrc = True Then
                Else
                    di.Attributes = di.Attributes Or IO.FileAttributes.Hidden
                    bolChg = True
                End If
            End If
            rRetCode = eRetCode.ok
        Catch ex As Exception
        End Try

        Return rRetCode


    End Function
    Public Function pSetFile2FileDateTimeInfo(strFileFull As String, pinfF As pinfFile) As eRetCode
        Dim datWork As Date = Nothing

        Try
            ' A timestamp still at the default Date value counts as unset and is left alone, so a
            ' pinfFile from pGetFileInfo can be replayed onto another file; a failure midway,
            ' after some times were set, gives failed.
            If Date.Compare(pinfF.DateCreate, datWork) <> 0 Then
                IO.File.SetCreationTime(strFileFull, pinfF.DateCreate)
            End If
            If Date.Compare(pinfF.DateWrite, datWork) <> 0 Then
                IO.File.SetLastWriteTime(strFileFull, pinfF.DateWrite)
            End If
            If Date.Compare(pinfF.DateAccess, datWork) <> 0 Then
                IO.File.SetLastAccessTime(strFileFull, pinfF.DateAccess)
            End If
            Return eRetCode.ok
        Catch ex As Exception
            Return eRetCode.failed
        End Try

    End Function

    Public Function pGetHDDDriveList() As String()
        Dim drives() As System.IO.DriveInfo = System.IO.DriveInfo.GetDrives()


        Dim strDrive As String = ""
        Dim Size As Long = 0
        Dim rBuf() As String = Nothing
        Dim intMax As Integer = -1
        ' The list starts with the placeholder C; the first fixed drive found overwrites slot 0
        ' with its full name, e.g. C:\, and later ones follow. With no readable fixed drive the
        ' caller gets just C.
        ReDim rBuf(0)
        rBuf(0) = "C"
        Try
            For Each d As System.IO.DriveInfo In drives

                strDrive = Mid(d.Name, 1, 1)
                ' Drives absent from the logical-drive list are skipped; only the Fixed case
                ' collects anything, the other cases do nothing.
                pRetVal = pDriveExists(strDrive)
                If pRetVal = eRetCode.failed Then
                    Continue For
                End If
                Select Case d.DriveType
                    Case System.IO.DriveType.CDRom
                    Case System.IO.DriveType.Fixed

                        Try
                            ' TotalSize throws for a drive that is not ready, which keeps it out
                            ' of the list.
                            Size = d.TotalSize
                            '　ハードディスク用の処理
                            intMax += 1
                            ReDim Preserve rBuf(intMax)
                            rBuf(intMax) = d.Name
                        Catch ex As Exception

                        End Try
                    Case System.IO.DriveType.Network
                    Case System.IO.DriveType.NoRootDirectory

                    Case System.IO.DriveType.Ram

                    Case System.IO.DriveType.Removable

                    Case System.IO.DriveType.Unknown
                End Select
            Next
        Catch ex As Exception
        End Try

        Return rBuf
    End Function
    Public Function pDriveExists(strDrive As String) As eRetCode
        Dim fileEntries As String() = Directory.GetLogicalDrives()
        Dim i As Integer = 0
        Dim mRet As eRetCode = eRetCode.failed

        strDrive = UCase(strDrive)
        ' strDrive must be the bare letter: d matches D:\, but D: does not, since the whole
        ' argument is compared with a single letter.
        For i = 0 To UBound(fileEntries)
            If strDrive = UCase(Mid(fileEntries(i), 1, 1)) Then
                mRet = eRetCode.ok
                Exit For
            End If
        Next
        Return mRet
    End Function
    Public Function pSetFileDateTime(strFileFull As String, datDate As Date) As eRetCode
        Try
            ' All three timestamps get the same value; a failure midway leaves the earlier ones
            ' changed.
            IO.File.SetCreationTime(strFileFull, datDate)
            IO.File.SetLastWriteTime(strFileFull, datDate)
            IO.File.SetLastAccessTime(strFileFull, datDate)
            Return eRetCode.ok
        Catch ex As Exception
            Return eRetCode.failed
        End Try

    End Function
    Public Function pSaveFileText(strFileFull As String, strText As String, bolAppend As Boolean) As eRetCode
        Dim msg As String = ""
        Dim strInfAJDRoute As String = ""
        Dim i1 As Integer = 0
        Dim DblCnt As Double = 0.0
        Dim strPath As String = ""
        ' The target folder is created first. Without append an existing file is deleted and
        ' failed returned if it survives; the text is then written in Shift-JIS with a line break
        ' after it.
        strPath = pGetFilePathName2PathName(strFileFull)
        pCreatePath(strPath)
        If bolAppend = False Then
            If System.IO.File.Exists(strFileFull) = True Then
                System.IO.File.Delete(strFileFull)
                If System.IO.File.Exists(strFileFull) = True Then
                    Return eRetCode.failed
                End If
            End If

        End If
        ' The writer is opened outside the Try, so an open failure, such as a locked file, throws
        ' to the caller instead of showing the message.
        Dim objWriter As New System.IO.StreamWriter(strFileFull, bolAppend, System.Text.Encoding.GetEncoding("Shift-JIS"))
        Try

            objWriter.WriteLine(strText)
            objWriter.Close()
        Catch ex2 As System.MissingMethodException
            msg = ex2.Message

        Catch ex As Exception
            msg = ex.Message

        Finally
            objWriter.Dispose()
        End Try
        If msg <> "" Then
            msg = "保存に失敗しました." & vbCrLf & msg
            MsgBox(msg, MsgBoxStyle.Critical, "確認")
            Return eRetCode.failed
        End If

        Return eRetCode.ok
    End Function
    Public Function pGetExePath() As String
        Dim rstr As String = ""
        Try
            ' Folder of the running assembly, taken from Location and cut by
            ' pGetFilePathName2PathName, whereas pAppPath starts from CodeBase.
            rstr = pGetFilePathName2PathName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Catch ex As Exception

        End Try
        Return rstr
    End Function

    ''' <summary>
    ''' Interop for SHFileOperation, used by pFileDelete for wildcard deletes.
    ''' </summary>
    Public Class NativeMethods

        <DllImport("shell32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Public Shared Function SHFileOperation(<MarshalAs(UnmanagedType.Struct)>
                                               ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
        End Function

        ''' <summary>
        ''' Flag values for SHFILEOPSTRUCT.fFlags; the Short base type matches the U2 marshalling of
        ''' that field.
        ''' </summary>
        <Flags>
        Public Enum FILEOP_FLAGS As Short
            FOF_MULTIDESTFILES = &H1
            FOF_CONFIRMMOUSE = &H2
            FOF_SILENT = &H4            ' don't create progress/report
            FOF_RENAMEONCOLLISION = &H8
            FOF_NOCONFIRMATION = &H10      ' Don't prompt the user.
            FOF_WANTMAPPINGHANDLE = &H20        ' Fill in SHFILEOPSTRUCT.hNameMappings
            '     Must be freed using SHFreeNameMappings
            FOF_ALLOWUNDO = &H40
            FOF_FILESONLY = &H80        ' on *.*, do only files
            FOF_SIMPLEPROGRESS = &H100        ' means don't show names of files
            FOF_NOCONFIRMMKDIR = &H200        ' don't confirm making any needed dirs
            '   Don't put up error UI
            FOF_NOERRORUI = &H400
            '  Dont copy NT file Security Attributes
            FOF_NOCOPYSECURITYATTRIBS = &H800
            '   Don't recurse into directories.
            FOF_NORECURSION = &H1000
            '   Don't operate on connected elements.
            FOF_NO_CONNECTED_ELEMENTS = &H2000
            '   During delete Operation, warn if about to blow away Read-Only and System files
            FOF_WANTNUKEWARNING = &H4000
            '  No UI in all cases.
            FOF_NO_UI = FOF_NOCONFIRMATION Or FOF_SILENT Or FOF_NOERRORUI
        End Enum


        ''' <summary>
        ''' 動作指定用列挙体
        ''' </summary>
        Public Enum FileFuncFlags As Integer
            ''' <summary>
            ''' Operation codes for wFunc; only FO_DELETE is used in this module.
            ''' </summary>
            FO_MOVE = 1
            FO_COPY = 2
            FO_DELETE = 3
            FO_RENAME = 4
        End Enum

        ' SHFILEOPSTRUCTの宣言部分を書き換え
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
        Public Structure SHFILEOPSTRUCT
            ''' <summary>
            ''' Field order and marshalling follow the shell structure; hwnd left zero means no
            ''' owner window, and pTo stays null for a delete.
            ''' </summary>
            Public hwnd As IntPtr
            <MarshalAs(UnmanagedType.U4)>
            Public wFunc As FileFuncFlags
            <MarshalAs(UnmanagedType.LPWStr)>
            Public pFrom As String
            <MarshalAs(UnmanagedType.LPWStr)>
            Public pTo As String
            <MarshalAs(UnmanagedType.U2)>
            Public fFlags As FILEOP_FLAGS

            <MarshalAs(UnmanagedType.Bool)>
            Public ffAnyOperationsAborted As Boolean
            Public hNameMappings As IntPtr
            <MarshalAs(UnmanagedType.LPWStr)>
            Public lplpszProgressTitle As String
        End Structure
    End Class
    ''' <summary>
    ''' Mirror of the network resource structure for WNetAddConnection2; pConnectShare fills only
    ''' the type and remote name.
    ''' </summary>
    Private Structure NETRESOURCE
        Public dwScope As Integer
        Public dwType As Integer
        Public dwDisplayType As Integer
        Public dwUsage As Integer
        Public lpLocalName As String
        Public lpRemoteName As String
        Public lpComment As String
        Public lpProvider As String
    End Structure

    Private Const RESOURCETYPE_ANY As Integer = &H0
    Private Const CONNECT_INTERACTIVE As Integer = &H8

    ''' <summary>
    ''' ANSI variant; dwFlags carries CONNECT_INTERACTIVE, which lets the system ask the user for
    ''' credentials when those given are not accepted.
    ''' </summary>
    Private Declare Function WNetAddConnection2 Lib "mpr.dll" Alias "WNetAddConnection2A" (
    ByRef lpNetResource As NETRESOURCE,
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpPassword As String,
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpUserName As String,
    ByVal dwFlags As IntPtr) As Integer
    ''' <summary>
    ''' Connects the session to a share such as \\server\share without mapping a drive letter; any
    ''' nonzero result gives failed, and only an exception in the call itself is shown as a message.
    ''' </summary>
    Public Function pConnectShare(strShare As String, strUser As String, strPass As String) As eRetCode
        Dim rRetCode As eRetCode = eRetCode.failed
        Dim strMsg As String = ""

        Dim nr As New NETRESOURCE()
        Dim ret As Integer = 0

        Try
            nr.dwType = RESOURCETYPE_ANY
            nr.lpLocalName = Nothing
            nr.lpRemoteName = strShare
            nr.lpProvider = Nothing


            ret = WNetAddConnection2(nr, strPass, strUser, CONNECT_INTERACTIVE)

            If ret <> 0 Then

            Else
                rRetCode = eRetCode.ok
            End If
        Catch ex As Exception

            strMsg = "pConnectShare.でエラーがありました"
            strMsg = strMsg & vbCrLf & " " & ex.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
        End Try
        Return rRetCode
    End Function
    ''' <summary>
    ''' ファイル情報
    ''' </summary>
    Public Structure pinfFile
        ''' <summary>
        ''' ok only when pGetFileInfo read the base fields; a record for a missing file has just
        ''' FullName set.
        ''' </summary>
        Dim retCode As eRetCode
        ''' <summary>
        ''' FileAttributes bits stored as an Integer.
        ''' </summary>
        Dim Attributes As Integer
        Dim FullName As String
        Dim Name As String
        ''' <summary>
        ''' Lower-case extension without its dot, compared by the listing methods.
        ''' </summary>
        Dim Extend As String
        Dim Size As Double
        Dim Type As Integer
        Dim IsReadOnly As Boolean
        Dim DateAccess As Date
        Dim DateCreate As Date
        Dim DateWrite As Date
        Dim Folder As String
        ''' <summary>
        ''' Root plus first folder of the path, e.g. C:\a for C:\a\b\c.txt.
        ''' </summary>
        Dim FolderTop As String

        ''' <summary>
        ''' Set True once version data was read; the version parts below are stored as text.
        ''' </summary>
        Dim bolGetFileVerInfo As Boolean
        Dim FileVersion As String
        Dim FileMajorPart As String
        Dim FileMinorPart As String
        Dim FilePrivatePart As String
        Dim FileBuildPart As String
        Dim FileVersionStr As String
        Dim PrivateBuild As String
        Dim SpecialBuild As String
        Dim FileDescription As String
        Dim LegalCopyright As String
        Dim CompanyName As String
        Dim Comments As String
        Dim InternalName As String
        Dim Language As String
        Dim LegalTrademarks As String
        Dim OriginalFilename As String
        Dim bolGetProductInfo As Boolean
        Dim ProductName As String
        Dim ProductVersion As String
        Dim ProductMajorPart As String
        Dim ProductMinorPart As String
        Dim ProductPrivatePart As String
        Dim ProductBuildPart As String
        Dim ProductVersionStr As String

    End Structure
    End Module
