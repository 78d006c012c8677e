Imports VisualStudioStandIn
Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K5ConnectorTests

    ''' <summary>
    ''' The Code Commenting Analyzer on a C# file reads each /// comment block on its own: a malformed block gives its
    ''' error at the document's line, the others are listed. A right click on a cell of its pane asks for the result
    ''' pane menu (the cell's column kept for Group By This Field); the menu's Clear Results then reaches the analyzer.
    ''' </summary>
    <Fact>
    Public Sub CodeCommentingAnalyzerReportsABrokenCSharpCommentAndItsPaneMenuReachesIt()
        Start("Order.cs", "namespace Shop" & vbCrLf &
                          "{" & vbCrLf &
                          "    /// <summary>Ships <b>it</summary>" & vbCrLf &
                          "    public class Order" & vbCrLf &
                          "    {" & vbCrLf &
                          "        /// <summary>Ships it.</summary>" & vbCrLf &
                          "        public void Ship() { }" & vbCrLf &
                          "    }" & vbCrLf &
                          "}" & vbCrLf)
        Exec("CodeCommentingAnalyzer")
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Code Commenting Analyzer")).Object, Control)
        Dim oList = CType(oPane.Controls.Find("lvwResults", True).Single(), ListView)
        Assert.Equal({"3|10|/summary", "3|25|/summary/b", "3|31|(error)", "6|14|/summary"},
                     oList.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Take(3).Select(Function(c) c.Text))).ToArray())
        Dim oCell As Drawing.Rectangle = oList.Items(3).SubItems(2).Bounds
        oList.GetType().GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oList, {New MouseEventArgs(MouseButtons.Right, 1, oCell.X + 2, oCell.Y + 2, 0)})
        Assert.Equal("C2", SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.GroupByFieldTag)

        Exec("ResultPane_Clear")

        Assert.Equal(0, oList.Items.Count)
    End Sub

End Class
