Imports System.IO
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART10.AdvCodeBuilders
Imports SyvoRix.CodeSMART10.Globals
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 008 (SyvoRix.CodeSMART10.AdvCodeBuilders): each builder, started as the connector starts it, opens its
''' dialog over the class at the caret of the stand-in IDE; the test fills the dialog and clicks its Insert
''' button, and reads the code written into the document.
''' </summary>
Public Class SyvoRixCodeSMART10AdvCodeBuilderTests
    Implements IDisposable

    Private Const S_CS_CLASS As String =
        "namespace Shop" & vbCrLf &
        "{" & vbCrLf &
        "    public class Order" & vbCrLf &
        "    {" & vbCrLf &
        "        private int number;" & vbCrLf &
        vbCrLf &
        "    }" & vbCrLf &
        "}" & vbCrLf

    ''' <summary>A settings branch as the add-in hands it in (HKCU or HKLM), kept in memory.</summary>
    Private NotInheritable Class Settings
        Implements DraraRen.CAppSettings

        ''' <summary>
        ''' Settings entries keyed by Section &amp; "\" &amp; Key. A test fills them before
        ''' NewEngine to steer a builder; for example,
        ''' "CodeBuilders\ImplementInterface\PrependInterfaceName" set to False.
        ''' </summary>
        Public ReadOnly Values As New Dictionary(Of String, Object)

        ''' <summary>
        ''' These four properties only hold what the engine assigns; none of them takes part in
        ''' GetSetting or SaveSetting.
        ''' </summary>
        Public Property RootKey As DraraRen.ESettingsRoot Implements DraraRen._CAppSettings.RootKey
        Public Property MainBranch As String Implements DraraRen._CAppSettings.MainBranch
        Public Property CompanyName As String Implements DraraRen._CAppSettings.CompanyName
        Public Property AppName As String Implements DraraRen._CAppSettings.AppName

        Public ReadOnly Property LastApiError As Integer Implements DraraRen._CAppSettings.LastApiError
            Get
                ' No API call is ever made here, so there is never an error to report.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Nothing to prepare: the company and application names don't change where values are
        ''' kept, which is always Values.
        ''' </summary>
        Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements DraraRen._CAppSettings.Init
        End Sub

        ''' <summary>
        ''' Looks the joined key up in Values and returns the stored object. When the key is missing
        ''' it returns Default, or Nothing when the caller passes none. So an empty Settings makes
        ''' every builder run on its own defaults.
        ''' </summary>
        Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements DraraRen._CAppSettings.GetSetting
            Dim oValue As Object = Nothing
            ' For example, Section "AdvancedCodeBuilders\CustomFormatter\UserTypes" and Key
            ' "UserType1" give the key the formatter test stores "int" under.
            Return If(Values.TryGetValue(Section & "\" & Key, oValue), oValue, [Default])
        End Function

        Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements DraraRen._CAppSettings.SaveSetting
            ' Assigning through the indexer adds a new key or replaces the value of an existing
            ' one, so saving twice keeps only the last setting.
            Values(Section & "\" & Key) = Setting
        End Sub
    End Class

    ''' <summary>The IDE over one new source file, its caret at the line and column given.</summary>
    Private Shared Function OpenIde(ByVal sExtension As String, ByVal sText As String, ByVal iLine As Integer, ByVal iColumn As Integer) As StandInIde
        ' Called before every file is opened, so a test that runs alone still has the registration
        ' in place.
        ComStandIns.ComStandIns.Register()
        ' A GUID in the name keeps each test's file apart. The extension (.cs or .vb) decides the
        ' language the builders write.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "cs10acb_" & Guid.NewGuid().ToString("N") & sExtension)
        File.WriteAllText(sFile, sText)
        Dim oIde As StandInIde = StandInIde.Open(sFile)
        ' Lines and columns count from 1, as in the traces of S_CS_CLASS and S_VB_CLASS.
        oIde.MoveTo(iLine, iColumn)
        Return oIde
    End Function

    ''' <summary>The builders as the connector makes them, with the code databases made from their templates.</summary>
    Private Shared Function NewEngine(ByVal oIde As StandInIde, Optional ByVal oUserSettings As Settings = Nothing) As AdvCodeBuildersEngine
        ' The templates are looked for beside the assembly that holds Utils.
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        ' A new folder on each call, so every engine starts from databases no other test has
        ' written to.
        Dim sDatabases As String = Path.Combine(Path.GetTempPath(), "cs10acbdb_" & Guid.NewGuid().ToString("N"))
        ' Called once with False and once with True; the two files opened below, Personal.mdb and
        ' Team.mdb, must then be in sDatabases.
        Utils.CreateDatabaseFromDtd(False, sTemplates, sDatabases)
        Utils.CreateDatabaseFromDtd(True, sTemplates, sDatabases)
        ' One workspace opens both databases and is handed to Init as well, so the databases and
        ' the engine share it.
        Dim oWorkspace As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim oDbServer As New DbServer
        ' gDbCode gets Personal.mdb and gDbTeam gets Team.mdb; swapping them would hand each
        ' builder the other database.
        oDbServer.gDbCode = oWorkspace.OpenDatabase(Path.Combine(sDatabases, "Personal.mdb"))
        oDbServer.gDbTeam = oWorkspace.OpenDatabase(Path.Combine(sDatabases, "Team.mdb"))
        Dim oEngine As New AdvCodeBuildersEngine
        ' The second settings object is always a new, empty Settings. The first one is the test's
        ' own, or a new one when none is given, so a test steers the builders only through
        ' oUserSettings.
        oEngine.Init(oIde.Dte, Nothing, If(oUserSettings, New Settings), New Settings, oDbServer, oWorkspace, Nothing, 0)
        Return oEngine
    End Function

    ''' <summary>
    ''' Shared so that Dispose can stop the watch that WhenShown last started; at most one watch
    ''' runs at a time.
    ''' </summary>
    Private Shared s_oTimer As Timer

    ' The windows a test saw, message boxes first: disposed when it ends, as the builders leave them to the finalizer,
    ' where Mono's disposal of a window whose owner is gone fails.
    Private Shared ReadOnly s_aSeen As New List(Of Form)

    ''' <summary>
    ''' Message boxes are disposed before the other windows: OrderBy puts key 0 ahead of key 1 and
    ''' keeps the seen order within each group. ToList takes a copy, so disposing can't disturb the
    ''' enumeration.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The watch ends with the test, so it closes no window of the tests after it.
        If s_oTimer IsNot Nothing Then s_oTimer.Dispose()
        s_oTimer = Nothing
        For Each oForm As Form In s_aSeen.OrderBy(Function(f) If(f.GetType().Name.Contains("MessageBox"), 0, 1)).ToList()
            oForm.Dispose()
        Next
        ' Cleared so the next test's list holds only the windows it saw.
        s_aSeen.Clear()
    End Sub

    ''' <summary>
    ''' Acts on the first window of each name given once it shows (a dialog shown modally waits for it), and keeps the
    ''' captions of the message boxes that show meanwhile, closing them. The acts run from the window's message loop,
    ''' so that a dialog they open in turn is acted on too.
    ''' </summary>
    Private Shared Function WhenShown(ByVal sFormName As String, ByVal Act As Action(Of Form), Optional ByVal sOtherFormName As String = Nothing, Optional ByVal OtherAct As Action(Of Form) = Nothing) As List(Of String)
        ' Returned empty right away and filled by later ticks. A test reads it once the builder
        ' call has returned.
        Dim aMessages As New List(Of String)
        ' A watch left from an earlier call is stopped, so two timers never act on the same
        ' windows.
        If s_oTimer IsNot Nothing Then s_oTimer.Dispose()
        Dim oTimer As New Timer With {.Interval = 50}
        s_oTimer = oTimer
        ' Counts ticks; at 50 ms each, 200 ticks make the ten seconds after which everything still
        ' visible is closed.
        Dim iTicks As Integer = 0
        AddHandler oTimer.Tick,
            Sub()
                iTicks += 1
                ' A copy of OpenForms, because closing a form in the loop removes it from the live
                ' collection.
                For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Not oForm.Visible Then Continue For
                    ' Each visible window is recorded once, so Dispose can dispose it at the end
                    ' of the test.
                    If Not s_aSeen.Contains(oForm) Then s_aSeen.Add(oForm)
                    ' Past the limit every visible window is closed, expected ones too. Its Name
                    ' goes into aMessages, so a test that asserts on the messages fails instead of
                    ' waiting for ever.
                    If iTicks > 200 Then
                        ' Ten seconds on: a window that the test didn't expect is closed, so the test ends.
                        aMessages.Add("left open: " & oForm.Name)
                        oForm.Close()
                    ElseIf oForm.Name = sFormName AndAlso Act IsNot Nothing Then
                        ' Act is cleared before the call is posted, so it runs once even though
                        ' the dialog stays visible through later ticks.
                        Dim DoIt As Action(Of Form) = Act
                        Act = Nothing
                        ' Posted to the window's queue, so the tick returns first and the dialog's
                        ' own modal loop runs the act. A window the act opens then runs its own
                        ' loop, inside which later ticks still fire and reach OtherAct.
                        oForm.BeginInvoke(DoIt, oForm)
                    ElseIf oForm.Name = sOtherFormName AndAlso OtherAct IsNot Nothing Then
                        Dim DoIt As Action(Of Form) = OtherAct
                        OtherAct = Nothing
                        ' The same one-time handling for the second dialog, such as FAddFields,
                        ' which the first act opens by clicking cmdAdd.
                        oForm.BeginInvoke(DoIt, oForm)
                    ElseIf oForm.GetType().Name.Contains("MessageBox") Then
                        ' The caption, for example "CodeSMART", is kept, and closing the box lets
                        ' the builder's MessageBox call return.
                        aMessages.Add(oForm.Text)
                        oForm.Close()
                    End If
                Next
            End Sub
        ' The timer starts on the test's thread. Its ticks fire only while a message loop pumps
        ' there, that is, while a builder shows a dialog or message box.
        oTimer.Start()
        Return aMessages
    End Function

    Private Shared Function Control(Of T As System.Windows.Forms.Control)(ByVal oForm As Form, ByVal sName As String) As T
        ' Find searches nested containers too. Single throws when no control or more than one has
        ' the name, so a renamed control fails the test at once.
        Return CType(oForm.Controls.Find(sName, True).Single(), T)
    End Function

    <Fact>
    Public Sub CommonObjectOperationsWithNoClassAtTheCaretSayCannotInsertAndLeaveTheDocument()
        ' The caret before the namespace: no type to give the operations to.
        Dim oIde As StandInIde = OpenIde(".cs", "// Orders" & vbCrLf & S_CS_CLASS, 1, 1)
        Dim aMessages As List(Of String) = WhenShown("FCommonObjOps", Sub(f) Control(Of Button)(f, "cmdInsert").PerformClick())

        NewEngine(oIde).ImplementCommonObjectOps()

        Assert.Equal({"CodeSMART"}, aMessages)
        ' The text must be unchanged to the character, CRLF breaks included.
        Assert.Equal("// Orders" & vbCrLf & S_CS_CLASS, oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub MemberOverrideKeepsAGenericReturnTypeOfABaseInTheSourceWhole()
        Dim oIde As StandInIde = OpenIde(".cs", "using System.Collections.Generic;" & vbCrLf & "namespace Shop" & vbCrLf & "{" & vbCrLf &
            "    public class Store" & vbCrLf & "    {" & vbCrLf &
            "        public virtual Dictionary<string, int> Stock() { return null; }" & vbCrLf & "    }" & vbCrLf &
            "    public class Shop : Store" & vbCrLf & "    {" & vbCrLf & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf, 10, 1)
        Dim aMessages As List(Of String) = WhenShown("TypeMemberOverride",
            Sub(f)
                ' Every member offered is ticked, those of System.Object as well; the assertion
                ' looks only at Stock.
                For Each oItem As ListViewItem In Control(Of ListView)(f, "lst").Items
                    oItem.Checked = True
                Next
                Control(Of Button)(f, "btnInsert").PerformClick()
            End Sub)

        NewEngine(oIde).ImplementMemberOverride()

        Assert.Empty(aMessages)
        Assert.Contains("override Dictionary<string, int> Stock()", oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CommonObjectOperationsWriteEqualsOperatorsAndACloneIntoTheClass()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        Dim aMessages As List(Of String) = WhenShown("FCommonObjOps",
            Sub(f)
                ' Picking the shallow option leads to the MemberwiseClone body asserted below.
                Control(Of RadioButton)(f, "rdbShallow").PerformClick()
                Control(Of Button)(f, "cmdInsert").PerformClick()
            End Sub)

        NewEngine(oIde).ImplementCommonObjectOps()

        ' The code is written with the line breaks of the machine the add-in runs on.
        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        ' The class header gains the interface, so the builder edits the header as well as the
        ' body.
        Assert.Contains("    public class Order : ICloneable" & vbLf, sText)
        Assert.Contains("        public override bool Equals(object oObj)" & vbLf, sText)
        ' Equals compares field by field; Order has just the one field, number.
        Assert.Contains("                if (!this.number.Equals(other.number)) return false;" & vbLf, sText)
        Assert.Contains("        public static bool operator == (Order obj1, Order obj2)" & vbLf, sText)
        ' With one field, the hash code is that field's own.
        Assert.Contains("            return number.GetHashCode();" & vbLf, sText)
        Assert.Contains("        object ICloneable.Clone()" & vbLf & "        {" & vbLf & "            // Pass it on to System.Object's MemberwiseClone" & vbLf & "            return MemberwiseClone();", sText)
        ' All of it inside the class, before its closing brace.
        Assert.EndsWith("#endregion //(Common object operations)" & vbLf & vbLf & "    }" & vbLf & "}" & vbLf, sText)
    End Sub

    Private Const S_VB_CLASS As String =
        "Namespace Shop" & vbCrLf &
        "    Public Class Order" & vbCrLf &
        "        Private number As Integer" & vbCrLf &
        vbCrLf &
        "    End Class" & vbCrLf &
        "End Namespace" & vbCrLf

    <Fact>
    Public Sub ObjectConstructionWritesConstructorsFinalizeAndDisposeIntoAVisualBasicClass()
        Dim oIde As StandInIde = OpenIde(".vb", S_VB_CLASS, 4, 1)
        Dim aMessages As List(Of String) = WhenShown("ObjConstrDestr",
            Sub(f)
                ' Two constructors are asked for; the Split below counts them.
                Control(Of NumericUpDown)(f, "dmnNumber").Value = 2
                Control(Of Button)(f, "cmdInsert").PerformClick()
            End Sub)

        ' Each builder is its own entry point on the engine, which shows the dialog and then
        ' writes into the active document.
        NewEngine(oIde).ImplementObjectConstruction()

        ' The code is written with the line breaks of the machine the add-in runs on.
        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        ' The Implements line follows the class header directly, unindented.
        Assert.StartsWith("Namespace Shop" & vbLf & "    Public Class Order" & vbLf & "Implements System.IDisposable" & vbLf, sText)
        ' Split on the constructor's opening lines yields one more piece than there are matches:
        ' two constructors give three pieces, and 3 - 1 = 2.
        Assert.Equal(2, sText.Split({"        Public Sub New()" & vbLf & vbLf & "            MyBase.New()" & vbLf}, StringSplitOptions.None).Length - 1)
        Assert.Contains("        Protected Overrides Sub Finalize()" & vbLf, sText)
        ' Dispose calls SuppressFinalize, tying it to the Finalize asserted just above.
        Assert.Contains("        Public Sub Dispose() _" & vbLf & "        Implements IDisposable.Dispose" & vbLf & vbLf & "            System.GC.SuppressFinalize(Me)" & vbLf, sText)
        Assert.EndsWith("    #End Region '(Object construction/destruction)" & vbLf & vbLf & "    End Class" & vbLf & "End Namespace" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub ObjectSerializationWritesGetObjectDataAndTheDeserializationConstructorForEachField()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        ' The dialog's defaults are kept; only Insert is clicked.
        Dim aMessages As List(Of String) = WhenShown("FObjectSerialization", Sub(f) Control(Of Button)(f, "cmdInsert").PerformClick())

        NewEngine(oIde).ImplementObjectSerialization()

        ' The code is written with the line breaks of the machine the add-in runs on.
        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        ' The pattern accepts the attribute written either as [Serializable] or as
        ' [Serializable()], placed just above the header that gains ISerializable.
        Assert.Matches("\n    \[Serializable(\(\))?\]\n    public class Order : System.Runtime.Serialization.ISerializable\n", sText)
        ' Each field is saved under its own name in GetObjectData.
        Assert.Contains("            info.AddValue(""number"", number);" & vbLf, sText)
        Assert.Contains("        protected Order(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)" & vbLf, sText)
        ' The deserialization constructor reads each field back with a cast to its declared type.
        Assert.Contains("            number = (int) info.GetValue(""number"", typeof(int));" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub EventDefinitionWritesTheEventWithItsAccessorsAndItsNotifier()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        Dim aMessages As List(Of String) = WhenShown("EventDefinitionForm",
            Sub(f)
                ' The event's name sets the names of the delegate field, the event and its On
                ' method, as asserted below.
                Control(Of TextBox)(f, "txtEventName").Text = "Shipped"
                Control(Of Button)(f, "cmdInsert").PerformClick()
            End Sub)

        ' A C#-only entry point, run here on a .cs document.
        NewEngine(oIde).ImplementCSharpEventDefinition()

        ' The code is written with the line breaks of the machine the add-in runs on.
        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        ' These assertions match the generated text exactly, spaces included, so a change in
        ' spacing fails them.
        Assert.Contains("        private EventHandler <System.EventArgs> ShippedEventHandlerDelegate;" & vbLf, sText)
        Assert.Contains("        public event EventHandler <System.EventArgs> Shipped" & vbLf, sText)
        ' The add accessor combines the handler into the private delegate field.
        Assert.Contains("                ShippedEventHandlerDelegate = (EventHandler <System.EventArgs>) Delegate.Combine(ShippedEventHandlerDelegate, value); " & vbLf, sText)
        Assert.Contains("        protected virtual void OnShipped(System.EventArgs e)" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub CustomExceptionClassIsWrittenWithItsConstructors()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        ' FCustomException clicks btnInsert, not cmdInsert as most dialogs here.
        Dim aMessages As List(Of String) = WhenShown("FCustomException",
            Sub(f)
                Control(Of TextBox)(f, "txtClassName").Text = "OrderException"
                Control(Of Button)(f, "btnInsert").PerformClick()
            End Sub)

        NewEngine(oIde).InsertCustomExceptionClass()

        ' The code is written with the line breaks of the machine the add-in runs on.
        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        ' The new class is written nested inside Order, at the member indentation of eight spaces.
        Assert.Contains("        [Serializable]" & vbLf & "        public class OrderException : System.ApplicationException, System.Runtime.Serialization.ISerializable" & vbLf, sText)
        Assert.Contains("            public OrderException(string message) : base(message)" & vbLf, sText)
        ' Only the constructor forms checked here are asserted; others may be written too.
        Assert.Contains("            public OrderException(string message, System.Exception e) : base(message, e)" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub CustomFormatterClassFormatsTheTypesChosen()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        Dim aMessages As List(Of String) = WhenShown("FCustomFormatter",
            Sub(f)
                Control(Of TextBox)(f, "txtClassName").Text = "OrderFormatter"
                Dim lstAvailable As ListBox = Control(Of ListBox)(f, "lstAvailableTypes")
                ' If "decimal" isn't listed, FindStringExact returns -1, the selection is cleared,
                ' and the assertions below fail.
                lstAvailable.SelectedIndex = lstAvailable.FindStringExact("decimal")
                ' Add moves the selected type to the list of types the class formats.
                Control(Of Button)(f, "btnAdd").PerformClick()
                Control(Of Button)(f, "cmdInsert").PerformClick()
            End Sub)

        NewEngine(oIde).InsertCustomFormatterClass()

        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        Assert.Contains("        public class OrderFormatter : IFormatProvider, ICustomFormatter" & vbLf, sText)
        Assert.Contains("            public string Format(string formatString, object arg, IFormatProvider formatProvider)" & vbLf, sText)
        ' One test per chosen type, so the type added above appears and types not chosen don't.
        Assert.Contains("                if (arg.GetType() == typeof(decimal)) " & vbLf, sText)
        Assert.DoesNotContain("typeof(bool)", sText)
        Assert.Contains("        ///         TODO: Detail how this class formats the 'decimal' data type here" & vbLf & "        /// </remarks>" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub CustomFormatterListsOnceAUserTypeStoredUnderABuiltInName()
        ' "int", added as a user type in a Visual Basic document, is one of C#'s own types.
        Dim oSettings As New Settings
        ' A user type stored in the settings under a name C# already has. The list must still show
        ' that name only once.
        oSettings.Values("AdvancedCodeBuilders\CustomFormatter\UserTypes\UserType1") = "int"
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        Dim aListed As New List(Of String)
        Dim aMessages As List(Of String) = WhenShown("FCustomFormatter",
            Sub(f)
                ' Only the entries equal to "int" are kept, so a duplicate would show up as a
                ' second item.
                aListed.AddRange(Control(Of ListBox)(f, "lstAvailableTypes").Items.Cast(Of String)().Where(Function(s) s = "int"))
                ' Cancel ends the dialog without inserting, so the test checks only the list.
                Control(Of Button)(f, "cmdCancel").PerformClick()
            End Sub)

        NewEngine(oIde, oSettings).InsertCustomFormatterClass()

        Assert.Empty(aMessages)
        Assert.Equal({"int"}, aListed)
    End Sub

    <Fact>
    Public Sub ImplementInterfaceWritesTheMembersOfTheInterfaceChosen()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        Dim aMessages As List(Of String) = WhenShown("ImplementInterface",
            Sub(f)
                ' The interfaces of the project's references and of the core library, by name and namespace.
                Dim cmbInterfaces As ComboBox = Control(Of ComboBox)(f, "cmbInterfaces")
                ' Entries read "Name (Namespace)"; -1 for a missing entry would leave no interface
                ' chosen.
                cmbInterfaces.SelectedIndex = cmbInterfaces.FindStringExact("IDisposable (System)")
                Control(Of Button)(f, "cmdOK").PerformClick()
            End Sub)

        NewEngine(oIde).ImplementInterface()

        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        ' The header gains the interface by its full name.
        Assert.Contains("    public class Order : System.IDisposable" & vbLf, sText)
        Assert.Contains("        public void Dispose()" & vbLf & "        {" & vbLf & "            // TODO: Add IDisposable.Dispose implementation here" & vbLf & "        }" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub ImplementInterfaceWithoutTheInterfaceNamePrefixWritesTheMembers()
        Dim oSettings As New Settings
        ' With the prefix turned off, the method is named after the member alone: CompareTo, not
        ' IComparable_CompareTo as in the test below that keeps the default.
        oSettings.Values("CodeBuilders\ImplementInterface\PrependInterfaceName") = False
        Dim oIde As StandInIde = OpenIde(".vb", S_VB_CLASS, 4, 1)
        Dim aMessages As List(Of String) = WhenShown("ImplementInterface",
            Sub(f)
                Dim cmbInterfaces As ComboBox = Control(Of ComboBox)(f, "cmbInterfaces")
                cmbInterfaces.SelectedIndex = cmbInterfaces.FindStringExact("IComparable (System)")
                Control(Of Button)(f, "cmdOK").PerformClick()
            End Sub)

        NewEngine(oIde, oSettings).ImplementInterface()

        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        ' The Implements clause still names the interface in full, on a continuation line.
        Assert.Contains("Public Function CompareTo(ByVal obj As Object) As Integer _" & vbLf &
                        "        Implements System.IComparable.CompareTo" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub MemberOverrideWritesTheOverrideOfTheBaseMemberChosen()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        Dim aListed As New List(Of String)
        Dim aMessages As List(Of String) = WhenShown("TypeMemberOverride",
            Sub(f)
                ' The overridable members of the base types, System.Object's here; ticked, one is written.
                For Each oItem As ListViewItem In Control(Of ListView)(f, "lst").Items
                    aListed.Add(oItem.Text)
                    ' Only ToString is ticked, so only its override is written.
                    oItem.Checked = (oItem.Text = "ToString()")
                Next
                Control(Of Button)(f, "btnInsert").PerformClick()
            End Sub)

        NewEngine(oIde).ImplementMemberOverride()

        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        ' The order is the one the dialog lists them in, and the assertion depends on it.
        Assert.Equal({"Equals(System.Object)", "Finalize()", "GetHashCode()", "ToString()"}, aListed)
        Assert.Contains("        public override System.String ToString()" & vbLf & "        {" & vbLf &
                        "            System.String sValue;" & vbLf & vbLf &
                        "            //TODO: Add your implementation before or after the following base method call" & vbLf &
                        "            sValue = base.ToString();" & vbLf & vbLf &
                        "            return sValue;" & vbLf & "        }" & vbLf, sText)
        ' GetHashCode was offered but not ticked, so it mustn't appear anywhere in the text.
        Assert.DoesNotContain("GetHashCode", sText)
    End Sub

    <Fact>
    Public Sub MemberOverrideOffersOnlyTheOverridableMembersOfABaseInTheSource()
        Dim oIde As StandInIde = OpenIde(".cs", "namespace Shop" & vbCrLf & "{" & vbCrLf &
            "    public class Shape" & vbCrLf & "    {" & vbCrLf &
            "        public void Draw() { }" & vbCrLf &
            "        public virtual void Move() { }" & vbCrLf & "    }" & vbCrLf &
            "    public class Circle : Shape" & vbCrLf & "    {" & vbCrLf & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf, 10, 1)
        Dim aListed As New List(Of String)
        Dim aMessages As List(Of String) = WhenShown("TypeMemberOverride",
            Sub(f)
                ' A method that isn't virtual can't be overridden, so only Move is offered.
                For Each oItem As ListViewItem In Control(Of ListView)(f, "lst").Items
                    aListed.Add(oItem.Text)
                    ' Everything offered is ticked, so anything wrongly offered would also be
                    ' written and caught by the last assertion.
                    oItem.Checked = True
                Next
                Control(Of Button)(f, "btnInsert").PerformClick()
            End Sub)

        NewEngine(oIde).ImplementMemberOverride()

        Assert.Empty(aMessages)
        Assert.Equal({"Move()"}, aListed)
        Assert.DoesNotContain("override void Draw", oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub StronglyTypedCollectionOfTheClassIsWrittenWithItsIndexer()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        Dim sCollectionName As String = Nothing
        Dim aMessages As List(Of String) = WhenShown("StronglyTypedCollection",
            Sub(f)
                Control(Of TextBox)(f, "txtBaseName").Text = "Order"
                ' Read after the base name is typed; the dialog derives the collection's name from
                ' it, here "OrderCollection".
                sCollectionName = Control(Of TextBox)(f, "txtCollectionName").Text
                Control(Of Button)(f, "cmdInsert").PerformClick()
            End Sub)

        NewEngine(oIde).InsertCollectionClass()

        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        Assert.Equal("OrderCollection", sCollectionName)
        Assert.Contains("        public class OrderCollection : System.Collections.CollectionBase" & vbLf, sText)
        Assert.Contains("            public Order this[int iIndex]" & vbLf, sText)
        ' The indexer casts from the list of CollectionBase to the base type.
        Assert.Contains("                    return ((Order) List[iIndex]);" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub AddFieldsRefusesTheNameOfAFieldOfTheClassAndAddsANewOneToTheExceptionClass()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        Dim aRefused As New List(Of String)
        Dim aMessages As List(Of String) = WhenShown("FCustomException",
            Sub(f)
                Control(Of TextBox)(f, "txtClassName").Text = "OrderException"
                ' Checking the fields box enables cmdAdd.
                Control(Of CheckBox)(f, "chkFields").Checked = True
                ' This opens FAddFields modally; the click returns only once that window closes,
                ' and then Insert runs.
                Control(Of Button)(f, "cmdAdd").PerformClick()
                Control(Of Button)(f, "btnInsert").PerformClick()
            End Sub,
            "FAddFields",
            Sub(f)
                ' "number" is a field of the class already: the window says so and stays open.
                Control(Of TextBox)(f, "txtName").Text = "number"
                ' "number" is already a field of Order: a message box refuses it, the watch
                ' records and closes the box, and the window stays open.
                Control(Of Button)(f, "cmdOK").PerformClick()
                ' Records "True number": still visible, and the name is kept.
                aRefused.Add(f.Visible & " " & Control(Of TextBox)(f, "txtName").Text)
                Control(Of TextBox)(f, "txtName").Text = "code"
                Dim cmbDataType As ComboBox = Control(Of ComboBox)(f, "cmbDataType")
                ' IndexOf gives -1 if "int" isn't in the list, which leaves no type chosen.
                cmbDataType.SelectedIndex = cmbDataType.Items.IndexOf("int")
                ' Accepted this time, so FAddFields closes and the click on cmdAdd above returns.
                Control(Of Button)(f, "cmdOK").PerformClick()
            End Sub)

        NewEngine(oIde).InsertCustomExceptionClass()

        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        ' Exactly one refusal, recorded while the window was still open.
        Assert.Equal({"True number"}, aRefused)
        ' The message box that refused "number".
        Assert.Single(aMessages)
        ' The field "code" becomes a constructor parameter iCode that is stored in m_iCode.
        Assert.Contains("            public OrderException (string message, int iCode) : this(message)" & vbLf & "            {" & vbLf &
                        "                m_iCode = iCode;" & vbLf, sText)
        Assert.Contains("                m_iCode = (int) info.GetValue(""code"", typeof(int));" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub BuildersRefuseAnEnumAStructureAndAMethodBody()
        Const S_TYPES As String =
            "namespace Shop" & vbCrLf & "{" & vbCrLf &
            "    public enum Kind" & vbCrLf & "    {" & vbCrLf & "        Small," & vbCrLf & vbCrLf & "    }" & vbCrLf &
            "    public struct Point" & vbCrLf & "    {" & vbCrLf & "        public int X;" & vbCrLf & vbCrLf & "    }" & vbCrLf &
            "    public class Order" & vbCrLf & "    {" & vbCrLf & "        public void Ship()" & vbCrLf & "        {" & vbCrLf & vbCrLf & "        }" & vbCrLf & "    }" & vbCrLf &
            "}" & vbCrLf
        ' Each time the builder says it can't insert there, shows no dialog and leaves the document as it was.
        For Each oCase In {Tuple.Create(6, "FCommonObjOps"), Tuple.Create(11, "ObjConstrDestr"), Tuple.Create(17, "FCommonObjOps")}
            ' A new document for each case, so a case that writes can't change what the next one
            ' sees.
            Dim oIde As StandInIde = OpenIde(".cs", S_TYPES, oCase.Item1, 1)
            Dim bShown As Boolean = False
            ' bShown turns True only if the dialog appears, which none of the cases should allow.
            Dim aMessages As List(Of String) = WhenShown(oCase.Item2, Sub(f) bShown = True)
            If oCase.Item2 = "ObjConstrDestr" Then
                NewEngine(oIde).ImplementObjectConstruction()
            Else
                NewEngine(oIde).ImplementCommonObjectOps()
            End If
            ' The message names the case, such as (11, ObjConstrDestr), when it fails.
            Assert.False(bShown, oCase.ToString())
            ' Exactly one "CodeSMART" message per case, since each case has a new list.
            Assert.Equal({"CodeSMART"}, aMessages)
            Assert.Equal(S_TYPES, oIde.ActiveText)
        Next

    End Sub

    <Fact>
    Public Sub CustomAttributeRefusesANameWithASpaceAndKeepsItsDialogOpen()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        Dim aStates As New List(Of String)
        Dim aMessages As List(Of String) = WhenShown("FCustomAttribute",
            Sub(f)
                Control(Of TextBox)(f, "txtClassName").Text = "Audit Attribute"
                ' A name with a space is refused with a message box, and the dialog stays open.
                Control(Of Button)(f, "cmdInsert").PerformClick()
                ' Recorded right after the refusal, so "True" shows that the dialog stayed open.
                aStates.Add("open after the refusal: " & f.Visible)
                Control(Of TextBox)(f, "txtClassName").Text = "AuditAttribute"
                ' A valid name then inserts and closes the dialog.
                Control(Of Button)(f, "cmdInsert").PerformClick()
            End Sub)

        NewEngine(oIde).InsertCustomAttributeClass()

        Assert.Equal({"open after the refusal: True"}, aStates)
        ' The one message is the refusal; the successful insert shows none.
        Assert.Equal({"CodeSMART"}, aMessages)
        Assert.Contains("public class AuditAttribute : System.Attribute", oIde.ActiveText)
        ' The refused name must not have been written.
        Assert.DoesNotContain("Audit Attribute", oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CommonObjectOperationsOfAVisualBasicClassMarkItSerializableForDeepCloningWithoutRegionOrXmlComments()
        Dim oIde As StandInIde = OpenIde(".vb", S_VB_CLASS, 4, 1)
        Dim aMessages As List(Of String) = WhenShown("FCommonObjOps",
            Sub(f)
                ' Unchecking both boxes must leave out the region and the XML comments, as the
                ' last assertions check.
                Control(Of CheckBox)(f, "chkEncloseTheInsertedTextInARegion").Checked = False
                Control(Of CheckBox)(f, "chkGenerateComments").Checked = False
                Control(Of Button)(f, "cmdInsert").PerformClick()
            End Sub)

        NewEngine(oIde).ImplementCommonObjectOps()

        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        ' Deep cloning (the default) serializes the object, so the class gets the attribute it needs.
        Assert.Matches("^Namespace Shop\n    <Serializable\(\)>( _)?\n    Public Class Order\nImplements System.ICloneable\n", sText)
        ' The Equals and Clone assertions match the generated text exactly, including the
        ' lower-case "as".
        Assert.Contains("        Public Overloads Overrides Function Equals (ByVal oObj as Object) as Boolean" & vbLf, sText)
        Assert.Contains("                If Not (Me.number.Equals(Other.number)) Then Return False" & vbLf, sText)
        Assert.Contains("        Public Function Clone() as Object Implements ICloneable.Clone" & vbLf, sText)
        ' The deep clone serializes the object into a buffer, which is why the class must be
        ' marked Serializable.
        Assert.Contains("            Serializer.Serialize(Buffer, Me)" & vbLf, sText)
        Assert.DoesNotContain("#Region", sText)
        Assert.DoesNotContain("<summary>", sText)
        ' Nothing follows the end of the class, so the inserted code sits inside it.
        Assert.EndsWith("    End Class" & vbLf & "End Namespace" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub ImplementInterfaceInVisualBasicWritesEachMemberWithItsImplementsClause()
        ' The same interface as the C# test without the prefix, this time with the default
        ' settings.
        Dim oIde As StandInIde = OpenIde(".vb", S_VB_CLASS, 4, 1)
        Dim aMessages As List(Of String) = WhenShown("ImplementInterface",
            Sub(f)
                Dim cmbInterfaces As ComboBox = Control(Of ComboBox)(f, "cmbInterfaces")
                cmbInterfaces.SelectedIndex = cmbInterfaces.FindStringExact("IComparable (System)")
                Control(Of Button)(f, "cmdOK").PerformClick()
            End Sub)

        NewEngine(oIde).ImplementInterface()

        Dim sText As String = oIde.ActiveText.Replace(vbCr, "")
        Assert.Empty(aMessages)
        Assert.StartsWith("Namespace Shop" & vbLf & "    Public Class Order" & vbLf & "Implements System.IComparable" & vbLf, sText)
        ' With the default settings, the method name is prefixed with the interface's name and the
        ' body returns a local variable.
        Assert.Contains("Public Function IComparable_CompareTo(ByVal obj As Object) As Integer _" & vbLf &
                        "        Implements System.IComparable.CompareTo" & vbLf & "Dim retValue As Integer" & vbLf, sText)
        Assert.Contains("Return retValue" & vbLf & vbLf & "End Function", sText)
        ' The default encloses the code in a region, ending just before End Class.
        Assert.EndsWith("#End Region" & vbLf & vbLf & "    End Class" & vbLf & "End Namespace" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub StronglyTypedCollectionLeavesAReadOnlyDocumentAsItWas()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        ' The document is made read-only before the engine starts, so the dialog opens on it
        ' already read-only.
        oIde.Dte.ActiveDocument.ReadOnly = True
        Dim abInsertEnabled As New List(Of Boolean)
        Dim aMessages As List(Of String) = WhenShown("StronglyTypedCollection",
            Sub(f)
                Control(Of TextBox)(f, "txtBaseName").Text = "Order"
                ' Read after the base name is typed, which would otherwise be enough to enable
                ' Insert.
                abInsertEnabled.Add(Control(Of Button)(f, "cmdInsert").Enabled)
                ' Should Insert be enabled, it is clicked, so a write into the read-only document
                ' would show in the text compared below; otherwise the dialog is closed.
                If abInsertEnabled(0) Then Control(Of Button)(f, "cmdInsert").PerformClick() Else Control(Of Button)(f, "cmdClose").PerformClick()
            End Sub)

        NewEngine(oIde).InsertCollectionClass()

        Assert.Empty(aMessages)
        Assert.Equal({False}, abInsertEnabled)
        ' Compared without CRs, since only the content must stay as it was.
        Assert.Equal(S_CS_CLASS.Replace(vbCr, ""), oIde.ActiveText.Replace(vbCr, ""))
    End Sub

End Class
