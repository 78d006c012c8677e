Partial Class ctlPane_DesignerTools_Assistant
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkEnableFineMover As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableFastMover As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableSizer As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableCoord As System.Windows.Forms.CheckBox
    Friend WithEvents picDH_ON As System.Windows.Forms.PictureBox
    Friend WithEvents picDH_OFF As System.Windows.Forms.PictureBox

#End Region


    ''' <summary>The pane's plain layout: the four helpers and the coordinates display's on/off pictures.</summary>
    Private Sub InitializeComponent()
        Me.chkEnableSizer = New System.Windows.Forms.CheckBox
        Me.chkEnableFineMover = New System.Windows.Forms.CheckBox
        Me.chkEnableFastMover = New System.Windows.Forms.CheckBox
        Me.chkEnableCoord = New System.Windows.Forms.CheckBox
        Me.picDH_ON = New System.Windows.Forms.PictureBox
        Me.picDH_OFF = New System.Windows.Forms.PictureBox
        Me.chkEnableSizer.Location = New System.Drawing.Point(12, 12)
        Me.chkEnableSizer.Name = "chkEnableSizer"
        Me.chkEnableSizer.Size = New System.Drawing.Size(394, 17)
        Me.chkEnableSizer.Text = "Enable the keyboard &sizer"
        Me.chkEnableFineMover.Location = New System.Drawing.Point(12, 35)
        Me.chkEnableFineMover.Name = "chkEnableFineMover"
        Me.chkEnableFineMover.Size = New System.Drawing.Size(394, 17)
        Me.chkEnableFineMover.Text = "Enable the keyboard &fine mover"
        Me.chkEnableFastMover.Location = New System.Drawing.Point(12, 58)
        Me.chkEnableFastMover.Name = "chkEnableFastMover"
        Me.chkEnableFastMover.Size = New System.Drawing.Size(394, 17)
        Me.chkEnableFastMover.Text = "Enable the keyboard f&ast mover"
        Me.chkEnableCoord.Location = New System.Drawing.Point(12, 81)
        Me.chkEnableCoord.Name = "chkEnableCoord"
        Me.chkEnableCoord.Size = New System.Drawing.Size(394, 17)
        Me.chkEnableCoord.Text = "Show the &coordinates on the status bar"
        Me.picDH_ON.Location = New System.Drawing.Point(12, 110)
        Me.picDH_ON.Size = New System.Drawing.Size(168, 128)
        Me.picDH_OFF.Location = New System.Drawing.Point(12, 110)
        Me.picDH_OFF.Size = New System.Drawing.Size(168, 128)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkEnableSizer, Me.chkEnableFineMover, Me.chkEnableFastMover, Me.chkEnableCoord, Me.picDH_ON, Me.picDH_OFF})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Size = New System.Drawing.Size(422, 410)
    End Sub

End Class
