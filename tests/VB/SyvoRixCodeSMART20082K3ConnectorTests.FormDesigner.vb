Imports System.ComponentModel.Design
Imports System.IO
Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ''' <summary>
    ''' Text of Form1.Designer.vb: grpName holds txtName, and the form holds btnOK and grpName.
    ''' TabIndex is 0 for txtName inside the group, 0 for btnOK and 1 for grpName, and only txtName
    ''' has no Text. The Designer Explorer and tab order tests expect exactly these names, texts and
    ''' indices, so a change here must be carried into their expected arrays.
    ''' </summary>
    Private Const S_FORM_DESIGNER As String = "Partial Class Form1" & vbCrLf & _
        "    Inherits System.Windows.Forms.Form" & vbCrLf & _
        "    Private Sub InitializeComponent()" & vbCrLf & _
        "        Me.grpName = New System.Windows.Forms.GroupBox()" & vbCrLf & _
        "        Me.txtName = New System.Windows.Forms.TextBox()" & vbCrLf & _
        "        Me.btnOK = New System.Windows.Forms.Button()" & vbCrLf & _
        "        Me.grpName.Controls.Add(Me.txtName)" & vbCrLf & _
        "        Me.grpName.Location = New System.Drawing.Point(12, 12)" & vbCrLf & _
        "        Me.grpName.TabIndex = 1" & vbCrLf & _
        "        Me.grpName.Text = ""Customer""" & vbCrLf & _
        "        Me.txtName.Location = New System.Drawing.Point(6, 19)" & vbCrLf & _
        "        Me.txtName.TabIndex = 0" & vbCrLf & _
        "        Me.btnOK.Location = New System.Drawing.Point(197, 80)" & vbCrLf & _
        "        Me.btnOK.TabIndex = 0" & vbCrLf & _
        "        Me.btnOK.Text = ""OK""" & vbCrLf & _
        "        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnOK, Me.grpName})" & vbCrLf & _
        "        Me.Text = ""Customer""" & vbCrLf & _
        "    End Sub" & vbCrLf & _
        "    Friend WithEvents grpName As System.Windows.Forms.GroupBox" & vbCrLf & _
        "    Friend WithEvents txtName As System.Windows.Forms.TextBox" & vbCrLf & _
        "    Friend WithEvents btnOK As System.Windows.Forms.Button" & vbCrLf & _
        "End Class" & vbCrLf

    ''' <summary>Visual Studio starting over Form1.vb, whose designer file holds its controls; the form opened in its designer.</summary>
    Private Function StartOnForm() As IDesignerHost
        Start("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        ' ChangeExtension turns the active document's Form1.vb into Form1.Designer.vb beside it;
        ' the file is written before the designer view is opened below, so the form shown there is
        ' built from it.
        File.WriteAllText(Path.ChangeExtension(m_oIde.Dte.ActiveDocument.FullName, ".Designer.vb"), S_FORM_DESIGNER)
        Return CType(m_oIde.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)
    End Function

    <Fact>
    Public Sub DesignerExplorerShowsTheFormAsItsDesignerFileMakesIt()
        Dim oHost = StartOnForm()

        Dim aShown = Exec("DesignerExplorer")

        ' No modal window is expected; if one shows, its title (and message text) becomes the
        ' failure message.
        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim oTree = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption = "Designer Explorer").Form.Controls(0), TreeView)
        ' Flattens the tree three levels deep (roots, their children, their grandchildren) in
        ' display order, each text prefixed with two spaces per Level, so a node at Level 2 gets
        ' four; deeper nodes would be left out.
        Dim aLines = oTree.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(n.Nodes.Cast(Of TreeNode)().SelectMany(Function(c) {c}.Concat(c.Nodes.Cast(Of TreeNode)())))).Select(Function(n) New String(" "c, 2 * n.Level) & n.Text)
        Assert.Equal({"Customer [Form1] Form", "  Customer [grpName] GroupBox", "    ... [txtName] TextBox", "  OK [btnOK] Button"}, aLines.ToArray())
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

End Class
