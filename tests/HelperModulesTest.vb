Imports valsaLio.basComm

''' <summary>
''' The author's shared helper modules, called as the program calls them.
''' </summary>
Public Class AccessDBTest

    ''' <summary>
    ''' Both a single and a double quote are replaced by their full-width forms U+FF07 and U+FF02,
    ''' and the other characters stay as they are.
    ''' </summary>
    <Fact>
    Public Sub InvalidDbFieldChars_BothQuotesWidened()
        Assert.Equal("a" & ChrW(&HFF07) & "b" & ChrW(&HFF02) & "c", valsaLio.basAccessDB.pReplaceStringInvlidDbFildChar("a'b""c"))
    End Sub

End Class

''' <summary>
''' Calls the text, date, URL and encoding helpers of basComm directly.
''' </summary>
Public Class CommTest

    <Fact>
    Public Sub Text_PaddedToWidth_AdjacentHitsReplaced()
        ' "ab" is filled out with three spaces to a width of 5.
        Assert.Equal("ab   ", pAddRightSpace("ab", 5))
        ' Each of the two neighbouring "a" is replaced, and the outer "x" characters are kept.
        Assert.Equal("xbbx", pReplaceMoji2Moji("xaax", "a", "b"))
    End Sub

    <Fact>
    Public Sub Date_DefaultFormatShowsMonth()
        ' The expected text is formatted the same way, so the culture's date separator cannot make
        ' it differ; the time of day is dropped.
        Assert.Equal(New Date(2026, 3, 7).ToString("yyyy/MM/dd"), pIn2Date(New Date(2026, 3, 7, 10, 45, 0)))
    End Sub

    <Fact>
    Public Sub Url_HostOnly_IsReturnedWhole()
        ' With no path after the host, the whole URL is returned unchanged.
        Assert.Equal("http://host", pURLFull2UrlPath("http://host"))
    End Sub

    <Fact>
    Public Sub Code_ReadsOneBytePerCharacter()
        ' Code page 28591 maps each byte to one character of the same value, so the string holds
        ' the Shift-JIS bytes as they are, and pGetCode should name code page 932 for them.
        Dim strSjis As String = Text.Encoding.GetEncoding(28591).GetString(Text.Encoding.GetEncoding("Shift-JIS").GetBytes("日本語"))
        Assert.Equal(932, pGetCode(strSjis).CodePage)
        ' Text with only ASCII characters gives the ASCII encoding itself.
        Assert.Equal(Text.Encoding.ASCII, pGetCode("AB"))
    End Sub

End Class

Public Class CommFormTest

    <Fact>
    Public Sub ComboBox_TextFoundAsItIs()
        Using objCmb As New ComboBox
            objCmb.Items.Add("abc")
            objCmb.Text = "abc"
            ' A Text that matches an item exactly is accepted.
            Assert.Equal(eRetCode.ok, valsaLio.basCommForm.pChkCurrText2ComboBoxItems(objCmb))
        End Using
    End Sub

    <Fact>
    Public Sub Buttons_TaggedOneSkipped_RestOfNestedPanelSwitched()
        Using frm As New Form
            Dim objOuter As New Panel, objInner As New Panel
            Dim objTagged As New Button With {.Tag = "keep"}, objAfter As New Button
            objInner.Controls.AddRange({objTagged, objAfter})
            objOuter.Controls.Add(objInner)
            frm.Controls.Add(objOuter)
            ' The buttons sit two panels deep, so this checks that the nested panels are reached.
            valsaLio.basCommForm.pEnabledCommandBoutton(frm, False, True)
            valsaLio.basCommForm.pEnabledCommandBoutton(frm, True, True, False)
            ' After the two calls, the button tagged "keep" is enabled and the untagged one beside
            ' it stays disabled.
            Assert.True(objTagged.Enabled)
            Assert.False(objAfter.Enabled)
        End Using
    End Sub

End Class

''' <summary>
''' xUnit makes a new instance for each test, so each test gets its own folder from the constructor
''' and loses it in Dispose.
''' </summary>
Public Class FileTest
    Implements IDisposable

    ''' <summary>
    ''' The GUID keeps the folder apart from those of other runs and other tests.
    ''' </summary>
    Private ReadOnly mstrPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "valsaLio.FileTest." & Guid.NewGuid.ToString("N"))

    ''' <summary>
    ''' Layout: a.txt and b.csv at the top, c.txt in sub, and an empty .hidden folder.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(IO.Path.Combine(mstrPath, "sub"))
        IO.Directory.CreateDirectory(IO.Path.Combine(mstrPath, ".hidden"))
        For Each strFile In {"a.txt", "b.csv", IO.Path.Combine("sub", "c.txt")}
            IO.File.WriteAllText(IO.Path.Combine(mstrPath, strFile), "x")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(mstrPath, True)
    End Sub

    Private Function Names(ByVal files As IEnumerable(Of String)) As String()
        ' Drops the folder and its separator and sorts the names, so the order in which files are
        ' found does not matter.
        Return files.Select(Function(f) f.Substring(mstrPath.Length + 1)).OrderBy(Function(f) f).ToArray
    End Function

    <Fact>
    Public Sub Count_IsTheNumberOfFiles()
        ' Only a.txt is counted: b.csv has another extension and sub is not searched.
        Assert.Equal(1L, valsaLio.basFile.pGetPath2FileCount(mstrPath, "txt", False))
    End Sub

    <Fact>
    Public Sub Lists_ByExtension_TopAndSubfolders()
        Dim files() As String = Nothing
        Dim lstFiles As New List(Of String)
        Assert.Equal(eRetCode.ok, valsaLio.basFile.pGetPath2FileFullNameListNetEnum(mstrPath, files, 0, False, "txt"))
        Assert.Equal({"a.txt"}, Names(files))
        ' With subfolders searched, sub/c.txt is added.
        valsaLio.basFile.pGetPath2FileFullNameListNetEnum(mstrPath, files, 0, True, "txt")
        Assert.Equal({"a.txt", IO.Path.Combine("sub", "c.txt")}, Names(files))
        ' The extension list is comma-separated, and "doc" matches nothing here.
        Assert.Equal(eRetCode.ok, valsaLio.basFile.pGetPath2FileFullNameListNet(mstrPath, files, 0, False, "txt,doc"))
        Assert.Equal({"a.txt"}, Names(files))
        valsaLio.basFile.pGetPath2FileFullNameListNetEnumerateFiles(mstrPath, lstFiles, 0, False, "txt", False, True, Nothing)
        Assert.Equal({"a.txt"}, Names(lstFiles))
    End Sub

    <Fact>
    Public Sub LastPathName_OfHiddenFolder_IsItsName()
        ' The path is given with backslashes, and a folder whose name starts with a dot is still
        ' returned whole.
        Assert.Equal(".hidden", valsaLio.basFile.pGetFilePathName2LastPathName(mstrPath.Replace("/", "\") & "\.hidden"))
    End Sub

End Class
