Imports System.ComponentModel.Design
Imports System.IO
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Various
Imports SyvoRix.CodeSMART10.Various.SubsystemAutoText
Imports SyvoRix.CodeSMART10.Various.SubsystemDesigner
Imports SyvoRix.CodeSMART10.Various.SubsystemDifferences
Imports SyvoRix.CodeSMART10.Various.SubsystemPreviewXML
Imports VisualStudioStandIn
Imports Xunit

' Mono's Windows Forms has one UI thread: the test classes that show windows (dialogs answered by a timer, tool
' windows, tips) can't run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Part 046 (SyvoRix.CodeSMART10.Various) on the stand-in IDE: AutoText over the personal database made from its
''' template, AutoBrackets, the name and text changer and the controls renamer on a designer, the designer helpers' and
''' the Code View Assistant's options, and the Designer Explorer, the tab order designer, the hot keys helper, the
''' property tips, the differences viewer and the XML comments preview over the stand-ins of their COM components.
''' </summary>
Public Class SyvoRixCodeSMART10VariousTests
    Implements IDisposable

    ''' <summary>
    ''' Language identifier passed to HandleBracket for the VB document. The C# test below passes a
    ''' second identifier that differs from this one in a single digit.
    ''' </summary>
    Private Const S_VB As String = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"

    ''' <summary>
    ''' Holds every design surface that NewDesigner makes for this instance. xUnit makes a new
    ''' instance for each test, so Dispose frees only the current test's surfaces.
    ''' </summary>
    Private ReadOnly m_aSurfaces As New List(Of DesignSurface)
    ''' <summary>
    ''' This list is Shared because Answer and its timer handler are Shared and reach no instance.
    ''' Tests run one at a time, so at any moment the list holds only the current test's dialogs
    ''' until Dispose empties it.
    ''' </summary>
    Private Shared ReadOnly s_aDialogs As New List(Of Form)

    ''' <summary>
    ''' Form1 on Mono's design surface (which leaves the form unnamed).
    ''' </summary>
    Private Function NewDesigner() As IDesignerHost
        ' The surface creates a Form as its root component, and the tests place their controls on
        ' that form.
        Dim oSurface As New DesignSurface(GetType(Form))
        ' Kept so that Dispose frees the surface at the end of the test.
        m_aSurfaces.Add(oSurface)
        Dim oHost = CType(oSurface.GetService(GetType(IDesignerHost)), IDesignerHost)
        ' The designer tools report the root by this name. For example, the Designer Explorer's
        ' top node reads "... [Form1] Form".
        oHost.RootComponent.Site.Name = "Form1"
        Return oHost
    End Function

    ''' <summary>
    ''' The designers, and the dialogs answered (closed, not disposed, which their finalizers would fail at exit).
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Surfaces and answered dialogs are disposed here on the test's own thread, after the
        ' test's asserts have run.
        m_aSurfaces.ForEach(Sub(o) o.Dispose())
        s_aDialogs.ForEach(Sub(o) o.Dispose())
        ' Emptied so that the next test does not dispose these forms a second time.
        s_aDialogs.Clear()
    End Sub

    ''' <summary>
    ''' A settings store as the add-in hands it in (HKCU or HKLM), kept in memory.
    ''' </summary>
    Private NotInheritable Class Settings
        Implements DraraRen.CAppSettings

        ''' <summary>
        ''' Keys are "Section\Key" and ignore case. A test presets entries such as
        ''' "AutoText\AllowInComments" to steer the code under test, and reads back what that code
        ''' saved.
        ''' </summary>
        Public ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' Plain auto-properties; nothing in this class reads them.
        ''' </summary>
        Public Property RootKey As DraraRen.ESettingsRoot Implements DraraRen._CAppSettings.RootKey
        Public Property MainBranch As String Implements DraraRen._CAppSettings.MainBranch
        Public Property CompanyName As String Implements DraraRen._CAppSettings.CompanyName
        Public Property AppName As String Implements DraraRen._CAppSettings.AppName

        ''' <summary>
        ''' Always reports 0.
        ''' </summary>
        Public ReadOnly Property LastApiError As Integer Implements DraraRen._CAppSettings.LastApiError
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Does nothing, because the values live only in the dictionary and there is nothing to
        ''' open.
        ''' </summary>
        Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements DraraRen._CAppSettings.Init
        End Sub

        ''' <summary>
        ''' Joins section and key with a backslash. For example, Section "CVA" with Key "RHSCharPos"
        ''' looks up "CVA\RHSCharPos". A missing key returns Default, which is Nothing when omitted.
        ''' The ByRef parameters match the interface's signature.
        ''' </summary>
        Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements DraraRen._CAppSettings.GetSetting
            Dim oValue As Object = Nothing
            Return If(Values.TryGetValue(Section & "\" & Key, oValue), oValue, [Default])
        End Function

        Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements DraraRen._CAppSettings.SaveSetting
            ' Adds the key or overwrites it, so a test can assert exactly the value an options
            ' dialog saved last.
            Values(Section & "\" & Key) = Setting
        End Sub
    End Class

    Private Shared Function NewFolder() As String
        ' The "N" format gives the GUID as bare hex digits, so every call yields a folder name of
        ' its own.
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "cs10various_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>
    ''' The personal and team databases made from their templates beside the add-in, with one more VB item of two
    ''' lines in the personal one.
    ''' </summary>
    Private Shared Function NewDbServer() As DbServer
        Dim sDest As String = NewFolder()
        ' The calls with False and with True each build a database from templates in the folder of
        ' the assembly holding Utils. Between them they produce the Personal.mdb and Team.mdb
        ' opened below. Asserting here stops the test at the failing step rather than at a later
        ' lookup.
        Assert.True(Utils.CreateDatabaseFromDtd(False, Path.GetDirectoryName(GetType(Utils).Assembly.Location), sDest))
        Assert.True(Utils.CreateDatabaseFromDtd(True, Path.GetDirectoryName(GetType(Utils).Assembly.Location), sDest))
        ' A DAO workspace lets the new database be opened directly, so one row can be added before
        ' the add-in reads it.
        Dim ws As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim db As DAO.Database = ws.OpenDatabase(Path.Combine(sDest, "Personal.mdb"))
        ' A table-type recordset on MacroDefs, the table the AutoText lookups read.
        Dim rs As DAO.Recordset = db.OpenRecordset("MacroDefs", DAO.RecordsetTypeEnum.dbOpenTable)
        rs.AddNew()
        ' The row "ife" with a two-line body. The first AutoText test expands it in a VB document,
        ' and the other aliases the tests use come from the template.
        rs.Fields("LangID").Value = 1
        rs.Fields("Alias").Value = "ife"
        rs.Fields("Code").Value = "If  Then" & vbCrLf & "End If"
        rs.Fields("Enabled").Value = True
        ' Update commits the new row. Only the recordset is closed afterwards; the database stays
        ' open because the server hands it on.
        rs.Update()
        rs.Close()
        Dim oServer As New DbServer
        ' The personal database stays open as gDbCode and the team one as gDbTeam, for the object
        ' under test to query.
        oServer.gDbCode = db
        oServer.gDbTeam = ws.OpenDatabase(Path.Combine(sDest, "Team.mdb"))
        Return oServer
    End Function

    Private Shared Function OpenIde(ByVal sFileName As String, ByVal sText As String) As StandInIde
        ' Each call writes its file into a folder of its own, so files of the same name from
        ' different calls never clash.
        Dim sFile As String = Path.Combine(NewFolder(), sFileName)
        File.WriteAllText(sFile, sText)
        Return StandInIde.Open(sFile)
    End Function

    Private Shared Function NewAutoText(ByVal ide As StandInIde, ByVal oSettings As Settings) As AutoText
        ' COM components are registered before any add-in object is built. Every test or factory
        ' here does so before constructing one.
        ComStandIns.ComStandIns.Register()
        ' The first Settings is the store the caller configured and the second is a fresh empty
        ' one. Each call also builds a new pair of databases, so two AutoText objects never share
        ' a database.
        Return New AutoText(ide.Dte, Nothing, oSettings, New Settings, NewDbServer(), Nothing, Nothing)
    End Function

    Private Shared Function ActiveTextDocument(ByVal ide As StandInIde) As EnvDTE.TextDocument
        ' Object("TextDocument") yields the text view of the active document, which the add-in's
        ' word, bracket and edit-point calls take.
        Return CType(ide.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
    End Function

    ''' <summary>
    ''' The word before the caret, looked up as the keyboard handler does, in its document's language; "" where
    ''' nothing expands.
    ''' </summary>
    Private Shared Function BodyAt(ByVal oAutoText As AutoText, ByVal ide As StandInIde, ByVal iLine As Integer, ByVal iColumn As Integer) As String
        ' Lines and columns count from 1. In "        ife", eight spaces and three letters make 11
        ' characters, so column 12 sits just after the word.
        ide.MoveTo(iLine, iColumn)
        ' Returns Nothing when no word is read. This keeps "no word" (Nothing) apart from "word
        ' read, but no body" ("").
        If Not oAutoText.GetLastWordEx(ActiveTextDocument(ide)) Then Return Nothing
        ' The literal 0 fills the macro-id parameter, so any id the lookup returns is dropped. The
        ' next test passes a variable to see it.
        Return oAutoText.GetAutoTextBodyIfAny(ide.Dte.ActiveDocument, 0)
    End Function

    <Fact>
    Public Sub AutoTextExpandsTheAliasBeforeTheCaretIndentedAsItsLine()
        Dim ide = OpenIde("Module1.vb", "Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        ife" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        Dim oAutoText = NewAutoText(ide, New Settings)

        ' Column 12 is right after "ife" (8 spaces plus 3 letters).
        ide.MoveTo(3, 12)
        Assert.True(oAutoText.GetLastWordEx(ActiveTextDocument(ide)))
        Assert.Equal("ife", oAutoText.LastWord)
        Dim iMacroID As Integer
        ' iMacroID is filled by reference with the id of the row found.
        Dim sBody As String = oAutoText.GetAutoTextBodyIfAny(ide.Dte.ActiveDocument, iMacroID)
        Assert.True(iMacroID > 0)
        ' The connector puts the formatted body in place of the alias.
        Dim sCode As String = oAutoText.FormatCodeStringEx(sBody)
        Dim ep As EnvDTE.EditPoint = ActiveTextDocument(ide).Selection.ActivePoint.CreateEditPoint()
        ' A negative count deletes backwards from the edit point, so -3 removes exactly the alias
        ' "ife" before the caret.
        ep.Delete(-oAutoText.LastWord.Length)
        ' The stored body had no indentation. The expected text shows both "If  Then" and "End If"
        ' with the alias line's eight spaces, so FormatCodeStringEx indents every line of the
        ' body.
        ep.Insert(sCode)

        Assert.Equal("Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        If  Then" & vbCrLf & "        End If" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf, ide.ActiveText)
    End Sub

    <Fact>
    Public Sub AutoTextExpandsOnlyAKnownWholeWordOutsideStringsAndCommentsOfItsLanguage()
        Dim sText As String = "Module Module1" & vbCrLf & _
                              "    Sub Main()" & vbCrLf & _
                              "        msgx" & vbCrLf & _
                              "        MSG" & vbCrLf & _
                              "        s = ""a msg" & vbCrLf & _
                              "        ' see msg" & vbCrLf & _
                              "        msgbox" & vbCrLf & _
                              "    End Sub" & vbCrLf & _
                              "End Module" & vbCrLf
        Dim ide = OpenIde("Module1.vb", sText)
        Dim oAutoText = NewAutoText(ide, New Settings)

        ' An unknown word has no body; the alias is found in any case.
        Assert.Equal("", BodyAt(oAutoText, ide, 3, 13))
        ' Column 12 follows "MSG". The expected body comes from the template rows, since
        ' NewDbServer adds only "ife".
        Assert.Equal("MsgBox("""")", BodyAt(oAutoText, ide, 4, 12))
        ' Inside a string nothing is read; in a comment nothing expands while AutoText is off there.
        Assert.Null(BodyAt(oAutoText, ide, 5, 21))
        ' "        ' see msg" is 17 characters, so column 18 follows "msg". The word is read,
        ' which gives "" rather than Nothing.
        Assert.Equal("", BodyAt(oAutoText, ide, 6, 18))
        ' The caret in the middle of a word reads no word.
        Assert.Null(BodyAt(oAutoText, ide, 7, 12))

        ' Allowed in comments, the same alias expands there.
        Dim oSettings As New Settings
        ' Setting the value 1 under this key lets a new AutoText built on the store expand inside
        ' comments.
        oSettings.Values("AutoText\AllowInComments") = 1
        Dim oInComments = NewAutoText(ide, oSettings)
        ' The same caret position as before now yields the body.
        Assert.Equal("MsgBox("""")", BodyAt(oInComments, ide, 6, 18))

        ' In a C# document the same alias gives the C# item.
        Dim ideCs = OpenIde("Class1.cs", "class C {" & vbCrLf & "  void M() {" & vbCrLf & "    msg" & vbCrLf & "  }" & vbCrLf & "}" & vbCrLf)
        ' In "    msg", four spaces and three letters make column 8 the position right after the
        ' alias. The body returned is the C# row's.
        Assert.Equal("MessageBox.Show("""");", BodyAt(NewAutoText(ideCs, New Settings), ideCs, 3, 8))
    End Sub

    <Fact>
    Public Sub AutoTextReadsNoWordWithTheCaretBeforeTheLastLetterOfAWord()
        Dim ide = OpenIde("Module1.vb", "Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        msgx" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)

        ' Column 12 falls between "g" and "x" of "msgx", so the caret is inside a word and no word
        ' is read.
        Assert.Null(BodyAt(NewAutoText(ide, New Settings), ide, 3, 12))
    End Sub

    <Fact>
    Public Sub AutoTextStartsOnAnEmptySnippetTable()
        Dim ide = OpenIde("Module1.vb", "Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        ife" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        Dim oServer As DbServer = NewDbServer()
        ' Deleting the first record until RecordCount reaches 0 empties MacroDefs, including the
        ' template rows and "ife".
        Dim rs As DAO.Recordset = oServer.gDbCode.OpenRecordset("MacroDefs", DAO.RecordsetTypeEnum.dbOpenTable)
        Do While rs.RecordCount > 0
            rs.MoveFirst()
            rs.Delete()
        Loop
        rs.Close()

        ComStandIns.ComStandIns.Register()
        ' Built directly rather than through NewAutoText, so it uses the emptied server instead of
        ' a fresh database.
        Dim oAutoText As New AutoText(ide.Dte, Nothing, New Settings, New Settings, oServer, Nothing, Nothing)
        ' The word is still read, but an empty table only yields "" and raises no error.
        Assert.Equal("", BodyAt(oAutoText, ide, 3, 12))
    End Sub

    Private Shared Function DifferencesWindow() As Form
        ' The differences window is found by its form name among the open forms. Nothing means it
        ' is closed, which is how Shutdown is checked.
        For Each oForm As Form In Application.OpenForms
            If oForm.Name = "ShowDiff" Then Return oForm
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub DifferencesShowTheSavedAndTheEditedVersionsOfTheActiveFile()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Class1.cs", "class C" & vbCrLf & "{" & vbCrLf & "    int a;" & vbCrLf & "}" & vbCrLf)
        ' In "    int a;", four spaces and "int " make 8 characters, so columns 9 to 10 select the
        ' "a". The file on disk keeps "a".
        ide.Select(3, 9, 3, 10)
        ' Only the editor's buffer changes, which gives Init a saved version and an edited version
        ' to compare.
        ide.Type("b")

        Dim oDifferences As New Differences(ide.Dte, New Settings)
        ' Init opens the window with the comparison of the two versions.
        oDifferences.Init()
        Dim oWindow As Form = DifferencesWindow()
        Assert.NotNull(oWindow)
        Dim asLines = CType(oWindow.Controls("lstDifferences"), ListBox).Items.Cast(Of String)().ToArray()
        ' Every line carries a two-character prefix: "  " for lines the versions share, "- " for a
        ' line only in the saved file, and "+ " for a line only in the edited text. For example,
        ' "-     int a;" is "- " followed by "    int a;".
        Assert.Equal({"  class C", "  {", "-     int a;", "+     int b;", "  }"}, asLines)

        oDifferences.Shutdown()
        Assert.Null(DifferencesWindow())
        ' A second shutdown, and one before any Init, do nothing; with no document there is nothing to compare.
        oDifferences.Shutdown()
        ' An IDE opened on an empty folder has no active document.
        Dim oNothingOpen As New Differences(StandInIde.Open(NewFolder()).Dte, New Settings)
        oNothingOpen.Shutdown()
        oNothingOpen.Init()
        ' Neither the early Shutdown nor an Init with no document opened a window.
        Assert.Null(DifferencesWindow())
    End Sub

    <Fact>
    Public Sub XmlPreviewShowsTheCommentOfTheMemberAtTheCaretWhileVisible()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Class1.cs", "class C" & vbCrLf & "{" & vbCrLf & _
                          "    /// <summary>Adds two" & vbCrLf & "    /// numbers.</summary>" & vbCrLf & _
                          "    /// <param name=""a"">The first.</param>" & vbCrLf & "    /// <returns>The sum.</returns>" & vbCrLf & _
                          "    int Add(int a, int b) { return a + b; }" & vbCrLf & _
                          "    /// <summary>Broken</sumary>" & vbCrLf & "    void M() { }" & vbCrLf & "}" & vbCrLf)
        Dim oPreview As New PreviewXML(ide.Dte, Nothing, New Settings, New Settings, Nothing)
        ' Nothing has been shown yet, so no window exists.
        Assert.False(oPreview.IsCreated())

        ide.MoveTo(7, 10)
        ' ShowResults creates and shows the tool window with the preview for the caret's member.
        oPreview.ShowResults()
        Assert.True(oPreview.IsVisible())
        ' Single fails if more than one tool window was made. The text box sits inside the window
        ' form's first control.
        Dim txtPreview As Control = ide.ToolWindowsMade.Single().Form.Controls(0).Controls("txtPreview")
        ' The summary's two comment lines join with one space into "Adds two numbers.". The param
        ' shows as "a: The first." and the returns as "Returns: The sum.", on lines separated by
        ' CRLF.
        Assert.Equal("Adds two numbers." & vbCrLf & "a: The first." & vbCrLf & "Returns: The sum.", txtPreview.Text)

        ' A comment that isn't XML is said to be so; hidden, the preview is left as it is.
        ide.MoveTo(9, 10)
        ' Column 10 of "    void M() { }" is on "M", whose summary tags do not match.
        oPreview.Update()
        Assert.Equal("The XML comment is not well-formed.", txtPreview.Text)
        ' The window is hidden by setting its Visible to False.
        oPreview.Window.Visible = False
        ide.MoveTo(7, 10)
        ' While hidden, neither this Update on the valid comment nor the Clear below changes the
        ' shown text.
        oPreview.Update()
        oPreview.Clear()
        Assert.Equal("The XML comment is not well-formed.", txtPreview.Text)

        ' Shutdown destroys the window, and IsCreated turns False again.
        oPreview.Shutdown()
        Assert.False(oPreview.IsCreated())
    End Sub

    Private Shared Function NewAutoBrackets(ByVal ide As StandInIde) As AutoBrackets
        ComStandIns.ComStandIns.Register()
        Dim oSettings As New Settings
        ' The master switch plus the round and curly kinds are set to 1. LoadOptions reads them
        ' into the object before any HandleBracket call.
        oSettings.Values("AutoBrackets\EnableAutoBrackets") = 1
        oSettings.Values("AutoBrackets\EnableRound") = 1
        oSettings.Values("AutoBrackets\EnableCurly") = 1
        Dim oBrackets As New AutoBrackets(ide.Dte, oSettings)
        oBrackets.LoadOptions()
        Return oBrackets
    End Function

    <Fact>
    Public Sub AutoBracketsCloseTheBracketTypedAtTheEndOfALine()
        Dim ide = OpenIde("Module1.vb", "Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        Foo" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        Dim oBrackets = NewAutoBrackets(ide)

        ' "        Foo" is 11 characters, so column 12 is the end of the line.
        ide.MoveTo(3, 12)
        ' A key code passed by reference. HandleBracket sets it to 0 when it writes the brackets
        ' itself.
        Dim iKey As Short = 57
        oBrackets.HandleBracket(ActiveTextDocument(ide), S_VB, iKey, True)
        ' A 0 means the keystroke was consumed, so the editor will not type it again.
        Assert.Equal(0S, iKey)
        ide.Type("x")
        ' "x" lands between the pair, which shows the caret was left inside the brackets.
        Assert.Contains(vbCrLf & "        Foo(x)" & vbCrLf, ide.ActiveText)
    End Sub

    <Fact>
    Public Sub AutoBracketsLeaveStringsCommentsMidLineAndTheBracketsSwitchedOff()
        Dim sText As String = "class C" & vbCrLf & "{" & vbCrLf & "    void M()" & vbCrLf & "    {" & vbCrLf & _
                              "        s = ""a" & vbCrLf & "        // see" & vbCrLf & "        F();" & vbCrLf & "        int[] a = " & vbCrLf & _
                              "    }" & vbCrLf & "}" & vbCrLf
        Dim ide = OpenIde("Class1.cs", sText)
        Dim oBrackets = NewAutoBrackets(ide)
        Const S_CS As String = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"

        For Each aAt() As Integer In {New Integer() {5, 15, 57}, New Integer() {6, 15, 57}, New Integer() {7, 10, 57}, New Integer() {3, 13, 222}}
            ide.MoveTo(aAt(0), aAt(1))
            Dim iKey As Short = CShort(aAt(2))
            oBrackets.HandleBracket(ActiveTextDocument(ide), S_CS, iKey, True)
            ' An unchanged key means the keystroke was not handled and passes on as typed.
            Assert.Equal(CShort(aAt(2)), iKey)
        Next
        ' None of the four cases wrote anything into the text.
        Assert.Equal(sText, ide.ActiveText)

        ' A curly brace after "=" stays on its line, as an initialiser.
        ide.MoveTo(8, 19)
        Dim iCurly As Short = 219
        oBrackets.HandleBracket(ActiveTextDocument(ide), S_CS, iCurly, True)
        ' The pair is written on the same line, right after "= ".
        Assert.Contains(vbCrLf & "        int[] a = {}" & vbCrLf, ide.ActiveText)
    End Sub

    ''' <summary>
    ''' A form with a button on a designer, in a designer window of the IDE.
    ''' </summary>
    Private Function DesignerWithButton(ByVal ide As StandInIde, ByRef btnOK As Button) As EnvDTE.Window
        Dim oHost = NewDesigner()
        ' Returned by reference so that the caller can select it and check its name and
        ' properties.
        btnOK = CType(oHost.CreateComponent(GetType(Button), "btnOK"), Button)
        btnOK.Text = "OK"
        ' The property tips test expects "Location.X: 12" from this position.
        btnOK.Location = New Point(12, 34)
        CType(oHost.RootComponent, Form).Controls.Add(btnOK)
        ' The caption opens the window as a designer of Form1.vb.
        Return ide.OpenDesigner(oHost, "Form1.vb [Design]")
    End Function

    Private Shared Sub SelectOnDesigner(ByVal oComponent As Button)
        ' Selecting through the component site's ISelectionService changes the designer's
        ' selection as a click would, so anything following that selection reacts.
        CType(oComponent.Site.GetService(GetType(ISelectionService)), ISelectionService).SetSelectedComponents({oComponent})
    End Sub

    ''' <summary>
    ''' The lines of the tip window once it shows, within the time given; Nothing if it doesn't.
    ''' </summary>
    Private Shared Function TipsShown(ByVal iMilliseconds As Integer) As String()
        Dim dtEnd As Date = Date.Now.AddMilliseconds(iMilliseconds)
        Do
            ' DoEvents pumps this thread's messages, so timers on it, such as the tips delay, can
            ' fire while polling.
            Application.DoEvents()
            For Each oForm As Form In Application.OpenForms
                ' Only a visible PropertyTips form counts, and its list's items are returned as
                ' strings.
                If oForm.Name = "PropertyTips" AndAlso oForm.Visible Then Return CType(oForm.Controls("lstProperties"), ListBox).Items.Cast(Of String)().ToArray()
            Next
            ' The loop polls every 10 ms and always runs at least once, even for a short time
            ' limit.
            Threading.Thread.Sleep(10)
        Loop While Date.Now < dtEnd
        Return Nothing
    End Function

    Private Shared Function TipsSettings() As Settings
        Dim oSettings As New Settings
        ' A 10 ms delay keeps the wait for the tips short.
        oSettings.Values("PropertyTips\Delay") = 10
        ' Names separated by semicolons, in the order shown. The next test's expected lines leave
        ' out TabStop, whose own key is 0 below, and NoSuchProperty, which a Button does not have.
        oSettings.Values("PropertyTips\Properties") = "(Type);Name;Text;Location.X;TabStop;NoSuchProperty"
        oSettings.Values("PropertyTips\TabStop") = 0
        Return oSettings
    End Function

    <Fact>
    Public Sub PropertyTipsShowTheChosenPropertiesOfTheComponentSelectedOnTheDesigner()
        ComStandIns.ComStandIns.Register()
        ' No document is open, so the designer window opened next is the only one in play.
        Dim ide = StandInIde.Open(NewFolder())
        Dim oTips As New PropertyTips(ide.Dte, Nothing, TipsSettings(), New Settings)
        Dim btnOK As Button = Nothing
        ' Activating the designer window makes the tips follow its selection.
        oTips.NewWindowActivated(DesignerWithButton(ide, btnOK))
        SelectOnDesigner(btnOK)
        ' The lines keep the configured order. (Type) gives the full type name, and "Location.X"
        ' reads a member of the Location value.
        Assert.Equal({"(Type): System.Windows.Forms.Button", "Name: btnOK", "Text: OK", "Location.X: 12"}, TipsShown(3000))
        oTips.Shutdown()
    End Sub

    <Fact>
    Public Sub PropertyTipsFollowOnlyTheActiveDesignerAndOnlyWhileOn()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Class1.cs", "class C { }" & vbCrLf)
        Dim oSettings = TipsSettings()
        Dim oTips As New PropertyTips(ide.Dte, Nothing, oSettings, New Settings)
        Dim btnOK As Button = Nothing
        Dim wndDesigner = DesignerWithButton(ide, btnOK)

        ' A code window after the designer ends the tips; so does the designer's closing.
        oTips.NewWindowActivated(wndDesigner)
        ' Activating the code window after the designer stops the tips from following the
        ' designer's selection.
        oTips.NewWindowActivated(ide.Dte.ActiveWindow)
        SelectOnDesigner(btnOK)
        ' A 300 ms wait is ample for the 10 ms delay, so Nothing shows that no tips appeared.
        Assert.Null(TipsShown(300))
        oTips.NewWindowActivated(wndDesigner)
        ' Clear is called as on the designer's closing, right after the designer was activated
        ' again.
        oTips.Clear()
        SelectOnDesigner(btnOK)
        Assert.Null(TipsShown(300))

        ' Switched off in the Control Panel, they show no more.
        oSettings.Values("PropertyTips\Enabled") = 0
        ' SetData rereads the store. The store is the same object whose Enabled value was just set
        ' to 0.
        oTips.SetData()
        oTips.NewWindowActivated(wndDesigner)
        SelectOnDesigner(btnOK)
        Assert.Null(TipsShown(300))
        oTips.Shutdown()
    End Sub

    <Fact>
    Public Sub QuickControlsRenamerNamesTheListedControlsAfterTheirTexts()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        Dim frm = CType(oHost.RootComponent, Form)
        ' Two labels get texts whose first two words match, so the renamer must resolve a name
        ' clash.
        Dim aControls() As Control = {oHost.CreateComponent(GetType(Button), "Button1"), oHost.CreateComponent(GetType(Label), "Label1"),
                                      oHost.CreateComponent(GetType(Label), "Label2"), oHost.CreateComponent(GetType(TextBox), "TextBox1")}
        aControls(0).Text = "&Save as file..."
        aControls(1).Text = "First name, last"
        aControls(2).Text = "first name"
        aControls(3).Text = "Some text"
        frm.Controls.AddRange(aControls)

        ' The dialog is answered with its Rename button, as the user would.
        Answer("QuickControlsRenamer", Sub(f) Click(f, "btnRename"))
        Dim oRenamer As New QuickControlsRenamer(ide.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing, ide.OpenDesigner(oHost, "Form1.vb [Design]"), 0)
        oRenamer.RenameControls()

        ' Two words at most, in title case, spaces and commas as underscores; a name taken gets a number.
        Assert.Equal({"btnSave_As", "lblFirst_Name", "lblFirst_Name1", "TextBox1"}, aControls.Select(Function(c) c.Site.Name).ToArray())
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
        ' The designer window is opened from the form's project item, so the code the renamer
        ' edits is this document.
        Dim wndDesigner As EnvDTE.Window = ide.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner)

        Answer("QuickControlsRenamer", Sub(f) Click(f, "btnRename"))
        Dim oRenamer As New QuickControlsRenamer(ide.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing, wndDesigner, 0)
        oRenamer.RenameControls()
        ' The form's code names the control by its new name, so it still compiles.
        Assert.Contains("Handles btnSave_As.Click", ide.ActiveText)
        ' The Handles clause and a statement in a method body both take the new name.
        Assert.Contains("        btnSave_As.Enabled = False", ide.ActiveText)
    End Sub

    ''' <summary>
    ''' Acts on the next dialog of the name (or caption, as a message box's) once it shows (its modal loop runs the
    ''' timer), and closes it if it is still open.
    ''' </summary>
    Private Shared Function Answer(ByVal sForm As String, ByVal oAction As Action(Of Form)) As Timer
        ' A Windows Forms timer ticks through the message loop of the thread that started it, so a
        ' modal dialog's own loop on that thread runs this handler.
        Dim tmrAnswer As New Timer With {.Interval = 50}
        AddHandler tmrAnswer.Tick, Sub()
                                       ' A match is any visible form whose Name or Text equals the
                                       ' string. A message box has no useful Name, so it is
                                       ' matched by its caption.
                                       Dim oDialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) (f.Name = sForm OrElse f.Text = sForm) AndAlso f.Visible)
                                       If oDialog Is Nothing Then Return
                                       ' The timer is disposed before the action runs. A message
                                       ' box the action causes pumps messages too, and the timer
                                       ' must not act on the same dialog again in that loop.
                                       tmrAnswer.Dispose()
                                       ' Kept so that the test's Dispose frees the dialog, which
                                       ' is only closed here.
                                       s_aDialogs.Add(oDialog)
                                       Try
                                           oAction(oDialog)
                                       Catch ex As Exception
                                           ' The exception is written out and not rethrown, so the
                                           ' Finally still closes the dialog and the test fails on
                                           ' its asserts instead of waiting.
                                           Console.Error.WriteLine(ex)
                                       Finally
                                           ' A dialog the answer left open would wait for good.
                                           If oDialog.Visible Then oDialog.Close()
                                       End Try
                                   End Sub
        tmrAnswer.Start()
        ' Returned so that a caller expecting no dialog can dispose the timer, since an unmatched
        ' timer keeps ticking.
        Return tmrAnswer
    End Function

    Private Shared Function Find(Of TControl As Control)(ByVal oForm As Form, ByVal sName As String) As TControl
        ' The search covers nested containers. A missing name throws on index 0, and inside an
        ' answer that lands in Answer's handler.
        Return CType(oForm.Controls.Find(sName, True)(0), TControl)
    End Function

    Private Shared Sub Click(ByVal oForm As Form, ByVal sButton As String)
        ' PerformClick raises the button's Click as a user's click would, closing the dialog
        ' through its own handler.
        Find(Of Button)(oForm, sButton).PerformClick()
    End Sub

    <Fact>
    Public Sub DesignerHelpersOptionsKeepWhatOkConfirmsOnly()
        ComStandIns.ComStandIns.Register()
        Dim ide = StandInIde.Open(NewFolder())
        Dim oSettings As New Settings
        Dim bOffShown As Boolean

        ' The coordinates switched off show their "off" picture; OK keeps the choice.
        Answer("ShowCoordinatesForm", Sub(f)
                                           Find(Of CheckBox)(f, "chkEnableCoord").Checked = False
                                           ' Both pictures are read after the check box changed,
                                           ' before OK closes the form.
                                           bOffShown = Find(Of PictureBox)(f, "picDH_OFF").Visible AndAlso Not Find(Of PictureBox)(f, "picDH_ON").Visible
                                           Click(f, "cmdOK")
                                       End Sub)
        Dim frmHelpers As New ShowCoordinatesForm(ide.Dte, Nothing, oSettings)
        frmHelpers.GetOption()
        Assert.True(bOffShown)
        ' OK saved the unchecked box as 0.
        Assert.Equal(0, oSettings.Values("Designer Tools\Helpers\EnableCoordinates"))
        ' OK also saved the untouched sizer box as 1, so OK writes both values.
        Assert.Equal(1, oSettings.Values("Designer Tools\Helpers\EnableSizer"))

        ' Cancel keeps nothing.
        Answer("ShowCoordinatesForm", Sub(f)
                                           Find(Of CheckBox)(f, "chkEnableSizer").Checked = False
                                           Click(f, "cmdCancel")
                                       End Sub)
        Dim frmAgain As New ShowCoordinatesForm(ide.Dte, Nothing, oSettings)
        frmAgain.GetOption()
        ' The sizer box was unchecked but Cancel was clicked, so both values keep what the first
        ' OK saved.
        Assert.Equal(1, oSettings.Values("Designer Tools\Helpers\EnableSizer"))
        Assert.Equal(0, oSettings.Values("Designer Tools\Helpers\EnableCoordinates"))
    End Sub

    <Fact>
    Public Sub CodeViewAssistantOptionsSayWhetherOkChangedThem()
        ComStandIns.ComStandIns.Register()
        Dim ide = StandInIde.Open(NewFolder())
        Dim oSettings As New Settings
        ' A preset value the answers do not touch. It must read 100 after OK.
        oSettings.Values("CVA\RHSCharPos") = 100

        Answer("FCVAOptions", Sub(f)
                                   Find(Of CheckBox)(f, "chkEOL").Checked = False
                                   Click(f, "btnOK")
                               End Sub)
        Dim frmOptions As New FCVAOptions(ide.Dte, Nothing, oSettings, ide.Dte)
        ' GetOption returns True when closed with OK.
        Assert.True(frmOptions.GetOption())
        ' True because the EOL box changed.
        Assert.True(frmOptions.SettingsChanged)
        Assert.Equal(0, oSettings.Values("CVA\ShowEolDetails"))
        ' The untouched preset comes through OK unchanged.
        Assert.Equal(100, oSettings.Values("CVA\RHSCharPos"))

        ' OK with nothing changed, and Cancel, change nothing.
        Answer("FCVAOptions", Sub(f) Click(f, "btnOK"))
        Dim frmSame As New FCVAOptions(ide.Dte, Nothing, oSettings, ide.Dte)
        Assert.True(frmSame.GetOption())
        ' OK with nothing changed returns True but reports no change.
        Assert.False(frmSame.SettingsChanged)
        Answer("FCVAOptions", Sub(f)
                                   Find(Of CheckBox)(f, "chkEnable").Checked = False
                                   Click(f, "btnCancel")
                               End Sub)
        Dim frmCancelled As New FCVAOptions(ide.Dte, Nothing, oSettings, ide.Dte)
        ' Cancel returns False.
        Assert.False(frmCancelled.GetOption())
        Assert.False(frmCancelled.SettingsChanged)
        ' The store was never given "CVA\Enabled" directly, so the 1 comes from an earlier OK. The
        ' unchecked box under Cancel left it as it was.
        Assert.Equal(1, oSettings.Values("CVA\Enabled"))
    End Sub

    <Fact>
    Public Sub ChangeNameAndTextNamesTheSelectedControlAfterTheTextTyped()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        Dim btnX = CType(oHost.CreateComponent(GetType(Button), "Button1"), Button)
        btnX.Text = "Button1"
        CType(oHost.RootComponent, Form).Controls.AddRange({btnX, CType(oHost.CreateComponent(GetType(TextBox), "TextBox1"), Control)})
        ' The designer's selection set below is what HandleSelectedControl acts on.
        Dim oSpy As New NewControlSpy(ide.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing, ide.OpenDesigner(oHost, "Form1.vb [Design]"))
        SelectOnDesigner(btnX)

        ' The name made from the first two words of the text, as Name << Text makes it.
        Answer("NewControlSpyForm", Sub(f)
                                        Find(Of RadioButton)(f, "rdbNoAutoFill").Checked = True
                                        Find(Of CheckBox)(f, "chkUseOnlyTextFirstWords").Checked = True
                                        Find(Of TextBox)(f, "txtWords").Text = "2"
                                        Find(Of TextBox)(f, "txtText").Text = "&Save the file"
                                        Click(f, "btnSyncName")
                                        Click(f, "btnOK")
                                    End Sub)
        ' True is passed and the dialog is shown modally; the call returns after the answer's OK.
        oSpy.HandleSelectedControl(True)
        ' "&Save the file" drops the ampersand and takes two words, "Save" and "the", capitalised
        ' into "SaveThe" after the "btn" prefix. Unlike the renamer, no underscore joins them.
        Assert.Equal("btnSaveThe", btnX.Site.Name)
        ' The typed text becomes the button's text, ampersand included.
        Assert.Equal("&Save the file", btnX.Text)

        ' A name that another control has is refused (with a message, closed here): the dialog stays until cancelled.
        Dim bStayed As Boolean
        Answer("NewControlSpyForm", Sub(f)
                                        Find(Of TextBox)(f, "txtName").Text = "TextBox1"
                                        ' Started inside the dialog's answer, before OK, so its
                                        ' timer catches the message box that OK's check shows. The
                                        ' empty action leaves Answer's Finally to close it.
                                        Dim tmrMessage = Answer("CodeSMART", Sub(m)
                                                                             End Sub)
                                        Click(f, "btnOK")
                                        ' Disposed after the click in case no message box
                                        ' appeared, which would otherwise leave the timer running.
                                        tmrMessage.Dispose()
                                        ' Read after the refused OK, before Cancel closes the
                                        ' dialog.
                                        bStayed = f.Visible
                                        Click(f, "btnCancel")
                                    End Sub)
        oSpy.HandleSelectedControl(True)
        Assert.True(bStayed)
        ' The refused name was not applied, so the earlier name stands.
        Assert.Equal("btnSaveThe", btnX.Site.Name)
        oSpy.Shutdown()
    End Sub

    <Fact>
    Public Sub ChangeNameAndTextNamesAfterTheTextWithTheStandardsOffAndReportsNoCancelledName()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        Dim btnX = CType(oHost.CreateComponent(GetType(Button), "Button1"), Button)
        CType(oHost.RootComponent, Form).Controls.Add(btnX)
        Dim oSettings As New Settings
        ' Naming standards switched off.
        oSettings.Values("Naming Standards\Enable") = 0
        Dim oSpy As New NewControlSpy(ide.Dte, Nothing, oSettings, New Settings, NewDbServer(), Nothing, ide.OpenDesigner(oHost, "Form1.vb [Design]"))
        SelectOnDesigner(btnX)

        ' Name << Text without the standards: the text's name, with no prefix; OK returns it.
        Answer("NewControlSpyForm", Sub(f)
                                        Find(Of RadioButton)(f, "rdbNoAutoFill").Checked = True
                                        Find(Of TextBox)(f, "txtText").Text = "Save"
                                        Click(f, "btnSyncName")
                                        Click(f, "btnOK")
                                    End Sub)
        ' With the standards off no type prefix is added. The text "Save" is the name as it is,
        ' and HandleSelectedControl returns it after OK.
        Assert.Equal("Save", oSpy.HandleSelectedControl(True))
        Assert.Equal("Save", btnX.Site.Name)

        ' A name edited and then cancelled is no new name.
        Answer("NewControlSpyForm", Sub(f)
                                        Find(Of TextBox)(f, "txtName").Text = "btnOther"
                                        Click(f, "btnCancel")
                                    End Sub)
        ' Cancel makes HandleSelectedControl return "", even though the name box was edited.
        Assert.Equal("", oSpy.HandleSelectedControl(True))
        oSpy.Shutdown()
    End Sub

    Private Shared Function Lines(ByVal aNodes As TreeNodeCollection, Optional ByVal sIndent As String = "") As IEnumerable(Of String)
        ' Flattens the tree depth first: each node's text, then its children's lines indented two
        ' more spaces. For example, btnOK inside the group reads "    OK [btnOK] Button".
        Return aNodes.Cast(Of TreeNode)().SelectMany(Function(n) {sIndent & n.Text}.Concat(Lines(n.Nodes, sIndent & "  ")))
    End Function

    <Fact>
    Public Sub DesignerExplorerShowsTheComponentsOfTheActiveDesignerAsATree()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        Dim grpX = CType(oHost.CreateComponent(GetType(GroupBox), "grpOptions"), GroupBox)
        grpX.Text = "Options"
        ' The group sits lower than the label (y 40 against y 10), so location order and name
        ' order disagree.
        grpX.Location = New Point(10, 40)
        Dim btnX = CType(oHost.CreateComponent(GetType(Button), "btnOK"), Button)
        btnX.Text = "&OK"
        grpX.Controls.Add(btnX)
        Dim lblX = CType(oHost.CreateComponent(GetType(Label), "lblZip"), Label)
        lblX.Text = "Zip:"
        lblX.Location = New Point(10, 10)
        CType(oHost.RootComponent, Form).Controls.AddRange({grpX, lblX})
        ' The third argument ties the designer to the open Form1.vb document.
        Dim wndDesigner = ide.OpenDesigner(oHost, "Form1.vb [Design]", ide.Dte.ActiveDocument.FullName)

        ' By location (the default), then by name; each node "text [name] type", a parent's children under it.
        For Each aCase In {Tuple.Create(3, {"... [Form1] Form", "  Zip: [lblZip] Label", "  Options [grpOptions] GroupBox", "    OK [btnOK] Button"}),
                           Tuple.Create(1, {"... [Form1] Form", "  Options [grpOptions] GroupBox", "    OK [btnOK] Button", "  Zip: [lblZip] Label"})}
            Dim oSettings As New Settings
            oSettings.Values("DesignerExplorer\SortType") = aCase.Item1
            ' A new explorer for each case reads that case's SortType.
            Dim oExplorer As New SubsystemDesigner.DesignerExplorer(ide.Dte, Nothing, oSettings, New Settings, NewDbServer(), Nothing)
            oExplorer.NewWindowActivated(wndDesigner, Nothing)
            oExplorer.ShowWindow()
            ' Last picks the tool window made for the current case, since each case adds one.
            Assert.Equal(aCase.Item2, Lines(CType(ide.ToolWindowsMade.Last().Form.Controls(0), TreeView).Nodes).ToArray())
            ' Shut down before the next case builds its own explorer.
            oExplorer.Shutdown()
        Next
    End Sub

    <Fact>
    Public Sub TabOrderDesignerListsNoLabelsWhereSetAndNothingForAnEmptyDesigner()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        Dim txtX = CType(oHost.CreateComponent(GetType(TextBox), "txtName"), TextBox)
        Dim btnX = CType(oHost.CreateComponent(GetType(Button), "btnOK"), Button)
        Dim lblX = CType(oHost.CreateComponent(GetType(Label), "lblName"), Label)
        txtX.TabIndex = 0
        btnX.TabIndex = 1
        lblX.TabIndex = 2
        ' An empty text lists as "N/A".
        txtX.Text = ""
        btnX.Text = "OK"
        lblX.Text = "Name:"
        CType(oHost.RootComponent, Form).Controls.AddRange({txtX, btnX, lblX})
        ' Selected before the window opens, so the designer starts with a selection.
        SelectOnDesigner(btnX)
        Dim wndDesigner = ide.OpenDesigner(oHost, "Form1.vb [Design]")

        Dim asListed() As String = Nothing
        ' Without the labels (the job itself is tried through the connector, 049); a designer with nothing on it (as a
        ' message says) has no list.
        Dim oSettings As New Settings
        oSettings.Values("Designer Tools\TabDesigner\ShowLabels") = 0
        ' The list is captured when the dialog shows. Answer then closes it, since the action
        ' leaves it open.
        Answer("TabOrderDesigner", Sub(f) asListed = Find(Of ListBox)(f, "lstOrder").Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray())
        Dim oWithoutLabels As New SubsystemDesigner.TabOrder(ide.Dte, oSettings, wndDesigner, 0)
        oWithoutLabels.SetTabOrder()
        oWithoutLabels.ShutDown()
        ' Each entry reads "name (text)". With ShowLabels 0, lblName is left out.
        Assert.Equal({"txtName (N/A)", "btnOK (OK)"}, asListed)
        Dim bListed As Boolean
        ' Closes the message box the empty designer brings up.
        Dim tmrMessage = Answer("CodeSMART", Sub(m)
                                             End Sub)
        ' Records whether a TabOrderDesigner dialog ever appears for the empty designer.
        Dim tmrList = Answer("TabOrderDesigner", Sub(f) bListed = True)
        Dim oEmpty As New SubsystemDesigner.TabOrder(ide.Dte, New Settings, ide.OpenDesigner(NewDesigner(), "Form2.vb [Design]"), 0)
        oEmpty.SetTabOrder()
        ' Both timers are disposed by hand, since one that never matched would keep ticking.
        tmrMessage.Dispose()
        tmrList.Dispose()
        ' No list was shown for a designer with nothing on it.
        Assert.False(bListed)
    End Sub

    <Fact>
    Public Sub HotKeysAreGivenToTheCaptionsOfTheDesignersControls()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        Dim oHost = NewDesigner()
        Dim aControls() As Control = {oHost.CreateComponent(GetType(Button), "btnOK"), oHost.CreateComponent(GetType(Button), "btnOpen"),
                                      oHost.CreateComponent(GetType(Label), "lblName"), oHost.CreateComponent(GetType(TextBox), "txtName")}
        aControls(0).Text = "OK"
        aControls(1).Text = "Open"
        aControls(2).Text = "&Name:"
        ' A text box's text, which the hot keys leave alone.
        aControls(3).Text = "Jane"
        CType(oHost.RootComponent, Form).Controls.AddRange(aControls)

        ' Text boxes are left out; Assign and Apply write the hot keys into the captions.
        Dim asListed() As String = Nothing
        Answer("HotKeySupp", Sub(f)
                                 asListed = Find(Of ListBox)(f, "lstControls").Items.Cast(Of String)().ToArray()
                                 ' Assign picks the letters, and Apply writes them into the
                                 ' captions.
                                 Click(f, "btnAssign")
                                 Click(f, "btnApply")
                             End Sub)
        Dim oHotKey As New SubsystemDesigner.HotKey(ide.Dte, New Settings, ide.OpenDesigner(oHost, "Form1.vb [Design]"), NewDbServer(), Nothing, 0)
        oHotKey.SetHotKey()
        oHotKey.ShutDown()
        ' Each entry reads "name: text". The text box is not listed.
        Assert.Equal({"btnOK: OK", "btnOpen: Open", "lblName: &Name:"}, asListed)
        ' "OK" takes O, so "Open" gets its next letter, "O&pen". "&Name:" already has a hot key
        ' and keeps it, and "Jane" is untouched.
        Assert.Equal({"&OK", "O&pen", "&Name:", "Jane"}, aControls.Select(Function(c) c.Text).ToArray())
    End Sub

End Class
