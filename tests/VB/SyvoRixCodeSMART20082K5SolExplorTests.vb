Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K5.SolExplorer
Imports Xunit
Imports StandInIde = VisualStudioStandIn.StandInIde

''' <summary>
''' Part 080 (SyvoRix.CodeSMART2008_2K5.SolExplorer): the code explorer of CodeSMART 2008 for VS 2005/2008, through the
''' code explorer component (ObneMex.CSolutionExplorerClass) that the COM stand-ins create, on the stand-in IDE over a
''' folder that holds one VB source file. What the component's window does itself is tested with part 063.
''' </summary>
Public Class SyvoRixCodeSMART20082K5SolExplorTests
    Implements IDisposable

    Private Const ORDER As String = "Public Class Order" & vbCrLf & "    Public Function Sum(ByVal nTax As Decimal) As Decimal" & vbCrLf & "        Return nTax" & vbCrLf & "    End Function" & vbCrLf & "End Class" & vbCrLf
    Private Const TREE_MENU As String = "Code Explorer - by CodeSMART"
    Private Const NAVI_MENU As String = "Code Explorer Lower Panes - by CodeSMART"

    Private ReadOnly m_sFolder As String = IdeFolder("Order.vb", ORDER)
    Private ReadOnly m_oIde As StandInIde
    Private ReadOnly m_oAddIn As EnvDTE.AddIn
    Private ReadOnly m_oSolExp As SolutionExplorer
    Private ReadOnly m_oCloser As New Timer With {.Interval = 50}

    ''' <summary>An error that the part reports in a message box fails the test instead of waiting (the box is modal).</summary>
    Public Sub New()
        AddHandler m_oCloser.Tick, Sub()
                                       For Each oForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal).ToList()
                                           oForm.Close()
                                       Next
                                   End Sub
        m_oCloser.Start()
        ComStandIns.ComStandIns.Register()
        m_oIde = StandInIde.Open(m_sFolder)
        m_oAddIn = m_oIde.AddAddIn("AxtCs2008_2K5.Connect", Nothing)
        m_oSolExp = New SolutionExplorer(CType(m_oIde.Dte, EnvDTE.DTE), m_oAddIn)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oCloser.Stop()
        m_oCloser.Dispose()
        m_oSolExp.Shutdown()
        Directory.Delete(m_sFolder, True)
    End Sub

    Private Function Tree() As TreeView
        Dim oPane = CType(m_oSolExp.Window.Object, Control)
        Return CType(oPane.Controls.Find("tvwExplorer", True).Single(), TreeView)
    End Function

    Private Shared Function Nodes(ByVal oNodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return oNodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(Nodes(n.Nodes)))
    End Function

    Private Shared Sub MouseUp(ByVal oControl As Control, ByVal eButton As MouseButtons, ByVal oBounds As Drawing.Rectangle)
        oControl.GetType().GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oControl, {New MouseEventArgs(eButton, 1, oBounds.X + 2, oBounds.Y + 2, 0)})
    End Sub

    ''' <summary>Showing the explorer twice makes one window, whose tree lists the project's file and its code elements.</summary>
    <Fact>
    Public Sub ShowListsTheSolutionInOneWindow()
        m_oSolExp.Show()
        m_oSolExp.Show()

        Assert.Equal({"Order.vb", "Order", "Sum"}, Nodes(Tree().Nodes).Skip(2).Select(Function(n) n.Text).ToArray())
        Assert.Equal(1, m_oIde.ToolWindowsMade.Count(Function(w) w.Caption = TREE_MENU))
        Assert.True(m_oSolExp.IsVisible())
    End Sub

    ''' <summary>Select In Code selects the code of the tree's node; a command that isn't the explorer's creates nothing.</summary>
    <Fact>
    Public Sub SelectInCodeSelectsTheCodeOfTheNode()
        Assert.False(m_oSolExp.HandleCommand("Edit.SelectAll"))
        Assert.False(m_oSolExp.IsCreated())

        m_oSolExp.Show()
        Tree().SelectedNode = Nodes(Tree().Nodes).First(Function(n) n.Text = "Sum")

        Assert.True(m_oSolExp.HandleCommand("CodeExp_SelectInCode"))
        Assert.Equal("Public Function Sum(ByVal nTax As Decimal) As Decimal" & vbCrLf & "        Return nTax" & vbCrLf & "    End Function", CType(m_oIde.Dte.ActiveDocument.Selection, EnvDTE.TextSelection).Text)
    End Sub

    ''' <summary>The setup registers the explorer's commands and fills its menus; a second setup adds nothing twice.</summary>
    <Fact>
    Public Sub SetupFillsTheExplorerMenusOnce()
        For i As Integer = 1 To 2
            m_oSolExp.UISetup_AddCommands()
            m_oSolExp.UISetup_AddCommandbars()
        Next

        Assert.Equal(35, m_oIde.CommandNames.Count(Function(n) n.StartsWith("AxtCs2008_2K5.Connect.CodeExp_")))
        Assert.Equal(22, m_oIde.Controls(TREE_MENU).Count())
        Assert.Equal({"&Rebuild All", "&Close Solution"}, m_oIde.Controls("Code Explorer Area - by CodeSMART").Select(Function(c) c.Caption).ToArray())
        Assert.Equal({"&Open", "&Exclude From Project", "&Remove"}, m_oIde.Controls("Code Explorer File MultiSelection - by CodeSMART").Select(Function(c) c.Caption).ToArray())
    End Sub

    ''' <summary>The navigation pane's menu for a project's entry deletes a project, and offers neither the workbench nor a node to select.</summary>
    <Fact>
    Public Sub NaviPaneMenuOfAProjectEntry()
        m_oSolExp.UISetup_AddCommands()
        m_oSolExp.UISetup_AddCommandbars()
        m_oSolExp.Show()
        Dim oTree = Tree()
        MouseUp(oTree, MouseButtons.Left, oTree.Nodes(0).Nodes(0).Bounds)
        Dim oNavi = CType(oTree.Parent.Controls.Find("lvwNavi", True).Single(), ListView)

        MouseUp(oNavi, MouseButtons.Right, oNavi.Items(0).Bounds)

        Dim oMenu = m_oIde.Controls(NAVI_MENU).ToDictionary(Function(c) c.TooltipText)
        Assert.Equal("&Delete Project", oMenu("Delete the selected node").Caption)
        Assert.False(oMenu("Adds the selected node to Workbench").Visible)
        Assert.False(oMenu("Go to correspondent node in Code Explorer").Visible)
        Assert.Equal(1, m_oIde.CommandBars.Item(NAVI_MENU).PopupsShown)
    End Sub

End Class
