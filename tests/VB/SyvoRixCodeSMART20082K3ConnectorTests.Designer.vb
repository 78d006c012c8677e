Imports System.ComponentModel.Design
Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ''' <summary>Send To Back of the Designer Explorer, on the node the user selected in its tree: the designer selects
    ''' that control and puts it behind the others.</summary>
    <Fact>
    Public Sub DesignerExplorersSendToBackSendsTheTreesSelectedControlBack()
        Dim oHost = StartOnForm()
        Exec("DesignerExplorer")
        Dim oTree = CType(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = "Designer Explorer").Form.Controls(0), TreeView)
        oTree.SelectedNode = oTree.Nodes.Find("btnOK", True).Single()

        Dim aShown = Exec("DesignerExplorer_SendToBack")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim oButton = CType(oHost.Container.Components("btnOK"), Control)
        Assert.Same(oButton, CType(oHost.GetService(GetType(ISelectionService)), ISelectionService).PrimarySelection)
        Assert.Equal(1, oButton.Parent.Controls.GetChildIndex(oButton))
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

End Class
