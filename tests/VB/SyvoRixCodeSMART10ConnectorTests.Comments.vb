Imports VisualStudioStandIn
Imports Xunit

Partial Public Class SyvoRixCodeSMART10ConnectorTests

    ''' <summary>
    ''' A right click on a cell of the Code Commenting Analyzer's pane asks for the result pane menu (the cell's column
    ''' kept for Group By This Field); the menu's Clear Results, dispatched to the result panes behind the evaluation
    ''' check, then reaches the analyzer and empties its pane.
    ''' </summary>
    <Fact>
    Public Sub CodeCommentingAnalyzerResultPaneMenuReachesTheAnalyzer()
        Start("Order.xml", "<order id=""7"">" & vbCrLf & "  <line sku=""A1""/>" & vbCrLf & "</order>" & vbCrLf)
        Dim oAnalyzer = CType(GlobalField("g_oDbServer").DeclaringType.GetProperty("g_oXMLAnalyzer").GetValue(Nothing), SyvoRix.CodeSMART10.XmlAnalyzer.XmlAnalyzer)
        Assert.Empty(Shown(Sub() oAnalyzer.HandleCommand("CodeCommentingAnalyzer")))
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Code Commenting Analyzer")).Object, Control)
        Dim oList = CType(oPane.Controls.Find("lvwResults", True).Single(), ListView)
        Dim oCell As Drawing.Rectangle = oList.Items(1).SubItems(2).Bounds
        oList.GetType().GetMethod("OnMouseUp", F_PRIVATE).Invoke(oList, {New MouseEventArgs(MouseButtons.Right, 1, oCell.X + 2, oCell.Y + 2, 0)})
        Assert.Equal("C2", SyvoRix.CodeSMART10.Globals.ResultPanes.GroupByFieldTag)

        Dim oAddin As Object = GetType(SyvoRix.CodeSMART10.Connector.Connect).GetField("_csAddin", F_PRIVATE).GetValue(m_oConnect)
        Dim oSystem As Object = oAddin.GetType().GetField("m_oMainCommandbar", F_PRIVATE).GetValue(oAddin)
        Assert.True(CBool(oSystem.GetType().GetMethod("HandleCommand_ResultPanes", F_PRIVATE).Invoke(oSystem, {"ResultPane_Clear"})))

        Assert.Equal(0, oList.Items.Count)
    End Sub

End Class
