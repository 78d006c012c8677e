Imports Xunit

''' <summary>
''' 049's commands that create the XML comment templates manager, the AutoText manager and the code commenting analyzer,
''' the C# event definition and its language guard, and AutoText from the selection, behind the evaluation check; Online
''' Documentation, which runs before it.
''' </summary>
Partial Public Class SyvoRixCodeSMART10ConnectorTests

    ''' <summary>The value of a field in the first row of a table whose key field holds the key; Nothing where none does.</summary>
    Private Shared Function Cell(ByVal oDb As DAO.Database, ByVal sTable As String, ByVal sKey As String, ByVal oKey As Object, ByVal sField As String) As Object
        ' Opens the whole table as a table-type recordset and scans it row by row from the first
        ' record; no index or query narrows the search.
        Dim rs As DAO.Recordset = oDb.OpenRecordset(sTable, DAO.RecordsetTypeEnum.dbOpenTable)
        Dim oValue As Object = Nothing
        Do While Not rs.EOF
            ' Both sides go through CStr, so an Integer key such as 1 matches a stored number 1
            ' and a String alias matches a text field. The first match wins and ends the scan.
            If Object.Equals(CStr(rs.Fields(sKey).Value), CStr(oKey)) Then oValue = rs.Fields(sField).Value : Exit Do
            rs.MoveNext()
        Loop
        rs.Close()
        ' Nothing when the scan reached EOF without a match, which makes the callers' Assert.Equal
        ' fail with a visible value.
        Return oValue
    End Function

    Private ReadOnly Property DbServer As SyvoRix.CodeSMART10.Globals.DbServer
        Get
            ' Read fresh on each access, so it gives the DbServer made by the latest Start rather
            ' than one kept from an earlier load.
            Return CType(GlobalField("g_oDbServer").GetValue(Nothing), SyvoRix.CodeSMART10.Globals.DbServer)
        End Get
    End Property

    <Fact>
    Public Sub XmlCommentsTemplatesManagerSavesTheTemplateChangedInItsWindow()
        Start("Sample.vb", S_VB)

        ' The template text is replaced and OK clicked inside the dialog. The assertion then reads
        ' the first template row, XMLCommentID 1, back from the team database to show that the
        ' change was saved.
        Dim aShown = Run("oCbrXMLComments", "m_ConfigureXmlCommentTemplates_Menu",
            Sub(f)
                CType(f.Controls.Find("txtTemplate", True)(0), TextBox).Text = "<summary>Namespace</summary>"
                CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
            End Sub)

        Assert.Equal({"XML Comment Templates"}, aShown)
        Assert.Equal("<summary>Namespace</summary>", Cell(DbServer.gDbTeam, "XMLComments", "XMLCommentID", 1, "Comment"))
    End Sub

    <Fact>
    Public Sub ManagersShowTheAutoTextManagerWithTheEntries()
        Start("Sample.vb", S_VB)
        Dim aEntries As New List(Of String)

        ' The Answer collects each entry as "alias:language" from the list's first two columns.
        ' The extra arguments {False, False} differ from the next test's {False, True}, which adds
        ' an entry from the selection.
        Dim aShown = Run("oCbrManagers", "AutoText",
            Sub(f) aEntries.AddRange(CType(f.Controls.Find("lvwItems", True)(0), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & ":" & i.SubItems(1).Text)),
            {False, False})

        Assert.Equal({"AutoText Manager - by CodeSMART"}, aShown)
        ' The "msg" alias for Visual C# must be present at start-up without any entry having been
        ' added first.
        Assert.Contains("msg:Visual C#", aEntries)
    End Sub

    <Fact>
    Public Sub ManagersMakeANewAutoTextEntryFromTheSelection()
        Start("Sample.vb", S_VB)
        m_oIde.Select(5, 9, 5, 14)

        Dim aShown = Run("oCbrManagers", "AutoText",
            Sub(f)
                CType(f.Controls.Find("txtAlias", True)(0), TextBox).Text = "swap"
                CType(f.Controls.Find("btnAdd", True)(0), Button).PerformClick()
            End Sub, {False, True})

        Assert.Equal({"AutoText Manager - by CodeSMART"}, aShown)
        ' The new MacroDefs row under the alias "swap" holds the selected text as its Code. The
        ' LangID asserted for this .vb file is 1.
        Assert.Equal("a = b", Cell(DbServer.gDbCode, "MacroDefs", "Alias", "swap", "Code"))
        Assert.Equal(1, CInt(Cell(DbServer.gDbCode, "MacroDefs", "Alias", "swap", "LangID")))
        ' Making the entry only reads the selection: the document text stays exactly S_VB.
        Assert.Equal(S_VB, m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CodeCommentingAnalyzerListsTheElementsOfTheDocument()
        ' A three-line XML document with two elements; the analyzer's rows come from these, one
        ' row per element.
        Start("Order.xml", "<order id=""7"">" & vbCrLf & "  <line sku=""A1""/>" & vbCrLf & "</order>" & vbCrLf)
        ' The start's analyzer (a WithEvents global: a property of the module).
        Dim oAnalyzer = CType(GlobalField("g_oDbServer").DeclaringType.GetProperty("g_oXMLAnalyzer").GetValue(Nothing), SyvoRix.CodeSMART10.XmlAnalyzer.XmlAnalyzer)

        ' The analyzer fills a tool window rather than a modal form, so Shown records nothing.
        Assert.Empty(Shown(Sub() oAnalyzer.HandleCommand("CodeCommentingAnalyzer")))

        ' Line, column, element path, attributes.
        Assert.Equal({"1:2:/order:id=7", "2:4:/order/line:sku=A1"}, Rows("Code Commenting Analyzer"))
    End Sub

    <Fact>
    Public Sub AdvancedCodeBuildersWriteTheCSharpEventDefinitionAndRefuseAVisualBasicFile()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(2, 1)

        ' On a .vb file the language guard's message box is the only window shown. Carriage
        ' returns are stripped so the comparison holds whichever line breaks the message uses.
        Assert.Equal({"CodeSMART: The requested operation can only be performed on a C# document." & vbLf & vbLf & "Please make sure that a C# document window is active and then try again."},
                     Run("oCbrAdvCodeBuilders", "ImplementCsEventDefCode").Select(Function(s) s.Replace(vbCr, "")).ToArray())
        Assert.Equal(S_VB, m_oIde.ActiveText)
        ' The add-in is disconnected before the second Start, which loads a new Connect over the
        ' C# file.
        Shutdown()

        Start("Order.cs", S_CS)
        m_oIde.MoveTo(6, 1)
        Run("oCbrAdvCodeBuilders", "ImplementCsEventDefCode",
            Sub(f)
                CType(f.Controls.Find("txtEventName", True)(0), TextBox).Text = "Shipped"
                CType(f.Controls.Find("cmdInsert", True)(0), Button).PerformClick()
            End Sub)

        ' Contains checks only the declaration line, including the space before
        ' "<System.EventArgs>", and leaves the rest of the inserted code unchecked.
        Assert.Contains("        public event EventHandler <System.EventArgs> Shipped", m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub OnlineDocumentationNamesTheTopicAskedOfTheHelpViewer()
        Start("Sample.vb", S_VB)
        Dim bHandled As Boolean

        ' Unlike the Run-based tests, this one goes through Connect.Exec, yet the only window is
        ' the help viewer message naming the topic, with no unregistered warning.
        Dim aShown = Shown(Sub() m_oConnect.Exec(S_PROGID & "OnlineDocumentation", EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault, Nothing, Nothing, bHandled))

        Assert.Equal({"CodeSMART Online Documentation: The help viewer isn't installed here. Topic asked: htm/IntroWhatIs.htm"}, aShown)
    End Sub

End Class
