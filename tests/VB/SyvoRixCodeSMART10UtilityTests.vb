Imports System.IO
Imports System.Xml
Imports SyvoRix.CodeSMART10.Utility
Imports StandInIde = VisualStudioStandIn.StandInIde
Imports ComObject = VisualStudioStandIn.ComObject
Imports Xunit

''' <summary>
''' Part 082 (SyvoRix.CodeSMART10.Utility): the XML settings file and the IDE status bar.
''' </summary>
Public Class SyvoRixCodeSMART10UtilityTests

    ''' <summary>
    ''' Each call gives a new GUID-named folder, so files from different tests never clash.
    ''' </summary>
    Private Shared Function NewTempFile() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "cs10util_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Return Path.Combine(sDir, "settings.xml")
    End Function

    <Fact>
    Public Sub SettingsAreSavedToTheFileAndReadBack()
        Dim sFile As String = NewTempFile()
        Dim oSettings As New AppSettingsXml(sFile)
        ' LoadFile runs before any file exists, and the test expects it to succeed.
        oSettings.LoadFile()
        oSettings.SaveSetting("Editor", "TabSize", "4")
        oSettings.SaveSetting("Editor", "Font", "Consolas")
        oSettings.SaveFile()

        Dim oReread As New AppSettingsXml(sFile)
        oReread.LoadFile()
        ' Lookups ignore case: EDITOR and tabsize find Editor and TabSize.
        Assert.Equal("4", oReread.GetSetting("EDITOR", "tabsize"))
        Assert.Equal("none", oReread.GetSetting("Editor", "Missing", "none"))
        Dim asSections() As String = Nothing
        Dim asKeys() As String = Nothing
        ' The count comes back as a Long. The array is filled with lower-cased names in the order
        ' they were added.
        Assert.Equal(1L, oReread.EnumerateAllSections(asSections))
        Assert.Equal({"editor"}, asSections)
        Assert.Equal(2L, oReread.EnumerateAllKeys("Editor", asKeys))
        Assert.Equal({"tabsize", "font"}, asKeys)
    End Sub

    <Fact>
    Public Sub SettingsFileIsWrittenOnlyWhenSomethingChanged()
        Dim sFile As String = NewTempFile()
        Dim oSettings As New AppSettingsXml(sFile)
        oSettings.LoadFile()
        oSettings.SaveSetting("Editor", "TabSize", "4")
        oSettings.SaveFile()

        ' The same value again leaves the document clean, so SaveFile writes nothing.
        oSettings.SaveSetting("editor", "tabsize", "4")
        ' Overwrites the file behind the object's back. If SaveFile wrote anything, this text
        ' would be replaced.
        File.WriteAllText(sFile, "<sections />")
        oSettings.SaveFile()
        Assert.Equal("<sections />", File.ReadAllText(sFile))

        ' Deleting a key marks it dirty again.
        oSettings.DeleteKey("EDITOR", "TABSIZE")
        oSettings.SaveFile()
        Dim oReread As New AppSettingsXml(sFile)
        oReread.LoadFile()
        Assert.Equal("gone", oReread.GetSetting("editor", "tabsize", "gone"))
        Dim asKeys() As String = Nothing
        ' With no keys the count is 0 and the array stays Nothing rather than empty.
        Assert.Equal(0L, oReread.EnumerateAllKeys("editor", asKeys))
        Assert.Null(asKeys)

        ' Deleting the only section leaves nothing to enumerate, even without a save.
        oReread.DeleteSection("Editor")
        Dim asSections() As String = Nothing
        Assert.Equal(0L, oReread.EnumerateAllSections(asSections))
    End Sub

    <Fact>
    Public Sub SettingsWithMarkupCharactersAndApostrophesAreReadBackAsSaved()
        Dim sFile As String = NewTempFile()
        Dim oSettings As New AppSettingsXml(sFile)
        oSettings.LoadFile()
        ' Section names, key names and values containing &, < and apostrophes must come back
        ' unchanged after a save and a load.
        oSettings.SaveSetting("Find & Replace", "Pattern", "a < b & <c/>")
        oSettings.SaveSetting("User's Tools", "Tom's Key", "Tom's value")
        oSettings.SaveFile()

        Dim oReread As New AppSettingsXml(sFile)
        oReread.LoadFile()
        Assert.Equal("a < b & <c/>", oReread.GetSetting("Find & Replace", "Pattern"))
        Assert.Equal("Tom's value", oReread.GetSetting("User's Tools", "Tom's Key"))
    End Sub

    <Fact>
    Public Sub MalformedSettingsRaiseSyvoRixExceptionWithTheParserError()
        Dim oSettings As New AppSettingsXml()
        ' Setting XmlString parses at once. An unclosed element throws the library's exception,
        ' which wraps the parser's XmlException.
        Dim ex = Assert.Throws(Of SyvoRixException)(Sub() oSettings.XmlString = "<sections><section name='a'>")
        Assert.IsType(Of XmlException)(ex.InnerException)

        Dim sFile As String = NewTempFile()
        File.WriteAllText(sFile, "<sections><key>")
        Dim oFromFile As New AppSettingsXml(sFile)
        ' LoadFile wraps parser failures the same way.
        ex = Assert.Throws(Of SyvoRixException)(Sub() oFromFile.LoadFile())
        Assert.IsType(Of XmlException)(ex.InnerException)
    End Sub

    <Fact>
    Public Sub StatusBarProgressDropsStepsBeyondTheMaximum()
        Dim ide As StandInIde = StandInIde.Open(IdeFolder("A.vb", "Module A" & vbCrLf & "End Module" & vbCrLf))

        Dim sb As New IdeStatusBar()
        ' Maximum 10, with the given text shown at once.
        sb.Init(ide.Dte, 10, "Working")
        Assert.Equal("Working", ide.StatusBar.Text)
        sb.Increment(8, "step")
        Assert.Equal(Tuple.Create("step", 8, 10), ide.StatusBar.ShownProgress)
        ' 8 + 3 = 11 would pass the maximum of 10, so the step is dropped and the earlier progress
        ' stays.
        sb.Increment(3, "too far")
        Assert.Equal(Tuple.Create("step", 8, 10), ide.StatusBar.ShownProgress)
        ' Without a label of its own the step shows the status text.
        sb.IncrementOnly(2)
        ' 8 + 2 = 10 reaches the maximum exactly, so it is shown.
        Assert.Equal(Tuple.Create("Working", 10, 10), ide.StatusBar.ShownProgress)
        sb.Clear()
        Assert.Null(ide.StatusBar.ShownProgress)
        ' Clear empties the text as well as removing the progress.
        Assert.Equal("", ide.StatusBar.Text)
        sb.Increment(1, "after clear")
        ' After Clear, Increment shows no progress.
        Assert.Null(ide.StatusBar.ShownProgress)
    End Sub

End Class
