' Wraps Win32 calls for window Z-order and parenting, the system menu, the recycle bin, process
' listing and capturing controls as bitmaps. Most wrappers turn module constants into IntPtr
' arguments, call one user32, kernel32, shell32 or ole32 function and swallow exceptions. Callers
' therefore see an outcome only where a return code is passed back. pAppPrevInstance builds on
' pGetProcess, which walks a Toolhelp snapshot for every running executable name, while
' pShowPrevProcess uses the .NET process list to bring another instance forward. The two capture
' functions draw into a Bitmap through a device context taken from Graphics.
Imports System.Runtime.InteropServices

Module basWinAPI

    'SetWindowPosのフラグ
    Const DVASPECT_CONTENT = 1
    Const mHWND_BOTTOM = 1
    Const mHWND_BROADCAST As Long = &HFFFF
    Const mHWND_DESKTOP = 0
    Const mHWND_NOTOPMOST = -2
    Const mHWND_TOP = 0
    Const mHWND_TOPMOST = -1
    Const mSWP_FRAMECHANGED = &H20 'フレーム変更ビット
    Const mSWP_DRAWFRAME = &H20
    Const mSWP_HIDEWINDOW = &H80
    Const mSWP_NOACTIVATE = &H10
    Const mSWP_NOCOPYBITS = &H100
    Const mSWP_NOMOVE = &H2
    Const mSWP_NOOWNERZORDER = &H200
    Const mSWP_NOREDRAW = &H8
    ''' <summary>
    ''' Same value as mSWP_NOOWNERZORDER; Win32 defines both names for this one flag.
    ''' </summary>
    Const mSWP_NOREPOSITION = &H200
    Const mSWP_NOSIZE = &H1
    Const mSWP_NOZORDER = &H4
    Const mSWP_SHOWWINDOW = &H40

    Const mSW_NORMAL = 1

    Const SYNCHRONIZE = &H100000

    Const PROCESS_TERMINATE = (&H1)


    Const TH32CS_SNAPHEAPLIST = &H1
    Const TH32CS_SNAPPROCESS = &H2
    Const TH32CS_SNAPTHREAD = &H4
    Const TH32CS_SNAPMODULE = &H8
    ''' <summary>
    ''' Combined snapshot mask; pGetProcess asks only for TH32CS_SNAPPROCESS.
    ''' </summary>
    Const TH32CS_SNAPALL = TH32CS_SNAPHEAPLIST Or
                           TH32CS_SNAPPROCESS Or
                           TH32CS_SNAPTHREAD Or
                           TH32CS_SNAPMODULE
    ''' <summary>
    ''' Byte count written into PROCESSENTRY32.Size before Process32First, which reads it to check
    ''' the structure layout.
    ''' </summary>
    Const SIZEOF_PROCESSENTRY32 = 296

    Private Declare Function OleDraw Lib "ole32" (
            ByVal pUnk As IntPtr, ByVal dwAspect As Int32,
            ByVal hdcDraw As IntPtr, ByRef lprcBounds As Rectangle
        ) As Int32

    Private Declare Function PrintWindow Lib "user32" (
            ByVal hwnd As IntPtr, ByVal hDC As IntPtr, ByVal nFlags As Int32
        ) As Boolean


    Private Declare Function SetWindowPos Lib "user32" (
    ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr,
    ByVal x As IntPtr, ByVal y As IntPtr, ByVal cx As IntPtr, ByVal cy As IntPtr, ByVal wFlags As IntPtr) As IntPtr

    Private Declare Function SetParent Lib "user32" (
    ByVal hWnd As IntPtr, ByVal hProgramManagerHandle As IntPtr) As IntPtr

    Private Declare Auto Function FindWindow Lib "user32" (
        ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Private Declare Auto Function ShowWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Integer

    Private Declare Auto Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Boolean

    Private Declare Function SHEmptyRecycleBin Lib "shell32" Alias "SHEmptyRecycleBinA" (
    ByVal hwnd As IntPtr, ByVal pszRootPath As String, ByVal dwFlags As IntPtr) As IntPtr


    Private Declare Function OpenProcess Lib "kernel32" _
     (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer,
      ByVal dwProcessId As Integer) As Integer
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer


    Private Declare Function TerminateProcess Lib "kernel32" _
     (ByVal hProcess As Integer, ByVal uExitCode As Integer) As Integer


    Private Declare Function CreateToolhelp32Snapshot Lib "kernel32" _
    (ByVal Flags As Integer, ByVal ProcessID As Integer) As Integer

    Private Declare Function Process32First Lib "kernel32" _
     (ByVal lngHandleshot As Integer, ByRef ProcessEntry As PROCESSENTRY32) As Integer


    Private Declare Function Process32Next Lib "kernel32" _
    (ByVal lngHandle As Integer, ByRef ProcessEntry As PROCESSENTRY32) As Integer


    Private Declare Function GetSystemMenu Lib "user32.dll" (
    ByVal hwnd As IntPtr, ByVal bRevert As IntPtr) As IntPtr

    Private Declare Function RemoveMenu Lib "user32.dll" (
    ByVal hMenu As IntPtr, ByVal nPosition As IntPtr, ByVal wFlags As IntPtr) As Long

    ''' <summary>
    ''' SC_CLOSE command id, removed from the system menu by pRemoveTitleBarCloseButtom.
    ''' </summary>
    Private mSC_CLOSE As IntPtr = &HF060
    Private mMF_BYCOMMAND As IntPtr = &H0

    ''' <summary>
    ''' Removing the SC_CLOSE item by command disables the title-bar close button and the Close
    ''' entry of the window menu; errors are ignored.
    ''' </summary>
    Public Sub pRemoveTitleBarCloseButtom(ByRef objF As Form)
        Try
            Dim lngMenu As IntPtr = GetSystemMenu(objF.Handle, 0)

            Call RemoveMenu(lngMenu, mSC_CLOSE, mMF_BYCOMMAND)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' With bolSetWinPosXY True, moves hWnd to the bottom of the Z-order; NOSIZE and NOMOVE make
    ''' SetWindowPos ignore the zero coordinates. With False, it reparents hWnd under the window
    ''' titled "Program Manager". Return values are discarded.
    ''' </summary>
    Public Sub pSetWindowPos2Low(ByVal hWnd As Long,
                Optional ByVal bolSetWinPosXY As Boolean = True)
        Dim lngRet As IntPtr = 0
        Dim l_lngFind As IntPtr
        Const SWP_NOSIZE As Integer = &H1
        Const SWP_NOMOVE As Integer = &H2

        Dim lngXY As IntPtr = 0
        Dim lngHWnd_BOTTOM As IntPtr = mHWND_BOTTOM
        Dim lngSWP_FLAGS As IntPtr = SWP_NOSIZE Or SWP_NOMOVE

        Try
            ' Looked up by window title only, with no class name; the handle is used only by the
            ' SetParent branch.
            l_lngFind = FindWindow(Nothing, "Program Manager")

            If bolSetWinPosXY Then
                lngRet = SetWindowPos(hWnd, lngHWnd_BOTTOM, _
                lngXY, lngXY, lngXY, lngXY, lngSWP_FLAGS)
            Else
                lngRet = SetParent(hWnd, l_lngFind)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Takes the same steps as pSetWindowPos2Low: bottom of the Z-order with geometry unchanged, or
    ''' reparenting under "Program Manager".
    ''' </summary>
    Public Sub pSetWindowPos2BackMost(ByVal hWnd As Long,
                Optional ByVal bolSetWinPosXY As Boolean = True)
        Dim lngRet As IntPtr = 0
        Dim l_lngFind As IntPtr
        Const SWP_NOSIZE As Integer = &H1
        Const SWP_NOMOVE As Integer = &H2

        Dim lngXY As IntPtr = 0
        Dim lngHWnd_BOTTOM As IntPtr = mHWND_BOTTOM
        Dim lngSWP_FLAGS As IntPtr = SWP_NOSIZE Or SWP_NOMOVE

        Try
            l_lngFind = FindWindow(Nothing, "Program Manager")

            If bolSetWinPosXY Then
                lngRet = SetWindowPos(hWnd, lngHWnd_BOTTOM, _
                lngXY, lngXY, lngXY, lngXY, lngSWP_FLAGS)
            Else
                lngRet = SetParent(hWnd, l_lngFind)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Finds the first other process with this process's name, restores its main window with
    ''' SW_NORMAL, brings it to the foreground and returns True. When there is no other instance,
    ''' the function ends without Return and so yields False.
    ''' </summary>
    Public Function pShowPrevProcess(ByVal hWnd As Long) As Boolean
        Dim objProcess As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim Ary() As Process = System.Diagnostics.Process.GetProcessesByName(objProcess.ProcessName)
        Dim intID As Integer = objProcess.Id
        For Each p As System.Diagnostics.Process In Ary
            ' Skips this process itself, which GetProcessesByName also returns.
            If p.Id <> intID Then
                ShowWindow(p.MainWindowHandle, mSW_NORMAL)

                SetForegroundWindow(p.MainWindowHandle)

                Return True
            End If
        Next

    End Function

    ''' <summary>
    ''' HWND_TOPMOST (-1) places the window above all non-topmost windows and keeps it there; NOSIZE
    ''' and NOMOVE leave its geometry unchanged.
    ''' </summary>
    Public Sub pSetWindowPos2TopMost(ByVal hWnd As Long)
        Const SWP_NOSIZE As Integer = &H1
        Const SWP_NOMOVE As Integer = &H2
        Dim lngRet As IntPtr = 0
        Dim lngXY As IntPtr = 0
        Dim lngHWND_TOPMOST As IntPtr = mHWND_TOPMOST
        Dim lngSWP_FLAGS As IntPtr = SWP_NOSIZE Or SWP_NOMOVE

        Try
            lngRet = SetWindowPos(hWnd, lngHWND_TOPMOST, _
            lngXY, lngXY, lngXY, lngXY, lngSWP_FLAGS)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' HWND_TOP (0) raises the window to the top of the ordinary Z-order without giving it the
    ''' topmost flag.
    ''' </summary>
    Public Sub pSetWindowPos2TopFocus(ByVal hWnd As Long)
        Const SWP_NOSIZE As Integer = &H1
        Const SWP_NOMOVE As Integer = &H2
        Dim lngRet As IntPtr = 0

        Dim lngXY As IntPtr = 0
        Dim lngHWND_TOP As IntPtr = mHWND_TOP
        Dim lngSWP_FLAGS As IntPtr = SWP_NOSIZE Or SWP_NOMOVE


        Try
            lngRet = SetWindowPos(hWnd, lngHWND_TOP, _
            lngXY, lngXY, lngXY, lngXY, lngSWP_FLAGS)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Empties the recycle bin without the progress UI and converts the returned HRESULT directly
    ''' to eRetCode; an exception from the call yields failed.
    ''' </summary>
    Public Function pDelDustBox(ByVal Handle As IntPtr) As eRetCode
        Const SHERB_NOPROGRESSUI As Integer = &H1
        Const STR_NULL As String = ""
        Try
            pDelDustBox = CType(CInt(SHEmptyRecycleBin(Handle, STR_NULL, SHERB_NOPROGRESSUI)), eRetCode)
        Catch ex As Exception
            pDelDustBox = eRetCode.failed
        End Try

    End Function
    ''' <summary>
    ''' Managed layout of the Toolhelp process entry; ByValTStr marshals FileName as a fixed inline
    ''' character buffer rather than a pointer.
    ''' </summary>
    Private Structure PROCESSENTRY32
        Dim Size As Integer
        Dim RefCount As Integer
        Dim ProcessID As Integer
        Dim HeapID As Integer
        Dim ModuleID As Integer
        Dim ThreadCount As Integer
        Dim ParentProcessID As Integer
        Dim BasePriority As Integer
        Dim Flags As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=261)> Dim FileName As String 'ファイル名の文字列が格納される
    End Structure

    ''' <summary>
    ''' Fills rName with the executable name of each process in a fresh snapshot, in snapshot order,
    ''' and returns ok when at least one entry was read. rName is first reset to one empty slot, so
    ''' on failure the caller still gets a one-element array.
    ''' </summary>
    Public Function pGetProcess(ByRef rName() As String) As eRetCode
        Dim lngRetCode As eRetCode = eRetCode.failed
        Dim hSnapshot As Integer = 0
        Dim ret As Integer = 0
        Dim uProcess As PROCESSENTRY32

        Dim strNAME As String = ""
        Dim lngPID As Integer = 0
        Dim bolFind As Boolean = False
        Dim lngCnt As Integer = 0
        Dim lngMax As Integer = -1
        Dim lngLoop As Integer = 0
        ReDim rName(0)
        hSnapshot = CreateToolhelp32Snapshot(TH32CS_SNAPPROCESS, 0)
        ' Must be set before Process32First, otherwise that call fails and the loop body never
        ' runs.
        uProcess.Size = SIZEOF_PROCESSENTRY32
        ret = Process32First(hSnapshot, uProcess)

        Do Until ret = 0
            lngLoop = lngLoop + 1
            ' A cap of 10000 entries ends the walk even if Process32Next keeps returning nonzero.
            If lngLoop > 10000 Then
                Exit Do
            End If
            ' The name buffer is null-terminated, so text after the first null is dropped:
            ' "app.exe" followed by nulls gives "app.exe".
            If InStr(uProcess.FileName, vbNullChar, CompareMethod.Binary) > 0 Then
                strNAME = Left(uProcess.FileName, _
                InStr(uProcess.FileName, vbNullChar, CompareMethod.Binary) - 1)
            Else
                strNAME = pIn2String(uProcess.FileName, False, "", False)
            End If
            lngPID = uProcess.ProcessID
            ' lngMax starts at -1, so the first name goes to index 0 and replaces the empty slot
            ' made by ReDim rName(0).
            lngMax = lngMax + 1
            ReDim Preserve rName(lngMax)
            rName(lngMax) = strNAME
            ret = Process32Next(hSnapshot, uProcess)
        Loop
        If lngMax > -1 Then
            lngRetCode = eRetCode.ok
        End If
        ' The snapshot handle is closed once the walk ends, whether it stopped on zero or on the
        ' cap.
        Call CloseHandle(hSnapshot)


        Return lngRetCode
    End Function
    ''' <summary>
    ''' Returns ok when this program's executable name, compared in upper case, appears more than
    ''' once in the process list. The current process accounts for one match, so a second match
    ''' means another instance is running.
    ''' </summary>
    Public Function pAppPrevInstance() As eRetCode
        Dim lngRetCode As eRetCode = eRetCode.failed
        Dim strName As String = UCase(pGetAppExeName())
        Dim rName() As String
        Dim i As Integer = 0
        Dim lngCnt As Integer = 0
        ReDim rName(0)
        pRetVal = pGetProcess(rName)
        If pRetVal = eRetCode.failed Then
        Else
            For i = 0 To UBound(rName)
                If strName = UCase(rName(i)) Then
                    lngCnt = lngCnt + 1
                End If
            Next i
        End If
        If lngCnt > 1 Then
            lngRetCode = eRetCode.ok
        End If
        Return lngRetCode
    End Function
    ''' <summary>
    ''' Renders the control into a bitmap of the same size using PrintWindow with flags 0; the
    ''' bitmap is returned even when an exception occurs.
    ''' </summary>
    Public Function pCaptureControlAPI(ByVal objCtrl As Control) As Bitmap
        Dim bmpBMP As New Bitmap(objCtrl.Width, objCtrl.Height)
        Dim objGraphic As Graphics = Graphics.FromImage(bmpBMP)
        Dim dcBMP As IntPtr = objGraphic.GetHdc()


        Try
            PrintWindow(objCtrl.Handle, dcBMP, 0)
            objGraphic.ReleaseHdc(dcBMP)
            objGraphic.Dispose()
            pCaptureControlAPI = bmpBMP
        Catch ex As Exception
            '例外
            pCaptureControlAPI = bmpBMP
        End Try

    End Function
    ''' <summary>
    ''' Draws the WebBrowser's ActiveX content into a bitmap through OleDraw with DVASPECT_CONTENT.
    ''' The IUnknown reference from GetIUnknownForObject is released, and the Graphics disposed, in
    ''' Finally on both paths.
    ''' </summary>
    Public Function pCaptureWebBrowser(ByVal objCtrl As WebBrowser) As Bitmap

        Const DVASPECT_CONTENT As Int32 = 1
        '大きさを指定してBitmapオブジェクトを作成
        Dim bmpBMP As New Bitmap(objCtrl.Width, objCtrl.Height)
        Dim objGraphic As Graphics = Graphics.FromImage(bmpBMP)
        Dim dcBMP As IntPtr = objGraphic.GetHdc()
        'WebBrowserのActiveXオブジェクトのIUnknownを取得
        Dim webBrowserIUnknown As IntPtr = Marshal.GetIUnknownForObject(objCtrl.ActiveXInstance)
        'WebBrowserの範囲を指定
        Dim objRect As New Rectangle(0, 0, bmpBMP.Width, bmpBMP.Height)
        Try
            'WebBrowserのハンドルを擬似DCにコピー
            OleDraw(webBrowserIUnknown, _
                DVASPECT_CONTENT, _
                dcBMP, _
                objRect)
            Return bmpBMP
        Catch ex As Exception
            '例外
            Return bmpBMP
        Finally
            'オブジェクトを解放
            Marshal.Release(webBrowserIUnknown)
            objGraphic.Dispose()
        End Try
    End Function

End Module
