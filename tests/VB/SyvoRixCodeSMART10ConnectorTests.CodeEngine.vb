Imports System.IO
Imports Xunit

Partial Public Class SyvoRixCodeSMART10ConnectorTests

    ''' <summary>
    ''' The Control Panel's OK with the method name markers switched off tells the start's code engine that the options
    ''' changed: the engine (CodeSMART 10's hands on to the 2K5 one) marks method names no more.
    ''' </summary>
    <Fact>
    Public Sub ControlPanelOKWithAChangedNameMarkerReachesTheCodeEngine()
        Start("Sample.vb", S_VB)
        Dim oEngine As Object = GlobalField("g_oCodeEngine").GetValue(Nothing)
        ' The stand-in behind its COM wrapper, and the 2K5 engine it hands on to.
        oEngine = Runtime.InteropServices.Marshal.GetObjectForIUnknown(Runtime.InteropServices.Marshal.GetIUnknownForObject(oEngine))
        oEngine = oEngine.GetType().GetField("engine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oEngine)
        Dim oMarkMethods = oEngine.GetType().GetField("markMethods", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.True(CBool(oMarkMethods.GetValue(oEngine)))

        Dim oErrors As New StringWriter(), oStdErr As TextWriter = Console.Error
        Console.SetError(oErrors)
        Dim bHandled As Boolean
        Try
            Shown(Sub() m_oConnect.Exec(S_PROGID & "ControlPanel", EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault, Nothing, Nothing, bHandled),
                  Sub(f)
                      If f.GetType().Name <> "FOptions" Then Return
                      CType(f.Controls.Find("chkEnableMethod", True)(0), CheckBox).Checked = False
                      CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                  End Sub)
        Finally
            Console.SetError(oStdErr)
        End Try

        Assert.DoesNotContain("Exception caught", oErrors.ToString())
        Dim oHKCU = CType(GlobalField("g_oAppSettings_HKCU").GetValue(Nothing), DraraRen.CAppSettings)
        Assert.Equal(0, CInt(oHKCU.GetSetting("Markers", "MarkersMethodNameEnabled", 1)))
        Assert.False(CBool(oMarkMethods.GetValue(oEngine)))
    End Sub

End Class
