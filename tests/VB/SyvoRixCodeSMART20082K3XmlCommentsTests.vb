Imports System.IO
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.XmlComments
Imports StandInIde = VisualStudioStandIn.StandInIde
Imports Xunit

''' <summary>
''' Part 073 (SyvoRix.CodeSMART2008_2K3.XmlComments) on the stand-in IDE: the XML comments commands run as the
''' connector's command bar runs them, over the code databases made from their templates.
''' They run apart from the other classes' tests: message boxes are found among all the open forms.
''' </summary>
<Collection("SyvoRixCodeSMART20082K3XmlComments")>
Public Class SyvoRixCodeSMART20082K3XmlCommentsTests
    Implements IDisposable

    Private Const S_VB_CLASS As String =
        "Public Class Order" & vbCrLf &
        "    Public Function Total(ByVal count As Integer, ByVal price As Decimal) As Decimal" & vbCrLf &
        "        Return count * price" & vbCrLf &
        "    End Function" & vbCrLf &
        "End Class" & vbCrLf

    ''' <summary>A settings branch as the add-in hands it in (HKCU or HKLM), kept in memory.</summary>
    Private NotInheritable Class Settings
        Implements SolvaRen.CAppSettings

        Public ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Property RootKey As SolvaRen.ESettingsRoot Implements SolvaRen._CAppSettings.RootKey
        Public Property MainBranch As String Implements SolvaRen._CAppSettings.MainBranch
        Public Property CompanyName As String Implements SolvaRen._CAppSettings.CompanyName
        Public Property AppName As String Implements SolvaRen._CAppSettings.AppName

        ''' <summary>The last store call succeeded: the licence check holds.</summary>
        Public ReadOnly Property LastApiError As Integer Implements SolvaRen._CAppSettings.LastApiError
            Get
                Return 0
            End Get
        End Property

        Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements SolvaRen._CAppSettings.Init
        End Sub

        Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements SolvaRen._CAppSettings.GetSetting
            Dim oValue As Object = Nothing
            Return If(Values.TryGetValue(Section & "\" & Key, oValue), oValue, [Default])
        End Function

        Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements SolvaRen._CAppSettings.SaveSetting
            Values(Section & "\" & Key) = Setting
        End Sub
    End Class

    ''' <summary>The IDE over one new source file, its caret at the line and column given.</summary>
    Private Shared Function OpenIde(ByVal sFileName As String, ByVal sText As String, ByVal iLine As Integer, ByVal iColumn As Integer) As StandInIde
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(Path.Combine(IdeFolder(sFileName, sText), sFileName))
        oIde.MoveTo(iLine, iColumn)
        Return oIde
    End Function

    Private Shared s_oDbServer As DbServer

    ''' <summary>The code databases as the add-in opens them, made from their templates beside Globals.</summary>
    Private Shared Function NewDbServer() As DbServer
        Dim sDatabases As String = IdeFolder()
        Directory.CreateDirectory(sDatabases)
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Utils.CreateDatabaseFromDtd(False, sTemplates, sDatabases)
        Utils.CreateDatabaseFromDtd(True, sTemplates, sDatabases)
        Dim oWorkspace As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim oDbServer As New DbServer
        s_oDbServer = oDbServer
        oDbServer.gDbCode = oWorkspace.OpenDatabase(Path.Combine(sDatabases, "Personal.mdb"))
        oDbServer.gDbTeam = oWorkspace.OpenDatabase(Path.Combine(sDatabases, "Team.mdb"))
        Return oDbServer
    End Function

    ''' <summary>The commands object as the XML comments command bar makes it for each command.</summary>
    Private Shared Function NewCommands(ByVal oIde As StandInIde, Optional ByVal oHKCU As Settings = Nothing) As XMLCommentsCommands
        Dim oWindowHandler As New SyvoRix.Utility.WindowHandler
        oWindowHandler.Init(oIde.Dte)
        Dim oCommands As New XMLCommentsCommands
        oCommands.Init(oIde.Dte, Nothing, If(oHKCU, New Settings), New Settings, NewDbServer(), oWindowHandler)
        Return oCommands
    End Function

    Private Shared s_oTimer As Timer

    ''' <summary>The message box catcher stops with its test: later tests' message boxes are theirs.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If s_oTimer IsNot Nothing Then s_oTimer.Dispose()
        s_oTimer = Nothing
    End Sub

    ''' <summary>
    ''' Acts on the first modal window of that name once it shows, and keeps the texts of the modal message boxes that
    ''' show meanwhile (Mono's message box keeps its text in msgbox_text), closing them.
    ''' </summary>
    Private Shared Function WhenShown(ByVal sFormName As String, ByVal Act As Action(Of Form)) As List(Of String)
        Dim aMessages As New List(Of String)
        If s_oTimer IsNot Nothing Then s_oTimer.Dispose()
        Dim oTimer As New Timer With {.Interval = 50}
        s_oTimer = oTimer
        AddHandler oTimer.Tick,
            Sub()
                For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Not oForm.Visible OrElse Not oForm.Modal Then Continue For
                    If oForm.Name = sFormName AndAlso Act IsNot Nothing Then
                        Dim DoIt As Action(Of Form) = Act
                        Act = Nothing
                        DoIt(oForm)
                    ElseIf oForm.GetType().Name.Contains("MessageBox") Then
                        aMessages.Add(CStr(oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oForm)))
                        oForm.Close()
                    End If
                Next
            End Sub
        oTimer.Start()
        Return aMessages
    End Function

    <Fact>
    Public Sub InsertXmlCommentWritesTheTemplateAboveTheVbMethodAtTheCaret()
        Dim oIde As StandInIde = OpenIde("Order.vb", S_VB_CLASS, 2, 5)
        Dim aMessages As List(Of String) = WhenShown("", Nothing)

        NewCommands(oIde).InsertXmlComment()

        Assert.Empty(aMessages)
        Assert.Equal(
            "Public Class Order" & vbCrLf &
            "    ''' <summary>" & vbCrLf &
            "    '''     " & vbCrLf &
            "    ''' </summary>" & vbCrLf &
            "    ''' <param name=""count""></param>" & vbCrLf &
            "    ''' <param name=""price""></param>" & vbCrLf &
            "    ''' <returns></returns>" & vbCrLf &
            "    Public Function Total(ByVal count As Integer, ByVal price As Decimal) As Decimal" & vbCrLf &
            "        Return count * price" & vbCrLf &
            "    End Function" & vbCrLf &
            "End Class" & vbCrLf, oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub InsertXmlCommentWithNoMemberAtOrBelowTheCaretSaysSoAndLeavesTheDocument()
        Dim oIde As StandInIde = OpenIde("Order.vb", S_VB_CLASS & vbCrLf, 6, 1)
        Dim aMessages As List(Of String) = WhenShown("", Nothing)

        NewCommands(oIde).InsertXmlComment()

        Assert.Equal({"You cannot insert XML comments here."}, aMessages)
        Assert.Equal(S_VB_CLASS & vbCrLf, oIde.ActiveText)
    End Sub

    ''' <summary>A member that has its XML comment already gets no second one: the caret goes to the block's end.</summary>
    <Fact>
    Public Sub InsertXmlCommentOnACommentedMemberMovesTheCaretToTheEndOfItsBlock()
        Dim sText As String =
            "Public Class Order" & vbCrLf &
            "    ''' <summary>The sum.</summary>" & vbCrLf &
            "    Public Function Total() As Decimal" & vbCrLf &
            "    End Function" & vbCrLf &
            "End Class" & vbCrLf
        Dim oIde As StandInIde = OpenIde("Order.vb", sText, 3, 5)
        Dim aMessages As List(Of String) = WhenShown("", Nothing)

        NewCommands(oIde).InsertXmlComment()

        Assert.Empty(aMessages)
        Assert.Equal(sText, oIde.ActiveText)
        Dim tsX As EnvDTE.TextSelection = CType(oIde.Dte.ActiveDocument.Selection, EnvDTE.TextSelection)
        Assert.Equal({2, 36}, {tsX.ActivePoint.Line, tsX.ActivePoint.LineCharOffset})
    End Sub

    ''' <summary>A key counts for the XML comments only while an editor pane has the focus; here no window has it.</summary>
    <Fact>
    Public Sub AKeyTypedWhereNoEditorPaneHasTheFocusIsNotTaken()
        Dim oIde As StandInIde = OpenIde("Order.vb", "''" & vbCrLf & S_VB_CLASS, 1, 3)
        Dim oInserter As New XmlCommentsInserter(oIde.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing, True, Nothing)
        Dim tdX As EnvDTE.TextDocument = CType(oIde.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)

        Assert.False(oInserter.IsXMLSpecialKey(222, 0, "'", tdX, EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB))
        oInserter.Shutdown()
        Assert.Equal("''" & vbCrLf & S_VB_CLASS, oIde.ActiveText)
    End Sub

    ''' <summary>
    ''' A template kept in the team database for methods replaces the default one: its placeholders are filled in,
    ''' its ignored block dropped and its param block repeated for each parameter.
    ''' </summary>
    <Fact>
    Public Sub ATemplateOfTheTeamDatabaseIsFilledInForTheMember()
        Dim oIde As StandInIde = OpenIde("Order.vb", S_VB_CLASS, 2, 5)
        Dim oCommands As XMLCommentsCommands = NewCommands(oIde)
        Dim rs As DAO.Recordset = s_oDbServer.gDbTeam.OpenRecordset("XMLComments", DAO.RecordsetTypeEnum.dbOpenTable)
        rs.AddNew()
        rs.Fields("XMLCommentID").Value = 9
        rs.Fields("Comment").Value = "<summary>{MemberScope} {MemberType} {MemberName}<ignore> (draft)</ignore></summary>" & vbCrLf &
            "<param name=""{ParameterName}"">{ParameterType}</param>" & vbCrLf & "<returns></returns>"
        rs.Update()
        rs.Close()
        Dim aMessages As List(Of String) = WhenShown("", Nothing)

        oCommands.InsertXmlComment()

        Assert.Empty(aMessages)

        Assert.Equal(
            "Public Class Order" & vbCrLf &
            "    ''' <summary>Public function Total</summary>" & vbCrLf &
            "    ''' <param name=""count"">Integer</param>" & vbCrLf &
            "    ''' <param name=""price"">Decimal</param>" & vbCrLf &
            "    ''' <returns></returns>" & vbCrLf &
            "    Public Function Total(ByVal count As Integer, ByVal price As Decimal) As Decimal" & vbCrLf, oIde.ActiveText.Substring(0, oIde.ActiveText.IndexOf("        Return")))
    End Sub

    ''' <summary>Configure XML Comment Templates: the method template typed in the templates manager goes to the team database.</summary>
    <Fact>
    Public Sub ConfigureXmlCommentTemplatesSavesTheMethodTemplateTyped()
        Dim oIde As StandInIde = OpenIde("Order.vb", S_VB_CLASS, 2, 5)
        Dim oCommands As XMLCommentsCommands = NewCommands(oIde)
        Dim aMessages As List(Of String) = WhenShown("XMLCommentTemplates",
            Sub(f)
                CType(f.Controls.Find("cboKind", True).Single(), ComboBox).SelectedItem = "Method"
                f.Controls.Find("txtTemplate", True).Single().Text = "<summary>{MemberName}</summary>"
                CType(f.Controls.Find("btnOK", True).Single(), Button).PerformClick()
            End Sub)

        oCommands.ConfigureXmlCommentTemplates()

        Assert.Empty(aMessages)
        Dim rs As DAO.Recordset = s_oDbServer.gDbTeam.OpenRecordset("XMLComments", DAO.RecordsetTypeEnum.dbOpenTable)
        rs.Index = "XMLCommentID"
        rs.Seek("=", 9)
        Assert.Equal("<summary>{MemberName}</summary>", rs.Fields("Comment").Value)
        rs.Close()
    End Sub

    ''' <summary>The folder of the solution Shop: the VB project Shop (Order.vb) and the C# project Tools (Tool.cs).</summary>
    Private Shared Function SolutionFolder() As String
        Return IdeFolder(
            "Shop.sln",
            "Project(""{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"") = ""Shop"", ""Shop\Shop.vbproj"", ""{1}""" & vbCrLf &
            "Project(""{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}"") = ""Tools"", ""Tools\Tools.csproj"", ""{2}""" & vbCrLf,
            "Shop/Shop.vbproj", "<Project Sdk=""Microsoft.NET.Sdk"" />",
            "Shop/Order.vb",
            "Namespace Sales" & vbCrLf &
            "    ''' <summary>" & vbCrLf &
            "    ''' An order of the shop." & vbCrLf &
            "    ''' </summary>" & vbCrLf &
            "    Public Class Order" & vbCrLf &
            "        ''' <summary>The sum to pay.</summary>" & vbCrLf &
            "        ''' <returns>The sum" & vbCrLf &
            "        ''' of the order.</returns>" & vbCrLf &
            "        Public Function Total(ByVal count As Integer) As Decimal" & vbCrLf &
            "            Return count" & vbCrLf &
            "        End Function" & vbCrLf &
            "    End Class" & vbCrLf &
            "End Namespace" & vbCrLf,
            "Tools/Tools.csproj", "<Project Sdk=""Microsoft.NET.Sdk"" />",
            "Tools/Tool.cs", "class Tool { }" & vbCrLf)
    End Function

    ''' <summary>
    ''' Generate XML Comments for the project selected: the unregistered copy's licence check holds, so the Build pane
    ''' says so and no comments file is written.
    ''' </summary>
    <Fact>
    Public Sub GenerateXmlCommentsInProjectOfTheUnregisteredCopyStopsAtTheLicenceCheck()
        Dim sSolution As String = SolutionFolder()
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(sSolution)
        oIde.OpenDocument(Path.Combine(sSolution, "Shop", "Order.vb"))
        Dim aMessages As List(Of String) = WhenShown("", Nothing)

        NewCommands(oIde).GenerateXmlCommentsInProject()

        Assert.Empty(aMessages)
        Assert.Equal("Building XML comments file for VB project Shop (by CodeSMART)... " & Environment.NewLine &
                     "This evaluation copy of CodeSMART has expired.", oIde.OutputText("Build"))
        Assert.Empty(Directory.GetFiles(sSolution, "*.xml", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub GenerateXmlCommentsInProjectOfACSharpProjectSaysItIsForVbOnly()
        Dim sSolution As String = SolutionFolder()
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(sSolution)
        oIde.OpenDocument(Path.Combine(sSolution, "Tools", "Tool.cs"))
        Dim aMessages As List(Of String) = WhenShown("", Nothing)

        NewCommands(oIde).GenerateXmlCommentsInProject()

        Assert.Equal({"This command is supported only for Visual Basic projects."}, aMessages)
        Assert.Equal("", oIde.OutputText("Build"))
    End Sub

    ''' <summary>Generate XML Comments for the solution: each VB project goes to the generator (which stops at the licence check), the C# one is passed over.</summary>
    <Fact>
    Public Sub GenerateXmlCommentsInSolutionTakesEachVbProjectOnly()
        Dim sSolution As String = SolutionFolder()
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(sSolution)
        Dim aMessages As List(Of String) = WhenShown("", Nothing)

        NewCommands(oIde).GenerateXmlCommentsInSolution()

        Assert.Empty(aMessages)
        Assert.Equal("Building XML comments file for VB project Shop (by CodeSMART)... " & Environment.NewLine &
                     "This evaluation copy of CodeSMART has expired.", oIde.OutputText("Build"))
    End Sub

    <Fact>
    Public Sub InsertXmlCommentWritesTheTemplateAboveTheCSharpMethodAtTheCaret()
        Dim oIde As StandInIde = OpenIde("Order.cs",
            "public class Order" & vbCrLf & "{" & vbCrLf &
            "    public decimal Total(int count)" & vbCrLf & "    {" & vbCrLf & "        return count;" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf, 3, 5)
        Dim aMessages As List(Of String) = WhenShown("", Nothing)

        NewCommands(oIde).InsertXmlComment()

        Assert.Empty(aMessages)
        Assert.Equal(
            "public class Order" & vbCrLf & "{" & vbCrLf &
            "    /// <summary>" & vbCrLf &
            "    ///     " & vbCrLf &
            "    /// </summary>" & vbCrLf &
            "    /// <param name=""count""></param>" & vbCrLf &
            "    /// <returns></returns>" & vbCrLf &
            "    public decimal Total(int count)" & vbCrLf & "    {" & vbCrLf & "        return count;" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf, oIde.ActiveText)
    End Sub

    ''' <summary>
    ''' The build events that the add-in hooks at its start (its XML comments inserter, made as Connect makes it, the
    ''' build written on the console): a VB project built goes to the comments generator, where the licence check
    ''' of the unregistered copy holds; a failed build goes nowhere.
    ''' </summary>
    <Fact>
    Public Sub ABuiltVbProjectGoesToTheCommentsGeneratorAndAFailedOneDoesNot()
        Dim sSolution As String = SolutionFolder()
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(sSolution)
        Dim oInserter As New XmlCommentsInserter(oIde.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing, True, Nothing)
        Dim oConsole As TextWriter = Console.Out
        Dim oWriter As New StringWriter
        Console.SetOut(oWriter)
        Try
            oIde.Events.BuildEvents.Raise(EnvDTE.vsBuildScope.vsBuildScopeSolution, EnvDTE.vsBuildAction.vsBuildActionBuild, (Path.Combine("Shop", "Shop.vbproj"), False))
            Assert.Equal("", oWriter.ToString())

            oIde.Events.BuildEvents.Raise(EnvDTE.vsBuildScope.vsBuildScopeSolution, EnvDTE.vsBuildAction.vsBuildActionBuild, (Path.Combine("Shop", "Shop.vbproj"), True))
        Finally
            Console.SetOut(oConsole)
            oInserter.Shutdown()
        End Try

        Assert.Equal("Building XML comments file for VB project Shop (by CodeSMART)... " & Environment.NewLine &
                     Environment.NewLine & "This evaluation copy of CodeSMART has expired." & Environment.NewLine, oWriter.ToString())
    End Sub

    ''' <summary>
    ''' A build of one of two projects whose file names end alike (BigShop.vbproj listed before Shop.vbproj) goes to
    ''' the comments generator for the project built.
    ''' </summary>
    <Fact>
    Public Sub ABuiltVbProjectGoesToTheCommentsGeneratorByItsWholeFileName()
        Dim sSolution As String = IdeFolder(
            "Shop.sln",
            "Project(""{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"") = ""BigShop"", ""BigShop\BigShop.vbproj"", ""{1}""" & vbCrLf &
            "Project(""{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"") = ""Shop"", ""Shop\Shop.vbproj"", ""{2}""" & vbCrLf,
            "BigShop/BigShop.vbproj", "<Project Sdk=""Microsoft.NET.Sdk"" />",
            "BigShop/Store.vb", "Public Class Store" & vbCrLf & "End Class" & vbCrLf,
            "Shop/Shop.vbproj", "<Project Sdk=""Microsoft.NET.Sdk"" />",
            "Shop/Order.vb", "Public Class Order" & vbCrLf & "End Class" & vbCrLf)
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(sSolution)
        Dim oInserter As New XmlCommentsInserter(oIde.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing, True, Nothing)
        Dim oConsole As TextWriter = Console.Out
        Dim oWriter As New StringWriter
        Console.SetOut(oWriter)
        Try
            oIde.Events.BuildEvents.Raise(EnvDTE.vsBuildScope.vsBuildScopeSolution, EnvDTE.vsBuildAction.vsBuildActionBuild, (Path.Combine("Shop", "Shop.vbproj"), True))
        Finally
            Console.SetOut(oConsole)
            oInserter.Shutdown()
        End Try

        Assert.StartsWith("Building XML comments file for VB project Shop (by CodeSMART)... ", oWriter.ToString())
    End Sub

    ''' <summary>
    ''' Build Web Comment Pages, confirmed in its dialog, writes the report of the solution's VB projects into the
    ''' folder chosen: the solution page, and per project its frames and a page for each type.
    ''' </summary>
    <Fact>
    Public Sub CreateWebCommentsWritesTheReportPagesOfTheVbProject()
        Dim sSolution As String = SolutionFolder()
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(sSolution)
        Dim sReport As String = Path.Combine(IdeFolder(), "Report")
        Dim oSettings As New Settings
        oSettings.Values("XML Comments\LastOutputPath") = sReport
        Dim aMessages As List(Of String) = WhenShown("BuildWebComments", Sub(f) CType(f.Controls.Find("btnOK", True).Single(), Button).PerformClick())

        ' The report's pages are written through the console, whose own writer is put back: it still writes.
        NewCommands(oIde, oSettings).CreateWebComments()
        Console.Out.Flush()

        Assert.Empty(aMessages)
        Assert.Contains("<A HREF=""Shop/Shop.HTM"" TARGET=""_top"">Shop</A>", File.ReadAllText(Path.Combine(sReport, "Solution_Shop.HTM")))
        Dim sProject As String = Path.Combine(sReport, "Shop")
        Assert.Contains("<FRAME NAME=""BARFRAME"" SRC=""CWP0.HTM"">", File.ReadAllText(Path.Combine(sProject, "Shop.HTM")))
        Assert.Contains("An order of the shop.", File.ReadAllText(Path.Combine(sProject, "CWP3.HTM")))
        Assert.Contains(">The sum<br>" & vbCrLf & "of the order.</TD>", File.ReadAllText(Path.Combine(sProject, "CWP4.HTM")))
    End Sub

    ''' <summary>
    ''' A project with a type outside any namespace and a namespace: the navigation page closes the Globals block once,
    ''' so each DIV it opens is closed.
    ''' </summary>
    <Fact>
    Public Sub CreateWebCommentsClosesEachDivOfTheNavigationPageOnce()
        Dim sSolution As String = IdeFolder(
            "Shop.sln", "Project(""{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"") = ""Shop"", ""Shop\Shop.vbproj"", ""{1}""" & vbCrLf,
            "Shop/Shop.vbproj", "<Project Sdk=""Microsoft.NET.Sdk"" />",
            "Shop/Basket.vb", "Public Class Basket" & vbCrLf & "End Class" & vbCrLf,
            "Shop/Order.vb", "Namespace Sales" & vbCrLf & "    Public Class Order" & vbCrLf & "    End Class" & vbCrLf & "End Namespace" & vbCrLf)
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(sSolution)
        Dim sReport As String = Path.Combine(IdeFolder(), "Report")
        Dim oSettings As New Settings
        oSettings.Values("XML Comments\LastOutputPath") = sReport
        Dim aMessages As List(Of String) = WhenShown("BuildWebComments", Sub(f) CType(f.Controls.Find("btnOK", True).Single(), Button).PerformClick())

        NewCommands(oIde, oSettings).CreateWebComments()

        Assert.Empty(aMessages)
        Dim sNavigation As String = File.ReadAllText(Path.Combine(sReport, "Shop", "CWP0.HTM"))
        Assert.Contains(">" & vbCrLf & "Globals" & vbCrLf, sNavigation)
        Assert.Contains(">" & vbCrLf & "Sales" & vbCrLf, sNavigation)
        Assert.Equal(sNavigation.Split({"<DIV"}, StringSplitOptions.None).Length, sNavigation.Split({"</DIV>"}, StringSplitOptions.None).Length)
    End Sub

    <Fact>
    Public Sub CreateWebCommentsInASolutionWithNoVbProjectSaysSo()
        Dim sSolution As String = IdeFolder("Tools/Tools.csproj", "<Project Sdk=""Microsoft.NET.Sdk"" />", "Tools/Tool.cs", "class Tool { }" & vbCrLf)
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(sSolution)
        Dim oSettings As New Settings
        oSettings.Values("XML Comments\LastOutputPath") = IdeFolder()
        Dim aMessages As List(Of String) = WhenShown("BuildWebComments", Sub(f) f.Close())

        NewCommands(oIde, oSettings).CreateWebComments()

        Assert.Equal({"The current solution does not contain any Visual Basic projects. Cannot use this tool."}, aMessages)
    End Sub
End Class

<CollectionDefinition("SyvoRixCodeSMART20082K3XmlComments", DisableParallelization:=True)>
Public Class SyvoRixCodeSMART20082K3XmlCommentsCollection
End Class
