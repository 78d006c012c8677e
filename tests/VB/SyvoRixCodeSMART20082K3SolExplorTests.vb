Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K3.SolExplorer
Imports Xunit
Imports StandInIde = VisualStudioStandIn.StandInIde

''' <summary>
''' Part 063 (SyvoRix.CodeSMART2008_2K3.SolExplorer): the code explorer of CodeSMART 2008 for VS 2003, through the code
''' explorer component (RalbeVel.CSolutionExplorerClass) that the COM stand-ins create, on the stand-in IDE over a folder
''' that holds one VB source file.
''' </summary>
Public Class SyvoRixCodeSMART20082K3SolExplorTests
    Implements IDisposable

    Private Const ORDER As String = "Public Class Order" & vbCrLf & "    Public Total As Decimal" & vbCrLf & "    Public Function Sum(ByVal nTax As Decimal) As Decimal" & vbCrLf & "        Return Total + nTax" & vbCrLf & "    End Function" & vbCrLf & "End Class" & vbCrLf
    ''' <summary>
    ''' The tree menu's caption is also the caption of the explorer's tool window, which Tree looks
    ''' it up by. The other two captions name the command bars whose controls and popups the tests
    ''' read.
    ''' </summary>
    Private Const TREE_MENU As String = "Code Explorer - by CodeSMART"
    Private Const AREA_MENU As String = "Code Explorer Area - by CodeSMART"
    Private Const NAVI_MENU As String = "Code Explorer Lower Panes - by CodeSMART"

    ''' <summary>
    ''' Field initializers run before the constructor body, so the folder with Order.vb exists by
    ''' the time StandInIde.Open gets it. Dispose deletes it with everything in it.
    ''' </summary>
    Private ReadOnly m_sFolder As String = IdeFolder("Order.vb", ORDER)
    ''' <summary>
    ''' The project takes the folder's last path segment as its name. The expected FullPaths and the
    ''' node clicked in the navigation test are built from it.
    ''' </summary>
    Private ReadOnly m_sProject As String = Path.GetFileName(m_sFolder)
    Private ReadOnly m_oIde As StandInIde
    Private ReadOnly m_oAddIn As EnvDTE.AddIn
    Private ReadOnly m_oSolExp As SolutionExplorer
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own watcher, and Dispose
    ''' stops it. A Windows Forms timer ticks only while a message loop runs, and a modal box runs
    ''' its own loop, so the timer still fires while a box blocks the test.
    ''' </summary>
    Private ReadOnly m_oCloser As New Timer With {.Interval = 50}

    ''' <summary>An error that the part reports in a message box fails the test instead of waiting (the box is modal).</summary>
    Public Sub New()
        AddHandler m_oCloser.Tick, Sub()
                                       ' ToList takes a snapshot, because closing a form changes
                                       ' Application.OpenForms while the loop walks it. Only
                                       ' visible modal forms are closed, so the explorer's own
                                       ' tool window is left alone.
                                       For Each oForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal).ToList()
                                           oForm.Close()
                                       Next
                                   End Sub
        ' The watcher starts before registration and setup, so a box raised while the add-in
        ' starts is closed as well.
        m_oCloser.Start()
        ComStandIns.ComStandIns.Register()
        m_oIde = StandInIde.Open(m_sFolder)
        m_oAddIn = m_oIde.AddAddIn("AxtCs2008_2K3.Connect", Nothing)
        ' The button faces are initialised with the add-in before the explorer is built, because
        ' its tool window takes its tab picture from them.
        SyvoRix.CodeSMART2008_2K3.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Init(m_oIde.Dte, m_oAddIn, New SolvaRen.CAppSettings())
        m_oSolExp = New SolutionExplorer(CType(m_oIde.Dte, EnvDTE.DTE), m_oAddIn)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oCloser.Stop()
        m_oCloser.Dispose()
        ' The timer is stopped before Shutdown so that it cannot close anything during teardown.
        ' Shutdown comes before the folder is deleted, while the files can still be in use.
        m_oSolExp.Shutdown()
        Directory.Delete(m_sFolder, True)
    End Sub

    Private Function Tree() As TreeView
        ' Single throws when the IDE has made no window with that caption, or more than one. So
        ' Tree fails before Show, and it proves that Show makes only one window.
        Dim oPane = CType(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = TREE_MENU).Object, Control)
        ' Find searches the pane's controls at every depth for the tree by its control name.
        Return CType(oPane.Controls.Find("tvwExplorer", True).Single(), TreeView)
    End Function

    Private Shared Function Nodes(ByVal oNodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Flattens the tree in pre-order, so each node comes before its descendants. That is the
        ' order the first test expects its FullPaths in.
        Return oNodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(Nodes(n.Nodes)))
    End Function

    Private Shared Sub MouseUp(ByVal oControl As Control, ByVal eButton As MouseButtons, ByVal nX As Integer, ByVal nY As Integer)
        ' OnMouseUp is protected, so reflection calls it to raise the control's MouseUp handling
        ' without real input. The event args carry one click and a wheel delta of zero.
        oControl.GetType().GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oControl, {New MouseEventArgs(eButton, 1, nX, nY, 0)})
    End Sub

    Private Shared Sub Click(ByVal oTree As TreeView, ByVal sNode As String, ByVal eButton As MouseButtons)
        ' The first node in pre-order with that text is taken, so a duplicate text always resolves
        ' to the earlier node. The click lands 2 pixels inside the node's top-left corner.
        Dim oBounds = Nodes(oTree.Nodes).First(Function(n) n.Text = sNode).Bounds
        MouseUp(oTree, eButton, oBounds.X + 2, oBounds.Y + 2)
    End Sub

    ''' <summary>The explorer makes one window, whose tree holds the solution, its project, the file and its code elements.</summary>
    <Fact>
    Public Sub ShowListsTheProjectItemsAndCodeElementsInOneWindow()
        m_oSolExp.Show()
        ' Show is called twice on purpose. Tree's Single then proves that the second call reuses
        ' the window instead of making another.
        m_oSolExp.Show()

        Dim sRoot As String = "Solution '" & m_sProject & "'"
        ' FullPath joins the texts with the tree's path separator, a backslash by default. This
        ' gives the six paths from the solution root down to the class's two members.
        Assert.Equal({sRoot, sRoot & "\" & m_sProject, sRoot & "\" & m_sProject & "\Order.vb", sRoot & "\" & m_sProject & "\Order.vb\Order", sRoot & "\" & m_sProject & "\Order.vb\Order\Total", sRoot & "\" & m_sProject & "\Order.vb\Order\Sum"},
                     Nodes(Tree().Nodes).Select(Function(n) n.FullPath).ToArray())
        Assert.True(m_oSolExp.IsVisible())
    End Sub

    ''' <summary>A command of the explorer's menu selects the code of the node; another add-in's command is not its own and makes nothing.</summary>
    <Fact>
    Public Sub SelectInCodeSelectsTheCodeOfTheNode()
        ' Before Show, a command that belongs to another add-in returns False. Handling it must
        ' not create the window either.
        Assert.False(m_oSolExp.HandleCommand("Edit.SelectAll"))
        Assert.False(m_oSolExp.IsCreated())

        m_oSolExp.Show()
        ' Setting SelectedNode directly stands in for a user's selection of the Sum node.
        Tree().SelectedNode = Nodes(Tree().Nodes).First(Function(n) n.Text = "Sum")

        Assert.True(m_oSolExp.HandleCommand("CodeExp_SelectInCode"))
        ' The selection starts at the function's first keyword rather than at its line's
        ' indentation, and it ends at End Function without the line break.
        Assert.Equal("Public Function Sum(ByVal nTax As Decimal) As Decimal" & vbCrLf & "        Return Total + nTax" & vbCrLf & "    End Function", CType(m_oIde.Dte.ActiveDocument.Selection, EnvDTE.TextSelection).Text)
    End Sub

    ''' <summary>The add-in's setup registers the commands and fills the explorer's menus; a second setup adds nothing twice.</summary>
    <Fact>
    Public Sub SetupFillsTheExplorerMenusOnce()
        m_oSolExp.Show()
        ' Each pass builds a separate explorer on the same IDE and add-in. So the second setup
        ' finds the commands and controls already there, and the counts below show that nothing
        ' was added twice.
        For i As Integer = 1 To 2
            Dim oSetup As New SolutionExplorer(CType(m_oIde.Dte, EnvDTE.DTE), m_oAddIn)
            oSetup.UISetup_AddCommands()
            oSetup.UISetup_AddCommandbars()
            oSetup.Shutdown()
        Next

        ' Only the explorer's commands are counted, the ones whose full names start with the
        ' add-in's prefix and "CodeExp_".
        Assert.Equal(33, m_oIde.CommandNames.Count(Function(n) n.StartsWith("AxtCs2008_2K3.Connect.CodeExp_")))
        Assert.Equal({"Go To &Start Point", "Go To &End Point", "Go To &Declaration", "Go To &Implementation", "Se&lect In Code", "Build 'Code &Flow' nodes", "Insert Simple &Class...", "Insert Custom &Attribute Class...", "Insert Custom &Exception Class...", "Implement &Interface...", "Implement Object &Construction and Destruction...", "Implement Common Object &Operations...", "Implement Member O&verride...", "Add New &Property...", "Add New &Method...", "Cu&t", "C&opy", "&Delete", "Add to &Workbench", "&Refresh"},
                     m_oIde.Controls(TREE_MENU).Select(Function(c) c.Caption).ToArray())
        Assert.Equal({"&View Code", "Select &Node in Code Explorer", "&Mark Node", "&Unmark Node", "&Delete", "&Clear Pane", "Add To &Workbench"}, m_oIde.Controls(NAVI_MENU).Select(Function(c) c.Caption).ToArray())
        Assert.Equal({"&Rebuild All", "&Close Solution"}, m_oIde.Controls(AREA_MENU).Select(Function(c) c.Caption).ToArray())
        Assert.Equal({"&Open", "&Exclude From Project", "&Remove"}, m_oIde.Controls("Code Explorer File MultiSelection - by CodeSMART").Select(Function(c) c.Caption).ToArray())
    End Sub

    ''' <summary>The navigation pane's menu fits the entry right-clicked: a project's is deleted as a project and not added to the workbench; a marked one can only be unmarked.</summary>
    <Fact>
    Public Sub NaviPaneMenuFitsTheClickedEntry()
        m_oSolExp.Show()
        m_oSolExp.UISetup_AddCommands()
        m_oSolExp.UISetup_AddCommandbars()
        Dim oTree = Tree()
        Click(oTree, "Sum", MouseButtons.Left)
        Click(oTree, m_sProject, MouseButtons.Left)
        Dim oNavi = CType(oTree.Parent.Controls.Find("lvwNavi", True).Single(), ListView)
        ' The indices follow the captions checked for this menu in the setup test: 1 is Select
        ' Node, 2 Mark Node, 3 Unmark Node, 4 Delete and 6 Add To Workbench.
        Dim oMenu = m_oIde.Controls(NAVI_MENU).ToList()

        MouseUp(oNavi, MouseButtons.Right, oNavi.Items(0).Bounds.X + 2, oNavi.Items(0).Bounds.Y + 2)
        ' On the project entry, Select Node and Add To Workbench are hidden, Mark is enabled and
        ' Unmark disabled. This shows item 0 is the project, the entry clicked last.
        Assert.Equal({"&Delete Project", "False", "False", "True", "False"}, {oMenu(4).Caption, oMenu(1).Visible.ToString(), oMenu(6).Visible.ToString(), oMenu(2).Enabled.ToString(), oMenu(3).Enabled.ToString()})

        Assert.True(m_oSolExp.HandleCommand("CodeExp_MarkNode"))
        MouseUp(oNavi, MouseButtons.Right, oNavi.Items(0).Bounds.X + 2, oNavi.Items(0).Bounds.Y + 2)
        ' After marking, the same entry has Mark disabled and Unmark enabled.
        Assert.Equal({"&Delete Project", "False", "True"}, {oMenu(4).Caption, oMenu(2).Enabled.ToString(), oMenu(3).Enabled.ToString()})
        MouseUp(oNavi, MouseButtons.Right, oNavi.Items(1).Bounds.X + 2, oNavi.Items(1).Bounds.Y + 2)
        ' On item 1, the unmarked Sum entry, every item is back to its default state. So the menu
        ' is refitted on each right-click instead of keeping the project's state.
        Assert.Equal({"&Delete", "True", "True", "True", "False"}, {oMenu(4).Caption, oMenu(1).Visible.ToString(), oMenu(6).Visible.ToString(), oMenu(2).Enabled.ToString(), oMenu(3).Enabled.ToString()})
        ' Three right-clicks, three popups of the navigation menu.
        Assert.Equal(3, m_oIde.CommandBars.Item(NAVI_MENU).PopupsShown)
    End Sub

    ''' <summary>A right-click below the nodes shows the menu of the explorer's empty area.</summary>
    <Fact>
    Public Sub RightClickBelowTheNodesShowsTheAreaMenu()
        m_oSolExp.Show()
        ' The point is 2 pixels above the tree's bottom edge at its left side, where the test
        ' expects no node row.
        MouseUp(Tree(), MouseButtons.Right, 2, Tree().Height - 2)

        Assert.Equal(1, m_oIde.CommandBars.Item(AREA_MENU).PopupsShown)
    End Sub

    ''' <summary>Synchronizing shows the active document's node in the tree.</summary>
    <Fact>
    Public Sub SynchronizeViewSelectsTheActiveDocument()
        m_oIde.OpenDocument(Path.Combine(m_sFolder, "Order.vb"))
        ' Runs after the file is open, so an active document exists for the view to follow.
        m_oSolExp.SynchronizeView()

        Assert.Equal("Order.vb", Tree().SelectedNode.Text)
    End Sub

End Class
