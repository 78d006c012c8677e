Imports VisualStudioStandIn
Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ''' <summary>
    ''' The Code Commenting Analyzer on a VB file lists the elements of its ''' comment blocks at the document's lines
    ''' and columns. A right click on a cell of its pane asks for the result pane menu (the cell's column kept for
    ''' Group By This Field); the menu's Clear Results then reaches the analyzer and empties its pane.
    ''' </summary>
    <Fact>
    Public Sub CodeCommentingAnalyzerListsTheCommentBlocksOfAVbFileAndItsPaneMenuReachesIt()
        Start("Order.vb", "''' <summary>An order.</summary>" & vbCrLf &
                          "Public Class Order" & vbCrLf &
                          "    ''' <summary>Ships it.</summary>" & vbCrLf &
                          "    ''' <param name=""fast"">By air.</param>" & vbCrLf &
                          "    Public Sub Ship(ByVal fast As Boolean)" & vbCrLf &
                          "    End Sub" & vbCrLf &
                          "End Class" & vbCrLf)
        Exec("CodeCommentingAnalyzer")
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Code Commenting Analyzer")).Object, Control)
        Dim oList = CType(oPane.Controls.Find("lvwResults", True).Single(), ListView)
        Assert.Equal({"1|6|/summary|", "3|10|/summary|", "4|10|/param|name=fast"},
                     oList.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))).ToArray())
        Dim oCell As Drawing.Rectangle = oList.Items(1).SubItems(2).Bounds
        oList.GetType().GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oList, {New MouseEventArgs(MouseButtons.Right, 1, oCell.X + 2, oCell.Y + 2, 0)})
        Assert.Equal("C2", SyvoRix.CodeSMART2008_2K3.Globals.ResultPanes.GroupByFieldTag)

        Exec("ResultPane_Clear")

        Assert.Equal(0, oList.Items.Count)
    End Sub

    ''' <summary>
    ''' Insert XML Comment on a C# method with two parameters leaves the caret inside the comment that it wrote, in
    ''' its summary; with the summary typed there, XML Preview shows the whole comment: the summary and both parameters.
    ''' </summary>
    <Fact>
    Public Sub XmlPreviewAfterInsertXmlCommentShowsTheSummaryAndBothParameters()
        Start("Calc.cs", "class Calc" & vbCrLf & "{" & vbCrLf & "    int Add(int a, int b) { return a + b; }" & vbCrLf & "}" & vbCrLf)
        m_oIde.MoveTo(3, 1)
        Exec("InsertXMLComment")
        m_oIde.Type("Adds them.")

        Exec("XMLPreview")

        Dim oPane = CType(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = "XML Comments Preview").Object, Control)
        Assert.Equal("Adds them." & vbCrLf & "a: " & vbCrLf & "b: " & vbCrLf & "Returns: ", oPane.Controls("txtPreview").Text)
    End Sub

End Class
