Partial Public Class Form1

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents stbStatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnRemoVe As System.Windows.Forms.Button
    Friend WithEvents btnRepair As System.Windows.Forms.Button
    Friend WithEvents lvwListView1 As System.Windows.Forms.ListView
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents pnlPanel2 As System.Windows.Forms.Panel
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New System.Windows.Forms.ListViewItem.ListViewSubItem() {New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "Visual Studio .NET 2002", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))}, -1)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New System.Windows.Forms.ListViewItem.ListViewSubItem() {New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "Visual Studio .NET 2003", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))}, -1)
        Me.pnlPanel2 = New System.Windows.Forms.Panel
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.lvwListView1 = New System.Windows.Forms.ListView
        Me.btnRepair = New System.Windows.Forms.Button
        Me.btnRemoVe = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.stbStatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.pnlPanel2.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlPanel2
        '
        Me.pnlPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPanel2.BackColor = System.Drawing.SystemColors.Window
        Me.pnlPanel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblLabel1})
        Me.pnlPanel2.Name = "pnlPanel2"
        Me.pnlPanel2.Size = New System.Drawing.Size(415, 41)
        Me.pnlPanel2.TabIndex = 0
        '
        'lblLabel1
        '
        Me.lblLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLabel1.Location = New System.Drawing.Point(4, 5)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(398, 31)
        Me.lblLabel1.TabIndex = 1
        Me.lblLabel1.Text = "Click 'Repair' in order to reset the CodeSMART commands and commandbars (toolbars" & _
            " and main menu items). Click 'Remove' in order to delete them."
        '
        'lvwListView1
        '
        Me.lvwListView1.CheckBoxes = True
        ListViewItem1.StateImageIndex = 0
        ListViewItem2.StateImageIndex = 0
        Me.lvwListView1.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
        Me.lvwListView1.Location = New System.Drawing.Point(5, 48)
        Me.lvwListView1.Name = "lvwListView1"
        Me.lvwListView1.Size = New System.Drawing.Size(326, 80)
        Me.lvwListView1.TabIndex = 2
        Me.lvwListView1.View = System.Windows.Forms.View.List
        '
        'btnRepair
        '
        Me.btnRepair.Enabled = False
        Me.btnRepair.Location = New System.Drawing.Point(338, 48)
        Me.btnRepair.Name = "btnRepair"
        Me.btnRepair.Size = New System.Drawing.Size(66, 23)
        Me.btnRepair.TabIndex = 3
        Me.btnRepair.Text = "&Repair"
        '
        'btnRemoVe
        '
        Me.btnRemoVe.Enabled = False
        Me.btnRemoVe.Location = New System.Drawing.Point(338, 76)
        Me.btnRemoVe.Name = "btnRemoVe"
        Me.btnRemoVe.Size = New System.Drawing.Size(66, 23)
        Me.btnRemoVe.TabIndex = 4
        Me.btnRemoVe.Text = "Remo&ve"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(338, 105)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(66, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Close"
        '
        'stbStatusBar1
        '
        Me.stbStatusBar1.Location = New System.Drawing.Point(0, 133)
        Me.stbStatusBar1.Name = "stbStatusBar1"
        Me.stbStatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1})
        Me.stbStatusBar1.ShowPanels = True
        Me.stbStatusBar1.Size = New System.Drawing.Size(409, 20)
        Me.stbStatusBar1.SizingGrip = False
        Me.stbStatusBar1.TabIndex = 6
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Text = "Ready"
        Me.StatusBarPanel1.Width = 409
        '
        'Form1
        '
        Me.AcceptButton = Me.btnRepair
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(409, 153)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.stbStatusBar1, Me.btnCancel, Me.btnRemoVe, Me.btnRepair, Me.lvwListView1, Me.pnlPanel2})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CodeSMART Commands Assistant"
        Me.pnlPanel2.ResumeLayout(False)
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
