Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K5ConnectorTests

    ''' <summary>The start's code engine and the elements it keeps of the active document.</summary>
    Private Function EngineElements() As IEnumerable(Of CyvaTor.CCodeEl)
        Dim oEngine = CType(GlobalField("g_oCodeEngine").GetValue(Nothing), CyvaTor.CCodeEngine)
        Dim sLanguage As String = ""
        Return oEngine.GetCodeElementCollection(m_oIde.Dte.ActiveDocument, sLanguage).Cast(Of CyvaTor.CCodeEl)()
    End Function

    ''' <summary>
    ''' The Control Panel's OK with the method name markers switched off tells the start's code engine that the options
    ''' changed: the method it keeps takes no name marker any more, and the options are saved. Under Mono the OK ends there
    ''' in an exception box (see README).
    ''' </summary>
    <Fact>
    Public Sub ControlPanelOKWithAChangedNameMarkerReachesTheCodeEngine()
        Start("Sample.vb", S_VB)
        Dim oRun As CyvaTor.CCodeEl = EngineElements().Single(Function(e) e.Name = "Run")
        Assert.True(oRun.MKEligible)

        Dim aShown = Exec("ControlPanel", Sub(f)
                                           If f.GetType().Name <> "FOptions" Then Return
                                           CType(f.Controls.Find("chkEnableMethod", True)(0), CheckBox).Checked = False
                                           CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                       End Sub)

        Assert.False(oRun.MKEligible)
        Dim oHKCU = CType(GlobalField("g_oAppSettings_HKCU").GetValue(Nothing), CyvaTor.CAppSettings)
        Assert.Equal(0, CInt(oHKCU.GetSetting("Markers", "MarkersMethodNameEnabled", 1)))
        ' Then the CVA engine sets up the code window, which needs 023's text document assistant: Mono can't make it.
        Assert.Equal(2, aShown.Count)
        Assert.Equal("CodeSMART Control Panel", aShown(0))
        Assert.Contains("CvaEngine.SetupWindowForCva", aShown(1))
    End Sub

    ''' <summary>
    ''' After a command of the IDE's C# group the start's code engine reads the document again: a method whose body changed
    ''' is an element changed, on which (in VB) the CVA engine makes its name marker engines anew.
    ''' </summary>
    <Fact>
    Public Sub AnElementChangedAtTheEnginesRefreshRemakesTheNameMarkers()
        Start("Sample.vb", S_VB)
        EngineElements()
        Dim oCva As Object = GlobalField("g_oCvaEngine").GetValue(Nothing)
        Dim oMarkers = oCva.GetType().GetField("_oMarkerServerEngineMethods", F_PRIVATE)
        Dim oBefore As Object = oMarkers.GetValue(oCva)
        m_oIde.MoveTo(3, 29)
        m_oIde.Type(" + 1")

        Dim aShown = Shown(Sub() m_oIde.Dte.Commands.Raise("{5D7E7F65-A63F-46EE-84F1-990B2CAB23F9}", 12288, Nothing, Nothing))

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.NotNull(oMarkers.GetValue(oCva))
        Assert.NotSame(oBefore, oMarkers.GetValue(oCva))
    End Sub

End Class
