Imports System.IO
Imports SyvoRix.CodeSMART2008_2K3.Connector
Imports VisualStudioStandIn
Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ''' <summary>
    ''' The command spy that the start hands to the XML comments inserter sees the IDE's commands: a VB project built
    ''' after another command (a debug session, for its code) writes no comments file; built after a Build command, it
    ''' goes to the comments generator, where the licence check of the unregistered copy holds.
    ''' </summary>
    <Fact>
    Public Sub TheCommandSpyTellsTheXmlCommentsInserterABuildFromAnotherCommand()
        ComStandIns.ComStandIns.Register()
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\Settings")
            oKey.SetValue("AppPath", Path.GetDirectoryName(GetType(Connect).Assembly.Location))
        End Using
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\WebUpdate")
            oKey.SetValue("Enable", 0)
        End Using
        m_oIde = StandInIde.Open(Path.Combine(IdeFolder("Shop.sln", "Project(""{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"") = ""Shop"", ""Shop\Shop.vbproj"", ""{1}""" & vbCrLf,
                                                        "Shop/Shop.vbproj", "<Project Sdk=""Microsoft.NET.Sdk"" />", "Shop/Order.vb", S_VB), "Shop.sln"))
        m_oConnect = New Connect()
        Dim oAddIn As EnvDTE.AddIn = m_oIde.AddAddIn("AxtCs2008_2K3.Connect", m_oConnect)
        Dim aCustom As Array = New Object() {}
        Shown(Sub()
                  m_oConnect.OnConnection(m_oIde.Dte, Extensibility.ext_ConnectMode.ext_cm_Startup, oAddIn, aCustom)
                  m_oConnect.OnStartupComplete(aCustom)
              End Sub)
        Dim sProject As String = Path.Combine("Shop", "Shop.vbproj")

        m_oIde.Dte.ExecuteCommand("Edit.SelectAll", "")
        m_oIde.Events.BuildEvents.Raise(EnvDTE.vsBuildScope.vsBuildScopeSolution, EnvDTE.vsBuildAction.vsBuildActionBuild, (sProject, True))
        Assert.DoesNotContain("Building XML comments file", m_oIde.OutputText("Build"))

        m_oIde.Dte.ExecuteCommand("Build.BuildSolution", "")
        m_oIde.Events.BuildEvents.Raise(EnvDTE.vsBuildScope.vsBuildScopeSolution, EnvDTE.vsBuildAction.vsBuildActionBuild, (sProject, True))
        Assert.Equal("Building XML comments file for VB project Shop (by CodeSMART)... " & Environment.NewLine &
                     "This evaluation copy of CodeSMART has expired.", m_oIde.OutputText("Build"))
    End Sub

End Class
