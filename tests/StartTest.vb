''' <summary>
''' Starts the program fresh and checks that the main calendar window opens first and that its
''' button brings up the task window.
''' </summary>
Public Class StartTest

    <Fact>
    Public Sub Start_MainWindow_ButtonOpensTaskWindow()
        pFreshStart()
        pRunProgram(
            Function()
                If pFindForm(Of valsaLio.frmCalendarMin)() Is Nothing Then Return False
                Assert.IsType(Of valsaLio.frmCalendarMin)(Application.OpenForms(0))
                Return pOpenTaskWindow()
            End Function,
            Function() pTaskWindow() IsNot Nothing)
    End Sub

End Class
