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
    ''' changed: the method it keeps takes no name marker any more.
    ''' </summary>
    <Fact>
    Public Sub ControlPanelOKWithAChangedNameMarkerReachesTheCodeEngine()
        Start("Sample.vb", S_VB)
        Dim oRun As CyvaTor.CCodeEl = EngineElements().Single(Function(e) e.Name = "Run")
        Assert.True(oRun.MKEligible)

        Exec("ControlPanel", Sub(f)
                                 If f.GetType().Name <> "FOptions" Then Return
                                 CType(f.Controls.Find("chkEnableMethod", True)(0), CheckBox).Checked = False
                                 CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                             End Sub)

        Assert.False(oRun.MKEligible)
    End Sub

    ''' <summary>
    ''' While the code window processings are stopped (a bulk change), the code engine keeps the elements it read before;
    ''' starting them again reads the active document anew.
    ''' </summary>
    <Fact>
    Public Sub CodeWindowProcessingsStoppedKeepTheEnginesElementsUntilStartedAgain()
        Start("Sample.vb", S_VB)
        Dim oGlobals As Type = GlobalField("g_oCodeEngine").DeclaringType
        Assert.Equal({"Sample", "Run"}, EngineElements().Select(Function(e) e.Name))

        oGlobals.GetMethod("CodeWindowProcessings_Stop").Invoke(Nothing, Nothing)
        m_oIde.MoveTo(4, 12)
        m_oIde.Type(vbCrLf & "    Public Sub Halt()" & vbCrLf & "    End Sub")
        CType(GlobalField("g_oCodeEngine").GetValue(Nothing), CyvaTor.CCodeEngine).Refresh(m_oIde.Dte.ActiveDocument)
        Assert.Equal({"Sample", "Run"}, EngineElements().Select(Function(e) e.Name))

        oGlobals.GetMethod("CodeWindowProcessings_Start").Invoke(Nothing, Nothing)
        Assert.Equal({"Sample", "Run", "Halt"}, EngineElements().Select(Function(e) e.Name))
    End Sub

End Class
