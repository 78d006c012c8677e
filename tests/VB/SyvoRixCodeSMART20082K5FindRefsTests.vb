Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K5.FindRefs
Imports Xunit
Imports StandInIde = VisualStudioStandIn.StandInIde

''' <summary>
''' Part 083 (SyvoRix.CodeSMART2008_2K5.FindRefs): find references and the bookmarks browser of CodeSMART 2008 for
''' VS 2005 as its commands drive them, through the browser components (BrisaRa.CBrowserClass, ObvaVo.CBrowserClass)
''' that the COM stand-ins create, on the stand-in IDE over two VB source files.
''' </summary>
Public Class SyvoRixCodeSMART20082K5FindRefsTests
    Implements IDisposable

    Private Const ORDER As String = "Public Class Order" & vbCrLf & "    Public Total As Decimal" & vbCrLf & "End Class" & vbCrLf
    Private Const INVOICE As String = "Public Class Invoice" & vbCrLf & "    ' TODO: add the taxes" & vbCrLf & "    Public Function Sum(ByVal oOrder As Order) As Decimal" & vbCrLf & "        Return oOrder.Total" & vbCrLf & "    End Function" & vbCrLf & "End Class" & vbCrLf

    Private ReadOnly m_sFolder As String = IdeFolder("Order.vb", ORDER, "Invoice.vb", INVOICE)
    Private ReadOnly m_oIde As StandInIde
    Private ReadOnly m_oXRefs As CrossReferences
    Private ReadOnly m_oBmk As BookmarksBrowser
    Private ReadOnly m_oCloser As New Timer With {.Interval = 50}

    ''' <summary>
    ''' The marker engines that the constructors make find no editor service in the stand-in IDE and report it in a
    ''' message box, which is closed (it is modal; a pane isn't).
    ''' </summary>
    Public Sub New()
        AddHandler m_oCloser.Tick, Sub()
                                       For Each oForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal).ToList()
                                           oForm.Close()
                                       Next
                                   End Sub
        m_oCloser.Start()
        ComStandIns.ComStandIns.Register()
        m_oIde = StandInIde.Open(m_sFolder)
        Dim oDte = CType(m_oIde.Dte, EnvDTE.DTE)
        Dim oAddin = m_oIde.AddAddIn("AxtCs2008_2K5.Connect", Nothing)
        m_oXRefs = New CrossReferences(oDte, oAddin, Nothing, Nothing, Nothing, Nothing)
        m_oBmk = New BookmarksBrowser(oDte, oAddin, Nothing, Nothing, Nothing, Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oCloser.Stop()
        m_oCloser.Dispose()
        m_oXRefs.Shutdown()
        m_oBmk.Shutdown()
        Directory.Delete(m_sFolder, True)
    End Sub

    ''' <summary>The rows of a result pane: file name, line, the third column and the text.</summary>
    Private Function Rows(ByVal sCaption As String) As String()
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith(sCaption)).Object, Control)
        Dim oList = CType(oPane.Controls.Find("lvwResults", True).Single(), ListView)
        Return oList.Items.Cast(Of ListViewItem)().Select(Function(i) Path.GetFileName(i.SubItems(0).Text) & ":" & i.SubItems(1).Text & ":" & i.SubItems(2).Text & ":" & i.SubItems(3).Text).ToArray()
    End Function

    Private Function FilePath(ByVal sName As String) As String
        Return Path.Combine(m_sFolder, sName)
    End Function

    ''' <summary>The pane's new search lists the name at the caret in both files; browsing to a row selects it and tells the add-in its line.</summary>
    <Fact>
    Public Sub FindReferencesListsTheNameInBothFilesAndBrowsesToOne()
        m_oIde.OpenDocument(FilePath("Invoice.vb"))
        m_oIde.MoveTo(4, 25)
        m_oXRefs.ShowResults(True)
        Dim iLine As Integer
        AddHandler m_oXRefs.SelectInCode, Sub(Line) iLine = Line

        Assert.True(m_oXRefs.HandleCommand("FindReferences"))
        Assert.Equal({"Invoice.vb:4:23:Return oOrder.Total", "Order.vb:2:12:Public Total As Decimal"}, Rows("Find References"))
        Assert.True(m_oXRefs.HandleCommand("ResultPane_BrowseInCode"))

        Assert.Equal(4, iLine)
        Assert.Equal("Total", CType(m_oIde.Dte.ActiveDocument.Selection, EnvDTE.TextSelection).Text)
        Assert.True(m_oXRefs.IsVisible())
    End Sub

    <Fact>
    Public Sub ABookmarkFoundIsBrowsedTo()
        m_oIde.OpenDocument(FilePath("Order.vb"))
        m_oBmk.FindBookmarks()
        Dim iLine As Integer
        AddHandler m_oBmk.SelectInCode, Sub(Line) iLine = Line

        Assert.True(m_oBmk.HandleCommand("ResultPane_BrowseInCode"))

        Assert.Equal({"Invoice.vb:2:TODO:add the taxes"}, Rows("Find Bookmarks"))
        Assert.Equal(2, iLine)
        Assert.Equal(FilePath("Invoice.vb"), m_oIde.Dte.ActiveDocument.FullName)
        Assert.Equal("' TODO: add the taxes", CType(m_oIde.Dte.ActiveDocument.Selection, EnvDTE.TextSelection).Text)
    End Sub

    ''' <summary>A search with the caret on no name leaves the pane as it was and says so; the pane's Clear empties it.</summary>
    <Fact>
    Public Sub FindReferencesOnNoNameChangesNothingAndClearEmptiesThePane()
        m_oIde.OpenDocument(FilePath("Order.vb"))
        m_oIde.MoveTo(2, 15)
        m_oXRefs.BrowseRefs(True)
        m_oIde.MoveTo(3, 2)

        m_oXRefs.BrowseRefs(True)

        Assert.Equal("Find References: there is no symbol at the caret.", m_oIde.Dte.StatusBar.Text)
        Assert.Equal({"Order.vb:2:12:Public Total As Decimal"}, Rows("Find References").Where(Function(r) r.StartsWith("Order.vb")).ToArray())
        m_oXRefs.Clear()
        Assert.Empty(Rows("Find References"))
    End Sub

    ''' <summary>The Strings Review menu command, run before its pane was made, makes it and reviews the solution.</summary>
    <Fact>
    Public Sub StringsReviewMenuCommandMakesItsPaneWhenNoneWasMade()
        Dim oRevStr As New ReviewStrings(CType(m_oIde.Dte, EnvDTE.DTE), m_oIde.AddAddIn("AxtCs2008_2K5.Connect", Nothing), Nothing, Nothing, Nothing, Nothing)
        Try
            Assert.True(oRevStr.HandleCommand("ReviewStrings"))

            Assert.True(oRevStr.IsCreated())
            Assert.Empty(Rows("Strings Review"))
        Finally
            oRevStr.Shutdown()
        End Try
    End Sub

End Class
