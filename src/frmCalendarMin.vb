Public Class frmCalendarMin

    Private Sub frmCalendarMin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        pGetSaveFormSetting(eGetSave.eSave, Me, True, False, True, False, False, False, False, False)
    End Sub
    Private Sub frmCalendarMin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False, False, False)
    End Sub

#Region "各ボタン"
    Private Sub cmdTask_Click(sender As Object, e As EventArgs) Handles cmdTask.Click
        ' A new window each time: frmTASK connects on its first Shown and disconnects on closing.
        Using frm As New frmTASK
            frm.ShowDialog(Me)
        End Using
    End Sub
#End Region

End Class
