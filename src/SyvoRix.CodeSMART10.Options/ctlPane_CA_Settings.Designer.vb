<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ctlPane_CA_Settings
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblLabel1 = New System.Windows.Forms.Label()
        Me.btnCustomize = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblLabel1
        '
        Me.lblLabel1.Location = New System.Drawing.Point(12, 9)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(383, 43)
        Me.lblLabel1.TabIndex = 0
        Me.lblLabel1.Text = "The Code Analyzer can provide valuable information regarding dead code, code perf" &
    "ormance and potential problems. Please click below in order to view/modify the c" &
    "urrent code analyzer settings."
        '
        'btnCustomize
        '
        Me.btnCustomize.Location = New System.Drawing.Point(15, 55)
        Me.btnCustomize.Name = "btnCustomize"
        Me.btnCustomize.Size = New System.Drawing.Size(180, 24)
        Me.btnCustomize.TabIndex = 1
        Me.btnCustomize.Text = "C&ustomize Code Analyzer"
        Me.btnCustomize.UseVisualStyleBackColor = True
        '
        'ctlPane_CA_Settings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.btnCustomize)
        Me.Controls.Add(Me.lblLabel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CA_Settings"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents btnCustomize As System.Windows.Forms.Button

End Class
