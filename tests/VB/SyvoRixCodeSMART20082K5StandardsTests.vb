Imports System.ComponentModel
Imports System.IO
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Standards
Imports Xunit

''' <summary>
''' Part 044 (SyvoRix.CodeSMART2008_2K5.Standards): the name builder that the bulk controls renamer asks for a
''' control's standard name, and the Naming Standards Manager, both over the naming standards component (the COM
''' class AxCsNamingStandardsNet2K5.CNameBuilderClass), which the COM stand-ins create.
''' </summary>
Public Class SyvoRixCodeSMART20082K5StandardsTests

    Private m_oWorkspace As DAO.Workspace
    Private m_oDbServer As DbServer

    ''' <summary>The personal and team databases, made from their templates as the add-in makes them.</summary>
    Public Sub New()
        ComStandIns.ComStandIns.Register()
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Dim sDest As String = Path.Combine(Path.GetTempPath(), "cs2k5std_" & Guid.NewGuid().ToString("N"))
        Utils.CreateDatabaseFromDtd(False, sTemplates, sDest)
        Utils.CreateDatabaseFromDtd(True, sTemplates, sDest)
        m_oWorkspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        m_oDbServer = New DbServer
        m_oDbServer.gDbCode = m_oWorkspace.OpenDatabase(Path.Combine(sDest, "Personal.mdb"))
        m_oDbServer.gDbTeam = m_oWorkspace.OpenDatabase(Path.Combine(sDest, "Team.mdb"))
    End Sub

    ''' <summary>The renamer's call: a name body made from the caption, the control's type name, the file type.</summary>
    Private Function StdControlName(ByVal sNameBody As String, ByVal oControl As Object) As String
        Dim oNameBuilder As New NameBuilder(Nothing, Nothing, Nothing, Nothing, m_oDbServer, m_oWorkspace)
        Return oNameBuilder.GetStdControlName(sNameBody, TypeDescriptor.GetClassName(oControl), CyvaTor.EFileType.EFile_Basic).Trim
    End Function

    <Fact>
    Public Sub ControlNameGetsThePrefixOfItsTypesStandard()
        Assert.Equal("btnSave_As", StdControlName("Save_As", New Button))
        Assert.Equal("txtName", StdControlName("name", New TextBox))
    End Sub

    <Fact>
    Public Sub ManagerWindowChangesAStandardOnOkOnly()
        Dim sStandards As String = Path.Combine(Path.GetDirectoryName(GetType(NamingStandardsStandIn.CNameBuilder).Assembly.Location), "standards.txt")
        Dim sSaved As String = File.ReadAllText(sStandards)
        Dim asShown As New List(Of String)
        Try
            ' A prefix typed and then cancelled changes nothing; the same prefix typed with blanks and confirmed
            ' is the button's standard for the name builders made afterwards.
            For Each bConfirm As Boolean In {False, True}
                Dim tmr As New Timer With {.Interval = 50}
                AddHandler tmr.Tick, Sub()
                                         Dim frm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = "Naming Standards Manager")
                                         If frm Is Nothing Then Return
                                         tmr.Stop()
                                         Dim grd As DataGridView = CType(frm.Controls.Find("grdPrefixes", True)(0), DataGridView)
                                         Dim row As DataGridViewRow = grd.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "System.Windows.Forms.Button")
                                         asShown.Add(CStr(row.Cells(1).Value))
                                         row.Cells(1).Value = " cmd "
                                         CType(frm.Controls.Find(If(bConfirm, "btnOK", "btnCancel"), True)(0), Button).PerformClick()
                                     End Sub
                tmr.Start()
                Dim oManager As New StandardsManager(Nothing, Nothing, Nothing, Nothing, m_oDbServer, m_oWorkspace)
                oManager.ShowManager()
                tmr.Dispose()
                Assert.Equal(If(bConfirm, "cmdOk", "btnOk"), StdControlName("Ok", New Button))
            Next
            Assert.Equal({"btn", "btn"}, asShown)
            Assert.Equal("lblTitle", StdControlName("Title", New Label))
        Finally
            File.WriteAllText(sStandards, sSaved)
        End Try
    End Sub

End Class
