Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.Win32
Imports Xunit
Imports StandInIde = VisualStudioStandIn.StandInIde

''' <summary>
''' Part 074 (CommandAssist10): the repair and the removal of CodeSMART 10's commands in Visual Studio 2010, run
''' through the program's Sub Main, on the stand-in IDE that CreateObject("VisualStudio.DTE.10.0") hands out and
''' with the keys the installers leave in Mono's registry. The program is run from its assembly, because the two
''' other copies (058, 067) have the same namespace and class names.
''' </summary>
Public Class CommandAssist10Tests
    Implements IDisposable

    Private Const SETUP_KEY As String = "Software\Microsoft\VisualStudio\10.0\Setup"
    Private Const ADDIN_KEY As String = "Software\Microsoft\VisualStudio\10.0\AddIns\AxtCS10.Connect"
    Private Const TOOLBARS_KEY As String = "Software\SyvoRix\CodeSMART 10\Settings\Toolbars"

    Private ReadOnly m_oIde As StandInIde
    ''' <summary>The captions of the message boxes that showed (each is closed as it shows).</summary>
    Private ReadOnly m_oMessages As New List(Of String)

    Public Sub New()
        m_oIde = StandInIde.Open(IdeFolder())
        StandInIde.Running = m_oIde
        ' Visual Studio 2010 is installed, and CodeSMART 10 is registered to load at its start.
        Registry.LocalMachine.CreateSubKey(SETUP_KEY).Close()
        Using oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(ADDIN_KEY)
            oKey.SetValue("LoadBehavior", 1)
        End Using
        Using oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(TOOLBARS_KEY)
            oKey.SetValue("Initialized", 1)
        End Using
        ' What the add-in made at its first start: its commands on its menu; and another add-in's command.
        Dim oCommands As Commands2 = CType(m_oIde.Dte.Commands, Commands2)
        Dim oBars As CommandBars = CType(m_oIde.Dte.CommandBars, CommandBars)
        Dim aContext As Object() = Nothing
        Dim oAddIn As AddIn = m_oIde.AddAddIn("AxtCS10.Connect", Nothing)
        Dim oMenu As Object = oCommands.AddCommandBar("CodeSMART", vsCommandBarType.vsCommandBarTypePopup, oBars("MenuBar"), 1)
        For Each sName As String In {"XmlComment", "FindReferences"}
            oCommands.AddNamedCommand2(oAddIn, sName, sName, sName, True, 1, aContext).AddControl(oMenu, 1)
        Next
        oCommands.AddNamedCommand2(m_oIde.AddAddIn("Other.Connect", Nothing), "Tool", "Tool", "Tool", True, 1, aContext).AddControl(oBars("Tools"), 1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StandInIde.Running = Nothing
        Registry.LocalMachine.DeleteSubKey(SETUP_KEY, False)
        Registry.CurrentUser.DeleteSubKey(ADDIN_KEY, False)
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
                                            ' Later, from the window's queue: the timer doesn't tick again while its Tick runs.
                                            ' A window that Act leaves open is closed, so that its modal loop ends.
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
            Dim sProgram As String = Path.Combine(Path.GetDirectoryName(GetType(CommandAssist10Tests).Assembly.Location), "CommandAssist10.exe")
            Assembly.LoadFrom(sProgram).EntryPoint.Invoke(Nothing, New Object() {aSwitches})
        Finally
            oTimer.Dispose()
        End Try
    End Sub

    Private Function ControlCaptions(ByVal sBar As String) As String()
        Return m_oIde.Controls(sBar).Select(Function(c) c.Caption).ToArray()
    End Function

    Private Function RegistryValue(ByVal sKey As String, ByVal sName As String) As Object
        Using oKey As RegistryKey = Registry.CurrentUser.OpenSubKey(sKey)
            Return oKey.GetValue(sName)
        End Using
    End Function

    <Fact>
    Public Sub TheUnattendedRepairDeletesTheAddInsCommandsThenLetsItLoadAndRemakeItsBarsAtTheNextStart()
        Assert.Equal({"AxtCS10.Connect.XmlComment", "AxtCS10.Connect.FindReferences", "Other.Connect.Tool"}, m_oIde.CommandNames)
        Assert.Equal({"FindReferences", "XmlComment"}, ControlCaptions("CodeSMART"))

        ' The switches are read in any case.
        RunCommandAssist(Nothing, "/DevEnv10", "/Repair")

        Assert.Equal({"Other.Connect.Tool"}, m_oIde.CommandNames)
        Assert.Empty(ControlCaptions("CodeSMART"))
        Assert.Equal({"Tool"}, ControlCaptions("Tools"))
        Assert.Equal(1, RegistryValue(ADDIN_KEY, "LoadBehavior"))
        Assert.Equal(0, RegistryValue(TOOLBARS_KEY, "Initialized"))
        Assert.Empty(m_oMessages)
    End Sub

    <Fact>
    Public Sub RemoveInTheWindowDeletesTheAddInsCommandsAndLeavesItNotLoaded()
        Dim aListed As String() = Nothing
        RunCommandAssist(Sub(oForm)
                             Dim oList As ListView = CType(oForm.Controls.Find("lvwListView1", True).Single(), ListView)
                             aListed = oList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                             oList.Items(0).Checked = True
                             CType(oForm.Controls.Find("btnRemove", True).Single(), Button).PerformClick()
                         End Sub)

        Assert.Equal({"Visual Studio 2010"}, aListed)
        Assert.Equal({"Other.Connect.Tool"}, m_oIde.CommandNames)
        Assert.Empty(ControlCaptions("CodeSMART"))
        Assert.Equal(0, RegistryValue(ADDIN_KEY, "LoadBehavior"))
        Assert.Equal(1, RegistryValue(TOOLBARS_KEY, "Initialized"))
        Assert.Equal({"Command Assist"}, m_oMessages)
    End Sub

    <Fact>
    Public Sub AnUnknownVersionSwitchShowsTheSyntaxAndChangesNothing()
        RunCommandAssist(Nothing, "/devenv9", "/repair")

        Assert.Equal({"CodeSMART Command Assist"}, m_oMessages)
        Assert.Equal(3, m_oIde.CommandNames.Count())
        Assert.Equal(1, RegistryValue(ADDIN_KEY, "LoadBehavior"))
        Assert.Equal(1, RegistryValue(TOOLBARS_KEY, "Initialized"))
    End Sub

    <Fact>
    Public Sub RepairInTheWindowOfTwoVersionsRunsASessionOfEachOnce()
        ' Visual Studio 2012 is installed too; both versions share the one stand-in IDE.
        Const SETUP_KEY_11 As String = "Software\Microsoft\VisualStudio\11.0\Setup"
        Registry.LocalMachine.CreateSubKey(SETUP_KEY_11).Close()
        Dim iSessions As Integer = 0
        AddHandler m_oIde.Events.DTEEvents.OnBeginShutdown, Sub() iSessions += 1
        Try
            RunCommandAssist(Sub(oForm)
                                 Dim oList As ListView = CType(oForm.Controls.Find("lvwListView1", True).Single(), ListView)
                                 For Each oItem As ListViewItem In oList.Items
                                     oItem.Checked = True
                                 Next
                                 CType(oForm.Controls.Find("btnRepair", True).Single(), Button).PerformClick()
                             End Sub)
        Finally
            Registry.LocalMachine.DeleteSubKey(SETUP_KEY_11, False)
        End Try

        Assert.Equal(2, iSessions)
        Assert.Equal({"Other.Connect.Tool"}, m_oIde.CommandNames)
        Assert.Equal(1, RegistryValue(ADDIN_KEY, "LoadBehavior"))
    End Sub

End Class
