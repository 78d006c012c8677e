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

End Class
