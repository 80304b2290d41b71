' Shared Windows Forms helpers: reading screen and work-area sizes, filling, copying, comparing
' and selecting entries in list and combo boxes, enabling buttons with a wait cursor, and saving
' form geometry and list contents to text files. Other helpers register the program for autostart,
' show a message box near the mouse pointer, pause control redraw, size grid columns and start an
' elevated process. Most routines catch exceptions and return defaults or eRetCode values instead
' of throwing. pMsgBoxXy and MsgboxAtXyEq00CBTHookProc share mlngX, mlngY and
' mlngHandleToHookProc. The coordinates must be stored before the hook is installed, and the hook
' removes itself the first time a window is activated.
Option Strict Off
Option Explicit On
Module basCommForm
    Private Const mKEY_KUGI As String = ":"
    ''' <summary>
    ''' Fills a two-integer point with the cursor position in screen pixels, so pinfPOINTAPI must
    ''' keep exactly two 32-bit fields in x, y order.
    ''' </summary>
    Private Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As pinfPOINTAPI) As Integer
    ''' <summary>
    ''' Target position for the next cursor-anchored message box, in pixels once pMsgBoxXy finishes.
    ''' It lives at module level because the hook callback receives no arguments of its own and
    ''' reads it from here.
    ''' </summary>
    Private mlngX As Long = 0
    Private mlngY As Long = 0
    Private Structure pinfPOINTAPI
        Dim x As Integer
        Dim y As Integer
    End Structure
    ''' <summary>
    ''' Height and width pair returned by the size helpers below; callers read .h and .w instead of
    ''' a Size.
    ''' </summary>
    Public Structure pinfWH
        Dim h As Integer
        Dim w As Integer
    End Structure
    ''' <summary>
    ''' Hook handle from the last SetWindowsHookEx call; the hook procedure passes it to
    ''' UnhookWindowsHookEx so the hook runs only once.
    ''' </summary>
    Private mlngHandleToHookProc As Long
    Private mAssembly As System.Reflection.Assembly
    ''' <summary>
    ''' WM_SETREDRAW message id: wParam 0 stops a window from repainting and wParam 1 lets it
    ''' repaint again, as used by pControlRedrawOff and pControlRedrawOn.
    ''' </summary>
    Private Const WM_SETREDRAW As Integer = &HB
    ''' <summary>
    ''' Signature the CBT hook callback must have. Under the CBT hook, wParam carries the handle of
    ''' the window being activated.
    ''' </summary>
    Private Delegate Function CBTHookProc(ByVal nCode As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' Kept in a field, so the delegate handed to SetWindowsHookEx is not collected while hooked.
    ''' </summary>
    Private mobjCBTHookProc As CBTHookProc = AddressOf MsgboxAtXyEq00CBTHookProc
    ''' <summary>
    ''' A module handle of 0 together with the current thread id installs a hook that sees only this
    ''' thread's windows, such as the MsgBox created right after it.
    ''' </summary>
    Private Declare Function SetWindowsHookEx Lib "user32.dll" Alias "SetWindowsHookExA" (ByVal idHook As Integer, ByVal lpfn As CBTHookProc, ByVal hMod As Integer, ByVal dwThreadId As Integer) As Integer
    Private Declare Function GetCurrentThreadId Lib "kernel32" () As Integer
    ''' <summary>
    ''' Used only to move a window. The size and z-order arguments are ignored because of the flags
    ''' the hook passes.
    ''' </summary>
    Private Declare Function SetWindowPos Lib "user32.dll" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function UnhookWindowsHookEx Lib "user32.dll" (ByVal hHook As Integer) As Integer

#Region "getprimaryScreenWH"
    ''' <summary>
    ''' Number format for grid cells: "0.#" gives at most one decimal place, so 12.34 shows as
    ''' "12.3" and 5 shows as "5".
    ''' </summary>
    Public pDATAGRIDVIEW_FORMAT_NUMBER = "0.#"
    Public pDATAGRIDVIEW_DATE = "yyyy/MM/dd HH:mm:ss"

''' <summary>
''' Full bounds of the primary monitor, including any taskbar area.
''' </summary>
Public Function pGetPrimaryScreenWH() As pinfWH
    pGetPrimaryScreenWH.h = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
    pGetPrimaryScreenWH.w = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
End Function
''' <summary>
''' Bounds of the monitor that holds the largest part of the form, so on multi-monitor setups the
''' result follows the form.
''' </summary>
Public Function pGetDisplayScreenWH(ByVal objF As System.Windows.Forms.Form) As pinfWH
    pGetDisplayScreenWH.h = System.Windows.Forms.Screen.GetBounds(objF).Height
    pGetDisplayScreenWH.w = System.Windows.Forms.Screen.GetBounds(objF).Width
End Function
    ''' <summary>
    ''' Like pGetDisplayScreenWH but uses the working area, which leaves out the taskbar and docked
    ''' toolbars.
    ''' </summary>
    Public Function pGetDisplayWorkingScreenWH(ByVal objF As System.Windows.Forms.Form) As pinfWH
        pGetDisplayWorkingScreenWH.h = System.Windows.Forms.Screen.GetWorkingArea(objF).Height
        pGetDisplayWorkingScreenWH.w = System.Windows.Forms.Screen.GetWorkingArea(objF).Width
    End Function
    ''' <summary>
    ''' Client area only: title bar and borders are excluded, so this is the space available for
    ''' controls.
    ''' </summary>
    Public Function pGetFormClientSize(ByVal objF As System.Windows.Forms.Form) As pinfWH
    Dim objSZ As Size = objF.ClientSize
    pGetFormClientSize.h = objSZ.Height
    pGetFormClientSize.w = objSZ.Width
End Function
''' <summary>
''' h is the height of a horizontal scroll bar and w the width of a vertical one, for subtracting
''' from client sizes when a grid or list shows bars.
''' </summary>
Public Function pGetScrollBarWH() As pinfWH
    pGetScrollBarWH.h = System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight
    pGetScrollBarWH.w = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
End Function
#End Region

#Region "スクリーン取得"
    ''' <summary>
    ''' lpvParam is passed ByRef so the API can write a RECT into infRect; the field order Left,
    ''' Top, Right, Bottom must match that layout.
    ''' </summary>
    Private Declare Function SystemParametersInfo Lib "USER32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByRef lpvParam As infRect, ByVal fuWinIni As Integer) As Integer
    Private Const SPI_GETWORKAREA As Integer = 48
    Public Structure infRect
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure
    ''' <summary>
    ''' Returns the primary work area as edge coordinates, not as width and height. A work area from
    ''' 0,0 to 1920,1040 gives rlngEx = 1920 and rlngEy = 1040.
    ''' </summary>
    Public Sub pGetScreenAreaXy(ByRef rlngSx As Integer, ByRef rlngSy As Integer, ByRef rlngEx As Integer, ByRef rlngEy As Integer)
        Dim rectWork As New infRect
        Dim retc As Integer
        ' All four outputs are cleared first, so a failed call or an exception leaves the caller
        ' with 0, 0, 0, 0 rather than stale values.
        rlngSx = 0
        rlngSy = 0
        rlngEx = 0
        rlngEy = 0
        Try
            retc = SystemParametersInfo(SPI_GETWORKAREA, 0, rectWork, 0)
            If retc = 0 Then
                '取得エラーが発生した場合
            Else
                '取得成功の場合、位置を返す
                rlngSx = rectWork.Left
                rlngSy = rectWork.Top
                rlngEx = rectWork.Right
                rlngEy = rectWork.Bottom
            End If
        Catch ex As Exception

        End Try
    End Sub

    '現コンボボックス確認
    Private Structure pinfChkData
        ''' <summary>
        ''' One entry of a list snapshot used by pChkListBoxAtoB. bolFind marks an entry already
        ''' paired, so each entry can be matched at most once.
        ''' </summary>
        Dim strValue As String
        Dim bolFind As Boolean
    End Structure
#End Region

#Region "コンボットリステント切替"
    ''' <summary>
    ''' Returns ok when the combo's current text equals one of its items, and failed otherwise. With
    ''' bolUpper the comparison ignores letter case.
    ''' </summary>
    Public Function pChkCurrText2ComboBoxItems(ByVal objCmb As System.Windows.Forms.ComboBox, Optional ByVal bolUpper As Boolean = False) As eRetCode
        'テキストがコンボリストに存在すればTRUE
        Dim strCurr As String = pIn2String(objCmb.Text, False, "", False)
        Dim strCheck As String = ""
        Dim i As Integer = 0
        Dim bolFind As Boolean = False
        ' Empty text is never looked up, so bolFind stays False and the result is failed even when
        ' the list contains an empty item.
        If strCurr.Length = 0 Then
        Else
            If bolUpper Then
                strCheck = UCase(strCurr)
            Else
                strCheck = strCurr
            End If
            For i = 0 To objCmb.Items.Count - 1
                ' Both sides are upper-cased when bolUpper is set. Otherwise the item goes through
                ' pIn2String so that it is compared as a string, the same way the text was.
                If strCheck = If(bolUpper, UCase(objCmb.Items(i)), pIn2String(objCmb.Items(i), False, "", False)) Then
                    bolFind = True
                    Exit For
                End If
            Next
        End If
        If bolFind Then
            pChkCurrText2ComboBoxItems = eRetCode.ok
        Else
            pChkCurrText2ComboBoxItems = eRetCode.failed
        End If
    End Function
#End Region

#Region "リストボックスへの値追加"
    ''' <summary>
    ''' Adds text to a ListBox and optionally selects it. With bolCRLF, multi-line text is split
    ''' into one item per line, and time header, duplicate check and selection are skipped.
    ''' Otherwise the text gets an optional time prefix, is added only if no identical item exists,
    ''' and may be followed by a "--" timestamp line. bolLastSelected then moves the selection to
    ''' the last item in either mode.
    ''' </summary>
    Public Sub pAddListBoxItem(ByVal strText As String, _
                                   ByRef objLst As System.Windows.Forms.ListBox, _
                                   Optional ByVal bolFindChk As Boolean = True, _
                                   Optional ByVal bolPutTime As Boolean = False, _
                                   Optional ByVal bolSelected As Boolean = True, _
                                   Optional ByVal bolTimeHeader As Boolean = False, _
                                   Optional ByVal bolLastSelected As Boolean = False, _
                                   Optional ByVal bolCRLF As Boolean = False, _
                                   Optional ByVal bolBeginUpdate As Boolean = True)
        Dim i As Integer = 0
        Dim bolFind As Boolean = False
        Dim strData() As String
        Dim bolUseTabOnly As Boolean = False
        ReDim strData(0)
        ' BeginUpdate here is paired with EndUpdate at the end of the method, so a bulk add
        ' repaints once instead of once per item.
        If bolBeginUpdate Then objLst.BeginUpdate()
        If bolCRLF Then
            ' Text without a CRLF goes in as a single item.
            If InStr(strText, vbCrLf) = 0 Then
                objLst.Items.Add(strText)
            Else
                strData = Split(strText, vbCrLf)
                ' Text that begins with a tab marks an indented block. Every following line gets
                ' its own leading tab, so vbTab & "a" & vbCrLf & "b" becomes the items vbTab & "a"
                ' and vbTab & "b".
                If InStr(strText, vbTab) = 1 Then bolUseTabOnly = True
                For i = 0 To UBound(strData)
                    If Not bolUseTabOnly Then
                        objLst.Items.Add(strData(i))
                    Else
                        If i = 0 Then
                            objLst.Items.Add(strData(i))
                        Else
                            objLst.Items.Add(vbTab & strData(i))
                        End If
                    End If
                Next
            End If
        Else
            ' The time prefix is added before the duplicate check. Because the prefix holds
            ' seconds, the same message logged at different times is not treated as a duplicate.
            If bolTimeHeader Then strText = Format$(Now, "HH:mm:ss") & " : " & strText
            ' With an empty list or bolFindChk off, bolFind stays False and the text is always
            ' added.
            If objLst.Items.Count = 0 Then
            Else
                If bolFindChk Then
                    For i = 0 To objLst.Items.Count - 1
                        If objLst.Items.Item(i) = strText Then
                            bolFind = True
                            If bolSelected Then
                                objLst.SelectedIndex = i
                            End If
                            Exit For
                        End If
                    Next
                End If
            End If
            If Not bolFind Then
                objLst.Items.Add(strText)
                If bolSelected Then
                    ' In a sorted list the new item is not necessarily last, so its position is
                    ' found by searching for the first equal item.
                    If Not objLst.Sorted Then
                        objLst.SelectedIndex = objLst.Items.Count - 1
                    Else
                        For i = 0 To objLst.Items.Count - 1
                            If objLst.Items.Item(i) = strText Then
                                objLst.SelectedIndex = i
                                Exit For
                            End If
                        Next
                    End If
                End If
                ' The timestamp goes in as a separate item after the text and takes the selection,
                ' overriding the selection made just above.
                If bolPutTime Then
                    objLst.Items.Add("--" & Now.ToString)
                    objLst.SelectedIndex = objLst.Items.Count - 1
                End If
            End If
        End If
        ' Applies in both the CRLF and the single-line modes, after all adds are done.
        If bolLastSelected Then objLst.SelectedIndex = objLst.Items.Count - 1
        ' Refresh forces an immediate repaint once drawing is resumed.
        If bolBeginUpdate Then
            objLst.EndUpdate()
            objLst.Refresh()
        End If
    End Sub


#End Region

#Region "リストボックスへの値追加"
    ''' <summary>
    ''' Replaces the target's items with the source's items in source order. The item objects
    ''' themselves are added, not their ToString text.
    ''' </summary>
    Public Sub pAddListBoxToListBox(ByVal objLstFrom As System.Windows.Forms.ListBox, ByRef objLstTo As System.Windows.Forms.ListBox)
        Dim i As Integer = 0
        objLstTo.Items.Clear()
        ' Sorting is turned off before adding so the copy keeps the source order instead of being
        ' re-sorted.
        objLstTo.Sorted = False
        For i = 0 To objLstFrom.Items.Count - 1
            objLstTo.Items.Add(objLstFrom.Items(i))
        Next
    End Sub

    ''' <summary>
    ''' Combo box version of pAddListBoxToListBox: it clears the target, turns off Sorted and copies
    ''' the item objects in order.
    ''' </summary>
    Public Sub pAddComboBoxToComboBox(ByVal objCmbFrom As System.Windows.Forms.ComboBox, ByRef objCmbTo As System.Windows.Forms.ComboBox)
        Dim i As Integer = 0
        objCmbTo.Items.Clear()
        objCmbTo.Sorted = False
        For i = 0 To objCmbFrom.Items.Count - 1
            objCmbTo.Items.Add(objCmbFrom.Items(i))
        Next
    End Sub
#End Region

#Region "リスト比較"
    ''' <summary>
    ''' Checks whether two lists hold the same items with the same counts, in any order. It returns
    ''' ok or failed, comparing items as strings through pIn2String.
    ''' </summary>
    Public Function pChkListBoxAtoB(ByVal objLstFrom As System.Windows.Forms.ListBox, ByVal objLstTo As System.Windows.Forms.ListBox)
        pChkListBoxAtoB = eRetCode.ok
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim objF() As pinfChkData = Nothing
        Dim objT() As pinfChkData = Nothing
        Dim lngF As Integer = 0
        Dim lngCnt As Integer = 0
        ' Compares (count = count) with False, so this branch runs when the item counts differ,
        ' and the lists cannot match.
        If objLstFrom.Items.Count = objLstTo.Items.Count = False Then
            pChkListBoxAtoB = eRetCode.failed
            Exit Function
        End If
        ' Two empty lists are equal. This check also avoids ReDim with an upper bound of -1 below.
        If objLstFrom.Items.Count = 0 And objLstTo.Items.Count = 0 Then
            pChkListBoxAtoB = eRetCode.ok
            Exit Function
        End If
        ReDim objF(objLstFrom.Items.Count - 1)
        ReDim objT(objLstTo.Items.Count - 1)
        For i = 0 To objLstFrom.Items.Count - 1
            objF(i).strValue = pIn2String(objLstFrom.Items(i), False, "", False)
            objF(i).bolFind = False
        Next
        For i = 0 To objLstTo.Items.Count - 1
            objT(i).strValue = pIn2String(objLstTo.Items(i), False, "", False)
            objT(i).bolFind = False
        Next
        ' lngF is the number of source entries that must all find a partner for the lists to
        ' match.
        lngF = objF.Length
        For i = 0 To objF.Length - 1
            For j = 0 To objT.Length - 1
                ' A target entry already paired is skipped, so duplicates must appear equally
                ' often on both sides. For From [a, a, b] and To [a, b, b], the second a finds no
                ' free partner, lngCnt ends at 2 instead of 3, and the result is failed.
                If objT(j).bolFind Then
                Else
                    If objF(i).strValue = objT(j).strValue Then
                        objF(i).bolFind = True
                        objT(j).bolFind = True
                        lngCnt = lngCnt + 1
                        Exit For
                    End If
                End If
            Next
        Next
        ' Counts are equal, so pairing every source entry also uses up every target entry.
        If lngCnt = lngF Then
        Else
            pChkListBoxAtoB = eRetCode.failed
        End If
    End Function
#End Region

#Region "チェックリストボックスへの値の追加"
    ''' <summary>
    ''' CheckedListBox version of the single-line path of pAddListBoxItem. It has the same optional
    ''' time prefix, duplicate check, selection of the new or found item and "--" timestamp line,
    ''' but no multi-line splitting and no BeginUpdate wrapping.
    ''' </summary>
    Public Sub pAddCheckedListBoxItem(ByVal strText As String, _
                                           ByRef objLst As System.Windows.Forms.CheckedListBox, _
                                           Optional ByVal bolFindChk As Boolean = True, _
                                       Optional ByVal bolPutTime As Boolean = False, _
                                           Optional ByVal bolSelected As Boolean = True, _
                                           Optional ByVal bolTimeHeader As Boolean = False, _
                                           Optional ByVal bolLastSelected As Boolean = False)
        Dim i As Integer = 0
        Dim bolFind As Boolean = False
        If bolTimeHeader Then strText = Format$(Now, "HH:mm:ss") & " : " & strText
        If objLst.Items.Count = 0 Then
        Else
            If bolFindChk Then
                For i = 0 To objLst.Items.Count - 1
                    If objLst.Items.Item(i) = strText Then
                        bolFind = True
                        If bolSelected Then
                            objLst.SelectedIndex = i
                        End If
                        Exit For
                    End If
                Next
            End If
        End If
        If Not bolFind Then
            objLst.Items.Add(strText)
            If bolSelected Then
                If Not objLst.Sorted Then
                    objLst.SelectedIndex = objLst.Items.Count - 1
                Else
                    For i = 0 To objLst.Items.Count - 1
                        If objLst.Items.Item(i) = strText Then
                            objLst.SelectedIndex = i
                            Exit For
                        End If
                    Next
                End If
            End If
            If bolPutTime Then
                objLst.Items.Add("--" & Now.ToString)
                objLst.SelectedIndex = objLst.Items.Count - 1
            End If
        End If
        If bolLastSelected Then
            objLst.SelectedIndex = objLst.Items.Count - 1
        End If
    End Sub
#End Region

#Region " コンボボックスの追加 "
    ''' <summary>
    ''' Adds text to a combo box unless an equal item already exists. Items are compared by
    ''' ToString. Unlike the ListBox version, nothing is selected unless bolSelected is passed.
    ''' </summary>
    Public Sub pAddComboBoxItem(ByVal strText As String, ByRef objCmb As System.Windows.Forms.ComboBox, Optional ByVal bolFindChk As Boolean = True, Optional ByVal bolSelected As Boolean = False, Optional ByVal bolTimeHeader As Boolean = False)
        Dim i As Integer = 0
        Dim bolFind As Boolean = False
        If objCmb.Items.Count = 0 Then
        Else
            If bolFindChk Then '内容チェックする場合は、既存に同一分がある場合は値が追加されない
                For i = 0 To objCmb.Items.Count - 1
                    If objCmb.Items(i).ToString = strText Then
                        bolFind = True
                        If bolSelected Then objCmb.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        End If
        If bolFind = False Then
            objCmb.Items.Add(strText)
            ' The new item is assumed to be last, which holds only when the combo box is not
            ' sorted.
            If bolSelected Then objCmb.SelectedIndex = objCmb.Items.Count - 1
        End If
    End Sub


#End Region

#Region "コンボボックス値のコンボボックス"
    ''' <summary>
    ''' Replaces the target's items with the ToString text of each source item. Because Sorted is
    ''' not touched, a sorted target re-orders the copies. Exceptions are swallowed, so a failure
    ''' can leave the target partly filled.
    ''' </summary>
    Public Sub pComboBox2ComboBox(ByVal objCmbFrom As System.Windows.Forms.ComboBox, ByVal objCmbTo As System.Windows.Forms.ComboBox)
        Dim i As Integer = 0
        Try
            objCmbTo.Items.Clear()
            For i = 0 To objCmbFrom.Items.Count - 1
                objCmbTo.Items.Add(objCmbFrom.Items(i).ToString)
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " コンボボックス値のリストボックス "
    ''' <summary>
    ''' Copies combo items into a ListBox as text. With bolAddSpace False, items whose pIn2String
    ''' form is empty are left out; with the default True, every item is copied.
    ''' </summary>
    Public Sub pComboBox2ListBox(ByVal objCmbFrom As System.Windows.Forms.ComboBox, ByVal objListTo As System.Windows.Forms.ListBox, Optional ByVal bolAddSpace As Boolean = True)
        Dim i As Integer = 0
        Dim strT As String = ""
        Try
            objListTo.Items.Clear()
            For i = 0 To objCmbFrom.Items.Count - 1
                If bolAddSpace Then
                    objListTo.Items.Add(objCmbFrom.Items(i).ToString)
                Else
                    strT = pIn2String(objCmbFrom.Items(i).ToString, False, "", False)
                    ' Only the filter uses the pIn2String result; the original ToString text is
                    ' what gets added.
                    If strT <> "" Then
                        objListTo.Items.Add(objCmbFrom.Items(i).ToString)
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " リストボックス値のコンボボックス "
    ''' <summary>
    ''' Reverse of pComboBox2ListBox, from ListBox to combo box, with the same bolAddSpace filter on
    ''' empty items.
    ''' </summary>
    Public Sub pListBox2ComboBox(ByVal objListFrom As System.Windows.Forms.ListBox, ByVal objCmbTo As System.Windows.Forms.ComboBox, Optional ByVal bolAddSpace As Boolean = True)
        Dim i As Integer = 0
        Dim strT As String = ""
        Try
            objCmbTo.Items.Clear()
            For i = 0 To objListFrom.Items.Count - 1
                If bolAddSpace Then
                    objCmbTo.Items.Add(objListFrom.Items(i).ToString)
                Else
                    strT = pIn2String(objListFrom.Items(i).ToString, False, "", False)
                    If strT <> "" Then
                        objCmbTo.Items.Add(objListFrom.Items(i).ToString)
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    'コンボボックスのｲﾝﾃﾞｯｸス
    Public Sub pComboBox2SelectIndex(ByVal objCmb As System.Windows.Forms.ComboBox, ByVal strIn As String)
        ' Selects the first item whose text equals strIn exactly. Empty input, or no match, leaves
        ' the current selection unchanged.
        Dim strWk As String = ""
        Dim i As Integer = 0
        Try
            If pIn2String(strIn, False, "", False) = "" Then Exit Sub
            For i = 0 To objCmb.Items.Count - 1
                If objCmb.Items(i).ToString = strIn Then
                    objCmb.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " コマンドボタンの処理中"
    ''' <summary>
    ''' Enables or disables the form's top-level buttons and check boxes and sets the app-wide wait
    ''' cursor to match. Controls are recognised only when their type name is exactly Button,
    ''' CheckBox or Panel, so other types and other containers are not searched.
    ''' </summary>
    Public Sub pEnabledCommandBoutton(ByVal objF As System.Windows.Forms.Form, _
                                          ByVal bolOn As Boolean, Optional ByVal bolTagCheck As Boolean = False, Optional ByVal bolPanelBt As Boolean = True)

        'ボタン、チェックボックスのイネーブルを切り替える
        'bolTagCheckのときは、Tagプロパティに文字列が入っているコントロールのイネーブルを設定しない
        Dim objK As System.Windows.Forms.Control
        For Each objK In objF.Controls
            ' With bolTagCheck, any control whose Tag holds text is left as it is, so such
            ' controls can stay usable while the rest are disabled.
            If bolTagCheck And pIn2String(objK.Tag, False, "", False) <> "" Then
            Else
                If objK.GetType.Name.ToLower = "button" Then
                    objK.Enabled = bolOn
                ElseIf objK.GetType.Name.ToLower = "checkbox" Then
                    objK.Enabled = bolOn
                ElseIf objK.GetType.Name.ToLower = "panel" Then
                    ' With bolPanelBt, the panel stays enabled and the buttons and check boxes
                    ' inside it, and one nested level of panels deeper, are switched one by one.
                    ' Without it, the whole panel is switched, which also covers its children.
                    If bolPanelBt Then
                        Dim objKP As System.Windows.Forms.Control
                        For Each objKP In objK.Controls
                            If objKP.GetType.Name.ToLower = "button" Then
                                If bolTagCheck And pIn2String(objKP.Tag, False, "", False) <> "" Then
                                    ' Jumps to the end of this child's loop body, acting as a
                                    ' continue so that the tagged control is left unchanged.
                                    GoTo pnl
                                Else
                                    objKP.Enabled = bolOn
                                End If
                            End If
                            If objKP.GetType.Name.ToLower = "checkbox" Then
                                If bolTagCheck And pIn2String(objKP.Tag, False, "", False) <> "" Then
                                    GoTo pnl
                                Else
                                    objKP.Enabled = bolOn
                                End If
                            End If
                            ' Only one further panel level is searched; controls in deeper panels
                            ' are not switched.
                            If objKP.GetType.Name.ToLower = "panel" Then
                                Dim objKP2 As System.Windows.Forms.Control
                                For Each objKP2 In objKP.Controls
                                    If objKP2.GetType.Name.ToLower = "button" Then
                                        If bolTagCheck And pIn2String(objKP2.Tag, False, "", False) <> "" Then
                                            Continue For
                                        Else
                                            objKP2.Enabled = bolOn
                                        End If
                                    End If
                                    If objKP2.GetType.Name.ToLower = "checkbox" Then
                                        If bolTagCheck And pIn2String(objKP2.Tag, False, "", False) <> "" Then
                                            Continue For
                                        Else
                                            objKP2.Enabled = bolOn
                                        End If
                                    End If
                                Next
                            End If
pnl:
                        Next
                    Else
                        objK.Enabled = bolOn
                    End If
                End If
            End If
        Next 'For Each objK
        ' Disabling shows the wait cursor, and enabling restores the default cursor, so calls are
        ' expected in off/on pairs around long work.
        If Not bolOn Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Application.UseWaitCursor = True
        Else
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Application.UseWaitCursor = False
        End If
    End Sub

#End Region

#Region " リストボックス/コンボボックス"
    'リストボックスの値をコンボボックスへ
    Public Sub pSetListBox2ComboBox(ByVal objLst As System.Windows.Forms.ListBox, ByVal objCmb As System.Windows.Forms.ComboBox)
        'objCmbのソートを考慮する
        Dim i As Integer = 0
        ' Unlike pAddListBoxToListBox, the target's Sorted setting is kept, so a sorted combo box
        ' re-orders the copied text.
        objCmb.Items.Clear()
        For i = 0 To objLst.Items.Count - 1
            objCmb.Items.Add(objLst.Items(i).ToString)
        Next
    End Sub
    'リストボックスの値をリストボックスへ
    Public Sub pSetListBox2ListBox(ByVal objLstFrom As System.Windows.Forms.ListBox, ByVal objLstTo As System.Windows.Forms.ListBox)
        'objLstToのソートを考慮する
        Dim i As Integer = 0
        objLstTo.Items.Clear()
        For i = 0 To objLstFrom.Items.Count - 1
            objLstTo.Items.Add(objLstFrom.Items(i).ToString)
        Next
    End Sub
#End Region

#Region " フォームの位置復元＆保存 "
    ''' <summary>
    ''' Restores (eGet) or saves (eSave) a form's size and position in a small text file. Get
    ''' returns failed when no file exists, after applying the requested defaults, and ok when the
    ''' file was read. Save returns ok whether or not a file was written. Read or write errors are
    ''' reported in a message box at the end rather than thrown.
    ''' </summary>
    Public Function pGetSaveFormSetting(ByVal bolGet As eGetSave, ByVal objF As System.Windows.Forms.Form, _
            Optional ByVal bolSetWidthHeight As Boolean = True, _
            Optional ByVal bolSetTagName As Boolean = False, _
            Optional ByVal bolSetTopLeft As Boolean = True, _
            Optional ByVal bolSetYZero As Boolean = False, _
            Optional ByVal bolSetXZero As Boolean = False, _
            Optional ByVal bolSetFirstFormWH As Boolean = False, _
            Optional ByVal bolPathExe As Boolean = False, _
            Optional ByVal bolFileUserNameAdd As Boolean = False _
            ) As eRetCode
        Dim objScr As System.Windows.Forms.Screen
        pGetSaveFormSetting = eRetCode.failed
        Dim lngMaxSize As Integer = 0
        Dim strFile As String = "", strW As String = ""
        Dim intPos As Integer = 0, x As Double = 0
        Dim strPath As String = pGetPath2GalratecAppSettingExeRoute
        Dim strWk As String
        Dim str As String = ""
        Dim strTagName As String = pIn2String(objF.Tag, False, "", False)
        Dim strUserName As String = ""
        ' bolPathExe picks which of the two settings folders is used; pCreatePath below prepares
        ' it before the file is opened.
        If bolPathExe = False Then
            strPath = pGetPath2GalratecAppSettingExeRoute
        Else
            strPath = pGetPath2Exe()
        End If
        ' Example: a form named frmMain with user name USER and Tag A gives
        ' "frmMain_USER__A_frm.ini"; without the user name it gives "frmMain_A_frm.ini".
        If bolFileUserNameAdd = False Then
        Else
            strUserName = "_" & pGetUserName() & "_"
        End If
        pCreatePath(strPath)
        ' The Tag only enters the file name when bolSetTagName is set and the Tag is not empty, so
        ' several instances of one form class can keep separate files.
        If bolSetTagName = False Then
            strFile = strPath & "\" & objF.Name & strUserName & "_frm.ini"
        Else
            If strTagName.Length = 0 Then
                strFile = strPath & "\" & objF.Name & strUserName & "_frm.ini"
            Else
                strFile = strPath & "\" & objF.Name & strUserName & "_" & strTagName & "_frm.ini"
            End If
        End If
        Try
            If bolGet = eGetSave.eGet Then
                '画面状態データの読み込み
                '----------------------------------------------------------------------------------------------------------
                If Not System.IO.File.Exists(strFile) Then
                    Try
                        ' First run, with no file yet: the form may be sized to the primary work
                        ' area before it is centered.
                        If bolSetFirstFormWH Then
                            With objF
                                .Width = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
                                .Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
                            End With
                        End If
                        If bolSetTopLeft Then
                            With objF
                                ' Centers on the primary work area. A 800-wide form on a 1920-wide
                                ' area gets Left = (1920 - 800) / 2 = 560. Here centering takes
                                ' priority over the zero flags, the reverse of the priority used
                                ' when a file is read.
                                .Left = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - .Width) / 2
                                .Top = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - .Height) / 2
                            End With
                        Else
                            If bolSetXZero Then objF.Left = 0
                            If bolSetYZero Then objF.Top = 0
                        End If
                    Catch ex As Exception
                    End Try
                    ' failed tells the caller that default placement was used, not saved settings.
                    pGetSaveFormSetting = eRetCode.failed
                Else
                    '----------------------------------------------------------------------------------------------------------
                    Try
                        ' lngMaxSize is the combined width of all work areas, used below as the
                        ' upper limit for a saved Left.
                        For Each objScr In System.Windows.Forms.Screen.AllScreens
                            lngMaxSize = lngMaxSize + objScr.WorkingArea.Width
                        Next
                        ' The file is read with the same Shift-JIS encoding it was written with.
                        ' Each line has the form KEY:value.
                        Dim objR As New System.IO.StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift-JIS"))
                        Do
                            str = objR.ReadLine()
                            ' ReadLine returns Nothing at end of file. Nothing compares equal to
                            ' "" here, so the last pass skips processing and the loop condition
                            ' ends it.
                            If str <> "" Then
                                intPos = InStr(str, ":")
                                If intPos > 0 Then
                                    ' The key keeps its trailing colon, so "FORM_TOP:120" gives
                                    ' the key "FORM_TOP:" and the value 120. The keys below must
                                    ' stay spelled exactly as the save branch writes them.
                                    strWk = Mid(str, 1, intPos)
                                    x = pcNumeric(Mid(str, intPos + 1))
                                    If strWk = "FORM_WIDTH:" Then
                                        If bolSetWidthHeight Then
                                            ' A saved size is applied only if it is more than half
                                            ' the form's current size. With a current width of
                                            ' 800, a saved 300 is ignored and a saved 1000 is
                                            ' applied.
                                            If x > objF.Width \ 2 Then objF.Width = CInt(x)
                                        End If
                                    ElseIf strWk = "FORM_HEITH:" Then
                                        If bolSetWidthHeight Then
                                            If x > objF.Height \ 2 Then objF.Height = CInt(x)
                                        End If
                                    ElseIf strWk = "FORM_TOP:" Then
                                        If bolSetYZero Then
                                            objF.Top = 0
                                        ElseIf bolSetTopLeft Then
                                            ' Negative saved positions are clamped to 0 so the
                                            ' title bar stays reachable.
                                            If x < 0 Then x = 0
                                            objF.Top = x
                                        End If
                                    ElseIf strWk = "FORM_LEFT:" Then
                                        If bolSetXZero Then
                                            objF.Left = 0
                                        ElseIf bolSetTopLeft Then
                                            If x < 0 Then x = 0
                                            ' With two 1920-wide screens, lngMaxSize is 3840. A
                                            ' saved Left of 5000 is past that, so an 800-wide form
                                            ' is centered on the primary screen at 560.
                                            If x > lngMaxSize Then x = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - objF.Width) / 2
                                            objF.Left = x
                                        End If
                                    End If
                                End If
                            End If
                        Loop Until str Is Nothing
                        objR.Close()
                    Catch ex As Exception
                        strW = "ファイルからのデータ取得エラー"
                    End Try
                    ' Set even when reading failed part way, so callers cannot tell a partial read
                    ' from a full one except through the message box.
                    pGetSaveFormSetting = eRetCode.ok
                End If
            Else
                ' The old file is deleted first. If it still exists afterwards, the method returns
                ' ok without writing a new one.
                If System.IO.File.Exists(strFile) Then
                    System.IO.File.Delete(strFile)
                    If System.IO.File.Exists(strFile) Then
                        pGetSaveFormSetting = eRetCode.ok
                        Exit Function
                    End If
                End If
                ' A minimized form is not saved, so its off-screen coordinates never overwrite a
                ' good position.
                If objF.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
                    ' The writer uses Shift-JIS to match the reader, and it overwrites the file
                    ' because append is False.
                    Dim objW As New System.IO.StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
                    Try
                        objW.WriteLine("-------------------")
                        objW.WriteLine("FORM_WIDTH:" & objF.Width.ToString)
                        objW.WriteLine("FORM_HEITH:" & objF.Height.ToString)
                        objW.WriteLine("FORM_TOP:" & objF.Top.ToString)
                        objW.WriteLine("FORM_LEFT:" & objF.Left.ToString)
                        objW.WriteLine("-------------------")
                        objW.Close()
                    Catch ex As MissingMethodException
                        strW = ex.Message
                    Catch ex As Exception
                        strW = ex.Message
                    Finally
                        objW.Dispose()
                    End Try
                End If
                pGetSaveFormSetting = eRetCode.ok
            End If
        Catch ex As Exception
        End Try
        ' Any read or write error collected in strW is shown once here, after the file work is
        ' finished.
        If strW <> "" Then
            strW = "画面情報読み込み/保存に失敗しました." & vbCrLf & strW
            MsgBox(strW, MsgBoxStyle.Critical, "確認")
        End If
    End Function

    ''' <summary>
    ''' Loads a ListBox from a text file, one item per line (eGet), or writes every item's text to
    ''' the file (eSave). It returns failed on read or write errors, or when an existing file cannot
    ''' be deleted before saving.
    ''' </summary>
    Public Function pGetSaveLstBox2File(ByVal bolGetSave As eGetSave, ByVal objListBox As System.Windows.Forms.ListBox, ByVal strFile As String) As eRetCode
        Dim i As Integer = 0
        Dim strWk As String = ""
        If bolGetSave = eGetSave.eGet Then
            objListBox.Items.Clear()
            If Not System.IO.File.Exists(strFile) Then
            Else
                Dim objR As New System.IO.StreamReader(strFile)
                Try
                    Do
                        strWk = objR.ReadLine()
                        ' Lines go through pAddListBoxItem with its defaults, so blank lines are
                        ' skipped, repeated lines are added only once and each added line is
                        ' selected in turn.
                        If strWk <> "" Then
                            pAddListBoxItem(strWk, objListBox)
                        End If
                    Loop Until strWk Is Nothing
                    objR.Close()
                Catch ex As Exception
                    Return eRetCode.failed
                Finally
                    objR.Dispose()
                End Try
            End If
            ' After loading, the first item is selected, replacing the selection pAddListBoxItem
            ' left on the last added line.
            If objListBox.Items.Count > 0 Then objListBox.SelectedIndex = 0
        Else
            Dim objW As System.IO.StreamWriter
            ' A delete failure is not treated as an error by itself; the existence check below
            ' decides whether to give up.
            If System.IO.File.Exists(strFile) Then
                Try
                    System.IO.File.Delete(strFile)
                Catch ex As Exception
                End Try
                ' failed is returned when the old file cannot be removed, or when writing fails.
                If System.IO.File.Exists(strFile) Then
                    pGetSaveLstBox2File = eRetCode.failed
                    Exit Function
                End If
            End If
            ' The file is written with the StreamWriter default encoding (UTF-8), unlike the
            ' Shift-JIS form-settings files.
            objW = New System.IO.StreamWriter(strFile)
            Try
                For i = 0 To objListBox.Items.Count - 1
                    objW.WriteLine(objListBox.Items(i).ToString)
                Next
                objW.Close()
            Catch ex As Exception
                Return eRetCode.failed
            Finally
                objW.Dispose()
            End Try
        End If
        pGetSaveLstBox2File = eRetCode.ok
    End Function

#End Region

#Region " レジストの自動起動をチェックします "
    ''' <summary>
    ''' Returns ok when the current user's Run key holds a non-empty value named after the
    ''' application's ProductName, and failed when it is missing, empty or cannot be read.
    ''' </summary>
    Public Function pChkRegKey2AutoStart() As eRetCode
        '自動起動の登録を検索し
        Dim objKey As Microsoft.Win32.RegistryKey _
                = Microsoft.Win32.Registry.CurrentUser.OpenSubKey( _
         "Software\Microsoft\Windows\CurrentVersion\Run", True)
        Dim str As String = ""
        Dim retc As eRetCode = eRetCode.ok
        Try
            'キーの値を取得する
            str = pIn2String(objKey.GetValue(System.Windows.Forms.Application.ProductName), False, "", False)
            ' An empty value counts as not registered.
            If str.Length = 0 Then
                retc = eRetCode.failed
            End If
        Catch ex As Exception
            retc = eRetCode.failed
        End Try
        objKey.Close()
        pChkRegKey2AutoStart = retc
    End Function
    Public Function pREGSet2AutoRun() As eRetCode
        '自動起動の登録を検索し
        Dim objKey As Microsoft.Win32.RegistryKey _
                = Microsoft.Win32.Registry.CurrentUser.OpenSubKey( _
         "Software\Microsoft\Windows\CurrentVersion\Run", True)
        pREGSet2AutoRun = eRetCode.ok
        Try
            Dim keyValue As String
            '実行ファイルのパスを取得
            keyValue = System.Windows.Forms.Application.ExecutablePath
            ' Registers autostart by storing the full path of the running executable under the
            ' ProductName value; an existing value is overwritten.
            objKey.SetValue(System.Windows.Forms.Application.ProductName, keyValue)
        Catch ex As Exception
            pREGSet2AutoRun = eRetCode.failed
            Dim strW As String = "レジスト登録エラーがありました."
            strW = strW & vbCrLf & ex.Message
            strW = strW & "のエラーがありました."
            MsgBox(strW, MsgBoxStyle.Critical, "確認")
        End Try
        objKey.Close()
    End Function
    Public Function pREGDel2AutoRun() As eRetCode
        '自動起動の登録を検索し
        Dim objKey As Microsoft.Win32.RegistryKey _
                = Microsoft.Win32.Registry.CurrentUser.OpenSubKey( _
         "Software\Microsoft\Windows\CurrentVersion\Run", True)
        pREGDel2AutoRun = eRetCode.ok
        Try
            ' Removes the autostart value. A value that does not exist ends up in the Catch
            ' branch, so the user sees an error message and failed is returned.
            objKey.DeleteValue(System.Windows.Forms.Application.ProductName)
        Catch ex As Exception
            pREGDel2AutoRun = eRetCode.failed
            Dim strW As String = "レジスト解除エラーがありました."
            strW = strW & vbCrLf & ex.Message
            strW = strW & "のエラーがありました."
            MsgBox(strW, MsgBoxStyle.Critical, "確認")
        End Try
        objKey.Close()
    End Function
#End Region

#Region " スクリーンサイズの取得 "
    ''' <summary>
    ''' Primary work-area width in pixels, or 0 if it cannot be read; pGetScreenHeight does the same
    ''' for height.
    ''' </summary>
    Public Function pGetScreenWidth() As Integer
        Try
            pGetScreenWidth = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
        Catch ex As Exception
            pGetScreenWidth = 0
        End Try
    End Function
    Public Function pGetScreenHeight() As Integer
        Try
            pGetScreenHeight = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
        Catch ex As Exception
            pGetScreenHeight = 0
        End Try
    End Function
#End Region

#Region " フォーム内について入力項目を消去する "
    Public Sub pFormClearControlText(ByVal objF As System.Windows.Forms.Form)
        Dim objK As System.Windows.Forms.Control = Nothing
        Try
            ' Only direct children of the form are cleared, and only those whose type name is
            ' exactly TextBox. Text boxes inside panels or group boxes, and TextBox subclasses,
            ' keep their text.
            For Each objK In objF.Controls
                Dim strWk As String = objK.GetType.Name
                If strWk = "TextBox" Then
                    objK.Text = ""
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "msgboxでマウスポインタにフィットしたメッセージボックスを表示する"

    ''' <summary>
    ''' Shows a MsgBox positioned near the mouse pointer and returns the MsgBox result. The position
    ''' is computed here, stored in mlngX and mlngY, and then applied by a one-shot CBT hook when
    ''' the box window is activated.
    ''' </summary>
    Public Function pMsgBoxXy(ByVal strMsg As String, ByVal intBt As Integer, ByVal strTitle As String) As Integer
        Dim lngRtn As Long = 0
        Dim objP As pinfPOINTAPI
        Dim lngMsgBoxXPosition As Long = 0
        Dim lngMsgBoxYPosition As Long = 0
        ' The return value is not checked; if the call fails, objP keeps its default 0, 0 and the
        ' box is placed near the top-left corner.
        lngRtn = GetCursorPos(objP)
        ' The cursor position is scaled by 15, the twips per pixel at 96 DPI, and compared with the
        ' screen size in twips. The result is divided by 15 again below.
        lngMsgBoxXPosition = objP.x * 15
        lngMsgBoxYPosition = objP.y * 15
        ' Example on a 1920-wide screen: a cursor x of 1900 pixels is 28500, which is past half
        ' the width (14400) and, with 1867.5 added, past the full width (28800). So mlngX = 28500
        ' - 3735 = 24765, which becomes 1651 pixels after the division by 15.
        If lngMsgBoxXPosition > (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 15 / 2) Then
            If (lngMsgBoxXPosition + (3735 / 2)) > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 15 Then
                mlngX = lngMsgBoxXPosition - 3735
            Else
                mlngX = lngMsgBoxXPosition - (3735 / 2)
            End If
        Else
            mlngX = lngMsgBoxXPosition - (3735 / 2)
        End If
        '@mlngX　カーソル位置に依存するＸ座標の設定（横方向）

        If mlngX < 0 Then mlngX = 0
        '@Ｘ値が負(−)の場合 is 0

        If lngMsgBoxYPosition > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 15 / 2 Then
            ' Example on a 1080-high screen: a cursor y of 1000 pixels is 15000, which is past
            ' half the height (8100), and 15000 + 1375.5 is past 16200. So mlngY = 15000 - 1768.5
            ' = 13231.5, which ends up near 882 pixels.
            If (lngMsgBoxYPosition + (2751 / 2)) > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 15 Then
                mlngY = lngMsgBoxYPosition - (3537 / 2)
            Else
                mlngY = lngMsgBoxYPosition - (2751 / 2)
            End If
        Else
            mlngY = lngMsgBoxYPosition - (3537 / 2)
        End If
        '@mlngY　カーソル位置に依存するＹ座標の設定（縦方向）

        If mlngY < 0 Then mlngY = 0
        '@Ｙ値が負(−)の場合 is 0

        mlngX = mlngX / 15
        '@位置を確定する数字
        mlngY = mlngY / 15
        '@位置を確定する数字

        ' WH_CBT (5) on this thread: MsgboxAtXyEq00CBTHookProc moves the box to mlngX, mlngY.
        mlngHandleToHookProc = SetWindowsHookEx(5, mobjCBTHookProc, 0, GetCurrentThreadId())
        ' The hook must already be installed at this point, because MsgBox creates and activates
        ' its window synchronously inside this call.
        pMsgBoxXy = MsgBox(strMsg, intBt, strTitle)
    End Function

    ''' <summary>
    ''' CBT hook callback. On the first window activation on this thread, which is the message box,
    ''' it moves that window to mlngX, mlngY and removes itself, so later windows open where they
    ''' normally would.
    ''' </summary>
    Private Function MsgboxAtXyEq00CBTHookProc(ByVal nCode As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Const HCBT_ACTIVATE As Integer = 5
        If nCode = HCBT_ACTIVATE Then
            ' The flags &H1 and &H4 are SWP_NOSIZE and SWP_NOZORDER, so only the position changes.
            ' wParam is the handle of the window being activated.
            Dim lngRtn As Long = SetWindowPos(wParam, 0, mlngX, mlngY, 0, 0, (&H1 Or &H4))
            lngRtn = UnhookWindowsHookEx(mlngHandleToHookProc)
        End If
        MsgboxAtXyEq00CBTHookProc = 0 ' フックプロシージャの処理を続ける
    End Function

#End Region

#Region "コンボボックス値のコンボボックス"
    ''' <summary>
    ''' Selects the first item of the form "code&lt;separator&gt;text" whose code equals strCode
    ''' numerically. With separator ":", "012 : Apple" matches the code "12", because both sides go
    ''' through pIn2Number.
    ''' </summary>
    Public Sub pSelectCodeNumToComboBox(ByVal strCode As String, ByVal objCmb As System.Windows.Forms.ComboBox, ByVal strSeparator As String)
        Dim i As Integer = 0
        Dim lngWk As Integer = pIn2Number(strCode)
        Dim strData() As String = Nothing
        Try
            For i = 0 To objCmb.Items.Count - 1
                strData = Split(objCmb.Items(i), strSeparator)
                ' Only items that split into exactly two parts are considered. An item that
                ' contains the separator twice, or not at all, is never selected.
                If strData.Length = 2 Then
                    If lngWk = pIn2Number(strData(0).Trim) Then
                        objCmb.SelectedIndex = i
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' ListBox version of pSelectCodeNumToComboBox: it matches the trimmed code before the
    ''' separator by numeric value and selects the first match.
    ''' </summary>
    Public Sub pSelectCodeNumToListBox(ByVal strCode As String, ByVal objLst As System.Windows.Forms.ListBox, ByVal strSeparator As String)
        Dim i As Integer = 0
        Dim lngWk As Integer = pIn2Number(strCode)
        Dim strData() As String = Nothing
        Try
            For i = 0 To objLst.Items.Count - 1
                strData = Split(objLst.Items(i), strSeparator)
                If strData.Length = 2 Then
                    If lngWk = pIn2Number(strData(0).Trim) Then
                        objLst.SelectedIndex = i
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' String version: the trimmed code part must equal strCode exactly, so "012" and "12" do not
    ''' match here, unlike the numeric version.
    ''' </summary>
    Public Sub pSelectCodeStrToComboBox(ByVal strCode As String, ByVal objCmb As System.Windows.Forms.ComboBox, ByVal strSeparator As String)
        Dim i As Integer = 0
        Dim strData() As String = Nothing
        Try
            For i = 0 To objCmb.Items.Count - 1
                strData = Split(objCmb.Items(i), strSeparator)
                If strData.Length = 2 Then
                    ' Only the item's code part is trimmed; strCode is compared as given.
                    If strCode = strData(0).Trim Then
                        objCmb.SelectedIndex = i
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Sub pSelectCodeStrToListBox(ByVal strCode As String, ByVal objLst As System.Windows.Forms.ListBox, ByVal strSeparator As String)
        Dim i As Integer = 0
        Dim strData() As String = Nothing
        Try
            For i = 0 To objLst.Items.Count - 1
                strData = Split(objLst.Items(i), strSeparator)
                If strData.Length = 2 Then
                    If strCode = strData(0).Trim Then
                        objLst.SelectedIndex = i
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "フォント一覧を取得する"
    ''' <summary>
    ''' Replaces the combo's items with the family names of all installed fonts, in the order the
    ''' collection returns them.
    ''' </summary>
    Public Sub pSetFontName2CombBox(ByVal objCmb As System.Windows.Forms.ComboBox)
        Dim installed_fonts As New System.Drawing.Text.InstalledFontCollection
        Dim ffs() As FontFamily
        Dim font As FontFamily
        ffs = installed_fonts.Families
        ' Display the font names.
        objCmb.Items.Clear()
        For Each font In ffs
            objCmb.Items.Add(font.Name)
        Next font
    End Sub
#End Region

#Region "メッセージラベル"
    ''' <summary>
    ''' Shows or hides a status label and turns the wait cursor on or off to match. When shown, the
    ''' label is centered horizontally and its middle is placed at 1/intNum of the form height.
    ''' </summary>
    Public Sub pShowMessageLabel(ByVal objF As System.Windows.Forms.Form, ByVal objlbl As System.Windows.Forms.Label, ByVal bolVisible As Boolean, Optional ByVal strMsg As String = "", Optional ByVal intNum As Integer = 3)
        '表示/非表示の切り替えを行う
        If bolVisible Then
            '移動
            If intNum < 0 Then intNum = 3
            ' Example: on an 800x600 form, a 200x30 label with intNum 3 gets Left = 400 - 100 =
            ' 300 and Top = 200 - 15 = 185.
            objlbl.Left = objF.Width / 2 - objlbl.Width / 2
            objlbl.Top = objF.Height / intNum - objlbl.Height / 2
            objlbl.BringToFront()
            If strMsg <> "" Then objlbl.Text = strMsg
        Else
        End If
        ' Hiding the label also restores the normal cursor, so show and hide calls should be
        ' paired.
        pMouseCursorWait(bolVisible)
        objlbl.Visible = bolVisible
        ' DoEvents lets the label paint right away even when the caller goes on to block the UI
        ' thread.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Shows a button under the message label; it reads the label's position, so it should be
    ''' called after pShowMessageLabel has placed it.
    ''' </summary>
    Public Sub pShowSoptBotton(ByVal objF As System.Windows.Forms.Form, _
                                   ByVal objCmd As System.Windows.Forms.Button, ByVal objLbl As System.Windows.Forms.Label, ByVal bolVisible As Boolean)
        '表示/非表示の切り替えを行う
        If bolVisible Then
            '移動
            objCmd.Left = objF.Width / 2 - objCmd.Width / 2
            ' Puts the button half a label height below the label's bottom edge: a label at Top
            ' 185 with Height 30 puts the button at 185 + 30 + 15 = 230.
            objCmd.Top = objLbl.Top + objLbl.Height + objLbl.Height / 2
            objCmd.Enabled = True
            objCmd.BringToFront()
        Else
        End If
        objCmd.Visible = bolVisible
        System.Windows.Forms.Application.DoEvents()
    End Sub
#End Region

#Region "マウスカーソルを待ち時計に変更する"
    ''' <summary>
    ''' Sets both the current cursor and the app-wide UseWaitCursor flag, then pumps messages so the
    ''' change shows before long work starts.
    ''' </summary>
    Public Sub pMouseCursorWait(ByVal bolTrue As Boolean)
        If bolTrue Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Application.UseWaitCursor = True
        Else
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Application.UseWaitCursor = False
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub
#End Region

#Region "画面の書き換えを禁止/開始"
    ''' <summary>
    ''' Stops a control from repainting by passing WM_SETREDRAW with wParam 0 to its default window
    ''' procedure. pControlRedrawOn must follow, or the control stays frozen.
    ''' </summary>
    Public Sub pControlRedrawOff(ByVal objCnt As System.Windows.Forms.Control)
        '再描画を禁止する
        Try
            ' A control without a window handle yet has nothing to freeze, so the call does
            ' nothing.
            If objCnt.IsHandleCreated Then
                Dim objM As System.Windows.Forms.Message = _
                    System.Windows.Forms.Message.Create( _
                        objCnt.Handle, WM_SETREDRAW, _
                        System.IntPtr.Zero, System.IntPtr.Zero)
                Dim objWnd As System.Windows.Forms.NativeWindow = _
                    System.Windows.Forms.NativeWindow.FromHandle(objCnt.Handle)
                ' DefWndProc sends the message straight to the default handling, without going
                ' through the control's own WndProc overrides.
                objWnd.DefWndProc(objM)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Turns repainting back on with wParam 1. Redraw is turned on again before the repaint,
    ''' because a window with redraw off ignores invalidation.
    ''' </summary>
    Public Sub pControlRedrawOn(ByVal objCnt As System.Windows.Forms.Control)
        '再描画を許可する
        Try
            If objCnt.IsHandleCreated Then
                Dim objM As System.Windows.Forms.Message = _
                    System.Windows.Forms.Message.Create(objCnt.Handle, WM_SETREDRAW, New System.IntPtr(1), System.IntPtr.Zero)
                Dim objWnd As System.Windows.Forms.NativeWindow = _
                    System.Windows.Forms.NativeWindow.FromHandle(objCnt.Handle)
                objWnd.DefWndProc(objM)
                '再描画する
                objCnt.Invalidate()
                ' Refresh paints synchronously, so changes made while redraw was off appear at
                ' once instead of at the next idle paint.
                objCnt.Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "データグリッドの幅等自動設定"
    ''' <summary>
    ''' True sizes columns to their headers and rows to their cell contents, with automatic header
    ''' sizes. False returns all of these to fixed sizes that the user can drag to resize.
    ''' </summary>
    Public Sub pDataGridViewAutoFit(ByVal objGrid As System.Windows.Forms.DataGridView, ByVal bolFit As Boolean)
        If bolFit Then
            '自動調整とする場合
            objGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader
            ' Header cells are excluded when row heights are measured, so only data cells set the
            ' row height.
            objGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
            objGrid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToFirstHeader
            objGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Else
            '自動調整としない場合
            objGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            objGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            objGrid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            objGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
        End If
    End Sub
#End Region

#Region "新しいプロセスで実行する"
    ''' <summary>
    ''' Starts a program with an elevation request and returns False if the start raises a
    ''' Win32Exception, such as when the user declines the prompt, and True otherwise. A missing
    ''' file throws FileNotFoundException before anything starts.
    ''' </summary>
    Public Function pExecuteElevated(ByVal strFileName As String, ByVal strArguments As String, ByVal objParentForm As System.Windows.Forms.Form, ByVal bolWaitExit As Boolean) As Boolean
        '管理者で実行する
        Dim objProcess As System.Diagnostics.Process
        Dim objInfo As System.Diagnostics.ProcessStartInfo
        If Not System.IO.File.Exists(strFileName) Then
            Throw New System.IO.FileNotFoundException()
        End If
        objInfo = New System.Diagnostics.ProcessStartInfo
        ' The runas verb is handled by the shell, so shell execution must be on for it to take
        ' effect.
        objInfo.UseShellExecute = True
        objInfo.FileName = strFileName
        objInfo.Verb = "runas"  '重要
        objInfo.Arguments = strArguments
        ' With a parent form, start errors are shown as a dialog owned by that form; without one,
        ' no error dialog is shown.
        If objParentForm Is Nothing Then
        Else
            '↓エラーダイアログの親ウィンドウを指定する場合
            objInfo.ErrorDialog = True
            objInfo.ErrorDialogParentHandle = objParentForm.Handle
        End If
        Try
            ' With bolWaitExit, the calling thread blocks until the started program exits, so a UI
            ' caller stops responding until then.
            objProcess = System.Diagnostics.Process.Start(objInfo)
            'プロセス完了を待つ
            If bolWaitExit Then objProcess.WaitForExit()
        Catch ex As System.ComponentModel.Win32Exception
            'キャンセルされた時
            pExecuteElevated = False
            ' Only Win32Exception is caught here; any other exception from starting the process
            ' passes to the caller.
            Exit Function
        End Try
        pExecuteElevated = True
    End Function
#End Region

End Module
