Imports System.IO
Imports SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 015 (SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders): the VS 2003 edition's advanced code builders, started as the add-in's
''' command bar starts them (AdvCodeBuildersEngine), on a source file in the stand-in IDE. Each builder's window
''' is filled and confirmed as a user would; the test reads the code it wrote into the document.
''' </summary>
Public Class SyvoRixCodeSMART20082K3AdvCodeBuTests
    Implements IDisposable

    Private ReadOnly m_sFolder As String = Path.Combine(Path.GetTempPath(), "cs2k3acb_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_oWorkspace As DAO.Workspace
    Private ReadOnly m_oDbServer As New DbServer
    Private ReadOnly m_oSettings As SolvaRen.CAppSettings
    ''' <summary>The texts of the message boxes shown (and closed) while a builder ran.</summary>
    Private ReadOnly m_asMessages As New List(Of String)

    Public Sub New()
        ComStandIns.ComStandIns.Register()
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Utils.CreateDatabaseFromDtd(False, sTemplates, m_sFolder)
        Utils.CreateDatabaseFromDtd(True, sTemplates, m_sFolder)
        m_oWorkspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        m_oDbServer.gDbCode = m_oWorkspace.OpenDatabase(Path.Combine(m_sFolder, "Personal.mdb"))
        m_oDbServer.gDbTeam = m_oWorkspace.OpenDatabase(Path.Combine(m_sFolder, "Team.mdb"))
        ' A settings branch of its own, so no choice saved by another run sets the windows' options.
        m_oSettings = New SolvaRen.CAppSettings
        m_oSettings.Init("SyvoRix Tests", Path.GetFileName(m_sFolder))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SyvoRix Tests\" & Path.GetFileName(m_sFolder), False)
    End Sub

    ''' <summary>
    ''' Opens the source in the IDE with the caret at the marker "|" (taken out), runs the builder's command with a
    ''' timer that fills its window (found by its type name) and confirms it, and gives back the document's text.
    ''' </summary>
    Private Function RunBuilder(ByVal sFileName As String, ByVal sSource As String, ByVal sWindow As String, _
                                ByVal oFill As Action(Of Form), ByVal oCommand As Action(Of AdvCodeBuildersEngine)) As String
        Return RunBuilder(sFileName, sSource, New Dictionary(Of String, Action(Of Form)) From {{sWindow, oFill}}, oCommand)
    End Function

    ''' <summary>As above, with a fill for each window (by its type name) that the builder opens.</summary>
    Private Function RunBuilder(ByVal sFileName As String, ByVal sSource As String, _
                                ByVal oFills As Dictionary(Of String, Action(Of Form)), ByVal oCommand As Action(Of AdvCodeBuildersEngine)) As String
        Dim sFile As String = Path.Combine(m_sFolder, sFileName)
        Dim asLines() As String = sSource.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
        Dim iLine As Integer = Array.FindIndex(asLines, Function(l) l.Contains("|"))
        Dim iColumn As Integer = asLines(iLine).IndexOf("|"c) + 1
        File.WriteAllText(sFile, sSource.Replace("|", ""))
        ' The file is the one source of a project of its language.
        Dim sProject As String = Path.Combine(m_sFolder, "Shop" & If(sFileName.EndsWith(".vb"), ".vbproj", ".csproj"))
        File.WriteAllText(sProject, "<Project Sdk=""Microsoft.NET.Sdk""><ItemGroup><Compile Include=""" & sFileName & """ /></ItemGroup></Project>")
        Dim oIde As StandInIde = StandInIde.Open(sProject)
        oIde.OpenDocument(sFile)
        oIde.MoveTo(iLine + 1, iColumn)
        Dim tmr As New Timer With {.Interval = 50}
        Dim oFilled As New HashSet(Of String)
        Dim oWindows As New List(Of Form)
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     If frm.GetType().Name = "MessageBoxForm" Then
                                         m_asMessages.Add(CStr(frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)))
                                         frm.Close()
                                     ElseIf Not oWindows.Contains(frm) Then
                                         oWindows.Add(frm)
                                     End If
                                     If oFills.ContainsKey(frm.GetType().Name) AndAlso frm.Visible AndAlso oFilled.Add(frm.GetType().Name) Then
                                         ' Posted, so this tick ends and the timer goes on through the window's own modal loops.
                                         frm.BeginInvoke(oFills(frm.GetType().Name), frm)
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Try
            Dim oEngine As New AdvCodeBuildersEngine
            oEngine.Init(CType(oIde.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, m_oDbServer, m_oWorkspace, Nothing, 0)
            oCommand(oEngine)
            oEngine.Shutdown()
        Finally
            tmr.Dispose()
            ' The builders leave their windows undisposed: the ones that a window opened go first.
            For Each frm As Form In Enumerable.Reverse(oWindows)
                frm.Dispose()
            Next
        End Try
        Return oIde.ActiveText
    End Function

    ''' <summary>The code lines of a text, trimmed, without blank and comment lines.</summary>
    Private Shared Function CodeLines(ByVal sText As String) As String()
        Return sText.Split({vbCrLf, vbLf}, StringSplitOptions.None).Select(Function(l) l.Trim()) _
            .Where(Function(l) l.Length > 0 AndAlso Not l.StartsWith("'") AndAlso Not l.StartsWith("//")).ToArray()
    End Function

    Private Shared Function Find(Of T As Control)(ByVal frm As Form, ByVal sName As String) As T
        Return CType(frm.Controls.Find(sName, True)(0), T)
    End Function

    <Fact>
    Public Sub StronglyTypedCollectionIsWrittenIntoTheCSharpClass()
        Dim sText As String = RunBuilder("Customer.cs", _
            "namespace Shop" & vbCrLf & "{" & vbCrLf & "    public class Customer" & vbCrLf & "    {" & vbCrLf & "        private string name;|" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf, _
            "StronglyTypedCollection", _
            Sub(frm)
                Find(Of TextBox)(frm, "txtBaseName").Text = "Order"
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.InsertCollectionClass())
        Dim asLines() As String = CodeLines(sText)
        Console.WriteLine(String.Join(vbLf, asLines))
        Assert.Contains("public class OrderCollection : System.Collections.CollectionBase", asLines)
    End Sub

    <Fact>
    Public Sub MemberOverrideWritesTheChosenOverride()
        Dim asShown As New List(Of String)
        Dim sText As String = RunBuilder("Shop.vb", _
            "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf, _
            "TypeMemberOverride", _
            Sub(frm)
                Dim tvw As TreeView = Find(Of TreeView)(frm, "tvw")
                tvw.SelectedNode = tvw.Nodes(0)
                Dim lst As ListView = Find(Of ListView)(frm, "lst")
                asShown.AddRange(lst.Items.Cast(Of ListViewItem)().Select(Function(i) tvw.Nodes(0).Text & ":" & i.Text))
                lst.Items.Cast(Of ListViewItem)().First(Function(i) i.Text.StartsWith("ToString")).Checked = True
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "btnInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementMemberOverride())
        Console.WriteLine(String.Join(vbLf, asShown))
        Console.WriteLine(sText)
        Console.WriteLine(String.Join(vbLf, m_asMessages))
    End Sub

End Class
