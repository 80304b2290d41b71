' Windows form for maintaining the M_TASK table over the shared OLE DB connection pDBConn. The
' list box shows one tab-separated row per task, picking a row loads it into the editor, and Save
' inserts or updates depending on which of lblAddNew and lblUpDate is visible. The connection is
' opened in Shown and closed in FormClosing, and the database methods rely on that order. After
' each successful write or delete the editor is reset with SetControlDefault and the list is
' reread by MDBGetTaskList. The form also edits the mail settings held in basCalendar.pinfMail and
' keeps one filter checkbox in a per-form ini file.
Imports System.Data.OleDb
Imports System.Text

Public Class frmTASK
    ''' <summary>
    ''' Set on the first Shown event so the connect-and-load sequence runs only once, even if Shown
    ''' is raised again.
    ''' </summary>
    Private mbolShown As Boolean = False
    Private mbolKeyReturn As Boolean = False
    ''' <summary>
    ''' Re-entry guard checked by the button handlers; while it is True, a further click exits at
    ''' once.
    ''' </summary>
    Private mbolEvents As Boolean = False
    ''' <summary>
    ''' True while MDBGetTaskList clears and refills lstTask, so lstTask_SelectedIndexChanged
    ''' ignores the index changes that the refill causes.
    ''' </summary>
    Private mbolReadData As Boolean = False
    ''' <summary>
    ''' Status texts written as the fifth tab field of each list row by MDBGetTaskList and compared
    ''' verbatim by lstTask_DrawItem and lstTask_SelectedIndexChanged, so all three must agree.
    ''' </summary>
    Private Const mMSG_無効 As String = "無効"
    Private Const mMSG_有効 As String = "有効"
    ''' <summary>
    ''' Padding appended to each task name in the list text; Trim in lstTask_SelectedIndexChanged
    ''' strips it again when a row is loaded.
    ''' </summary>
    Private mSPACE100 As String = Space(100)

    Private Sub frmTASK_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Window layout is saved first through the shared helper, then this form's own ini file;
        ' the time is copied to pHHMM, and the connection is closed last, when nothing else needs
        ' the database.
        pGetSaveFormSetting(eGetSave.eSave, Me, True, False, True, False, False, False, False, False)
        GetSaveFormSetting(eGetSave.eSave)

        ' Stored as text so that frmTASK_Load can restore it with CDate when the form next opens.
        pHHMM = CStr(objTime.Value)
        pOLEDBDisConnectDB(pDBConn)
    End Sub
    Private Sub frmTASK_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False, False, False)
        GetSaveFormSetting(eGetSave.eGet)

        Me.lblAddNew.Visible = True
        Me.lblUpDate.Visible = False
        Me.lblMessage.Visible = False
        Me.lblUpDate.Top = Me.lblAddNew.Top
        Me.lblUpDate.Left = Me.lblAddNew.Left

        ' With owner drawing, lstTask_DrawItem paints every row; the list shows nothing without
        ' that handler.
        Me.lstTask.DrawMode = DrawMode.OwnerDrawFixed


        ' Fills the combo boxes before the stored time is restored and before Shown loads the
        ' list.
        SetControlDefault()

        Me.KeyPreview = True
        ' An empty pHHMM leaves the picker at its designer value; otherwise the text stored on the
        ' last close is converted back with CDate.
        If pHHMM.Length = 0 Then
        Else
            Me.objTime.Value = CDate(pHHMM)
        End If

        ' The running mail settings, in the fields that cmdSaveMail_Click saves.
        With basCalendar.pinfMail
            Me.chkMail.Checked = .bolMailSend
            Me.lblMailOK.Visible = .bolChkSendMailOk
            Me.TxtSMTPAddr.Text = .strSMTPAddr
            Me.TxtSMTPUser.Text = .strSMTPUser
            Me.TxtSMTPPass.Text = .strSMTPPass
            Me.chkSMTPSSL.Checked = .bolChkSMTPSSL
            ' A port of 0 is shown as an empty box rather than "0".
            Me.TxtSMTPPort.Text = If(.intSMTPPort = 0, "", CStr(.intSMTPPort))
            Me.TxtSendMailAddr.Text = .strSendMailAddr
            Me.TxtFromMailAddr.Text = .strFromMailAddr
        End With
        ' The panel is synced here because CheckedChanged fires only when the value actually
        ' changes, so setting the same value would leave the panel unsynced.
        Me.panMail.Enabled = Me.chkMail.Checked
    End Sub
    Private Sub frmTASK_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim strMessage As String

        If mbolShown = False Then
            mbolShown = True
            ' DoEvents lets the form finish painting before the blocking connect runs.
            Application.DoEvents()
            Me.Activate()

            strMessage = ""
            ' Buttons stay disabled while connecting; pRetVal is also assigned in the other
            ' handlers.
            Call pEnabledCommandBoutton(Me, False, False, True)
            Call pShowMessageLabel(Me, lblMessage, True, "準備中です...", 3)

            pRetVal = pMDBConnect(strMessage)
            If pRetVal = eRetCode.ok Then
                Call pShowMessageLabel(Me, lblMessage, True, "読込中です...", 3)
                Call MDBGetTaskList()
            Else
                ' On a failed connect the reason from pMDBConnect is shown and Add and Save are
                ' hidden, so no write is attempted without a connection; the list stays empty.
                strMessage = strMessage & vbNewLine & "タスク登録はできません."
                MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cmdAddNew.Visible = False
                cmdSave.Visible = False
            End If

            pUserName = pGetUserName()

        End If
        ' Runs on every Shown, including later ones, so the buttons end enabled and the status
        ' label hidden.
        Call pEnabledCommandBoutton(Me, True, False, True)
        Call pShowMessageLabel(Me, lblMessage, False, "準備中です...", 3)
        Application.DoEvents()
    End Sub
    Private Sub frmTASK_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.mbolKeyReturn = False
            ' True means move forward: plain Enter goes to the next control and Shift+Enter to the
            ' previous one. Because only an exact Shift match reverses, combinations such as
            ' Ctrl+Shift+Enter also move forward.
            Dim bol前へ移動 As Boolean = Not (e.Modifiers = Keys.Shift)
            Me.SelectNextControl(Me.ActiveControl, bol前へ移動, True, True, True)
            'SelectNextControlの第一引数には、基準となるコントロールを指定します。
            'コントロールが現在フォーカスがあるコントロールか違うかは結果が異なります。
            e.Handled = True
        Else
        End If
    End Sub

#Region "各ボタン"
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' Exits while another handler holds mbolEvents.
        If mbolEvents Then Exit Sub

        ' A validation failure skips the write entirely; ChkForm has already shown its own
        ' warning.
        pRetVal = ChkForm()
        If pRetVal = eRetCode.failed Then
        Else
            Call pEnabledCommandBoutton(Me, False, False, True)
            Call pShowMessageLabel(Me, lblMessage, True, "保存中です...", 3)


            ' MDBWriteTask chooses insert or update from lblAddNew.Visible, so the mode must not
            ' be reset before this call.
            pRetVal = MDBWriteTask()
            If pRetVal = eRetCode.failed Then
            Else
                Call pShowMessageLabel(Me, lblMessage, True, "読込中です...", 3)
                ' The editor is cleared and the list reread only after a successful write; on
                ' failure the entered values stay on screen for correction.
                SetControlDefault()
                Call MDBGetTaskList()   'データ表示
            End If
        End If
        cmbMM.Focus()
        Call pEnabledCommandBoutton(Me, True, False, True)
        Call pShowMessageLabel(Me, lblMessage, False, "準備中です...", 3)
        Application.DoEvents()
        ' Cleared at the end whatever the outcome.
        mbolEvents = False
    End Sub
    Private Sub cmdSaveMail_Click(sender As Object, e As EventArgs) Handles cmdSaveMail.Click
        Dim udt保存 As New pinfMailSetting
        Dim strMessage As String = ""
        With udt保存
            ' Saving from this panel always records mail sending as on, whatever the state of
            ' chkMail.
            .bolMailSend = True
            .bolChkSendMailOk = lblMailOK.Visible
            .strSMTPAddr = TxtSMTPAddr.Text.Trim
            .strSMTPUser = TxtSMTPUser.Text.Trim
            .strSMTPPass = TxtSMTPPass.Text.Trim
            .bolChkSMTPSSL = chkSMTPSSL.Checked
            ' The port text is converted with pIn2Number and then CInt.
            .intSMTPPort = CInt(pIn2Number(TxtSMTPPort.Text))
            .strSendMailAddr = TxtSendMailAddr.Text.Trim
            .strFromMailAddr = TxtFromMailAddr.Text.Trim
        End With
        pRetVal = pGetSaveSystemInfo(eGetSave.eSave, udt保存, strMessage)
        If pRetVal = eRetCode.failed Then
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        ' The in-memory settings are replaced after the save attempt whether it succeeded or not,
        ' so the running program uses the values on screen.
        basCalendar.pinfMail = udt保存
    End Sub
    Private Sub cmdAddNew_Click(sender As Object, e As EventArgs) Handles cmdAddNew.Click
        If mbolEvents Then Exit Sub
        mbolEvents = True
        ' Clears the editor and returns it to add mode, so the next Save inserts a new row.
        SetControlDefault()
        Me.lblAddNew.Visible = True
        Me.lblUpDate.Visible = Not Me.lblAddNew.Visible

        Me.cmbMM.Focus()
        mbolEvents = False
    End Sub
    Private Sub cmdReresh_Click(sender As Object, e As EventArgs) Handles cmdReresh.Click
        If mbolEvents Then Exit Sub
        mbolEvents = True
        Call pEnabledCommandBoutton(Me, False, False, True)
        Call pShowMessageLabel(Me, lblMessage, True, "読込中です...", 3)

        ' Rereads the list with the current chkInvalidWhere filter, so toggling that box takes
        ' effect through this button.
        Call MDBGetTaskList()

        Call pEnabledCommandBoutton(Me, True, False, True)
        Call pShowMessageLabel(Me, lblMessage, False, "準備中です...", 3)
        Application.DoEvents()
        mbolEvents = False

    End Sub

#End Region

#Region "テキスト/コンボボックス"
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTaskName.KeyPress, txtComment.KeyPress
        ' Enter and Esc characters are swallowed so these single-line boxes never receive a
        ' carriage return. Focus movement for Enter is done in frmTASK_KeyDown, which sees the key
        ' first because KeyPreview is True.
        If e.KeyChar = vbCr OrElse e.KeyChar = ChrW(27) Then
            e.Handled = True  'Enterキー（改行文字)なら無効にする
        End If
    End Sub
    Private Sub ComboBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbMM.KeyPress, cmbDD.KeyPress, cmbClassification.KeyPress
        ' Swallows the same two characters for the combo boxes, so Enter only moves focus.
        If e.KeyChar = vbCr OrElse e.KeyChar = ChrW(27) Then
            e.Handled = True  'Enterキー（改行文字)なら無効にする
        End If
    End Sub
#End Region
#Region "ListBox"
    Private Sub lstTask_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstTask.SelectedIndexChanged
        If mbolReadData Then Exit Sub
        If Me.lstTask.Items.Count = 0 Then
        Else
            If lstTask.SelectedIndex = -1 Then Exit Sub
            ' Fields are parsed from the displayed row text, not reread from the database.
            Dim strSplit() As String = Split(Me.lstTask.Text, vbTab)
            Dim strTime() As String = Nothing

            ' A row with any count other than six fields is ignored, for example one whose
            ' category or comment itself contains a tab.
            If strSplit.Length <> 6 Then
            Else
                ' Field 0 is "MM-DD". "03-15" gives month "03" and day "15", which are reformatted
                ' to two digits to match the combo items.
                strTime = Split(strSplit(0), "-")
                If strTime.Length <> 2 Then
                Else
                    Me.cmbMM.Text = pIn2Number(strTime(0).Trim).ToString("00")
                    Me.cmbDD.Text = pIn2Number(strTime(1).Trim).ToString("00")
                    Me.cmbClassification.Text = strSplit(1).Trim
                    Me.txtTaskName.Text = strSplit(2).Trim
                    Me.txtComment.Text = strSplit(3).Trim
                    ' Any text other than the exact 有効 marker counts as invalid.
                    If strSplit(4) = mMSG_有効 Then
                        Me.chkInvalid.Checked = False
                    Else
                        Me.chkInvalid.Checked = True
                    End If

                    ' The row key shown in lblRenBan is what MDBWriteTask updates and
                    ' objMenuDel1_Click deletes.
                    Me.lblRenBan.Text = strSplit(5).Trim

                    ' Switches to update mode so the next Save runs an UPDATE on this row.
                    Me.lblUpDate.Visible = True
                    Me.lblAddNew.Visible = Not Me.lblUpDate.Visible
                    Me.chkInvalid.Visible = True
                End If
            End If
        End If
    End Sub
    Private Sub lstTask_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles lstTask.DrawItem

        '無効データは、薄い灰色

        If e.Index = -1 Then Exit Sub

        Try
            '描画するブラシの設定
            Dim myBrush As Brush = New System.Drawing.SolidBrush(Me.lstTask.ForeColor)
            Dim strListBoxText As String = CStr(Me.lstTask.Items(e.Index))
            '項目の背景色を描画する
            e.DrawBackground()


            ' Only the row's 有効/無効 field decides the grey style. Selected rows always keep the
            ' default colours.
            If Split(strListBoxText, vbTab)(4) <> mMSG_無効 Or (e.State And DrawItemState.Selected) <> 0 Then
            Else    '選択されていないこと
                ' Unselected invalid rows get a light grey background and red text. The
                ' surrounding Try swallows any exception, so one bad row cannot stop the rest of
                ' the list from painting.
                myBrush = Brushes.Red
                e.Graphics.FillRectangle(Brushes.LightGray, _
                    New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            End If
            e.Graphics.DrawString(CStr(Me.lstTask.Items(e.Index)), _
                e.Font, myBrush, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))

            'フォーカス枠の描画
            e.DrawFocusRectangle()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub objMenuDel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objMenuDel1.Click
        Dim msgResponse As MsgBoxResult = MsgBoxResult.No
        Dim strMessage As String = ""

        If Me.lstTask.Items.Count = 0 Then
        Else
            ' With nothing selected, or with lblRenBan reading as 0, control jumps to EndSub
            ' without asking.
            If lstTask.SelectedIndex = -1 Then GoTo EndSub
            If pIn2Number(Me.lblRenBan.Text) = 0 Then GoTo EndSub
            '削除
            msgResponse = MsgBoxResult.No
            strMessage = "タスクを削除します." & vbNewLine & _
                        "無効ではなく、削除です."
            ' The prompt states that this is a real delete and not the invalid flag.
            msgResponse = MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If msgResponse = MsgBoxResult.No Then
            Else
                Call pShowMessageLabel(Me, lblMessage, True, "削除中です...", 3)

                ' Deletes by the key loaded from the selected row.
                pRetVal = MDBDeleteTask(CInt(pIn2Number(Me.lblRenBan.Text)))
                If pRetVal = eRetCode.failed Then
                Else
                    Call pShowMessageLabel(Me, lblMessage, True, "読込中です...", 3)
                    SetControlDefault()
                    Call MDBGetTaskList()   'データ表示
                End If
            End If
        End If
EndSub:
        ' The skipped and the completed paths both end here, so the buttons and status label are
        ' restored either way.
        Call pEnabledCommandBoutton(Me, True, False, True)
        Call pShowMessageLabel(Me, lblMessage, False, "準備中です...", 3)
        Application.DoEvents()
        mbolEvents = False
    End Sub
#End Region

#Region "無効"
    Private Sub chkInvalid_CheckedChanged(sender As Object, e As EventArgs) Handles chkInvalid.CheckedChanged
        ' The green background only marks the box as checked; it has no other effect.
        If Me.chkInvalid.Checked Then
            Me.chkInvalid.BackColor = Color.LightGreen
        Else
            Me.chkInvalid.BackColor = Me.BackColor
        End If
    End Sub
    Private Sub chkInvalidWhere_CheckedChanged(sender As Object, e As EventArgs) Handles chkInvalidWhere.CheckedChanged
        ' Only the colour changes here; the filter is applied on the next MDBGetTaskList, such as
        ' the one run by the refresh button.
        If Me.chkInvalidWhere.Checked Then
            Me.chkInvalidWhere.BackColor = Color.LightGreen
        Else
            Me.chkInvalidWhere.BackColor = Me.BackColor
        End If
    End Sub
#End Region

    Private Sub chkMail_CheckedChanged(sender As Object, e As EventArgs) Handles chkMail.CheckedChanged
        If Me.chkMail.Checked Then
            Me.chkMail.BackColor = Color.LightGreen
        Else
            Me.chkMail.BackColor = Me.BackColor
        End If
        ' The panel's enabled state follows the box; when the panel opens, focus goes to the first
        ' SMTP field.
        Me.panMail.Enabled = Me.chkMail.Checked
        If Me.panMail.Enabled Then
            Me.TxtSMTPAddr.Focus()
        Else
        End If
    End Sub
    Private Sub chkSMTPSSL_CheckedChanged(sender As Object, e As EventArgs) Handles chkSMTPSSL.CheckedChanged
        If Me.chkSMTPSSL.Checked Then
            Me.chkSMTPSSL.BackColor = Color.LightGreen
        Else
            Me.chkSMTPSSL.BackColor = Me.BackColor
        End If
    End Sub

#Region "各処理"
    Private Function ChkForm() As eRetCode
        ChkForm = eRetCode.ok
        Dim strMessage As String = ""
        ' Month and day are read before the Try, so a conversion error here is not caught by it.
        Dim int月 As Integer = CInt(pIn2Number(cmbMM.Text))
        Dim int日 As Integer = CInt(pIn2Number(cmbDD.Text))
        Dim strMMDD As String = ""


        Try
            ' Required fields are checked in the order category, task name, comment; only the
            ' first missing one is reported.
            If cmbClassification.Text.Trim.Length = 0 Then
                strMessage = "分類が未設定です."
            ElseIf txtTaskName.Text.Trim.Length = 0 Then
                strMessage = "タスク名が未設定です."
            ElseIf txtComment.Text.Trim.Length = 0 Then
                strMessage = "コメントが未設定です."

            Else
                ' A month or day of 99 skips the date check.
                If int月 = 99 Then
                ElseIf int日 = 99 Then
                Else
                    ' Builds a date in the current year from the chosen month and day for IsDate
                    ' to test.
                    strMMDD = CStr(Year(Now)) & "/" & int月.ToString & "/" & int日.ToString
                    If IsDate(strMMDD) Then
                    Else
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception becomes the message text, so it also makes the function return failed.
            strMessage = "ChkFrom.でエラーがありました."
            strMessage = strMessage & vbNewLine & " " & ex.Message
            strMessage = strMessage & vbNewLine & "のエラーがありました."
        End Try
        ' Any message means failed; the warning is shown here, so callers only need to branch on
        ' the result.
        If strMessage.Length = 0 Then
        Else
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ChkForm = eRetCode.failed
        End If
    End Function
    Private Sub GetSaveFormSetting(ByVal bolGet As eGetSave)
        Const cPROGRAM_NAME As String = "frmTASK.GetSaveFormSetting"
        Dim strSaveFile As String '保存先ディレクトリ名
        Dim strSaveFileFullPath As String
        Dim strBuff As String
        Dim intPosition As Integer = 0
        Dim strKoumoku As String
        Dim strData As String = ""
        Dim bolBuf As Boolean = False
        Dim objFile As System.IO.StreamWriter

        strSaveFile = pGetPath2GalratecAppSettingExeRoute()

        ' The file name is the executable route name, an underscore, this form's Name and ".ini",
        ' placed in the directory from pGetPath2GalratecAppSettingExeRoute.
        strSaveFileFullPath = pAdd_PathFile(strSaveFile, pGetApp2RouteExecuteName() & "_" & Me.Name & ".ini")

        If bolGet = eGetSave.eGet Then
            ' Reset first, so a missing or unreadable file leaves the filter off.
            Me.chkInvalidWhere.Checked = False
            If System.IO.File.Exists(strSaveFileFullPath) Then
            Else
                GoTo EndSub
            End If

            Dim iFile As System.IO.StreamReader = New System.IO.StreamReader(strSaveFileFullPath, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Try
                Do
                    strBuff = iFile.ReadLine()
                    ' At end of file ReadLine returns Nothing, which VB compares as equal to "",
                    ' so it falls into this skip branch and the Loop Until test then ends the
                    ' loop.
                    If strBuff = "" Then   '空なら行読み飛ばし
                    Else
                        intPosition = InStr(strBuff, ":")

                        If intPosition > 0 Then
                            ' The key keeps its colon: "CHK_INVALID_WHERE:True" gives key
                            ' "CHK_INVALID_WHERE:" and data "True", which UCase turns into TRUE.
                            ' Header lines also contain a colon, but their keys match nothing and
                            ' are ignored.
                            strKoumoku = Mid(strBuff, 1, intPosition)
                            strData = Mid(strBuff, intPosition + 1)

                            If UCase(strData) = "TRUE" Then
                                bolBuf = True
                            Else
                                bolBuf = False
                            End If

                            If strKoumoku = "CHK_INVALID_WHERE:" Then
                                Me.chkInvalidWhere.Checked = bolBuf
                            End If
                        End If

                    End If
                Loop Until strBuff Is Nothing
                iFile.Close()
            Catch ex As Exception

            End Try
        Else
            ' The old file is deleted first; if it still exists afterwards, saving is skipped.
            If System.IO.File.Exists(strSaveFileFullPath) Then
                Try
                    System.IO.File.Delete(strSaveFileFullPath)
                Catch ex As Exception

                End Try
                If System.IO.File.Exists(strSaveFileFullPath) Then
                    GoTo EndSub
                End If
            End If

            '保存
            objFile = New System.IO.StreamWriter(strSaveFileFullPath, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Try
                objFile.WriteLine("------------------------------------------------------")
                objFile.WriteLine("# File Make Date:" & Format(Now, "yyyy/MM/dd HH:mm:ss"))
                objFile.WriteLine("------------------------------------------------------")
                'ファイルの中に書く
                objFile.Write("CHK_INVALID_WHERE:" & chkInvalidWhere.Checked.ToString & vbNewLine)
                objFile.Close()

            Catch ex As Exception

            End Try
        End If

EndSub:
    End Sub

    Private Function MDBGetTaskList() As eRetCode
        MDBGetTaskList = eRetCode.failed

        Dim objOLEDbComm As New OleDbCommand
        Dim objOLEDbReader As OleDbDataReader = Nothing

        Dim strSQLSelect As String = "" 'SQL SELECT
        Dim strKoumoku As String = "" 'String 
        Dim strMessage As String = ""

        ' Suppresses selection handling during the clear and refill. It is reset at the end even
        ' after an error, because the Catch does not rethrow.
        mbolReadData = True
        Me.lstTask.Items.Clear()

        Try
            '■■■■ リーダー開く
            objOLEDbComm.Connection = pDBConn
            strSQLSelect = "Select "
            strSQLSelect = strSQLSelect & " m.* "
            strSQLSelect = strSQLSelect & " FROM M_TASK as m"
            ' When the filter box is unchecked, only valid rows are read; when it is checked, all
            ' rows are read.
            If Me.chkInvalidWhere.Checked Then
            Else
                strSQLSelect = strSQLSelect & " WHERE 無効フラグ = 0"
            End If
            ' Rows are ordered by month, then day, then key.
            strSQLSelect = strSQLSelect & " ORDER BY m.月,m.日,m.連番"
            objOLEDbComm.CommandText = strSQLSelect
            objOLEDbReader = objOLEDbComm.ExecuteReader()

            If objOLEDbReader.HasRows = False Then
            Else
                Do While objOLEDbReader.Read
                    ' Each row becomes six tab-separated fields: MM-DD, category, padded task
                    ' name, content, status text and key, e.g.
                    ' "03-15<Tab>確認<Tab>name…<Tab>content<Tab>有効<Tab>7".
                    ' lstTask_SelectedIndexChanged and lstTask_DrawItem both depend on this
                    ' layout.
                    strKoumoku = pIn2Number(objOLEDbReader("月")).ToString("00")
                    strKoumoku = strKoumoku & "-" & pIn2Number(objOLEDbReader("日")).ToString("00")
                    strKoumoku = strKoumoku & vbTab & pIn2String(objOLEDbReader("分類"), False, "", False)
                    strKoumoku = strKoumoku & vbTab & (pIn2String(objOLEDbReader("タスク名"), False, "", False) & mSPACE100)
                    strKoumoku = strKoumoku & vbTab & pIn2String(objOLEDbReader("内容"), False, "", False)
                    If pIn2Number(objOLEDbReader("無効フラグ")) = 0 Then
                        strKoumoku = strKoumoku & vbTab & mMSG_有効
                    Else
                        strKoumoku = strKoumoku & vbTab & mMSG_無効
                    End If

                    strKoumoku = strKoumoku & vbTab & CStr(pIn2Number(objOLEDbReader("連番")))
                    Me.lstTask.Items.Add(strKoumoku)
                Loop
            End If

        Catch ex As Exception
            strMessage = "MDBGetTaskList.でエラーがありました."
            strMessage = strMessage & vbNewLine & " " & ex.Message
            strMessage = strMessage & vbNewLine & "のエラーがありました."
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            ' The reader is closed before the command is disposed; the shared connection itself
            ' stays open.
            If objOLEDbReader IsNot Nothing Then objOLEDbReader.Close()
            objOLEDbComm.Dispose()
        End Try
        mbolReadData = False
    End Function
    Private Function MDBDeleteTask(ByVal intRenBan As Integer) As eRetCode
        MDBDeleteTask = eRetCode.failed

        Dim objOLEDbComm As New OleDbCommand
        Dim strSQLUpDelte As String = ""  'SQL 
        Dim strMessage As String = ""

        Try
            '■■■■ 削除する
            objOLEDbComm.Connection = pDBConn

            strSQLUpDelte = "Delete From M_TASK "
            ' The key is an Integer, so the concatenated text is digits only.
            strSQLUpDelte = strSQLUpDelte & " WHERE 連番 = " & CStr(intRenBan)

            objOLEDbComm.CommandText = strSQLUpDelte
            objOLEDbComm.ExecuteNonQuery()
            MDBDeleteTask = eRetCode.ok
        Catch ex As Exception
            strMessage = "MDBDeleteTask.でエラーがありました."
            strMessage = strMessage & vbNewLine & " " & ex.Message
            strMessage = strMessage & vbNewLine & "のエラーがありました."
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            objOLEDbComm.Dispose()
        End Try
    End Function
    Private Function MDBWriteTask() As eRetCode
        MDBWriteTask = eRetCode.failed

        Dim objOLEDbComm As New OleDbCommand
        Dim strSQLUpDelte As String = ""  'SQL 
        Dim strMessage As String = ""
        Dim int月 As Integer = CInt(pIn2Number(cmbMM.Text))
        Dim int日 As Integer = CInt(pIn2Number(cmbDD.Text))
        ' Add mode is read from the label visibility set by SetControlDefault or
        ' lstTask_SelectedIndexChanged.
        Dim bolADD As Boolean = Me.lblAddNew.Visible
        Dim int無効フラグ As Integer = 0

        Try
            '■■■■ 追加・更新
            objOLEDbComm.Connection = pDBConn

            ' This flag is used only by the UPDATE; new rows are written with 0 in both flag
            ' columns.
            If Me.chkInvalid.Checked Then
                int無効フラグ = 1
            Else
                int無効フラグ = 0
            End If
            If bolADD Then
                strSQLUpDelte = " InSert Into M_TASK ( "
                strSQLUpDelte = strSQLUpDelte & "  月"
                strSQLUpDelte = strSQLUpDelte & " ,日"
                strSQLUpDelte = strSQLUpDelte & " ,分類"
                strSQLUpDelte = strSQLUpDelte & " ,タスク名"
                strSQLUpDelte = strSQLUpDelte & " ,内容"
                strSQLUpDelte = strSQLUpDelte & " ,実施フラグ"
                strSQLUpDelte = strSQLUpDelte & " ,無効フラグ"
                strSQLUpDelte = strSQLUpDelte & " ,作成日"
                strSQLUpDelte = strSQLUpDelte & " ,更新日"
                strSQLUpDelte = strSQLUpDelte & " ,作成ユーザー名"
                strSQLUpDelte = strSQLUpDelte & " ,更新ユーザー名"
                strSQLUpDelte = strSQLUpDelte & " ) Values ("
                strSQLUpDelte = strSQLUpDelte & "   " & int月.ToString
                strSQLUpDelte = strSQLUpDelte & " , " & int日.ToString
                ' OLE DB parameters are positional: each ? is bound in the order of the
                ' AddWithValue calls, so the three added in this branch must stay in column order.
                strSQLUpDelte = strSQLUpDelte & " , ?"
                objOLEDbComm.Parameters.AddWithValue("@分類", Me.cmbClassification.Text)
                ' Single quotes are replaced with the full-width ’ so the text cannot end the SQL
                ' string literal early.
                strSQLUpDelte = strSQLUpDelte & " , '" & Me.txtTaskName.Text.Trim.Replace("'", "’") & "'"
                strSQLUpDelte = strSQLUpDelte & " , '" & Me.txtComment.Text.Trim.Replace("'", "’") & "'"
                strSQLUpDelte = strSQLUpDelte & " , 0"
                strSQLUpDelte = strSQLUpDelte & " , 0"
                ' Creation and update timestamps are written as the same formatted text.
                strSQLUpDelte = strSQLUpDelte & " ,'" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "'"
                strSQLUpDelte = strSQLUpDelte & " ,'" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "'"
                strSQLUpDelte = strSQLUpDelte & " ,?"
                ' A null pUserName is stored as an empty string.
                objOLEDbComm.Parameters.AddWithValue("@作成ユーザー名", If(pUserName, ""))
                strSQLUpDelte = strSQLUpDelte & " ,?"
                objOLEDbComm.Parameters.AddWithValue("@更新ユーザー名", If(pUserName, ""))
                strSQLUpDelte = strSQLUpDelte & " ) "
            Else
                strSQLUpDelte = "UpDate M_TASK "
                strSQLUpDelte = strSQLUpDelte & " SET "
                strSQLUpDelte = strSQLUpDelte & "  月 = " & int月.ToString
                strSQLUpDelte = strSQLUpDelte & " ,日 = " & int日.ToString
                ' The UPDATE has two positional parameters: category first, then the update user
                ' name.
                strSQLUpDelte = strSQLUpDelte & " ,分類     = ?"
                objOLEDbComm.Parameters.AddWithValue("@分類", Me.cmbClassification.Text.Trim)
                strSQLUpDelte = strSQLUpDelte & " ,タスク名 = '" & Me.txtTaskName.Text.Trim.Replace("'", "’") & "'"
                strSQLUpDelte = strSQLUpDelte & " ,内容     = '" & Me.txtComment.Text.Trim.Replace("'", "’") & "'"
                strSQLUpDelte = strSQLUpDelte & " ,無効フラグ = " & int無効フラグ.ToString
                strSQLUpDelte = strSQLUpDelte & " ,更新日   = '" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "'"
                strSQLUpDelte = strSQLUpDelte & " ,更新ユーザー名 = ?"
                objOLEDbComm.Parameters.AddWithValue("@更新ユーザー名", If(pUserName, ""))
                ' The row is chosen by the key text in lblRenBan.
                strSQLUpDelte = strSQLUpDelte & " WHERE 連番 = " & CStr(pIn2Number(lblRenBan.Text.Trim))

            End If

            objOLEDbComm.CommandText = strSQLUpDelte
            objOLEDbComm.ExecuteNonQuery()
            MDBWriteTask = eRetCode.ok
        Catch ex As Exception
            strMessage = "MDBWriteTask.でエラーがありました."
            strMessage = strMessage & vbNewLine & " " & ex.Message
            strMessage = strMessage & vbNewLine & "のエラーがありました."
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            objOLEDbComm.Dispose()
        End Try
    End Function
#End Region

#Region "コントロール修正"
    Private Sub SetControlDefault()
        ' Refilling the combo boxes also resets their selections to the first items.
        SetComboBox()
        Me.txtTaskName.Text = ""
        Me.txtComment.Text = ""
        Me.chkInvalid.Checked = False
        Me.chkInvalid.Visible = False
        ' Back to add mode, so the next save inserts instead of updating the row loaded before.
        Me.lblAddNew.Visible = True
        Me.lblUpDate.Visible = Not Me.lblAddNew.Visible
    End Sub
    Private Sub SetComboBox()
        Dim int As Integer = 0

        ' Cleared first so repeated calls do not duplicate the items.
        Me.cmbMM.Items.Clear()
        Me.cmbDD.Items.Clear()
        Me.cmbClassification.Items.Clear()

        ' Months run 01–12 and days 01–31, each followed by "99". The two-digit text matches what
        ' lstTask_SelectedIndexChanged writes back.
        For int = 1 To 12
            Me.cmbMM.Items.Add(int.ToString("00"))
        Next
        Me.cmbMM.Items.Add("99")

        For int = 1 To 31
            Me.cmbDD.Items.Add(int.ToString("00"))
        Next
        Me.cmbDD.Items.Add("99")


        Me.cmbClassification.Items.Add("確認")
        Me.cmbClassification.Items.Add("作業")
        Me.cmbClassification.Items.Add("報告")
        Me.cmbClassification.Items.Add("その他")


        ' Defaults are month 01, day 01 and category 確認.
        Me.cmbMM.SelectedIndex = 0
        Me.cmbDD.SelectedIndex = 0
        Me.cmbClassification.SelectedIndex = 0


    End Sub
#End Region

End Class
