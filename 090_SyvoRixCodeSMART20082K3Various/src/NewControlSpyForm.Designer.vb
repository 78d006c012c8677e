Partial Class NewControlSpyForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents btnSyncText As System.Windows.Forms.Button
    Friend WithEvents btnSyncName As System.Windows.Forms.Button
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ctlShape2 As SyvoRix.CodeSMART2008_2K3.Options.ctlShape
    Friend WithEvents txtWords As System.Windows.Forms.TextBox
    Friend WithEvents chkConvertCarriageReturnsIntoUnderscores As System.Windows.Forms.CheckBox
    Friend WithEvents btnStandards As System.Windows.Forms.Button
    Friend WithEvents chkUseOnlyTextFirstWords As System.Windows.Forms.CheckBox
    Friend WithEvents lblWords As System.Windows.Forms.Label
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents rdbAutoFillName As System.Windows.Forms.RadioButton
    Friend WithEvents rdbAutoFillText As System.Windows.Forms.RadioButton
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label
    Friend WithEvents ctlShape3 As SyvoRix.CodeSMART2008_2K3.Options.ctlShape
    Friend WithEvents rdbNoAutoFill As System.Windows.Forms.RadioButton
    Friend WithEvents ctlShape1 As SyvoRix.CodeSMART2008_2K3.Options.ctlShape
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents picAutoFillText As System.Windows.Forms.PictureBox
    Friend WithEvents picAutoFillName As System.Windows.Forms.PictureBox
    Friend WithEvents picNoFill As System.Windows.Forms.PictureBox
End Class
