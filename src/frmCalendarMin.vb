Public Class frmCalendarMin
    ''' <summary>
    ''' The day (yyyyMMdd) whose notification mail has gone, so that it goes once a day.
    ''' </summary>
    Private mstrMailDay As String = ""

    Private Sub frmCalendarMin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        pGetSaveFormSetting(eGetSave.eSave, Me, True, False, True, False, False, False, False, False)
        ' Saved with the other user settings when the program ends.
        My.Settings.HHMM = pHHMM
    End Sub
    Private Sub frmCalendarMin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strMessage As String = ""
        pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False, False, False)

        pHHMM = My.Settings.HHMM
        ' A missing mailInfo.ini fails with no message and leaves the mail off.
        pRetVal = pGetSaveSystemInfo(eGetSave.eGet, basCalendar.pinfMail, strMessage)
        If strMessage.Length > 0 Then
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Call SetTodayList()
    End Sub

#Region "各ボタン"
    Private Sub cmdTask_Click(sender As Object, e As EventArgs) Handles cmdTask.Click
        ' A new window each time: frmTASK connects on its first Shown and disconnects on closing.
        Using frm As New frmTASK
            frm.ShowDialog(Me)
        End Using
        Call SetTodayList()
    End Sub
#End Region

#Region "通知"
    Private Sub objTimer_Tick(sender As Object, e As EventArgs) Handles objTimer.Tick
        Dim datNow As Date = Now
        Dim datTime As Date
        Dim lstTasks As New List(Of String)
        Dim udt送信 As pinfMailSetting
        Dim strMessage As String = ""

        If basCalendar.pinfMail.bolMailSend = False OrElse pHHMM.Length = 0 Then Exit Sub
        datTime = CDate(pHHMM)
        If datNow.Hour <> datTime.Hour OrElse datNow.Minute <> datTime.Minute Then Exit Sub
        If mstrMailDay = datNow.ToString("yyyyMMdd") Then Exit Sub
        ' Marked before sending, so that the ticks during a message box send nothing more.
        mstrMailDay = datNow.ToString("yyyyMMdd")

        pRetVal = MDBGetTodayTaskList(datNow, lstTasks)
        If pRetVal = eRetCode.failed Then Exit Sub

        udt送信 = basCalendar.pinfMail
        udt送信.strSubject = "本日のタスク " & datNow.ToString("yyyy/MM/dd")
        udt送信.strBody = String.Join(vbCrLf, lstTasks)
        pRetVal = basCalendar.pSendMail(udt送信, strMessage)
        If pRetVal = eRetCode.failed Then
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
#End Region

#Region "各処理"
    Private Sub SetTodayList()
        Dim lstTasks As New List(Of String)
        Me.lstToday.Items.Clear()
        pRetVal = MDBGetTodayTaskList(Now, lstTasks)
        If pRetVal = eRetCode.ok Then
            Me.lstToday.Items.AddRange(lstTasks.ToArray)
        End If
    End Sub
    ''' <summary>
    ''' The active tasks of the day, 月 the day's month or 99 and 日 the day or 99, ordered by 月, 日
    ''' and 連番, one "分類&lt;tab&gt;タスク名&lt;tab&gt;内容" line each.
    ''' </summary>
    Private Function MDBGetTodayTaskList(ByVal datDay As Date, ByRef rTasks As List(Of String)) As eRetCode
        MDBGetTodayTaskList = eRetCode.failed

        Dim objOLEDbComm As New OleDb.OleDbCommand
        Dim objOLEDbReader As OleDb.OleDbDataReader = Nothing
        Dim strSQLSelect As String = ""
        Dim strMessage As String = ""
        ' While the task window is open, its connection is used as it is: pDBConn is one shared
        ' connection, and the task window closes it itself.
        Dim bolConnect As Boolean = Not pbolOLEDBConnect

        If bolConnect Then
            pRetVal = pMDBConnect(strMessage)
            If pRetVal = eRetCode.failed Then Exit Function
        End If
        Try
            objOLEDbComm.Connection = pDBConn
            strSQLSelect = "Select "
            strSQLSelect = strSQLSelect & " m.* "
            strSQLSelect = strSQLSelect & " FROM M_TASK as m"
            strSQLSelect = strSQLSelect & " WHERE 無効フラグ = 0"
            strSQLSelect = strSQLSelect & " AND (m.月 = ? OR m.月 = 99)"
            objOLEDbComm.Parameters.AddWithValue("@月", datDay.Month)
            strSQLSelect = strSQLSelect & " AND (m.日 = ? OR m.日 = 99)"
            objOLEDbComm.Parameters.AddWithValue("@日", datDay.Day)
            strSQLSelect = strSQLSelect & " ORDER BY m.月,m.日,m.連番"
            objOLEDbComm.CommandText = strSQLSelect
            objOLEDbReader = objOLEDbComm.ExecuteReader()

            Do While objOLEDbReader.Read
                rTasks.Add(pIn2String(objOLEDbReader("分類"), False, "", False) _
                    & vbTab & pIn2String(objOLEDbReader("タスク名"), False, "", False) _
                    & vbTab & pIn2String(objOLEDbReader("内容"), False, "", False))
            Loop
            MDBGetTodayTaskList = eRetCode.ok

        Catch ex As Exception
            strMessage = "MDBGetTodayTaskList.でエラーがありました."
            strMessage = strMessage & vbNewLine & " " & ex.Message
            strMessage = strMessage & vbNewLine & "のエラーがありました."
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            If objOLEDbReader IsNot Nothing Then objOLEDbReader.Close()
            objOLEDbComm.Dispose()
        End Try
        If bolConnect Then
            pOLEDBDisConnectDB(pDBConn)
        End If
    End Function
#End Region

End Class
