Imports System.IO
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.XmlComments
Imports StandInIde = VisualStudioStandIn.StandInIde
Imports Xunit

''' <summary>
''' Part 079 (SyvoRix.CodeSMART2008_2K5.XmlComments) on the stand-in IDE: Insert XML Comment runs as the connector's
''' command bar runs it, over the code databases made from their templates.
''' They run apart from the other classes' tests: message boxes are found among all the open forms.
''' </summary>
<Collection("SyvoRixCodeSMART20082K5XmlComments")>
Public Class SyvoRixCodeSMART20082K5XmlCommentsTests
    Implements IDisposable

    Private Const S_VB_CLASS As String =
        "Public Class Order" & vbCrLf &
        "    Public Function Total(ByVal count As Integer, ByVal price As Decimal) As Decimal" & vbCrLf &
        "        Return count * price" & vbCrLf &
        "    End Function" & vbCrLf &
        "End Class" & vbCrLf

    ''' <summary>A settings branch as the add-in hands it in (HKCU or HKLM), kept in memory.</summary>
    Private NotInheritable Class Settings
        Implements CyvaTor.CAppSettings

        Public ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Property RootKey As CyvaTor.ESettingsRoot Implements CyvaTor._CAppSettings.RootKey
        Public Property MainBranch As String Implements CyvaTor._CAppSettings.MainBranch
        Public Property CompanyName As String Implements CyvaTor._CAppSettings.CompanyName
        Public Property AppName As String Implements CyvaTor._CAppSettings.AppName

        Public ReadOnly Property LastApiError As Integer Implements CyvaTor._CAppSettings.LastApiError
            Get
                Return 0
            End Get
        End Property

        Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements CyvaTor._CAppSettings.Init
        End Sub

        Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements CyvaTor._CAppSettings.GetSetting
            Dim oValue As Object = Nothing
            Return If(Values.TryGetValue(Section & "\" & Key, oValue), oValue, [Default])
        End Function

        Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements CyvaTor._CAppSettings.SaveSetting
            Values(Section & "\" & Key) = Setting
        End Sub
    End Class

    Private Shared Function NewFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "cs2k5xml_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>The IDE over one new source file, its caret at the line and column given.</summary>
    Private Shared Function OpenIde(ByVal sFileName As String, ByVal sText As String, ByVal iLine As Integer, ByVal iColumn As Integer) As StandInIde
        ComStandIns.ComStandIns.Register()
        Dim sFile As String = Path.Combine(NewFolder(), sFileName)
        File.WriteAllText(sFile, sText)
        Dim oIde As StandInIde = StandInIde.Open(sFile)
        oIde.MoveTo(iLine, iColumn)
        Return oIde
    End Function

    ''' <summary>The code databases as the add-in opens them, made from their templates beside Globals.</summary>
    Private Shared Function NewDbServer() As DbServer
        Dim sDatabases As String = NewFolder()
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
    Private Shared Function NewCommands(ByVal oIde As StandInIde) As XMLCommentsCommands
        Dim oWindowHandler As New SyvoRix.CodeSMART2008_2K5.Utility.WindowHandler
        oWindowHandler.Init(oIde.Dte)
        Dim oCommands As New XMLCommentsCommands
        oCommands.Init(oIde.Dte, Nothing, New Settings, New Settings, NewDbServer(), oWindowHandler)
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
    Public Sub InsertXmlCommentWithNoMemberAtOrBelowTheCaretSaysSoAndLeavesTheDocument()
        Dim oIde As StandInIde = OpenIde("Order.vb", S_VB_CLASS & vbCrLf, 6, 1)
        Dim aMessages As List(Of String) = WhenShown("", Nothing)

        NewCommands(oIde).InsertXmlComment()

        Assert.Equal({"You cannot insert XML comments here."}, aMessages)
        Assert.Equal(S_VB_CLASS & vbCrLf, oIde.ActiveText)
    End Sub

    ''' <summary>
    ''' Build Web Comment Pages, confirmed in its dialog, writes the report of the solution's VB projects into the
    ''' folder chosen: the solution page, and per project its frames and a page for each type.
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
            "        Public Function Total(ByVal count As Integer) As Decimal" & vbCrLf &
            "            Return count" & vbCrLf &
            "        End Function" & vbCrLf &
            "    End Class" & vbCrLf &
            "End Namespace" & vbCrLf)
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(sSolution)
        oIde.OpenDocument(Path.Combine(sSolution, "Order.vb"))
        Dim sReport As String = Path.Combine(NewFolder(), "Report")
        Dim oSettings As New Settings
        oSettings.Values("XML Comments\LastOutputPath") = sReport
        Dim aMessages As List(Of String) = WhenShown("BuildWebComments", Sub(f) CType(f.Controls.Find("btnOK", True).Single(), Button).PerformClick())
        Dim oCommands As New XMLCommentsCommands
        oCommands.Init(oIde.Dte, Nothing, oSettings, New Settings, NewDbServer(), Nothing)

        ' The report's pages are written through the console, whose own writer is put back: it still writes.
        oCommands.CreateWebComments()
        Console.Out.Flush()

        Assert.Empty(aMessages)
        Dim sName As String = Path.GetFileName(sSolution)
        Assert.Contains("<A HREF=""Shop/Shop.HTM"" TARGET=""_top"">Shop</A>", File.ReadAllText(Path.Combine(sReport, "Solution_" & sName & ".HTM")))
        Dim sProject As String = Path.Combine(sReport, "Shop")
        Assert.Contains("<FRAME NAME=""BARFRAME"" SRC=""CWP0.HTM"">", File.ReadAllText(Path.Combine(sProject, "Shop.HTM")))
        Assert.Contains("An order of the shop.", File.ReadAllText(Path.Combine(sProject, "CWP3.HTM")))
    End Sub
End Class

<CollectionDefinition("SyvoRixCodeSMART20082K5XmlComments", DisableParallelization:=True)>
Public Class SyvoRixCodeSMART20082K5XmlCommentsCollection
End Class
