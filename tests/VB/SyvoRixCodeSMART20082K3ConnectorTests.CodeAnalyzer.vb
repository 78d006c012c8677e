Imports VisualStudioStandIn
Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ''' <summary>
    ''' Browse In Code from the analyzer's result pane menu (the row right-clicked, then the command) puts the caret at
    ''' the row's line.
    ''' </summary>
    <Fact>
    Public Sub BrowseInCodeFromTheResultPaneMenuGoesToTheAnalyzerRow()
        Start("Shapes.vb", "Public Class Shapes" & vbCrLf &
                           "    Public Function Area(ByVal w As Integer) As Integer" & vbCrLf &
                           "        Return w * w" & vbCrLf &
                           "    End Function" & vbCrLf &
                           vbCrLf &
                           "    Private Function Unused() As Integer" & vbCrLf &
                           "        Return 2" & vbCrLf &
                           "    End Function" & vbCrLf &
                           "End Class" & vbCrLf)
        Exec("CodeAnalyzer")
        ' The analyzer's pane is picked as the last tool window made whose caption begins "Code
        ' Analyzer".
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Code Analyzer")).Object, Control)
        ' Single requires the pane to hold exactly one control, the result list, and fails the
        ' test otherwise.
        Dim oGrid = CType(oPane.Controls.Cast(Of Control)().Single(), ListView)
        ' The third column holds the member name, and exactly one row may be named Unused.
        Dim oRow As ListViewItem = oGrid.Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(2).Text = "Unused")
        oRow.Selected = True
        ' OnMouseUp is protected, so reflection raises a right-button release on the grid as a
        ' right-click would, with the row already selected.
        oGrid.GetType().GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oGrid, {New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0)})

        Exec("ResultPane_BrowseInCode")

        Assert.Equal(6, CType(m_oIde.Dte.ActiveDocument.Selection, EnvDTE.TextSelection).ActivePoint.Line)
    End Sub

End Class
