''' <summary>
''' Opens the task window of the running program and drives its list and editing controls, then
''' checks the list lines, the M_TASK rows read with pQuery, and the message boxes. Ready stores the
''' open window in mfrm for the steps that follow and for the asserts after the run. Clicks that
''' open a message box go through pLater, and pAnswer answers that box and collects its text in
''' messages. A step that waits for a box to close returns False while pMessageBox still finds one.
''' </summary>
Public Class TaskWindowTest

    Private mfrm As valsaLio.frmTASK
    ''' <summary>
    ''' The list shows each task name followed by 100 spaces.
    ''' </summary>
    Private ReadOnly mPAD As String = Space(100)

    Private Function Ready() As Boolean
        mfrm = pTaskWindow()
        Return mfrm IsNot Nothing
    End Function

    <Fact>
    Public Sub Open_ListsActiveTasksInOrder()
        ' The listed 連番 follow the order in which the rows are given here: A is 2, B is 1, C is 3.
        ' Sorting by 月, 日 and then 連番 puts 01-15 first and B before C on 03-07, and X ends in 1,
        ' so it is not listed.
        pFreshStart({3, 7, "作業", "B", "b", 0}, {1, 15, "確認", "A", "a", 0}, {3, 7, "報告", "C", "c", 0}, {2, 1, "その他", "X", "x", 1})
        pRunProgram(AddressOf pOpenTaskWindow, AddressOf Ready)
        Assert.Equal({"01-15" & vbTab & "確認" & vbTab & "A" & mPAD & vbTab & "a" & vbTab & "有効" & vbTab & "2",
                      "03-07" & vbTab & "作業" & vbTab & "B" & mPAD & vbTab & "b" & vbTab & "有効" & vbTab & "1",
                      "03-07" & vbTab & "報告" & vbTab & "C" & mPAD & vbTab & "c" & vbTab & "有効" & vbTab & "3"}, pItems(mfrm.lstTask))
        ' The database is expected in the settings location and not beside the program.
        Assert.True(IO.File.Exists(pSettingDatabase()))
        Assert.False(IO.File.Exists(pProgramDatabase()))
    End Sub

    <Fact>
    Public Sub AddNew_Save_InsertsTask()
        pFreshStart()
        pRunProgram(AddressOf pOpenTaskWindow, AddressOf Ready,
            Function()
                mfrm.cmdAddNew.PerformClick()
                mfrm.cmbMM.Text = "12"
                mfrm.cmbDD.Text = "31"
                mfrm.cmbClassification.Text = "報告"
                mfrm.txtTaskName.Text = "月末報告"
                mfrm.txtComment.Text = "提出する"
                mfrm.cmdSave.PerformClick()
                Return True
            End Function)
        Assert.Equal({"12-31" & vbTab & "報告" & vbTab & "月末報告" & mPAD & vbTab & "提出する" & vbTab & "有効" & vbTab & "1"}, pItems(mfrm.lstTask))
        Dim strToday As String = Now.ToString("yyyy/MM/dd")
        ' pQuery joins the columns of each row with "|"; each LIKE gives 1 when the stored date
        ' begins with today's yyyy/MM/dd, and the first new task gets 連番 1.
        Assert.Equal({"12|31|報告|月末報告|提出する|0|0|" & Environment.UserName & "|" & Environment.UserName & "|1|1"},
                     pQuery("SELECT 月, 日, 分類, タスク名, 内容, 実施フラグ, 無効フラグ, 作成ユーザー名, 更新ユーザー名, 作成日 LIKE '" & strToday & "%', 更新日 LIKE '" & strToday & "%' FROM M_TASK"))
    End Sub

    <Fact>
    Public Sub SelectRow_Save_UpdatesThatRow_InvalidLeavesList()
        pFreshStart({5, 10, "作業", "点検", "前", 0}, {6, 1, "確認", "他", "そのまま", 0})
        pRunProgram(AddressOf pOpenTaskWindow, AddressOf Ready,
            Function()
                mfrm.lstTask.SelectedIndex = 0
                ' Selecting a row fills the fields, with month and day shown as two digits ("05")
                ' and its 連番 in lblRenBan.
                Assert.Equal({"05", "10", "作業", "点検", "前", "1"}, {mfrm.cmbMM.Text, mfrm.cmbDD.Text, mfrm.cmbClassification.Text, mfrm.txtTaskName.Text, mfrm.txtComment.Text, mfrm.lblRenBan.Text})
                Assert.True(mfrm.lblUpDate.Visible And mfrm.chkInvalid.Visible And Not mfrm.lblAddNew.Visible)
                mfrm.txtComment.Text = "後"
                mfrm.cmdSave.PerformClick()
                ' The update changed only 内容 and kept the row's 連番.
                Assert.Equal({"5|10|点検|後|0", "6|1|他|そのまま|0"}, pQuery("SELECT 月, 日, タスク名, 内容, 無効フラグ FROM M_TASK ORDER BY 連番"))
                mfrm.lstTask.SelectedIndex = 0
                mfrm.chkInvalid.Checked = True
                mfrm.cmdSave.PerformClick()
                Return True
            End Function)
        ' The row marked invalid is kept with 無効フラグ 1, and the list then holds only the other row,
        ' whose 連番 is 2.
        Assert.Equal({"1|1", "2|0"}, pQuery("SELECT 連番, 無効フラグ FROM M_TASK ORDER BY 連番"))
        Assert.Equal(1, mfrm.lstTask.Items.Count)
        Assert.EndsWith("有効" & vbTab & "2", pItems(mfrm.lstTask)(0))
    End Sub

    <Fact>
    Public Sub AfterUpdateOrDelete_NextSaveAddsNewTask()
        pFreshStart({5, 10, "作業", "点検", "前", 0}, {6, 1, "確認", "他", "x", 0})
        Dim messages As New List(Of String)
        pRunProgram(AddressOf pOpenTaskWindow, AddressOf Ready,
            Function()
                mfrm.lstTask.SelectedIndex = 0
                ' Saving the selected row updates it; the next save must then add a new row and
                ' not write over row 1.
                mfrm.cmdSave.PerformClick()
                mfrm.txtTaskName.Text = "新規"
                mfrm.txtComment.Text = "追加"
                mfrm.cmdSave.PerformClick()
                ' Sorted by 月, 日, 連番, the list is now row 1, then the new row 3 with row 1's date,
                ' then row 2 on 6/1, so index 2 deletes 連番 2.
                mfrm.lstTask.SelectedIndex = 2
                pLater(mfrm, AddressOf mfrm.objMenuDel1.PerformClick)
                Return True
            End Function, pAnswer("Yes", messages),
            Function()
                ' Waits until the confirmation box has closed and the task window is found again.
                If pMessageBox() IsNot Nothing OrElse Not Ready() Then Return False
                mfrm.txtTaskName.Text = "再登録"
                mfrm.txtComment.Text = "削除後"
                mfrm.cmdSave.PerformClick()
                Return True
            End Function)
        ' The save after the delete adds 連番 4, and 連番 2 stays gone.
        Assert.Equal({"1|点検|前", "3|新規|追加", "4|再登録|削除後"}, pQuery("SELECT 連番, タスク名, 内容 FROM M_TASK ORDER BY 連番"))
    End Sub

    <Fact>
    Public Sub ShowInvalid_Refresh_ListsGreyRows_AndIsRemembered()
        pFreshStart({1, 1, "作業", "無効データの削除", "ログ", 0}, {1, 2, "確認", "停止中", "x", 1})
        Dim colors As New List(Of Color)
        Dim intCount As Integer = 0
        pRunProgram(AddressOf pOpenTaskWindow, AddressOf Ready,
            Function()
                Assert.Equal(1, mfrm.lstTask.Items.Count)
                mfrm.chkInvalidWhere.Checked = True
                mfrm.cmdReresh.PerformClick()
                Assert.Equal(2, mfrm.lstTask.Items.Count)
                Using bmp As New Bitmap(mfrm.lstTask.Width, mfrm.lstTask.Height)
                    mfrm.lstTask.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                    For i = 0 To 1
                        Dim rect = mfrm.lstTask.GetItemRectangle(i)
                        ' Samples each item's colour 5 pixels inside its right edge at half its
                        ' height, where the row background shows.
                        colors.Add(bmp.GetPixel(rect.Right - 5, rect.Top + rect.Height \ 2))
                    Next
                End Using
                mfrm.cmdClose.PerformClick()
                Return True
            End Function,
            AddressOf pOpenTaskWindow, AddressOf Ready,
            Function()
                intCount = mfrm.lstTask.Items.Count
                Return True
            End Function)
        Assert.NotEqual(Color.LightGray.ToArgb, colors(0).ToArgb)
        ' Only the invalid row is drawn light grey.
        Assert.Equal(Color.LightGray.ToArgb, colors(1).ToArgb)
        Assert.True(mfrm.chkInvalidWhere.Checked)
        ' After the window is reopened, the check box is still set and both rows are still listed.
        Assert.Equal(2, intCount)
    End Sub

    <Fact>
    Public Sub Delete_AsksYesNo_YesDeletes_NoKeeps()
        pFreshStart({1, 1, "作業", "A", "a", 0}, {2, 2, "作業", "B", "b", 0})
        Dim messages As New List(Of String)
        Dim objDelete As Func(Of Boolean) =
            Function()
                mfrm.lstTask.SelectedIndex = 0
                pLater(mfrm, AddressOf mfrm.objMenuDel1.PerformClick)
                Return True
            End Function
        ' The same delete runs twice: answered No first, then Yes.
        pRunProgram(AddressOf pOpenTaskWindow, AddressOf Ready, objDelete, pAnswer("No", messages),
            Function()
                If pMessageBox() IsNot Nothing Then Return False
                ' No keeps both rows.
                Assert.Equal(2, pQuery("SELECT 連番 FROM M_TASK").Count)
                Return True
            End Function,
            AddressOf Ready, objDelete, pAnswer("Yes", messages),
            Function() pMessageBox() Is Nothing AndAlso Ready())
        Assert.StartsWith("タスクを削除します.", messages(0))
        ' Yes removes the selected first row, so only 連番 2 is left.
        Assert.Equal({"2"}, pQuery("SELECT 連番 FROM M_TASK"))
        Assert.Equal(1, mfrm.lstTask.Items.Count)
    End Sub

    <Fact>
    Public Sub Save_WithEmptyItem_ShowsFirstMissing_WritesNothing()
        pFreshStart()
        Dim messages As New List(Of String)
        Dim objAnswer As Func(Of Boolean) = pAnswer("OK", messages)
        pRunProgram(AddressOf pOpenTaskWindow, AddressOf Ready,
            Function()
                ' With the classification cleared and the other fields still empty, only the first
                ' missing item is reported.
                mfrm.cmbClassification.SelectedIndex = -1
                pLater(mfrm, AddressOf mfrm.cmdSave.PerformClick)
                Return True
            End Function, objAnswer,
            Function()
                If pMessageBox() IsNot Nothing Then Return False
                mfrm.cmbClassification.SelectedIndex = 1
                mfrm.txtComment.Text = "内容あり"
                pLater(mfrm, AddressOf mfrm.cmdSave.PerformClick)
                Return True
            End Function, objAnswer,
            Function()
                If pMessageBox() IsNot Nothing Then Return False
                mfrm.txtTaskName.Text = "名前"
                mfrm.txtComment.Text = ""
                pLater(mfrm, AddressOf mfrm.cmdSave.PerformClick)
                Return True
            End Function, objAnswer)
        ' One message for each save, in the order classification, task name, comment.
        Assert.Equal({"分類が未設定です.", "タスク名が未設定です.", "コメントが未設定です."}, messages)
        ' None of the three saves wrote a row.
        Assert.Empty(pQuery("SELECT 連番 FROM M_TASK"))
    End Sub

    <Fact>
    Public Sub NoDatabase_ShowsMessage_HidesAddAndSave()
        pFreshStart()
        ' Without the program's database the task window reports it as missing.
        IO.File.Delete(pProgramDatabase())
        Dim messages As New List(Of String)
        pRunProgram(AddressOf pOpenTaskWindow, pAnswer("OK", messages), AddressOf Ready)
        Assert.StartsWith("指定のファイルが存在していません.", messages(0))
        Assert.EndsWith("タスク登録はできません.", messages(0))
        ' Neither the add button nor the save button is visible.
        Assert.False(mfrm.cmdAddNew.Visible Or mfrm.cmdSave.Visible)
    End Sub

End Class
