Imports System.IO
Imports System.Reflection
Imports SyvoRix.CodeSMART2008_2K3.ErrorHandling
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 078 (SyvoRix.CodeSMART2008_2K3.ErrorHandling): 'Try...Catch' blocks and line numbers of the VS 2003 edition, on
''' a source file in the stand-in IDE, with the team database made from its template. The commands that the licence
''' check guards are started behind it: the bulk processor's member scope, and the error handling component as
''' ErrorHandling creates and starts it.
''' </summary>
Public Class SyvoRixCodeSMART20082K3ErrorHandTests

    Private ReadOnly m_sFolder As String = Path.Combine(Path.GetTempPath(), "cs2k3eh_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_oDbServer As New DbServer
    Private ReadOnly m_oSettings As SolvaRen.CAppSettings
    Private m_oIde As StandInIde
    ''' <summary>The texts of the message boxes shown (and answered with their default button).</summary>
    Private ReadOnly m_asMessages As New List(Of String)

    Public Sub New()
        ComStandIns.ComStandIns.Register()
        ' A settings branch of its own: every insertion setting starts as its default.
        m_oSettings = New SolvaRen.CAppSettings
        m_oSettings.Init("SyvoRix Tests", Path.GetFileName(m_sFolder))
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Utils.CreateDatabaseFromDtd(False, sTemplates, m_sFolder)
        Utils.CreateDatabaseFromDtd(True, sTemplates, m_sFolder)
        Dim oWorkspace As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        m_oDbServer.gDbCode = oWorkspace.OpenDatabase(Path.Combine(m_sFolder, "Personal.mdb"))
        m_oDbServer.gDbTeam = oWorkspace.OpenDatabase(Path.Combine(m_sFolder, "Team.mdb"))
    End Sub

    Private ReadOnly Property Dte As EnvDTE.DTE
        Get
            Return CType(m_oIde.Dte, EnvDTE.DTE)
        End Get
    End Property

    ''' <summary>Opens the source in a project of its own, with the caret at "|" or the selection from "[" to "]".</summary>
    Private Sub Open(ByVal sFileName As String, ByVal sSource As String)
        Dim asLines() As String = sSource.Split({vbCrLf}, StringSplitOptions.None)
        Dim oAt = Function(c As Char) As Integer()
                      Dim iLine As Integer = Array.FindIndex(asLines, Function(l) l.Contains(c))
                      If iLine < 0 Then Return Nothing
                      Dim iColumn As Integer = asLines(iLine).IndexOf(c) + 1
                      asLines(iLine) = asLines(iLine).Remove(iColumn - 1, 1)
                      Return {iLine + 1, iColumn}
                  End Function
        Dim aiCaret() As Integer = oAt("|"c), aiFrom() As Integer = oAt("["c), aiTo() As Integer = oAt("]"c)
        Dim sFile As String = Path.Combine(m_sFolder, sFileName)
        File.WriteAllText(sFile, String.Join(vbCrLf, asLines))
        Dim sProject As String = Path.Combine(m_sFolder, "Shop" & If(sFileName.EndsWith(".vb"), ".vbproj", ".csproj"))
        File.WriteAllText(sProject, "<Project Sdk=""Microsoft.NET.Sdk""><ItemGroup><Compile Include=""" & sFileName & """ /></ItemGroup></Project>")
        m_oIde = StandInIde.Open(sProject)
        m_oIde.OpenDocument(sFile)
        If aiFrom IsNot Nothing Then
            m_oIde.Select(aiFrom(0), aiFrom(1), aiTo(0), aiTo(1))
        ElseIf aiCaret IsNot Nothing Then
            m_oIde.MoveTo(aiCaret(0), aiCaret(1))
        End If
    End Sub

    ''' <summary>The error handling component as ErrorHandling creates and starts it, behind the licence check.</summary>
    Private Sub WithComponent(ByVal oAction As Action(Of AxCsEHNet2K3.CEH))
        Dim oEH As New AxCsEHNet2K3.CEH
        oEH.Init(Dte, Nothing, m_oSettings, m_oSettings, m_oDbServer.gDbCode, m_oDbServer.gDbTeam)
        oAction(oEH)
        oEH.Shutdown()
    End Sub

    ''' <summary>Runs the action while a timer answers each message box with its default button.</summary>
    Private Sub Run(ByVal oAction As Action)
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     If frm.GetType().Name = "MessageBoxForm" AndAlso frm.Visible Then
                                         m_asMessages.Add(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                                         frm.Close()
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Try
            oAction()
        Finally
            tmr.Dispose()
        End Try
    End Sub

    ''' <summary>A scope of the bulk processor (0 the member), entered behind the licence check of its commands.</summary>
    Private Sub BulkInScope(ByVal sMethod As String)
        Dim oBulk As New BulkProcessor(Dte, Nothing, m_oSettings, m_oSettings, m_oDbServer)
        Run(Sub() GetType(BulkProcessor).GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oBulk, {CShort(0)}))
    End Sub

    Private Function Lines() As String()
        Return m_oIde.ActiveText.Split({vbCrLf, vbLf}, StringSplitOptions.None)
    End Function

    Private Const VB_ORDER As String = _
        "Public Class Shop" & vbCrLf & _
        "    Public Sub Order(ByVal iCount As Integer)" & vbCrLf & _
        "        Dim iTotal As Integer|" & vbCrLf & _
        "        iTotal = iCount * 2" & vbCrLf & _
        "    End Sub" & vbCrLf & _
        "End Class" & vbCrLf

    <Fact>
    Public Sub SelectionIsEnclosedInTheDefaultTryCatch()
        Open("Shop.vb", VB_ORDER.Replace("Integer|", "Integer").Replace("        iTotal = iCount * 2", "        [iTotal = iCount * 2]"))
        WithComponent(Sub(oEH) oEH.EncloseSelectionInTryCatchEx(False))
        Assert.Equal({"        Dim iTotal As Integer", "        Try", "            iTotal = iCount * 2", "        Catch ex As Exception", _
                      "            MsgBox(ex.Message)", "        End Try", "    End Sub"}, Lines().Skip(2).Take(7))
    End Sub

    <Fact>
    Public Sub MemberTryCatchBlockIsInsertedAndRemovedAgain()
        Open("Shop.vb", VB_ORDER)
        BulkInScope("InsertInScope")
        ' The language's default scheme of the team database, within its markers, around the member's body.
        Assert.Equal({"    Public Sub Order(ByVal iCount As Integer)", "        '<EhHeader>", "        Try'</EhHeader>", _
                      "            Dim iTotal As Integer", "            iTotal = iCount * 2", _
                      "        '<EhFooter>", "        Catch ex As Exception", "            MsgBox(ex.Message)", "        End Try'</EhFooter>", _
                      "    End Sub"}, Lines().Skip(1).Take(10))
        BulkInScope("RemoveFromScope")
        Assert.Equal(VB_ORDER.Replace("|", ""), m_oIde.ActiveText)
        Assert.Empty(m_asMessages)
    End Sub

    <Fact>
    Public Sub LineNumbersAreInsertedInTheMemberAndRemovedAgain()
        Open("Shop.vb", VB_ORDER)
        Dim oEH As New ErrorHandling(Dte, Nothing, m_oSettings, m_oSettings, m_oDbServer, Nothing)
        oEH.InsertLineNumbersUnattended()
        Assert.Equal({"10:        Dim iTotal As Integer", "20:        iTotal = iCount * 2", "    End Sub"}, Lines().Skip(2).Take(3))
        oEH.RemoveLineNumbersUnattended()
        Assert.Equal(VB_ORDER.Replace("|", ""), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub NoMemberNoSelectionOrCSharpCodeChangesNothing()
        ' No member at the caret: the bulk run has nothing to enclose.
        Dim sField As String = "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf
        Open("Shop.vb", sField)
        BulkInScope("InsertInScope")
        Assert.Equal(sField.Replace("|", ""), m_oIde.ActiveText)
        ' Enclosing needs lines selected.
        Open("Shop.vb", VB_ORDER)
        WithComponent(Sub(oEH) oEH.EncloseSelectionInTryCatchEx(False))
        Assert.Equal(VB_ORDER.Replace("|", ""), m_oIde.ActiveText)
        Assert.Equal("Select the code to enclose in 'Try...Catch' first.", m_oIde.StatusBar.Text)
        ' Line numbers are for Visual Basic only.
        Dim sSource As String = "public class Shop" & vbCrLf & "{" & vbCrLf & "    void Order() { Save();| }" & vbCrLf & "}" & vbCrLf
        Open("Shop.cs", sSource)
        Call New ErrorHandling(Dte, Nothing, m_oSettings, m_oSettings, m_oDbServer, Nothing).InsertLineNumbersUnattended()
        Assert.Equal(sSource.Replace("|", ""), m_oIde.ActiveText)
        Assert.Equal("Line numbers can be used only in Visual Basic code.", m_oIde.StatusBar.Text)
    End Sub
End Class
