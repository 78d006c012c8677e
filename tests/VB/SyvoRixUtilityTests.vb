Imports System.ComponentModel.Design
Imports System.IO
Imports System.Xml
Imports EnvDTE
Imports SyvoRix.Utility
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
    Public Sub WindowHandlerFollowsTheLastEditorWindow()
        ComStandIns.ComStandIns.Register()
        Dim oActivated As New List(Of _dispWindowEvents_WindowActivatedEventHandler)
        Dim oClosing As New List(Of _dispWindowEvents_WindowClosingEventHandler)
        Dim oWindowEvents As New FakeCom(GetType(WindowEvents))
        oWindowEvents.Answers("add_WindowActivated") = Function(a) Add(oActivated, a(0))
        oWindowEvents.Answers("remove_WindowActivated") = Function(a) oActivated.Remove(CType(a(0), _dispWindowEvents_WindowActivatedEventHandler))
        oWindowEvents.Answers("add_WindowClosing") = Function(a) Add(oClosing, a(0))
        oWindowEvents.Answers("remove_WindowClosing") = Function(a) oClosing.Remove(CType(a(0), _dispWindowEvents_WindowClosingEventHandler))
        Dim oEvents As New FakeCom(GetType(Events))
        oEvents.Answers("get_WindowEvents") = Function(a) oWindowEvents.Proxy
        Dim wndCode As Window = NewWindow(vsWindowType.vsWindowTypeDocument, False)
        Dim wndForm As Window = NewWindow(vsWindowType.vsWindowTypeDocument, True)
        Dim wndTool As Window = NewWindow(vsWindowType.vsWindowTypeToolWindow, False)
        Dim wndActive As Window = wndCode
        Dim oDte As New FakeCom(GetType(DTE))
        oDte.Answers("get_Events") = Function(a) oEvents.Proxy
        oDte.Answers("get_ActiveWindow") = Function(a) wndActive

        Dim oHandler As New WindowHandler()
        oHandler.Init(CType(oDte.Proxy, DTE))
        Assert.Equal(ActiveEditorWindowTypeEnum.wtTextDocument, oHandler.ActiveEditorWindowType())

        For Each d In oActivated.ToArray() : d(wndForm, wndCode) : Next
        Assert.Equal(ActiveEditorWindowTypeEnum.wtDesigner, oHandler.ActiveEditorWindowType())
        ' A tool window taking the focus changes neither the last editor nor the active window.
        For Each d In oActivated.ToArray() : d(wndTool, wndForm) : Next
        Assert.Equal(ActiveEditorWindowTypeEnum.wtDesigner, oHandler.ActiveEditorWindowType())
        Assert.True(oHandler.IsActiveWindowADesignerWindow())

        ' The designer closes: the IDE is asked again, and only a tool window is left.
        wndActive = wndTool
        For Each d In oClosing.ToArray() : d(wndForm) : Next
        Assert.Equal(ActiveEditorWindowTypeEnum.wtNone, oHandler.ActiveEditorWindowType())
        Assert.False(oHandler.IsActiveWindowADesignerWindow())

        ' The handler made by that rescan hears the events; after Shutdown none arrive.
        For Each d In oActivated.ToArray() : d(wndCode, wndTool) : Next
        Assert.Equal(ActiveEditorWindowTypeEnum.wtTextDocument, oHandler.ActiveEditorWindowType())
        oHandler.Shutdown()
        For Each d In oActivated.ToArray() : d(wndForm, wndCode) : Next
        Assert.Equal(ActiveEditorWindowTypeEnum.wtTextDocument, oHandler.ActiveEditorWindowType())
    End Sub

    Private Shared Function Add(Of T)(ByVal oList As List(Of T), ByVal oHandler As Object) As Object
        oList.Add(CType(oHandler, T))
        Return Nothing
    End Function

    Private Shared Function NewWindow(ByVal eType As vsWindowType, ByVal bDesigner As Boolean) As Window
        Dim oWindow As New FakeCom(GetType(Window))
        oWindow.Answers("get_Type") = Function(a) eType
        oWindow.Answers("get_Object") = Function(a) If(bDesigner, New FakeCom(GetType(IDesignerHost)).Proxy, New Object)
        Return CType(oWindow.Proxy, Window)
    End Function

    <Fact>
    Public Sub StatusBarProgressStopsAtTheMaximumAndKeepsTheShownText()
        Dim oBar As New FakeCom(GetType(StatusBar))
        oBar.Answers("get_Text") = Function(a) ""
        Dim oDte As New FakeCom(GetType(DTE))
        oDte.Answers("get_StatusBar") = Function(a) oBar.Proxy

        Dim oStatus As New IdeStatusBar()
        oStatus.Init(CType(oDte.Proxy, DTE), 10, "Building")
        oStatus.Increment(8, "step")
        oStatus.Increment(3, "too far")
        oStatus.IncrementOnly(2)
        oStatus.Clear()
        oStatus.IncrementOnly(1)

        Assert.Equal({"set_Text(Building)", "Progress(True,step,8,10)", "get_Text()",
                      "Progress(True, ,10,10)", "Progress(False,,0,0)", "Clear()"}, oBar.Calls)
    End Sub

End Class
