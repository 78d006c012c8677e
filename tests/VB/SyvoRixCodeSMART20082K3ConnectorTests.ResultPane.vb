Imports System.IO
Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ''' <summary>
    ''' The result pane's grid commands from its menu (the pane right-clicked, then the command), on the code analyzer's
    ''' pane: Sort By the column picked (again for the other order), Show Fields without a column, Save File to the file
    ''' picked and, once the pane is cleared, Load File from it, whose rows browse to their code.
    ''' </summary>
    <Fact>
    Public Sub TheResultPaneMenuSortsHidesAColumnAndSavesAndLoadsTheRows()
        Start("Shapes.vb", "Public Class Shapes" & vbCrLf &
                           "    Private Function Zeta() As Integer" & vbCrLf &
                           "        Return 2" & vbCrLf &
                           "    End Function" & vbCrLf &
                           vbCrLf &
                           "    Private Function Unused() As Integer" & vbCrLf &
                           "        Return 3" & vbCrLf &
                           "    End Function" & vbCrLf &
                           "End Class" & vbCrLf)
        Exec("CodeAnalyzer")
        Dim oGrid = CType(CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Code Analyzer")).Object, Control).Controls(0), ListView)
        ' Calls the ListView's protected OnMouseUp by reflection with the right button at (2, 2),
        ' as a right click on the pane would; the ResultPane_ commands act on the pane
        ' right-clicked, so this runs before them.
        Dim RightClick = Sub() oGrid.GetType().GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oGrid, {New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0)})
        ' Reads the third column (index 2), the Name column of the saved header, in display order.
        Dim Names = Function() oGrid.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(2).Text).ToArray()
        ' Builds an answer for the Sort By dialog: the field is selected by its text in lstFields,
        ' then the form's AcceptButton is pressed.
        Dim Pick = Function(sField As String) New Action(Of Form)(Sub(f)
                                                                      CType(f.Controls.Find("lstFields", True).Single(), ListBox).SelectedItem = sField
                                                                      f.AcceptButton.PerformClick()
                                                                  End Sub)
        RightClick()

        ' Sorting twice on Name: the first sort puts Unused before Zeta, the second on the same
        ' field gives the other order; Sort By is the only modal window shown.
        Assert.Equal({"Sort By"}, Exec("ResultPane_SortBy", Pick("Name")))
        Assert.Equal({"Unused", "Zeta"}, Names())
        Exec("ResultPane_SortBy", Pick("Name"))
        Assert.Equal({"Zeta", "Unused"}, Names())

        Exec("ResultPane_ShowFields", Sub(f)
                                          ' Unchecking item 1 leaves the grid's column 1 at width
                                          ' 0 while column 2 keeps its width.
                                          CType(f.Controls.Find("lstFields", True).Single(), CheckedListBox).SetItemChecked(1, False)
                                          f.AcceptButton.PerformClick()
                                      End Sub)
        Assert.Equal(0, oGrid.Columns(1).Width)
        Assert.NotEqual(0, oGrid.Columns(2).Width)

        Dim sFile = Path.Combine(Path.GetDirectoryName(m_oIde.Dte.ActiveDocument.FullName), "Problems.txt")
        ' Serves both Save File and Load File: the path is typed into the file dialog's name box
        ' and the dialog accepted.
        Dim Answer = New Action(Of Form)(Sub(f)
                                             FileNameBox(f).Text = sFile
                                             f.AcceptButton.PerformClick()
                                         End Sub)
        Exec("ResultPane_SaveFile", Answer)
        ' Tab-separated: the header, then one line per row in the current order, Zeta first after
        ' the second sort. The hidden Kind column is still saved, and the empty Information gives
        ' each row a trailing tab.
        Assert.Equal({"Category" & vbTab & "Kind" & vbTab & "Name" & vbTab & "File" & vbTab & "Line" & vbTab & "Information",
                      "Dead Code" & vbTab & "7" & vbTab & "Zeta" & vbTab & "Shapes.vb" & vbTab & "2" & vbTab,
                      "Dead Code" & vbTab & "7" & vbTab & "Unused" & vbTab & "Shapes.vb" & vbTab & "6" & vbTab}, File.ReadAllLines(sFile))
        Exec("ResultPane_Clear")
        Assert.Empty(Names())
        Exec("ResultPane_LoadFile", Answer)
        Assert.Equal({"Zeta", "Unused"}, Names())

        ' Unused is the second row; Browse In Code moves the caret to its line, 6.
        oGrid.Items(1).Selected = True
        RightClick()
        Exec("ResultPane_BrowseInCode")
        Assert.Equal(6, CType(m_oIde.Dte.ActiveDocument.Selection, EnvDTE.TextSelection).ActivePoint.Line)
    End Sub

    ''' <summary>The find references pane's menu (the pane right-clicked), then Browse In Code to its selected row.</summary>
    <Fact>
    Public Sub TheFindReferencesPaneMenuBrowsesToTheSelectedRow()
        Start("Order.vb", "Public Class Order" & vbCrLf &
                          "    Public Total As Decimal" & vbCrLf &
                          "    Public Function Sum() As Decimal" & vbCrLf &
                          "        Return Total" & vbCrLf &
                          "    End Function" & vbCrLf &
                          "End Class" & vbCrLf)
        m_oIde.MoveTo(4, 17)
        Exec("FindReferences")
        Dim oGrid = CType(CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Find References")).Object, Control).Controls.Find("lvwResults", True).Single(), ListView)
        Assert.Equal({"2", "4"}, oGrid.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray())

        oGrid.Items(0).Selected = True
        oGrid.GetType().GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oGrid, {New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0)})
        Exec("ResultPane_BrowseInCode")

        Assert.Equal(2, CType(m_oIde.Dte.ActiveDocument.Selection, EnvDTE.TextSelection).ActivePoint.Line)
    End Sub

    ''' <summary>The box of a file dialog in which the user types the file's name: the combo box one can type in that holds it.</summary>
    Private Shared Function FileNameBox(ByVal oControl As Control) As ComboBox
        ' Depth-first: a visible combo box with the DropDown (editable) style is returned itself;
        ' otherwise each child is searched in Controls order and the first hit returned, or
        ' Nothing if there is none, in which case the caller's Text assignment throws.
        Dim oBox = TryCast(oControl, ComboBox)
        If oBox IsNot Nothing AndAlso oBox.DropDownStyle = ComboBoxStyle.DropDown AndAlso oBox.Visible Then Return oBox
        Return oControl.Controls.Cast(Of Control)().Select(AddressOf FileNameBox).FirstOrDefault(Function(c) c IsNot Nothing)
    End Function

End Class
