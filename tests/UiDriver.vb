''' <summary>
''' Starts the program as its users do (My.MyApplication.Run) and drives its windows from a
''' Windows Forms timer: each step is tried every 100 ms until it returns True. A step that opens
''' a modal window clicks through pClickLater, so that the timer goes on inside that window.
''' </summary>
Friend Module UiDriver

    Private mbolPrepared As Boolean = False

    ''' <summary>
    ''' Settings go to a folder of the tests' own (XDG_CONFIG_HOME), never to the user's.
    ''' </summary>
    Public Sub pPrepare()
        If mbolPrepared Then Exit Sub
        mbolPrepared = True
        Dim strHome As String = IO.Path.Combine(IO.Path.GetTempPath(), "valsaLio.Tests." & Process.GetCurrentProcess().Id)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", IO.Path.Combine(strHome, "config"))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", IO.Path.Combine(strHome, "data"))
    End Sub

    Public Sub pRunProgram(ParamArray steps() As Func(Of Boolean))
        pPrepare()
        Dim intStep As Integer = 0
        Dim bolBusy As Boolean = False
        Dim objError As Exception = Nothing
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
        Dim app As New valsaLio.My.MyApplication
        app.Run(New String() {})
        objTimer.Dispose()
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

    Public Sub pClickLater(ByVal objButton As Control)
        objButton.BeginInvoke(New Action(Sub() DirectCast(objButton, IButtonControl).PerformClick()))
    End Sub

End Module
