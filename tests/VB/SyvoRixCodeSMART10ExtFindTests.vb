Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports DraraRen
Imports SyvoRix.CodeSMART10.ExtFind
Imports Xunit
Imports StandInIde = VisualStudioStandIn.StandInIde

''' <summary>
''' Part 047 (SyvoRix.CodeSMART10.ExtFind): extended find and replace as the add-in drives it, through the find
''' component (AldeMex.CExtFindClass) and the window handler (EvveTia.CWindowHandlerClass) that the COM stand-ins
''' create, on the stand-in IDE over two source files.
''' </summary>
Public Class SyvoRixCodeSMART10ExtFindTests
    Implements IDisposable

    ''' <summary>
    ''' "Total" starts at column 12 of the second line and "Decimal" at column 21 ("    Public Total
    ''' As " is 20 characters).
    ''' </summary>
    Private Const ORDER As String = "Public Class Order" & vbCrLf & "    Public Total As Decimal" & vbCrLf & "End Class" & vbCrLf
    ''' <summary>
    ''' "Totals" on the second line is a different word from "Total". "Decimal" starts at column 30
    ''' of the third line, and "Total" at column 16 of the fourth.
    ''' </summary>
    Private Const INVOICE As String = "Public Class Invoice" & vbCrLf & "    Public Totals As Integer" & vbCrLf & "    Public Function Sum() As Decimal" & vbCrLf & "        Return Total" & vbCrLf & "    End Function" & vbCrLf & "End Class" & vbCrLf

    Private ReadOnly m_sAppName As String = "CodeSMART 10 ExtFind Tests " & Guid.NewGuid().ToString("N")
    Private ReadOnly m_oHKCU As CAppSettings
    Private ReadOnly m_oHKLM As CAppSettings
    ''' <summary>
    ''' A field initializer, so the folder with both files exists before the constructor opens the
    ''' IDE on it. Dispose deletes it.
    ''' </summary>
    Private ReadOnly m_sFolder As String = IdeFolder("Order.vb", ORDER, "Invoice.vb", INVOICE)
    Private ReadOnly m_oIde As StandInIde
    Private ReadOnly m_oExtFind As ExtendedFind

    Public Sub New()
        ComStandIns.ComStandIns.Register()
        m_oHKCU = NewSettings(ESettingsRoot.eSettingsRoot_HKeyCurrentUser)
        m_oHKLM = NewSettings(ESettingsRoot.eSettingsRoot_HKeyLocalMachine)
        m_oIde = StandInIde.Open(m_sFolder)
        m_oExtFind = New ExtendedFind(m_oIde.Dte, Nothing, m_oHKCU, m_oHKLM, Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Shut down before the registry branch the component reads is deleted.
        m_oExtFind.Shutdown()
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

    ''' <summary>
    ''' Opens the find window as the add-in's Find and Replace command does; once it shows, the text, the
    ''' replacement and the scope are filled in and the button pressed. A window left open is closed. Gives the
    ''' window's message.
    ''' </summary>
    Private Function FindAndReplace(ByVal sFind As String, ByVal sReplace As String, ByVal iScope As Integer, ByVal sButton As String) As String
        ' Captured by the tick lambda and returned after ShowFindDialog comes back. It stays
        ' Nothing if the window never shows.
        Dim sMessage As String = Nothing
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    Dim oForm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "Find and Replace" AndAlso f.Visible)
                                    If oForm Is Nothing Then Return
                                    ' Disposing the timer inside its own tick stops it, so the
                                    ' window is filled in once.
                                    oTimer.Dispose()
                                    Find(Of TextBox)(oForm, "txtFind").Text = sFind
                                    Find(Of TextBox)(oForm, "txtReplace").Text = sReplace
                                    Find(Of ComboBox)(oForm, "cboScope").SelectedIndex = iScope
                                    Find(Of Button)(oForm, sButton).PerformClick()
                                    ' Read right after the click, so the tests rely on the
                                    ' button's work and message being finished by then.
                                    sMessage = Find(Of Label)(oForm, "lblMessage").Text
                                    ' Closes the window if the button left it open, so
                                    ' ShowFindDialog can return.
                                    If oForm.Visible Then oForm.Close()
                                End Sub
        oTimer.Start()
        m_oExtFind.ShowFindDialog()
        Return sMessage
    End Function

    Private Shared Function Find(Of T As Control)(ByVal oParent As Control, ByVal sName As String) As T
        ' Single throws unless exactly one control has the name, which catches duplicate names in
        ' the window.
        Return CType(oParent.Controls.Find(sName, True).Single(), T)
    End Function

    ''' <summary>The rows of a result pane: file name, line, column and the line's text.</summary>
    Private Function Rows(ByVal iPane As Integer) As String()
        ' Takes the last tool window whose caption starts with, for example, "Find & Replace 1",
        ' so a window made again is the one read.
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Find & Replace " & iPane)).Object, Control)
        ' Only the file name is kept, so rows read like "Order.vb:2:21:Public Total As Decimal".
        ' The line text appears without its indentation.
        Return Find(Of ListView)(oPane, "lvwResults").Items.Cast(Of ListViewItem)().Select(Function(i) Path.GetFileName(i.SubItems(0).Text) & ":" & i.SubItems(1).Text & ":" & i.SubItems(2).Text & ":" & i.SubItems(3).Text).ToArray()
    End Function

    Private Function FileText(ByVal sName As String) As String
        Return File.ReadAllText(Path.Combine(m_sFolder, sName))
    End Function

    <Fact>
    Public Sub FindInTheSolutionListsTheMatchOfEachFileInPaneOne()
        Dim iCompleted As Integer
        AddHandler m_oExtFind.OperationCompleted, Sub() iCompleted += 1

        ' Scope index 2 searches both files, as the two rows below show.
        FindAndReplace("Decimal", "", 2, "btnFind")

        Assert.Equal({"Invoice.vb:3:30:Public Function Sum() As Decimal", "Order.vb:2:21:Public Total As Decimal"}, Rows(1))
        Assert.True(m_oExtFind.IsVisible(1))
        ' Exactly one OperationCompleted event is raised for one search.
        Assert.Equal(1, iCompleted)
    End Sub

    <Fact>
    Public Sub ReplaceAllChangesTheOpenDocumentAndTheClosedFile()
        m_oIde.OpenDocument(Path.Combine(m_sFolder, "Order.vb"))

        FindAndReplace("Decimal", "Double", 2, "btnReplace")

        ' The open document is changed only in the editor. The file on disk keeps its text, while
        ' the closed Invoice.vb is rewritten on disk.
        Assert.Equal(ORDER.Replace("Decimal", "Double"), m_oIde.ActiveText)
        Assert.Equal(ORDER, FileText("Order.vb"))
        Assert.Equal(INVOICE.Replace("Decimal", "Double"), FileText("Invoice.vb"))
        Assert.Equal(2, Rows(1).Length)
    End Sub

    <Fact>
    Public Sub AnEmptySearchTextSearchesNothingAndSaysSo()
        Dim sMessage = FindAndReplace("", "Double", 2, "btnReplace")

        ' The empty search ends with this message, and the pane and files stay untouched.
        Assert.Equal("There is no text to find.", sMessage)
        Assert.Empty(Rows(1))
        Assert.Equal(INVOICE, FileText("Invoice.vb"))
    End Sub

    <Fact>
    Public Sub FindLocallyFindsTheWordAtTheCaretInTheDocumentOrTheSolution()
        m_oIde.OpenDocument(Path.Combine(m_sFolder, "Invoice.vb"))
        ' Column 18 falls inside "Total", which starts at column 16.
        m_oIde.MoveTo(4, 18)

        ' False limits the search to the active document, and pane 2 receives the results.
        m_oExtFind.FindLocally(False, 2)
        Assert.Equal({"Invoice.vb:4:16:Return Total"}, Rows(2))

        ' The whole solution goes to the pane used last; Totals is another word.
        m_oExtFind.FindLocally(True, 1)
        ' Order.vb's "Total" is now added, but Invoice.vb's "Totals" is not, because only the
        ' whole word matches.
        Assert.Equal({"Invoice.vb:4:16:Return Total", "Order.vb:2:12:Public Total As Decimal"}, Rows(2))
        Assert.Empty(Rows(1))
    End Sub

    <Fact>
    Public Sub TheResultPaneCommandsBrowseClearAndGroupThePane()
        Dim iLine As Integer
        AddHandler m_oExtFind.SelectInCode, Sub(l) iLine = l
        FindAndReplace("Decimal", "", 2, "btnFind")
        Dim oList = Find(Of ListView)(CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Find & Replace 1")).Object, Control), "lvwResults")

        Assert.True(m_oExtFind.HandleCommand("ResultPane_BrowseInCode", 1))
        Assert.Equal(3, iLine)
        Assert.Equal("Decimal", m_oIde.Dte.ActiveDocument.Selection.Text)
        Assert.EndsWith("Invoice.vb", m_oIde.Dte.ActiveDocument.FullName)

        ' The tag of the field clicked: C and its number groups by it, any other letter ungroups.
        SyvoRix.CodeSMART10.Globals.ResultPanes.GroupByFieldTag = "c0"
        Assert.True(m_oExtFind.HandleCommand("ResultPane_GroupByField", 1))
        ' Field 0 is the file column, and the results come from two files, so there are two
        ' groups.
        Assert.Equal(2, oList.Groups.Count)
        SyvoRix.CodeSMART10.Globals.ResultPanes.GroupByFieldTag = "R0"
        m_oExtFind.HandleCommand("ResultPane_GroupByField", 1)
        Assert.Empty(oList.Groups)

        ' Clear empties the pane. An unknown command is not handled and returns False.
        Assert.True(m_oExtFind.HandleCommand("ResultPane_Clear", 1))
        Assert.Empty(Rows(1))
        Assert.False(m_oExtFind.HandleCommand("ResultPane_Unknown", 1))
    End Sub

    <Fact>
    Public Sub ThePaneActivatedLastIsShownAtTheNextStart()
        m_oExtFind.ShowResults(2)
        ' The pane number is stored in the current user's settings as soon as the pane is shown.
        Assert.Equal(2, CInt(m_oHKCU.GetSetting("ExtendedFindReplace", "P2", 0)))
        m_oExtFind.ShowResults(1)
        m_oExtFind.ShowResults(2)
        ' Shut down before a second instance reads the saved settings.
        m_oExtFind.Shutdown()

        ' The new instance uses the same registry branch, so it finds pane 2 as the one activated
        ' last.
        Dim oNext As New ExtendedFind(m_oIde.Dte, Nothing, m_oHKCU, m_oHKLM, Nothing)
        oNext.ShowLastUsedPane()
        Assert.True(oNext.IsVisible(2))
        Assert.False(oNext.IsVisible(1))
        oNext.Shutdown()
    End Sub
End Class
