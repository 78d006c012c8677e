Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.IO
Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K5ConnectorTests

    Private Const S_FORM1_DESIGNER As String = "Partial Class Form1" & vbCrLf & _
        "    Inherits System.Windows.Forms.Form" & vbCrLf & _
        "    Private Sub InitializeComponent()" & vbCrLf & _
        "        Me.Label1 = New System.Windows.Forms.Label()" & vbCrLf & _
        "        Me.btnOk = New System.Windows.Forms.Button()" & vbCrLf & _
        "        Me.Label1.Text = ""Name""" & vbCrLf & _
        "        Me.btnOk.Location = New System.Drawing.Point(12, 40)" & vbCrLf & _
        "        Me.btnOk.Text = ""OK""" & vbCrLf & _
        "        Me.Controls.Add(Me.Label1)" & vbCrLf & _
        "        Me.Controls.Add(Me.btnOk)" & vbCrLf & _
        "    End Sub" & vbCrLf & _
        "    Friend WithEvents Label1 As System.Windows.Forms.Label" & vbCrLf & _
        "    Friend WithEvents btnOk As System.Windows.Forms.Button" & vbCrLf & _
        "End Class" & vbCrLf

    ''' <summary>Send To Back of the Designer Explorer, on the node the user selected in its tree: the designer selects
    ''' that control and puts it behind the others.</summary>
    <Fact>
    Public Sub DesignerExplorersSendToBackSendsTheTreesSelectedControlBack()
        Start("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        File.WriteAllText(Path.ChangeExtension(m_oIde.Dte.ActiveDocument.FullName, ".Designer.vb"), S_FORM1_DESIGNER)
        Dim oHost = CType(m_oIde.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)
        Exec("DesignerExplorer")
        Dim oTree = CType(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = "Designer Explorer").Form.Controls(0), TreeView)
        oTree.SelectedNode = oTree.Nodes.Find("Label1", True).Single()

        Dim aShown = Exec("DesignerExplorer_SendToBack")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim oLabel = CType(oHost.Container.Components("Label1"), Control)
        Assert.Same(oLabel, CType(oHost.GetService(GetType(ISelectionService)), ISelectionService).PrimarySelection)
        Assert.Equal(1, oLabel.Parent.Controls.GetChildIndex(oLabel))
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

    ''' <summary>Delete of the Designer Explorer, on the node the user selected in its tree, answered Yes: the designer
    ''' destroys that control (Visual Studio's own Delete on the control selected in the designer).</summary>
    <Fact>
    Public Sub DesignerExplorersDeleteRemovesTheTreesSelectedControl()
        Start("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        File.WriteAllText(Path.ChangeExtension(m_oIde.Dte.ActiveDocument.FullName, ".Designer.vb"), S_FORM1_DESIGNER)
        Dim oHost = CType(m_oIde.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)
        Exec("DesignerExplorer")
        Dim oTree = CType(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = "Designer Explorer").Form.Controls(0), TreeView)
        oTree.SelectedNode = oTree.Nodes.Find("Label1", True).Single()

        Dim aShown = Exec("DesignerExplorer_Delete", Sub(f) f.DialogResult = DialogResult.Yes)

        Assert.Equal({"CodeSMART: Do you want to delete 'Label1'?"}, aShown)
        Assert.Equal({"Form1", "btnOk"}, oHost.Container.Components.Cast(Of IComponent)().Select(Function(c) c.Site.Name).ToArray())
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

    ''' <summary>The designer analyzer (its options dialog's OK) on the form of a project, opened in its designer: a finding
    ''' names the control it is about.</summary>
    <Fact>
    Public Sub DesignerAnalyzerFindingNamesItsControl()
        Start("App.vbproj", "<Project><ItemGroup><Compile Include=""Form1.vb""><SubType>Form</SubType></Compile><Compile Include=""Form1.Designer.vb"" /></ItemGroup></Project>")
        Dim sFolder = Path.GetDirectoryName(m_oIde.Dte.Solution.Projects.Item(1).FullName)
        File.WriteAllText(Path.Combine(sFolder, "Form1.vb"), "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        File.WriteAllText(Path.Combine(sFolder, "Form1.Designer.vb"), S_FORM1_DESIGNER)
        Dim oHost = CType(m_oIde.OpenDocument(Path.Combine(sFolder, "Form1.vb")).ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)

        Dim aShown = Exec("DesignerAnalyzer", Sub(f) f.AcceptButton.PerformClick())

        Assert.True(aShown.Count = 1 AndAlso aShown(0) = "Designer Analyzer Options", String.Join(vbLf, aShown))
        Dim oWindow = m_oIde.ToolWindowsMade.Single(Function(w) w.Caption.StartsWith("Designer Analyzer"))
        Dim oList = CType(CType(oWindow.Object, Control).Controls.Find("lvwResults", True).Single(), ListView)
        Dim aRows = oList.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
        Assert.Contains(aRows, Function(r) r.Contains("The control <btnOk> doesn't appear to have a hotkey"))
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

End Class
