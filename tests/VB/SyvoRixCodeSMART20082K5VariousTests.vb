Imports System.ComponentModel.Design
Imports System.IO
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Various
Imports SyvoRix.CodeSMART2008_2K5.Various.SubsystemAutoText
Imports SyvoRix.CodeSMART2008_2K5.Various.SubsystemDifferences
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 048 (SyvoRix.CodeSMART2008_2K5.Various) on the stand-in IDE: AutoText over the personal database made from its
''' template, the differences viewer, and the quick controls renamer on a designer.
''' </summary>
Public Class SyvoRixCodeSMART20082K5VariousTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder, named with a GUID in its "N" format (32
    ''' hex digits, no dashes), so databases and source files from other tests or earlier runs are
    ''' never reused. The folder's file name also names this instance's settings branch, both in the
    ''' constructor's Init call and in the key that Dispose deletes.
    ''' </summary>
    Private ReadOnly m_sFolder As String = Path.Combine(Path.GetTempPath(), "cs2k5various_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Settings object handed to every tool in this class, often twice as two separate constructor
    ''' arguments. Tests read saved values back through Setting to check what a dialog kept.
    ''' </summary>
    Private ReadOnly m_oSettings As CyvaTor.CAppSettings
    ''' <summary>
    ''' Every design surface made by NewDesigner is recorded here, so that Dispose can dispose it
    ''' after the test has finished with its controls.
    ''' </summary>
    Private ReadOnly m_aSurfaces As New List(Of DesignSurface)
    ''' <summary>
    ''' Shared, because the timer handler built in the shared Answer function adds to it. Every
    ''' dialog that Answer acts on stays here until an instance's Dispose disposes the dialogs and
    ''' empties the list.
    ''' </summary>
    Private Shared ReadOnly s_aDialogs As New List(Of Form)

    ''' <summary>
    ''' COM classes are registered before anything creates them. The folder must exist before
    ''' OpenIde or NewDbServer write into it.
    ''' </summary>
    Public Sub New()
        ComStandIns.ComStandIns.Register()
        ' Needed because File.WriteAllText in OpenIde and the database creation in NewDbServer
        ' both write into this folder and do not create it.
        Directory.CreateDirectory(m_sFolder)
        ' A settings branch of its own, so no choice saved by another run changes the tools' options.
        m_oSettings = New CyvaTor.CAppSettings
        ' The second argument must stay equal to the last part of the registry key deleted in
        ' Dispose, or each run would leave a settings branch behind.
        m_oSettings.Init("SyvoRix Tests", Path.GetFileName(m_sFolder))
    End Sub

    ''' <summary>
    ''' Surfaces are disposed before the dialogs, and the registry branch is removed last.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The dialogs answered are disposed here: their finalizers would fail at exit.
        m_aSurfaces.ForEach(Sub(o) o.Dispose())
        ' The list is emptied as well, because it is shared. A later test's Dispose then cannot
        ' dispose the same forms a second time.
        s_aDialogs.ForEach(Sub(o) o.Dispose())
        s_aDialogs.Clear()
        ' Passing False means no exception is thrown when the branch was never written, as happens
        ' for a test that saves no setting.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SyvoRix Tests\" & Path.GetFileName(m_sFolder), False)
    End Sub

    ''' <summary>The code databases made from their templates, with one more VB item of two lines in the personal one.</summary>
    Private Function NewDbServer() As DbServer
        ' The database templates are taken from the folder of the assembly that defines Utils.
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        ' Both creation results are asserted, so a failed creation stops the test here rather than
        ' later at OpenDatabase. Between them, the two calls must leave Personal.mdb and Team.mdb
        ' in the folder, because both are opened below.
        Assert.True(Utils.CreateDatabaseFromDtd(False, sTemplates, m_sFolder))
        Assert.True(Utils.CreateDatabaseFromDtd(True, sTemplates, m_sFolder))
        ' The workspace is not kept in a field. It stays reachable only through the two databases
        ' put into the returned server.
        Dim ws As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim db As DAO.Database = ws.OpenDatabase(Path.Combine(m_sFolder, "Personal.mdb"))
        ' Opening the MacroDefs table directly as a table-type recordset lets AddNew and Update
        ' append one row to it.
        Dim rs As DAO.Recordset = db.OpenRecordset("MacroDefs", DAO.RecordsetTypeEnum.dbOpenTable)
        rs.AddNew()
        rs.Fields("LangID").Value = 1
        ' The alias "ife" is the word the AutoText test types before the caret. Its body keeps two
        ' spaces between If and Then, and the expanded text in that test shows both spaces kept.
        rs.Fields("Alias").Value = "ife"
        rs.Fields("Code").Value = "If  Then" & vbCrLf & "End If"
        rs.Fields("Enabled").Value = True
        rs.Update()
        ' Only the recordset is closed. The database stays open, because it becomes the server's
        ' gDbCode.
        rs.Close()
        ' Both databases come from the same folder. Calling this twice in one test re-creates the
        ' templates there.
        Dim oServer As New DbServer
        oServer.gDbCode = db
        oServer.gDbTeam = ws.OpenDatabase(Path.Combine(m_sFolder, "Team.mdb"))
        Return oServer
    End Function

    ''' <summary>Form1 on Mono's design surface (which leaves the form unnamed).</summary>
    Private Function NewDesigner() As IDesignerHost
        ' The surface's root component is a Form, so tests can cast RootComponent to Form and add
        ' controls to it.
        Dim oSurface As New DesignSurface(GetType(Form))
        m_aSurfaces.Add(oSurface)
        Dim oHost = CType(oSurface.GetService(GetType(IDesignerHost)), IDesignerHost)
        ' The designer explorer test expects this name in its first entry, "... [Form1] Form".
        oHost.RootComponent.Site.Name = "Form1"
        Return oHost
    End Function

    ''' <summary>
    ''' The file's text is what ActiveText starts from. The file sits in the same per-test folder as
    ''' the databases and is opened directly as the active document.
    ''' </summary>
    Private Function OpenIde(ByVal sFileName As String, ByVal sText As String) As StandInIde
        Dim sFile As String = Path.Combine(m_sFolder, sFileName)
        File.WriteAllText(sFile, sText)
        Return StandInIde.Open(sFile)
    End Function

    <Fact>
    Public Sub AutoTextExpandsTheAliasBeforeTheCaretIndentedAsItsLine()
        Dim ide = OpenIde("Module1.vb", "Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        ife" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        Dim oAutoText As New AutoText(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, NewDbServer(), Nothing, Nothing, Nothing, Nothing)
        Dim tdX = CType(ide.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)

        ide.MoveTo(3, 12)
        ' GetLastWordEx reads the word before the caret into LastWord, which the lookup below and
        ' the Delete call both use.
        Assert.True(oAutoText.GetLastWordEx(tdX))
        Dim iMacroID As Integer
        ' The ID comes back through the ByRef argument. A positive ID shows that a MacroDefs row
        ' matched the word.
        Dim sBody As String = oAutoText.GetAutoTextBodyIfAny(ide.Dte.ActiveDocument, iMacroID)
        Assert.True(iMacroID > 0)
        ' The connector puts the formatted body in place of the alias.
        Dim sCode As String = oAutoText.FormatCodeStringEx(sBody)
        Dim ep As EnvDTE.EditPoint = tdX.Selection.ActivePoint.CreateEditPoint()
        ' A negative count deletes backwards from the caret: -3 removes "ife" and leaves the edit
        ' point at column 9, where the formatted body is inserted.
        ep.Delete(-oAutoText.LastWord.Length)
        ep.Insert(sCode)

        ' The second line of the body, "End If", comes out with the same eight-space indent as the
        ' line the alias was on.
        Assert.Equal("Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        If  Then" & vbCrLf & "        End If" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf, ide.ActiveText)

        ' A word that is no alias has no body.
        ide.MoveTo(6, 11)
        Assert.True(oAutoText.GetLastWordEx(tdX))
        ' The lookup also overwrites the ID left by the earlier call, resetting it to 0 when
        ' nothing matches.
        Assert.Equal("", oAutoText.GetAutoTextBodyIfAny(ide.Dte.ActiveDocument, iMacroID))
        Assert.Equal(0, iMacroID)
        oAutoText.Shutdown()
    End Sub

    <Fact>
    Public Sub DifferencesShowTheSavedAndTheEditedVersionsOfTheActiveFile()
        Dim ide = OpenIde("Class1.cs", "class C" & vbCrLf & "{" & vbCrLf & "    int a;" & vbCrLf & "}" & vbCrLf)
        ide.Select(3, 9, 3, 10)
        ide.Type("b")

        ' The viewer is built only from the DTE and the settings. Init is what opens the form
        ' named ShowDiff, which is found below.
        Dim oDifferences As New Differences(CType(ide.Dte, EnvDTE.DTE), m_oSettings)
        oDifferences.Init()
        Dim oWindow As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "ShowDiff")
        ' Each row starts with a two-character mark: two spaces for an unchanged line, "- " for
        ' the saved line and "+ " for the edited one. For example, "-     int a;" is the mark
        ' followed by the line's own four spaces.
        Assert.Equal({"  class C", "  {", "-     int a;", "+     int b;", "  }"}, CType(oWindow.Controls("lstDifferences"), ListBox).Items.Cast(Of String)())

        ' Shut down twice: the second does nothing.
        oDifferences.Shutdown()
        oDifferences.Shutdown()
        ' Once shut down, no form named ShowDiff is left among the open forms.
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.Name = "ShowDiff")
    End Sub

    <Fact>
    Public Sub QuickControlsRenamerNamesTheListedControlsAfterTheirTexts()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        ' The controls keep designer-style names until the renamer runs. The two labels are given
        ' texts that produce the same name.
        Dim aControls() As Control = {oHost.CreateComponent(GetType(Button), "Button1"), oHost.CreateComponent(GetType(Label), "Label1"),
                                      oHost.CreateComponent(GetType(Label), "Label2")}
        ' Worked example: "&Save as file..." loses its ampersand and dots and keeps "Save As",
        ' giving btnSave_As. "First name, last" gives lblFirst_Name. "first name" gives the same
        ' name, which is taken, so it becomes lblFirst_Name1.
        aControls(0).Text = "&Save as file..."
        aControls(1).Text = "First name, last"
        aControls(2).Text = "first name"
        CType(oHost.RootComponent, Form).Controls.AddRange(aControls)

        Dim wndDesigner = ide.OpenDesigner(oHost, "Form1.vb [Design]")
        ' One server is shared by both rounds, so the Cancel round and the Rename round read the
        ' same databases.
        Dim oServer = NewDbServer()
        ' Cancelled, the dialog renames nothing; answered with its Rename button, as the user would, it renames.
        For Each sButton In {"btnCancel", "btnRename"}
            ' The timer must be running before RenameControls, because the dialog is modal and the
            ' call returns only after the dialog closes. The timer's ticks run inside the dialog's
            ' modal loop.
            Using tmrAnswer = Answer("QuickControlsRenamer", Sub(f) CType(f.Controls.Find(sButton, True)(0), Button).PerformClick())
                Call New QuickControlsRenamer(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, oServer, Nothing, wndDesigner, 0).RenameControls()
            End Using
            ' Names are checked only after Cancel. After Rename, the loop ends and the final
            ' assertion checks the new names.
            If sButton = "btnCancel" Then Assert.Equal({"Button1", "Label1", "Label2"}, aControls.Select(Function(c) c.Site.Name).ToArray())
        Next

        ' Two words at most, in title case, after the prefix of the control's type; a name taken gets a number.
        Assert.Equal({"btnSave_As", "lblFirst_Name", "lblFirst_Name1"}, aControls.Select(Function(c) c.Site.Name).ToArray())
    End Sub
    <Fact>
    Public Sub QuickControlsRenamerRenamesTheControlsInTheFormsCodeToo()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "    Inherits System.Windows.Forms.Form" & vbCrLf &
                          "    Friend WithEvents Button1 As System.Windows.Forms.Button" & vbCrLf & "    Private Sub InitializeComponent()" & vbCrLf &
                          "        Me.Button1 = New System.Windows.Forms.Button()" & vbCrLf & "        Me.Button1.Text = ""&Save as file...""" & vbCrLf &
                          "        Me.Controls.Add(Me.Button1)" & vbCrLf & "    End Sub" & vbCrLf &
                          "    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click" & vbCrLf &
                          "        Button1.Enabled = False" & vbCrLf & "    End Sub" & vbCrLf & "End Class" & vbCrLf)
        ' Here the designer window comes from the code file's project item rather than a design
        ' surface, so the control exists only in the code text, and the assertions read that text.
        Dim wndDesigner As EnvDTE.Window = ide.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner)

        Using tmrAnswer = Answer("QuickControlsRenamer", Sub(f) CType(f.Controls.Find("btnRename", True)(0), Button).PerformClick())
            Call New QuickControlsRenamer(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, NewDbServer(), Nothing, wndDesigner, 0).RenameControls()
        End Using
        ' The form's code names the control by its new name, so it still compiles.
        Assert.Contains("Handles btnSave_As.Click", ide.ActiveText)
        ' The eight leading spaces show that the statement inside the handler was renamed where it
        ' stands, not only in its declaration and Handles clause.
        Assert.Contains("        btnSave_As.Enabled = False", ide.ActiveText)
    End Sub

    ''' <summary>
    ''' Acts on the next modal dialog of the name (or caption, as a message box's) once it shows (its modal loop runs the timer), and closes it if it is
    ''' still open.
    ''' </summary>
    Private Shared Function Answer(ByVal sForm As String, ByVal oAction As Action(Of Form)) As Timer
        ' A Windows Forms timer ticks on the UI thread's message loop. That lets it fire while
        ' ShowDialog's modal loop is running inside the code under test.
        Dim tmrAnswer As New Timer With {.Interval = 50}
        AddHandler tmrAnswer.Tick, Sub()
                                       ' Dialogs are matched by Name and message boxes by their
                                       ' caption. Only modal forms count, so a modeless window
                                       ' with the same name is passed over.
                                       Dim oDialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso (f.Name = sForm OrElse f.Text = sForm))
                                       If oDialog Is Nothing Then Return
                                       ' The timer stops before acting, so the action runs once
                                       ' even when it opens a nested modal dialog, as the control
                                       ' spy's OK button does with its message box.
                                       tmrAnswer.Stop()
                                       s_aDialogs.Add(oDialog)
                                       oAction(oDialog)
                                       ' An empty action, as used for message boxes, leaves the
                                       ' form open. Closing it here ends the modal loop so the
                                       ' caller returns.
                                       If oDialog.Visible Then oDialog.Close()
                                   End Sub
        tmrAnswer.Start()
        ' The timer is returned running, and the caller's Using disposes it. Disposing it also
        ' stops a timer whose dialog never appeared, so it cannot act on a dialog from later code.
        Return tmrAnswer
    End Function

    <Fact>
    Public Sub SortProceduresSortsTheActiveDocumentsMembers()
        Dim ide = OpenIde("Class1.vb", "Public Class Class1" & vbCrLf & _
                          "    Public Sub Zeta()" & vbCrLf & "    End Sub" & vbCrLf & vbCrLf & _
                          "    Private m_iCount As Integer" & vbCrLf & vbCrLf & _
                          "    Public Sub Alpha()" & vbCrLf & "    End Sub" & vbCrLf & _
                          "End Class" & vbCrLf)
        ' The caret is placed on Zeta's line inside the class before the options are asked for.
        ide.MoveTo(2, 10)
        Dim sBefore As String = ide.ActiveText
        ' Cancelled, the options dialog sorts nothing.
        Using tmrAnswer = Answer("SortProcedures", Sub(f) CType(f.Controls("cmdCancel"), Button).PerformClick())
            ' The database server and the other services are passed as Nothing. Cancelling the
            ' options returns without touching the text.
            Call New CSortProcedures(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, Nothing, Nothing, Nothing, Nothing).GetOptions()
        End Using
        Assert.Equal(sBefore, ide.ActiveText)
        ' The options dialog is answered with the active document as the scope.
        Using tmrAnswer = Answer("SortProcedures", Sub(f)
                                                       ' The scope is chosen by position in the combo box,
                                                       ' so reordering its entries changes which scope
                                                       ' index 1 picks.
                                                       CType(f.Controls("cboScope"), ComboBox).SelectedIndex = 1
                                                       CType(f.Controls("cmdOK"), Button).PerformClick()
                                                   End Sub)
            ' Worked order: Alpha and Zeta are both public Subs, so the name puts Alpha first.
            ' m_iCount is private, so it moves after both, even though it lay between them.
            Dim oSort As New CSortProcedures(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, Nothing, Nothing, Nothing, Nothing)
            ' GetOptions also sorts once OK is pressed, so no separate sort call follows.
            oSort.GetOptions()
        End Using

        ' By scope, then type, then name, as the default order says.
        Assert.Equal("Public Class Class1" & vbCrLf & vbCrLf & _
                     "    Public Sub Alpha()" & vbCrLf & "    End Sub" & vbCrLf & _
                     "    Public Sub Zeta()" & vbCrLf & "    End Sub" & vbCrLf & vbCrLf & _
                     "    Private m_iCount As Integer" & vbCrLf & _
                     "End Class" & vbCrLf, ide.ActiveText)
    End Sub

    <Fact>
    Public Sub SortProceduresLeaveAMemberInTheIfBlockThatEndsTheClass()
        Dim ide = OpenIde("Class1.vb", "Public Class Class1" & vbCrLf & _
                          "    Public Sub Zeta()" & vbCrLf & "    End Sub" & vbCrLf & _
                          "#If Not DEBUG Then" & vbCrLf & _
                          "    Public Sub Alpha()" & vbCrLf & "    End Sub" & vbCrLf & _
                          "#End If" & vbCrLf & _
                          "End Class" & vbCrLf)
        ' As in the other sort tests, the caret is on Zeta's line inside the class.
        ide.MoveTo(2, 10)
        Using tmrAnswer = Answer("SortProcedures", Sub(f)
                                                       CType(f.Controls("cboScope"), ComboBox).SelectedIndex = 1
                                                       CType(f.Controls("cmdOK"), Button).PerformClick()
                                                   End Sub)
            Call New CSortProcedures(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, Nothing, Nothing, Nothing, Nothing).GetOptions()
        End Using

        ' Alpha stays inside its conditional block.
        Dim sAfter As String = ide.ActiveText
        ' InRange takes the value and then the low and high bounds, so Alpha's position must fall
        ' between the #If line and the #End If line.
        Assert.InRange(sAfter.IndexOf("Public Sub Alpha()"), sAfter.IndexOf("#If Not DEBUG Then"), sAfter.IndexOf("#End If"))
    End Sub

    <Fact>
    Public Sub SortProceduresMoveATypeThatStartsOnTheFirstLineWhole()
        ' Zeta is a top-level class whose header is the very first line of the file.
        Dim ide = OpenIde("Class1.vb", "Public Class Zeta" & vbCrLf & "End Class" & vbCrLf & "Public Class Alpha" & vbCrLf & "End Class" & vbCrLf)
        ' The caret is on Alpha's header.
        ide.MoveTo(3, 3)
        Using tmrAnswer = Answer("SortProcedures", Sub(f)
                                                       CType(f.Controls("cboScope"), ComboBox).SelectedIndex = 1
                                                       CType(f.Controls("cmdOK"), Button).PerformClick()
                                                   End Sub)
            Call New CSortProcedures(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, Nothing, Nothing, Nothing, Nothing).GetOptions()
        End Using

        Assert.Equal("Public Class Alpha" & vbCrLf & "End Class" & vbCrLf & "Public Class Zeta" & vbCrLf & "End Class" & vbCrLf, ide.ActiveText)
    End Sub

    <Fact>
    Public Sub SortProceduresKeepTheEndOfARegionThatOpensInTheHeader()
        Dim ide = OpenIde("Class1.vb", "#Region ""Types""" & vbCrLf & "Public Class Class1" & vbCrLf & _
                          "    Public Sub Zeta()" & vbCrLf & "    End Sub" & vbCrLf & vbCrLf & _
                          "    Public Sub Alpha()" & vbCrLf & "    End Sub" & vbCrLf & _
                          "End Class" & vbCrLf & "#End Region" & vbCrLf)
        ide.MoveTo(3, 10)
        Using tmrAnswer = Answer("SortProcedures", Sub(f)
                                                       CType(f.Controls("cboScope"), ComboBox).SelectedIndex = 1
                                                       CType(f.Controls("cmdOK"), Button).PerformClick()
                                                   End Sub)
            Call New CSortProcedures(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, Nothing, Nothing, Nothing, Nothing).GetOptions()
        End Using

        ' Splitting on CrLf and Lf with RemoveEmptyEntries drops blank lines, so only the order of
        ' non-empty lines is compared. #End Region must still come last.
        Assert.Equal({"#Region ""Types""", "Public Class Class1", "    Public Sub Alpha()", "    End Sub", "    Public Sub Zeta()", "    End Sub", "End Class", "#End Region"},
                     ide.ActiveText.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    ''' <summary>
    ''' A default of -1 tells a key that was never saved apart from a saved 0 or 1. The value is
    ''' converted with CInt.
    ''' </summary>
    Private Function Setting(ByVal sSection As String, ByVal sKey As String) As Integer
        Return CInt(m_oSettings.GetSetting(sSection, sKey, -1))
    End Function

    <Fact>
    Public Sub ShowCoordinatesOptionsKeepWhatOkConfirmsOnly()
        ' An empty file is used, because the options form needs an active document but no code.
        Dim ide = OpenIde("Form1.vb", "")
        Using tmrAnswer = Answer("ShowCoordinatesForm", Sub(f)
                                                            CType(f.Controls.Find("chkEnableCoord", True)(0), CheckBox).Checked = False
                                                            CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                                        End Sub)
            ' GetOption shows the options form modally, and the timer answers it.
            Call New ShowCoordinatesForm(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings).GetOption()
        End Using
        Assert.Equal(0, Setting("Designer Tools\Helpers", "EnableCoordinates"))
        ' The sizer box was not touched and still reads 1 after OK, which shows that OK saves each
        ' box's state.
        Assert.Equal(1, Setting("Designer Tools\Helpers", "EnableSizer"))

        ' Cancel keeps nothing.
        Using tmrAnswer = Answer("ShowCoordinatesForm", Sub(f)
                                                            CType(f.Controls.Find("chkEnableSizer", True)(0), CheckBox).Checked = False
                                                            CType(f.Controls.Find("cmdCancel", True)(0), Button).PerformClick()
                                                        End Sub)
            Call New ShowCoordinatesForm(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings).GetOption()
        End Using
        ' The unchecked sizer box was cancelled, so the value saved by the first OK remains.
        Assert.Equal(1, Setting("Designer Tools\Helpers", "EnableSizer"))
    End Sub

    <Fact>
    Public Sub CodeViewAssistantOptionsSayWhetherOkChangedThem()
        Dim ide = OpenIde("Class1.cs", "")
        Using tmrAnswer = Answer("FCVAOptions", Sub(f)
                                                    CType(f.Controls.Find("chkEOL", True)(0), CheckBox).Checked = False
                                                    CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                                End Sub)
            ' The DTE is passed both as the first and as the last constructor argument.
            Dim frmOptions As New FCVAOptions(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, CType(ide.Dte, EnvDTE.DTE))
            Assert.True(frmOptions.GetOption())
            ' GetOption returns True for OK, and SettingsChanged separately says whether any
            ' option differs from what was saved.
            Assert.True(frmOptions.SettingsChanged)
        End Using
        Assert.Equal(0, Setting("CVA", "ShowEolDetails"))

        ' OK with nothing changed says so.
        Using tmrAnswer = Answer("FCVAOptions", Sub(f) CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick())
            ' The end-of-line box is already saved as unchecked, so pressing OK again changes
            ' nothing: GetOption is still True while SettingsChanged is False.
            Dim frmSame As New FCVAOptions(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, CType(ide.Dte, EnvDTE.DTE))
            Assert.True(frmSame.GetOption())
            Assert.False(frmSame.SettingsChanged)
        End Using
    End Sub

    <Fact>
    Public Sub XmlPreviewShowsTheCommentOfTheMemberAtTheCaret()
        Dim ide = OpenIde("Class1.cs", "class C" & vbCrLf & "{" & vbCrLf & "    /// <summary>Adds two numbers.</summary>" & vbCrLf & _
                          "    int Add(int a, int b) { return a + b; }" & vbCrLf & "}" & vbCrLf)
        ide.MoveTo(4, 10)
        Dim oPreview As New SubsystemPreviewXML.PreviewXML(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, Nothing, Nothing)
        oPreview.ShowResults()
        Assert.True(oPreview.IsVisible())
        ' Exactly one tool window has been made. Its first control is the hosted pane, and
        ' txtPreview holds the summary text without its tags.
        Assert.Equal("Adds two numbers.", ide.ToolWindowsMade.Single().Form.Controls(0).Controls("txtPreview").Text)
        oPreview.Shutdown()
        ' After Shutdown, the preview reports that its window is no longer created.
        Assert.False(oPreview.IsCreated())
    End Sub

    <Fact>
    Public Sub CodeLibraryInsertsTheSelectedItemAtTheCaret()
        Dim ide = OpenIde("Module1.vb", "Module Module1" & vbCrLf & "    " & vbCrLf & "End Module" & vbCrLf)
        Dim oServer = NewDbServer()
        Dim oLibrary As New CodeLibrary(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, oServer, Nothing)
        ' The window is shown before the rows exist, so the Refresh command below is what loads
        ' them.
        oLibrary.ShowWindow()
        ' A folder and an item in it, as the library keeps them.
        Dim rs As DAO.Recordset = oServer.gDbCode.OpenRecordset("CodeLibrary", DAO.RecordsetTypeEnum.dbOpenTable)
        ' Each array holds ItemID, ParentID, Name and Code. The folder has ParentID 0 and no code.
        ' Beep has ParentID 1, the folder's ID, so it shows as Nodes(0).Nodes(0).
        For Each aRow In {New Object() {1, 0, "Sounds", DBNull.Value}, New Object() {2, 1, "Beep", "Beep()"}}
            rs.AddNew()
            rs.Fields("ItemID").Value = aRow(0)
            rs.Fields("ParentID").Value = aRow(1)
            rs.Fields("Name").Value = aRow(2)
            rs.Fields("Code").Value = aRow(3)
            rs.Update()
        Next
        rs.Close()
        ' HandleCommand returns True for a command name that belongs to the library.
        Assert.True(oLibrary.HandleCommand("CodeLibrary_Refresh"))

        Dim tvwLibrary = CType(ide.ToolWindowsMade.Single().Form.Controls(0).Controls("tvwLibrary"), TreeView)
        tvwLibrary.SelectedNode = tvwLibrary.Nodes(0).Nodes(0)
        ide.MoveTo(2, 5)
        Assert.True(oLibrary.HandleCommand("CodeLibrary_InsertInCode"))
        Assert.Equal("Module Module1" & vbCrLf & "    Beep()" & vbCrLf & "End Module" & vbCrLf, ide.ActiveText)
        ' A command of another tool is left to it.
        Assert.False(oLibrary.HandleCommand("ExtendedFind"))
        ' The first instance is shut down before a second one, built with an add-in, registers the
        ' commands.
        oLibrary.Shutdown()

        ' The add-in names the library's commands, those without an image too.
        Call New CodeLibrary(CType(ide.Dte, EnvDTE.DTE), ide.AddAddIn("AxtCs2008_2K5.Connect", Nothing)).UISetup_AddCommands()
        Assert.Equal(9, ide.CommandNames.Count(Function(n) n.StartsWith("AxtCs2008_2K5.Connect.CodeLibrary_")))
    End Sub

    <Fact>
    Public Sub ControlSpyNamesTheSelectedControlAfterTheTextTypedAndRefusesATakenName()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        ' TextBox1 is the name the second round tries to take for the button.
        Dim btnX = CType(oHost.CreateComponent(GetType(Button), "Button1"), Button)
        CType(oHost.RootComponent, Form).Controls.AddRange({btnX, CType(oHost.CreateComponent(GetType(TextBox), "TextBox1"), Control)})
        Dim oSpy As New NewControlSpy(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, NewDbServer(), Nothing, ide.OpenDesigner(oHost, "Form1.vb [Design]"))
        ' The button is made the designer's selection, and HandleSelectedControl acts on that
        ' selection.
        CType(btnX.Site.GetService(GetType(ISelectionService)), ISelectionService).SetSelectedComponents({btnX})

        ' The name made from the first two words of the text, as Name << Text makes it.
        Using tmrAnswer = Answer("NewControlSpyForm", Sub(f)
                                                          ' Worked example: with only the first two words of
                                                          ' "&Save the file" kept, the ampersand dropped and
                                                          ' the words joined without a separator, the name
                                                          ' becomes Save plus The after the btn prefix, giving
                                                          ' btnSaveThe.
                                                          CType(f.Controls.Find("rdbNoAutoFill", True)(0), RadioButton).Checked = True
                                                          CType(f.Controls.Find("chkUseOnlyTextFirstWords", True)(0), CheckBox).Checked = True
                                                          f.Controls.Find("txtWords", True)(0).Text = "2"
                                                          f.Controls.Find("txtText", True)(0).Text = "&Save the file"
                                                          CType(f.Controls.Find("btnSyncName", True)(0), Button).PerformClick()
                                                          CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                                      End Sub)
            ' The call returns only after the spy's form, which is modal, has been closed.
            oSpy.HandleSelectedControl(True)
        End Using
        Assert.Equal("btnSaveThe", btnX.Site.Name)
        ' Only the name changes; the caption keeps its ampersand.
        Assert.Equal("&Save the file", btnX.Text)

        ' A name that another control has is refused with a message: the dialog stays until cancelled.
        Dim bStayed As Boolean
        Using tmrAnswer = Answer("NewControlSpyForm", Sub(f)
                                                          f.Controls.Find("txtName", True)(0).Text = "TextBox1"
                                                          ' The message box opens modally from the OK click,
                                                          ' so its timer must already be running before the
                                                          ' click. The empty action leaves the closing to
                                                          ' Answer.
                                                          Using tmrMessage = Answer("CodeSMART", Sub(m)
                                                                                                 End Sub)
                                                              CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                                          End Using
                                                          ' This is read after the message box has been
                                                          ' closed, so True means the spy's form outlived the
                                                          ' refused OK.
                                                          bStayed = f.Visible
                                                          CType(f.Controls.Find("btnCancel", True)(0), Button).PerformClick()
                                                      End Sub)
            oSpy.HandleSelectedControl(True)
        End Using
        Assert.True(bStayed)
        Assert.Equal("btnSaveThe", btnX.Site.Name)
        oSpy.Shutdown()
    End Sub

    <Fact>
    Public Sub ControlSpyNamesAfterTheTextWithTheStandardsOffAndReportsNoCancelledName()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        Dim btnX = CType(oHost.CreateComponent(GetType(Button), "Button1"), Button)
        CType(oHost.RootComponent, Form).Controls.Add(btnX)
        ' The setting is saved before the spy is made, and only into this instance's settings
        ' branch.
        m_oSettings.SaveSetting("Naming Standards", "Enable", 0)
        Dim oSpy As New NewControlSpy(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, NewDbServer(), Nothing, ide.OpenDesigner(oHost, "Form1.vb [Design]"))
        CType(btnX.Site.GetService(GetType(ISelectionService)), ISelectionService).SetSelectedComponents({btnX})

        ' Name << Text without the standards: the text's name, with no prefix; OK returns it.
        Dim sName As String
        Using tmrAnswer = Answer("NewControlSpyForm", Sub(f)
                                                          CType(f.Controls.Find("rdbNoAutoFill", True)(0), RadioButton).Checked = True
                                                          f.Controls.Find("txtText", True)(0).Text = "Save"
                                                          CType(f.Controls.Find("btnSyncName", True)(0), Button).PerformClick()
                                                          CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                                      End Sub)
            ' HandleSelectedControl returns the name it set.
            sName = oSpy.HandleSelectedControl(True)
        End Using
        Assert.Equal("Save", sName)
        Assert.Equal("Save", btnX.Site.Name)

        ' A name edited and then cancelled is no new name.
        Using tmrAnswer = Answer("NewControlSpyForm", Sub(f)
                                                          f.Controls.Find("txtName", True)(0).Text = "btnOther"
                                                          CType(f.Controls.Find("btnCancel", True)(0), Button).PerformClick()
                                                      End Sub)
            sName = oSpy.HandleSelectedControl(True)
        End Using
        ' After Cancel, the returned name is empty even though txtName had been edited.
        Assert.Equal("", sName)
        oSpy.Shutdown()
    End Sub

    <Fact>
    Public Sub AutoBracketsCloseTheBracketTypedAtTheEndOfALineOnly()
        Dim ide = OpenIde("Module1.vb", "Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        Foo" & vbCrLf & "        ' Bar" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        ' Both keys are saved before LoadOptions, which the test calls before any bracket is
        ' handled.
        For Each sKey In {"EnableAutoBrackets", "EnableRound"}
            m_oSettings.SaveSetting("AutoBrackets", sKey, 1)
        Next
        Dim oBrackets As New AutoBrackets(CType(ide.Dte, EnvDTE.DTE), m_oSettings)
        oBrackets.LoadOptions()
        Dim tdX = CType(ide.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)

        ide.MoveTo(3, 12)
        Dim iKey As Short = 57
        ' The key is passed ByRef. After the call it reads 0 when the tool took the key, and it
        ' keeps its value when the key is left to the editor.
        oBrackets.HandleBracket(tdX, "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}", iKey, True)
        Assert.Equal(0S, iKey)
        ' The typed x lands between the two brackets, so the caret was left inside them.
        ide.Type("x")
        Assert.Contains(vbCrLf & "        Foo(x)" & vbCrLf, ide.ActiveText)

        ' In a comment, and mid-line, the key is left to the editor.
        For Each aAt In {New Integer() {4, 14}, New Integer() {3, 10}}
            ' (4, 14) is the end of "        ' Bar", which lies inside a comment. (3, 10) is
            ' between the F and the o of "Foo(x)".
            ide.MoveTo(aAt(0), aAt(1))
            ' The value is reset each round, because the ByRef call could have changed it.
            iKey = 57
            oBrackets.HandleBracket(tdX, "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}", iKey, True)
            Assert.Equal(57S, iKey)
        Next
    End Sub

    Private Shared Function Listed(ByVal oForm As Form, ByVal sList As String) As String()
        ' Find with True also searches nested controls. Items are turned into text with ToString.
        Return CType(oForm.Controls.Find(sList, True)(0), ListBox).Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub TabOrderDesignerSetsTheTabOrderChosenInItsList()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        ' txtName comes first and btnOK second in both the control list and the order list.
        Dim aControls() As Control = {oHost.CreateComponent(GetType(TextBox), "txtName"), oHost.CreateComponent(GetType(Button), "btnOK")}
        aControls(1).Text = "OK"
        CType(oHost.RootComponent, Form).Controls.AddRange(aControls)

        ' A control moved up in the list; Apply sets the order.
        Dim asListed() As String = Nothing
        Using tmrAnswer = Answer("TabOrderDesigner", Sub(f)
                                                         asListed = Listed(f, "lstOrder")
                                                         ' Index 1 is btnOK. Moving it up and applying makes
                                                         ' btnOK's TabIndex 0 and txtName's 1.
                                                         CType(f.Controls.Find("lstOrder", True)(0), ListBox).SelectedIndex = 1
                                                         CType(f.Controls.Find("btnUp", True)(0), Button).PerformClick()
                                                         CType(f.Controls.Find("btnApply", True)(0), Button).PerformClick()
                                                     End Sub)
            Dim oTabOrder As New SubsystemDesigner.TabOrder(CType(ide.Dte, EnvDTE.DTE), m_oSettings, ide.OpenDesigner(oHost, "Form1.vb [Design]"), 0)
            oTabOrder.SetTabOrder()
            oTabOrder.ShutDown()
        End Using
        ' Each entry in the order list reads "name (text)".
        Assert.Equal({"txtName (txtName)", "btnOK (OK)"}, asListed)
        Assert.Equal({1, 0}, aControls.Select(Function(c) c.TabIndex).ToArray())

        ' A designer with nothing on it has no list (a message says so).
        Dim bListed As Boolean
        ' Both timers run during the one call. The message is closed by Answer, and the list timer
        ' records whether the tab order form ever opened.
        Using tmrMessage = Answer("CodeSMART", Sub(m)
                                               End Sub), tmrList = Answer("TabOrderDesigner", Sub(f) bListed = True)
            Call New SubsystemDesigner.TabOrder(CType(ide.Dte, EnvDTE.DTE), m_oSettings, ide.OpenDesigner(NewDesigner(), "Form2.vb [Design]"), 0).SetTabOrder()
        End Using
        ' An empty designer, captioned Form2, shows the message and never opens the list.
        Assert.False(bListed)
    End Sub

    <Fact>
    Public Sub HotKeysAreGivenToTheCaptionsOfTheDesignersControls()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        Dim aControls() As Control = {oHost.CreateComponent(GetType(Button), "btnOK"), oHost.CreateComponent(GetType(Button), "btnOpen"),
                                      oHost.CreateComponent(GetType(TextBox), "txtName")}
        aControls(0).Text = "OK"
        aControls(1).Text = "Open"
        aControls(2).Text = "Jane"
        CType(oHost.RootComponent, Form).Controls.AddRange(aControls)

        ' Text boxes are left out; Assign and Apply write the hot keys into the captions.
        Dim asListed() As String = Nothing
        Using tmrAnswer = Answer("HotKeySupp", Sub(f)
                                                   asListed = Listed(f, "lstControls")
                                                   ' Assign picks the hot keys in the list, and Apply
                                                   ' writes them into the captions.
                                                   CType(f.Controls.Find("btnAssign", True)(0), Button).PerformClick()
                                                   CType(f.Controls.Find("btnApply", True)(0), Button).PerformClick()
                                               End Sub)
            Dim oHotKey As New SubsystemDesigner.HotKey(CType(ide.Dte, EnvDTE.DTE), m_oSettings, ide.OpenDesigner(oHost, "Form1.vb [Design]"), NewDbServer(), Nothing, 0)
            oHotKey.SetHotKey()
            oHotKey.ShutDown()
        End Using
        ' List entries read "name: text", and the text box is absent.
        Assert.Equal({"btnOK: OK", "btnOpen: Open"}, asListed)
        ' Worked example: OK takes O, giving "&OK". O is then taken, so Open gets its next letter,
        ' p, giving "O&pen". The text box's text is unchanged.
        Assert.Equal({"&OK", "O&pen", "Jane"}, aControls.Select(Function(c) c.Text).ToArray())
    End Sub

    Private Shared Function Lines(ByVal aNodes As TreeNodeCollection, Optional ByVal sIndent As String = "") As IEnumerable(Of String)
        ' The tree is flattened depth-first, with each node before its children and two more
        ' spaces of indent per level, so the array shows the hierarchy.
        Return aNodes.Cast(Of TreeNode)().SelectMany(Function(n) {sIndent & n.Text}.Concat(Lines(n.Nodes, sIndent & "  ")))
    End Function

    <Fact>
    Public Sub DesignerExplorerShowsTheComponentsOfTheActiveDesignerAsATree()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        Dim grpX = CType(oHost.CreateComponent(GetType(GroupBox), "grpOptions"), GroupBox)
        grpX.Text = "Options"
        Dim btnX = CType(oHost.CreateComponent(GetType(Button), "btnOK"), Button)
        btnX.Text = "&OK"
        grpX.Controls.Add(btnX)
        CType(oHost.RootComponent, Form).Controls.Add(grpX)
        ' The third argument ties the designer to the code file's full name.
        Dim wndDesigner = ide.OpenDesigner(oHost, "Form1.vb [Design]", ide.Dte.ActiveDocument.FullName)

        Dim oExplorer As New SubsystemDesigner.DesignerExplorer(CType(ide.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, NewDbServer(), Nothing)
        ' NewWindowActivated hands the explorer the designer window that it builds its tree from
        ' when shown.
        oExplorer.NewWindowActivated(wndDesigner, Nothing)
        oExplorer.ShowWindow()
        ' Each entry reads "text [name] type". The form's entry shows "..." where a text would be.
        ' The newest tool window is the explorer's.
        Assert.Equal({"... [Form1] Form", "  Options [grpOptions] GroupBox", "    OK [btnOK] Button"}, Lines(CType(ide.ToolWindowsMade.Last().Form.Controls(0), TreeView).Nodes).ToArray())
        oExplorer.Shutdown()
    End Sub
End Class
