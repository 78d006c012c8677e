Imports Microsoft.Win32
Imports Xunit

Partial Public Class SyvoRixCodeSMART10ConnectorTests

    ''' <summary>
    ''' A few seconds after the start, with no command, the add-in asks the update server (the stand-in on this machine,
    ''' through the Web Update pane's proxy settings) for its notice, notes the day of the check and announces the newer
    ''' build.
    ''' </summary>
    <Fact>
    Public Sub TheStartChecksForUpdatesAndAnnouncesTheNewerBuild()
        Const sBranch As String = "Software\SyvoRix\CodeSMART 10\"
        Using oServer As New WebUpdateServer.UpdateServer(IdeFolder("CS12.upd", "Version=10.2|Date=2026-12-01|WhatsNew=|Trial=|NewProduct=<None>|NewWhatsNew=|NewTrial="))
            Start("Sample.vb", S_VB)
            ' The check runs on the IDE's thread, once it has its turn: the settings are in place before.
            Using oKey = Registry.CurrentUser.CreateSubKey(sBranch & "VS2013\Proxy")
                oKey.SetValue("ConfigurationType", 0)
                oKey.SetValue("Address", "http://127.0.0.1")
                oKey.SetValue("Port", oServer.Port.ToString())
            End Using
            Using oKey = Registry.CurrentUser.CreateSubKey(sBranch & "WebUpdate")
                oKey.SetValue("Enable", 1)
                oKey.DeleteValue("LastCheckForUpdate", False)
            End Using
            Dim sAnnounced As String = Nothing

            Shown(Sub()
                      Dim dUntil As Date = Date.Now.AddSeconds(15)
                      Do While sAnnounced Is Nothing AndAlso Date.Now < dUntil
                          Application.DoEvents()
                          Threading.Thread.Sleep(50)
                      Loop
                  End Sub, Sub(f) sAnnounced = f.Controls.OfType(Of Label)().First().Text)

            Assert.Equal("A new release of CodeSMART is available: build 2 (you have build 1).", sAnnounced)
            Using oKey = Registry.CurrentUser.OpenSubKey(sBranch & "WebUpdate")
                Assert.Equal(Date.Now.Date.ToString(), oKey.GetValue("LastCheckForUpdate"))
            End Using
        End Using
    End Sub

End Class
