Partial Class ctlPane_ExtendedFind_Color
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkColorMatches = New System.Windows.Forms.CheckBox
        Me.lblComments = New System.Windows.Forms.Label
        Me.chkLeftTrim = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkColorMatches
        '
        Me.chkColorMatches.Location = New System.Drawing.Point(12, 9)
        Me.chkColorMatches.Name = "chkColorMatches"
        Me.chkColorMatches.Size = New System.Drawing.Size(398, 15)
        Me.chkColorMatches.TabIndex = 0
        Me.chkColorMatches.Text = "&Color the 'Code' result list field corresponding to matches in strings and"
        '
        'lblComments
        '
        Me.lblComments.Location = New System.Drawing.Point(29, 24)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(56, 16)
        Me.lblComments.TabIndex = 1
        Me.lblComments.Text = "comments"
        '
        'chkLeftTrim
        '
        Me.chkLeftTrim.Location = New System.Drawing.Point(12, 44)
        Me.chkLeftTrim.Name = "chkLeftTrim"
        Me.chkLeftTrim.Size = New System.Drawing.Size(328, 16)
        Me.chkLeftTrim.TabIndex = 2
        Me.chkLeftTrim.Text = "&Left trim whitespaces from the 'Code' result list field"
        '
        'ctlPane_ExtendedFind_Color
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkLeftTrim, Me.lblComments, Me.chkColorMatches})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_ExtendedFind_Color"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkColorMatches As System.Windows.Forms.CheckBox
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents chkLeftTrim As System.Windows.Forms.CheckBox

End Class
