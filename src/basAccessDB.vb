' Opens and closes OLE DB connections to Access database files, creates a new Jet database file
' through ADOX, and prepares values for embedding in SQL text. The module-level flag
' pbolOLEDBConnect is set by pOLEDBConnectDB on success and cleared by pOLEDBDisConnectDB.
' Disconnect does nothing unless that flag is true, so connect must be called first. The flag
' records one state for the whole module, not one per connection. The text helpers swap or widen
' quote characters, and the date helper wraps a formatted date in the pDATE_SQLSERVER delimiter.
Imports System.Data.OleDb
Imports System.Management


Module basAccessDB
    ''' <summary>
    ''' Overwritten on every connect and disconnect, so with several connections open it reflects
    ''' only the most recent call.
    ''' </summary>
    Public pbolOLEDBConnect As Boolean = False
    Public pbolODBCDBConnect As Boolean = False
    Private pRetCode As basComm.eRetCode = basComm.eRetCode.failed
    ''' <summary>
    ''' Placed on both sides of the formatted date by pDBDateSQLServer; "#" is the Access date
    ''' literal delimiter.
    ''' </summary>
    Public pDATE_SQLSERVER As String = "#"

    ''' <summary>
    ''' OLEDB接続
    ''' </summary>
    ''' <param name="strFile">対象リレーショナルデータベース(*.mdb,*.accdb)ファイルパス</param>
    ''' <param name="rOLEDB">OleDbConnectionオブジェクト</param>
    ''' <param name="strUser"></param>
    ''' <param name="strPass"></param>
    ''' <param name="bolMsgPut"></param>
    ''' <param name="rMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pOLEDBConnectDB(ByVal strFile As String, ByRef rOLEDB As System.Data.OleDb.OleDbConnection,
                             Optional ByVal strUser As String = "", Optional ByVal strPass As String = "",
                             Optional ByVal bolMsgPut As Boolean = True,
                             Optional ByRef rMsg As String = "") As basComm.eRetCode

        Dim strMsg As String = ""
        Dim retCode As basComm.eRetCode = basComm.eRetCode.failed
        Dim strCon As String = ""
        ' Lowercased so that ".ACCDB" and ".accdb" both select the ACE provider below.
        Dim strFILE_EXTEND As String = basFile.pGetFileName2ExtendNameNet(strFile).ToLower
        Dim bolAccdb As Boolean = False

        ' Cleared before the file check so that every early failure leaves the flag false.
        pbolOLEDBConnect = False
        retCode = basFile.pChk_File(strFile)
        ' On this path only the message box reports the problem, and rMsg keeps whatever value the
        ' caller passed in.
        If retCode = basComm.eRetCode.failed Then
            strMsg = "pDAOConnectDBで処理エラーがありました."
            strMsg = strMsg & vbCrLf & "指定ファイルがありません."
            If bolMsgPut = True Then
                MsgBox(strMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "確認")
            End If
            Return basComm.eRetCode.failed
        End If

        ' Any extension other than accdb, including mdb or none at all, falls through to the Jet
        ' 4.0 provider.
        If strFILE_EXTEND = "accdb" Then
            bolAccdb = True
        Else
            bolAccdb = False
        End If
        Try
            If bolAccdb = False Then
                strCon = "Provider=Microsoft.Jet.OLEDB.4.0;" '1997とかのとき（.mdbの時）を指定している
            Else
                strCon = "Provider=Microsoft.ACE.OLEDB.12.0;"
            End If

            ' For example, "C:\a.accdb" produces "Provider=Microsoft.ACE.OLEDB.12.0; Data
            ' Source=C:\a.accdb".
            strCon = strCon & " " _
                    & "Data Source=" & strFile
            ' The open connection goes back through the ByRef argument, and the caller should
            ' later pass it to pOLEDBDisConnectDB.
            rOLEDB = New System.Data.OleDb.OleDbConnection()
            rOLEDB.ConnectionString = strCon
            rOLEDB.Open()
            pbolOLEDBConnect = True
            Return basComm.eRetCode.ok

        Catch oExcept As Exception
            strMsg = "pDAOConnectDBで処理エラーがありました."
            strMsg = strMsg & vbCrLf & " " & oExcept.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."
            If bolMsgPut = True Then
                MsgBox(strMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "確認")
            End If
            rMsg = strMsg
            ' Assigning to the function name sets the value returned when End Function is reached.
            pOLEDBConnectDB = basComm.eRetCode.failed
            pbolOLEDBConnect = False
        End Try
    End Function

    ''' <summary>
    ''' OLEDB切断
    ''' </summary>
    ''' <param name="objOLEDB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pOLEDBDisConnectDB(ByRef objOLEDB As System.Data.OleDb.OleDbConnection) _
     As basComm.eRetCode

        Dim strMsg As String = ""
        Dim retCode As basComm.eRetCode = basComm.eRetCode.failed
        Dim strCon As String = ""

        ' When no connect was recorded, this returns ok without touching objOLEDB.
        If pbolOLEDBConnect = False Then
            Return basComm.eRetCode.ok
        End If

        Try
            If IsNothing(objOLEDB) Then
            Else
                objOLEDB.Close()
                ' Because objOLEDB is ByRef, this also clears the caller's variable.
                objOLEDB = Nothing
            End If
            pbolOLEDBConnect = False
            Return basComm.eRetCode.ok

        Catch oExcept As Exception
            strMsg = "pOLEDBDisConnectDBで処理エラーがありました."
            strMsg = strMsg & vbCrLf & " " & oExcept.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."
            MsgBox(strMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "確認")
            ' If Close threw, the reference is still set, so the flag stays true and a later call
            ' can try again.
            If Not IsNothing(objOLEDB) Then
                pbolOLEDBConnect = True
            Else
                pbolOLEDBConnect = False
            End If
            Return basComm.eRetCode.failed
        End Try
    End Function

    ''' <summary>
    ''' ADOXによるMDBファイル作成
    ''' </summary>
    ''' <param name="strFileMDB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pADOXCreateMDB(ByVal strFileMDB As String) As basComm.eRetCode

        Dim strMsg As String = ""
        Dim strCon As String = ""
        Dim strTmp As String = basFile.pGetFileName2ExtendName(strFileMDB)

        ' A path such as "data" becomes "data.mdb", while "x.MDB" is kept as is because the
        ' comparison ignores case.
        If UCase(strTmp) = UCase("MDB") Then
        Else
            strFileMDB = strFileMDB & ".mdb"
        End If

        ' "Engine Type=5" selects the Jet 4.0 file format.
        strCon = "Provider=Microsoft.Jet.OLEDB.4.0;" _
            & "Data Source=" & strFileMDB & ";" _
            & "Jet OLEDB:Engine Type=5;"

        basComm.pRetVal = basFile.pChk_File(strFileMDB)
        ' An existing file is reported as success and is neither overwritten nor checked.
        If basComm.pRetVal = basComm.eRetCode.ok Then
            Return basComm.eRetCode.ok
        End If

        Dim db As ADOX.Catalog = Nothing
        Try
            db = New ADOX.Catalog()
            'MDBファイル作成
            db.Create(strCon)
            db = Nothing
            Return basComm.eRetCode.ok

        Catch oExcept As Exception
            strMsg = "pADOXCreateMDBで処理エラーがありました."
            strMsg = strMsg & vbCrLf & " " & oExcept.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."
            MsgBox(strMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "確認")
            db = Nothing
            Return basComm.eRetCode.failed
        End Try
    End Function

    ''' <summary>
    ''' データベース接続時にDate型を指定するためにSQLSERVERの場合の日付型指定文字の取得
    ''' </summary>
    ''' <param name="datDate">日付オブジェクト</param>
    ''' <param name="strFormat">必要であれば文字列指定</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pDBDateSQLServer(ByVal datDate As DateTime,
            Optional strFormat As String = "yyyy/MM/dd HH:mm:ss") As String
        ' Returns the delimiter, the date formatted with strFormat, then the delimiter again,
        ' giving #yyyy/MM/dd HH:mm:ss# with the defaults.
        Return pDATE_SQLSERVER & datDate.ToString(strFormat) & pDATE_SQLSERVER
    End Function

    ''' <summary>
    ''' DB登録時にシングルコーテーションをフリカエる
    ''' </summary>
    ''' <param name="inStrA"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pReplaceSingleQuotation2Fugo(ByVal inStrA As String) As String
        ' "O'Neil" becomes "O|Neil". The reverse function turns every "|" back into "'", so text
        ' that already contained "|" does not round-trip exactly.
        If InStr(inStrA, "'") > 0 Then
            Return Replace(inStrA, "'", "|")
        Else
            Return inStrA
        End If
    End Function

    ''' <summary>
    ''' DB登録時にフグコーテーションをシングルコーテーションに戻す
    ''' </summary>
    ''' <param name="inStrA"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pReplaceFugo2SingleQuotation(ByVal inStrA As String) As String
        If InStr(inStrA, "|") > 0 Then
            Return Replace(inStrA, "|", "'")
        Else
            Return inStrA
        End If
    End Function

    ''' <summary>
    ''' DB登録時の不正文字の全幅化
    ''' </summary>
    ''' <param name="strIn">置換対象文字列</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pReplaceStringInvlidDbFildChar(ByVal strIn As String) As String
        Dim strOut As String = strIn
        Try
            ' Both tests look at strIn, but the second replacement works on strOut, so both kinds
            ' of quote are widened. For a Nothing input, IndexOf throws, the handler swallows the
            ' exception, and Nothing is returned.
            If strIn.IndexOf("'") > -1 Then
                strOut = Replace(strIn, "'", StrConv("'", vbWide))
            End If
            If strIn.IndexOf(""""c) > -1 Then
                strOut = Replace(strOut, Chr(34), StrConv(Chr(34), vbWide))
            End If

        Catch ex As Exception

        End Try
        Return strOut
    End Function

End Module
