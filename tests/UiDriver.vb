' The program's windows live on one thread at a time: the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program as its users do (My.MyApplication.Main) and drives its windows from a
''' Windows Forms timer: each step is tried every 100 ms until it returns True. A step that opens
''' a modal window does it through pLater, so that the timer goes on inside that window. Every
''' start runs on one thread, as in one process: My.Application is kept per thread.
''' </summary>
Friend Module UiDriver

    Private mbolPrepared As Boolean = False
    Private ReadOnly mProgramThread As New Concurrent.BlockingCollection(Of Action)
    Private mstrHome As String = IO.Path.Combine(IO.Path.GetTempPath(), "valsaLio.Tests." & Process.GetCurrentProcess().Id)

    ''' <summary>
    ''' The program's own folder (the test runner runs a shadow copy of it).
    ''' </summary>
    Public ReadOnly pProgramFolder As String = IO.Path.GetDirectoryName(New Uri(GetType(valsaLio.frmTASK).Assembly.CodeBase).LocalPath)

    ''' <summary>
    ''' Settings go to a folder of the tests' own (XDG_CONFIG_HOME), never to the user's.
    ''' </summary>
    Public Sub pPrepare()
        If mbolPrepared Then Exit Sub
        mbolPrepared = True
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", IO.Path.Combine(mstrHome, "config"))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", IO.Path.Combine(mstrHome, "data"))
        Dim objThread As New Threading.Thread(Sub()
                                                  For Each objAction In mProgramThread.GetConsumingEnumerable()
                                                      objAction()
                                                  Next
                                              End Sub) With {.IsBackground = True}
        objThread.SetApartmentState(Threading.ApartmentState.STA)
        objThread.Start()
    End Sub

    ''' <summary>
    ''' No settings and no Setting folder; the shipped database lies beside the program, as after
    ''' an install, with the given rows (月, 日, 分類, タスク名, 内容, 無効フラグ). The program's
    ''' running settings are those of a new process.
    ''' </summary>
    Public Sub pFreshStart(ParamArray rows()() As Object)
        pPrepare()
        If IO.Directory.Exists(mstrHome) Then IO.Directory.Delete(mstrHome, True)
        pOnProgramThread(Sub() valsaLio.My.MySettings.Default.Reload())
        valsaLio.basCalendar.pHHMM = ""
        valsaLio.basCalendar.pinfMail = Nothing
        Dim strSetting As String = IO.Path.Combine(pProgramFolder, "Setting")
        If IO.Directory.Exists(strSetting) Then IO.Directory.Delete(strSetting, True)
        IO.File.Copy(IO.Path.Combine(pProgramFolder, "shipped", "dbCalenderInfo.mdb"), pProgramDatabase(), True)
        For Each row In rows
            pExecute("INSERT INTO M_TASK (月, 日, 分類, タスク名, 内容, 実施フラグ, 無効フラグ) VALUES (?, ?, ?, ?, ?, 0, ?)", row)
        Next
    End Sub

    Public Function pProgramDatabase() As String
        Return IO.Path.Combine(pProgramFolder, "dbCalenderInfo.mdb")
    End Function

    Public Function pSettingDatabase() As String
        Return IO.Path.Combine(pProgramFolder, "Setting", "dbCalenderInfo.mdb")
    End Function

    Private Function pOpen() As Mono.Data.Sqlite.SqliteConnection
        Dim strFile As String = If(IO.File.Exists(pSettingDatabase()), pSettingDatabase(), pProgramDatabase())
        Dim objConn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & strFile)
        objConn.Open()
        Return objConn
    End Function

    Public Sub pExecute(ByVal strSQL As String, ByVal values() As Object)
        Using objConn = pOpen(), objComm As New Mono.Data.Sqlite.SqliteCommand(strSQL, objConn)
            For Each objValue In values
                objComm.Parameters.Add(New Mono.Data.Sqlite.SqliteParameter() With {.Value = objValue})
            Next
            objComm.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Each row of the query, its columns joined by "|".
    ''' </summary>
    Public Function pQuery(ByVal strSQL As String) As List(Of String)
        Dim rows As New List(Of String)
        Using objConn = pOpen(), objComm As New Mono.Data.Sqlite.SqliteCommand(strSQL, objConn), objReader = objComm.ExecuteReader()
            Do While objReader.Read()
                rows.Add(String.Join("|", Enumerable.Range(0, objReader.FieldCount).Select(Function(i) CStr(objReader(i)))))
            Loop
        End Using
        Return rows
    End Function

    ''' <summary>
    ''' Runs the action on the program's thread. My.Settings is used there only, since it saves
    ''' itself on the Shutdown of the My.Application of the thread that first uses it.
    ''' </summary>
    Public Sub pOnProgramThread(ByVal objAction As Action)
        pPrepare()
        Dim objError As Exception = Nothing
        Dim objDone As New Threading.ManualResetEventSlim
        mProgramThread.Add(
            Sub()
                Try
                    objAction()
                Catch ex As Exception
                    objError = ex
                End Try
                objDone.Set()
            End Sub)
        objDone.Wait()
        If objError IsNot Nothing Then Throw New Exception(objError.Message, objError)
    End Sub

    Public Sub pRunProgram(ParamArray steps() As Func(Of Boolean))
        Dim objError As Exception = Nothing
        pOnProgramThread(
            Sub()
                Dim intStep As Integer = 0
                Dim bolBusy As Boolean = False
                Dim datLimit As Date = Now.AddSeconds(60)
                Dim objTimer As New Timer With {.Interval = 100}
                AddHandler objTimer.Tick,
                    Sub()
                        If bolBusy Then Exit Sub
                        bolBusy = True
                        Try
                            If intStep < steps.Length Then
                                If steps(intStep)() Then intStep += 1
                            Else
                                pCloseLast()
                            End If
                            If Now > datLimit Then Throw New TimeoutException("step " & intStep & " did not finish.")
                        Catch ex As Exception
                            objError = ex
                            intStep = steps.Length
                        End Try
                        bolBusy = False
                    End Sub
                objTimer.Start()
                valsaLio.My.MyApplication.Main(New String() {})
                objTimer.Dispose()
            End Sub)
        If objError IsNot Nothing Then Throw New Exception(objError.Message, objError)
    End Sub

    ''' <summary>
    ''' After the steps, the windows are closed one a tick, the topmost first.
    ''' </summary>
    Private Sub pCloseLast()
        Dim frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault
        If frm IsNot Nothing Then frm.Close()
    End Sub

    Public Function pFindForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>
    ''' Runs the action from the message loop, after the step has returned.
    ''' </summary>
    Public Sub pLater(ByVal objOwner As Control, ByVal objAction As Action)
        objOwner.BeginInvoke(objAction)
    End Sub

    ''' <summary>
    ''' Step: the main window's button opens the task window.
    ''' </summary>
    Public Function pOpenTaskWindow() As Boolean
        Dim frmMain = pFindForm(Of valsaLio.frmCalendarMin)()
        If frmMain Is Nothing Then Return False
        pLater(frmMain, AddressOf frmMain.cmdTask.PerformClick)
        Return True
    End Function

    ''' <summary>
    ''' The task window once its first Shown has run to its end, else Nothing.
    ''' </summary>
    Public Function pTaskWindow() As valsaLio.frmTASK
        Dim frm = pFindForm(Of valsaLio.frmTASK)()
        If frm Is Nothing OrElse frm.lblMessage.Text = "-" OrElse frm.lblMessage.Visible OrElse Application.UseWaitCursor Then Return Nothing
        Return frm
    End Function

    Public Function pMessageBox() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm" AndAlso f.Visible)
    End Function

    ''' <summary>
    ''' Step: once a message box is shown, keeps its text and clicks its button.
    ''' </summary>
    Public Function pAnswer(ByVal strButton As String, ByVal messages As List(Of String)) As Func(Of Boolean)
        Return Function()
                   Dim frm = pMessageBox()
                   If frm Is Nothing Then Return False
                   messages.Add(CStr(frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)))
                   frm.Controls.OfType(Of Button).First(Function(b) b.Text = strButton).PerformClick()
                   Return True
               End Function
    End Function

    Public Function pItems(ByVal objList As ListBox) As List(Of String)
        Return objList.Items.Cast(Of String).ToList
    End Function

End Module
