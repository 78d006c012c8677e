Imports System.IO
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 060 (SyvoRix.CodeSMART2008_2K3.CodeBuilders): each command hands the active document to the code builders
''' component of the VS 2003 edition (the COM class AxCsCodeBuildersNet2K3.CCodeBuildersNetClass), which the COM
''' stand-ins create; its window asks for the name and type. The builders' rules are tested with part 053.
''' </summary>
Public Class SyvoRixCodeSMART20082K3CodeBuildTests
    Implements IDisposable

    Private ReadOnly m_oDbServer As New DbServer
    Private ReadOnly m_oWorkspace As DAO.Workspace
    ''' <summary>Fills the modal window that a command opens with m_asValues and confirms it.</summary>
    Private ReadOnly m_tmrWindow As New Timer With {.Interval = 50}
    Private m_asValues() As String = {}

    ''' <summary>The personal and team databases, made from their templates as the add-in makes them.</summary>
    Public Sub New()
        ComStandIns.ComStandIns.Register()
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "cs2k3cb_" & Guid.NewGuid().ToString("N"))
        Utils.CreateDatabaseFromDtd(False, sTemplates, sFolder)
        Utils.CreateDatabaseFromDtd(True, sTemplates, sFolder)
        m_oWorkspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        m_oDbServer.gDbCode = m_oWorkspace.OpenDatabase(Path.Combine(sFolder, "Personal.mdb"))
        m_oDbServer.gDbTeam = m_oWorkspace.OpenDatabase(Path.Combine(sFolder, "Team.mdb"))
        AddHandler m_tmrWindow.Tick, Sub()
                                         Dim frm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                         If frm Is Nothing Then Return
                                         m_tmrWindow.Stop()
                                         Dim atxt() As TextBox = frm.Controls.OfType(Of TextBox)().ToArray()
                                         For i As Integer = 0 To m_asValues.Length - 1
                                             atxt(i).Text = m_asValues(i)
                                         Next
                                         CType(frm.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                     End Sub
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_tmrWindow.Dispose()
    End Sub

    <Fact>
    Public Sub AddPropertyWritesThePropertyIntoTheClassAtTheCaret()
        Const sSource As String = "Public Class Order" & vbCrLf & "    Private m_sName As String" & vbCrLf & "End Class" & vbCrLf
        Dim oIde As StandInIde = StandInIde.Open(Path.Combine(IdeFolder("Order.vb", sSource), "Order.vb"))
        oIde.MoveTo(2, 5)
        m_asValues = {"City", "String"}
        m_tmrWindow.Start()
        Dim oBuilders As New SyvoRix.CodeSMART2008_2K3.CodeBuilders.CodeBuilders(CType(oIde.Dte, EnvDTE.DTE), Nothing, Nothing, Nothing, m_oDbServer, m_oWorkspace)
        oBuilders.AddProperty()
        Assert.Equal(sSource.Replace("As String" & vbCrLf, "As String" & vbCrLf & vbCrLf & "    Public Property City As String" & vbCrLf), oIde.ActiveText)
    End Sub

End Class
