Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K3.FindRefs
Imports Xunit
Imports StandInIde = VisualStudioStandIn.StandInIde

''' <summary>
''' Part 061 (SyvoRix.CodeSMART2008_2K3.FindRefs): find references of CodeSMART 2008 for VS 2003 as its command drives
''' it, through the browser component (GarveRix.CBrowserClass) that the COM stand-ins create, on the stand-in IDE over
''' two VB source files.
''' </summary>
Public Class SyvoRixCodeSMART20082K3FindRefsTests
    Implements IDisposable

    Private Const ORDER As String = "Public Class Order" & vbCrLf & "    Public Total As Decimal" & vbCrLf & "End Class" & vbCrLf
    Private Const INVOICE As String = "Public Class Invoice" & vbCrLf & "    Public Function Sum(ByVal oOrder As Order) As Decimal" & vbCrLf & "        Return oOrder.Total" & vbCrLf & "    End Function" & vbCrLf & "End Class" & vbCrLf

    Private ReadOnly m_sFolder As String = IdeFolder("Order.vb", ORDER, "Invoice.vb", INVOICE)
    Private ReadOnly m_oIde As StandInIde
    Private ReadOnly m_oXRefs As CrossReferences
    Private ReadOnly m_oCloser As New Timer With {.Interval = 50}

    ''' <summary>An error that the part reports in a message box fails the test instead of waiting (the box is modal; a pane isn't).</summary>
    Public Sub New()
        AddHandler m_oCloser.Tick, Sub()
                                       For Each oForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal).ToList()
                                           oForm.Close()
                                       Next
                                   End Sub
        m_oCloser.Start()
        ComStandIns.ComStandIns.Register()
        m_oIde = StandInIde.Open(m_sFolder)
        Dim oAddIn As EnvDTE.AddIn = m_oIde.AddAddIn("AxtCs2008_2K3.Connect", Nothing)
        SyvoRix.CodeSMART2008_2K3.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Init(m_oIde.Dte, oAddIn, New SolvaRen.CAppSettings())
        m_oXRefs = New CrossReferences(CType(m_oIde.Dte, EnvDTE.DTE), oAddIn, Nothing, Nothing, Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oCloser.Stop()
        m_oCloser.Dispose()
        m_oXRefs.Shutdown()
        Directory.Delete(m_sFolder, True)
    End Sub

    <Fact>
    Public Sub FindReferencesListsTheNameInBothFiles()
        m_oIde.OpenDocument(Path.Combine(m_sFolder, "Invoice.vb"))
        m_oIde.MoveTo(3, 25)
        m_oXRefs.ShowResults(True)

        Assert.True(m_oXRefs.HandleCommand("FindReferences"))

        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Find References")).Object, Control)
        Dim oList = CType(oPane.Controls.Find("lvwResults", True).Single(), ListView)
        Assert.Equal({"Invoice.vb:3:Return oOrder.Total", "Order.vb:2:Public Total As Decimal"}, oList.Items.Cast(Of ListViewItem)().Select(Function(i) Path.GetFileName(i.SubItems(0).Text) & ":" & i.SubItems(1).Text & ":" & i.SubItems(3).Text).ToArray())
    End Sub

End Class
