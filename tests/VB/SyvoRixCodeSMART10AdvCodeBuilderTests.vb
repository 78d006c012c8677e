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

        Public ReadOnly Values As New Dictionary(Of String, Object)

        Public Property RootKey As DraraRen.ESettingsRoot Implements DraraRen._CAppSettings.RootKey
        Public Property MainBranch As String Implements DraraRen._CAppSettings.MainBranch
        Public Property CompanyName As String Implements DraraRen._CAppSettings.CompanyName
        Public Property AppName As String Implements DraraRen._CAppSettings.AppName

        Public ReadOnly Property LastApiError As Integer Implements DraraRen._CAppSettings.LastApiError
            Get
                Return 0
            End Get
        End Property

        Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements DraraRen._CAppSettings.Init
        End Sub

        Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements DraraRen._CAppSettings.GetSetting
            Dim oValue As Object = Nothing
            Return If(Values.TryGetValue(Section & "\" & Key, oValue), oValue, [Default])
        End Function

        Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements DraraRen._CAppSettings.SaveSetting
            Values(Section & "\" & Key) = Setting
        End Sub
    End Class

    ''' <summary>The IDE over one new source file, its caret at the line and column given.</summary>
    Private Shared Function OpenIde(ByVal sExtension As String, ByVal sText As String, ByVal iLine As Integer, ByVal iColumn As Integer) As StandInIde
        ComStandIns.ComStandIns.Register()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "cs10acb_" & Guid.NewGuid().ToString("N") & sExtension)
        File.WriteAllText(sFile, sText)
        Dim oIde As StandInIde = StandInIde.Open(sFile)
        oIde.MoveTo(iLine, iColumn)
        Return oIde
    End Function

    ''' <summary>The builders as the connector makes them, with the code databases made from their templates.</summary>
    Private Shared Function NewEngine(ByVal oIde As StandInIde) As AdvCodeBuildersEngine
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Dim sDatabases As String = Path.Combine(Path.GetTempPath(), "cs10acbdb_" & Guid.NewGuid().ToString("N"))
        Utils.CreateDatabaseFromDtd(False, sTemplates, sDatabases)
        Utils.CreateDatabaseFromDtd(True, sTemplates, sDatabases)
        Dim oWorkspace As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim oDbServer As New DbServer
        oDbServer.gDbCode = oWorkspace.OpenDatabase(Path.Combine(sDatabases, "Personal.mdb"))
        oDbServer.gDbTeam = oWorkspace.OpenDatabase(Path.Combine(sDatabases, "Team.mdb"))
        Dim oEngine As New AdvCodeBuildersEngine
        oEngine.Init(oIde.Dte, Nothing, New Settings, New Settings, oDbServer, oWorkspace, Nothing, 0)
        Return oEngine
    End Function

    Private Shared s_oTimer As Timer

    ''' <summary>The answering timer stops with its test: left running, it would close the message boxes of the tests after.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If s_oTimer IsNot Nothing Then s_oTimer.Dispose()
        s_oTimer = Nothing
    End Sub

    ''' <summary>
    ''' Acts on the first window of that name once it shows (a dialog shown modally waits for it), and keeps the
    ''' captions of the message boxes that show meanwhile, closing them.
    ''' </summary>
    Private Shared Function WhenShown(ByVal sFormName As String, ByVal Act As Action(Of Form)) As List(Of String)
        Dim aMessages As New List(Of String)
        If s_oTimer IsNot Nothing Then s_oTimer.Dispose()
        Dim oTimer As New Timer With {.Interval = 50}
        s_oTimer = oTimer
        AddHandler oTimer.Tick,
            Sub()
                For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Not oForm.Visible Then Continue For
                    If oForm.Name = sFormName AndAlso Act IsNot Nothing Then
                        Dim DoIt As Action(Of Form) = Act
                        Act = Nothing
                        DoIt(oForm)
                    ElseIf oForm.GetType().Name.Contains("MessageBox") Then
                        aMessages.Add(oForm.Text)
                        oForm.Close()
                    End If
                Next
            End Sub
        oTimer.Start()
        Return aMessages
    End Function

    Private Shared Function Control(Of T As System.Windows.Forms.Control)(ByVal oForm As Form, ByVal sName As String) As T
        Return CType(oForm.Controls.Find(sName, True).Single(), T)
    End Function

    <Fact>
    Public Sub CommonObjectOperationsWithNoClassAtTheCaretSayCannotInsertAndLeaveTheDocument()
        ' The caret before the namespace: no type to give the operations to.
        Dim oIde As StandInIde = OpenIde(".cs", "// Orders" & vbCrLf & S_CS_CLASS, 1, 1)
        Dim aMessages As List(Of String) = WhenShown("FCommonObjOps", Sub(f) Control(Of Button)(f, "cmdInsert").PerformClick())

        NewEngine(oIde).ImplementCommonObjectOps()

        Assert.Equal({"CodeSMART"}, aMessages)
        Assert.Equal("// Orders" & vbCrLf & S_CS_CLASS, oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CommonObjectOperationsWriteEqualsOperatorsAndACloneIntoTheClass()
        Dim oIde As StandInIde = OpenIde(".cs", S_CS_CLASS, 6, 1)
        Dim aMessages As List(Of String) = WhenShown("FCommonObjOps",
            Sub(f)
                Control(Of RadioButton)(f, "rdbShallow").PerformClick()
                Control(Of Button)(f, "cmdInsert").PerformClick()
            End Sub)

        NewEngine(oIde).ImplementCommonObjectOps()

        Dim sText As String = oIde.ActiveText
        Assert.Empty(aMessages)
        Assert.Contains("    public class Order : ICloneable" & vbCrLf, sText)
        Assert.Contains("        public override bool Equals(object obj)" & vbCrLf, sText)
        Assert.Contains("                if (!this.number.Equals(other.number)) return false;" & vbCrLf, sText)
        Assert.Contains("        public static bool operator == (Order obj1, Order obj2)" & vbCrLf, sText)
        Assert.Contains("            return number.GetHashCode();" & vbCrLf, sText)
        Assert.Contains("        object ICloneable.Clone()" & vbCrLf & "        {" & vbCrLf & "            // Pass it on to System.Object's MemberwiseClone" & vbCrLf & "            return MemberwiseClone();", sText)
        ' All of it inside the class, before its closing brace.
        Assert.EndsWith("#endregion //(Common object operations)" & vbCrLf & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf, sText)
    End Sub

End Class
