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

    ''' <summary>The code databases as the add-in opens them, made from their templates beside Globals.</summary>
    Private Shared Function NewDbServer() As DbServer
        Dim sDatabases As String = IdeFolder()
        Directory.CreateDirectory(sDatabases)
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Utils.CreateDatabaseFromDtd(False, sTemplates, sDatabases)
        Utils.CreateDatabaseFromDtd(True, sTemplates, sDatabases)
        Dim oWorkspace As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim oDbServer As New DbServer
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
End Class

<CollectionDefinition("SyvoRixCodeSMART20082K3XmlComments", DisableParallelization:=True)>
Public Class SyvoRixCodeSMART20082K3XmlCommentsCollection
End Class
