Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.IO
Imports Xunit

Partial Public Class SyvoRixCodeSMART10ConnectorTests

    ''' <summary>The form of S_FORM_DESIGNER_CS with a label "Name" and a button "OK", opened in its designer.</summary>
    Private Function StartOnOrderForm() As IDesignerHost
        Start("OrderForm.cs", "using System.Windows.Forms;" & vbCrLf & "namespace Shop" & vbCrLf & "{" & vbCrLf & "    public partial class OrderForm : Form" & vbCrLf & "    {" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf)
        File.WriteAllText(Path.ChangeExtension(m_oIde.Dte.ActiveDocument.FullName, ".Designer.cs"),
                          S_FORM_DESIGNER_CS.Replace("System.Windows.Forms.TextBox", "System.Windows.Forms.Label").Replace("textBox1", "Label1").Replace("Text = ""button1""", "Text = ""OK""").Replace("Label1.TabIndex = 0;", "Label1.Text = ""Name"";"))
        Return CType(m_oIde.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)
    End Function

    ''' <summary>The bulk renamer (behind the evaluation check) on a form loaded from its designer file: the label and the
    ''' button are named after their texts with their types' prefixes (the dialog's Rename).</summary>
    <Fact>
    Public Sub BulkControlsRenamerNamesTheControlsAfterTheirTextsWithTheirPrefixes()
        Dim oHost = StartOnOrderForm()

        Dim aShown = Run("oCbrDesignerTools", "BulkControlsRenamer", Sub(f) CType(f.Controls.Find("btnRename", True)(0), Button).PerformClick())

        Assert.True(aShown.Count = 1 AndAlso aShown(0).StartsWith("Bulk"), String.Join(vbLf, aShown))
        Assert.Equal({"OrderForm", "btnOK", "lblName"}, oHost.Container.Components.Cast(Of IComponent)().Select(Function(c) c.Site.Name).ToArray())
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

    ''' <summary>Go To Component of the Designer Explorer (behind the evaluation check, the explorer's HandleCommand that
    ''' the command bar calls), on the node the user selected in its tree: the designer selects that control.</summary>
    <Fact>
    Public Sub DesignerExplorersGoToComponentSelectsTheTreesSelectedControl()
        Dim oHost = StartOnOrderForm()
        Dim oExplorer = CType(GlobalField("g_oDesignerExplorer").GetValue(Nothing), SyvoRix.CodeSMART10.Various.SubsystemDesigner.DesignerExplorer)
        oExplorer.ShowWindow()
        Dim oTree = CType(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = "Designer Explorer").Form.Controls(0), TreeView)
        oTree.SelectedNode = oTree.Nodes.Find("Label1", True).Single()

        Dim aShown = Shown(Sub() Assert.True(oExplorer.HandleCommand("DesignerExplorer_GoToControl")))

        Assert.Empty(aShown)
        Assert.Same(oHost.Container.Components("Label1"), CType(oHost.GetService(GetType(ISelectionService)), ISelectionService).PrimarySelection)
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

    ''' <summary>Change Name and Text of the Designer Explorer (behind the evaluation check) with a name that is no
    ''' identifier: the name is refused, the dialog stays until cancelled, and the designer keeps every component.</summary>
    <Fact>
    Public Sub DesignerExplorersChangeNameAndTextRefusesABadNameAndKeepsTheComponents()
        Dim oHost = StartOnOrderForm()
        Dim oExplorer = CType(GlobalField("g_oDesignerExplorer").GetValue(Nothing), SyvoRix.CodeSMART10.Various.SubsystemDesigner.DesignerExplorer)
        oExplorer.ShowWindow()
        Dim oTree = CType(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = "Designer Explorer").Form.Controls(0), TreeView)
        oTree.SelectedNode = oTree.Nodes.Find("Label1", True).Single()

        ' The dialog's OK shows the refusal over the dialog, which a timer of its own answers.
        Dim sRefused As String = Nothing
        Dim aShown = Shown(Sub() Assert.True(oExplorer.HandleCommand("DesignerExplorer_ChangeNameAndText")),
                           Sub(f)
                               Dim oBox As New Timer With {.Interval = 50}
                               AddHandler oBox.Tick, Sub()
                                                         Dim oMessage = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(m) m.Modal AndAlso m.Visible AndAlso m IsNot f)
                                                         If oMessage Is Nothing Then Return
                                                         sRefused = CStr(oMessage.GetType().GetField("msgbox_text", F_PRIVATE).GetValue(oMessage))
                                                         oMessage.Close()
                                                     End Sub
                               oBox.Start()
                               f.Controls.Find("txtName", True)(0).Text = "1 bad name"
                               CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                               oBox.Dispose()
                           End Sub)

        Assert.Equal({"Selected Control: Label1"}, aShown)
        Assert.Equal("Invalid control name '1 bad name'.", sRefused)
        Assert.Equal({"OrderForm", "button1", "Label1"}, oHost.Container.Components.Cast(Of IComponent)().Select(Function(c) c.Site.Name).ToArray())
        Assert.Equal("Name", CType(oHost.Container.Components("Label1"), Control).Text)
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

    ''' <summary>The designer analyzer (behind the evaluation check, the click that the command bar calls; its options
    ''' dialog's OK) on the form of a project, opened in its designer: a finding names the control it is about.</summary>
    <Fact>
    Public Sub DesignerAnalyzerFindingNamesItsControl()
        Start("App.csproj", "<Project><ItemGroup><Compile Include=""OrderForm.cs""><SubType>Form</SubType></Compile><Compile Include=""OrderForm.Designer.cs"" /></ItemGroup></Project>")
        Dim sFolder = Path.GetDirectoryName(m_oIde.Dte.Solution.Projects.Item(1).FullName)
        File.WriteAllText(Path.Combine(sFolder, "OrderForm.cs"), "using System.Windows.Forms;" & vbCrLf & "namespace Shop" & vbCrLf & "{" & vbCrLf & "    public partial class OrderForm : Form" & vbCrLf & "    {" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf)
        File.WriteAllText(Path.Combine(sFolder, "OrderForm.Designer.cs"), S_FORM_DESIGNER_CS.Replace("Text = ""button1""", "Text = ""Save"""))
        Dim oHost = CType(m_oIde.OpenDocument(Path.Combine(sFolder, "OrderForm.cs")).ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)
        Dim oAddin As Object = GetType(SyvoRix.CodeSMART10.Connector.Connect).GetField("_csAddin", F_PRIVATE).GetValue(m_oConnect)
        Dim oSystem As Object = oAddin.GetType().GetField("m_oMainCommandbar", F_PRIVATE).GetValue(oAddin)

        Dim aShown = Shown(Sub() oSystem.GetType().GetMethod("DesignerAnalyzer_Click", F_PRIVATE).Invoke(oSystem, Nothing), Sub(f) f.AcceptButton.PerformClick())

        Assert.True(aShown.Count = 1 AndAlso aShown(0) = "Designer Analyzer Options", String.Join(vbLf, aShown))
        Dim oWindow = m_oIde.ToolWindowsMade.Single(Function(w) w.Caption.StartsWith("Designer Analyzer"))
        Dim oList = CType(CType(oWindow.Object, Control).Controls.Find("lvwResults", True).Single(), ListView)
        Dim aRows = oList.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
        Assert.True(aRows.Any(Function(r) r.Contains("The control <button1> doesn't appear to have a hotkey")), String.Join(vbLf, aRows))
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

End Class
