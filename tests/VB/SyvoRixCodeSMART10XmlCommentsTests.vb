Imports System.IO
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.XmlComments
Imports StandInIde = VisualStudioStandIn.StandInIde
Imports Xunit

''' <summary>
''' Part 014 (SyvoRix.CodeSMART10.XmlComments) on the stand-in IDE: the XML Comments commands run as the connector's
''' command bar runs them, over the code databases made from their templates.
''' They run apart from the other classes' tests: message boxes and dialogs are found among all the open forms.
''' </summary>
<Collection("SyvoRixCodeSMART10XmlComments")>
Public Class SyvoRixCodeSMART10XmlCommentsTests
    Implements IDisposable

    Private Const S_VB_CLASS As String =
        "Public Class Order" & vbCrLf &
        "    Public Function Total(ByVal count As Integer, ByVal price As Decimal) As Decimal" & vbCrLf &
        "        Return count * price" & vbCrLf &
        "    End Function" & vbCrLf &
        "End Class" & vbCrLf

    Private Const S_CS_CLASS As String =
        "namespace Shop" & vbCrLf &
        "{" & vbCrLf &
        "    public class Order" & vbCrLf &
        "    {" & vbCrLf &
        "        public decimal Total(int count, decimal price)" & vbCrLf &
        "        {" & vbCrLf &
        "            return count * price;" & vbCrLf &
        "        }" & vbCrLf &
        "    }" & vbCrLf &
        "}" & vbCrLf

    ''' <summary>A settings branch as the add-in hands it in (HKCU or HKLM), kept in memory.</summary>
    Private NotInheritable Class Settings
        Implements DraraRen.CAppSettings

        ''' <summary>
        ''' Keys compare case-insensitively, so a key read with a different casing from the one it
        ''' was saved with still finds its value.
        ''' </summary>
        Public ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' These are set by the add-in and handed back unchanged; GetSetting and SaveSetting never
        ''' read them, so the stored values do not depend on root, branch or names.
        ''' </summary>
        Public Property RootKey As DraraRen.ESettingsRoot Implements DraraRen._CAppSettings.RootKey
        Public Property MainBranch As String Implements DraraRen._CAppSettings.MainBranch
        Public Property CompanyName As String Implements DraraRen._CAppSettings.CompanyName
        Public Property AppName As String Implements DraraRen._CAppSettings.AppName

        ''' <summary>
        ''' This is always 0, because reading or writing the dictionary never fails and there is no
        ''' error to report.
        ''' </summary>
        Public ReadOnly Property LastApiError As Integer Implements DraraRen._CAppSettings.LastApiError
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Does nothing: the dictionary needs no branch, so the company and application names are
        ''' dropped.
        ''' </summary>
        Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements DraraRen._CAppSettings.Init
        End Sub

        Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements DraraRen._CAppSettings.GetSetting
            Dim oValue As Object = Nothing
            ' The key is the section and key joined by a backslash, as in the seeded "XML
            ' Comments\LastOutputPath". An absent key gives Default, but a key stored with Nothing
            ' gives Nothing, because TryGetValue still succeeds.
            Return If(Values.TryGetValue(Section & "\" & Key, oValue), oValue, [Default])
        End Function

        Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements DraraRen._CAppSettings.SaveSetting
            ' Adds or overwrites under the same joined key, so a later GetSetting on this instance
            ' reads it back. NewCommands builds new Settings each time, so nothing saved carries
            ' over to the next command.
            Values(Section & "\" & Key) = Setting
        End Sub
    End Class

    Private Shared Function NewFolder() As String
        ' The GUID in its "N" form (32 hex digits, no hyphens) makes each folder name unique, so
        ' tests writing the same file names never meet; the folders stay in the temp directory.
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "cs10xml_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>The IDE over one new source file, its caret at the line and column given.</summary>
    Private Shared Function OpenIde(ByVal sFileName As String, ByVal sText As String, ByVal iLine As Integer, ByVal iColumn As Integer) As StandInIde
        ComStandIns.ComStandIns.Register()
        Dim sFile As String = Path.Combine(NewFolder(), sFileName)
        File.WriteAllText(sFile, sText)
        Dim oIde As StandInIde = StandInIde.Open(sFile)
        ' Line and column are 1-based, as MoveTo(1, 1) at the class's first character shows.
        ' OpenIde("Order.cs", S_CS_CLASS, 7, 13) puts the caret on the return statement inside
        ' Total's body.
        oIde.MoveTo(iLine, iColumn)
        Return oIde
    End Function

    ''' <summary>The code databases as the add-in opens them, made from their templates beside Globals.</summary>
    Private Shared Function NewDbServer() As DbServer
        Dim sDatabases As String = NewFolder()
        ' The templates are looked for in the folder of the assembly that holds Utils.
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        ' The two calls, one with False and one with True, leave Personal.mdb and Team.mdb in
        ' sDatabases, which are opened just below. A fresh pair per call keeps a row added by one
        ' test, as in the team template test, out of every other test.
        Utils.CreateDatabaseFromDtd(False, sTemplates, sDatabases)
        Utils.CreateDatabaseFromDtd(True, sTemplates, sDatabases)
        Dim oWorkspace As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim oDbServer As New DbServer
        oDbServer.gDbCode = oWorkspace.OpenDatabase(Path.Combine(sDatabases, "Personal.mdb"))
        oDbServer.gDbTeam = oWorkspace.OpenDatabase(Path.Combine(sDatabases, "Team.mdb"))
        Return oDbServer
    End Function

    ''' <summary>The commands object as CbrXMLComments makes it for each command.</summary>
    Private Shared Function NewCommands(ByVal oIde As StandInIde, Optional ByVal oDbServer As DbServer = Nothing) As XMLCommentsCommands
        Dim oWindowHandler As New SyvoRix.CodeSMART10.Utility.WindowHandler
        oWindowHandler.Init(oIde.Dte)
        Dim oCommands As New XMLCommentsCommands
        ' A DbServer that a test has already changed is passed through; otherwise fresh databases
        ' are made. Both settings arguments get separate, empty Settings, so every lookup returns
        ' its default.
        oCommands.Init(oIde.Dte, Nothing, New Settings, New Settings, If(oDbServer, NewDbServer()), oWindowHandler)
        Return oCommands
    End Function

    ''' <summary>
    ''' Only one message box catcher runs at a time: WhenShown disposes the one before it, and
    ''' Dispose, which xUnit calls after each test, stops the last one.
    ''' </summary>
    Private Shared s_oTimer As Timer

    ''' <summary>The message box catcher stops with its test: later tests' message boxes are theirs.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' There is nothing to stop when the test never called WhenShown, as in the test that keeps
        ' an existing comment.
        If s_oTimer IsNot Nothing Then s_oTimer.Dispose()
        s_oTimer = Nothing
    End Sub

    ''' <summary>
    ''' Acts on the first window of that name once it shows (a dialog shown modally waits for it), and keeps the texts
    ''' of the message boxes that show meanwhile (Mono's message box keeps its text in msgbox_text), closing them.
    ''' </summary>
    Private Shared Function WhenShown(ByVal sFormName As String, ByVal Act As Action(Of Form)) As List(Of String)
        ' The timer's ticks fill this list while the command runs, so a test reads it only after
        ' the command has returned.
        Dim aMessages As New List(Of String)
        If s_oTimer IsNot Nothing Then s_oTimer.Dispose()
        ' A Windows Forms timer ticks from the UI thread's message loop, which a modal dialog or
        ' message box keeps pumping. So the tick still runs while the command waits on one.
        Dim oTimer As New Timer With {.Interval = 50}
        s_oTimer = oTimer
        AddHandler oTimer.Tick,
            Sub()
                ' A copy of OpenForms is walked, because closing a message box below removes it
                ' from the live collection.
                For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Not oForm.Visible Then Continue For
                    If oForm.Name = sFormName AndAlso Act IsNot Nothing Then
                        Dim DoIt As Action(Of Form) = Act
                        ' Act is cleared before it runs, so the awaited form is acted on once even
                        ' though it stays open over later ticks, including any that arrive while
                        ' DoIt itself waits. With ("", Nothing) this branch never runs and only
                        ' message boxes are handled.
                        Act = Nothing
                        DoIt(oForm)
                    ElseIf oForm.GetType().Name.Contains("MessageBox") Then
                        aMessages.Add(CStr(oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oForm)))
                        ' Closing ends the message box's modal loop, so the command goes on as if
                        ' a user had dismissed it.
                        oForm.Close()
                    End If
                Next
            End Sub
        ' The timer starts before the command, so it is already ticking when the command shows its
        ' first window.
        oTimer.Start()
        Return aMessages
    End Function


    <Fact>
    Public Sub InsertXmlCommentWritesTheTemplateAboveTheCSharpMethodAtTheCaret()
        Dim oIde As StandInIde = OpenIde("Order.cs", S_CS_CLASS, 7, 13)
        Dim aMessages As List(Of String) = WhenShown("", Nothing)

        NewCommands(oIde).InsertXmlComment()

        Assert.Empty(aMessages)
        ' The comment goes above the method even though the caret is in its body. The template
        ' takes the method's indent and has a summary with an empty line of four spaces, one param
        ' line per parameter in order, and a returns line because Total returns a value.
        Assert.Equal(
            "namespace Shop" & vbCrLf &
            "{" & vbCrLf &
            "    public class Order" & vbCrLf &
            "    {" & vbCrLf &
            "        /// <summary>" & vbCrLf &
            "        ///     " & vbCrLf &
            "        /// </summary>" & vbCrLf &
            "        /// <param name=""count""></param>" & vbCrLf &
            "        /// <param name=""price""></param>" & vbCrLf &
            "        /// <returns></returns>" & vbCrLf &
            "        public decimal Total(int count, decimal price)" & vbCrLf &
            "        {" & vbCrLf &
            "            return count * price;" & vbCrLf &
            "        }" & vbCrLf &
            "    }" & vbCrLf &
            "}" & vbCrLf, oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub InsertXmlCommentWithNoMemberAtOrBelowTheCaretSaysSoAndLeavesTheDocument()
        Dim oIde As StandInIde = OpenIde("Order.vb", S_VB_CLASS & vbCrLf, 6, 1)
        Dim aMessages As List(Of String) = WhenShown("", Nothing)

        NewCommands(oIde).InsertXmlComment()

        ' Exactly one message box, with this text, is shown and then closed by the catcher.
        Assert.Equal({"You cannot insert XML comments here."}, aMessages)
        Assert.Equal(S_VB_CLASS & vbCrLf, oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub InsertXmlCommentKeepsAnExistingCommentAndMovesTheCaretToItsEnd()
        Dim sText As String =
            "Public Class Order" & vbCrLf &
            "    ''' <summary>" & vbCrLf &
            "    ''' The sum to pay." & vbCrLf &
            "    ''' </summary>" & vbCrLf &
            "    Public Function Total(ByVal count As Integer, ByVal price As Decimal) As Decimal" & vbCrLf &
            "        Return count * price" & vbCrLf &
            "    End Function" & vbCrLf &
            "End Class" & vbCrLf
        Dim oIde As StandInIde = OpenIde("Order.vb", sText, 6, 9)

        NewCommands(oIde).InsertXmlComment()

        Assert.Equal(sText, oIde.ActiveText)
        Dim oSelection As EnvDTE.TextSelection = CType(oIde.Dte.ActiveDocument.Selection, EnvDTE.TextSelection)
        Assert.Equal(4, oSelection.ActivePoint.Line)
        ' LineCharOffset is 1-based, so the end of "    ''' </summary>" is its 18 characters plus
        ' one, 19.
        Assert.Equal("    ''' </summary>".Length + 1, oSelection.ActivePoint.LineCharOffset)
    End Sub

    ''' <summary>
    ''' A Sub gets neither param nor returns lines; a property and a class get the summary alone.
    ''' </summary>
    <Fact>
    Public Sub TheTemplateHasParamAndReturnsLinesOnlyForWhatTheMemberDeclares()
        Dim sText As String =
            "Public Class Order" & vbCrLf &
            "    Public Property Count As Integer" & vbCrLf &
            "    Public Sub Clear()" & vbCrLf &
            "    End Sub" & vbCrLf &
            "End Class" & vbCrLf
        Dim oIde As StandInIde = OpenIde("Order.vb", sText, 3, 5)
        NewCommands(oIde).InsertXmlComment()
        oIde.MoveTo(2, 5)
        NewCommands(oIde).InsertXmlComment()
        oIde.MoveTo(1, 1)
        NewCommands(oIde).InsertXmlComment()

        Assert.Equal(
            "''' <summary>" & vbCrLf &
            "'''     " & vbCrLf &
            "''' </summary>" & vbCrLf &
            "Public Class Order" & vbCrLf &
            "    ''' <summary>" & vbCrLf &
            "    '''     " & vbCrLf &
            "    ''' </summary>" & vbCrLf &
            "    Public Property Count As Integer" & vbCrLf &
            "    ''' <summary>" & vbCrLf &
            "    '''     " & vbCrLf &
            "    ''' </summary>" & vbCrLf &
            "    Public Sub Clear()" & vbCrLf &
            "    End Sub" & vbCrLf &
            "End Class" & vbCrLf, oIde.ActiveText)
    End Sub

    ''' <summary>
    ''' A template kept in the team database for methods replaces the default one: its placeholders are filled in,
    ''' its ignored block dropped and its param block repeated for each parameter.
    ''' </summary>
    <Fact>
    Public Sub ATemplateOfTheTeamDatabaseIsFilledInForTheMember()
        Dim oDbServer As DbServer = NewDbServer()
        Dim rs As DAO.Recordset = oDbServer.gDbTeam.OpenRecordset("XMLComments", DAO.RecordsetTypeEnum.dbOpenTable)
        rs.AddNew()
        rs.Fields("XMLCommentID").Value = 9
        ' As the assert below shows, this row fills in as "Public function Total". The ignore
        ' block disappears, the param line is written once for count and once for price with their
        ' types, and the returns line gets Decimal.
        rs.Fields("Comment").Value = "<summary>{MemberScope} {MemberType} {MemberName}<ignore> (draft)</ignore></summary>" & vbCrLf &
            "<param name=""{ParameterName}"">{ParameterType}</param>" & vbCrLf & "<returns>{MemberReturnType}</returns>"
        rs.Update()
        rs.Close()
        Dim oIde As StandInIde = OpenIde("Order.vb", S_VB_CLASS, 2, 5)

        ' The same DbServer is passed in, so the command sees the row just added.
        NewCommands(oIde, oDbServer).InsertXmlComment()

        ' Only the text before End Function is compared; the rest is S_VB_CLASS unchanged.
        Assert.Equal(
            "Public Class Order" & vbCrLf &
            "    ''' <summary>Public function Total</summary>" & vbCrLf &
            "    ''' <param name=""count"">Integer</param>" & vbCrLf &
            "    ''' <param name=""price"">Decimal</param>" & vbCrLf &
            "    ''' <returns>Decimal</returns>" & vbCrLf &
            "    Public Function Total(ByVal count As Integer, ByVal price As Decimal) As Decimal" & vbCrLf &
            "        Return count * price" & vbCrLf, oIde.ActiveText.Substring(0, oIde.ActiveText.IndexOf("    End Function")))
    End Sub

    ''' <summary>
    ''' Build Web Comment Pages, confirmed in its dialog, writes the report of the solution's VB projects into the
    ''' folder chosen: the solution page, and per project its frames, navigation page and a page for each type.
    ''' </summary>
    <Fact>
    Public Sub CreateWebCommentsWritesTheReportPagesOfTheVbProject()
        Dim sSolution As String = NewFolder()
        File.WriteAllText(Path.Combine(sSolution, "Shop.vbproj"), "<Project Sdk=""Microsoft.NET.Sdk"" />")
        File.WriteAllText(Path.Combine(sSolution, "Order.vb"),
            "Namespace Sales" & vbCrLf &
            "    ''' <summary>" & vbCrLf &
            "    ''' An order of the shop." & vbCrLf &
            "    ''' </summary>" & vbCrLf &
            "    Public Class Order" & vbCrLf &
            "        ''' <summary>The sum to pay.</summary>" & vbCrLf &
            "        ''' <param name=""count"">How many.</param>" & vbCrLf &
            "        Public Function Total(ByVal count As Integer) As Decimal" & vbCrLf &
            "            Return count" & vbCrLf &
            "        End Function" & vbCrLf &
            "    End Class" & vbCrLf &
            "End Namespace" & vbCrLf)
        ComStandIns.ComStandIns.Register()
        ' The folder itself is opened and it holds no .sln, so the solution page is looked for
        ' below under the folder's own name.
        Dim oIde As StandInIde = StandInIde.Open(sSolution)
        oIde.OpenDocument(Path.Combine(sSolution, "Order.vb"))
        ' Report is not made here, yet the pages are found in it afterwards, so the command
        ' creates the folder it writes to.
        Dim sReport As String = Path.Combine(NewFolder(), "Report")
        Dim oSettings As New Settings
        ' This is the saved output folder the dialog offers. OK is clicked without changing it, so
        ' the pages go here rather than into the solution's folder.
        oSettings.Values("XML Comments\LastOutputPath") = sReport
        Dim aMessages As List(Of String) = WhenShown("BuildWebComments", Sub(f) CType(f.Controls.Find("btnOK", True).Single(), Button).PerformClick())
        Dim oCommands As New XMLCommentsCommands
        ' No window handler is passed, unlike NewCommands.
        oCommands.Init(oIde.Dte, Nothing, oSettings, New Settings, NewDbServer(), Nothing)

        ' The report's pages are written through the console, whose own writer is put back: it still writes.
        oCommands.CreateWebComments()
        Console.Out.Flush()

        Assert.Empty(aMessages)
        Dim sName As String = Path.GetFileName(sSolution)
        ' The solution page links each project's page by its path relative to the report folder.
        Assert.Contains("<A HREF=""Shop/Shop.HTM"" TARGET=""_top"">Shop</A>", File.ReadAllText(Path.Combine(sReport, "Solution_" & sName & ".HTM")))
        Assert.True(File.Exists(Path.Combine(sReport, "commentreport.css")))
        Dim sProject As String = Path.Combine(sReport, "Shop")
        ' The project's page is a frameset whose BARFRAME shows the navigation page, CWP0.HTM.
        Assert.Contains("<FRAME NAME=""BARFRAME"" SRC=""CWP0.HTM"">", File.ReadAllText(Path.Combine(sProject, "Shop.HTM")))
        Dim sNavigation As String = File.ReadAllText(Path.Combine(sProject, "CWP0.HTM"))
        Assert.Contains("Sales", sNavigation)
        ' The navigation page names the namespace Sales and opens CWP3.HTM in CNTFRAME; that page
        ' holds Order's summary, as the last assert checks.
        Assert.Contains("parent.CNTFRAME.location='CWP3.HTM'", sNavigation)
        Assert.Contains("An order of the shop.", File.ReadAllText(Path.Combine(sProject, "CWP3.HTM")))
    End Sub

    ''' <summary>
    ''' The Visual Basic tests pass this as the last argument of IsXMLSpecialKey; the C# test passes
    ''' a value of its own.
    ''' </summary>
    Private Const S_VB As String = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"

    ''' <summary>The inserter as the connector makes it at start, for its keyboard hook.</summary>
    Private Shared Function NewInserter(ByVal oIde As StandInIde) As XmlCommentsInserter
        ' Fresh settings and databases each time, so the default template is the one expanded.
        Return New XmlCommentsInserter(oIde.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing, True)
    End Function

    <Fact>
    Public Sub TypingTheThirdQuoteAboveAVbMethodExpandsItsTemplate()
        Dim sText As String = S_VB_CLASS.Replace("Public Class Order" & vbCrLf, "Public Class Order" & vbCrLf & "    ''" & vbCrLf)
        Dim oIde As StandInIde = OpenIde("Order.vb", sText, 2, 7)
        Dim tdX As EnvDTE.TextDocument = CType(oIde.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)

        ' The quote is handed in as the key being typed and is not in the text. True, with the
        ' line replaced by the whole template, shows that the method handled the key itself.
        Assert.True(NewInserter(oIde).IsXMLSpecialKey(0, 0, "'", tdX, S_VB))

        Assert.Equal(
            "Public Class Order" & vbCrLf &
            "    ''' <summary>" & vbCrLf &
            "    '''     " & vbCrLf &
            "    ''' </summary>" & vbCrLf &
            "    ''' <param name=""count""></param>" & vbCrLf &
            "    ''' <param name=""price""></param>" & vbCrLf &
            "    ''' <returns></returns>" & vbCrLf &
            "    Public Function Total(ByVal count As Integer, ByVal price As Decimal) As Decimal" & vbCrLf, oIde.ActiveText.Substring(0, oIde.ActiveText.IndexOf("        Return")))
    End Sub

    ''' <summary>The slash of an end tag closes the open tag around an inner element that is closed already.</summary>
    <Fact>
    Public Sub TypingTheSlashOfAnEndTagClosesTheOpenOuterTag()
        Dim sText As String = S_VB_CLASS.Replace("Public Class Order" & vbCrLf, "Public Class Order" & vbCrLf & "    ''' <summary>" & vbCrLf & "    ''' <c>Total</c> <" & vbCrLf)
        Dim oIde As StandInIde = OpenIde("Order.vb", sText, 3, 23)
        Dim tdX As EnvDTE.TextDocument = CType(oIde.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)

        Assert.True(NewInserter(oIde).IsXMLSpecialKey(0, 0, "/", tdX, S_VB))

        ' The slash completes </summary>: <c> is already closed, so summary is the tag still open.
        Assert.Contains("    ''' <c>Total</c> </summary>" & vbCrLf, oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub TypingTheThirdSlashAboveACSharpMethodExpandsItsTemplate()
        Dim sText As String = S_CS_CLASS.Replace("    {" & vbCrLf & "        public", "    {" & vbCrLf & "        //" & vbCrLf & "        public")
        Dim oIde As StandInIde = OpenIde("Order.cs", sText, 5, 11)
        Dim tdX As EnvDTE.TextDocument = CType(oIde.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)

        Assert.True(NewInserter(oIde).IsXMLSpecialKey(0, 0, "/", tdX, "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"))

        ' The compared span runs from the class's opening brace to the method body's brace, so the
        ' template is checked between them with its eight-space indent.
        Assert.Equal(
            "    {" & vbCrLf &
            "        /// <summary>" & vbCrLf &
            "        ///     " & vbCrLf &
            "        /// </summary>" & vbCrLf &
            "        /// <param name=""count""></param>" & vbCrLf &
            "        /// <param name=""price""></param>" & vbCrLf &
            "        /// <returns></returns>" & vbCrLf &
            "        public decimal Total(int count, decimal price)" & vbCrLf, oIde.ActiveText.Substring(oIde.ActiveText.IndexOf("    {"), oIde.ActiveText.IndexOf("        {") - oIde.ActiveText.IndexOf("    {")))
    End Sub

    ''' <summary>
    ''' The quote is left to the editor under a comment line already there, and inside a method's body.
    ''' </summary>
    <Fact>
    Public Sub TheThirdQuoteExpandsNothingUnderACommentOrInsideAMethod()
        Dim sUnder As String = S_VB_CLASS.Replace("Public Class Order" & vbCrLf, "Public Class Order" & vbCrLf & "    ''' <summary>Sums.</summary>" & vbCrLf & "    ''" & vbCrLf)
        Dim oIde As StandInIde = OpenIde("Order.vb", sUnder, 3, 7)
        Dim tdX As EnvDTE.TextDocument = CType(oIde.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
        ' False, with the text unchanged, means the method neither typed the quote nor expanded
        ' anything, leaving the key to the editor.
        Assert.False(NewInserter(oIde).IsXMLSpecialKey(0, 0, "'", tdX, S_VB))
        Assert.Equal(sUnder, oIde.ActiveText)

        Dim sInside As String = S_VB_CLASS.Replace("        Return", "        ''" & vbCrLf & "        Return")
        oIde = OpenIde("Order.vb", sInside, 3, 11)
        tdX = CType(oIde.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
        Assert.False(NewInserter(oIde).IsXMLSpecialKey(0, 0, "'", tdX, S_VB))
        Assert.Equal(sInside, oIde.ActiveText)
    End Sub
End Class

''' <summary>
''' DisableParallelization:=True makes xUnit run this collection while no other test runs, so the
''' forms the catcher finds in Application.OpenForms are this test's only.
''' </summary>
<CollectionDefinition("SyvoRixCodeSMART10XmlComments", DisableParallelization:=True)>
Public Class SyvoRixCodeSMART10XmlCommentsCollection
End Class
