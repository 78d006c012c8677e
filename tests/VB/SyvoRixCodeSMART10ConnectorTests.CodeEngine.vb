Imports System.IO
Imports Xunit

Partial Public Class SyvoRixCodeSMART10ConnectorTests

    ''' <summary>The Control Panel's OK with a name marker switched off tells the start's code engine that the options changed.</summary>
    <Fact>
    Public Sub ControlPanelOKWithAChangedNameMarkerReachesTheCodeEngine()
        Start("Sample.vb", S_VB)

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
    End Sub

End Class
