Public Class StartTest

    <Fact>
    Public Sub Start_MainWindow_ButtonOpensTaskWindow()
        pRunProgram(
            Function()
                Dim frmMain = pFindForm(Of valsaLio.frmCalendarMin)()
                If frmMain Is Nothing Then Return False
                Assert.Same(frmMain, Application.OpenForms(0))
                pClickLater(frmMain.cmdTask)
                Return True
            End Function,
            Function() pFindForm(Of valsaLio.frmTASK)() IsNot Nothing)
    End Sub

End Class
