Imports System.ComponentModel.Design
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Various
Imports SyvoRix.CodeSMART2008_2K3.Various.SubsystemAutoText
Imports SyvoRix.CodeSMART2008_2K3.Various.SubsystemDifferences
Imports SyvoRix.CodeSMART2008_2K3.Various.SubsystemPreviewXML
Imports Xunit
Imports StandInIde = VisualStudioStandIn.StandInIde

''' <summary>
''' Part 090 (SyvoRix.CodeSMART2008_2K3.Various), the VS 2003 edition's smaller features, on the stand-in IDE: AutoText
''' over the personal database made from its template, and the differences viewer over the stand-in of its COM class.
''' </summary>
Public Class SyvoRixCodeSMART20082K3VariousTests
    Implements IDisposable

    ''' <summary>
    ''' Every folder made by NewFolder, so that Dispose can remove each one.
    ''' </summary>
    Private ReadOnly m_aFolders As New List(Of String)

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each sFolder In m_aFolders
            ' Each deletion has its own Try, so a folder that cannot be deleted neither stops the
            ' others nor fails the test.
            Try
                Directory.Delete(sFolder, True)
            Catch
            End Try
        Next
    End Sub

    ''' <summary>The add-in's settings, kept in memory.</summary>
    Private NotInheritable Class Settings
        Implements SolvaRen.CAppSettings

        ''' <summary>
        ''' Keys have the form "Section\Key" and ignore case. The tests read this dictionary
        ''' directly, for example "SortProcedures\LastSortingScope", to see what a feature saved.
        ''' </summary>
        Public ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Property RootKey As SolvaRen.ESettingsRoot Implements SolvaRen._CAppSettings.RootKey
        Public Property MainBranch As String Implements SolvaRen._CAppSettings.MainBranch
        Public Property CompanyName As String Implements SolvaRen._CAppSettings.CompanyName
        Public Property AppName As String Implements SolvaRen._CAppSettings.AppName
        ''' <summary>
        ''' No setter and no backing assignment, so it always reads 0.
        ''' </summary>
        Public ReadOnly Property LastApiError As Integer Implements SolvaRen._CAppSettings.LastApiError

        ''' <summary>
        ''' Does nothing: the company and application names play no part in the in-memory store.
        ''' </summary>
        Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements SolvaRen._CAppSettings.Init
        End Sub

        Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements SolvaRen._CAppSettings.GetSetting
            Dim oValue As Object = Nothing
            ' A missing key gives back the caller's Default, or Nothing when it is omitted. So a
            ' fresh Settings leaves each feature on its own defaults.
            Return If(Values.TryGetValue(Section & "\" & Key, oValue), oValue, [Default])
        End Function

        Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements SolvaRen._CAppSettings.SaveSetting
            ' Overwrites any earlier value under the same key.
            Values(Section & "\" & Key) = Setting
        End Sub
    End Class

    Private Function NewFolder() As String
        ' The "N" format gives 32 hex digits without hyphens, so each call gets a new folder under
        ' the temp path and tests do not share files.
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "cs2k3various_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        m_aFolders.Add(sFolder)
        Return sFolder
    End Function

    Private Function OpenIde(ByVal sFileName As String, ByVal sText As String) As StandInIde
        Dim sFile As String = Path.Combine(NewFolder(), sFileName)
        File.WriteAllText(sFile, sText)
        ' The IDE is opened on the file itself rather than on its folder. The tests that read
        ' ActiveDocument or ActiveText use this helper.
        Return StandInIde.Open(sFile)
    End Function

    ''' <summary>The personal and team databases made from their templates beside the Globals part.</summary>
    Private Function NewDbServer() As DbServer
        Dim sDest As String = NewFolder()
        ' The templates are looked up in the folder of the assembly that defines Utils.
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        ' The two calls differ only in the Boolean and write the two .mdb files opened below into
        ' the same folder. Each call must return True, or the test fails here.
        Assert.True(Utils.CreateDatabaseFromDtd(False, sTemplates, sDest))
        Assert.True(Utils.CreateDatabaseFromDtd(True, sTemplates, sDest))
        ' One DAO workspace opens both files. The open databases go into the server's two fields,
        ' where the features that take a DbServer read them.
        Dim ws As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim oServer As New DbServer
        oServer.gDbCode = ws.OpenDatabase(Path.Combine(sDest, "Personal.mdb"))
        oServer.gDbTeam = ws.OpenDatabase(Path.Combine(sDest, "Team.mdb"))
        Return oServer
    End Function

    Private Shared Function ActiveTextDocument(ByVal ide As StandInIde) As EnvDTE.TextDocument
        ' Object("TextDocument") gives the text view of the document, which GetLastWordEx and the
        ' edit points work on.
        Return CType(ide.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
    End Function

    <Fact>
    Public Sub AutoTextExpandsTheAliasBeforeTheCaretIndentedAsItsLine()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Module1.vb", "Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        msg" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        Dim oAutoText As New AutoText(ide.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing)

        ide.MoveTo(3, 12)
        oAutoText.GetLastWordEx(ActiveTextDocument(ide))
        Assert.Equal("msg", oAutoText.LastWord)
        Dim iMacroID As Integer
        ' The alias's body comes back as the result, and the macro ID comes back through the ByRef
        ' argument. A positive ID means the alias was found.
        Dim sBody As String = oAutoText.CheckForAutoCode(ide.Dte.ActiveDocument, iMacroID)
        Assert.True(iMacroID > 0)
        ' The connector puts the formatted body in place of the alias.
        Dim sCode As String = oAutoText.FormatCodeStringEx(sBody)
        Dim ep As EnvDTE.EditPoint = ActiveTextDocument(ide).Selection.ActivePoint.CreateEditPoint()
        ' A negative count deletes backwards. -3 removes "msg" before the caret and leaves the
        ' eight-space indent, so the inserted code starts where the alias did.
        ep.Delete(-oAutoText.LastWord.Length)
        ep.Insert(sCode)

        Assert.Equal("Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        MsgBox("""")" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf, ide.ActiveText)
    End Sub

    <Fact>
    Public Sub AutoTextExpandsNoUnknownWordAndNoWordInAString()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Module1.vb", "Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        msgx" & vbCrLf & "        s = ""a msg" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        Dim oAutoText As New AutoText(ide.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing)
        ' Starting at -1 means the assert for 0 below proves the call wrote the ID.
        Dim iMacroID As Integer = -1

        ' Column 13 is just after "msgx" (m at 9, x at 12). That word is not an alias, so the body
        ' is empty and the ID is 0.
        ide.MoveTo(3, 13)
        oAutoText.GetLastWordEx(ActiveTextDocument(ide))
        Assert.Equal("", oAutoText.CheckForAutoCode(ide.Dte.ActiveDocument, iMacroID))
        Assert.Equal(0, iMacroID)
        ' A known alias inside a string is read, and the keyboard handler leaves it as it is.
        ide.MoveTo(4, 21)
        oAutoText.GetLastWordEx(ActiveTextDocument(ide))
        Assert.Equal("msg", oAutoText.LastWord)
        Assert.True(oAutoText.IsInString)
    End Sub

    Private Shared Function DifferencesWindow() As Form
        ' FirstOrDefault gives Nothing when no form has that name, so the same helper checks that
        ' the viewer is open and that it is closed.
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "ShowDiff")
    End Function

    <Fact>
    Public Sub DifferencesShowTheSavedAndTheEditedVersionsOfTheActiveFile()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Class1.cs", "class C" & vbCrLf & "{" & vbCrLf & "    int a;" & vbCrLf & "}" & vbCrLf)
        ' On "    int a;" the a is at column 9, so the range 9 to 10 covers just that letter.
        ' Typing b replaces it in the editor while the file on disk still holds a.
        ide.Select(3, 9, 3, 10)
        ide.Type("b")

        Dim oDifferences As New Differences(ide.Dte, New Settings)
        oDifferences.Init()
        Dim oWindow As Form = DifferencesWindow()
        Assert.NotNull(oWindow)
        ' Each line has a two-character prefix: two spaces for a line both versions share, "- "
        ' for the saved line and "+ " for the edited one.
        Assert.Equal({"  class C", "  {", "-     int a;", "+     int b;", "  }"}, CType(oWindow.Controls("lstDifferences"), ListBox).Items.Cast(Of String)().ToArray())

        ' Shutdown closes the viewer; a second one does nothing.
        oDifferences.Shutdown()
        Assert.Null(DifferencesWindow())
        oDifferences.Shutdown()
    End Sub

    <Fact>
    Public Sub DifferencesShowNothingWithNoDocumentOpen()
        ComStandIns.ComStandIns.Register()
        ' The IDE is opened on an empty folder, so it has no active document.
        Dim oDifferences As New Differences(StandInIde.Open(NewFolder()).Dte, New Settings)
        ' A shutdown before Init does nothing; with no document there is nothing to compare.
        oDifferences.Shutdown()
        oDifferences.Init()
        Assert.Null(DifferencesWindow())
        oDifferences.Shutdown()
    End Sub

    <Fact>
    Public Sub XmlPreviewShowsTheCommentOfTheMemberAtTheCaretWhileVisible()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Class1.cs", "class C" & vbCrLf & "{" & vbCrLf & "    /// <summary>Adds two numbers.</summary>" & vbCrLf & _
                          "    int Add(int a, int b) { return a + b; }" & vbCrLf & "    /// <summary>Broken</sumary>" & vbCrLf & "    void M() { }" & vbCrLf & "}" & vbCrLf)
        Dim oPreview As New PreviewXML(ide.Dte, Nothing, New Settings, New Settings, Nothing)

        ide.MoveTo(4, 10)
        oPreview.ShowResults()
        Assert.True(oPreview.IsVisible())
        ' The preview's tool window is the only one this IDE made. Its form's first control holds
        ' the text box.
        Dim txtPreview As Control = ide.ToolWindowsMade.Single().Form.Controls(0).Controls("txtPreview")
        Assert.Equal("Adds two numbers.", txtPreview.Text)

        ' Hidden, the preview is left as it is.
        oPreview.Window.Visible = False
        ide.MoveTo(6, 10)
        oPreview.Update()
        Assert.Equal("Adds two numbers.", txtPreview.Text)
        oPreview.Shutdown()
        ' After Shutdown the preview reports that its window is gone.
        Assert.False(oPreview.IsCreated())
    End Sub

    ''' <summary>
    ''' Acts on the next modal dialog of the name once it shows (its modal loop runs the timer), and closes it if it
    ''' is still open.
    ''' </summary>
    Private Shared Function Answer(ByVal sForm As String, ByVal oAction As Action(Of Form)) As Timer
        ' A Windows Forms timer ticks inside the dialog's modal loop. So the watcher can act while
        ' the call that showed the dialog is still blocked.
        Dim tmrAnswer As New Timer With {.Interval = 50}
        AddHandler tmrAnswer.Tick, Sub()
                                       ' The dialog is matched by form name or by caption, so a
                                       ' message box can be found by its caption, as the error
                                       ' watcher does with "CodeSMART".
                                       Dim oDialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso (f.Name = sForm OrElse f.Text = sForm))
                                       If oDialog Is Nothing Then Return
                                       ' Disposing first stops the watcher, so a tick that comes
                                       ' while the action runs cannot act on the same dialog a
                                       ' second time.
                                       tmrAnswer.Dispose()
                                       Try
                                           oAction(oDialog)
                                       Finally
                                           ' Closes the dialog only when the action did not; for
                                           ' example, an action that only records a flag leaves
                                           ' the box to be closed here.
                                           If oDialog.Visible Then oDialog.Close()
                                       End Try
                                   End Sub
        tmrAnswer.Start()
        Return tmrAnswer
    End Function

    Private Shared Function Find(Of TControl As Control)(ByVal oForm As Form, ByVal sName As String) As TControl
        ' The search goes through nested containers. Index 0 throws when no control has the name,
        ' which fails the test at that point.
        Return CType(oForm.Controls.Find(sName, True)(0), TControl)
    End Function

    <Fact>
    Public Sub SortProceduresSortsTheMembersOfTheActiveDocumentByName()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Class1.vb", "Public Class Class1" & vbCrLf & "    Public Sub Zeta()" & vbCrLf & "    End Sub" & vbCrLf & vbCrLf & "    Public Sub Alpha()" & vbCrLf & "    End Sub" & vbCrLf & "End Class" & vbCrLf)
        Dim oSettings As New Settings
        ' The sort options dialog is answered with the active document's scope.
        Answer("SortProcedures", Sub(f)
                                     ' Index 1 is saved as the last scope, as the assert below
                                     ' reads back.
                                     Find(Of ComboBox)(f, "cboScope").SelectedIndex = 1
                                     Find(Of Button)(f, "cmdOK").PerformClick()
                                 End Sub)
        Dim oSorter As New CSortProcedures(ide.Dte, Nothing, oSettings, New Settings, Nothing, Nothing, Nothing)
        oSorter.GetOptions()

        ' CInt is needed because the store keeps values as Object.
        Assert.Equal(1, CInt(oSettings.Values("SortProcedures\LastSortingScope")))
        ' The members are put back in their new order, each ended by the system's line break (a line feed here).
        Assert.Equal({"Public Class Class1", "    Public Sub Alpha()", "    End Sub", "    Public Sub Zeta()", "    End Sub", "End Class"},
                     ide.ActiveText.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact>
    Public Sub SortProceduresCancelledChangeNeitherTheTextNorTheScope()
        ComStandIns.ComStandIns.Register()
        Dim sText As String = "Public Class Class1" & vbCrLf & "    Public Sub Zeta()" & vbCrLf & "    End Sub" & vbCrLf & "    Public Sub Alpha()" & vbCrLf & "    End Sub" & vbCrLf & "End Class" & vbCrLf
        Dim ide = OpenIde("Class1.vb", sText)
        Dim oSettings As New Settings
        Answer("SortProcedures", Sub(f)
                                     Find(Of ComboBox)(f, "cboScope").SelectedIndex = 1
                                     Find(Of Button)(f, "cmdCancel").PerformClick()
                                 End Sub)
        Dim oSorter As New CSortProcedures(ide.Dte, Nothing, oSettings, New Settings, Nothing, Nothing, Nothing)
        oSorter.GetOptions()

        ' An empty store proves that Cancel saved no setting, not even the scope picked before it.
        Assert.Empty(oSettings.Values)
        ' The whole text is compared exactly, line breaks included, so Cancel must leave the
        ' document untouched.
        Assert.Equal(sText, ide.ActiveText)
    End Sub

    <Fact>
    Public Sub SortProceduresKeepTheEndOfARegionThatOpensInTheHeader()
        ComStandIns.ComStandIns.Register()
        ' The region opens before the class and closes after its End Class, so the sorter must
        ' carry #End Region past the members it moves.
        Dim ide = OpenIde("Class1.vb", "#Region ""Types""" & vbCrLf & "Public Class Class1" & vbCrLf & "    Public Sub Zeta()" & vbCrLf & "    End Sub" & vbCrLf & vbCrLf &
                          "    Public Sub Alpha()" & vbCrLf & "    End Sub" & vbCrLf & "End Class" & vbCrLf & "#End Region" & vbCrLf)
        Answer("SortProcedures", Sub(f)
                                     Find(Of ComboBox)(f, "cboScope").SelectedIndex = 1
                                     Find(Of Button)(f, "cmdOK").PerformClick()
                                 End Sub)
        Dim oSorter As New CSortProcedures(ide.Dte, Nothing, New Settings, New Settings, Nothing, Nothing, Nothing)
        oSorter.GetOptions()

        Assert.Equal({"#Region ""Types""", "Public Class Class1", "    Public Sub Alpha()", "    End Sub", "    Public Sub Zeta()", "    End Sub", "End Class", "#End Region"},
                     ide.ActiveText.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact>
    Public Sub SortProceduresSortTheNestedClassOfAClassWhoseMembersAllLieInAnIfBlock()
        ComStandIns.ComStandIns.Register()
        ' Class1's only member is Inner, wrapped in an #If block. The members to sort are Inner's
        ' own.
        Dim ide = OpenIde("Class1.vb", "Public Class Class1" & vbCrLf & "#If True Then" & vbCrLf & "    Public Class Inner" & vbCrLf &
                          "        Public Sub Zeta()" & vbCrLf & "        End Sub" & vbCrLf & vbCrLf & "        Public Sub Alpha()" & vbCrLf & "        End Sub" & vbCrLf &
                          "    End Class" & vbCrLf & "#End If" & vbCrLf & "End Class" & vbCrLf)
        Answer("SortProcedures", Sub(f)
                                     Find(Of ComboBox)(f, "cboScope").SelectedIndex = 1
                                     Find(Of Button)(f, "cmdOK").PerformClick()
                                 End Sub)
        Dim bErrorShown As Boolean = False
        ' The watcher for an error box is stopped at the end: left running, it would close a later test's box.
        Using tmrError As Timer = Answer("CodeSMART", Sub(f) bErrorShown = True)
            Dim oSorter As New CSortProcedures(ide.Dte, Nothing, New Settings, New Settings, Nothing, Nothing, Nothing)
            oSorter.GetOptions()
        End Using

        Assert.False(bErrorShown)
        ' Inner's members are sorted (the line indents are the formatter's).
        Assert.Equal({"Public Class Class1", "#If True Then", "Public Class Inner", "Public Sub Alpha()", "End Sub", "Public Sub Zeta()", "End Sub", "End Class", "#End If", "End Class"},
                     ide.ActiveText.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim()).ToArray())
    End Sub

    ''' <summary>
    ''' The names of four controls of a designer's form after the quick renamer's dialog is answered with the button.
    ''' </summary>
    Private Function RenameOnDesigner(ByVal sButton As String) As String()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        ' A DesignSurface hosts a real form designer, so the controls created through the host
        ' have sites whose Name the renamer changes.
        Using oSurface As New DesignSurface(GetType(Form))
            Dim oHost = CType(oSurface.GetService(GetType(IDesignerHost)), IDesignerHost)
            ' The root component is named after the file, matching the class in Form1.vb.
            oHost.RootComponent.Site.Name = "Form1"
            Dim aControls() As Control = {oHost.CreateComponent(GetType(Button), "Button1"), oHost.CreateComponent(GetType(Label), "Label1"),
                                          oHost.CreateComponent(GetType(Label), "Label2"), oHost.CreateComponent(GetType(TextBox), "TextBox1")}
            aControls(0).Text = "&Save as file..."
            aControls(1).Text = "First name, last"
            aControls(2).Text = "first name"
            aControls(3).Text = "Some text"
            CType(oHost.RootComponent, Form).Controls.AddRange(aControls)

            Answer("QuickControlsRenamer", Sub(f) Find(Of Button)(f, sButton).PerformClick())
            ' OpenDesigner gives the renamer the host as a designer window with that caption.
            Dim oRenamer As New QuickControlsRenamer(ide.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing, ide.OpenDesigner(oHost, "Form1.vb [Design]"), 0)
            oRenamer.RenameControls()
            ' The names are read inside Using, before the surface is disposed along with its
            ' components. They come back in the order the controls were created.
            Return aControls.Select(Function(c) c.Site.Name).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub QuickControlsRenamerNamesTheListedControlsAfterTheirTexts()
        ' Two words at most, in title case, spaces and commas as underscores, after the type's standard prefix; a name
        ' taken gets a number; a text box's text names nothing.
        Assert.Equal({"btnSave_As", "lblFirst_Name", "lblFirst_Name1", "TextBox1"}, RenameOnDesigner("btnRename"))
    End Sub

    <Fact>
    Public Sub QuickControlsRenamerCancelledRenamesNothing()
        Assert.Equal({"Button1", "Label1", "Label2", "TextBox1"}, RenameOnDesigner("btnCancel"))
    End Sub

    <Fact>
    Public Sub QuickControlsRenamerRenamesTheControlsInTheFormsCodeToo()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "    Inherits System.Windows.Forms.Form" & vbCrLf &
                          "    Friend WithEvents Button1 As System.Windows.Forms.Button" & vbCrLf & "    Private Sub InitializeComponent()" & vbCrLf &
                          "        Me.Button1 = New System.Windows.Forms.Button()" & vbCrLf & "        Me.Button1.Text = ""&Save as file...""" & vbCrLf &
                          "        Me.Controls.Add(Me.Button1)" & vbCrLf & "    End Sub" & vbCrLf &
                          "    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click" & vbCrLf &
                          "        Button1.Enabled = False" & vbCrLf & "    End Sub" & vbCrLf & "End Class" & vbCrLf)
        ' Opening the project item in its designer view gives the renamer a designer window over
        ' the same file whose code text is checked below.
        Dim wndDesigner As EnvDTE.Window = ide.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner)

        Answer("QuickControlsRenamer", Sub(f) Find(Of Button)(f, "btnRename").PerformClick())
        Dim oRenamer As New QuickControlsRenamer(ide.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing, wndDesigner, 0)
        oRenamer.RenameControls()
        ' The form's code names the control by its new name, so it still compiles.
        Assert.Contains("Handles btnSave_As.Click", ide.ActiveText)
        Assert.Contains("        btnSave_As.Enabled = False", ide.ActiveText)
    End Sub

    <Fact>
    Public Sub ControlSpyNamesTheSelectedControlAfterTheTextTyped()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Using oSurface As New DesignSurface(GetType(Form))
            Dim oHost = CType(oSurface.GetService(GetType(IDesignerHost)), IDesignerHost)
            oHost.RootComponent.Site.Name = "Form1"
            Dim btnX = CType(oHost.CreateComponent(GetType(Button), "Button1"), Button)
            btnX.Text = "Button1"
            CType(oHost.RootComponent, Form).Controls.AddRange({btnX, CType(oHost.CreateComponent(GetType(TextBox), "TextBox1"), Control)})
            Dim oSpy As New NewControlSpy(ide.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing, ide.OpenDesigner(oHost, "Form1.vb [Design]"))
            ' Selecting the button through the designer's selection service is what makes it the
            ' selected control that HandleSelectedControl works on.
            CType(btnX.Site.GetService(GetType(ISelectionService)), ISelectionService).SetSelectedComponents({btnX})

            ' The name made from the first two words of the text, as Name << Text makes it.
            Answer("NewControlSpyForm", Sub(f)
                                            Find(Of RadioButton)(f, "rdbNoAutoFill").Checked = True
                                            Find(Of CheckBox)(f, "chkUseOnlyTextFirstWords").Checked = True
                                            Find(Of TextBox)(f, "txtWords").Text = "2"
                                            Find(Of TextBox)(f, "txtText").Text = "&Save the file"
                                            ' Sync Name makes the name from the typed text before
                                            ' OK applies both. Traced: "&Save the file" limited to
                                            ' two words gives Save and the, hence btnSaveThe, with
                                            ' no underscore between them.
                                            Find(Of Button)(f, "btnSyncName").PerformClick()
                                            Find(Of Button)(f, "btnOK").PerformClick()
                                        End Sub)
            oSpy.HandleSelectedControl(True)
            Assert.Equal("&Save the file", btnX.Text)
            Assert.Equal("btnSaveThe", btnX.Site.Name)
            oSpy.Shutdown()
        End Using
    End Sub

    <Fact>
    Public Sub DesignerAssistantOptionsKeepWhatOkConfirmsOnly()
        ComStandIns.ComStandIns.Register()
        Dim ide = StandInIde.Open(NewFolder())
        Dim oSettings As New Settings
        Answer("ShowCoordinatesForm", Sub(f)
                                           Find(Of CheckBox)(f, "chkEnableCoord").Checked = False
                                           Find(Of Button)(f, "cmdOK").PerformClick()
                                       End Sub)
        ' Call is needed to invoke a method on a New expression as a statement.
        Call New ShowCoordinatesForm(ide.Dte, Nothing, oSettings).GetOption()
        Assert.Equal(0, oSettings.Values("Designer Tools\Helpers\EnableCoordinates"))
        ' The sizer option was not touched, yet OK saved it as 1, so OK writes every option and
        ' not only the one changed.
        Assert.Equal(1, oSettings.Values("Designer Tools\Helpers\EnableSizer"))

        ' Cancel keeps nothing.
        Answer("ShowCoordinatesForm", Sub(f)
                                           Find(Of CheckBox)(f, "chkEnableSizer").Checked = False
                                           Find(Of Button)(f, "cmdCancel").PerformClick()
                                       End Sub)
        Call New ShowCoordinatesForm(ide.Dte, Nothing, oSettings).GetOption()
        ' Still 1 after the box was unchecked and Cancel pressed.
        Assert.Equal(1, oSettings.Values("Designer Tools\Helpers\EnableSizer"))
    End Sub

    <Fact>
    Public Sub TabOrderDesignerSetsTheTabOrderChosenInItsList()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Using oSurface As New DesignSurface(GetType(Form))
            Dim oHost = CType(oSurface.GetService(GetType(IDesignerHost)), IDesignerHost)
            oHost.RootComponent.Site.Name = "Form1"
            Dim txtX = CType(oHost.CreateComponent(GetType(TextBox), "txtName"), TextBox)
            Dim btnX = CType(oHost.CreateComponent(GetType(Button), "btnOK"), Button)
            Dim lblX = CType(oHost.CreateComponent(GetType(Label), "lblName"), Label)
            ' Indices 0, 1 and 2 make the list start in the order text box, button, label.
            txtX.TabIndex = 0
            btnX.TabIndex = 1
            lblX.TabIndex = 2
            btnX.Text = "OK"
            lblX.Text = "Name:"
            CType(oHost.RootComponent, Form).Controls.AddRange({txtX, btnX, lblX})

            ' The button is moved up in the list; Apply sets the order.
            Dim asListed() As String = Nothing
            Answer("TabOrderDesigner", Sub(f)
                                           Dim lstOrder = Find(Of ListBox)(f, "lstOrder")
                                           ' The list is captured before the move. Each entry is
                                           ' "name (text)", and the text box's text equals its
                                           ' name because the designer gave it that text.
                                           asListed = lstOrder.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
                                           lstOrder.SelectedIndex = 1
                                           Find(Of Button)(f, "btnUp").PerformClick()
                                           Find(Of Button)(f, "btnApply").PerformClick()
                                       End Sub)
            Dim oTabOrder As New SyvoRix.CodeSMART2008_2K3.Various.SubsystemDesigner.TabOrder(ide.Dte, New Settings, ide.OpenDesigner(oHost, "Form1.vb [Design]"), 0)
            oTabOrder.SetTabOrder()
            oTabOrder.ShutDown()
            Assert.Equal({"txtName (txtName)", "btnOK (OK)", "lblName (Name:)"}, asListed)
            ' Moving entry 1, the button, up and applying gives it index 0 and pushes the text box
            ' to 1. The label keeps 2.
            Assert.Equal({1, 0, 2}, {txtX.TabIndex, btnX.TabIndex, lblX.TabIndex})
        End Using
    End Sub

    <Fact>
    Public Sub HotKeysAreGivenToTheCaptionsOfTheDesignersControls()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Using oSurface As New DesignSurface(GetType(Form))
            Dim oHost = CType(oSurface.GetService(GetType(IDesignerHost)), IDesignerHost)
            oHost.RootComponent.Site.Name = "Form1"
            Dim aControls() As Control = {oHost.CreateComponent(GetType(Button), "btnOK"), oHost.CreateComponent(GetType(Button), "btnOpen"),
                                          oHost.CreateComponent(GetType(Label), "lblName"), oHost.CreateComponent(GetType(TextBox), "txtName")}
            aControls(0).Text = "OK"
            aControls(1).Text = "Open"
            aControls(2).Text = "&Name:"
            aControls(3).Text = "Jane"
            CType(oHost.RootComponent, Form).Controls.AddRange(aControls)

            ' Text boxes are left out; Assign and Apply write the hot keys into the captions.
            Answer("HotKeySupp", Sub(f)
                                     Find(Of Button)(f, "btnAssign").PerformClick()
                                     Find(Of Button)(f, "btnApply").PerformClick()
                                 End Sub)
            Dim oHotKey As New SyvoRix.CodeSMART2008_2K3.Various.SubsystemDesigner.HotKey(ide.Dte, New Settings, ide.OpenDesigner(oHost, "Form1.vb [Design]"), NewDbServer(), Nothing, 0)
            oHotKey.SetHotKey()
            oHotKey.ShutDown()
            ' Traced: OK takes its first letter, O. Open's O is taken, so it gets p. "&Name:"
            ' already had a hot key and keeps it, and the text box's text is left alone.
            Assert.Equal({"&OK", "O&pen", "&Name:", "Jane"}, aControls.Select(Function(c) c.Text).ToArray())
        End Using
    End Sub

    Private Shared Function Lines(ByVal aNodes As TreeNodeCollection, Optional ByVal sIndent As String = "") As IEnumerable(Of String)
        ' Pre-order, with two more spaces of indent for each level. A child is listed under its
        ' parent, as in the expected lines.
        Return aNodes.Cast(Of TreeNode)().SelectMany(Function(n) {sIndent & n.Text}.Concat(Lines(n.Nodes, sIndent & "  ")))
    End Function

    <Fact>
    Public Sub DesignerExplorerShowsTheComponentsOfTheActiveDesignerAsATree()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Using oSurface As New DesignSurface(GetType(Form))
            Dim oHost = CType(oSurface.GetService(GetType(IDesignerHost)), IDesignerHost)
            oHost.RootComponent.Site.Name = "Form1"
            Dim grpX = CType(oHost.CreateComponent(GetType(GroupBox), "grpOptions"), GroupBox)
            grpX.Text = "Options"
            grpX.Location = New Drawing.Point(10, 40)
            Dim btnX = CType(oHost.CreateComponent(GetType(Button), "btnOK"), Button)
            btnX.Text = "&OK"
            grpX.Controls.Add(btnX)
            Dim lblX = CType(oHost.CreateComponent(GetType(Label), "lblZip"), Label)
            lblX.Text = "Zip:"
            lblX.Location = New Drawing.Point(10, 10)
            ' The group box holds the button, and the label sits beside it on the form, so the
            ' tree has two levels under the form.
            CType(oHost.RootComponent, Form).Controls.AddRange({grpX, lblX})
            ' The third argument ties the designer window to the open document's full path.
            Dim wndDesigner = ide.OpenDesigner(oHost, "Form1.vb [Design]", ide.Dte.ActiveDocument.FullName)

            ' The add-in's button faces are set up at its start; the tool window takes its tab picture from them.
            Dim oAddIn As EnvDTE.AddIn = ide.AddAddIn("AxtCs2008_2K3.Connect", Nothing)
            CbrButtonInitializer.CommandbarFaceCopierEngine_Init(ide.Dte, oAddIn, New Settings)

            ' By name; each node "text [name] type", a parent's children under it.
            Dim oSettings As New Settings
            ' The sort type is set in the store before the explorer is built. With 1, grpOptions
            ' comes before lblZip in the tree.
            oSettings.Values("DesignerExplorer\SortType") = 1
            Dim oExplorer As New SyvoRix.CodeSMART2008_2K3.Various.SubsystemDesigner.DesignerExplorer(ide.Dte, oAddIn, oSettings, New Settings, NewDbServer(), Nothing)
            ' The explorer is told which designer is active before its window is shown, so the
            ' tree is filled from that designer's host.
            oExplorer.NewWindowActivated(wndDesigner, Nothing)
            oExplorer.ShowWindow()
            ' The explorer's window is the last tool window made, and its form's first control is
            ' the tree.
            Assert.Equal({"... [Form1] Form", "  Options [grpOptions] GroupBox", "    OK [btnOK] Button", "  Zip: [lblZip] Label"}, Lines(CType(ide.ToolWindowsMade.Last().Form.Controls(0), TreeView).Nodes).ToArray())
            oExplorer.Shutdown()
        End Using
    End Sub
End Class
