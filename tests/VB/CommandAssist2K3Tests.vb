Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports EnvDTE
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.Win32
Imports Xunit
Imports StandInIde = VisualStudioStandIn.StandInIde

''' <summary>
''' Part 067 (CommandAssist2K3): the repair and the removal of CodeSMART 2008's commands, its "- by CodeSMART"
''' toolbars and its CodeSMART menu in Visual Studio .NET 2002 and 2003, run through the program's Sub Main, on the
''' stand-in IDE that CreateObject("VisualStudio.DTE.7" or "7.1") hands out and with the keys the installers leave
''' in Mono's registry. The program is run from its assembly, as the copies share namespace and class names.
''' </summary>
Public Class CommandAssist2K3Tests
    Implements IDisposable

    Private Const ADDIN_KEY As String = "Software\Microsoft\VisualStudio\{0}\AddIns\AxtCs2008_2K3.Connect"
    Private Const TOOLBARS_KEY As String = "Software\SyvoRix\CodeSMART 2009 for VS.NET\VS2003\Settings\Toolbars"

    Private ReadOnly m_oIde As StandInIde
    ''' <summary>The captions of the message boxes that showed (each is closed as it shows).</summary>
    Private ReadOnly m_oMessages As New List(Of String)

    Public Sub New()
        m_oIde = StandInIde.Open(IdeFolder())
        StandInIde.Running = m_oIde
        ' Visual Studio .NET 2002 and 2003 are installed, and CodeSMART is registered to load (and preload its
        ' commands) at the start of both.
        For Each sVersion As String In {"7.0", "7.1"}
            Registry.LocalMachine.CreateSubKey("Software\Microsoft\VisualStudio\" & sVersion & "\Setup").Close()
            Using oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(String.Format(ADDIN_KEY, sVersion))
                oKey.SetValue("LoadBehavior", 1)
                oKey.SetValue("CommandPreload", 1)
            End Using
        Next
        Using oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(TOOLBARS_KEY)
            oKey.SetValue("Initialized", 1)
        End Using
        ' What the add-in made at its first start (as 016 and 017 make them): its "&CodeSMART" menu on the menu bar,
        ' a toolbar, its commands on both; and another add-in's command.
        Dim oCommands As Commands = m_oIde.Dte.Commands
        Dim oBars As CommandBars = CType(m_oIde.Dte.CommandBars, CommandBars)
        Dim aContext As Object() = Nothing
        Dim oAddIn As AddIn = m_oIde.AddAddIn("AxtCs2008_2K3.Connect", Nothing)
        Dim oMenu As Object = oCommands.AddCommandBar("&CodeSMART", vsCommandBarType.vsCommandBarTypeMenu, oBars("MenuBar"), 1)
        Dim oToolbar As Object = oCommands.AddCommandBar("Code Edit Tools - by CodeSMART", vsCommandBarType.vsCommandBarTypeToolbar, Nothing, 1)
        For Each sName As String In {"XmlComment", "FindReferences"}
            oCommands.AddNamedCommand(oAddIn, sName, sName, sName, False, 1, aContext, 3).AddControl(If(sName = "XmlComment", oToolbar, oMenu), 1)
        Next
        oCommands.AddNamedCommand(m_oIde.AddAddIn("Other.Connect", Nothing), "Tool", "Tool", "Tool", False, 1, aContext, 3).AddControl(oBars("Tools"), 1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StandInIde.Running = Nothing
        For Each sVersion As String In {"7.0", "7.1"}
            Registry.LocalMachine.DeleteSubKey("Software\Microsoft\VisualStudio\" & sVersion & "\Setup", False)
            Registry.CurrentUser.DeleteSubKey(String.Format(ADDIN_KEY, sVersion), False)
        Next
        Registry.CurrentUser.DeleteSubKey(TOOLBARS_KEY, False)
    End Sub

    ''' <summary>
    ''' Runs the program's Sub Main with the switches; once its window shows, Act works on it. Other windows
    ''' (its message boxes) are closed as they show.
    ''' </summary>
    Private Sub RunCommandAssist(ByVal Act As Action(Of Form), ByVal ParamArray aSwitches() As String)
        Dim bActed As Boolean = False
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
                                        If oForm.GetType().Name <> "Form1" Then
                                            ' Its message boxes are modal; a window an earlier test left open isn't.
                                            If Not oForm.Modal Then Continue For
                                            m_oMessages.Add(oForm.Text)
                                            oForm.Close()
                                        ElseIf Act IsNot Nothing AndAlso Not bActed Then
                                            bActed = True
                                            ' Later, from the window's queue; a window that Act leaves open is closed.
                                            Dim oWindow As Form = oForm
                                            oWindow.BeginInvoke(New MethodInvoker(Sub()
                                                                                      Try
                                                                                          Act(oWindow)
                                                                                      Finally
                                                                                          If oWindow.Visible Then oWindow.Close()
                                                                                      End Try
                                                                                  End Sub))
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        Try
            Dim sProgram As String = Path.Combine(Path.GetDirectoryName(GetType(CommandAssist2K3Tests).Assembly.Location), "CommandAssist2K3.exe")
            Assembly.LoadFrom(sProgram).EntryPoint.Invoke(Nothing, New Object() {aSwitches})
        Finally
            oTimer.Dispose()
        End Try
    End Sub

    Private Function RegistryValue(ByVal sKey As String, ByVal sName As String) As Object
        Using oKey As RegistryKey = Registry.CurrentUser.OpenSubKey(sKey)
            Return oKey.GetValue(sName)
        End Using
    End Function

    ''' <summary>Checks that the add-in's commands, toolbar and menu are gone, and the other add-in's are kept.</summary>
    Private Sub AssertTheAddInsUserInterfaceIsGone()
        Assert.Equal({"Other.Connect.Tool"}, m_oIde.CommandNames)
        Assert.DoesNotContain(m_oIde.CommandBarNames, Function(s) s.EndsWith("CodeSMART"))
        Assert.Empty(m_oIde.Controls("MenuBar"))
        Assert.Equal({"Tool"}, m_oIde.Controls("Tools").Select(Function(c) c.Caption))
    End Sub

    <Fact>
    Public Sub TheUnattendedRepairDeletesTheAddInsCommandsBarsAndMenuThenLetsItLoadAndPreloadItsCommandsAtTheNextStart()
        Assert.Equal({"AxtCs2008_2K3.Connect.XmlComment", "AxtCs2008_2K3.Connect.FindReferences", "Other.Connect.Tool"}, m_oIde.CommandNames)
        Assert.Equal({"&CodeSMART"}, m_oIde.Controls("MenuBar").Select(Function(c) c.Caption))

        RunCommandAssist(Nothing, "/devenv71", "/repair")

        AssertTheAddInsUserInterfaceIsGone()
        Assert.Equal(1, RegistryValue(String.Format(ADDIN_KEY, "7.1"), "LoadBehavior"))
        Assert.Equal(1, RegistryValue(String.Format(ADDIN_KEY, "7.1"), "CommandPreload"))
        Assert.Equal(0, RegistryValue(TOOLBARS_KEY, "Initialized"))
        Assert.Empty(m_oMessages)
    End Sub

    <Fact>
    Public Sub RemoveInTheWindowForVisualStudioNet2002DeletesTheAddInsCommandsBarsAndMenuAndLeavesItNotLoadedThere()
        Dim aListed As String() = Nothing
        RunCommandAssist(Sub(oForm)
                             Dim oList As ListView = CType(oForm.Controls.Find("lvwListView1", True).Single(), ListView)
                             aListed = oList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                             ' Checking the item enables Remove.
                             oList.Items(0).Checked = True
                             CType(oForm.Controls.Find("btnRemoVe", True).Single(), Button).PerformClick()
                         End Sub)

        Assert.Equal({"Visual Studio .NET 2002", "Visual Studio .NET 2003"}, aListed)
        AssertTheAddInsUserInterfaceIsGone()
        Assert.Equal(0, RegistryValue(String.Format(ADDIN_KEY, "7.0"), "LoadBehavior"))
        Assert.Equal(0, RegistryValue(String.Format(ADDIN_KEY, "7.0"), "CommandPreload"))
        Assert.Equal(1, RegistryValue(String.Format(ADDIN_KEY, "7.1"), "LoadBehavior"))
        Assert.Equal(1, RegistryValue(TOOLBARS_KEY, "Initialized"))
        Assert.Equal({"Command Assist"}, m_oMessages)
    End Sub

    <Fact>
    Public Sub AnUnknownVersionSwitchShowsTheSyntaxAndChangesNothing()
        RunCommandAssist(Nothing, "/devenv80", "/repair")

        Assert.Equal({"CodeSMART Command Assist"}, m_oMessages)
        Assert.Equal(3, m_oIde.CommandNames.Count())
        Assert.Equal(1, RegistryValue(String.Format(ADDIN_KEY, "7.1"), "LoadBehavior"))
        Assert.Equal(1, RegistryValue(TOOLBARS_KEY, "Initialized"))
    End Sub

End Class
