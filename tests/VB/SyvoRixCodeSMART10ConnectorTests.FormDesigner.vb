Imports System.ComponentModel.Design
Imports System.IO
Imports Xunit

Partial Public Class SyvoRixCodeSMART10ConnectorTests

    ''' <summary>
    ''' The designer file for OrderForm. It creates button1 and textBox1, sets the button's Name,
    ''' Text, TabIndex and Location, adds both to Controls and names the form "OrderForm". The
    ''' root's site name asserted at the end comes from this.
    ''' </summary>
    Private Const S_FORM_DESIGNER_CS As String = "namespace Shop" & vbCrLf & _
        "{" & vbCrLf & _
        "    partial class OrderForm" & vbCrLf & _
        "    {" & vbCrLf & _
        "        private void InitializeComponent()" & vbCrLf & _
        "        {" & vbCrLf & _
        "            this.button1 = new System.Windows.Forms.Button();" & vbCrLf & _
        "            this.textBox1 = new System.Windows.Forms.TextBox();" & vbCrLf & _
        "            this.button1.Location = new System.Drawing.Point(197, 80);" & vbCrLf & _
        "            this.button1.Name = ""button1"";" & vbCrLf & _
        "            this.button1.TabIndex = 1;" & vbCrLf & _
        "            this.button1.Text = ""button1"";" & vbCrLf & _
        "            this.textBox1.TabIndex = 0;" & vbCrLf & _
        "            this.Controls.Add(this.textBox1);" & vbCrLf & _
        "            this.Controls.Add(this.button1);" & vbCrLf & _
        "            this.Name = ""OrderForm"";" & vbCrLf & _
        "        }" & vbCrLf & _
        "        private System.Windows.Forms.Button button1;" & vbCrLf & _
        "        private System.Windows.Forms.TextBox textBox1;" & vbCrLf & _
        "    }" & vbCrLf & _
        "}" & vbCrLf

    ''' <summary>Change Name and Text on a control of a form loaded from its designer file: the name is checked by the
    ''' designer's name service, and OK renames the control and sets its text.</summary>
    <Fact>
    Public Sub ChangeNameAndTextRenamesAControlOfAFormLoadedFromItsDesignerFile()
        ' The code file holds only the partial class with no controls; the controls exist only in
        ' the designer file written next.
        Start("OrderForm.cs", "using System.Windows.Forms;" & vbCrLf & "namespace Shop" & vbCrLf & "{" & vbCrLf & "    public partial class OrderForm : Form" & vbCrLf & "    {" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf)
        ' ChangeExtension turns OrderForm.cs into OrderForm.Designer.cs in the same folder. The
        ' file must be written before the designer view is opened, or there would be no controls
        ' to load.
        File.WriteAllText(Path.ChangeExtension(m_oIde.Dte.ActiveDocument.FullName, ".Designer.cs"), S_FORM_DESIGNER_CS)
        ' Opening the designer view of the project item gives its IDesignerHost, whose container
        ' indexes components by site name.
        Dim oHost = CType(m_oIde.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)
        Dim btnX = CType(oHost.Container.Components("button1"), Button)
        ' The command acts on the component selected here; the title of its window, asserted
        ' below, names button1.
        CType(oHost.GetService(GetType(ISelectionService)), ISelectionService).SetSelectedComponents({btnX})

        Dim bClosed As Boolean
        Dim aShown = Run("oCbrDesignerTools", "ChangeNameAndText",
            Sub(f)
                CType(f.Controls.Find("txtName", True)(0), TextBox).Text = "btnSave"
                CType(f.Controls.Find("txtText", True)(0), TextBox).Text = "&Save"
                CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                ' Read inside the Answer right after OK, so it shows whether OK closed the window
                ' itself; otherwise Shown would close it afterwards and hide the difference.
                bClosed = Not f.Visible
            End Sub)

        Assert.Equal({"Selected Control: button1"}, aShown)
        Assert.True(bClosed)
        ' The root keeps "OrderForm" while button1's site is renamed to btnSave and its Text
        ' becomes "&Save". The same Button object is checked, so the control is renamed rather
        ' than replaced.
        Assert.Equal({"OrderForm", "btnSave", "&Save"}, {oHost.RootComponent.Site.Name, btnX.Site.Name, btnX.Text})
        ' The design surface is disposed here, at the end of the test, rather than left to its
        ' finalizer, as in the tab order test.
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

End Class
