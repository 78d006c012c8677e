Imports VisualStudioStandIn
Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ''' <summary>
    ''' A right click on a cell of the Code Commenting Analyzer's pane asks for the result pane menu (the cell's column
    ''' kept for Group By This Field); the menu's Clear Results then reaches the analyzer and empties its pane.
    ''' </summary>
    <Fact>
    Public Sub CodeCommentingAnalyzerResultPaneMenuReachesTheAnalyzer()
        Start("Order.xml", "<order id=""7"">" & vbCrLf & "  <line sku=""A1""/>" & vbCrLf & "</order>" & vbCrLf)
        Exec("CodeCommentingAnalyzer")
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Code Commenting Analyzer")).Object, Control)
        Dim oList = CType(oPane.Controls.Find("lvwResults", True).Single(), ListView)
        Assert.Equal(2, oList.Items.Count)
        Dim oCell As Drawing.Rectangle = oList.Items(1).SubItems(2).Bounds
        oList.GetType().GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oList, {New MouseEventArgs(MouseButtons.Right, 1, oCell.X + 2, oCell.Y + 2, 0)})
        Assert.Equal("C2", SyvoRix.CodeSMART2008_2K3.Globals.ResultPanes.GroupByFieldTag)

        Exec("ResultPane_Clear")

        Assert.Equal(0, oList.Items.Count)
    End Sub

End Class
