' Shared helper routines for the rest of the program: 1-based and byte-based string slicing,
' lenient conversions that fall back to an empty string, 0 or False instead of throwing, and
' validators for numbers, dates, hours, minutes and IP addresses that mostly report through
' eRetCode. Many helpers build on IsNull, pIn2String and pIn2Number, so changing how those treat
' blank, Nothing or unparsable input changes the results of the rest. Date input passes through
' pInDateHosei2String, which fills in a missing year or century, before pChkDateYMDNum validates
' it, and pInDateNum2Date leaves that check's result in the module-wide pRetVal. Other routines
' query the OS, processes, power state and network time, send mail through SmtpClient, guess a
' text encoding from raw bytes, and shut down or reboot the machine. pOSReboot must enable the
' shutdown privilege through pAdjustToken before it calls ExitWindowsEx.
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Text

Module basComm

    '------------定数宣言---------------------------------------
    '-- AdjustTokenPrivilegeのAPI宣言用の定数
    Private Const TOKEN_ADJUST_PRIVILEGES As Integer = 32
    ''' <summary>
    ''' TOKEN_ADJUST_PRIVILEGES and TOKEN_QUERY are ORed (32 Or 8 = 40) as the access requested when
    ''' pAdjustToken opens the process token, and SE_PRIVILEGE_ENABLED goes into the Attributes of
    ''' the one privilege entry it submits.
    ''' </summary>
    Private Const TOKEN_QUERY As Integer = 8
    Private Const SE_PRIVILEGE_ENABLED As Integer = 2

    '----------------------------------------------------------
    Public pRetVal As eRetCode
    Public pRetMsgBox As MsgBoxResult = MsgBoxResult.No

    ''' <summary>
    ''' These module fields are set when the module is first touched, so the path lookups through
    ''' basFile and pGetPath2Galratec run before any member here runs, and an exception in them
    ''' surfaces as a TypeInitializationException on that first use.
    ''' </summary>
    Public pPath2GalratecAppSettingDataRoute As String = basFile.pGetPath2GalratecAppSettingExeRoute()
    Public pPath2NasubyComm As String = pGetPath2Galratec() & "\aldafenComm"
    ''' <summary>
    ''' Encoding names in the form Encoding.GetEncoding accepts, for callers that choose a text
    ''' encoding by name.
    ''' </summary>
    Public pENCOD_S_SJIS As String = "shift_jis"
    Public pENCOD_EUC As String = "euc-jp"
    Public pENCOD_UTF7 As String = "utf-7"
    Public pENCOD_UTF8 As String = "utf-8"
    Public pENCOD_UTF16 As String = "utf-16"

    '-- 画面のXY
    Public Structure pinfExecutePos
        ''' <summary>
        ''' Window placement handed to pProcessWait: x and y are the left and top edges, and w and h
        ''' are the width and height given to MoveWindow. The window is moved only when bolSet is
        ''' True, so a default value of the structure leaves the window where it opens.
        ''' </summary>
        Dim x As Integer
        Dim y As Integer
        Dim h As Integer
        Dim w As Integer
        Dim bolSet As Boolean '有効の場合にTURE
    End Structure

    '-- OS再起動・シャットダウン用の宣言とAPI宣言
    Public Enum ExitWindows
        ''' <summary>
        ''' Bit flags for ExitWindowsEx that can be combined with Or; for example, EWX_REBOOT Or
        ''' EWX_FORCE gives &amp;H6. pOSReboot passes EWX_REBOOT alone, without either force flag.
        ''' </summary>
        EWX_LOGOFF = &H0
        EWX_SHUTDOWN = &H1
        EWX_REBOOT = &H2
        EWX_POWEROFF = &H8
        EWX_RESTARTAPPS = &H40
        EWX_FORCE = &H4
        EWX_FORCEIFHUNG = &H10
    End Enum
    ''' <summary>
    ''' The call succeeds only after the process token holds an enabled shutdown privilege, which is
    ''' why pOSReboot runs pAdjustToken first. pOSReboot does not read the Boolean result.
    ''' </summary>
    Declare Auto Function ExitWindowsEx Lib "user32.dll" _
        (ByVal uFlags As ExitWindows, ByVal dwReason As Integer) As Boolean

    '-- 待機用のAPI宣言
    '  dwMillisecondsは待つ時間
    Private Declare Sub Sleep Lib "kernel32.dll" (ByVal dwMilliseconds As Integer)

    '-- 画面位置移動
    Private Declare Function MoveWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer

    ''' <summary>
    ''' GetCurrentProcess returns a pseudo-handle for the calling process, and that handle needs no
    ''' CloseHandle. Only the token handle opened from it is closed.
    ''' </summary>
    Private Declare Function GetCurrentProcess Lib "kernel32.dll" Alias "GetCurrentProcess" () As IntPtr

    Private Declare Function OpenProcessToken Lib "advapi32.dll" Alias "OpenProcessToken" (ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Integer, ByRef TokenHandle As IntPtr) As Boolean

    Private Declare Function CloseHandle Lib "kernel32.dll" Alias "CloseHandle" (ByVal hHandle As IntPtr) As Boolean

    ''' <summary>
    ''' lpLuid is passed ByRef as a 64-bit Long, so the LUID is written straight into the Luid field
    ''' of the TOKEN_PRIVILEGES value.
    ''' </summary>
    Private Declare Auto Function LookupPrivilegeValue Lib "advapi32.dll" (ByVal lpSystemName As String, _
                            ByVal lpName As String, _
                            ByRef lpLuid As Long) As Boolean
    Private Declare Function AdjustTokenPrivileges Lib "advapi32.dll" Alias "AdjustTokenPrivileges" (ByVal TokenHandle As IntPtr, ByVal DisableAllPrivileges As Boolean, ByRef NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Integer, ByVal PreviousState As IntPtr, ByVal ReturnLength As IntPtr) As Boolean

    ''' <summary>
    ''' Pack 1 lays the fields out as a 4-byte count, an 8-byte LUID and 4-byte attributes with no
    ''' padding, which matches the native structure with a single LUID-and-attributes entry. Default
    ''' alignment would insert 4 bytes before the Long.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Private Structure TOKEN_PRIVILEGES
        Public PrivilegeCount As Integer
        Public Luid As Long
        Public Attributes As Integer
    End Structure

    Public Enum eGetSave
        eGet = -1
        eSave = 0
    End Enum

    ''' <summary>
    ''' Result codes used by most validators in this module. ok is 0 and failed is -1, so callers
    ''' compare against the members rather than treating the value as a Boolean. No method here
    ''' returns other.
    ''' </summary>
    Public Enum eRetCode
        ok = 0
        failed = -1
        other = 2
    End Enum

    ''' <summary>
    ''' Enables the shutdown privilege in the current process token, which ExitWindowsEx needs
    ''' before it will restart or power off. The token is opened, the privilege's LUID is looked up
    ''' by name into a one-entry TOKEN_PRIVILEGES, the entry is applied, and the token handle is
    ''' closed. None of the API results are read, so this method gives no sign of whether the
    ''' privilege was granted.
    ''' </summary>
    Public Sub pAdjustToken()

        ' Token privileges exist only on NT-family Windows, so on other platforms the method
        ' returns at once.
        If System.Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            Exit Sub
        End If
        Dim hToken As IntPtr, tp As TOKEN_PRIVILEGES

        Dim p As IntPtr = GetCurrentProcess()

        ' Adjust rights are needed to enable the privilege, and query rights to read the token. A
        ' failed open leaves hToken as IntPtr.Zero for the calls that follow.
        OpenProcessToken(p, TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, hToken)
        tp = New TOKEN_PRIVILEGES()

        tp.Attributes = SE_PRIVILEGE_ENABLED
        tp.PrivilegeCount = 1

        ' Passing Nothing as the system name looks the privilege up on the local machine.
        LookupPrivilegeValue(Nothing, "SeShutdownPrivilege", tp.Luid)
        ' With DisableAllPrivileges False, only the listed entry changes. The zero buffer length
        ' and null pointers mean the previous state is not returned.
        AdjustTokenPrivileges(hToken, False, tp, 0, IntPtr.Zero, IntPtr.Zero)
        CloseHandle(hToken)

    End Sub

    'Leftと同じ
    Public Function pLeft(ByVal stTarget As String, iLength As Integer) As String

        ' Works like VB Left but uses .NET Substring. A length past the end returns the whole
        ' string, so pLeft("abcd", 9) is "abcd" and pLeft("abcd", 2) is "ab". A negative length or
        ' a Nothing string throws.
        If iLength > stTarget.Length() Then
            Return (stTarget)
        End If

        Return (stTarget.Substring(0, iLength))

    End Function

    'Midの代わり
    Public Function pMid(ByVal stTarget As String, iStart As Integer) As String

        ' iStart is 1-based as in VB Mid and is turned into iStart - 1 for Substring, so
        ' pMid("abcd", 2) gives "bcd". A start past the end gives an empty string, while a start
        ' of 0 or less throws.
        If iStart > stTarget.Length() Then
            Return (String.Empty)
        End If

        Return (stTarget.Substring(iStart - 1))

    End Function

    'Midの代わり
    Public Function pMid(ByVal stTarget As String, iStart As Integer, iLength As Integer) As String

        If iStart > stTarget.Length() Then
            Return (String.Empty)
        End If

        ' When the requested span runs past the end, the rest of the string is returned instead of
        ' an exception. For pMid("abcd", 3, 5) the check is 3 + 5 - 1 = 7 > 4, and "cd" is
        ' returned.
        If (iStart + iLength - 1) > stTarget.Length() Then
            Return (stTarget.Substring(iStart - 1))
        End If

        Return (stTarget.Substring(iStart - 1, iLength))

    End Function

    'Rightの代わり
    Public Function pRight(ByVal stTarget As String, iLength As Integer) As String

        ' pRight("abcd", 2) takes Substring(4 - 2), which is "cd". A length past the end returns
        ' the whole string.
        If iLength > stTarget.Length() Then
            Return (stTarget)
        End If

        Return (stTarget.Substring((stTarget.Length() - iLength)))

    End Function

    ''' <summary>
    ''' 数値変換関数・・存在を知らなかった
    ''' </summary>
    ''' <param name="varIn">文字列</param>
    ''' <returns>エラーの場合には、0が返る。</returns>
    ''' <remarks></remarks>
    Public Function pcNumeric(ByVal varIn As Object) As Double

        ' Zero is both the error result and a real value. Nothing, an empty string and anything
        ' IsNumeric rejects give 0 without reaching CDbl, and the Try covers values that IsNumeric
        ' accepts but CDbl still cannot convert.
        pcNumeric = 0
        If IsNothing(varIn) Then
            Exit Function
        End If
        If Not (varIn.ToString = "") Then
            If (IsNumeric(varIn)) Then
                Try
                    pcNumeric = CDbl(varIn)
                Catch ex As Exception
                    Return (0)
                End Try
            End If
        End If


    End Function

    Public Function pIsDate(ByVal varIn As Object, Optional bolSpaceIsTrue As Boolean = True) As Boolean

        Dim strDate As String = pIn2String(varIn)
        ' Slashes are removed only for the emptiness test, so "", "/" and "//" count as blank and
        ' return bolSpaceIsTrue. Other text goes to IsDate with its slashes in place, after
        ' pIn2String has trimmed it.
        Dim strSpaceCheck As String = pIn2String(Replace(strDate, "/", ""))
        pIsDate = False
        If strSpaceCheck.Length = 0 Then
            If bolSpaceIsTrue Then
                pIsDate = True
            End If
            Exit Function
        End If

        If IsDate(strDate) Then pIsDate = True
        Exit Function

    End Function

    ''' <summary>
    ''' Unlike pcNumeric, there is no IsNumeric gate: the answer is whether CDbl accepts the value,
    ''' so a Boolean True counts as numeric. Nothing and values whose ToString is empty return
    ''' False.
    ''' </summary>
    Public Function pIsNumeric(ByVal varIn As Object) As Boolean

        pIsNumeric = True
        Dim OutNum As Double = 0

        If IsNothing(varIn) Then
            pIsNumeric = False
            Exit Function
        End If
        If varIn.ToString = "" Then
            pIsNumeric = False
            Exit Function
        End If

        Try
            OutNum = CDbl(varIn)
        Catch ex As Exception
            pIsNumeric = False
        End Try

    End Function

    '-- 管理者権限かどうか.
    Public Function pIsAdministrator() As Boolean

        'WindowsIdentity オブジェクト (Windows ユーザー情報を表す) を取得します。
        Dim objWI As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()

        'WindowsPrincipal オブジェクトを取得します。(ロール ポリシーを決定するオブジェクト)
        Dim objWP As System.Security.Principal.WindowsPrincipal = New System.Security.Principal.WindowsPrincipal(objWI)

        'WindowsPrincipal.IsInRole (Administrator) して.
        'Administrator ロールかどうかをチェックします
        Return objWP.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)

    End Function

    '-- アルファベットかどうか.
    Public Function pIsAlphabet(strIn As String, Optional strExclude As String = "") As Boolean

        pIsAlphabet = False
        ' The Trim runs before the Try, so a Nothing strIn throws to the caller instead of
        ' returning False.
        Dim strWork As String = strIn.Trim()

        Try
            If strExclude.Length() = 0 Then
            Else
                ' Every occurrence of strExclude as a whole substring is removed before the test,
                ' so ("ab-c", "-") becomes "abc" and returns True.
                strWork = strWork.Replace(strExclude, "")
            End If

            Dim mObj As Match

            '正規表現に一致する対象（アルファベットのみ）
            mObj = Regex.Match(strWork, "^[a-zA-Z]+$")

            ' The pattern requires one or more ASCII letters and nothing else. Text that is empty
            ' after trimming and exclusion returns False, and so do digits, inner spaces and
            ' full-width letters.
            If mObj.Success Then
                pIsAlphabet = True
                Exit Function
            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' IP部分が数字として正しいものかどうか.
    ''' </summary>
    ''' <param name="strIn">引数を指定します.</param>
    ''' <returns>数字として正しい場合は0が返ります.</returns>
    ''' <remarks></remarks>
    Public Function pIpNum(strIn As String) As eRetCode

        ' Checks one dotted part of an IPv4 address: the part is trimmed, must pass IsNumeric and
        ' must lie from 0 to 255 inclusive. A Nothing argument trims to an empty string and fails.
        pIpNum = eRetCode.failed

        strIn = Trim(strIn)

        If strIn = "" Then
            Exit Function
        End If

        If Not IsNumeric(strIn) Then
            Exit Function
        End If

        If CDbl(strIn) > 255 Then
            Exit Function
        End If

        If CDbl(strIn) < 0 Then
            Exit Function
        End If

        pIpNum = eRetCode.ok

    End Function

    ''' <summary>
    '''  IPかどうか
    ''' </summary>
    ''' <param name="strIp">チェックをしたい文字列</param>
    ''' <returns>eRetCode next</returns>
    ''' <remarks>使用例：
    ''' pIsIpAddress("127.0.0.1")</remarks>
    Public Function pIsIpAddress(ByVal strIp As String) As eRetCode

        ' Starts as ok and switches to failed at the first bad part. The address must split on
        ' dots into exactly four parts, each numeric by pIsNumeric and from 0 to 255 by
        ' pIn2Number. "1.2.3" fails on the count, and "1..2.3" fails on its empty part. The result
        ' is an eRetCode, not a Boolean.
        pIsIpAddress = eRetCode.ok

        Dim aryIp As String() = Nothing
        Dim lngPath As Integer = 0
        aryIp = Strings.Split(strIp, ".")
        If aryIp.Length() <> 4 Then
            pIsIpAddress = eRetCode.failed
            Exit Function
        End If
        For lngPath = 0 To aryIp.Length - 1
            If Not pIsNumeric(aryIp(lngPath)) Then
                pIsIpAddress = eRetCode.failed
                Exit Function
            End If
            If pIn2Number(aryIp(lngPath)) < 0 Then
                pIsIpAddress = eRetCode.failed
                Exit Function
            End If
            If pIn2Number(aryIp(lngPath)) > 255 Then
                pIsIpAddress = eRetCode.failed
                Exit Function
            End If
        Next

    End Function

    ''' <summary>
    ''' WINDOWS11かどうか.
    ''' </summary>
    ''' <returns>WINDOWS11ならTRUE</returns>
    ''' <remarks></remarks>
    Public Function pIsWindows11() As Boolean

        Dim bolRet As Boolean = False

        Dim strOSVersion As String = pGetOSVersionEX()
        ' The text comes from the parameterless pGetOSVersionEX, which is the WMI caption with
        ' Microsoft removed. Uppercasing and removing spaces turns "Windows 11 Pro" into
        ' "WINDOWS11PRO", which matches. If WMI fails, the fallback VersionString contains no such
        ' text and the result is False.
        Dim strCheck As String = strOSVersion.ToUpper().Replace(" ", "")
        If strCheck.IndexOf("WINDOWS11") = -1 Then
            bolRet = False
        Else
            bolRet = True
        End If

        Return bolRet

    End Function

    ''' <summary>
    ''' 右に必要なスペースをいれた値を返却する
    ''' </summary>
    ''' <param name="strIn">加工元</param>
    ''' <param name="intLen">長さ</param>
    ''' <returns>右スペース付きの文字列を返す</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function pAddRightSpace(ByVal strIn As String, intLen As Integer) As String

        Dim intLoop As Integer = 0
        Dim intCalc As Integer = 0

        Dim sb As New System.Text.StringBuilder()
        sb.Append(Trim(strIn))
        ' The length is measured on the untrimmed input in Encoding.Default bytes, and the loop
        ' runs intCalc times. "ab" with intLen 5 gives intCalc 3 and three spaces, 5 bytes in all.
        intCalc = intLen - pLenByte(strIn)
        ' Nothing is cut when the input already fills intLen bytes; the trimmed text comes back
        ' without padding.
        If intCalc > 0 Then
            For intLoop = 1 To intCalc
                sb.Append(" ")
            Next intLoop
        End If

        Return sb.ToString()

    End Function

    ''' <summary>
    ''' 左に必要なスペースをいれた値を返却する
    ''' </summary>
    ''' <param name="strIn">加工元</param>
    ''' <param name="intLen">長さ</param>
    ''' <returns>左スペース付きの文字列を返す</returns> 
    ''' <remarks>
    ''' </remarks>
    Public Function pAddLeftSpace(ByVal strIn As String, intLen As Integer) As String

        Dim intLoop As Integer = 0
        Dim intCalc As Integer = 0
        Dim strRet As String
        strRet = strIn
        ' Counts the bytes of the untrimmed input with pLenByte. intCalc is one less than the gap
        ' and the loop starts at 0, so exactly intLen minus the byte count spaces are added. "ab"
        ' with intLen 5 gives intCalc 2, three passes and "   ab". Input already as wide as
        ' intLen, or wider, comes back unchanged.
        intCalc = intLen - pLenByte(strIn) - 1
        If intCalc >= 0 Then
            For intLoop = 0 To intCalc
                strRet = " " & strRet
            Next intLoop
        End If

        Return strRet

    End Function

    ''' <summary>
    ''' strIn が空なら TRUE 何か値があるなら FALSE
    ''' </summary>
    ''' <param name="strIn">strInが空かを確認する</param>
    ''' <param name="bolSpaceChk">これがtrueの場合、スペースが入っている場合もnull扱いにする</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsNull(ByVal strIn As Object, Optional bolSpaceChk As Boolean = True) As Boolean

        ' The order of the tests matters. Nothing is null, any array is not null whatever it
        ' holds, and a value IsDate accepts is not null. Only after those tests is whitespace-only
        ' text treated as null, and only when bolSpaceChk is True. An exception while testing also
        ' counts as null.
        IsNull = True
        If IsNothing(strIn) Then
            Exit Function
        End If
        If IsArray(strIn) Then
            IsNull = False
            Exit Function
        End If
        ' DBNull.Value turns into an empty string here, so database nulls also count as null.
        Dim strTarget As String = strIn.ToString

        Try
            If IsNothing(strTarget) Then
                IsNull = True
                Exit Function
            End If
            If strTarget Is String.Empty Then
                IsNull = True
                Exit Function
            End If
            If IsDate(strTarget) = True Then
                IsNull = False
                Exit Function
            End If

            If strTarget.Trim = "" And bolSpaceChk = True Then
                IsNull = True
                Exit Function
            End If
            IsNull = False

        Catch ex As Exception
            IsNull = True
        End Try

    End Function

    ''' <summary>
    ''' 0 or 全角に変換
    ''' デフォルトのフォーマットはString.Empty
    ''' </summary>
    ''' <param name="varIn">何を入れても文字列()</param>
    ''' <returns>文字列</returns>
    ''' <remarks></remarks>
    Public Function pIn2String(ByVal varIn As Object, Optional ByVal bolWide As Boolean = False, Optional strFormat As String = "", Optional bolReplaceSingleQuote As Boolean = False) As String

        ' Never returns Nothing. Without a format, the value is converted to text and trimmed, so
        ' " 12 " gives "12". With a format, the value goes through Format and is not trimmed, so 5
        ' with "000" gives "005". bolWide then applies StrConv Wide, and bolReplaceSingleQuote
        ' turns each apostrophe into ’.
        pIn2String = ""

        Try
            If IsNothing(varIn) Then
                Exit Try
            End If
            If varIn.ToString = "" Then
                Exit Try
            End If

            If strFormat = "" Then
                pIn2String = Trim(varIn)
                If bolWide = True Then
                    pIn2String = StrConv(pIn2String, VbStrConv.Wide, 0)
                End If
            Else
                pIn2String = Format(varIn, strFormat)
                If bolWide = True Then
                    pIn2String = StrConv(pIn2String, VbStrConv.Wide, 0)
                End If
            End If

            If bolReplaceSingleQuote Then
                pIn2String = pIn2String.Replace("'", "’")
            End If
        Catch ex As Exception
            ' On any failure the raw ToString is returned, with no trimming, formatting or
            ' widening.
            pIn2String = varIn.ToString
        End Try

    End Function

    '-- 日付との変換をします.
    Public Function pInDate2YMDNum(ByVal varIn As Object) As String

        ' Dates become an 8-digit yyyyMMdd string, other values come back as their ToString
        ' unchanged, and Nothing or empty input gives "". pIsDate is called with its default, so
        ' blank-looking text such as "/" passes as a date, fails in CDate and is returned as it
        ' was.
        pInDate2YMDNum = ""

        Try
            If IsNothing(varIn) Then
                Exit Try
            End If
            If varIn.ToString = "" Then
                Exit Try
            End If
            '日付で無い場合.
            If Not pIsDate(varIn) Then
                pInDate2YMDNum = varIn.ToString
            Else
                pInDate2YMDNum = CDate(varIn).ToString("yyyyMMdd")
            End If

        Catch ex As Exception
            pInDate2YMDNum = varIn.ToString
        End Try

    End Function

    Public Function pIn2StringChr34Wide(ByVal varIn As Object, Optional ByVal bolWide As Boolean = False, Optional strFormat As String = "") As String

        Dim strRet As String = pIn2String(varIn, bolWide, strFormat)
        If strRet.Length = 0 Then
            Return strRet
        End If
        ' Runs after pIn2String has applied any format and widening. Each Chr(34) is swapped for
        ' its StrConv Wide form, and empty input returns early.
        If strRet.IndexOf(Chr(34)) > -1 Then
            Dim strConv As String = Strings.StrConv(Chr(34), VbStrConv.Wide, 0)
            strRet = Replace(strRet, Chr(34), strConv)
        End If

        Return (strRet)

    End Function

    '-- 文字列を文字列に変換
    Public Function pReplaceString(ByVal varIn As Object, strReplaceFrom As String, strReplaceTo As String, Optional ByVal bolWide As Boolean = False, Optional strFormat As String = "") As String

        ' The value goes through pIn2String first, so trimming, formatting and widening happen
        ' before the replacement, and the search text must match the converted result.
        Dim strRet As String = pIn2String(varIn, bolWide, strFormat)
        If strRet.Length = 0 Then
            Return strRet
        End If
        If InStr(strRet, strReplaceFrom) > 0 Then
            strRet = Replace(strRet, strReplaceFrom, strReplaceTo)
        End If

        Return (strRet)

    End Function

    ''' <summary>
    ''' タブを取り除く
    ''' </summary>
    ''' <param name="varIn">文字列</param>
    ''' <returns>一応ユニコードが返る.</returns>
    ''' <remarks></remarks>
    Public Function pIn2StringTab2Spacep(ByVal varIn As Object, Optional ByVal bolWide As Boolean = False, Optional strFormat As String = "") As String

        ' Tabs are deleted, not turned into spaces, so "a" & vbTab & "b" gives "ab".
        Dim strRet As String = pIn2String(varIn, bolWide, strFormat)
        If InStr(strRet, vbTab) > 0 Then
            strRet = Replace(strRet, vbTab, "")
        End If

        Return strRet

    End Function

    '-- シングルクオーテーションを変換する
    Public Function pReplaceSingleQuotation(strIn As String) As String

        ' Trims first, then turns each ASCII apostrophe into ’. A Nothing argument throws at the
        ' Trim call.
        pReplaceSingleQuotation = strIn.Trim()
        If pReplaceSingleQuotation.Length() = 0 Then
            Exit Function
        End If

        pReplaceSingleQuotation = pReplaceSingleQuotation.Replace("'", "’")

    End Function

    ''' <summary>
    ''' 数値変換関数・・存在を知らなかった
    ''' </summary>
    ''' <param name="varIn">文字列</param>
    ''' <returns>エラーの場合には、0が返る。</returns>
    ''' <remarks></remarks>
    Public Function pIn2Number(ByVal varIn As Object) As Double
        ' Works like pcNumeric without the IsNumeric gate, so whatever CDbl accepts converts.
        ' Nothing, empty text and a conversion error all give 0, so callers cannot tell a failed
        ' conversion from a real zero.
        pIn2Number = 0
        If IsNothing(varIn) Then
            Exit Function
        End If
        If varIn.ToString = "" Then
            Exit Function
        End If

        Try
            pIn2Number = CDbl(varIn)
        Catch ex As Exception
            Return (0)
        End Try

    End Function

    '-- 数値に変換し、無ければスペースにする
    Public Function pIn2NumberStringZeroSpace(ByVal varIn As Object) As String

        ' Zero and unconvertible input both give an empty string. Other values use
        ' Double.ToString, so "1.50" comes back as "1.5".
        Dim dblWork As Double = pIn2Number(varIn)
        If dblWork = 0 Then
            Return ""
        End If

        Return dblWork.ToString

    End Function

    ''' <summary>
    ''' 数値変換関数・・存在を知らなかった
    ''' </summary>
    ''' <param name="varIn">文字列</param>
    ''' <returns>エラーの場合には、0が返る。</returns>
    ''' <remarks></remarks>
    Public Function pIn2Numeric(ByVal varIn As Object) As Double
        ' A second name for pIn2Number; pChkNum2FromTo and pIn2YmdNum call this name.
        pIn2Numeric = pIn2Number(varIn)
    End Function

    '-- ブーリアンに変換します.
    Public Function pIn2boolean(ByVal varIn As Object) As Boolean

        ' IsNull runs first, so Nothing, blank text and DBNull give False. CBool accepts "True",
        ' "False" and numbers, where any nonzero number is True, so "0" gives False and "2" gives
        ' True. Text that CBool rejects, such as "yes", also gives False.
        If IsNull(varIn) Then
            pIn2boolean = False
            Exit Function
        End If

        Try
            pIn2boolean = CBool(varIn)
        Catch ex As Exception
            pIn2boolean = False
        End Try

    End Function

    '-- アプリケーションのバージョンを返す.
    Public Function pGetAppVersion(Optional ByVal bulPutAll As Boolean = True) As String

        ' OSのバージョン
        Dim strAppNow As String = Nothing
        Dim strAry() As String = Nothing

        Dim fv As FileVersionInfo = FileVersionInfo.GetVersionInfo( _
            System.Reflection.Assembly.GetExecutingAssembly().Location)
        ' The version comes from the file version resource of the executing assembly's file, not
        ' from the assembly version attribute.
        strAppNow = fv.FileVersion.ToString()
        strAry = strAppNow.Split(CChar("."))
        If bulPutAll Then

        Else
            If strAry.Length = 0 Then

            Else
                If strAry.Length >= 3 Then
                    strAppNow = strAry(0) & "." & strAry(1) & "." & strAry(2)
                End If
            End If
        End If

        Return strAppNow

    End Function

    '-- 現在の年月日を文字列で返す.
    '-- 時刻を付ける事もできます.
    Public Function pGetNowYMDString(ByVal bolTime As Boolean) As String

        ' Uses the local clock. In .NET formatting the slash in the pattern stands for the
        ' culture's date separator, so it can print as a different character under some cultures.
        If bolTime = False Then
            Return Format(Now, "yyyy/MM/dd")

        Else
            Return Format(Now, "yyyy/MM/dd HH:mm:ss")

        End If

    End Function

    '-- 文字列を数字のみにする関数
    Public Function pGetStringNumOnly(ByVal strIn As String) As String

        '数字以外を削除する関数
        pGetStringNumOnly = ""
        ' \d matches any Unicode decimal digit, so full-width digits survive along with ASCII
        ' digits, and "a1-2" gives "12". A Nothing input makes Replace throw; the exception is
        ' caught and "" is returned.
        Dim r1 As New Regex("[^\d]")

        Try
            pGetStringNumOnly = r1.Replace(strIn, "")
        Catch ex As Exception

        End Try

    End Function

    '-- 文字列を文字列に変換する.
    '-- 第４引数に TRUEを設定する事により，検索文字列にヒットしなくなるまで繰り返し変換します.
    Public Function pReplaceMoji2Moji(ByVal inMoji As String, ByVal beforeMoji As String, ByVal afterMoji As String, _
        Optional ByVal bolRetry As Boolean = False) As String

        ' Replaces every occurrence of beforeMoji in one left-to-right pass. With bolRetry, the
        ' result is fed back in while it still contains beforeMoji. For "aaa", "aa" and "a", the
        ' first pass gives "aa" and a retry gives "a". When nothing matches, inMoji comes back
        ' unchanged.
        pReplaceMoji2Moji = ""

        Dim intMojiLen As Integer = 0  '-- inMojiのトリムをとった時の長さ.
        Dim intBeforeLen As Integer = 0  '-- beforeMojiのトリムをとった時の長さ.
        Dim intAfterLen As Integer = 0  '-- afterMojiのトリムをとった時の長さ.
        Dim intCurrentPos As Integer = 0  '-- 現在編集中の位置
        Dim intLastPos As Integer = 0  '-- 直前の編集完了位置
        Dim ival As Integer = 0
        Dim intHitCtr As Integer = 0  '-- ヒット回数のカウンタだが，2度目以降は認識されません.

        ' Caps the work at 1001 passes, so a replacement that keeps recreating beforeMoji cannot
        ' loop forever.
        For ival = 0 To 1000

            intMojiLen = Len(Trim(inMoji)) '-- inMojiのトリムをとった時の長さ.
            ' A blank beforeMoji gets a step of 1. Otherwise the step is the trimmed length of
            ' beforeMoji, which is how far the search moves past each match.
            If IsNull(beforeMoji) Then
                intBeforeLen = 1

            Else
                intBeforeLen = Len(Trim(beforeMoji)) '-- beforeMojiのトリムをとった時の長さ.
            End If
            intAfterLen = Len(Trim(afterMoji)) '-- afterMojiのトリムをとった時の長さ.

            intCurrentPos = InStr(inMoji, beforeMoji)
            pReplaceMoji2Moji = "" '-- 返される文字列

            If intCurrentPos <> 0 Then '-- 0以外の時はまず念のため,  beforeMojiの長さをゼロにする.
                '-- 検索していく　
                intLastPos = 1
                Do

                    intCurrentPos = InStr(intLastPos, inMoji, beforeMoji)
                    If intCurrentPos = 0 Then '-- もう無い時

                        Exit Do

                    End If
                    ' Adds the text between the end of the previous match and this match, followed
                    ' by afterMoji.
                    pReplaceMoji2Moji = pReplaceMoji2Moji & Mid(inMoji, intLastPos, intCurrentPos - intLastPos) & afterMoji

                    '-- ルーチン繰り返しの判断をする.
                    If InStr(intCurrentPos + intBeforeLen, inMoji, beforeMoji) = 0 Then

                        '-- 完全一致で Nullでなくなるのを防ぐ
                        If intMojiLen < intLastPos + intBeforeLen Then

                        Else
                            '-- 全置き替えして残りの文字列を連結して 終了する
                            pReplaceMoji2Moji = pReplaceMoji2Moji & Mid(inMoji, intCurrentPos + intBeforeLen)

                        End If
                        intHitCtr = intHitCtr + 1
                        Exit Do

                    Else
                        ' More matches follow, so the next search starts just past this match;
                        ' matches therefore never overlap.
                        intLastPos = intCurrentPos + intBeforeLen

                    End If
                Loop
            End If

            ' An empty result marks a pass with no match, and the input is returned as it stands.
            If pReplaceMoji2Moji = "" Then '-- 返される文字列
                pReplaceMoji2Moji = inMoji
                Exit For

            Else
                ' Without bolRetry, one pass is final even if afterMoji created new occurrences of
                ' beforeMoji.
                If Not bolRetry Then
                    Exit For

                Else

                    ' 繰り返し処理の場合.
                    If InStr(pReplaceMoji2Moji, beforeMoji) > 0 Then

                        'リトライの場合， Exit For をせず,
                        ' 引数に代入.  1000回までの繰り返し.
                        inMoji = pReplaceMoji2Moji
                    Else
                        Exit For
                    End If
                End If
            End If
        Next

    End Function

    '-- DBerror 漏れ対策
    Public Function pReplaceDbInvalidChar(ByVal strName As String, Optional intLen As Integer = 0) As String

        ' Removes double quotes, turns apostrophes into ’ and can cut the result to intLen
        ' characters (characters, not bytes). For it's "x" with intLen 4, the quotes go, the
        ' apostrophe becomes ’ and "it’s" remains. Text that is blank after trimming is returned
        ' untouched, and a Nothing argument ends in the Catch and comes back as Nothing.
        pReplaceDbInvalidChar = strName
        Dim intRep As Integer = 0
        Dim strMessage As String = ""

        Try
            If strName.Trim.Length = 0 Then
                Exit Function
            End If

            '-- ''’ → '，
            pReplaceDbInvalidChar = Replace(pReplaceDbInvalidChar, """", "")
            pReplaceDbInvalidChar = Replace(pReplaceDbInvalidChar, "'", "’")
            If intLen = 0 Then
                Exit Function
            End If

            If pReplaceDbInvalidChar.Length > intLen Then

                pReplaceDbInvalidChar = pReplaceDbInvalidChar.Substring(0, intLen)

            End If

        Catch ex As Exception
            pReplaceDbInvalidChar = strName
        End Try

    End Function

    ' -- Stringに変換する日付形式.
    Public Function pIn2YmdString(ByVal objIn As Object, Optional ByVal strFormat As String = "yyyy/MM/dd", _
                                   Optional ByVal strDefault As String = "") As String

        ' Blank, Nothing and DBNull input return strDefault without formatting, and a Format error
        ' also leaves strDefault.
        pIn2YmdString = strDefault

        If IsNull(objIn) Then
            Exit Function
        End If

        Try
            pIn2YmdString = Format(objIn, strFormat)
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    '''  SQLに利用する時に利用される文字列に変換される.
    '''  もし、strDefaultの設定がある場合には、デフォルト値として入力しているものは、
    ''' 'の設定がなされます.
    ''' </summary>
    ''' <param name="varIn">文字列</param>
    ''' <param name="strDefault">デフォルトの文字列が入っている場合</param>
    ''' <returns>'が２重で付く事もあります</returns>
    ''' <remarks></remarks>
    Public Function pIn2StrDbNullK(ByVal varIn As Object, Optional strDefault As String = "") As String

        ' Builds a SQL literal. With no value and no default it returns the text null; with no
        ' value and a default it returns the default in single quotes. Otherwise it returns the
        ' trimmed value in quotes followed by a space. Apostrophes inside the value become dots,
        ' so ab'c gives 'ab.c' plus a trailing space. strDefault is not altered.
        pIn2StrDbNullK = "null"

        Try
            If IsNothing(varIn) Then
                If Not strDefault = "" Then
                    pIn2StrDbNullK = "'" & strDefault & "'"
                End If
                Exit Function
            End If

            If varIn.ToString = "" Then
                If Not strDefault = "" Then
                    pIn2StrDbNullK = "'" & strDefault & "'"
                End If
                Exit Function
            End If

            pIn2StrDbNullK = Trim(varIn)
            If InStr(pIn2StrDbNullK, Chr(39)) > 0 Then
                pIn2StrDbNullK = Replace(pIn2StrDbNullK, Chr(39), ".")

            End If

            pIn2StrDbNullK = Chr(39) & pIn2StrDbNullK & Chr(39) & " "
        Catch ex As Exception
            If Not strDefault = "" Then
                pIn2StrDbNullK = "'" & strDefault & "'"

            End If

        End Try

    End Function

    '-- 数字型に変換する.
    Public Function pIn2NumDbNullK(ByVal varIn As Object, Optional ByVal bolSinglequote As Boolean = False) As String

        ' Returns the trimmed text of the value, or the text null when there is no value; the
        ' value is not checked to be numeric. bolSinglequote wraps the result in quotes, so 12
        ' gives 12 or '12'.
        pIn2NumDbNullK = "null"

        Try
            If IsNothing(varIn) Then
                Exit Try
            End If
            If varIn.ToString = "" Then
                Exit Try
            End If

            pIn2NumDbNullK = Trim(varIn.ToString)

        Catch ex As Exception

        End Try

        ' An input whose text is literally null is treated like a missing value and is never
        ' quoted.
        If pIn2NumDbNullK = "null" Then
            Exit Function

        Else
            If bolSinglequote Then
                pIn2NumDbNullK = "'" & pIn2NumDbNullK & "'"
            End If
        End If

    End Function

    '-- NGAsciiが含まれているかどうか.
    Public Function pisNGAscii(ByVal objIn As Object) As Boolean

        ' Returns True as soon as the text contains any of the nine character codes tested below,
        ' the same set pReplaceNGAscii rewrites. Blank input gives False.
        pisNGAscii = False
        If IsNull(objIn) Then
            Exit Function
        End If

        '-- 非ASCII
        If InStr(objIn.ToString, Chr(&H5C)) > 0 Then
            pisNGAscii = True
            Exit Function
        End If
        If InStr(objIn.ToString, Chr(&H2F)) > 0 Then
            pisNGAscii = True
            Exit Function
        End If
        If InStr(objIn.ToString, Chr(&H3A)) > 0 Then
            pisNGAscii = True
            Exit Function
        End If
        If InStr(objIn.ToString, Chr(&H2A)) > 0 Then
            pisNGAscii = True
            Exit Function
        End If
        If InStr(objIn.ToString, Chr(&H3F)) > 0 Then
            pisNGAscii = True
            Exit Function
        End If
        If InStr(objIn.ToString, Chr(&H22)) > 0 Then
            pisNGAscii = True
            Exit Function
        End If
        If InStr(objIn.ToString, Chr(&H3C)) > 0 Then
            pisNGAscii = True
            Exit Function
        End If
        If InStr(objIn.ToString, Chr(&H3E)) > 0 Then
            pisNGAscii = True
            Exit Function
        End If
        If InStr(objIn.ToString, Chr(&H7C)) > 0 Then
            pisNGAscii = True
            Exit Function
        End If

    End Function

    '-- アスキーコードの置き換えをする.
    '-- 第2引数により 全置き換えし，変換コードを指定できる.
    Public Function pReplaceNGAscii(ByVal objIn As Object, Optional ByVal bolWide As Boolean = False, Optional ByVal strConvM As String = ".") As String

        ' Rewrites the same nine character codes pisNGAscii looks for, one Replace per code in a
        ' fixed order. Blank or whitespace-only input gives "" rather than the spaces themselves.
        pReplaceNGAscii = ""
        If IsNull(objIn) Then
            pReplaceNGAscii = ""
            Exit Function
        End If


        pReplaceNGAscii = objIn.ToString

        ' Each code is swapped for its StrConv Wide counterpart, and strConvM is ignored in this
        ' branch.
        If bolWide Then

            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H5C), StrConv(Chr(&H5C), VbStrConv.Wide))
            '-- 非ASCII
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H2F), StrConv(Chr(&H2F), VbStrConv.Wide))
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H3A), StrConv(Chr(&H3A), VbStrConv.Wide))
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H2A), StrConv(Chr(&H2A), VbStrConv.Wide))
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H3F), StrConv(Chr(&H3F), VbStrConv.Wide))
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H22), StrConv(Chr(&H22), VbStrConv.Wide))
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H3C), StrConv(Chr(&H3C), VbStrConv.Wide))
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H3E), StrConv(Chr(&H3E), VbStrConv.Wide))
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H7C), StrConv(Chr(&H7C), VbStrConv.Wide))

        Else

            ' Each code is replaced by strConvM, "." by default, which may be longer than one
            ' character or empty. The replacements run in sequence, so a strConvM that contains a
            ' code handled later is rewritten again.
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H5C), strConvM)
            '-- 非ASCII
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H2F), strConvM)
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H3A), strConvM)
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H2A), strConvM)
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H3F), strConvM)
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H22), strConvM)
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H3C), strConvM)
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H3E), strConvM)
            pReplaceNGAscii = Replace(pReplaceNGAscii, Chr(&H7C), strConvM)

        End If

    End Function

    Public Function pIn2YmdNum(ByVal objIn As Object) As Double

        ' Dates, and strings that IsDate accepts, become the number yyyyMMdd as a Double, built
        ' from the formatted 8-digit text through pIn2Numeric. Anything else, blank input
        ' included, gives 0.
        pIn2YmdNum = 0
        If IsNull(objIn) Then
            Exit Function
        End If

        If IsDate(objIn) Then

            Dim dayWork As DateTime = Nothing
            dayWork = CType(objIn, DateTime)

            Try
                pIn2YmdNum = pIn2Numeric(Format(dayWork, "yyyyMMdd"))
            Catch ex As Exception
                pIn2YmdNum = 0
            End Try

        Else
            pIn2YmdNum = 0

        End If

    End Function

    ''' <summary>
    ''' Swaps through Object references. When it is called with typed variables, VB copies the
    ''' values back through the ByRef conversion; pChkNum2FromTo relies on this for its Double
    ''' bounds.
    ''' </summary>
    Public Sub pSwapA2B(ByRef a As Object, ByRef b As Object)

        Dim objWork As Object = Nothing
        objWork = a
        a = b
        b = objWork

    End Sub

    Public Function pChkNum2FromTo(ByVal objIn As Object, ByVal dblFrom As Double, ByVal dblTo As Double) As Boolean

        pChkNum2FromTo = False
        Dim dblWork As Double = 0

        If Not pIsNumeric(objIn) Then
            Exit Function
        End If
        dblWork = pIn2Numeric(objIn)

        If dblFrom > dblTo Then
            ' Reversed bounds are put in order, so (5, 10, 1) checks the range 1 to 10 and returns
            ' True.
            pSwapA2B(dblFrom, dblTo)
        End If
        ' Case a To b includes both ends. Non-numeric input has already returned False.
        Select Case dblWork
            Case dblFrom To dblTo
                pChkNum2FromTo = True
            Case Else

        End Select

    End Function

    '-- メールを送信
    Public Function pSendMail(ByRef infM As pinfMail) As eRetCode

        ' Sends one plain-text message through SmtpClient and reports ok only after Send returns.
        ' Mailto may hold several comma-separated addresses, which Send accepts. infM is ByRef so
        ' that the ErrMsg written on failure reaches the caller. The client is disposed in Finally
        ' on both paths.
        Dim msm As New System.Net.Mail.SmtpClient()
        pSendMail = eRetCode.failed
        Try

            msm.Host = infM.Smtp

            '-- SMTPユーザー
            If pIn2String(infM.SMTPUser) <> "" Then
                ' Credentials are set only when SMTPUser is not blank; otherwise the client sends
                ' none.
                msm.Credentials = New System.Net.NetworkCredential(infM.SMTPUser, infM.SMTPPass)

            End If
            '-- TimeOut
            If infM.intTimeOut <> 0 Then
                ' Zero keeps SmtpClient's default timeout; any other value is in milliseconds.
                msm.Timeout = infM.intTimeOut
            End If
            msm.EnableSsl = infM.bolSMTPSSL
            '-- ポート
            If infM.SMTPPort <> 0 Then
                ' Zero keeps the port the client already has.
                msm.Port = infM.SMTPPort
            End If

            'メールを送信する
            msm.Send(infM.Mailfrom, infM.Mailto, infM.Subject, infM.Body)

            pSendMail = eRetCode.ok
        Catch ex As Exception
            ' If there is an inner exception, its message is added on a new line after the outer
            ' message.
            infM.ErrMsg = ex.Message
            If ex.InnerException IsNot Nothing Then
                infM.ErrMsg = infM.ErrMsg & vbCrLf & ex.InnerException.Message
            End If
        Finally
            msm.Dispose()
        End Try

    End Function

    'スペースをスピース文字付きで加算
    Public Sub pAddString(ByVal strIn As String, ByRef rAdd As String, _
        Optional ByVal bolSpace As Boolean = True, Optional ByVal bolFrontCRLF As Boolean = False)

        ' Appends strIn to rAdd, by default after a single space. An empty strIn leaves rAdd
        ' unchanged, and a Nothing strIn throws. With bolFrontCRLF the line break comes before the
        ' separator, so "a" plus "b" gives "a", CRLF, " b".
        Dim strSperator As String = ""

        If bolSpace Then
            strSperator = " "
        End If

        If strIn.Length = 0 Then
            Exit Sub
        End If

        ' IsNull treats whitespace-only text as empty, so such an rAdd is replaced by strIn
        ' instead of being extended.
        If IsNull(rAdd) Then
            rAdd = strIn
        Else
            If bolFrontCRLF Then
                rAdd = rAdd & vbCrLf
            End If
            rAdd = rAdd & strSperator & strIn
        End If

    End Sub

    ''-- スペースをスピース文字付きで加算
    Public Sub pAddStringSeparator(ByVal strIn As String, ByVal strSeparator As String, ByRef rAdd As String)


        If strIn.Length = 0 Then
            Exit Sub
        End If

        If IsNull(rAdd) Then
            rAdd = strIn
        Else
            ' A space always follows the separator, so adding "b" with "," to "a" gives "a, b". A
            ' blank rAdd is replaced, as in pAddString.
            rAdd = rAdd & strSeparator & " " & strIn
        End If

    End Sub

    ''' <summary>
    ''' Byte-based Mid over the Shift_JIS bytes of str. Start is a 1-based byte position, and a
    ''' Length of 0, or one longer than what remains, takes the rest. For "aあb", which is four
    ''' bytes, MidB(s, 2, 2) copies bytes 2 and 3 and decodes them back to "あ".
    ''' </summary>
    Public Function MidB(ByVal str As String, ByVal Start As Integer, _
                Optional ByVal Length As Integer = 0) As String
        If str = "" Then
            Return ""
        End If

        Dim sl As Integer = Encoding.GetEncoding("Shift_JIS").GetByteCount(str)
        Dim sl2 As Integer = sl - Start + 1
        If Length = 0 OrElse Length > sl2 Then
            Length = sl2
        End If

        Dim enc As System.Text.Encoding = Encoding.GetEncoding("Shift-JIS")
        Dim tr As Byte() = New Byte(Length - 1) {}
        ' Start must lie within the byte count; otherwise this copy or the array allocation above
        ' throws to the caller.
        Array.Copy(enc.GetBytes(str), Start - 1, tr, 0, Length)
        Dim str1 As String = enc.GetString(tr)

        Dim s2 As Integer = Encoding.GetEncoding("Shift_JIS").GetByteCount(str1) - Start + 1
        If Asc(Right(str1, 1)) = 0 Then
            Return str1.Substring(0, str1.Length - 1)
        ElseIf Length = s2 - 1 Then
            Return str1.Substring(0, str1.Length - 1)
        End If

        Return str1
    End Function

    ''' <summary>
    '''  日付も3桁や4桁しか入ってない場合→補正
    ''' </summary>
    ''' <param name="objIn">日付もどき</param>
    ''' <remarks>年と月日を結合しただけの文字列を補正し整数を返す<br>
    ''' ex.9124→20459124 <br>
    ''' 年月日が入っていればそのままの値</br></remarks>
    Public Function pInDateHosei(ByVal objIn As Object) As String

        ' Fills in the current year for short month-day strings. Three characters such as "123"
        ' become the year followed by "0123", four characters are appended to the year as they
        ' are, and anything longer than four is returned unchanged. One or two characters, blank
        ' input and Nothing give "".
        pInDateHosei = ""
        Try
            If IsNull(objIn) Then
                Exit Try
            End If
            If Trim(CStr(objIn)) = "" Then
                Exit Try
            End If

            If Len(objIn) > 4 Then
                '-- 年月日が入ってれば，そのまま.
                pInDateHosei = objIn.ToString()

            ElseIf Len(objIn) = 3 Then
                pInDateHosei = CStr(Year(Now)) & "0" & objIn

            ElseIf Len(objIn) = 4 Then

                pInDateHosei = CStr(Year(Now)) & objIn

            End If

        Catch ex As Exception
        End Try

    End Function

    '---------------------------------------------------------------------------
    'SYMC内容：数字付き日付を補正をかけ文字列を返す。
    '       　：docbaseに掲載済み
    '---------------------------------------------------------------------------
    Public Function pInDateHosei2String(ByVal strDateNum As String) As String

        ' Normalizes partial date input. Without a slash, the result depends on length. Eight
        ' characters stay as they are, and seven get a leading "2". Six characters are read as
        ' yyyyMM when they start with "20" and get day "01"; otherwise they are read as yyMMdd and
        ' get the current century digits. Five get the first three digits of the current year.
        ' Four and three get the whole year, with three also padded by "0". Other lengths stay
        ' unchanged.
        Dim bolCutHosei As Boolean = False
        Dim intJisValueCount As Integer = 0
        Dim intStrRepIndexOf As Integer = 0
        Dim strStrRepIndexOf As String = ""


        pInDateHosei2String = strDateNum
        ' IndexOf greater than 0 means a slash after the first character, so a leading slash takes
        ' the digits path. A Nothing argument throws here, before the Try.
        If strDateNum.IndexOf("/") > 0 Then
            bolCutHosei = True
            intJisValueCount = pCountChar(strDateNum, "/")
        End If


        Try
            If bolCutHosei = False Then
                If IsNull(strDateNum) Then
                    Exit Try
                End If
                If Trim(strDateNum) = "" Then
                    Exit Try
                End If
                If Len(strDateNum) = 8 Then '2018/08/15
                    Exit Try
                ElseIf Len(strDateNum) = 7 Then
                    pInDateHosei2String = "2" & strDateNum '2018/102
                ElseIf Len(strDateNum) = 6 Then
                    If strDateNum.Substring(0, 2) = "20" Then '2018/10/10
                        pInDateHosei2String = strDateNum & "01"
                    Else
                        pInDateHosei2String = Mid(Format(Now, "yyyy"), 1, 2) & strDateNum
                    End If
                ElseIf Len(strDateNum) = 5 Then '10/02
                    pInDateHosei2String = Mid(Format(Now, "yyyy"), 1, 3) & strDateNum
                ElseIf Len(strDateNum) = 4 Then  '1002
                    pInDateHosei2String = CStr(Year(Now)) & strDateNum
                ElseIf Len(strDateNum) = 3 Then  '102
                    pInDateHosei2String = CStr(Year(Now)) & "0" & strDateNum
                End If
            Else

                '//2018/10/2
                If intJisValueCount = 1 Then
                    ' With one slash, the input is taken as month and day, and the current year
                    ' and a slash go in front, so "10/2" becomes the year, then "/", then "10/2".
                    pInDateHosei2String = DateTime.Now.ToString("yyyy") & "/" & strDateNum
                Else
                    intStrRepIndexOf = strDateNum.IndexOf("/")
                    strStrRepIndexOf = strDateNum.Substring(0, intStrRepIndexOf)
                    ' With two or more slashes, the year part is widened: two digits get "20" in
                    ' front and three digits get "2". A four-digit year, or any other length, is
                    ' left as typed.
                    Select Case strStrRepIndexOf.Length
                        Case 2
                            pInDateHosei2String = "20" & strDateNum
                        Case 3
                            pInDateHosei2String = "2" & strDateNum
                        Case Else
                    End Select

                End If


            End If


        Catch ex As Exception
        End Try

    End Function

    '---------------------------------------------------------------------------
    'SYMC内容：数字付き日付から文字列の日付に変更する
    '       　：docbaseに掲載済み
    '関連部品：---------------------------------------------------------------
    '　　　　　：下記のように使用する
    ' rDate = pInDateNum2DateString("20171011")
    ' UpdateTaskDay = rDate
    '---------------------------------------------------------------------------
    Public Function pInDateNum2DateString(ByVal strDateNum As String) As String

        Dim datDate As Date = Nothing
        Dim retVal As eRetCode = eRetCode.failed

        pInDateNum2DateString = ""
        retVal = pInDateNum2Date(strDateNum, datDate)
        If retVal = eRetCode.failed Then
            Exit Function
        End If

        Return Format(datDate, "yyyy/MM/dd")

    End Function

    '---------------------------------------------------------------------------
    'SYMC内容：数字付き日付からの変換
    '       　：docbaseに掲載済み
    '関連部品：---------------------------------------------------------------
    '       　：下記のように使用する。
    '　Select Case pInDateNum2Date("20171021", rDate)
    '　Case eRetCode.failed
    '　Case Else
    '---------------------------------------------------------------------------
    Public Function pInDateNum2Date(ByVal strDateNum As String, ByRef rDate As Date) As eRetCode

        ' rDate is reset before any check, so it holds a fixed base date whenever failed is
        ' returned. Input of two characters or fewer fails at once. Longer input goes through
        ' pInDateHosei2String and pChkDateYMDNum before it is cut into yyyy/MM/dd.
        pInDateNum2Date = eRetCode.failed
        rDate = CDate("1980/01/01")
        If Len(strDateNum) <= 2 Then
            Exit Function

        End If

        '1802などの場合に年を追加する.
        strDateNum = pInDateHosei2String(strDateNum)
        Dim strWorkDate As String = Nothing
        Dim strMsg As String = Nothing
        ' Stores the check result in the module-wide pRetVal, overwriting whatever another caller
        ' left there.
        pRetVal = pChkDateYMDNum(strDateNum, strMsg)
        If pRetVal = eRetCode.ok Then

            ' Only digit strings reach this point, because pChkDateYMDNum rejects slashes through
            ' IsNumeric. The first eight digits are read as year, month and day.
            strWorkDate = Mid(strDateNum, 1, 4) & "/" & Mid(strDateNum, 5, 2) & "/" & Mid(strDateNum, 7, 2)
            If IsDate(strWorkDate) Then
                rDate = CDate(strWorkDate)
                pInDateNum2Date = eRetCode.ok

            End If

        End If

    End Function

    '---------------------------------------------------------------------------
    'SYMC内容：数字付き日付からの変換
    '       　：docbaseに掲載済み
    '関連部品：---------------------------------------------------------------
    '       　：下記のように使用する。
    '　Select Case pChkDateYMDNum ("20171021", strMsg)
    '　Case eRetCode.failed
    '　Case Else
    '---------------------------------------------------------------------------
    Public Function pChkDateYMDNum(ByVal strDateNum As String, Optional ByRef rMsg As String = Nothing) As eRetCode

        ' Validates a yyyyMMdd digit string and reports ok or failed, with a Japanese reason in
        ' rMsg. Short forms of 3, 4 and 6 digits are padded the same way pInDateHosei2String pads
        ' them. The checks run in order: IsNumeric, equal byte and character counts, at least two
        ' bytes, then IsDate on the split year, month and day.
        pChkDateYMDNum = eRetCode.failed
        Dim strWork As String = "正常"

        If Not IsNumeric(strDateNum) Then
            pChkDateYMDNum = eRetCode.failed
            strWork = "数字以外が入力されています."
            GoTo out

        ElseIf LenB(strDateNum) <> Len(strDateNum) Then
            ' Full-width digits take two Shift_JIS bytes each, so LenB exceeds Len. LenB also
            ' trims, so input with leading or trailing spaces lands here too.
            pChkDateYMDNum = eRetCode.failed
            strWork = "全角数字が入力されています."
            GoTo out

        ElseIf LenB(strDateNum) < 2 Then
            pChkDateYMDNum = eRetCode.failed
            strWork = "日付文字列として桁数が足りない."
            GoTo out
        End If

        ' Three digits become year & "0" & input, four digits become year & input, and six digits
        ' become "20" & input, so each reaches eight digits. Five and seven digits are split as
        ' given.
        If Len(strDateNum) = 3 Then
            strDateNum = CStr(Year(Now)) & "0" & strDateNum
        End If
        If Len(strDateNum) = 4 Then
            strDateNum = CStr(Year(Now)) & strDateNum
        End If
        If Len(strDateNum) = 6 Then
            strDateNum = "20" & strDateNum
        End If

        Dim strYear As String = Nothing
        Dim strMonth As String = Nothing
        Dim strDate As String = Nothing
        Dim strWorkDate As String = Nothing

        strYear = Mid(strDateNum, 1, 4)
        strMonth = Mid(strDateNum, 5, 2)
        strDate = Mid(strDateNum, 7, 2)

        strWorkDate = strYear & "/" & strMonth & "/" & strDate
        If Not IsDate(strWorkDate) Then
            pChkDateYMDNum = eRetCode.failed
            strWork = "日付として正しくない."
            GoTo out

        End If

        pChkDateYMDNum = eRetCode.ok

out:
        ' rMsg is filled only when the caller passes a variable that is not Nothing, so to get the
        ' reason, pass a variable holding "". When the optional argument is omitted it stays
        ' Nothing.
        If Not IsNothing(rMsg) Then
            rMsg = strWork
        End If

    End Function

    ''' <summary>
    ''' 文字列のバイト数を「Shift-JIS」で取得する、VB6のLenB関数実装用
    ''' </summary>
    ''' <param name="objIn"></param>
    ''' <returns></returns>
    Public Function LenB(objIn As Object) As Integer

        ' Trims, then counts Shift_JIS bytes, so "aあ" gives 3. Blank input, Nothing and DBNull
        ' give 0.
        If IsNull(objIn) Then
            Return 0
        End If

        Dim strMoji As String = Trim(objIn)
        Return Encoding.GetEncoding("shift-jis").GetByteCount(strMoji)

    End Function

    '-- 文字列を日付に変換します.
    Public Function pIn2Date(ByVal varIn As Object, Optional ByVal strFormat As String = "yyyy/MM/dd") As String

        '-- IsNull処理
        If IsNull(varIn) Then '-- 変換できなければ ""を返す.
            ' Blank input gives "", text that IsDate rejects comes back as it was, and dates are
            ' formatted with strFormat.
            Return ("")

        Else

            If Not IsDate(varIn) Then

                Return (varIn)

            Else
                Return (Format(varIn, strFormat))

            End If
        End If

    End Function

    ''' <summary>
    ''' 時の判定をします.
    ''' </summary>
    ''' <param name="strHour">時の文字列が渡されます.</param>
    ''' <param name="bolLength0">引数の文字列が0で許可する場合はTRUE時指定します.</param>
    ''' <returns>時として正しい場合は eRetCode.ok が返ります<br>
    ''' 但し bolLength0 がTRUEで 引数文字列が0文字の場合は常に eRetCode.ok が返ります</returns>
    ''' <remarks></remarks>
    Public Function pChkHour(ByVal strHour As String, Optional bolLength0 As Boolean = False) As eRetCode

        ' And evaluates both sides, so strHour.Length runs even when bolLength0 is False, and a
        ' Nothing argument throws either way. Valid hours are 0 to 23, after pChkString2NumFromTo
        ' rounds the value.
        If bolLength0 And strHour.Length() = 0 Then
            Return eRetCode.ok
        End If

        Return pChkString2NumFromTo(strHour, 0, 23)

    End Function

    ''' <summary>
    ''' 分の判定をします.
    ''' </summary>
    ''' <param name="strMinute">分の文字列が渡されます.</param>
    ''' <param name="bolLength0">引数の文字列が0で許可する場合はTRUE時指定します.</param>
    ''' <returns>分として正しい場合は eRetCode.ok・但し bolLength0がTRUEで 引数文字列が0文字の場合は常に eRetCode.ok が返ります</returns>
    ''' <remarks></remarks>
    Public Function pChkMinuite(ByVal strMinute As String, Optional bolLength0 As Boolean = False) As eRetCode

        ' Same shape as pChkHour, with a range of 0 to 59.
        If bolLength0 And strMinute.Length() = 0 Then
            Return eRetCode.ok
        End If

        Return pChkString2NumFromTo(strMinute, 0, 59)

    End Function

    ''' <summary>
    ''' 文字列のIntとしてチェック
    ''' </summary>
    ''' <param name="strIn">IntとしてOKならeRetCode.ok</param>
    ''' <returns></returns>
    Public Function pChkString2NumFromTo(ByVal strIn As String, intFrom As Integer, intTo As Integer) As eRetCode

        pChkString2NumFromTo = eRetCode.ok
        ' Rounded half to even before the range check. "23.4" becomes 23 and passes pChkHour;
        ' "23.5" becomes 24 and fails. Numbers outside the Integer range fail the range check.
        Dim dblWork As Double = Math.Round(pIn2Number(strIn))

        ' The IsNumeric test decides whether the input is valid. The earlier conversion only
        ' supplies the value, since pIn2Number returns 0 instead of throwing. Both ends of the
        ' range are inclusive.
        If Not IsNumeric(strIn) Then
            pChkString2NumFromTo = eRetCode.failed
            Exit Function
        End If

        If dblWork > intTo Then
            pChkString2NumFromTo = eRetCode.failed
            Exit Function
        End If

        If dblWork < intFrom Then
            pChkString2NumFromTo = eRetCode.failed
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' 数字かどうか
    ''' </summary>
    ''' <param name="strIn">半角文字列が入る</param>
    ''' <returns>OKならTRUE</returns>
    Public Function pChkNumber(ByVal strIn As String) As Boolean

        ' Strips every comma, dot, minus and plus before testing, so signs and separators may
        ' appear anywhere, and "1-2.3" passes as "123". Text that is empty after stripping, such
        ' as "" or "--", returns True, and \d also lets full-width digits through.
        Dim bolRet As Boolean = True
        Dim r1 As New Regex("[^\d]")

        strIn = strIn.Replace(",", "")
        strIn = strIn.Replace(".", "")
        strIn = strIn.Replace("-", "")
        strIn = strIn.Replace("+", "")

        If strIn.Length() = 0 Then
            bolRet = True
            pChkNumber = bolRet
            Exit Function
        End If

        'Reg=対象文字列の数字以外を削除する
        Dim strReg As String = r1.Replace(strIn, "")

        If strReg = strIn Then
            bolRet = True
        Else
            bolRet = False
        End If
        Return (bolRet)

    End Function

    ''' <summary>
    ''' アルファベットかどうか.
    ''' </summary>
    ''' <param name="strIn">アルファベットかを確認するstring</param>
    ''' <returns>TRUEならアルファベットのみ</returns>
    Public Function pChkAlphabet(ByVal strIn As String) As Boolean

        Dim bolRet As Boolean = False
        Try
            ' IsMatch looks for at least one uppercase ASCII letter anywhere, so "a1B" is True and
            ' "abc" is False. A Nothing argument throws inside the Try and gives False.
            Dim reg As Regex = New Regex("[A-Z]")
            bolRet = (reg.IsMatch(strIn))
        Catch ex As Exception

        End Try
        Return (bolRet)

    End Function

    '-- 全角を半角に 単純化
    Public Function pConvAlphabetNumToNarrow(s As String) As String

        ' Each run of full-width digits, letters, colon, comma, hyphen or ideographic space is
        ' narrowed with StrConv through strReplacer. Other characters stay, so "Ａ１あ" becomes
        ' "A1あ".
        Dim reg As New Regex("[０-９Ａ-Ｚａ-ｚ：，－　]+")
        '半角文字に変換する
        Return reg.Replace(s, AddressOf strReplacer)

    End Function

    ''' <summary>
    ''' 半角変換をする.
    ''' </summary>
    ''' <param name="m">半角変換をする文字列が入る.</param>
    ''' <returns>半角に変換された文字列が返る.</returns>
    ''' <remarks>参考原文：
    ''' System.Text.RegularExpressions.Regex interface</remarks>
    Function strReplacer(ByVal m As System.Text.RegularExpressions.Match) As String

        '半角文字に変換して返す
        Return StrConv(m.Value, VbStrConv.Narrow)
    End Function

    Public Function pGetComputerName() As String

        Return System.Environment.MachineName

    End Function

    ''' <summary>
    ''' Splits a command argument of the form user/password@connection, so "u/p@c" gives "u", "p"
    ''' and "c".
    ''' </summary>
    Public Function pInCommand2UserPassConnA(ByVal strCmd As String, _
        ByRef rUser As String, ByRef rPass As String, ByRef rConn As String, ByRef rMsg As String) _
    As eRetCode

        ' The result starts as ok and stays ok on every path, format errors included. Those errors
        ' are reported only by a non-empty rMsg, and outputs filled before the error stay set.
        pInCommand2UserPassConnA = eRetCode.ok
        Dim aryWork(0) As String
        rUser = ""
        rPass = ""
        rConn = ""
        rMsg = ""

        If InStr(strCmd, "@") = 1 Then
            rMsg = "引数に接続文字列が未設定のようです.:" & strCmd
            Exit Function
        End If

        '@ で ４文字
        aryWork = Strings.Split(strCmd, "@")
        ' Exactly one @ is allowed; a UBound of 1 means two parts.
        If UBound(aryWork) <> 1 Then
            rMsg = "引数が所定の書式になっていません.@ が多い:" & strCmd
            Exit Function
        End If

        '@ 前後入れ替え
        rConn = aryWork(1)
        '-- 接続文字列を入れ替え
        If InStr(aryWork(0), "/") = 0 Then
            rMsg = "引数が所定の書式になっていません./ なし:" & strCmd
            Exit Function
        End If

        aryWork = Strings.Split(aryWork(0), "/")
        ' Exactly one slash is allowed in the part before @, so a password that contains a slash
        ' is rejected.
        If UBound(aryWork) <> 1 Then
            rMsg = "引数が所定の書式になっていません./ が多い:" & strCmd
            Exit Function
        End If

        rUser = aryWork(0)
        rPass = aryWork(1)

        ' Both console lines mask the password with ****. The first line does this by replacing
        ' "/" & rPass & "@" in the original text.
        Console.WriteLine(" 引数　　　　　." & Replace(strCmd, "/" & rPass & "@", "/****@"))
        Console.WriteLine(" 分析　　　　　." & rUser & "/****@" & rConn)
        Return eRetCode.ok

    End Function

    ''' <summary>
    ''' システムの起動時間を取得する
    ''' </summary>
    ''' <returns>起動してからの時数</returns>
    ''' <remarks></remarks>
    Public Function pGetSyetemUpTime() As String
        Dim report As String = ""
        Try
            '起動時間を取得するためのPerformanceCounterオブジェクト作成
            Dim dc As New PerformanceCounter("System", "System Up Time")
            ' The first NextValue of a new counter starts the sample and its value is discarded;
            ' the second call returns the uptime in seconds.
            dc.NextValue()
            'このPCの起動時間を取得する
            Dim ts As TimeSpan = TimeSpan.FromSeconds(CDbl((dc.NextValue().ToString())))
            dc.Dispose()
            '起動時間をreportに代入
            report = Format(ts.Days, "00") & "-" & Format(ts.Hours, "00") & ":" & Format(ts.Minutes, "00")
            ' Days, hours and minutes, two digits each: 93784 seconds gives "01-02:03". Failures
            ' return an empty string.
            '"00-12:21"に見立てている
        Catch ex As Exception
        End Try
        Return report
    End Function

    Public Function pGetSyetemUpMinutes() As Integer

        Dim intTotalMin As Integer = 0
        Dim intDay As Integer = 0
        Dim intHour As Integer = 0
        Dim intMinutes As Integer = 0

        pGetSyetemUpMinutes = 0
        Try
            'システムの起動時間を取得するためのPerformanceCounterオブジェクト作成
            Dim dc As New PerformanceCounter("System", "System Up Time")
            ' As in pGetSyetemUpTime, the first reading is discarded and the second gives the
            ' uptime in seconds.
            dc.NextValue()
            'システムの起動時間を取得する
            Dim ts As TimeSpan = TimeSpan.FromSeconds(CDbl((dc.NextValue().ToString())))
            dc.Dispose()

            intDay = ts.Days
            intHour = ts.Hours
            ' The hours and minutes are counted, and one full day or more returns 1440. 2 h 3 min
            ' gives 123; 1 day 2 h gives 1440.
            intTotalMin = ts.Minutes + intHour * 60
            If intDay >= 1 Then
                intTotalMin = 1440
            End If

        Catch ex As Exception
        End Try
        pGetSyetemUpMinutes = intTotalMin

    End Function

    Public Function pGetOSVersionEX(ByVal eReturn As eOsVerReturn) As String

        ' rNormal returns Environment.OSVersion.VersionString untouched. rShout uppercases it,
        ' shortens SERVICE PACK to Sp and keeps what follows the first NT, leading space included,
        ' so "MICROSOFT WINDOWS NT x.y" becomes " x.y". Without NT, InStr gives 0 and only the
        ' first character is dropped.
        pGetOSVersionEX = System.Environment.OSVersion.VersionString
        If eReturn = eOsVerReturn.rShout Then
            pGetOSVersionEX = Strings.UCase(pGetOSVersionEX)
            pGetOSVersionEX = Replace(pGetOSVersionEX, "SERVICE PACK", "Sp")
            '  Version  Microsoft Windows NT 5.1.2600 Service UpToPack 1
            pGetOSVersionEX = Mid(pGetOSVersionEX, InStr(pGetOSVersionEX, "NT") + 2)

        End If

    End Function

    Public Function pGetOSVersionEX() As String

        ' The VersionString assigned first is what comes back if WMI fails. Otherwise the Caption
        ' of the Win32_OperatingSystem instance is used with Microsoft removed, with Windows also
        ' removed for server editions, and then trimmed. "Microsoft Windows 11 Pro" gives "Windows
        ' 11 Pro".
        pGetOSVersionEX = System.Environment.OSVersion.VersionString
        Dim MC As ManagementClass
        Dim OSVersion As ManagementObjectCollection
        Dim value As ManagementObject

        Dim NameOS As String
        Dim NumberOS As String


        Try
            MC = New ManagementClass("Win32_OperatingSystem")
            OSVersion = MC.GetInstances

            NameOS = ""
            NumberOS = ""
            ' If several instances come back, the last one's values win.
            For Each value In OSVersion
                NameOS = value("Caption").ToString
                NumberOS = value("Version").ToString
            Next

            NameOS = NameOS.Replace("Microsoft", "")
            If NameOS.ToLower.IndexOf("server") > -1 Then
                NameOS = NameOS.Replace("Windows", "")
            End If

            pGetOSVersionEX = NameOS.Trim

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Adds strAdd to rArrange unless an equal string is already there, comparing case-sensitively.
    ''' {"a"} plus "b" gives {"a", "b"}, and {"a"} plus "a" stays as it was. rArrange must be an
    ''' array, possibly empty, because UBound of Nothing throws.
    ''' </summary>
    Public Sub pAddArrange2Moji(ByVal strAdd As String, ByRef rArrange() As String)

        Dim intCtr As Integer = 0
        Dim intMax As Integer = 0
        Dim bolhit As Boolean = False
        Dim bolinit As Boolean = False

        intMax = UBound(rArrange)
        bolhit = False
        bolinit = False
        If intMax = -1 Then
            bolinit = True

        Else

            For intCtr = 0 To UBound(rArrange)
                If intCtr = 0 Then
                    ' A blank first element is read as an array that has not been filled yet. The
                    ' array is cut to one element and strAdd is stored there, dropping any later
                    ' elements.
                    If IsNull(rArrange(intCtr)) Then
                        bolinit = True
                        bolhit = False
                        Exit For
                    End If
                End If
                If strAdd = rArrange(intCtr) Then
                    bolhit = True
                    Exit For
                End If
            Next intCtr
        End If
        If bolhit = False Then

            If bolinit Then
                intMax = 0
                ReDim rArrange(0)

            Else
                intMax = intMax + 1
                ReDim Preserve rArrange(intMax)

            End If

            rArrange(intMax) = strAdd
        End If

    End Sub

    '-- 配列にあるかどうか?
    '-- 配列である程度，形作られている文字列であればOK
    '-- 大文字小文字を区別しないTRUE
    '-- trueの時部分一致と判定する.
    Public Function pChkArray(ByVal strMoji As String, ByVal strArray() As String, _
        Optional ByVal bolUpper As Boolean = False, Optional ByVal bolFind As Boolean = False) As eRetCode

        ' Four modes. bolUpper uppercases both strMoji and each element, and bolFind asks whether
        ' an element appears inside strMoji rather than equals it. Under the default binary
        ' comparison, ("ABCD", {"bc"}, True, True) returns ok, while the same call without
        ' bolUpper fails. The first hit ends the scan.
        pChkArray = eRetCode.failed
        Dim intCtr As Integer = 0

        If bolUpper = True Then
            strMoji = UCase(strMoji)
            If bolFind Then
                For intCtr = 0 To strArray.Length - 1
                    ' In find mode an empty element matches any non-empty strMoji, because InStr
                    ' finds an empty string at position 1.
                    If InStr(strMoji, UCase(strArray(intCtr))) > 0 Then
                        pChkArray = eRetCode.ok
                        Exit For
                    End If
                Next
            Else
                For intCtr = 0 To strArray.Length - 1
                    If strMoji = UCase(strArray(intCtr)) Then
                        pChkArray = eRetCode.ok
                        Exit For
                    End If
                Next
            End If
        Else
            If bolFind Then
                For intCtr = 0 To strArray.Length - 1
                    If InStr(strMoji, strArray(intCtr)) > 0 Then
                        pChkArray = eRetCode.ok
                        Exit For
                    End If
                Next
            Else
                For intCtr = 0 To strArray.Length - 1
                    If strMoji = strArray(intCtr) Then
                        pChkArray = eRetCode.ok
                        Exit For
                    End If
                Next
            End If
        End If

    End Function

    '--二重起動チェック
    Public Function pAppPrevius() As eRetCode

        ' Returns ok when another process with the same name is running, with the caller itself
        ' included in the count. ok therefore means a second instance exists, and failed means
        ' this is the only one.
        Dim strApp As String = Process.GetCurrentProcess.ProcessName
        Dim prec() As System.Diagnostics.Process = Process.GetProcessesByName(strApp)
        If prec.Length > 1 Then
            Return eRetCode.ok
        End If
        Return eRetCode.failed

    End Function

    '-- アプリケーションを終了する.
    Public Sub pAppEnd()

        ' Ends the whole process at once with exit code 0; control does not return to the caller.
        System.Environment.Exit(0)

    End Sub

    '--二重起動チェック（プロセスのタイトル探しッ〜バージョン）
    Public Function pAppPreviusTitle(ByVal strAppTitle As String) As eRetCode

        ' Scans every process that has a main window for an exact title match. The calling process
        ' is included, so once its own window shows strAppTitle the result is ok.
        pAppPreviusTitle = eRetCode.failed
        Dim p As System.Diagnostics.Process
        For Each p In System.Diagnostics.Process.GetProcesses()
            If p.MainWindowTitle.Length <> 0 Then
                '２重起動してたらTrue
                If p.MainWindowTitle = strAppTitle Then
                    Return eRetCode.ok
                End If
            End If
        Next

    End Function

    '-- 数値丸め
    Public Function pRound(ByVal dblNum As Double, ByVal iDigits As Integer) As Double

        ' Rounds half away from zero at iDigits decimals: with 0 digits, 2.5 becomes 3 and -2.5
        ' becomes -3, and with 1 digit, 1.25 becomes 1.3. A negative iDigits returns the number
        ' unchanged.
        pRound = dblNum
        If iDigits < 0 Then
            Exit Function
        End If

        '-- 10^digitsとして底数を求める
        Dim bDigit As Double = System.Math.Pow(10, iDigits)

        If dblNum > 0 Then
            pRound = System.Math.Floor(dblNum * bDigit + 0.5) / bDigit

        Else
            pRound = System.Math.Ceiling(dblNum * bDigit - 0.5) / bDigit
        End If

    End Function

    '-- 数値繰上
    Public Function pRoundUp(ByVal dblNum As Double) As Double

        ' Ceiling rounds toward positive infinity, so -1.5 gives -1.
        Try
            pRoundUp = System.Math.Ceiling(dblNum)
        Catch ex As Exception
            Return dblNum
        End Try

    End Function

    '-- 数値繰下切捨て
    Public Function pRoundCut(ByVal dblNum As Double, Optional bolModeTruncate As Boolean = True) As Double
        ' By default the value is truncated toward zero, so -1.5 gives -1. With bolModeTruncate
        ' False, Floor is used instead and gives -2.
        If Not bolModeTruncate Then
            Try
                pRoundCut = System.Math.Floor(dblNum)
            Catch ex As Exception
                Return dblNum
            End Try
        Else
            Try
                pRoundCut = System.Math.Truncate(dblNum)
            Catch ex As Exception
                Return dblNum
            End Try
        End If

    End Function

    '-- ユーザー名取得
    Public Function pGetUserName() As String

        pGetUserName = ""
        Try
            pGetUserName = Environment.UserName
        Catch ex As Exception

        End Try

    End Function

    '-- フルネームの取得
    Public Function pGetUserNameFullJP(ByVal strDomainName As String) As String

        pGetUserNameFullJP = ""

        Try
            Dim userName As String = "WinNT://" + strDomainName + "/" + _
                pGetUserName()
            Dim user As New System.DirectoryServices.DirectoryEntry(userName)
            pGetUserNameFullJP = user.Properties("FullName").Value.ToString()
        Catch ex As Exception
        End Try

    End Function

    Public Function pGetCodeNameToCode(ByVal strIn As String, _
        Optional ByVal strSeparator As String = vbTab) As String

        ' Splits code and name on strSeparator, which is a tab by default. With exactly two parts
        ' the trimmed first part is returned, so "01" & vbTab & "X" gives "01". Any other number
        ' of parts returns the input.
        pGetCodeNameToCode = strIn
        Dim strTarget() As String = Nothing
        strTarget = Strings.Split(strIn, strSeparator)
        If strTarget.Length = 2 Then
            pGetCodeNameToCode = strTarget(0).Trim()
        End If

    End Function

    Public Function pGetCodeNameToName(ByVal strIn As String, _
        Optional ByVal strSeparator As String = vbTab) As String

        ' Uses the same split as pGetCodeNameToCode and returns the trimmed second part when there
        ' are exactly two parts.
        pGetCodeNameToName = strIn
        Dim strTarget() As String = Nothing
        strTarget = Strings.Split(strIn, strSeparator)
        If strTarget.Length = 2 Then
            pGetCodeNameToName = strTarget(1).Trim()
        End If

    End Function

    Public Function pLenByte(ByVal MojiStr As String) As Long

        ' Returns the byte count in Encoding.Default, which on .NET Framework is the system ANSI
        ' code page. An empty string gives UBound -1, so the count is 0.
        pLenByte = 0
        Try

            Dim MojiArray As Byte() = _
              System.Text.Encoding.Default.GetBytes(MojiStr)

            pLenByte = UBound(MojiArray) + 1

        Catch ex As Exception
            ' GetBytes throws on Nothing; LenB then treats Nothing as null and returns 0.
            pLenByte = LenB(MojiStr)
        End Try


    End Function

    Public Sub pMojiAdd(ByRef strMoto As String, ByVal strAdd As String, _
        Optional ByVal bolCRLF As Boolean = False)

        ' The blank test trims, but the untrimmed strAdd is appended, and a whitespace-only strAdd
        ' is skipped. With bolCRLF, a line break is added even when strMoto is empty.
        If pIn2String(strAdd) = "" Then
            Exit Sub
        End If

        If bolCRLF Then
            strMoto = strMoto & vbCrLf & strAdd
        Else
            strMoto = strMoto & strAdd

        End If
    End Sub

    '-- char(0)より前を返す.
    Public Function pTrimChr0(ByVal inWord As String) As String

        ' Cuts the string at the first NUL character, as needed for fixed-size buffers filled by
        ' native calls, so "ab" & vbNullChar & "cd" gives "ab".
        Dim i As Integer = 0
        i = InStr(inWord, vbNullChar)

        If i > 0 Then
            pTrimChr0 = Left(inWord, i - 1)

        Else
            pTrimChr0 = inWord

        End If

    End Function

    ''' <summary>
    ''' 文字列の中にある特定の文字列数を数えます
    ''' </summary>
    ''' <param name="strAll"></param>
    ''' <param name="strChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pGetCharCount(ByVal strAll As String, ByVal strChar As Char) As Integer

        pGetCharCount = 0
        Try
            ' Counts by the length difference after removing every copy of the character, so
            ' "a/b/c" gives 2. Unlike pCountChar, a Nothing string throws inside the Try and gives
            ' 0.
            pGetCharCount = strAll.Length - strAll.Replace(strChar.ToString(), "").Length

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' ドメインを返却する
    ''' </summary>
    ''' <returns>ドメインの文字列を返却する</returns>
    ''' <remarks></remarks>
    Public Function pGetDomainName() As String

        pGetDomainName = ""
        Try
            ' For a local account, this value is the computer name.
            pGetDomainName = Environment.UserDomainName
        Catch ex As Exception

        End Try

    End Function

    '-- 特定ドメインでかつユーザーチェックがある時
    Public Function pNGDomainTOA(Optional ByVal bolUserCheck As Boolean = False) As Boolean

        ' Returns True only when the current domain, compared in lower case, is one of the two
        ' names below. With bolUserCheck, the lower-cased user name must also be in the fixed
        ' list; without it, any user in those domains passes.
        pNGDomainTOA = False
        Dim strDomain As String = pGetDomainName()
        Dim strUser As String = pGetUserName.ToLower

        Dim bolOK As Boolean = False

        If Not bolUserCheck Then

        Else
            If strUser = "user-a" Then
                bolOK = True

            ElseIf strUser = "user-b" Then
                bolOK = True

            ElseIf strUser = "exampledom" Then
                bolOK = True

            End If
        End If
        If strDomain.ToLower = "exampledom" Then
            If Not bolUserCheck Then
                pNGDomainTOA = True

            Else
                If bolOK Then
                    pNGDomainTOA = True

                Else
                    pNGDomainTOA = False

                End If
            End If

        ElseIf strDomain.ToLower = "exampledom.example" Then
            If Not bolUserCheck Then
                pNGDomainTOA = True
            Else
                If bolOK Then
                    pNGDomainTOA = True

                Else
                    pNGDomainTOA = False

                End If
            End If
        Else
            pNGDomainTOA = False

        End If

    End Function

    Public Sub pOSShoutDownBat()

        ' Writes a one-line batch file named runshutdown.bat into the folder from pGetPath2Temp,
        ' overwriting any earlier copy, and runs it without a shell or a window. Errors are shown
        ' in a message box instead of being thrown.
        Dim strEnvName As String = pGetPath2Temp()
        Dim strName As String = "runshutdown.bat"
        Dim strError As String = ""

        Dim psi As New System.Diagnostics.ProcessStartInfo()
        Try
            strName = pAdd_PathFile(strEnvName, strName)
            Dim sw As New System.IO.StreamWriter(strName, False, _
            System.Text.Encoding.GetEncoding("Shift-JIS"))
            ' Asks Windows to shut down after 10 seconds. The batch file stays in the folder
            ' afterwards.
            sw.WriteLine("shutdown -s -t 10")
            sw.Close()

            psi.FileName = strName
            psi.CreateNoWindow = True
            psi.UseShellExecute = False
            Process.Start(psi)

        Catch ex As Exception
            strError = "pOSShoutDownBat.でエラーがありました." & vbCrLf & _
            ex.Message & vbCrLf & _
            "のエラーがありました."

            MsgBox(strError, MsgBoxStyle.Critical, "確認")
        End Try

    End Sub
    Public Sub pOSRebootBat()

        Dim strEnvName As String = pGetPath2Temp()
        ' Uses the same file name as pOSShoutDownBat, so each method overwrites the other's file;
        ' the command written below restarts instead of shutting down.
        Dim strName As String = "runshutdown.bat"
        Dim strError As String = ""

        Dim psi As New System.Diagnostics.ProcessStartInfo()
        Try
            strName = pAdd_PathFile(strEnvName, strName)
            Dim sw As New System.IO.StreamWriter(strName, False, _
            System.Text.Encoding.GetEncoding("Shift-JIS"))
            sw.WriteLine("shutdown -r -t 10")
            sw.Close()

            psi.FileName = strName
            psi.CreateNoWindow = True
            psi.UseShellExecute = False
            Process.Start(psi)

        Catch ex As Exception
            strError = "pOSRebootBat.でエラーがありました." & vbCrLf & _
            ex.Message & vbCrLf & _
            "のエラーがありました."

            MsgBox(strError, MsgBoxStyle.Critical, "確認")

        End Try

    End Sub

    Public Sub pOSShoutDownWMI()

        ' Asks WMI in the local root\CIMV2 namespace to call Win32Shutdown on each
        ' operating-system instance, with the flags set below. Impersonation and EnablePrivileges
        ' let WMI enable the shutdown privilege itself, so pAdjustToken is not called here.
        ' Nothing is caught, so connection and call failures reach the caller, and the return
        ' value of the method call is not read.
        Dim Conect As New ConnectionOptions()
        Conect.Impersonation = ImpersonationLevel.Impersonate
        Conect.EnablePrivileges = True
        Dim Scope As New ManagementScope("\ROOT\CIMV2", Conect)
        Scope.Connect()
        Dim Que As New ObjectQuery("select * from Win32_OperatingSystem")
        Dim Mosea As New ManagementObjectSearcher(Scope, Que)
        Dim Data As ManagementObject
        For Each Data In Mosea.Get
            Dim Proc As ManagementBaseObject
            Proc = Data.GetMethodParameters("Win32Shutdown")
            Proc("Flags") = 1
            Proc("Reserved") = 0
            Dim PCrestart As ManagementBaseObject
            PCrestart = Data.InvokeMethod("Win32Shutdown", Proc, Nothing)
            Data.Dispose()
        Next
        Mosea.Dispose()

    End Sub

    ''' <summary>
    ''' Enables the shutdown privilege and then requests a normal reboot without force flags.
    ''' Exceptions are swallowed, and the result of ExitWindowsEx is not read.
    ''' </summary>
    Public Sub pOSReboot()
        Try
            pAdjustToken()
            ExitWindowsEx(ExitWindows.EWX_REBOOT, 0)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub pOpenTextFile(ByVal strFile As String)

        Dim strError As String = ""
        Try
            ' On .NET Framework, Process.Start with only a file name hands the file to the shell,
            ' so the program associated with its extension opens it. The returned process object
            ' is not used.
            Dim pObj As System.Diagnostics.Process = System.Diagnostics.Process.Start(strFile)

        Catch ex As Exception
            strError = "テキストファイルを開けませんでした." & vbCrLf & _
            ex.Message & vbCrLf & _
            "のエラーがありました."

            MsgBox(strError, MsgBoxStyle.Critical, "確認")

        End Try

    End Sub

    '-- 改行しながら加算する.
    Public Sub pAddTextCRLF(ByRef strBaseText As String, ByVal strAddText As String)

        ' Joins the two texts with CRLF. An empty base takes strAddText as it is, and an empty
        ' addition changes nothing. Nothing in either argument throws.
        If strAddText.Length = 0 Then
            Exit Sub
        End If

        If strBaseText.Length = 0 Then
            '-- 長さが書いてない場合

            strBaseText = strAddText
            Exit Sub

        End If
        strBaseText = strBaseText & vbCrLf & strAddText

    End Sub

    ''' <summary>
    ''' 文字列の中にnullが入っている場合無効にする<br/>
    ''' byte[]を初期化できてないっぽい時にそのまま戻す
    ''' </summary>
    ''' <param name="inByte"></param>
    ''' <returns></returns>
    Public Function pASCtoStr(ByVal inByte As Byte()) As String

        ' Drops every zero byte, not only trailing ones, and turns each other byte into a
        ' character with Chr, so bytes 65, 0, 66 give "AB". Bytes above 127 are mapped through the
        ' current ANSI code page.
        Dim temp As String = ""
        For Each c As Byte In inByte
            If c <> 0 Then
                temp = temp & Chr(c)
            End If
        Next
        pASCtoStr = temp

    End Function

    '-- バイトをインターにする.
    Public Function pBytetoInt(ByVal inVal As Byte(), _
        ByVal InOfs As Integer) As Single

        ' Reads two Int32 values in machine byte order, at InOfs and InOfs + 4, and returns their
        ' quotient as a Single, so 10 and 4 give 2.5. A zero denominator returns 0. The array
        ' needs eight bytes starting at InOfs.
        Dim sngNumerator As Single = System.BitConverter.ToInt32(inVal, InOfs)
        Dim sngDenominator As Single = System.BitConverter.ToInt32(inVal, InOfs + 4)
        If sngDenominator = 0 Then
            Return 0
        End If

        Return sngNumerator / sngDenominator

    End Function

    ''' <summary>
    ''' 実行して終わりを待つ. 待っている間,待機時間をとらない.
    ''' WindowsXP&Framework 1.0以降で動作する.
    ''' WindowsOSの場合,Uninst終了後，確認ダイアログが出るのでWindowsVistaの動作は,
    ''' アクティブになるまで待機する.
    ''' </summary>
    ''' <param name="strFileExe">実行するファイル名を指定する.</param>
    ''' <param name="strCommand">実行時，引数を渡すことができる.</param>
    ''' <param name="rExitCode">実行された側の戻り値が入る.</param>
    ''' <param name="infXyWh">実行される方のウィンドウを表示する座標を渡す.<br>
    ''' infXYWhを省略する場合は、Nothingまたは,引数に設定せず省略できる.</br></param>
    ''' <param name="lngWaitTime">待機する秒数を渡すことが出来る.<br>
    ''' 0を設定した場合は、キャンセルや処理完了までとまり続ける.</br></param>
    ''' <returns>関数は,成功したらeRetCode.okが返る.</returns>
    Public Function pProcessWait(ByVal strFileExe As String, _
        Optional ByVal strCommand As String = "", _
        Optional ByRef rExitCode As Integer = -1, _
        Optional ByVal infXyWh As pinfExecutePos = Nothing, _
        Optional ByVal lngWaitTime As Long = 0) As eRetCode


        ' Starts a program, can place its window, and waits for the program to end, then returns
        ' ok with its exit code in rExitCode. A missing file shows a message box and returns
        ' failed. Other errors return failed with rExitCode -1 and show no message.
        pProcessWait = eRetCode.failed
        Dim strError As String = ""
        Dim aObj As Process = Nothing

        ' File.Exists does not search PATH, so strFileExe must be a full path or a path relative
        ' to the current directory.
        If Not IO.File.Exists(strFileExe) Then

            strError = "指定のファイルが存在しません"
            MsgBox(strError, MsgBoxStyle.Critical, "確認")

            Return eRetCode.failed
        End If

        Try
            If strCommand.Length = 0 Then
                aObj = System.Diagnostics.Process.Start(strFileExe)

            Else
                aObj = System.Diagnostics.Process.Start(strFileExe, strCommand)

            End If

            '-- ウィンドウを表示.
            If Not IsNothing(infXyWh) Then
                ' IsNothing is never True for a structure value, so bolSet alone decides whether
                ' the window is moved.
                If infXyWh.bolSet Then
                    ' Waits until the new program's message loop is ready, then sleeps 100 ms
                    ' before MainWindowHandle is read. For a program without a graphical
                    ' interface, WaitForInputIdle throws, and the method returns failed.
                    aObj.WaitForInputIdle()
                    System.Threading.Thread.Sleep(100)
                    ' MoveWindow takes left, top, width and height in that order, followed by a
                    ' nonzero repaint flag.
                    MoveWindow(aObj.MainWindowHandle, _
                        infXyWh.x, infXyWh.y, infXyWh.w, infXyWh.h, 1)
                End If
            End If

            If lngWaitTime = 0 Then
                aObj.WaitForExit()

            Else
                ' lngWaitTime is given in seconds and converted to milliseconds here; 0 means the
                ' wait has no limit.
                lngWaitTime = lngWaitTime * 1000
                aObj.WaitForExit(lngWaitTime)

            End If

            ' If the timed wait ended while the program was still running, reading ExitCode
            ' throws. The result is then failed with rExitCode -1, and the program keeps running.
            rExitCode = aObj.ExitCode
            aObj.Dispose()
            pProcessWait = eRetCode.ok

        Catch ex As Exception
            rExitCode = -1
            pProcessWait = eRetCode.failed

        End Try

    End Function

    ''' <summary>
    ''' コマンドプロンプトの内容を返す.
    ''' </summary>
    ''' <param name="strcmd">"dir c:\"などを入れる</param>
    ''' <returns>"C:\ディレクトリのドライブはボリューム ラベルを持ちません。" ～ <br/>
    ''' 空き容量が返されます.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function pRuncmd(ByVal strcmd As String) As String

        ' Runs strcmd through cmd.exe /c, found through the ComSpec variable, and returns what it
        ' wrote to standard output. Standard error is not captured, and any failure returns "".
        pRuncmd = ""
        'Processオブジェクトを作成
        Dim p As New Process()
        Try


            'ComSpec(cmd.exe)のパスを取得
            p.StartInfo.FileName = _
                Environment.GetEnvironmentVariable("ComSpec")
            '出力を読み取れるようにする
            p.StartInfo.UseShellExecute = False
            ' Standard output is read to the end before WaitForExit, because waiting first could
            ' block once the pipe buffer fills.
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.RedirectStandardInput = False
            'ウィンドウを表示しないようにする
            p.StartInfo.CreateNoWindow = True
            'コマンドラインを指定（"/c"は実行後閉じるために必要）
            p.StartInfo.Arguments = "/c " + strcmd

            'ComSpec(cmd.exe)を起動
            p.Start()
            '出力を読み取る
            pRuncmd = p.StandardOutput.ReadToEnd()

            '終了まで待機する
            p.WaitForExit()
            p.Close()

        Catch ex As Exception
        End Try


    End Function

    ''' <summary>
    ''' 文字列の中身を走査して，UnicodeとUnicode以外のみで書かれた文字列、
    '''  Shift_JIS, ISO-2022-JP, EUC-JP のいずれかを判断します()
    ''' </summary>
    ''' <param name="strCheck">Unicodeと分かった場合に
    ''' Shift_JIS, ISO-2022-JP, EUC-JP が返されます().<br>
    ''' ASCIIの字しか無かった場合は、nothing が返ります.</br></param>
    ''' <returns></returns>
    ''' <remarks>参考コード：「.NET 2.0＋VB2005で SQLServer アクセス」P129</remarks>
    Public Function pGetCode(ByVal strCheck As String) As System.Text.Encoding

        '文字コードを判定する
        '.NET Frameworkの内部コードであるUnicode(UTF-16)から
        '変換する
        Dim bytes As Byte() = Nothing
        ' Each character is taken as one byte (ISO-8859-1), so the string holds the bytes as read
        ' from a file, and a 0x00 byte shows UTF-16.
        bytes = System.Text.Encoding.GetEncoding(28591).GetBytes(strCheck)

        Dim len As Integer = bytes.Length

        'Unicodeである時,0x0000から0x0006までのうちのどれかと、
        '0x007Fと0x00FFの時、unicodeの可能性が高い
        Dim c As Byte
        Dim c1 As Byte
        Dim c2 As Byte
        Dim c3 As Byte

        Dim ret = False
        Dim i As Integer
        Dim bin As Boolean

        ' UTF-16 text read byte by byte has a 0x00 high byte beside each character below U+0100.
        ' As soon as a 0x00 byte is followed by a byte at or below 0x7F, UTF-16 is returned.
        For i = 0 To len - 1
            c = bytes(i)
            If (c >= &H0 AndAlso c <= &H6) OrElse c = &H7F OrElse c = &HFF Then

                ret = True
                '  制御文字とUnicodeのみで構成されているか調べる
                'その為の処理として通る事により、unicodeと判断できる。
            End If

            'Unicodeの場合、他のコードと違ってバイト配列で表現する
            '時、ASCII範囲の文字であってもバイト配列の要素の間に、
            '必ず「0x00」がはさまる。
            '他の場合は、「0x00」は一切出てこない。
            'なので「0x00」があればユニコードだと分かる
            If c = &H0 AndAlso i < len - 1 AndAlso Not (bytes(i + 1) > &H7F) Then
                'unicode決定
                Return System.Text.Encoding.Unicode

            End If
        Next

        ' A control-range byte with no qualifying byte after it ends the check with Nothing.
        If ret Then
            Return Nothing

        End If

        '-- 制御文字とUnicodeのバイナリチェック/シフトJISとEUCのASCII判定
        'Shift_JIS, EUC-JP, ISO-2022-JP, UTF-8 のいずれかを判定する. 

        'エスケープシーケンスの存在で、JISかどうかを調べる
        'エスケープシーケンスの調査が終わった時点で、NG(JISの危険性がある)ならば、
        '全体をJISでエンコードする
        bin = True

        ' Plain ASCII means no byte at or above 0x80 and no escape byte. Text like that returns
        ' Encoding.ASCII before any scoring.
        For i = 0 To len - 1 Step 1
            c = bytes(i)
            If (c = &H1B) OrElse (Not (c < &H80)) Then
                'NG
                bin = False
                Exit For

            End If
        Next

        If bin Then
            'ASCII
            Return System.Text.Encoding.ASCII

        End If

        'JISのエスケープシーケンスのチェック
        For i = 0 To len - 3 Step 1
            ' Any of the escape sequences tested here returns the JIS encoding, code page 50220,
            ' before the scoring below runs.
            c = bytes(i)
            c1 = bytes(i + 1)
            c2 = bytes(i + 2)
            If c = &H1B Then
                If (c1 = &H24) AndAlso (c2 = &H40) Then
                    Return System.Text.Encoding.GetEncoding(50220)

                ElseIf (c1 = &H24) AndAlso (c2 = &H42) Then
                    Return System.Text.Encoding.GetEncoding(50220)

                ElseIf (c1 = &H28) AndAlso ((c2 = &H42) OrElse (c2 = &H4A)) Then
                    Return System.Text.Encoding.GetEncoding(50220)

                ElseIf (c1 = &H28) AndAlso (c2 = &H49) Then
                    Return System.Text.Encoding.GetEncoding(50220)

                ElseIf (i < len - 3) Then
                    c3 = bytes(i + 3)
                    If (c1 = &H24) AndAlso (c2 = &H28) AndAlso (c3 = &H44) Then
                        Return System.Text.Encoding.GetEncoding(50220)

                    ElseIf ((i < len - 5) AndAlso (c1 = &H26) AndAlso (c2 = &H40) AndAlso (c3 = &H1B) AndAlso (bytes(i + 4) = &H24) AndAlso (bytes(i + 5) = &H42)) Then
                        Return System.Text.Encoding.GetEncoding(50220)

                    End If
                End If
            End If
        Next

        'JIS以外だと仮定し、それぞれの文字コードの可能性を数える
        Dim intSjis As Integer = 0 'SHIFT_JIS静定
        Dim intEuc As Integer = 0  'EUC-JP完成
        Dim intUtf8 As Integer = 0 'UTF-8完成

        'Shift_JISの調査
        For i = 0 To len - 2 Step 1
            ' Each byte pair in the Shift_JIS lead and trail ranges adds 2 and skips the trail
            ' byte, so no pair is counted twice.
            c = bytes(i)
            c1 = bytes(i + 1)
            If ((c >= &H81 AndAlso c <= &H9F) OrElse (c >= &HE0 AndAlso c <= &HFC)) AndAlso ((c1 >= &H40 AndAlso c1 <= &H7E) OrElse (c1 >= &H80 AndAlso c1 <= &HFC)) Then
                intSjis = intSjis + 2
                i = i + 1

            End If
        Next

        For i = 0 To len - 2 Step 1
            ' EUC-JP scoring counts two-byte pairs in the high range, 0x8E pairs and three-byte
            ' 0x8F sequences, and each match adds its byte length.
            c = bytes(i)
            c1 = bytes(i + 1)
            If ((c >= &HA1 AndAlso c <= &HFE) AndAlso (c1 >= &HA1 AndAlso c1 <= &HFE)) OrElse (c = &H8E AndAlso (c1 >= &HA1 AndAlso c1 <= &HDF)) Then
                ' 半角カタカナ（2バイト）

                intEuc = intEuc + 2
                i = i + 1

            ElseIf (i < len - 2) Then
                c2 = bytes(i + 2)
                If c = &H8F AndAlso (c1 >= &HA1 AndAlso c1 <= &HFE) AndAlso (c2 >= &HA1 AndAlso c2 <= &HFE) Then
                    '3バイト

                    intEuc = intEuc + 3
                    i = i + 2

                End If
            End If
        Next

        'UTF-8の調査
        For i = 0 To len - 2 Step 1
            ' UTF-8 scoring counts two-byte and three-byte sequences by their lead and
            ' continuation ranges. For the bytes E3 81 82, Shift_JIS scores 2, EUC-JP scores 0 and
            ' UTF-8 scores 3, so UTF-8 is returned.
            c = bytes(i)
            c1 = bytes(i + 1)
            If (c >= &HC0 AndAlso c <= &HDF) AndAlso (c1 >= &H80 AndAlso c1 <= &HBF) Then
                '2バイト

                intUtf8 = intUtf8 + 2
                i = i + 1

            ElseIf (i < len - 2) Then
                c2 = bytes(i + 2)
                If (c >= &HE0 AndAlso c <= &HEF) AndAlso (c1 >= &H80 AndAlso c1 <= &HBF) AndAlso (c2 >= &H80 AndAlso c2 <= &HBF) Then
                    '3バイト

                    intUtf8 = intUtf8 + 3
                    i = i + 2

                End If
            End If
        Next

        ' Debug.WriteLine is compiled only into debug builds, so release builds skip this trace.
        System.Diagnostics.Debug.WriteLine(String.Format("sjis = {0}, euc = {1}, utf8 = {2}", intSjis, intEuc, intUtf8))

        'シフトJIS,EUC-JP,UTFの中で、一番多いものを返す.
        If intEuc > intSjis AndAlso intEuc > intUtf8 Then
            'EUC-JP
            Return System.Text.Encoding.GetEncoding(51932)

        ElseIf intSjis > intEuc AndAlso intSjis > intUtf8 Then
            'Shift-JIS
            Return System.Text.Encoding.GetEncoding(932)

        ElseIf intUtf8 > intEuc AndAlso intUtf8 > intSjis Then
            'UTF-8
            Return System.Text.Encoding.UTF8

        End If

        ' A tie for the highest score, including all three scores at zero, returns Nothing.
        Return Nothing

    End Function

    Public Function pURLFull2UrlPath(ByVal strURL As String) As String

        pURLFull2UrlPath = strURL
        Dim strDomain As String = ""

        'ex)http://www.google.co.jp/search?q=hoge&amp;num=30&amp;lr=lang_ja
        'ドメイン部分を得る
        ' The "/" added at the end stands in for a missing one after the host: "http://host" is all domain.
        strDomain = Strings.Mid(strURL, 1, InStr(InStr(strURL, "//") + 2, strURL & "/", "/") - 1)

        Dim intCountstr As Integer = 0
        Dim intStart As Integer = 0
        Dim intLen As Integer = 0
        Dim intTarget As Integer = 0
        Dim intLast As Integer = 0

        ' The search for path slashes starts just past the host part, so the two slashes after the
        ' scheme are not counted.
        intLen = Len(strDomain) + 1
        intLast = -1

        'ドメインの文字列の長さ
        intStart = InStr(intLen, strURL, "/")

        intCountstr = 0

        Do While intStart <> 0

            intCountstr = intCountstr + 1
            intLast = intStart
            intLen = intStart + 1
            If intLen > Len(strURL) Then
                Exit Do
            End If

            intStart = InStr(intLen, strURL, "/")

        Loop
        If Not 0 = intCountstr Then
            '最後の"/"から後ろをカットしてDirectoryに"/"をつける
            pURLFull2UrlPath = Strings.Mid(strURL, 1, intLast - 1)
            If Strings.Right(pURLFull2UrlPath, Len(pURLFull2UrlPath)) <> "/" Then
                pURLFull2UrlPath = pURLFull2UrlPath & "/"
            End If
        End If

    End Function
    ''' <summary>
    '''  文字列をBase64
    ''' </summary>
    ''' <param name="strIn">string</param>
    ''' <param name="strEnc">エンコードUTF-8</param>
    ''' <returns>Base64String</returns>
    Public Function pBase64Encord(ByVal strIn As String, Optional ByVal strEnc As String = "UTF-8") As String
        ' Encodes the text's bytes in strEnc, which is UTF-8 by default, so "ab" gives "YWI=". A
        ' Nothing input fails inside the Try and is returned as it is.
        pBase64Encord = ""
        Dim enc As Encoding
        ' GetEncoding runs outside the Try in both Base64 helpers, so an unknown encoding name
        ' throws to the caller.
        enc = Encoding.GetEncoding(strEnc)
        Try
            Return Convert.ToBase64String(enc.GetBytes(strIn))
        Catch ex As Exception
            Return (strIn)
        End Try

    End Function
    ''' <summary>
    '''  Base64を文字列
    ''' </summary>
    ''' <param name="strIn">Base64</param>
    ''' <param name="strEnc">エンコード</param>
    ''' <returns>Base64からstringに返す</returns>
    Public Function pBase64Decord(ByVal strIn As String, Optional ByVal strEnc As String = "UTF-8") As String
        pBase64Decord = ""
        Dim enc As Encoding
        enc = Encoding.GetEncoding(strEnc)
        Try
            ' Input that is not valid Base64 comes back unchanged instead of raising an error.
            Return enc.GetString(Convert.FromBase64String(strIn))
        Catch ex As Exception
            Return (strIn)
        End Try

    End Function
    ''' <summary>
    ''' 改行を半角スペースにする（）
    ''' <example>strIn = pReplaseCRLFtoSpace(strIn)</example>
    ''' </summary>
    ''' <param name="strIn">string</param>
    ''' <returns>改行を半角スペースに置き換えられたstring</returns>
    ''' <remarks>
    '''  UpLoaderの中に本文を登録するときに、改行を削除する
    ''' </remarks>
    Public Function pReplaseCRLFtoSpace(ByVal strIn As String) As String
        pReplaseCRLFtoSpace = strIn
        Dim strSpace As String = " " '半角スペース
        Dim pattern As String = "\s+"
        Try
            ' CR and LF are replaced separately, so a CRLF pair has already become two spaces by
            ' the time the vbCrLf replace runs.
            strIn = strIn.Replace(vbCr, strSpace)
            strIn = strIn.Replace(vbLf, strSpace)
            strIn = strIn.Replace(vbCrLf, strSpace)
            ' \s+ then folds every whitespace run, tabs included, into one space, so "a" & vbCrLf
            ' & "b" gives "a b". Leading and trailing whitespace become a single space rather than
            ' being removed.
            pReplaseCRLFtoSpace = Regex.Replace(strIn, pattern, strSpace)
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' COMオブジェクトの参照カウントを減らす
    ''' </summary>
    ''' <param name="objCom">解放するオブジェクト</param>
    ''' <remarks></remarks>
    Public Sub pReleaseComObject(ByRef objCom As Object)
        Try
            ' ReleaseComObject lowers the count on the runtime wrapper by one. A non-COM object
            ' makes it throw, and that exception is ignored. The caller's reference is cleared in
            ' every case.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objCom)
        Catch
        Finally
            objCom = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Replaces at most intCount occurrences, starting from the left and resuming after each match,
    ''' so matches never overlap. ("aaaa", "a", "b", 2) gives "bbaa". A negative intCount never
    ''' equals the running count, so every occurrence is replaced. A zero count, an empty input or
    ''' an empty search text returns the input unchanged.
    ''' </summary>
    Public Function pStringReplace(ByVal strInput As String, _
                                  ByVal strOldValue As String, _
                                  ByVal strNewValue As String, _
                                  ByVal intCount As Integer, _
                                  ByVal objCompInfo As System.Globalization.CompareInfo, _
                                  ByVal objCompOptions As System.Globalization.CompareOptions) As String

        Dim intPally As Integer                     '入力文字列のバイト数
        Dim intPattern As Integer                   '検索文字列のバイト数
        Dim strBuilder As System.Text.StringBuilder '二進数のバイナリ
        Dim intSearchedIndex As Integer             '検索処理実行済みの位置
        Dim intFoundIndex As Integer                '検索した文字列が始めて見つかった位置(-1で無し)
        Dim intReplaced As Integer                  '置き換えた回数

        '引数の検査
        If String.IsNullOrEmpty(strInput) = True Then Return strInput
        If String.IsNullOrEmpty(strOldValue) = True Then Return strInput
        If intCount = 0 Then Return strInput

        '比較オプションの検査
        If objCompInfo Is Nothing Then
            ' Without a CompareInfo, the comparison falls back to ordinal and the supplied options
            ' are discarded.
            objCompInfo = CultureInfo.InvariantCulture.CompareInfo
            objCompOptions = CompareOptions.Ordinal
        End If

        '各種バイト数を取得
        intPally = strInput.Length
        intPattern = strOldValue.Length

        '戻り値格納用文字列を初期化
        strBuilder = New System.Text.StringBuilder(intPally)

        '文字置換処理
        intSearchedIndex = 0
        intFoundIndex = -1
        intReplaced = 0
        Do
            '文字列の対象文字列を初見だけ検索
            intFoundIndex = objCompInfo.IndexOf(strInput, strOldValue, _
                                                intSearchedIndex, objCompOptions)

            '対象文字列が見つからなかった場合
            '検索済み文字列より後ろの文字列を加算
            If intFoundIndex < 0 Then
                strBuilder.Append(strInput.Substring(intSearchedIndex))
                Exit Do
            End If

            '対象文字列があった場合
            '検索済み位置から今回見つかった位置までの文字を加算
            strBuilder.Append(strInput.Substring(intSearchedIndex, intFoundIndex - intSearchedIndex))

            '置き換え文字列を加算
            strBuilder.Append(strNewValue)

            '検索済み位置を書き換え、置き換えた数を加算
            intSearchedIndex = intFoundIndex + intPattern
            intReplaced += 1

            '置き換え数が指定値に達していた場合
            '検索済み位置より後ろの文字列を加算
            If intReplaced = intCount Then
                ' Once the limit is reached, the rest of the input is copied unchanged. When the
                ' last match ends at the end of the string, the loop stops with nothing left to
                ' copy.
                strBuilder.Append(strInput.Substring(intSearchedIndex))
                Exit Do
            End If
        Loop Until intSearchedIndex >= intPally

        Return strBuilder.ToString()
    End Function
    Public Function pStringReplace(ByVal strInput As String, _
                                  ByVal strOldValue As String, _
                                  ByVal strNewValue As String, _
                                  ByVal intCount As Integer, _
                                  ByVal bolIgnoreCase As Boolean) As String
        ' Both branches use the invariant CompareInfo; bolIgnoreCase selects OrdinalIgnoreCase
        ' instead of Ordinal.
        If bolIgnoreCase Then
            '大文字小文字を区別しない状況にてに置き換え処理を実行
            pStringReplace = pStringReplace(strInput, strOldValue, strNewValue, _
                                        intCount, CultureInfo.InvariantCulture.CompareInfo, _
                                        CompareOptions.OrdinalIgnoreCase)
        Else
            '大文字小文字を区別する状況にてに置き換え処理を実行
            pStringReplace = pStringReplace(strInput, strOldValue, strNewValue, _
                                            intCount, CultureInfo.InvariantCulture.CompareInfo, _
                                            CompareOptions.Ordinal)
        End If

    End Function
    ''' <summary>
    ''' Replaces up to intCount occurrences with a case-sensitive ordinal comparison.
    ''' </summary>
    Public Function pStringReplace(ByVal strInput As String, _
                                    ByVal strOldValue As String, _
                                    ByVal strNewValue As String, _
                                    ByVal intCount As Integer) As String
        '大文字小文字を区別する状況にて置き換え処理を実行
        pStringReplace = pStringReplace(strInput, strOldValue, strNewValue, _
                                        intCount, CultureInfo.InvariantCulture.CompareInfo, _
                                        CompareOptions.Ordinal)

    End Function
    ''' <summary>
    ''' StopWatchの内容から「XX:XX.XXXX」という文字列を返却する
    ''' </summary>
    ''' <param name="objSW"></param>
    ''' <returns>何もない場合にはString.Emptyが返る</returns>
    ''' <remarks></remarks>
    Public Function pobjStopWatchToTimeString(ByVal objSW As Stopwatch) As String

        ' Elapsed is read before the Try, so a Nothing stopwatch throws to the caller. A running
        ' stopwatch is read at its current value.
        Dim tp As New TimeSpan()
        tp = objSW.Elapsed
        Try
            ' Milliseconds \ 10 drops the last digit: 456 ms shows as 45, and 999 ms as 99. Days are
            ' not shown, only hours 0-23.
            Return String.Format("{0:00}:{1:00}:{2:00}.{3:00}", tp.Hours, tp.Minutes, tp.Seconds, tp.Milliseconds \ 10)
        Catch ex As Exception
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' 文字列内に含まれる対象文字の個数を得る
    ''' </summary>
    ''' <param name="strAll">検索対象</param>
    ''' <param name="strTarget">検索する文字</param>
    ''' <returns>個数</returns>
    ''' <remarks>GetのLengthをStringBuilderに搾る</remarks>
    Public Function pCountChar(ByVal strAll As String, ByVal strTarget As Char) As Integer
        ' Counts by the length difference, so ("a/b/c", "/") gives 2. A Nothing string throws at
        ' the Length test.
        If strAll.Length = 0 Then
            Return 0
        End If

        pCountChar = strAll.Length - strAll.Replace(strTarget.ToString(), "").Length

    End Function

    ''' <summary>
    ''' NTPでサーバーの時間を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pNTPTime() As DateTime

        ' Asks a public NTP server for the time over UDP and returns it shifted by a fixed nine
        ' hours. On any failure, the unchanged base date comes back.
        Dim utcTime As DateTime = CDate("1900/01/01")
        Dim strError As String = ""

        Dim udp As System.Net.Sockets.UdpClient
        ' Binding to any address on port 0 lets the system choose a free local port. Receive later
        ' overwrites remoteEP with the sender's address.
        Dim remoteEP As New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)
        udp = New System.Net.Sockets.UdpClient(remoteEP)
        ' A lost reply ends the wait after 5 seconds, and the base date is returned.
        udp.Client.ReceiveTimeout = 5000
        Try
            ' Sends a 48-byte request with only the first byte set, the packet size and client
            ' marker that the NTP format uses.
            Dim sendMsg As Byte() = New Byte(47) {}
            sendMsg(0) = 11
            udp.Send(sendMsg, sendMsg.GetLength(0), "time.windows.com", 123)
            ' An exception before the additions below, a timeout included, returns the base date
            ' unchanged.
            Dim rcvMsg As Byte() = udp.Receive(remoteEP)
            ' Bytes 40 to 43 hold the whole seconds of the transmit timestamp in big-endian order,
            ' and the fraction in bytes 44 to 47 is ignored. The seconds are then split into days,
            ' hours, minutes and seconds and added to the base date one unit at a time.
            Dim seconds As Long = (rcvMsg(40) * (2 ^ 24) + rcvMsg(41) * (2 ^ 16) + rcvMsg(42) * (2 ^ 8) + rcvMsg(43))
            Dim days As Long = seconds \ 86400
            seconds = seconds Mod 86400
            Dim hours As Long = seconds \ 3600
            seconds = seconds Mod 3600
            Dim minutes As Long = seconds \ 60
            seconds = seconds Mod 60

            utcTime = utcTime.AddDays(days)
            utcTime = utcTime.AddHours(hours)
            utcTime = utcTime.AddMinutes(minutes)
            utcTime = utcTime.AddSeconds(seconds)
            ' Adds nine hours regardless of the machine's time zone, so the returned value is not
            ' UTC.
            utcTime = utcTime.AddHours(9)

        Catch ex As Exception

        Finally
            udp.Close()
        End Try

        Return utcTime

    End Function
    '-- 全角を半角に 単純化
    Public Function pAlphabetNumToHankaku(s As String) As String

        ' Performs the same conversion as pConvAlphabetNumToNarrow, with myReplacer as the
        ' evaluator.
        Dim reg As New Regex("[０-９Ａ-Ｚａ-ｚ：，－　]+")
        '半角文字に変換する
        Return reg.Replace(s, AddressOf myReplacer)

    End Function

    ''' <summary>
    ''' MatchEvaluator for pAlphabetNumToHankaku that narrows each matched run with StrConv.
    ''' </summary>
    Function myReplacer(ByVal m As Match) As String

        '半角文字に変換して返す
        Return StrConv(m.Value, VbStrConv.Narrow)
    End Function

    ''' <summary>
    ''' PowerShellのコマンド結果を返す
    ''' </summary>
    ''' <param name="strPara">パスまで含めたコマンド</param>
    ''' <returns>PWShellデーモンの内容</returns>
    Public Function pGetPWShellString(ByVal strPara As String) As String

        ' Starts cmd.exe with strPara as its whole argument string and returns standard output.
        ' Unlike pRuncmd, no "/c" is added. A failure returns "" unless the output had already
        ' been read.
        pGetPWShellString = ""
        'Processオブジェクトを作成
        Dim p As New Process()
        Try

            'ComSpec(cmd.exe)のパスを取得
            p.StartInfo.FileName = _
                System.Environment.GetEnvironmentVariable("ComSpec")
            '出力を読み取れるようにする
            p.StartInfo.UseShellExecute = False
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.RedirectStandardInput = False
            'ウィンドウを表示しないようにする
            p.StartInfo.CreateNoWindow = True
            'コマンドラインを指定
            p.StartInfo.Arguments = strPara

            'ComSpec(cmd.exe)を起動
            p.Start()
            '出力を読み取る
            pGetPWShellString = p.StandardOutput.ReadToEnd()

            '終了まで待機する
            p.WaitForExit()
            p.Close()
            p.Dispose()
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' バッテリーが無い場合はPowerStatusBatteryLifePercentが(float)255で返る
    ''' </summary>
    ''' <returns>バッテリーのパーセント</returns>
    Public Function pPowerStatusBatteryLifePercent() As Single

        ' BatteryLifePercent is a fraction from 0 to 1, so 0.5 gives 50, and the 255 reading noted
        ' above comes back as 25500. Any exception returns 0.
        pPowerStatusBatteryLifePercent = 0
        Try
            Dim sngBattery As Single = System.Windows.Forms.SystemInformation.PowerStatus.BatteryLifePercent
            Return (sngBattery * 100)
        Catch ex As Exception
        End Try

    End Function

    Public Function pPowerStatusBatteryLevelString() As String

        ' The flags are tested one after another and each match overwrites the text, so the last
        ' matching test wins. A High and Charging status gives the charging text, and
        ' NoSystemBattery overrides all the others. An Unknown status or an exception gives the
        ' unknown text.
        pPowerStatusBatteryLevelString = "不明"
        Try

            Dim objStatus As BatteryChargeStatus = System.Windows.Forms.SystemInformation.PowerStatus.BatteryChargeStatus
            'バッテリーの充電状態を調べる
            If (objStatus = BatteryChargeStatus.Unknown) Then
                'バッテリー残量が確認できない場合
                pPowerStatusBatteryLevelString = ("不明")
            Else
                'バッテリー残量が確認できた場合
                '①バッテリーに電源あり
                If ((objStatus And BatteryChargeStatus.High) <> 0) Then
                    pPowerStatusBatteryLevelString = ("66%以上")
                End If
                '②33%未満
                If ((objStatus And BatteryChargeStatus.Low) <> 0) Then
                    pPowerStatusBatteryLevelString = ("33%未満")
                End If
                '③5%未満
                If ((objStatus And BatteryChargeStatus.Critical) <> 0) Then
                    pPowerStatusBatteryLevelString = ("05%未満")
                End If
                '④充電中
                If ((objStatus And BatteryChargeStatus.Charging) <> 0) Then
                    pPowerStatusBatteryLevelString = ("充電中")
                End If
                '⑤バッテリー無し
                If ((objStatus And BatteryChargeStatus.NoSystemBattery) <> 0) Then
                    pPowerStatusBatteryLevelString = ("バッテリーがなし")
                End If
            End If

        Catch ex As Exception
        End Try

    End Function

    Public Function pPowerBatteryFullLifetime() As Integer

        pPowerBatteryFullLifetime = 0
        Try
            ' Returns the full-charge battery lifetime in seconds as SystemInformation reports it;
            ' an exception gives 0.
            pPowerBatteryFullLifetime = System.Windows.Forms.SystemInformation.PowerStatus.BatteryFullLifetime
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Selects the output of pGetOSVersionEX: rNormal gives the raw version string, and rShout
    ''' gives the shortened form.
    ''' </summary>
    Public Enum eOsVerReturn
        rNormal
        rShout
    End Enum

    Public Function pPowerLineStatus() As String

        ' Maps PowerLineStatus to English text. A value outside the three cases, or an exception,
        ' leaves "Unknown".
        pPowerLineStatus = "Unknown"
        Try
            With System.Windows.Forms.SystemInformation.PowerStatus
                '電源の状態
                Select Case .PowerLineStatus
                    Case PowerLineStatus.Offline
                        Return ("OffLine")
                    Case PowerLineStatus.Online
                        Return ("OnLine")
                    Case PowerLineStatus.Unknown
                        Return ("Unknown")
                End Select

            End With
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Mail settings passed ByRef to pSendMail, which reads the server, address, subject, body and
    ''' SMTP fields and writes ErrMsg back on failure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure pinfMail

        '-- メール設定にかかわる変数()
        Dim Smtp As String  '-- "SMTPサーバー名
        Dim Mailfrom As String  '-- 送信側メールアドレス
        Dim Mailto As String  '-- 受信側メールアドレス(複数の場合は、カンマ区切り)
        Dim Subject As String  '-- メールの件名
        Dim Body As String  '-- メールの本文
        Dim File As String  '-- 添付ファイル
        Dim ErrMsg As String  '-- エラー内容

        '-- 各種フラグ
        Dim bolInfErr As Boolean  '-- エラー時の情報送信の是非
        Dim bolSendAll As Boolean  '-- 強制的に全メール送信を行う．リストの記載を無視して発信する

        '-- 保存ファイル
        Dim tempFileSMTPSetting As String
        Dim tempFileMailList As String  '-- 添付ファイル*.dat  同じ仲間

        '-- SMTP設定
        Dim SMTPUser As String
        Dim SMTPPass As String
        Dim bolSMTPSSL As Boolean  '-- SMTP-SSL
        ''' <summary>
        ''' In milliseconds; 0 leaves SmtpClient's default timeout.
        ''' </summary>
        Dim intTimeOut As Integer
        ''' <summary>
        ''' 0 leaves the client's default port; other values are assigned to SmtpClient.Port, which
        ''' is an Integer.
        ''' </summary>
        Dim SMTPPort As Int64
    End Structure

End Module
