Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.IO
Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ''' <summary>
    ''' The bulk renamer from the bar, on a form opened from its designer file: the group box and the button are named
    ''' after their texts with their types' prefixes (the dialog's OK, every type and option on as a fresh install has them);
    ''' a text box's text names nothing.
    ''' </summary>
    <Fact>
    Public Sub BulkControlsRenamerNamesTheFormsButtonsAndLabelsAfterTheirTexts()
        Start("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        File.WriteAllText(Path.ChangeExtension(m_oIde.Dte.ActiveDocument.FullName, ".Designer.vb"),
                          S_FORM_DESIGNER.Replace("""OK""", """&Save as file...""").Replace("Me.grpName.Text = ""Customer""", "Me.grpName.Text = ""First name, last"""))
        Dim oHost = CType(m_oIde.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)

        Dim aShown = Exec("BulkControlsRenamer", Sub(f) CType(f.Controls.Find("btnRename", True)(0), Button).PerformClick())

        Assert.True(aShown.Count = 1 AndAlso aShown(0).StartsWith("Bulk"), String.Join(vbLf, aShown))
        Assert.Equal({"Form1", "grpFirst_Name", "txtName", "btnSave_As"}, oHost.Container.Components.Cast(Of IComponent)().Select(Function(c) c.Site.Name).ToArray())
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

End Class
