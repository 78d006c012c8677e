Imports System.IO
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

    ''' <summary>Change Name and Text with a keyword of the form's language (Visual Basic) as the name: the name is refused,
    ''' the dialog stays until cancelled, and the control keeps its name.</summary>
    <Fact>
    Public Sub ChangeNameAndTextRefusesAKeywordOfTheFormsLanguage()
        Dim oHost = StartOnForm()
        Dim btnX = CType(oHost.Container.Components("btnOK"), Button)
        CType(oHost.GetService(GetType(ISelectionService)), ISelectionService).SetSelectedComponents({btnX})

        ' The dialog's OK shows the refusal over the dialog, which a timer of its own answers.
        Dim sRefused As String = Nothing
        Dim aShown = Exec("ChangeNameAndTextProperties",
                          Sub(f)
                              Dim oBox As New Timer With {.Interval = 50}
                              AddHandler oBox.Tick, Sub()
                                                        Dim oMessage = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(m) m.Modal AndAlso m.Visible AndAlso m IsNot f)
                                                        If oMessage Is Nothing Then Return
                                                        sRefused = CStr(oMessage.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oMessage))
                                                        oMessage.Close()
                                                    End Sub
                              oBox.Start()
                              f.Controls.Find("txtName", True)(0).Text = "End"
                              CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                              oBox.Dispose()
                          End Sub)

        Assert.True(aShown.Count = 1, String.Join(vbLf, aShown))
        Assert.Equal("Invalid control name 'End'.", sRefused)
        Assert.Equal("btnOK", btnX.Site.Name)
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

    ''' <summary>The designer analyzer (its options dialog's OK) on the form of a project, opened in its designer, after
    ''' Change Name and Text renamed a control of the form: a finding names that control by its new name.</summary>
    <Fact>
    Public Sub DesignerAnalyzerFindingNamesItsControlByItsNewNameAfterARename()
        Start("App.vbproj", "<Project><ItemGroup><Compile Include=""Form1.vb""><SubType>Form</SubType></Compile><Compile Include=""Form1.Designer.vb"" /></ItemGroup></Project>")
        Dim sFolder = Path.GetDirectoryName(m_oIde.Dte.Solution.Projects.Item(1).FullName)
        File.WriteAllText(Path.Combine(sFolder, "Form1.vb"), "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        File.WriteAllText(Path.Combine(sFolder, "Form1.Designer.vb"), S_FORM_DESIGNER)
        Dim oHost = CType(m_oIde.OpenDocument(Path.Combine(sFolder, "Form1.vb")).ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)
        CType(oHost.GetService(GetType(ISelectionService)), ISelectionService).SetSelectedComponents({oHost.Container.Components("btnOK")})
        Exec("ChangeNameAndTextProperties", Sub(f)
                                                f.Controls.Find("txtName", True)(0).Text = "btnCancel"
                                                CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                            End Sub)

        Dim aShown = Exec("DesignerAnalyzer", Sub(f) f.AcceptButton.PerformClick())

        Assert.True(aShown.Count = 1 AndAlso aShown(0) = "Designer Analyzer Options", String.Join(vbLf, aShown))
        Dim oWindow = m_oIde.ToolWindowsMade.Single(Function(w) w.Caption.StartsWith("Designer Analyzer"))
        Dim oList = CType(CType(oWindow.Object, Control).Controls.Find("lvwResults", True).Single(), ListView)
        Dim aRows = oList.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
        Assert.True(aRows.Any(Function(r) r.Contains("The control <btnCancel> doesn't appear to have a hotkey")), String.Join(vbLf, aRows))
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

End Class
