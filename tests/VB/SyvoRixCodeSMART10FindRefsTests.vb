Imports System.ComponentModel.Design
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports DraraRen
Imports SyvoRix.CodeSMART10.FindRefs
Imports SyvoRix.CodeSMART10.Globals
Imports Xunit
Imports StandInIde = VisualStudioStandIn.StandInIde

''' <summary>
''' Part 054 (SyvoRix.CodeSMART10.FindRefs): find references and the bookmarks browser as the add-in drives them,
''' through the browser components (PelveRix.CBrowserClass, SynoLia.CBrowserClass) that the COM stand-ins create, on
''' the stand-in IDE over two VB source files and a C# form.
''' </summary>
Public Class SyvoRixCodeSMART10FindRefsTests
    Implements IDisposable

    Private Const ORDER As String = "Public Class Order" & vbCrLf & "    Public Total As Decimal" & vbCrLf & "End Class" & vbCrLf
    ''' <summary>
    ''' "Total" in "Return oOrder.Total" starts at column 23. On the second line, the type name
    ''' "Order" starts at column 41.
    ''' </summary>
    Private Const INVOICE As String = "Public Class Invoice" & vbCrLf & "    Public Function Sum(ByVal oOrder As Order) As Decimal" & vbCrLf & "        Return oOrder.Total" & vbCrLf & "    End Function" & vbCrLf & "End Class" & vbCrLf

    ''' <summary>
    ''' "btnSave" starts at column 20 of the fourth line and at column 9 of the eighth and ninth
    ''' lines.
    ''' </summary>
    Private Const EDITOR As String = "using System.Windows.Forms;" & vbCrLf & "public class Editor : Form" & vbCrLf & "{" & vbCrLf & "    private Button btnSave;" & vbCrLf & "    private Button btnClose;" & vbCrLf & "    public Editor()" & vbCrLf & "    {" & vbCrLf & "        btnSave = new Button();" & vbCrLf & "        btnSave.Text = ""Save"";" & vbCrLf & "        btnClose = new Button();" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf

    Private ReadOnly m_sAppName As String = "CodeSMART 10 FindRefs Tests " & Guid.NewGuid().ToString("N")
    Private ReadOnly m_oHKCU As CAppSettings
    Private ReadOnly m_oHKLM As CAppSettings
    ''' <summary>
    ''' Made as a field initializer, before the constructor opens the IDE on the folder's three
    ''' files.
    ''' </summary>
    Private ReadOnly m_sFolder As String = IdeFolder("Order.vb", ORDER, "Invoice.vb", INVOICE, "Editor.cs", EDITOR)
    Private ReadOnly m_oIde As StandInIde
    Private ReadOnly m_oAddin As EnvDTE.AddIn
    Private ReadOnly m_oXRefs As CrossReferences
    Private ReadOnly m_oBmk As BookmarksBrowser

    Public Sub New()
        ComStandIns.ComStandIns.Register()
        m_oHKCU = NewSettings(ESettingsRoot.eSettingsRoot_HKeyCurrentUser)
        m_oHKLM = NewSettings(ESettingsRoot.eSettingsRoot_HKeyLocalMachine)
        m_oIde = StandInIde.Open(m_sFolder)
        ' Both browsers share this add-in object, and the menu button added in the grouping test
        ' uses it too.
        m_oAddin = m_oIde.AddAddIn("AxtCS10.Connect", Nothing)
        m_oXRefs = New CrossReferences(m_oIde.Dte, m_oAddin, m_oHKCU, m_oHKLM, Nothing)
        m_oBmk = New BookmarksBrowser(m_oIde.Dte, m_oAddin, m_oHKCU, m_oHKLM, Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oXRefs.Shutdown()
        m_oBmk.Shutdown()
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SyvoRix\" & m_sAppName, False)
        Directory.Delete(m_sFolder, True)
    End Sub

    Private Function NewSettings(ByVal eRoot As ESettingsRoot) As CAppSettings
        Dim oSettings As CAppSettings = New CAppSettingsClass()
        oSettings.RootKey = eRoot
        oSettings.MainBranch = "Software"
        oSettings.CompanyName = "SyvoRix"
        oSettings.AppName = m_sAppName
        Return oSettings
    End Function

    Private Function List(ByVal sCaption As String) As ListView
        ' Takes the last tool window whose caption starts with sCaption, so a pane made again is
        ' the one read.
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith(sCaption)).Object, Control)
        Return CType(oPane.Controls.Find("lvwResults", True).Single(), ListView)
    End Function

    ''' <summary>The rows of a result pane: file name, line, the third column and the text.</summary>
    Private Function Rows(ByVal sCaption As String) As String()
        Return List(sCaption).Items.Cast(Of ListViewItem)().Select(Function(i) Path.GetFileName(i.SubItems(0).Text) & ":" & i.SubItems(1).Text & ":" & i.SubItems(2).Text & ":" & i.SubItems(3).Text).ToArray()
    End Function

    Private Function FilePath(ByVal sName As String) As String
        Return Path.Combine(m_sFolder, sName)
    End Function

    <Fact>
    Public Sub FindReferencesListsTheNameAtTheCaretInBothFiles()
        m_oIde.OpenDocument(FilePath("Invoice.vb"))
        ' Column 25 is inside "Total" in "Return oOrder.Total".
        m_oIde.MoveTo(3, 25)

        m_oXRefs.BrowseRefs(False)

        ' "Total" is found both where it is declared and where it is used, in both files.
        Assert.Equal({"Invoice.vb:3:23:Return oOrder.Total", "Order.vb:2:12:Public Total As Decimal"}, Rows("Find References"))
        Assert.True(m_oXRefs.IsVisible())
    End Sub

    ''' <summary>On a form's designer, find references lists those of the control selected there.</summary>
    <Fact>
    Public Sub FindReferencesOnADesignerListsTheSelectedControls()
        ' Opening Editor.cs in the designer view gives a designer host, whose selection the
        ' browser reads.
        Dim oHost = CType(m_oIde.Dte.Solution.FindProjectItem(FilePath("Editor.cs")).Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)
        ' The root component is named after the class, so its controls map to code in Editor.cs.
        oHost.RootComponent.Site.Name = "Editor"
        Dim oButton = oHost.CreateComponent(GetType(Button), "btnSave")
        ' With only btnSave selected, the rows list btnSave's three occurrences and none of
        ' btnClose's.
        CType(oHost.GetService(GetType(ISelectionService)), ISelectionService).SetSelectedComponents({oButton})

        m_oXRefs.BrowseRefs(False)

        Assert.Equal({"Editor.cs:4:20:private Button btnSave;", "Editor.cs:8:9:btnSave = new Button();", "Editor.cs:9:9:btnSave.Text = ""Save"";"}, Rows("Find References"))
    End Sub

    <Fact>
    Public Sub ABookmarkAddedIsFoundAndBrowsedTo()
        m_oIde.OpenDocument(FilePath("Order.vb"))
        m_oIde.MoveTo(2, 1)
        ' Typing the comment at the start of the second line pushes "Public Total" down one line.
        m_oIde.Type("    ' BOOKMARK: check the total" & vbCrLf)
        m_oBmk.FindBookmarks()
        ' Another document is opened so that browsing has to switch back to Order.vb.
        m_oIde.OpenDocument(FilePath("Invoice.vb"))
        Dim iLine As Integer
        AddHandler m_oBmk.SelectInCode, Sub(Line) iLine = Line

        Assert.True(m_oBmk.HandleCommand(CsCommandNames.ResultPane_BrowseInCode))

        ' The third column holds the tag word and the fourth holds the text after it.
        Assert.Equal({"Order.vb:2:BOOKMARK:check the total"}, Rows("Find Bookmarks"))
        Assert.Equal(2, iLine)
        Assert.Equal(FilePath("Order.vb"), m_oIde.Dte.ActiveDocument.FullName)
        ' The selection covers the comment without the four spaces of indentation typed before it.
        Assert.Equal("' BOOKMARK: check the total", CType(m_oIde.Dte.ActiveDocument.Selection, EnvDTE.TextSelection).Text)
    End Sub

    <Fact>
    Public Sub NoSymbolAtTheCaretFindsNothingAndSaysSo()
        m_oIde.OpenDocument(FilePath("Invoice.vb"))
        ' Column 10 is inside the keyword "Return", where there is no symbol.
        m_oIde.MoveTo(3, 10)

        m_oXRefs.BrowseRefs(True)

        ' The message goes to the status bar, and the pane is left empty.
        Assert.Equal("Find References: there is no symbol at the caret.", m_oIde.Dte.StatusBar.Text)
        Assert.Empty(Rows("Find References"))
    End Sub

    ''' <summary>
    ''' A right click on a cell of a pane opens the result pane menu, whose group by field command then groups the rows
    ''' by that column; the tag's letter decides: C (either case) groups, any other ungroups. In both panes.
    ''' </summary>
    <Fact>
    Public Sub TheMenuOnACellGroupsByItsColumnAndAnotherTagUngroups()
        m_oIde.OpenDocument(FilePath("Invoice.vb"))
        ' Column 42 is inside the type name "Order" in Sum's parameter list.
        m_oIde.MoveTo(2, 42)
        m_oXRefs.BrowseRefs(True)
        m_oBmk.FindBookmarks()
        Dim oMenu = CommandbarGlobals.GetCommandbar(m_oIde.Dte, "CodeSMART Result Pane Menu", EnvDTE.vsCommandBarType.vsCommandBarTypePopup, True)
        ' The popup menu gets its group-by button so that the right click has a menu to show.
        CommandbarGlobals.AddButton(m_oIde.Dte, m_oAddin, oMenu, CsCommandNames.ResultPane_GroupByField, "Group By This Field", "", EResImage.eciGroupByThisField)
        Dim oList = List("Find References")
        Dim oCell = oList.Items(0).SubItems(0).Bounds
        ' OnMouseUp is protected, so it is invoked through reflection. This simulates a right
        ' click 2 pixels inside the first row's first cell.
        oList.GetType().GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oList, {New MouseEventArgs(MouseButtons.Right, 1, oCell.X + 2, oCell.Y + 2, 0)})

        ' The click stores a tag for column 0 with an upper-case C.
        Assert.Equal("C0", ResultPanes.GroupByFieldTag)
        Assert.Equal(1, m_oIde.CommandBars.Item("CodeSMART Result Pane Menu").PopupsShown)
        Assert.True(m_oXRefs.HandleCommand(CsCommandNames.ResultPane_GroupByField))
        ' Grouping by the file column gives one group for each of the two files.
        Assert.Equal({"Invoice.vb", "Order.vb"}, oList.Groups.Cast(Of ListViewGroup)().Select(Function(g) Path.GetFileName(g.Header)).ToArray())
        ' A lower-case c also groups, here the bookmarks pane by its second column.
        ResultPanes.GroupByFieldTag = "c1"
        Assert.True(m_oBmk.HandleCommand(CsCommandNames.ResultPane_GroupByField))
        Assert.True(List("Find Bookmarks").ShowGroups)

        ResultPanes.GroupByFieldTag = "R0"
        m_oXRefs.HandleCommand(CsCommandNames.ResultPane_GroupByField)
        ResultPanes.GroupByFieldTag = "x1"
        m_oBmk.HandleCommand(CsCommandNames.ResultPane_GroupByField)
        ' "R0" and "x1" both ungroup, so neither pane shows groups.
        Assert.False(oList.ShowGroups)
        Assert.False(List("Find Bookmarks").ShowGroups)
    End Sub

End Class
