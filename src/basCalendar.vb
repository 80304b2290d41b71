' Connects the application to its Access database, keeps mail settings in a text file, and sends
' notification mail. File locations hang off a "Setting" folder under the application path, which
' pGetPathSetting creates on demand. pMDBConnect looks for the database in that folder, and when
' it is missing it moves the copy kept beside the executable into it. pGetSaveSystemInfo reads or
' writes a pinfMailSetting as Shift-JIS "KEY:value" lines. pSendMail sends such a structure over
' SMTP with a footer naming the machine, time and version, and results return as eRetCode with
' text in the ByRef rMsg.
Imports System
Imports System.IO
Imports System.Text
Imports System.Management
Imports System.IO.Compression

Module basCalendar
#Region "定数"

    ''' <summary>
    ''' Database file name, looked up both beside the executable and inside the settings folder.
    ''' </summary>
    Const mFILE_MDB As String = "dbCalenderInfo.mdb"

    ''' <summary>
    ''' Subfolder under the application path that holds the database and mailInfo.ini.
    ''' </summary>
    Const mFILE_PATH_SETTING As String = "Setting"

#End Region

#Region "構造体"

    ''' <summary>
    ''' Mail configuration shared by the ini reader/writer and pSendMail; strSubject and strBody are
    ''' never written to or read from the file, so callers fill them for each message.
    ''' </summary>
    Public Structure pinfMailSetting
        ''' <summary>
        ''' Saved and read under the key CHKSENDMAI; pSendMail does not look at this flag.
        ''' </summary>
        Public bolMailSend As Boolean
        Public bolChkSendMailOk As Boolean
        Public strSMTPAddr As String
        Public strSMTPUser As String
        Public strSMTPPass As String
        ''' <summary>
        ''' Zero means pSendMail leaves the SmtpClient port at its default.
        ''' </summary>
        Public intSMTPPort As Integer
        Public bolChkSMTPSSL As Boolean
        Public strSendMailAddr As String
        Public strFromMailAddr As String
        Public strSubject As String
        Public strBody As String
    End Structure
#End Region

#Region "変数"
    ''' <summary>
    ''' Connection handed to pOLEDBConnectDB by pMDBConnect for the database in the settings folder.
    ''' </summary>
    Public pDBConn As System.Data.OleDb.OleDbConnection
    Public pComputerName As String = ""
    Public pUserName As String = ""
    Public pHHMM As String = ""
    Public pReadData As Boolean = False

    ''' <summary>
    ''' Module-wide mail settings instance of the shape pGetSaveSystemInfo loads and saves.
    ''' </summary>
    Public pinfMail As pinfMailSetting
#End Region

    ''' <summary>
    ''' Returns ok only when the database exists in the settings folder, or was moved there, and the
    ''' OLE DB connection opened; otherwise it returns failed with a Japanese message in rMsg.
    ''' </summary>
    Public Function pMDBConnect(Optional ByRef rMsg As String = "") As eRetCode
        Dim lngRet As eRetCode = eRetCode.failed
        Dim strFilePathME As String = ""
        Dim strFilePathAppDB As String = ""
        Dim strFilePathDBData As String = ""
        strFilePathME = pGetAppPath()
        ' This copy beside the executable is used only when the settings folder has none.
        strFilePathAppDB = pAdd_PathFileNet(strFilePathME, mFILE_MDB)

        ' This call also creates the Setting folder if it is absent.
        strFilePathDBData = pGetPathSetting()

        Dim strFilePathDB As String = strFilePathDBData
        strFilePathDB = pAdd_PathFileNet(strFilePathDB, mFILE_MDB)

        ' rMsg is filled as soon as the settings copy is missing and keeps that text even when the
        ' move below makes the file available.
        pRetVal = pChk_File(strFilePathDB)
        Dim bolChk As Boolean = False
        If pRetVal = eRetCode.failed Then
            rMsg = "指定のファイルが存在していません."
            rMsg = rMsg & vbCrLf & "管理者に連絡してください."

            pRetVal = pChk_File(strFilePathAppDB)
            If pRetVal = eRetCode.failed Then
            Else
                ' The target is checked again after pFileMove, so any failure there leaves bolChk
                ' False and the method returns failed without connecting.
                Call pCreateFolder(strFilePathDBData)
                Call pFileMove(strFilePathAppDB, strFilePathDB)

                pRetVal = pChk_File(strFilePathDB)
                If pRetVal = eRetCode.failed Then
                Else
                    bolChk = True
                End If
            End If
        Else
            bolChk = True
        End If
        If bolChk Then
            pRetVal = pOLEDBConnectDB(strFilePathDB, pDBConn, "", "", True, "")
            If pRetVal = eRetCode.failed Then
                rMsg = "データベースに接続できませんでした."
                rMsg = rMsg & vbCrLf & "管理者に連絡してください."
            Else
                lngRet = eRetCode.ok
            End If

        End If


        Return lngRet
    End Function
    ''' <summary>
    ''' Builds &lt;app path&gt;\Setting and calls pCreateFolder when pChk_Folder reports it missing.
    ''' </summary>
    Public Function pGetPathSetting() As String
        Dim strPath As String = ""
        strPath = pAdd_PathFile(pGetAppPath(), mFILE_PATH_SETTING)
        If pChk_Folder(strPath) = eRetCode.failed Then
            Call pCreateFolder(strPath)
        End If
        pGetPathSetting = strPath
    End Function
    ''' <summary>
    ''' When bolGet is eGet, fills infSys from Setting\mailInfo.ini, and otherwise rewrites that
    ''' file from infSys. On read, fields with no matching line keep what infSys already held, and a
    ''' missing file returns failed with rMsg empty.
    ''' </summary>
    Public Function pGetSaveSystemInfo(ByVal bolGet As eGetSave,
                                        ByRef infSys As pinfMailSetting,
                                        ByRef rMsg As String) As eRetCode
        Dim lngRet As eRetCode = eRetCode.failed
        Dim strPath As String = pGetPathSetting()

        Dim strFilePathName As String = ""
        Dim strText As String = ""
        Dim intCol As Integer = 0
        Dim strLeft As String = ""
        Dim strRight As String = ""
        Dim bolValue As Boolean = False
        Dim dblValue As Double = 0
        rMsg = ""
        ' A failure to create the folder is the only case that returns early with a message before
        ' the file is touched.
        If System.IO.Directory.Exists(strPath) = False Then
            Try
                System.IO.Directory.CreateDirectory(strPath)
            Catch ex As Exception
                rMsg = "アプリ情報保存、フォルダ作成に失敗しました." &
                    vbCrLf & ex.Message & vbCrLf & "のエラーがありました."
                pGetSaveSystemInfo = eRetCode.failed
                Exit Function

            End Try
        End If
        strFilePathName = pAdd_PathFileNet(strPath, "mailInfo.ini")
        If bolGet = eGetSave.eGet Then
            If System.IO.File.Exists(strFilePathName) = False Then
            Else
                Try
                    Dim objFStream As StreamReader

                    ' Read with Shift-JIS, the same encoding the save branch writes.
                    objFStream = New StreamReader(strFilePathName, System.Text.Encoding.GetEncoding("Shift-JIS"))
                    Do
                        strText = objFStream.ReadLine
                        ' At end of file ReadLine returns Nothing, which VB compares equal to "",
                        ' so that pass does nothing and Loop Until then ends the loop.
                        If strText = "" Then
                        Else
                            ' Splits at the first colon only and keeps the colon in the key:
                            ' "SMTP_ADDR:host:25" gives key "SMTP_ADDR:" and value "host:25".
                            intCol = InStr(strText, ":")
                            If intCol > 0 Then
                                strLeft = Mid(strText, 1, intCol)
                                strRight = Mid(strText, intCol + 1)
                                ' Each value is converted to both forms so each Case can take the
                                ' one it needs; "true" in any letter case becomes True, anything
                                ' else False.
                                If UCase(strRight) = "TRUE" Then
                                    bolValue = True
                                Else
                                    bolValue = False
                                End If
                                ' For "SMTP_PORT:587" this gives 587; it is computed for every
                                ' line but used only by the SMTP_PORT case.
                                dblValue = pcNumeric(strRight)
                                ' Header lines such as "# Make Computer:..." contain a colon but
                                ' match no key, so they are ignored.
                                Select Case strLeft
                                    Case "CHKSENDMAI:"
                                        infSys.bolMailSend = bolValue

                                    Case "CHKSENDMAILOK:"
                                        infSys.bolChkSendMailOk = bolValue

                                    Case "SMTP_ADDR:"
                                        infSys.strSMTPAddr = strRight

                                    Case "SMTP_USER:"
                                        infSys.strSMTPUser = strRight


                                    Case "SMTP_PASS:"
                                        infSys.strSMTPPass = strRight

                                    Case "SMTP_SSL:"
                                        infSys.bolChkSMTPSSL = bolValue


                                    Case "SMTP_PORT:"
                                        infSys.intSMTPPort = CInt(dblValue)


                                    Case "SEND_MAIL_ADDR:"
                                        infSys.strSendMailAddr = strRight


                                    Case "FROM_MAIL_ADDR:"
                                        infSys.strFromMailAddr = strRight



                                End Select

                            End If

                        End If
                    Loop Until strText Is Nothing
                    objFStream.Close()
                    lngRet = eRetCode.ok
                Catch ex As Exception
                    rMsg = "ファイルからのデータ取得エラー" &
                           vbCrLf & ex.Message & "のエラーがありました."
                End Try
            End If
        Else
            ' An existing file is deleted first; if it still exists afterwards, the method leaves
            ' without writing and without setting rMsg.
            If System.IO.File.Exists(strFilePathName) Then

                System.IO.File.Delete(strFilePathName)
                If System.IO.File.Exists(strFilePathName) Then
                    Exit Function
                End If
            End If
            Dim objFStream As New StreamWriter(strFilePathName, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Try
                objFStream.WriteLine("------------------------------------------------------")
                ' Header lines begin with '#' and are skipped by the reader because their keys
                ' match no Case.
                objFStream.WriteLine("# File Make Date:" & Format(Now, "yyyy/MM/dd hh:mm:ss"))
                objFStream.WriteLine("# Make Computer:" & pGetComputerName())
                objFStream.WriteLine("------------------------------------------------------")
                ' Keys written here must match the Case labels in the read branch exactly,
                ' including CHKSENDMAI.
                objFStream.WriteLine("CHKSENDMAI:" & infSys.bolMailSend.ToString)
                objFStream.WriteLine("CHKSENDMAILOK:" & infSys.bolChkSendMailOk.ToString)
                ' String fields must not be Nothing; ToString on Nothing throws, and the exception
                ' message lands in rMsg with the file only partly written.
                objFStream.WriteLine("SMTP_ADDR:" & infSys.strSMTPAddr.ToString)
                objFStream.WriteLine("SMTP_USER:" & infSys.strSMTPUser.ToString)

                objFStream.WriteLine("SMTP_PASS:" & infSys.strSMTPPass.ToString)
                objFStream.WriteLine("SMTP_SSL:" & infSys.bolChkSMTPSSL.ToString)


                objFStream.WriteLine("SMTP_PORT:" & infSys.intSMTPPort.ToString)


                objFStream.WriteLine("SEND_MAIL_ADDR:" & infSys.strSendMailAddr.ToString)


                objFStream.WriteLine("FROM_MAIL_ADDR:" & infSys.strFromMailAddr.ToString)


                objFStream.WriteLine("------------------------------------------------------")
                objFStream.Close()
                lngRet = eRetCode.ok
            Catch ex2 As System.MissingMethodException
                rMsg = ex2.Message
            Catch ex As Exception
                rMsg = ex.Message
            Finally
                objFStream.Dispose()
            End Try
        End If

        pGetSaveSystemInfo = lngRet
    End Function
    ''' <summary>
    ''' Returns the eRetCode as an Integer: ok on success, or failed with rMsg set when configuring
    ''' or sending throws. intTimeOut is in milliseconds, so the default of 120000 is two minutes.
    ''' </summary>
    Public Function pSendMail(ByVal infSys As pinfMailSetting,
                              ByRef rMsg As String,
                              Optional ByVal intTimeOut As Integer = 120000) As Integer
        Dim lngRet As eRetCode = eRetCode.ok
        Dim rtnCode As Integer = 0

        Dim objM As New System.Net.Mail.SmtpClient()
        Dim strComputerName As String = System.Environment.MachineName
        Dim strBody As String = infSys.strBody
        Dim strSubject As String = infSys.strSubject
        ' Every message gets a footer: a separator, the sending machine, a 24-hour timestamp, the
        ' product name and the version.
        strBody = strBody & vbCrLf & "--------------------------------------------------------"
        strBody = strBody & vbCrLf & "送信コンピュータ:" & strComputerName
        strBody = strBody & vbCrLf & "送信日時        :" & Format(Now, "yyyy/MM/dd HH:mm:ss")
        strBody = strBody & vbCrLf & "Application     :" & System.Windows.Forms.Application.ProductName
        strBody = strBody & vbCrLf & "Version         :" & pGetAppVersion(True)
        strBody = strBody & vbCrLf & "--------------------------------------------------------"

        Try
            objM.Host = infSys.strSMTPAddr
            objM.Credentials = New System.Net.NetworkCredential(infSys.strSMTPUser,
                                                                infSys.strSMTPPass)
            objM.Timeout = intTimeOut
            objM.EnableSsl = infSys.bolChkSMTPSSL
            ' Port 0 means not configured, so the client keeps its default port.
            If infSys.intSMTPPort = 0 Then
            Else
                objM.Port = infSys.intSMTPPort
            End If

            ' Send is synchronous and blocks until it completes or the timeout expires.
            objM.Send(infSys.strFromMailAddr, infSys.strSendMailAddr, strSubject, strBody)
        Catch ex As Exception
            rMsg = "メール送信に失敗しました." &
                vbCrLf & ex.Message & vbCrLf & "のエラーがありました."

            lngRet = eRetCode.failed
        End Try
        ' Disposed after the Try, so it runs on both the success and failure paths.
        objM.Dispose()
        objM = Nothing
        Return lngRet
    End Function

End Module
