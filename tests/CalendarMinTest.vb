''' <summary>
''' Drives the running program through its main window and task window to check today's task list,
''' the notification mail and the notification time. Each test seeds the database, then hands
''' pRunProgram a row of steps; a step returns False while what it waits for is not there yet. Ready
''' stores the task window it finds in mfrm, so that later steps and the asserts after the run act
''' on that window. The module-level basCalendar.pinfMail and pHHMM are cleared between two runs, so
''' that the values checked next can only come from what the program saved and read back.
''' </summary>
Public Class CalendarMinTest

    ''' <summary>
    ''' Set by Ready and kept after the run, so that asserts after pRunProgram can still read the
    ''' last task window's controls.
    ''' </summary>
    Private mfrm As valsaLio.frmTASK

    ''' <summary>
    ''' A step that succeeds once the task window is open, and remembers that window in mfrm for the
    ''' steps after it.
    ''' </summary>
    Private Function Ready() As Boolean
        mfrm = pTaskWindow()
        Return mfrm IsNot Nothing
    End Function

    <Fact>
    Public Sub Start_ListsTodaysTasks_AgainWhenTaskWindowCloses()
        ' Tomorrow's day of the month always differs from today's (31 to 1, 30 to 31 or 1), so its
        ' row fails the 日 test of MDBGetTodayTaskList in every month.
        Dim datOther As Date = Today.AddDays(1)
        ' Of these four rows, only the first two should be listed: the third is for tomorrow, and
        ' the fourth ends in 1, which MDBGetTodayTaskList leaves out through its 無効フラグ = 0 test.
        pFreshStart({Today.Month, Today.Day, "作業", "今日", "a", 0}, {99, 99, "確認", "毎日", "b", 0},
                    {datOther.Month, datOther.Day, "報告", "別の日", "c", 0}, {Today.Month, Today.Day, "その他", "止めた", "d", 1})
        Dim items As New List(Of String)
        pRunProgram(
            Function()
                Dim frmMain = pFindForm(Of valsaLio.frmCalendarMin)()
                If frmMain Is Nothing Then Return False
                ' Taken as soon as the main window is found, before the task window opens, so that
                ' it holds the list as loaded at start.
                items = pItems(frmMain.lstToday)
                Return pOpenTaskWindow()
            End Function, AddressOf Ready,
            Function()
                mfrm.cmdAddNew.PerformClick()
                ' 月 99 with today's day makes this task today's in every month.
                mfrm.cmbMM.Text = "99"
                mfrm.cmbDD.Text = Today.Day.ToString("00")
                mfrm.txtTaskName.Text = "追加"
                mfrm.txtComment.Text = "e"
                mfrm.cmdSave.PerformClick()
                mfrm.cmdClose.PerformClick()
                Return True
            End Function,
            Function()
                Dim frmMain = pFindForm(Of valsaLio.frmCalendarMin)()
                ' cmdTask_Click calls SetTodayList only after ShowDialog returns, so the list is
                ' checked once the task window is gone.
                If pFindForm(Of valsaLio.frmTASK)() IsNot Nothing Then Return False
                ' Ordered by 月, 日, 連番: today's row (today's month, below 99) comes first, then the
                ' new row (99, today's day), then the daily row (99, 99), because today's day is
                ' always below 99.
                Assert.Equal({"作業" & vbTab & "今日" & vbTab & "a", "確認" & vbTab & "追加" & vbTab & "e", "確認" & vbTab & "毎日" & vbTab & "b"}, pItems(frmMain.lstToday))
                Return True
            End Function)
        ' The first view had no added row, so this shows that closing the task window refreshed
        ' the list.
        Assert.Equal({"作業" & vbTab & "今日" & vbTab & "a", "確認" & vbTab & "毎日" & vbTab & "b"}, items)
    End Sub

    <Fact>
    Public Sub MailSettings_Saved_ReadAtNextStart_ShownAgain()
        pFreshStart()
        pRunProgram(AddressOf pOpenTaskWindow, AddressOf Ready,
            Function()
                mfrm.chkMail.Checked = True
                mfrm.TxtSMTPAddr.Text = "smtp.example.com"
                mfrm.TxtSMTPUser.Text = "user"
                mfrm.TxtSMTPPass.Text = "pass"
                mfrm.chkSMTPSSL.Checked = True
                mfrm.TxtSMTPPort.Text = "587"
                mfrm.TxtSendMailAddr.Text = "to@example.com,cc@example.com"
                mfrm.TxtFromMailAddr.Text = "from@example.com"
                ' Not this minute, so that no mail goes out during the test.
                mfrm.objTime.Value = Now.AddHours(-2)
                mfrm.cmdSaveMail.PerformClick()
                Return True
            End Function)
        ' After the save, the module-level mail settings already have sending turned on.
        Assert.True(valsaLio.basCalendar.pinfMail.bolMailSend)
        ' Cleared so that the values checked below can only come from frmCalendarMin_Load reading
        ' them back with pGetSaveSystemInfo at the next start.
        valsaLio.basCalendar.pinfMail = Nothing
        Dim shown As String() = Nothing
        pRunProgram(AddressOf pOpenTaskWindow, AddressOf Ready,
            Function()
                ' Read off the reopened window's controls, so that the saved settings are checked
                ' as shown as well as as loaded.
                shown = {mfrm.chkMail.Checked.ToString, mfrm.TxtSMTPAddr.Text, mfrm.TxtSMTPUser.Text, mfrm.TxtSMTPPass.Text,
                         mfrm.chkSMTPSSL.Checked.ToString, mfrm.TxtSMTPPort.Text, mfrm.TxtSendMailAddr.Text, mfrm.TxtFromMailAddr.Text}
                Return True
            End Function)
        With valsaLio.basCalendar.pinfMail
            Assert.Equal({"True", "smtp.example.com", "user", "pass", "True", "587", "to@example.com,cc@example.com", "from@example.com"},
                         {.bolMailSend.ToString, .strSMTPAddr, .strSMTPUser, .strSMTPPass, .bolChkSMTPSSL.ToString, CStr(.intSMTPPort), .strSendMailAddr, .strFromMailAddr})
        End With
        Assert.Equal({"True", "smtp.example.com", "user", "pass", "True", "587", "to@example.com,cc@example.com", "from@example.com"}, shown)
    End Sub

    ''' <summary>
    ''' Mail settings as the task window saves them, pointing at the listener; the notification time
    ''' is this minute.
    ''' </summary>
    Private Sub SetNotification(ByVal intPort As Integer, ByVal bolSend As Boolean)
        Dim infMail As New valsaLio.basCalendar.pinfMailSetting With {.bolMailSend = bolSend, .strSMTPAddr = "127.0.0.1", .strSMTPUser = "",
            .strSMTPPass = "", .intSMTPPort = intPort, .strSendMailAddr = "to@example.com", .strFromMailAddr = "from@example.com"}
        Dim strMessage As String = ""
        ' Saved through the same call that frmCalendarMin_Load uses to read them, so that the next
        ' program start picks them up.
        Assert.Equal(valsaLio.basComm.eRetCode.ok, valsaLio.basCalendar.pGetSaveSystemInfo(valsaLio.basComm.eGetSave.eSave, infMail, strMessage))
        ' Not in the last seconds of a minute, so that the minute does not pass before the first tick.
        If Now.Second >= 50 Then Threading.Thread.Sleep((61 - Now.Second) * 1000)
        ' The full current date and time as text: objTimer_Tick reads pHHMM with CDate and
        ' compares only hour and minute, so a run started at 10:32:15 matches on every tick during
        ' 10:32.
        pOnProgramThread(Sub() valsaLio.My.MySettings.Default.HHMM = CStr(Now))
    End Sub

    ''' <summary>
    ''' The wait starts at the step's first call, not when the step is made: called first at
    ''' 10:00:00 with 3, it returns True after 10:00:03. datEnd starts as Nothing, the default Date,
    ''' which marks the wait as not started, and each returned function has its own datEnd.
    ''' </summary>
    Private Function WaitSeconds(ByVal intSeconds As Integer) As Func(Of Boolean)
        Dim datEnd As Date = Nothing
        Return Function()
                   If datEnd = Nothing Then datEnd = Now.AddSeconds(intSeconds)
                   Return Now > datEnd
               End Function
    End Function

    <Fact>
    Public Sub Notification_SendsTodaysTasksOnce_AtTheTime()
        Using objSmtp As New SmtpListener
            ' The third row is for 1 January and ends in 1, so it is left out even on that day.
            pFreshStart({Today.Month, Today.Day, "作業", "Backup", "disk", 0}, {99, 99, "確認", "Report", "daily", 0}, {1, 1, "確認", "Other", "x", 1})
            SetNotification(objSmtp.pPort, True)
            ' The run waits for the first mail and then three more seconds, so that a second send
            ' in the same minute would also be caught.
            pRunProgram(Function() objSmtp.pMails.Count > 0, WaitSeconds(3))
            ' Exactly one mail: mstrMailDay stops the later ticks of the same minute from sending
            ' again.
            Assert.Single(objSmtp.pMails)
            Dim strMail As String = objSmtp.pMails.First
            Assert.Contains("RCPT TO:<to@example.com>", strMail)
            Assert.Matches("(?m)^Subject: .*" & Today.ToString("yyyy/MM/dd"), strMail)
            ' The body begins with the two tasks in 月, 日 order, each line tab-separated and ended
            ' by CrLf.
            Assert.StartsWith("作業" & vbTab & "Backup" & vbTab & "disk" & vbCrLf & "確認" & vbTab & "Report" & vbTab & "daily" & vbCrLf & "----", SmtpListener.pBody(strMail))
        End Using
    End Sub

    <Fact>
    Public Sub Notification_Off_SendsNothing()
        Using objSmtp As New SmtpListener
            pFreshStart({99, 99, "確認", "Report", "daily", 0})
            ' With bolMailSend False, objTimer_Tick returns at its first test on every tick.
            SetNotification(objSmtp.pPort, False)
            pRunProgram(WaitSeconds(3))
            Assert.Empty(objSmtp.pMails)
        End Using
    End Sub

    <Fact>
    Public Sub Notification_SendFails_ShowsMessage()
        Dim intPort As Integer
        ' The listener is stopped at once, so nothing listens on that port and the send fails.
        Using objSmtp As New SmtpListener
            intPort = objSmtp.pPort
        End Using
        pFreshStart({99, 99, "確認", "Report", "daily", 0})
        SetNotification(intPort, True)
        Dim messages As New List(Of String)
        ' objTimer_Tick shows the failure message from pSendMail in a box, which is answered with
        ' OK and whose text is kept in messages.
        pRunProgram(pAnswer("OK", messages))
        Assert.StartsWith("メール送信に失敗しました.", messages(0))
    End Sub

    <Fact>
    Public Sub NotificationTime_KeptAcrossRestart()
        pFreshStart()
        pRunProgram(AddressOf pOpenTaskWindow, AddressOf Ready,
            Function()
                ' 07:45 is saved into My.Settings.HHMM from pHHMM by frmCalendarMin_FormClosing
                ' when the program ends.
                mfrm.objTime.Value = Today.AddHours(7).AddMinutes(45)
                mfrm.cmdClose.PerformClick()
                Return True
            End Function)
        ' Both pHHMM and the in-memory settings are reset, so that 07:45 can only come back from
        ' the stored settings.
        valsaLio.basCalendar.pHHMM = ""
        pOnProgramThread(Sub() valsaLio.My.MySettings.Default.Reload())
        Dim datShown As Date
        pRunProgram(AddressOf pOpenTaskWindow, AddressOf Ready,
            Function()
                datShown = mfrm.objTime.Value
                Return True
            End Function)
        Assert.Equal("07:45", datShown.ToString("HH:mm"))
    End Sub

End Class
