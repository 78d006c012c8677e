Imports System.IO
Imports SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 087 (SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders): the advanced code builders, started as the add-in's
''' command bar starts them (AdvCodeBuildersEngine), on a source file in the stand-in IDE. Each builder's window
''' is filled and confirmed as a user would; the test reads the code it wrote into the document.
''' </summary>
Public Class SyvoRixCodeSMART20082K5AdvCodeBuTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder because xUnit builds a new instance of the class for every
    ''' test. The databases, the source and project files all go in this folder. Its file name also
    ''' keys this test's settings branch, which Dispose removes.
    ''' </summary>
    Private ReadOnly m_sFolder As String = Path.Combine(Path.GetTempPath(), "cs2k5acb_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Created in the constructor, this workspace opens both databases. It is passed to the
    ''' engine's Init together with them.
    ''' </summary>
    Private ReadOnly m_oWorkspace As DAO.Workspace
    ''' <summary>
    ''' Holds the two databases opened in the constructor (gDbCode and gDbTeam) and goes to the
    ''' engine's Init.
    ''' </summary>
    Private ReadOnly m_oDbServer As New DbServer
    ''' <summary>
    ''' One settings object serves every RunBuilder call in a test. Choices saved by one run are
    ''' therefore read back as defaults by the next, as ChoicesMadeOnInsertAreTheNextRunsDefaults
    ''' checks.
    ''' </summary>
    Private ReadOnly m_oSettings As CyvaTor.CAppSettings
    ''' <summary>The texts of the message boxes shown (and closed) while a builder ran.</summary>
    Private ReadOnly m_asMessages As New List(Of String)

    ''' <summary>
    ''' Registration runs first, before any DAO object is made. The two databases are then built
    ''' from templates and opened, and a settings branch is keyed by the folder's name.
    ''' </summary>
    Public Sub New()
        ComStandIns.ComStandIns.Register()
        ' The templates are looked up in the folder of the assembly that holds Utils, not in the
        ' current directory.
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        ' CreateDatabaseFromDtd is called once with False and once with True. The two calls build
        ' into m_sFolder the two databases opened below.
        Utils.CreateDatabaseFromDtd(False, sTemplates, m_sFolder)
        Utils.CreateDatabaseFromDtd(True, sTemplates, m_sFolder)
        ' The workspace is opened as user "admin" with an empty password. Both databases below are
        ' opened through it, so they share it for the whole test.
        m_oWorkspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        ' gDbCode gets Personal.mdb and gDbTeam gets Team.mdb. The paths must match the files
        ' written by the two calls above.
        m_oDbServer.gDbCode = m_oWorkspace.OpenDatabase(Path.Combine(m_sFolder, "Personal.mdb"))
        m_oDbServer.gDbTeam = m_oWorkspace.OpenDatabase(Path.Combine(m_sFolder, "Team.mdb"))
        ' A settings branch of its own, so no choice saved by another run sets the windows' options.
        m_oSettings = New CyvaTor.CAppSettings
        ' The folder's unique name makes the branch name, so two tests never read each other's
        ' saved window choices.
        m_oSettings.Init("SyvoRix Tests", Path.GetFileName(m_sFolder))
    End Sub

    ''' <summary>
    ''' Removes the registry branch named by the same app name and folder name that were given to
    ''' Init.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The False argument makes the call quiet when no setting was ever saved and the key does
        ' not exist.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SyvoRix Tests\" & Path.GetFileName(m_sFolder), False)
    End Sub

    ''' <summary>
    ''' Opens the source in the IDE with the caret at the marker "|" (taken out), runs the builder's command with a
    ''' timer that fills its window (found by its type name) and confirms it, and gives back the document's text.
    ''' </summary>
    Private Function RunBuilder(ByVal sFileName As String, ByVal sSource As String, ByVal sWindow As String, _
                                ByVal oFill As Action(Of Form), ByVal oCommand As Action(Of AdvCodeBuildersEngine)) As String
        ' Wraps the single window and its fill in a one-entry dictionary keyed by the window's
        ' type name, then defers to the overload below.
        Return RunBuilder(sFileName, sSource, New Dictionary(Of String, Action(Of Form)) From {{sWindow, oFill}}, oCommand)
    End Function

    ''' <summary>As above, with a fill for each window (by its type name) that the builder opens.</summary>
    Private Function RunBuilder(ByVal sFileName As String, ByVal sSource As String, _
                                ByVal oFills As Dictionary(Of String, Action(Of Form)), ByVal oCommand As Action(Of AdvCodeBuildersEngine)) As String
        Dim sFile As String = Path.Combine(m_sFolder, sFileName)
        ' CRLF is first turned into LF so that one split on LF gives exactly one entry per source
        ' line. The index of an entry is then the zero-based line number.
        Dim asLines() As String = sSource.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
        ' Every source passed in must hold a marker, and the first line holding one is used. If
        ' there were none, FindIndex would give -1 and the next line would fail.
        Dim iLine As Integer = Array.FindIndex(asLines, Function(l) l.Contains("|"))
        ' IndexOf is zero-based, so 1 is added to get the editor's one-based column. A marker at
        ' index 29 puts the caret at column 30, just after the text before it.
        Dim iColumn As Integer = asLines(iLine).IndexOf("|"c) + 1
        ' Every "|" is removed, so a source must hold no other bar. The file keeps the source's
        ' own line endings.
        File.WriteAllText(sFile, sSource.Replace("|", ""))
        ' The file is the one source of a project of its language.
        Dim sProject As String = Path.Combine(m_sFolder, "Shop" & If(sFileName.EndsWith(".vb"), ".vbproj", ".csproj"))
        ' The project lists the single source file and nothing else.
        File.WriteAllText(sProject, "<Project Sdk=""Microsoft.NET.Sdk""><ItemGroup><Compile Include=""" & sFileName & """ /></ItemGroup></Project>")
        ' The project is opened first, then the document, so the document belongs to a loaded
        ' project. The caret is moved last, on the opened document.
        Dim oIde As StandInIde = StandInIde.Open(sProject)
        oIde.OpenDocument(sFile)
        ' MoveTo takes a one-based line, hence iLine + 1.
        oIde.MoveTo(iLine + 1, iColumn)
        ' A Windows Forms timer ticks on the UI thread. Its ticks are also handled inside the
        ' modal loops of the windows and message boxes the command opens, which is how the handler
        ' reaches windows while the command called below has not returned.
        Dim tmr As New Timer With {.Interval = 50}
        ' Each window type is filled only once, though the timer keeps ticking while the window
        ' stays open. HashSet.Add returns False for a name already present, so a second window of
        ' the same type in one run is left alone.
        Dim oFilled As New HashSet(Of String)
        ' Every form seen other than a message box is recorded in the order first seen, so that it
        ' can be disposed after the command.
        Dim oWindows As New List(Of Form)
        AddHandler tmr.Tick, Sub()
                                 ' A list is taken of OpenForms because closing a message box
                                 ' inside the loop changes that collection. Going through the live
                                 ' collection would fail on the change.
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     ' A message box is known by its type name. Its text is read
                                     ' from its private field "msgbox_text" by reflection, and it
                                     ' is then closed so that the builder's code goes on. Texts
                                     ' pile up in m_asMessages across runs until a test clears
                                     ' them.
                                     If frm.GetType().Name = "MessageBoxForm" Then
                                         m_asMessages.Add(CStr(frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)))
                                         frm.Close()
                                     ElseIf Not oWindows.Contains(frm) Then
                                         ' Contains keeps each window in the list once, though it
                                         ' is seen on many ticks.
                                         oWindows.Add(frm)
                                     End If
                                     ' The checks run in order: a fill exists for the type, the
                                     ' form is visible, and the type was not filled before. Add
                                     ' comes last, so a window not yet shown is not marked as
                                     ' filled and gets its fill on a later tick.
                                     If oFills.ContainsKey(frm.GetType().Name) AndAlso frm.Visible AndAlso oFilled.Add(frm.GetType().Name) Then
                                         ' Posted, so this tick ends and the timer goes on through the window's own modal loops.
                                         frm.BeginInvoke(oFills(frm.GetType().Name), frm)
                                     End If
                                 Next
                             End Sub
        ' The timer starts before the command, because the command's first window opens during the
        ' synchronous call below.
        tmr.Start()
        Try
            ' The same settings object is passed for both settings parameters, along with the
            ' test's databases and workspace. The command runs synchronously and returns only once
            ' its windows have been closed by the fills.
            Dim oEngine As New AdvCodeBuildersEngine
            oEngine.Init(CType(oIde.Dte, EnvDTE.DTE), Nothing, m_oSettings, m_oSettings, m_oDbServer, m_oWorkspace, Nothing, 0)
            oCommand(oEngine)
            ' Shutdown is reached only when the command returns normally. The Finally block still
            ' disposes the timer and windows if the command fails.
            oEngine.Shutdown()
        Finally
            ' The timer is disposed before the windows, so no tick touches a form while it is
            ' being disposed.
            tmr.Dispose()
            ' The builders leave their windows undisposed: the ones that a window opened go first.
            For Each frm As Form In Enumerable.Reverse(oWindows)
                frm.Dispose()
            Next
        End Try
        ' The text is read from the active document after every window has closed. If a builder
        ' changed nothing, it equals the written source.
        Return oIde.ActiveText
    End Function

    ''' <summary>The code lines of a text, trimmed, without blank and comment lines.</summary>
    Private Shared Function CodeLines(ByVal sText As String) As String()
        ' The text is split on both CRLF and LF, and lines are trimmed so that assertions ignore
        ' indentation. Lines starting with an apostrophe or with two slashes are dropped, which
        ' also drops ''' documentation lines; for that reason the formatter test searches the raw
        ' text instead. Region lines are kept.
        Return sText.Split({vbCrLf, vbLf}, StringSplitOptions.None).Select(Function(l) l.Trim()) _
            .Where(Function(l) l.Length > 0 AndAlso Not l.StartsWith("'") AndAlso Not l.StartsWith("//")).ToArray()
    End Function

    ''' <summary>
    ''' The search goes through nested containers (searchAllChildren True) and takes the first
    ''' match. A missing name fails on the index, and a control of another type fails on the cast.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal frm As Form, ByVal sName As String) As T
        Return CType(frm.Controls.Find(sName, True)(0), T)
    End Function

    <Fact>
    Public Sub ObjectConstructionWritesTheConstructorFinalizerAndDispose()
        ' The marker sits at the end of the field line, inside Customer. With the region turned
        ' off, Implements comes right after the class line, and the constructor, Finalize and
        ' Dispose come after the field.
        Dim sText As String = RunBuilder("Customer.vb", _
            "Public Class Customer" & vbCrLf & "    Private m_sName As String|" & vbCrLf & "End Class" & vbCrLf, _
            "ObjConstrDestr", _
            Sub(frm)
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementObjectConstruction())
        Assert.Equal({"Public Class Customer", "Implements System.IDisposable", "Private m_sName As String", _
                      "Public Sub New()", "MyBase.New()", "End Sub", _
                      "Protected Overrides Sub Finalize()", "End Sub", _
                      "Public Sub Dispose() _", "Implements IDisposable.Dispose", "System.GC.SuppressFinalize(Me)", "End Sub", _
                      "End Class"}, CodeLines(sText))
    End Sub

    <Fact>
    Public Sub ObjectConstructionOnADelegateOutsideEveryTypeSaysItCannotInsert()
        ' The marker ends the delegate's line, which lies outside every class.
        Dim sSource As String = "Public Delegate Sub Notify()|" & vbCrLf & vbCrLf & "Public Class Shop" & vbCrLf & "End Class" & vbCrLf
        Dim bShown As Boolean = False
        ' The fill closes the window if it ever opens, so a wrong result fails the assertion below
        ' instead of leaving the run waiting on a modal window.
        Dim sText As String = RunBuilder("Shop.vb", sSource, "ObjConstrDestr", _
                                         Sub(frm)
                                             bShown = True
                                             frm.Close()
                                         End Sub, _
                                         Sub(oEngine) oEngine.ImplementObjectConstruction())
        ' The delegate's parent is the file, no type: the spot is refused as one outside every type.
        Assert.False(bShown)
        ' The document is compared whole against the source without the marker, so not even a
        ' blank line may have been added.
        Assert.Equal(sSource.Replace("|", ""), sText)
        Assert.Equal({"Cannot insert the requested code here. Not a valid insertion location."}, m_asMessages)
    End Sub

    <Fact>
    Public Sub MemberOverrideKeepsAGenericReturnTypeOfABaseInTheSourceWhole()
        ' Store declares a virtual method returning Dictionary<string, int>. The caret is in Shop,
        ' which derives from Store, so Stock() is one of the members that can be overridden.
        Dim sSource As String = "using System.Collections.Generic;" & vbCrLf & "namespace Shop" & vbCrLf & "{" & vbCrLf & _
            "    public class Store" & vbCrLf & "    {" & vbCrLf & _
            "        public virtual Dictionary<string, int> Stock() { return null; }" & vbCrLf & "    }" & vbCrLf & _
            "    public class Shop : Store" & vbCrLf & "    {" & vbCrLf & "        private int count;|" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf
        Dim sText As String = RunBuilder("Shop.cs", sSource, "TypeMemberOverride", _
            Sub(frm)
                Dim tvw As TreeView = Find(Of TreeView)(frm, "tvw")
                ' Selecting the first node fills the member list. First, on the next line, fails
                ' if "Stock()" is not among the members listed for that node.
                tvw.SelectedNode = tvw.Nodes(0)
                Find(Of ListView)(frm, "lst").Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Stock()").Checked = True
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "btnInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementMemberOverride())
        Dim asLines() As String = CodeLines(sText)
        ' The return type must keep its comma and the space inside the angle brackets, both in the
        ' override's signature and in the local retVal.
        Assert.Contains("public override Dictionary<string, int> Stock()", asLines)
        Assert.Contains("Dictionary<string, int> retVal;", asLines)
    End Sub

    <Fact>
    Public Sub ImplementInterfaceInCSharpKeepsOverloadsPublicAndGivesADateTimeAValue()
        ' Converter has no base list, so the chosen interface is added to the class.
        Dim sText As String = RunBuilder("Shop.cs", _
            "namespace Shop" & vbCrLf & "{" & vbCrLf & "    public class Converter" & vbCrLf & "    {" & vbCrLf & "        private int count;|" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf, _
            "ImplementInterface", _
            Sub(frm)
                Dim cmb As ComboBox = Find(Of ComboBox)(frm, "cmbInterfaces")
                ' The combo lists interfaces as "Name (Namespace)". First fails if
                ' IFormatterConverter is not offered.
                cmb.SelectedItem = cmb.Items.Cast(Of Object)().First(Function(i) i.ToString() = "IFormatterConverter (System.Runtime.Serialization)")
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdOK").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementInterface())
        ' The two Convert overloads are public, as an implicit implementation must be; a DateTime result starts as now.
        Dim asLines() As String = CodeLines(sText)
        ' IFormatterConverter has two Convert overloads, one taking a Type and one a TypeCode.
        ' Both must be written as public methods.
        Assert.Equal(2, asLines.Count(Function(l) l.StartsWith("public ") AndAlso l.Contains(" object Convert(object value, ")))
        ' The result of ToDateTime is initialized with the current time.
        Assert.Contains("retValue = System.DateTime.Now;", asLines)
    End Sub

    <Fact>
    Public Sub ImplementInterfaceWithoutThePrefixNamesTheBaseInterfacesMembersPlainly()
        ' The setting is saved before the run, so the window reads it as its default. It goes into
        ' this test's own branch and leaves other tests with the prefix on, as in
        ' ImplementInterfaceWritesTheChosenInterfacesMembers, where CompareTo becomes
        ' IComparable_CompareTo.
        m_oSettings.SaveSetting("CodeBuilders\ImplementInterface", "PrependInterfaceName", 0)
        Dim sText As String = RunBuilder("Shop.vb", _
            "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf, _
            "ImplementInterface", _
            Sub(frm)
                Dim cmb As ComboBox = Find(Of ComboBox)(frm, "cmbInterfaces")
                cmb.SelectedItem = cmb.Items.Cast(Of Object)().First(Function(i) i.ToString() = "IList (System.Collections)")
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdOK").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementInterface())
        ' With the prefix off, the members of IList's base interfaces are named as in their interface, like IList's own.
        Dim asLines() As String = CodeLines(sText)
        ' Clear comes from IList itself, CopyTo from ICollection and GetEnumerator from
        ' IEnumerable. None of them carries an interface name before the member name.
        Assert.Contains("Public Sub Clear() _", asLines)
        Assert.Contains("Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) _", asLines)
        Assert.Contains("Public Function GetEnumerator() As System.Collections.IEnumerator _", asLines)
    End Sub

    <Fact>
    Public Sub StronglyTypedCollectionIsWrittenIntoTheClass()
        ' Only the item type is set; the collection's name, OrderCollection, is made from it.
        Dim sText As String = RunBuilder("Shop.vb", _
            "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf, _
            "StronglyTypedCollection", _
            Sub(frm)
                Find(Of TextBox)(frm, "txtBaseName").Text = "Order"
                Find(Of Button)(frm, "cmdInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.InsertCollectionClass())
        ' The collection of Order items (named from it) goes in at the end of the class at the caret.
        Dim asLines() As String = CodeLines(sText)
        ' The region line follows the field line because the region check box is left at its
        ' default here. The collection class starts right inside Shop.
        Assert.Equal({"Public Class Shop", "Private m_iCount As Integer", "#Region ""'OrderCollection' strongly typed collection class""", _
                      "Public Class OrderCollection", "Inherits System.Collections.CollectionBase"}, asLines.Take(5))
        Assert.Contains("Public Function Add(ByVal value As Order) As Integer", asLines)
        Assert.Contains("Default Public Property Item(ByVal index As Integer) As Order", asLines)
        Assert.Contains("Public Class OrderEnumerator", asLines)
        ' The last four lines close the enumerator, then the collection, then the region and
        ' finally Shop, so the enumerator is nested inside the collection.
        Assert.Equal({"End Class", "End Class", "#End Region '('OrderCollection' strongly typed collection class)", "End Class"}, asLines.Skip(asLines.Length - 4))
    End Sub

    <Fact>
    Public Sub MemberOverrideWritesTheChosenOverride()
        ' Each listed member is recorded as "node text:item text", which ties each member to the
        ' type it was listed under.
        Dim asShown As New List(Of String)
        Dim sText As String = RunBuilder("Shop.vb", _
            "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf, _
            "TypeMemberOverride", _
            Sub(frm)
                Dim tvw As TreeView = Find(Of TreeView)(frm, "tvw")
                tvw.SelectedNode = tvw.Nodes(0)
                Dim lst As ListView = Find(Of ListView)(frm, "lst")
                asShown.AddRange(lst.Items.Cast(Of ListViewItem)().Select(Function(i) tvw.Nodes(0).Text & ":" & i.Text))
                ' StartsWith matches the listed "ToString()". First fails if no such item exists.
                lst.Items.Cast(Of ListViewItem)().First(Function(i) i.Text.StartsWith("ToString")).Checked = True
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "btnInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementMemberOverride())
        ' A class without a base derives from Object, whose overridable members are listed; the checked one is
        ' overridden, calling the base.
        Assert.Equal({"Object:Equals(System.Object)", "Object:Finalize()", "Object:GetHashCode()", "Object:ToString()"}, asShown)
        ' The whole document is compared. Nothing beyond the override is added: no Implements line
        ' and no region.
        Assert.Equal({"Public Class Shop", "Private m_iCount As Integer", _
                      "Public Overrides Function ToString() As System.String", "Dim retVal As System.String", _
                      "retVal = MyBase.ToString()", "Return retVal", "End Function", "End Class"}, CodeLines(sText))
    End Sub

    <Fact>
    Public Sub CustomExceptionGetsTheAddedField()
        ' Two windows are filled. Clicking cmdAdd opens FAddFields modally while
        ' FCustomException's fill is still running. The timer's ticks inside that modal loop fill
        ' FAddFields, and after it closes, the outer fill goes on to Insert.
        Dim sText As String = RunBuilder("Shop.vb", _
            "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf, _
            New Dictionary(Of String, Action(Of Form)) From { _
                {"FCustomException", Sub(frm)
                                         Find(Of TextBox)(frm, "txtClassName").Text = "OrderException"
                                         Find(Of CheckBox)(frm, "chkFields").Checked = True
                                         Find(Of Button)(frm, "cmdAdd").PerformClick()
                                         Find(Of CheckBox)(frm, "chkSerialization").Checked = False
                                         Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                                         Find(Of Button)(frm, "btnInsert").PerformClick()
                                     End Sub}, _
                {"FAddFields", Sub(frm)
                                   Find(Of TextBox)(frm, "txtName").Text = "OrderId"
                                   ' The data type is chosen by its listed text, "Integer".
                                   Find(Of ComboBox)(frm, "cmbDataType").SelectedItem = "Integer"
                                   Find(Of Button)(frm, "cmdOK").PerformClick()
                               End Sub}}, _
            Sub(oEngine) oEngine.InsertCustomExceptionClass())
        ' The field gets the naming standard's class-level name (m_, the type's prefix), its constructor argument
        ' the argument standard's name, and a read-only property of its own name.
        Dim asLines() As String = CodeLines(sText)
        ' The field line keeps two spaces before the type, exactly as the builder writes it. The
        ' field name m_iOrderId joins the m_ prefix, the Integer prefix i and the name typed.
        Assert.Equal({"Public Class Shop", "Private m_iCount As Integer", "<Serializable()> _", "Public Class OrderException", _
                      "Inherits System.ApplicationException", "Private m_iOrderId As  Integer", "ReadOnly Property OrderId() As Integer", _
                      "Get", "Return m_iOrderId", "End Get", "End Property"}, asLines.Take(11))
        Assert.Contains("Public Sub New(ByVal Message as String, ByVal iOrderId As  Integer)", asLines)
        ' The assignment from the argument appears exactly twice in the class.
        Assert.Equal(2, asLines.Count(Function(l) l = "m_iOrderId = iOrderId"))
        ' The last two lines close the exception class and then Shop, so the exception class is
        ' nested in Shop.
        Assert.Equal({"End Class", "End Class"}, asLines.Skip(asLines.Length - 2))
    End Sub

    <Fact>
    Public Sub MistakesAreToldAndLeaveTheDocumentAsItWas()
        ' The caret outside every class: no window opens.
        Dim sSource As String = "Imports System" & vbCrLf & "|" & vbCrLf & "Public Class Shop" & vbCrLf & "End Class" & vbCrLf
        ' In the first of three cases, the marker stands alone on a line between Imports and the
        ' class.
        Dim bShown As Boolean = False
        ' The fill only records that the window opened. If it had opened, it would stay open, so
        ' the run relies on the window never appearing.
        Dim sText As String = RunBuilder("Shop.vb", sSource, "ObjConstrDestr", Sub(frm) bShown = True, _
                                         Sub(oEngine) oEngine.ImplementObjectConstruction())
        Assert.False(bShown)
        Assert.Equal(sSource.Replace("|", ""), sText)
        Assert.Equal({"Cannot insert the requested code here. Not a valid insertion location."}, m_asMessages)
        ' An attribute class without a name can't be inserted; with a space in its name it is refused and the window
        ' stays open until cancelled.
        m_asMessages.Clear()
        ' The marker is inside Shop, so the window opens for the remaining cases.
        sSource = "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf
        Dim abStates As New List(Of Boolean)
        ' An empty name disables Insert, which is recorded as False. The name "Audit Log" contains
        ' a space: the click shows "Invalid name.", the timer closes that message box inside its
        ' modal loop, and the window stays visible, which is recorded as True. Cancel then ends
        ' the run.
        sText = RunBuilder("Shop.vb", sSource, "FCustomAttribute", _
                           Sub(frm)
                               Find(Of TextBox)(frm, "txtClassName").Text = ""
                               abStates.Add(Find(Of Button)(frm, "cmdInsert").Enabled)
                               Find(Of TextBox)(frm, "txtClassName").Text = "Audit Log"
                               Find(Of Button)(frm, "cmdInsert").PerformClick()
                               abStates.Add(frm.Visible)
                               Find(Of Button)(frm, "cmdCancel").PerformClick()
                           End Sub, _
                           Sub(oEngine) oEngine.InsertCustomAttributeClass())
        Assert.Equal({False, True}, abStates)
        Assert.Equal(sSource.Replace("|", ""), sText)
        Assert.Equal({"Invalid name."}, m_asMessages)
        ' A collection named as its items can't be inserted.
        sText = RunBuilder("Shop.vb", sSource, "StronglyTypedCollection", _
                           Sub(frm)
                               Find(Of TextBox)(frm, "txtBaseName").Text = "Order"
                               Find(Of TextBox)(frm, "txtCollectionName").Text = " order "
                               ' bShown is reused here to hold whether Insert was enabled.
                               bShown = Find(Of Button)(frm, "cmdInsert").Enabled
                               Find(Of Button)(frm, "cmdClose").PerformClick()
                           End Sub, _
                           Sub(oEngine) oEngine.InsertCollectionClass())
        Assert.False(bShown)
        Assert.Equal(sSource.Replace("|", ""), sText)
    End Sub

    <Fact>
    Public Sub ObjectConstructionInCSharpUsesItsSyntax()
        ' The region check box is left at its default, and the C# region line carries the text
        ' "Object construction/destruction". The class line gains ": IDisposable".
        Dim sText As String = RunBuilder("Customer.cs", _
            "namespace Shop" & vbCrLf & "{" & vbCrLf & "    public class Customer" & vbCrLf & "    {" & vbCrLf & "        private string name;|" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf, _
            "ObjConstrDestr", _
            Sub(frm) Find(Of Button)(frm, "cmdInsert").PerformClick(), _
            Sub(oEngine) oEngine.ImplementObjectConstruction())
        ' The class implements IDisposable in its base list; the members go in a C# region, named after the class.
        Assert.Equal({"namespace Shop", "{", "public class Customer : IDisposable", "{", "private string name;", _
                      "#region Object construction/destruction", "public Customer() : base()", "{", "}", "~Customer()", "{", "}", _
                      "public void Dispose()", "{", "System.GC.SuppressFinalize(this);", "}", _
                      "#endregion //(Object construction/destruction)", "}", "}"}, CodeLines(sText))
    End Sub

    <Fact>
    Public Sub CommonObjectOperationsCompareHashAndCloneTheFields()
        ' Only the region is turned off; every other option is left at its default.
        Dim sText As String = RunBuilder("Shop.vb", _
            "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf, _
            "FCommonObjOps", _
            Sub(frm)
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementCommonObjectOps())
        ' By default Equals (with = and <>) compares each field, the hash is the fields', and the deep clone goes
        ' through serialization, which makes the class serializable.
        Dim asLines() As String = CodeLines(sText)
        ' The Serializable attribute goes above the class line, and Implements ICloneable goes
        ' right after it, ahead of the existing field.
        Assert.Equal({"<Serializable()> _", "Public Class Shop", "Implements System.ICloneable", "Private m_iCount As Integer", _
                      "Public Overloads Overrides Function Equals (ByVal objectToCompareWith as Object) as Boolean"}, asLines.Take(5))
        ' Equals casts its argument to the class's own type and then compares field by field,
        ' returning False at the first difference.
        Assert.Contains("Dim stronglytypedToCompareWith As Shop = DirectCast(objectToCompareWith, Shop)", asLines)
        Assert.Contains("If Not (Me.m_iCount.Equals(stronglytypedToCompareWith.m_iCount)) Then Return False", asLines)
        Assert.Contains("Public Shared Operator = (item1 As Shop, item2 As Shop) As Boolean", asLines)
        Assert.Contains("Public Shared Operator <> (item1 As Shop, item2 As Shop) As Boolean", asLines)
        ' With the single field m_iCount, the hash is just that field's hash.
        Assert.Contains("Return m_iCount.GetHashCode()", asLines)
        Assert.Contains("Public Function Clone() as Object Implements ICloneable.Clone", asLines)
        ' The last line is Shop's own End Class, so every member went inside the class.
        Assert.Equal("End Class", asLines.Last())
    End Sub

    <Fact>
    Public Sub ObjectSerializationWritesEachField()
        ' With one field, GetObjectData gets one AddValue call and the deserializing constructor
        ' gets one matching GetValue.
        Dim sText As String = RunBuilder("Shop.vb", _
            "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf, _
            "FObjectSerialization", _
            Sub(frm)
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementObjectSerialization())
        ' The name given to AddValue, "m_iCount", is the same name read back in the constructor,
        ' which converts the result to Integer with CType.
        Assert.Equal({"<Serializable()> _", "Public Class Shop", "Implements System.Runtime.Serialization.ISerializable", "Private m_iCount As Integer", _
                      "Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _", _
                      "ByVal context as System.Runtime.Serialization.StreamingContext) _", _
                      "Implements System.Runtime.Serialization.ISerializable.GetObjectData", _
                      "info.AddValue(""m_iCount"", m_iCount)", "End Sub", _
                      "Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _", _
                      "ByVal context as System.Runtime.Serialization.StreamingContext)", _
                      "m_iCount = CType(Info.GetValue(""m_iCount"", GetType(Integer)), Integer)", "End Sub", "End Class"}, CodeLines(sText))
    End Sub

    <Fact>
    Public Sub CustomAttributeClassIsWrittenIntoTheClass()
        ' The attribute class goes inside Shop, after the caret's line.
        Dim sText As String = RunBuilder("Shop.vb", _
            "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf, _
            "FCustomAttribute", _
            Sub(frm)
                Find(Of TextBox)(frm, "txtClassName").Text = "Audited"
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.InsertCustomAttributeClass())
        ' The default usage is All targets, with AllowMultiple and Inherited both True.
        Assert.Equal({"Public Class Shop", "Private m_iCount As Integer", _
                      "<AttributeUsage(AttributeTargets.All, AllowMultiple:=True, Inherited:=True)> _", "Public Class Audited", _
                      "Inherits System.Attribute", "Public Sub New()", "End Sub", "End Class", "End Class"}, CodeLines(sText))
    End Sub

    <Fact>
    Public Sub ImplementInterfaceWritesTheChosenInterfacesMembers()
        ' The interface is picked from the combo by its listed text.
        Dim sText As String = RunBuilder("Shop.vb", _
            "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf, _
            "ImplementInterface", _
            Sub(frm)
                Dim cmb As ComboBox = Find(Of ComboBox)(frm, "cmbInterfaces")
                ' First fails if "IComparable (System)" is not offered.
                cmb.SelectedItem = cmb.Items.Cast(Of Object)().First(Function(i) i.ToString() = "IComparable (System)")
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdOK").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementInterface())
        ' The interfaces offered are those of the project's references and the core library.
        Assert.Equal({"Public Class Shop", "Implements System.IComparable", "Private m_iCount As Integer", _
                      "Public Function IComparable_CompareTo(ByVal obj As Object) As Integer _", _
                      "Implements System.IComparable.CompareTo", "Dim retValue As Integer", "retValue = 0", "Return retValue", _
                      "End Function", "End Class"}, CodeLines(sText))
    End Sub

    <Fact>
    Public Sub CustomFormatterFormatsTheChosenTypes()
        ' The formatter class is named, and one type is moved from the available list to the
        ' chosen ones with btnAdd.
        Dim sText As String = RunBuilder("Shop.vb", _
            "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf, _
            "FCustomFormatter", _
            Sub(frm)
                Find(Of TextBox)(frm, "txtClassName").Text = "ShopFormatter"
                Dim lst As ListBox = Find(Of ListBox)(frm, "lstAvailableTypes")
                ' If "Integer" were not listed, IndexOf would give -1 and the selection would be
                ' cleared.
                lst.SelectedIndex = lst.Items.IndexOf("Integer")
                Find(Of Button)(frm, "btnAdd").PerformClick()
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.InsertCustomFormatterClass())
        Dim asLines() As String = CodeLines(sText)
        ' The first two lines are unchanged, so the formatter comes after the caret's line.
        Assert.Equal({"Public Class Shop", "Private m_iCount As Integer"}, asLines.Take(2))
        ' The formatter class is found by its first line wherever it starts, since generated lines
        ' may come before it.
        Assert.Equal({"Public Class ShopFormatter", "Implements IFormatProvider, ICustomFormatter"}, _
                     asLines.SkipWhile(Function(l) l <> "Public Class ShopFormatter").Take(2))
        ' Each chosen type gets its own type check, here only Integer.
        Assert.Contains("If (arg.GetType() is GetType(Integer)) Then", asLines)
        ' The last three lines close the formatter's last function, then the formatter, then Shop.
        Assert.Equal({"End Function", "End Class", "End Class"}, asLines.Skip(asLines.Length - 3))
        Assert.Contains("'''         TODO: Detail how this class formats the 'Integer' data type here", _
                        sText.Split({vbCrLf, vbLf}, StringSplitOptions.None).Select(Function(l) l.Trim()))
    End Sub

    <Fact>
    Public Sub EventDefinitionWritesTheEventAndItsRaiser()
        ' The event builder is run through its C# command, on a C# class.
        Dim sText As String = RunBuilder("Customer.cs", _
            "namespace Shop" & vbCrLf & "{" & vbCrLf & "    public class Customer" & vbCrLf & "    {" & vbCrLf & "        private string name;|" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf, _
            "EventDefinitionForm", _
            Sub(frm)
                Find(Of TextBox)(frm, "txtEventName").Text = "Renamed"
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementCSharpEventDefinition())
        ' Every name comes from the event name "Renamed": the delegate field
        ' RenamedEventHandlerDelegate and the raiser OnRenamed. The add and remove accessors go
        ' through Delegate.Combine and Delegate.Remove, and the raiser checks the field for null
        ' before calling it.
        Assert.Equal({"namespace Shop", "{", "public class Customer", "{", "private string name;", _
                      "private EventHandler <System.EventArgs> RenamedEventHandlerDelegate;", _
                      "public event EventHandler <System.EventArgs> Renamed", "{", "add", "{", _
                      "RenamedEventHandlerDelegate = (EventHandler <System.EventArgs>) Delegate.Combine(RenamedEventHandlerDelegate, value);", "}", _
                      "remove", "{", _
                      "RenamedEventHandlerDelegate = (EventHandler <System.EventArgs>) Delegate.Remove(RenamedEventHandlerDelegate, value);", "}", "}", _
                      "protected virtual void OnRenamed(System.EventArgs e)", "{", "if (RenamedEventHandlerDelegate != null)", "{", _
                      "RenamedEventHandlerDelegate(this, e);", "}", "}", "}", "}"}, CodeLines(sText))
    End Sub

    <Fact>
    Public Sub ChoicesMadeOnInsertAreTheNextRunsDefaults()
        ' The same source is used for both runs. RunBuilder rewrites the file each time, so the
        ' second run starts from this text, not from the first run's result.
        Dim sSource As String = "Public Class Customer" & vbCrLf & "    Private m_sName As String|" & vbCrLf & "End Class" & vbCrLf
        Dim sText As String = RunBuilder("Customer.vb", sSource, "ObjConstrDestr", _
            Sub(frm)
                ' A count of 2 gives two constructor blocks, as the expected lines show. With
                ' Finalize and Dispose turned off, no Implements line and neither of those members
                ' is written.
                Find(Of NumericUpDown)(frm, "dmnNumber").Value = 2
                Find(Of CheckBox)(frm, "ckbFinalize").Checked = False
                Find(Of CheckBox)(frm, "ckbDispose").Checked = False
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementObjectConstruction())
        Assert.Equal({"Public Class Customer", "Private m_sName As String", "Public Sub New()", "MyBase.New()", "End Sub", _
                      "Public Sub New()", "MyBase.New()", "End Sub", "End Class"}, CodeLines(sText))
        ' Cancel keeps the document and the saved choices as they were.
        Dim asShown As New List(Of String)
        sText = RunBuilder("Customer.vb", sSource, "ObjConstrDestr", _
            Sub(frm)
                ' The second run records what the window shows on opening, which is the choices
                ' saved by the first run's Insert.
                asShown.Add(CStr(Find(Of NumericUpDown)(frm, "dmnNumber").Value))
                asShown.AddRange({"ckbFinalize", "ckbDispose", "chkEncloseTheInsertedTextInARegion", "ckbBase"}.Select(Function(s) s & "=" & Find(Of CheckBox)(frm, s).Checked))
                Find(Of Button)(frm, "cmdCancel").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementObjectConstruction())
        ' ckbBase was never touched, so it shows True. The other four values are exactly those set
        ' in the first run.
        Assert.Equal({"2", "ckbFinalize=False", "ckbDispose=False", "chkEncloseTheInsertedTextInARegion=False", "ckbBase=True"}, asShown)
        Assert.Equal(sSource.Replace("|", ""), sText)
    End Sub

    <Fact>
    Public Sub StronglyTypedCollectionInCSharpOverADictionary()
        ' The same caret spot as in the C# construction test, this time with a dictionary base
        ' chosen.
        Dim sText As String = RunBuilder("Customer.cs", _
            "namespace Shop" & vbCrLf & "{" & vbCrLf & "    public class Customer" & vbCrLf & "    {" & vbCrLf & "        private string name;|" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf, _
            "StronglyTypedCollection", _
            Sub(frm)
                Find(Of TextBox)(frm, "txtBaseName").Text = "Order"
                ' Index 1 of the base-class combo is the dictionary base, as the expected class
                ' line shows.
                Find(Of ComboBox)(frm, "cmbBaseClass").SelectedIndex = 1
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.InsertCollectionClass())
        ' The items are kept by key; the loop variable is named by the naming standards (the Int32 prefix).
        Dim asLines() As String = CodeLines(sText)
        ' Skip(5) passes the five lines before the marker, from "namespace Shop" to the field, so
        ' the collection follows the field directly, without a region line.
        Assert.Equal({"public class OrderCollection : System.Collections.DictionaryBase", "{", "public OrderCollection()"}, _
                     asLines.Skip(5).Take(3))
        Assert.Contains("public Order this[object key]", asLines)
        Assert.Contains("return ((Order) base.Dictionary[key]);", asLines)
        ' The loop variable iCounter gets the Int32 prefix i.
        Assert.Contains("for (int iCounter = 0; iCounter < values.Length; iCounter++)", asLines)
        Assert.Contains("public class OrderEnumerator : System.Collections.IDictionaryEnumerator, System.Collections.IEnumerator", asLines)
        ' The text ends with four closing braces, so the collection, along with its enumerator,
        ' sits inside Customer and the namespace.
        Assert.Equal({"}", "}", "}", "}"}, asLines.Skip(asLines.Length - 4))
    End Sub

    <Fact>
    Public Sub CustomExceptionOutsideAClassRefusesAFieldAddedTwice()
        ' The caret in the namespace, outside every class: the exception class goes in there.
        Dim abStillOpen As New List(Of Boolean)
        ' The marker is on a blank line after Customer but before End Namespace.
        Dim sText As String = RunBuilder("Shop.vb", _
            "Namespace Shop" & vbCrLf & "    Public Class Customer" & vbCrLf & "    End Class" & vbCrLf & "|" & vbCrLf & "End Namespace" & vbCrLf, _
            New Dictionary(Of String, Action(Of Form)) From { _
                {"FCustomException", Sub(frm)
                                         Find(Of TextBox)(frm, "txtClassName").Text = "OrderException"
                                         Find(Of CheckBox)(frm, "chkFields").Checked = True
                                         ' A field added before, as the add button lists it.
                                         Find(Of ListBox)(frm, "lstFields").Items.Add("OrderId : Integer")
                                         ' The name typed in FAddFields matches the item already
                                         ' in the list, so OK is refused.
                                         Find(Of Button)(frm, "cmdAdd").PerformClick()
                                         Find(Of CheckBox)(frm, "chkSerialization").Checked = False
                                         Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                                         Find(Of Button)(frm, "btnInsert").PerformClick()
                                     End Sub}, _
                {"FAddFields", Sub(frm)
                                   Find(Of TextBox)(frm, "txtName").Text = "OrderId"
                                   Find(Of ComboBox)(frm, "cmbDataType").SelectedItem = "Integer"
                                   ' The refusal shows a message box that the timer closes inside
                                   ' its modal loop. Only after that does PerformClick return and
                                   ' the visibility get recorded.
                                   Find(Of Button)(frm, "cmdOK").PerformClick()
                                   abStillOpen.Add(frm.Visible)
                                   ' Cancel is clicked only if the window stayed open, so the run
                                   ' ends either way and the assertion reports the result.
                                   If frm.Visible Then Find(Of Button)(frm, "cmdCancel").PerformClick()
                               End Sub}}, _
            Sub(oEngine) oEngine.InsertCustomExceptionClass())
        ' The name already added is refused and the window stays open; the class gets the field once.
        Assert.Equal({True}, abStillOpen)
        ' The message text spans two lines joined by Environment.NewLine.
        Assert.Equal({"The current class already contains a definition for ""OrderId""." & Environment.NewLine & "You must use a different name."}, m_asMessages)
        Dim asLines() As String = CodeLines(sText)
        Assert.Contains("Public Class OrderException", asLines)
        ' The field is written once, for the single list item, even though the same name was
        ' offered a second time.
        Assert.Equal(1, asLines.Count(Function(l) l = "Private m_iOrderId As  Integer"))
    End Sub

End Class
