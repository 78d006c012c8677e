Partial Class ctlPane_Tips_Status
    Inherits System.Windows.Forms.UserControl

#Region "Form Designer"
#Region "Windows Form Designer generated code "
    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents chkOpEnablePropTips As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkOpEnablePropTips = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkOpEnablePropTips
        '
        Me.chkOpEnablePropTips.Location = New System.Drawing.Point(12, 9)
        Me.chkOpEnablePropTips.Name = "chkOpEnablePropTips"
        Me.chkOpEnablePropTips.Size = New System.Drawing.Size(168, 16)
        Me.chkOpEnablePropTips.TabIndex = 0
        Me.chkOpEnablePropTips.Text = "&Enable Property Tips"
        '
        'ctlPane_Tips_Status
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkOpEnablePropTips})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Tips_Status"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
#End Region 
#End Region
End Class
