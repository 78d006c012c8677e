Imports System.IO
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART10.Globals
Imports Xunit

''' <summary>
''' Part 059 (SyvoRix.CodeSMART10.Globals): command registration with its images, the code
''' databases made from their templates, the member estimate, and the comment and password helpers.
''' </summary>
Public Class SyvoRixCodeSMART10GlobalsTests

    Private Const S_PROGID As String = "AxtCS10.Connect"

    Private Shared Function NewDte(ByVal sVersion As String, ByVal oCommands As FakeCom) As EnvDTE80.DTE2
        Dim oDte As New FakeCom(GetType(EnvDTE80.DTE2))
        oDte.Answers("get_Version") = Function(a) sVersion
        oDte.Answers("get_Commands") = Function(a) oCommands.Proxy
        Return CType(oDte.Proxy, EnvDTE80.DTE2)
    End Function

    Private Shared Function NewAddin() As EnvDTE.AddIn
        Dim oAddin As New FakeCom(GetType(EnvDTE.AddIn))
        oAddin.Answers("get_ProgID") = Function(a) S_PROGID
        Return CType(oAddin.Proxy, EnvDTE.AddIn)
    End Function

    <Fact>
    Public Sub AddCommandRegistersANewCommandWithItsImageAndShortcut()
        Dim oNewCommand As New FakeCom(GetType(EnvDTE.Command))
        Dim oCommands As New FakeCom(GetType(EnvDTE80.Commands2))
        Dim oBitmap As Object = Nothing
        oCommands.Answers("Item") = Function(a) Nothing
        oCommands.Answers("AddNamedCommand2") = Function(a)
                                                     oBitmap = a(5)
                                                     Return oNewCommand.Proxy
                                                 End Function

        Dim cmd = CommandbarGlobals.AddCommand(NewDte("10.0", oCommands), NewAddin(), "Options", "&Options...", "Options", EResImage.eciOptions, "Ctrl+Shift+O")

        Assert.Same(oNewCommand.Proxy, cmd)
        Assert.Equal("Item(AxtCS10.Connect.Options,-1)", oCommands.Calls(0))
        Assert.StartsWith("AddNamedCommand2(", oCommands.Calls(1))
        Assert.IsType(Of Bitmap)(oBitmap)
        Assert.Equal({"set_Bindings(Global::Ctrl+Shift+O)"}, oNewCommand.Calls)

        ' A command that exists already is returned as it is.
        Dim oExisting As New FakeCom(GetType(EnvDTE.Command))
        oCommands.Answers("Item") = Function(a) oExisting.Proxy
        oCommands.Calls.Clear()
        Assert.Same(oExisting.Proxy, CommandbarGlobals.AddCommand(NewDte("10.0", oCommands), NewAddin(), "Options", "&Options...", "Options", EResImage.eciOptions, "Ctrl+Shift+O"))
        Assert.Equal(1, oCommands.Calls.Count)
        Assert.Empty(oExisting.Calls)
    End Sub

    <Fact>
    Public Sub AddButtonReplacesTheButtonOfTheSameCaptionAndShutdownRemovesIt()
        Dim oOld As New FakeCom(GetType(CommandBarButton))
        Dim oNew As New FakeCom(GetType(CommandBarButton))
        Dim oControls As New FakeCom(GetType(CommandBarControls))
        oControls.Answers("get_Count") = Function(a) 3
        oControls.Answers("get_Item") = Function(a) If(a(0).Equals("&Options..."), oOld.Proxy, Nothing)
        Dim oBar As New FakeCom(GetType(CommandBar))
        oBar.Answers("get_Controls") = Function(a) oControls.Proxy
        Dim oCommand As New FakeCom(GetType(EnvDTE.Command))
        Dim iPosition As Integer
        oCommand.Answers("AddControl") = Function(a)
                                              iPosition = CInt(a(1))
                                              Return oNew.Proxy
                                          End Function
        Dim oCommands As New FakeCom(GetType(EnvDTE80.Commands2))
        oCommands.Answers("Item") = Function(a) oCommand.Proxy

        Dim btn = CommandbarGlobals.AddButton(NewDte("10.0", oCommands), NewAddin(), CType(oBar.Proxy, CommandBar),
                                              "Options", "&Options...", "Options tip", EResImage.eciOptions, True)

        Assert.Same(oNew.Proxy, btn)
        Assert.Equal({"Delete(System.Reflection.Missing)"}, oOld.Calls)
        Assert.Equal(4, iPosition)
        Assert.Equal({"set_Caption(&Options...)", "set_TooltipText(Options tip)", "set_Style(msoButtonIconAndCaption)", "set_BeginGroup(True)"}, oNew.Calls)

        CommandBarObjectsHolder.DeleteAllFromUI()
        Assert.Equal("Delete(System.Reflection.Missing)", oNew.Calls.Last())
    End Sub

    <Fact>
    Public Sub ClipboardTextIsGivenBackAfterStartup()
        Clipboard.SetDataObject("user text", False)
        Utils.SaveRestoreClipboard(Utils.SaveRestoreClipboardOperation.Save)
        Clipboard.SetDataObject("startup work", False)
        Utils.SaveRestoreClipboard(Utils.SaveRestoreClipboardOperation.Restore)
        Assert.Equal("user text", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub CommandNameFromControlDropsTheAddinPrefix()
        Dim sName As String = ""
        Dim oCommand As New FakeCom(GetType(EnvDTE.Command))
        oCommand.Answers("get_Name") = Function(a) sName
        Dim oCommands As New FakeCom(GetType(EnvDTE80.Commands2))
        oCommands.Answers("CommandInfo") = Function(a)
                                                a(1) = "{guid}"
                                                a(2) = 7
                                                Return Nothing
                                            End Function
        oCommands.Answers("Item") = Function(a) If(a(0).Equals("{guid}") AndAlso a(1).Equals(7), oCommand.Proxy, Nothing)
        Dim dte = NewDte("10.0", oCommands)
        Dim ctrl = CType(New FakeCom(GetType(Microsoft.VisualStudio.CommandBars.CommandBarControl)).Proxy, Microsoft.VisualStudio.CommandBars.CommandBarControl)

        sName = S_PROGID & ".ResultPane_Refresh"
        Assert.Equal("ResultPane_Refresh", CommandbarGlobals.GetCommandNameFromControl(dte, NewAddin(), ctrl))
        Assert.Equal(sName, CommandbarGlobals.GetCommandNameFromControl(dte, Nothing, ctrl))

        ' Another add-in's command counts as none.
        sName = "Other.Connect.ResultPane_Refresh"
        Assert.Equal("", CommandbarGlobals.GetCommandNameFromControl(dte, NewAddin(), ctrl))
    End Sub

    <Fact>
    Public Sub ResultPaneMenuShowsTheCommandsOfItsPaneAndEnablesThemByState()
        Dim asNames() As String = {"FindAndReplace1", "FindAndReplace2", "ResultPane_Clear", "ResultPane_BrowseInCode", "ResultPane_OpenAll", "ResultPane_GroupByField"}
        Dim aControls As New List(Of FakeCom)
        For Each sName As String In asNames
            Dim oCtrl As New FakeCom(GetType(CommandBarControl))
            oCtrl.TypeName = sName
            aControls.Add(oCtrl)
        Next
        Dim oControls As New FakeCom(GetType(CommandBarControls))
        oControls.Answers("GetEnumerator") = Function(a) aControls.ConvertAll(Function(c) c.Proxy).GetEnumerator()
        Dim oBar As New FakeCom(GetType(CommandBar))
        oBar.Answers("get_Controls") = Function(a) oControls.Proxy
        Dim oBars As New FakeCom(GetType(CommandBars))
        oBars.Answers("get_Item") = Function(a) If(a(0).Equals("CodeSMART Result Pane Menu"), oBar.Proxy, Nothing)

        Dim oCommands As New FakeCom(GetType(EnvDTE80.Commands2))
        oCommands.Answers("CommandInfo") = Function(a)
                                                a(1) = aControls.Find(Function(c) c.Proxy Is a(0)).TypeName
                                                Return Nothing
                                            End Function
        oCommands.Answers("Item") = Function(a)
                                         Dim oCmd As New FakeCom(GetType(EnvDTE.Command))
                                         oCmd.Answers("get_Name") = Function(b) S_PROGID & "." & CStr(a(0))
                                         Return oCmd.Proxy
                                     End Function
        Dim oProjects As New FakeCom(GetType(EnvDTE.Projects))
        oProjects.Answers("get_Count") = Function(a) 1
        Dim oSolution As New FakeCom(GetType(EnvDTE.Solution))
        oSolution.Answers("get_Projects") = Function(a) oProjects.Proxy
        Dim oDte As New FakeCom(GetType(EnvDTE80.DTE2))
        oDte.Answers("get_Commands") = Function(a) oCommands.Proxy
        oDte.Answers("get_CommandBars") = Function(a) oBars.Proxy
        oDte.Answers("get_Solution") = Function(a) oSolution.Proxy
        Dim dte = CType(oDte.Proxy, EnvDTE80.DTE2)

        ResultPanes.SetNewButtonsVisibility(dte, NewAddin(), "FindAndReplace1")
        ResultPanes.ShowPopup(dte, NewAddin(), 0, True, False, 0, False, True, "Column1")

        Assert.Contains("set_Visible(True)", aControls(0).Calls)
        Assert.Equal("set_Visible(False)", aControls(1).Calls(0))
        Assert.Contains("set_Enabled(False)", aControls(2).Calls)
        Assert.Contains("set_Enabled(False)", aControls(3).Calls)
        Assert.Equal({"set_Visible(True)", "set_Visible(True)", "set_Enabled(False)"}, aControls(4).Calls)
        Assert.Equal({"set_Visible(True)", "set_Caption(&Group By This Field)", "set_Enabled(True)"}, aControls(5).Calls)
        Assert.Equal("Column1", ResultPanes.GroupByFieldTag)
        Assert.Equal("ShowPopup(System.Reflection.Missing,System.Reflection.Missing)", oBar.Calls.Last())
    End Sub

    <Fact>
    Public Sub PersonalDatabaseIsMadeFromItsTemplateAndOpensThroughDao()
        ' The templates ship beside the add-in (the Globals part copies them to its output).
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Dim sDest As String = Path.Combine(Path.GetTempPath(), "cs10db_" & Guid.NewGuid().ToString("N"))

        Assert.False(Utils.CreateDatabaseFromDtd(False, "", sDest))
        Assert.True(Utils.CreateDatabaseFromDtd(False, sTemplates, sDest))
        Assert.True(File.Exists(Path.Combine(sDest, "Personal.mdb")))

        Dim ws As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim db As DAO.Database = ws.OpenDatabase(Path.Combine(sDest, "Personal.mdb"))
        Dim rs As DAO.Recordset = DAOWrapper.OpenRecordset(db, "SELECT Name FROM Languages WHERE LangID = 1", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Assert.Equal("Visual Basic", CStr(rs.Fields("Name").Value))
        rs.Close()
        db.Close()
    End Sub

    <Fact>
    Public Sub EstimateCountsFunctionsAndPropertyAccessorsOfVisualBasicAndCSharpCode()
        Const VB As String = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
        Dim fnVB = CodeEl(EnvDTE.vsCMElement.vsCMElementFunction, VB)
        Dim propRW = CodeEl(EnvDTE.vsCMElement.vsCMElementProperty, VB)
        propRW.Answers("get_Getter") = Function(a) fnVB.Proxy
        propRW.Answers("get_Setter") = Function(a) fnVB.Proxy
        Dim propRO = CodeEl(EnvDTE.vsCMElement.vsCMElementProperty, VB)
        propRO.Answers("get_Getter") = Function(a) fnVB.Proxy
        Dim nested = CodeEl(EnvDTE.vsCMElement.vsCMElementClass, VB, fnVB)
        Dim cls = CodeEl(EnvDTE.vsCMElement.vsCMElementClass, VB, fnVB, propRW, propRO,
                         CodeEl(EnvDTE.vsCMElement.vsCMElementVariable, VB), nested)
        Dim fnCpp = CodeEl(EnvDTE.vsCMElement.vsCMElementFunction, "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}")

        Dim oModel As New FakeCom(GetType(EnvDTE.FileCodeModel))
        oModel.Answers("get_CodeElements") = Function(a) Elements(cls, fnCpp).Proxy
        Dim oItem As New FakeCom(GetType(EnvDTE.ProjectItem))
        oItem.Answers("get_FileCodeModel") = Function(a) oModel.Proxy

        Assert.Equal(5, New Estimate().EstimateMembers(CType(oItem.Proxy, EnvDTE.ProjectItem)))
        ' An item without a code model counts zero.
        Assert.Equal(0, New Estimate().EstimateMembers(CType(New FakeCom(GetType(EnvDTE.ProjectItem)).Proxy, EnvDTE.ProjectItem)))
    End Sub

    Private Shared Function CodeEl(ByVal eKind As EnvDTE.vsCMElement, ByVal sLanguage As String, ByVal ParamArray aMembers() As FakeCom) As FakeCom
        Dim oEl As New FakeCom(GetType(EnvDTE.CodeElement))
        oEl.Answers("get_Kind") = Function(a) eKind
        oEl.Answers("get_Language") = Function(a) sLanguage
        oEl.Answers("get_Members") = Function(a) Elements(aMembers).Proxy
        Return oEl
    End Function

    Private Shared Function Elements(ByVal ParamArray aItems() As FakeCom) As FakeCom
        Dim oEls As New FakeCom(GetType(EnvDTE.CodeElements))
        oEls.Answers("get_Count") = Function(a) aItems.Length
        oEls.Answers("Item") = Function(a) aItems(CInt(a(0)) - 1).Proxy
        Return oEls
    End Function

    <Fact>
    Public Sub CommentsArePrefixedLineByLine()
        Assert.Equal("''' <summary>" & vbNewLine & "'''     A" & vbNewLine & "'''     B" & vbNewLine & "''' </summary>" & vbNewLine,
                     Utils.GetXmlComment("A" & vbNewLine & "B" & vbNewLine, "", True))
        Assert.Equal("/// <remarks>" & vbNewLine & "///     R" & vbNewLine & "/// </remarks>" & vbNewLine,
                     Utils.GetXmlComment("", "R", False))
        Assert.Equal("", Utils.GetXmlComment("", "", True))
        Assert.Equal("// a" & vbNewLine & "// b" & vbNewLine, Utils.GetStdComment("a" & vbNewLine & "b", False))
    End Sub

    <Fact>
    Public Sub ProxyPasswordRoundTrips()
        Dim sStored As String = Utils.EncryptData("secret", "12345678", "abcdefgh")
        Assert.NotEqual("secret", sStored)
        Assert.Equal("secret", Utils.DecryptData(sStored, "12345678", "abcdefgh"))
        Assert.Equal("", Utils.DecryptData("not base64!", "12345678", "abcdefgh"))
    End Sub

    <Fact>
    Public Sub NoCompletionListIsVisibleWhereNoIdeWindowExists()
        ' The auto-text and preview jobs act only while IntelliSense's completion list is hidden.
        Assert.False(Utils.IsIntelliTypeVisible())
    End Sub

End Class
