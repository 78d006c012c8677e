Imports System.IO
Imports System.Xml
Imports EnvDTE
Imports SyvoRix.Utility
Imports StandInIde = VisualStudioStandIn.StandInIde
Imports Xunit

''' <summary>
''' Part 084 (SyvoRix.Utility, the VS 2003 edition's base): the XML settings file, the window
''' handler over the window events component (its stand-in, created through stubs/ole32) and the
''' IDE status bar.
''' </summary>
Public Class SyvoRixUtilityTests

    Private Shared Function NewTempFile() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "util2k3_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Return Path.Combine(sDir, "settings.xml")
    End Function

    <Fact>
    Public Sub SettingIsWrittenToANewFileAndReadBack()
        Dim sFile As String = NewTempFile()
        Dim oSettings As New AppSettingsXml(" " & sFile & " ")
        oSettings.LoadFile()
        oSettings.SaveSetting("Editor", "TabSize", "4")
        oSettings.SaveFile()

        Dim oReread As New AppSettingsXml(sFile)
        oReread.LoadFile()
        Assert.Equal("4", oReread.GetSetting("EDITOR", "tabsize", "8"))
        Assert.Equal("8", oReread.GetSetting("Editor", "Indent", "8"))
        ' The <name> element of the new file is no section.
        Dim asSections() As String = Nothing
        Assert.Equal(1L, oReread.EnumerateAllSections(asSections))
        Assert.Equal({"editor"}, asSections)
    End Sub

    <Fact>
    Public Sub SettingsMistakesAreCaught()
        Dim oSettings As New AppSettingsXml()
        Dim ex = Assert.Throws(Of SyvoRixException)(Sub() oSettings.XmlString = "<sections><section name='a'>")
        Assert.IsType(Of XmlException)(ex.InnerException)

        Dim sFile As String = NewTempFile()
        File.WriteAllText(sFile, "<sections><key>")
        ex = Assert.Throws(Of SyvoRixException)(Sub() Call New AppSettingsXml(sFile).LoadFile())
        Assert.IsType(Of XmlException)(ex.InnerException)

        ' A setting with no section is dropped; one with no key leaves only its section.
        oSettings.XmlString = "<sections />"
        oSettings.SaveSetting("", "Font", "Courier")
        oSettings.SaveSetting("Editor", "", "Courier")
        Assert.Equal("<sections><section name=""editor"" /></sections>", oSettings.XmlString)
    End Sub

    <Fact>
    Public Sub SettingsWithMarkupCharactersAndApostrophesAreReadBackAsSaved()
        Dim sFile As String = NewTempFile()
        Dim oSettings As New AppSettingsXml(sFile)
        oSettings.LoadFile()
        oSettings.SaveSetting("Find & Replace", "Pattern", "a < b & <c/>")
        oSettings.SaveSetting("User's Tools", "Tom's Key", "Tom's value")
        oSettings.SaveFile()

        Dim oReread As New AppSettingsXml(sFile)
        oReread.LoadFile()
        Assert.Equal("a < b & <c/>", oReread.GetSetting("Find & Replace", "Pattern"))
        Assert.Equal("Tom's value", oReread.GetSetting("User's Tools", "Tom's Key"))
    End Sub

    <Fact>
    Public Sub WindowHandlerFollowsTheLastEditorWindow()
        ComStandIns.ComStandIns.Register()
        Dim sFolder As String = IdeFolder("A.vb", "Module A" & vbCrLf & "End Module" & vbCrLf, "F.vb", "Public Class F" & vbCrLf & "End Class" & vbCrLf)
        Dim ide As StandInIde = StandInIde.Open(sFolder)
        ide.OpenDocument(Path.Combine(sFolder, "A.vb"))
        Dim wndCode As Window = ide.Dte.ActiveWindow

        Dim oHandler As New WindowHandler()
        oHandler.Init(ide.Dte)
        Assert.Equal(ActiveEditorWindowTypeEnum.wtTextDocument, oHandler.ActiveEditorWindowType())

        Dim oForm As ProjectItem = ide.Dte.Solution.FindProjectItem(Path.Combine(sFolder, "F.vb"))
        Dim wndForm As Window = oForm.Open(EnvDTE.Constants.vsViewKindDesigner)
        Assert.Equal(ActiveEditorWindowTypeEnum.wtDesigner, oHandler.ActiveEditorWindowType())
        ' A tool window taking the focus changes neither the last editor nor the active window.
        Dim oControl As Object = Nothing
        Dim wndTool As Window = CType(ide.Dte.Windows, EnvDTE80.Windows2).CreateToolWindow2(Nothing, GetType(UserControl).Assembly.Location, GetType(UserControl).FullName, "Tool", Guid.NewGuid().ToString("B"), oControl)
        wndTool.Activate()
        Assert.Equal(ActiveEditorWindowTypeEnum.wtDesigner, oHandler.ActiveEditorWindowType())
        Assert.True(oHandler.IsActiveWindowADesignerWindow())

        ' The designer closes: the IDE is asked again, and only a tool window is active.
        wndForm.Close(vsSaveChanges.vsSaveChangesNo)
        Assert.Equal(ActiveEditorWindowTypeEnum.wtNone, oHandler.ActiveEditorWindowType())
        Assert.False(oHandler.IsActiveWindowADesignerWindow())

        ' The handler made by that rescan hears the events; after Shutdown none arrive.
        wndCode.Activate()
        Assert.Equal(ActiveEditorWindowTypeEnum.wtTextDocument, oHandler.ActiveEditorWindowType())
        oHandler.Shutdown()
        oForm.Open(EnvDTE.Constants.vsViewKindDesigner)
        Assert.Equal(ActiveEditorWindowTypeEnum.wtTextDocument, oHandler.ActiveEditorWindowType())
    End Sub

    <Fact>
    Public Sub StatusBarProgressStopsAtTheMaximumAndKeepsTheShownText()
        Dim ide As StandInIde = StandInIde.Open(IdeFolder("A.vb", "Module A" & vbCrLf & "End Module" & vbCrLf))

        Dim oStatus As New IdeStatusBar()
        oStatus.Init(ide.Dte, 10, "Building")
        Assert.Equal("Building", ide.StatusBar.Text)
        oStatus.Increment(8, "step")
        Assert.Equal(Tuple.Create("step", 8, 10), ide.StatusBar.ShownProgress)
        oStatus.Increment(3, "too far")
        Assert.Equal(Tuple.Create("step", 8, 10), ide.StatusBar.ShownProgress)
        ' Without a label of its own the step shows the status text, and an empty one a blank.
        ide.StatusBar.Text = ""
        oStatus.IncrementOnly(2)
        Assert.Equal(Tuple.Create(" ", 10, 10), ide.StatusBar.ShownProgress)
        oStatus.Clear()
        Assert.Null(ide.StatusBar.ShownProgress)
        oStatus.IncrementOnly(1)
        Assert.Null(ide.StatusBar.ShownProgress)
    End Sub

End Class
