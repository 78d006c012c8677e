<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FColors
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblEndOf = New System.Windows.Forms.Label()
        Me.lblHotSpotColor = New System.Windows.Forms.Label()
        Me.picEOL = New System.Windows.Forms.PictureBox()
        Me.picHSpot = New System.Windows.Forms.PictureBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pnlPanel1 = New System.Windows.Forms.Panel()
        Me.lblProcessAllItemsByVal = New System.Windows.Forms.Label()
        Me.lblHotSpot = New System.Windows.Forms.Label()
        Me.lblEndSub = New System.Windows.Forms.Label()
        Me.lblCodeHere = New System.Windows.Forms.Label()
        Me.lblSecondRound = New System.Windows.Forms.Label()
        Me.lblAsObject = New System.Windows.Forms.Label()
        Me.lblObj = New System.Windows.Forms.Label()
        Me.lblByVal = New System.Windows.Forms.Label()
        Me.lblFirstRound = New System.Windows.Forms.Label()
        Me.lblProcessAllItems = New System.Windows.Forms.Label()
        Me.lblPrivateSub = New System.Windows.Forms.Label()
        Me.colorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.picEOL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picHSpot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblEndOf
        '
        Me.lblEndOf.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEndOf.AutoSize = True
        Me.lblEndOf.Location = New System.Drawing.Point(8, 105)
        Me.lblEndOf.Name = "lblEndOf"
        Me.lblEndOf.Size = New System.Drawing.Size(92, 13)
        Me.lblEndOf.TabIndex = 14
        Me.lblEndOf.Text = "&End-of-Line color:"
        '
        'lblHotSpotColor
        '
        Me.lblHotSpotColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblHotSpotColor.AutoSize = True
        Me.lblHotSpotColor.Location = New System.Drawing.Point(8, 133)
        Me.lblHotSpotColor.Name = "lblHotSpotColor"
        Me.lblHotSpotColor.Size = New System.Drawing.Size(76, 13)
        Me.lblHotSpotColor.TabIndex = 15
        Me.lblHotSpotColor.Text = "&HotSpot color:"
        '
        'picEOL
        '
        Me.picEOL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picEOL.BackColor = System.Drawing.SystemColors.GrayText
        Me.picEOL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picEOL.Location = New System.Drawing.Point(106, 102)
        Me.picEOL.Name = "picEOL"
        Me.picEOL.Size = New System.Drawing.Size(26, 22)
        Me.picEOL.TabIndex = 3
        Me.picEOL.TabStop = False
        '
        'picHSpot
        '
        Me.picHSpot.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picHSpot.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.picHSpot.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picHSpot.Location = New System.Drawing.Point(106, 130)
        Me.picHSpot.Name = "picHSpot"
        Me.picHSpot.Size = New System.Drawing.Size(26, 22)
        Me.picHSpot.TabIndex = 4
        Me.picHSpot.TabStop = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(360, 13)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(63, 24)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(360, 43)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(63, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pnlPanel1
        '
        Me.pnlPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPanel1.BackColor = System.Drawing.SystemColors.Window
        Me.pnlPanel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPanel1.Controls.Add(Me.lblProcessAllItemsByVal)
        Me.pnlPanel1.Controls.Add(Me.lblHotSpot)
        Me.pnlPanel1.Controls.Add(Me.lblEndSub)
        Me.pnlPanel1.Controls.Add(Me.lblCodeHere)
        Me.pnlPanel1.Controls.Add(Me.lblSecondRound)
        Me.pnlPanel1.Controls.Add(Me.lblAsObject)
        Me.pnlPanel1.Controls.Add(Me.lblObj)
        Me.pnlPanel1.Controls.Add(Me.lblByVal)
        Me.pnlPanel1.Controls.Add(Me.lblFirstRound)
        Me.pnlPanel1.Controls.Add(Me.lblProcessAllItems)
        Me.pnlPanel1.Controls.Add(Me.lblPrivateSub)
        Me.pnlPanel1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlPanel1.Location = New System.Drawing.Point(11, 13)
        Me.pnlPanel1.Name = "pnlPanel1"
        Me.pnlPanel1.Size = New System.Drawing.Size(343, 78)
        Me.pnlPanel1.TabIndex = 0
        '
        'lblProcessAllItemsByVal
        '
        Me.lblProcessAllItemsByVal.AutoSize = True
        Me.lblProcessAllItemsByVal.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lblProcessAllItemsByVal.Location = New System.Drawing.Point(69, 55)
        Me.lblProcessAllItemsByVal.Name = "lblProcessAllItemsByVal"
        Me.lblProcessAllItemsByVal.Size = New System.Drawing.Size(224, 14)
        Me.lblProcessAllItemsByVal.TabIndex = 13
        Me.lblProcessAllItemsByVal.Text = "ProcessAllItems ( ByVal Object)"
        '
        'lblHotSpot
        '
        Me.lblHotSpot.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblHotSpot.Location = New System.Drawing.Point(56, 55)
        Me.lblHotSpot.Name = "lblHotSpot"
        Me.lblHotSpot.Size = New System.Drawing.Size(15, 13)
        Me.lblHotSpot.TabIndex = 12
        Me.lblHotSpot.Text = "«"
        '
        'lblEndSub
        '
        Me.lblEndSub.AutoSize = True
        Me.lblEndSub.ForeColor = System.Drawing.Color.Blue
        Me.lblEndSub.Location = New System.Drawing.Point(3, 55)
        Me.lblEndSub.Name = "lblEndSub"
        Me.lblEndSub.Size = New System.Drawing.Size(56, 14)
        Me.lblEndSub.TabIndex = 11
        Me.lblEndSub.Text = "End Sub"
        '
        'lblCodeHere
        '
        Me.lblCodeHere.AutoSize = True
        Me.lblCodeHere.ForeColor = System.Drawing.Color.Green
        Me.lblCodeHere.Location = New System.Drawing.Point(41, 29)
        Me.lblCodeHere.Name = "lblCodeHere"
        Me.lblCodeHere.Size = New System.Drawing.Size(84, 14)
        Me.lblCodeHere.TabIndex = 9
        Me.lblCodeHere.Text = "' code here"
        '
        'lblSecondRound
        '
        Me.lblSecondRound.AutoSize = True
        Me.lblSecondRound.Location = New System.Drawing.Point(328, 4)
        Me.lblSecondRound.Name = "lblSecondRound"
        Me.lblSecondRound.Size = New System.Drawing.Size(14, 14)
        Me.lblSecondRound.TabIndex = 7
        Me.lblSecondRound.Text = ")"
        '
        'lblAsObject
        '
        Me.lblAsObject.AutoSize = True
        Me.lblAsObject.ForeColor = System.Drawing.Color.Blue
        Me.lblAsObject.Location = New System.Drawing.Point(264, 4)
        Me.lblAsObject.Name = "lblAsObject"
        Me.lblAsObject.Size = New System.Drawing.Size(70, 14)
        Me.lblAsObject.TabIndex = 6
        Me.lblAsObject.Text = "as Object"
        '
        'lblObj
        '
        Me.lblObj.AutoSize = True
        Me.lblObj.Location = New System.Drawing.Point(242, 4)
        Me.lblObj.Name = "lblObj"
        Me.lblObj.Size = New System.Drawing.Size(28, 14)
        Me.lblObj.TabIndex = 5
        Me.lblObj.Text = "obj"
        '
        'lblByVal
        '
        Me.lblByVal.AutoSize = True
        Me.lblByVal.ForeColor = System.Drawing.Color.Blue
        Me.lblByVal.Location = New System.Drawing.Point(205, 4)
        Me.lblByVal.Name = "lblByVal"
        Me.lblByVal.Size = New System.Drawing.Size(42, 14)
        Me.lblByVal.TabIndex = 4
        Me.lblByVal.Text = "ByVal"
        '
        'lblFirstRound
        '
        Me.lblFirstRound.AutoSize = True
        Me.lblFirstRound.Location = New System.Drawing.Point(195, 4)
        Me.lblFirstRound.Name = "lblFirstRound"
        Me.lblFirstRound.Size = New System.Drawing.Size(14, 14)
        Me.lblFirstRound.TabIndex = 3
        Me.lblFirstRound.Text = "("
        '
        'lblProcessAllItems
        '
        Me.lblProcessAllItems.AutoSize = True
        Me.lblProcessAllItems.ForeColor = System.Drawing.Color.Red
        Me.lblProcessAllItems.Location = New System.Drawing.Point(87, 4)
        Me.lblProcessAllItems.Name = "lblProcessAllItems"
        Me.lblProcessAllItems.Size = New System.Drawing.Size(112, 14)
        Me.lblProcessAllItems.TabIndex = 2
        Me.lblProcessAllItems.Text = "ProcessAllItems"
        '
        'lblPrivateSub
        '
        Me.lblPrivateSub.AutoSize = True
        Me.lblPrivateSub.ForeColor = System.Drawing.Color.Blue
        Me.lblPrivateSub.Location = New System.Drawing.Point(3, 4)
        Me.lblPrivateSub.Name = "lblPrivateSub"
        Me.lblPrivateSub.Size = New System.Drawing.Size(84, 14)
        Me.lblPrivateSub.TabIndex = 1
        Me.lblPrivateSub.Text = "Private Sub"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(139, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "(click color swatch to customize)"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(139, 133)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "(click color swatch to customize)"
        '
        'FColors
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(430, 160)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlPanel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.picHSpot)
        Me.Controls.Add(Me.picEOL)
        Me.Controls.Add(Me.lblHotSpotColor)
        Me.Controls.Add(Me.lblEndOf)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FColors"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Customize colors"
        CType(Me.picEOL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picHSpot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPanel1.ResumeLayout(False)
        Me.pnlPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblEndOf As System.Windows.Forms.Label
    Friend WithEvents lblHotSpotColor As System.Windows.Forms.Label
    Friend WithEvents picEOL As System.Windows.Forms.PictureBox
    Friend WithEvents picHSpot As System.Windows.Forms.PictureBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlPanel1 As System.Windows.Forms.Panel
    Friend WithEvents lblPrivateSub As System.Windows.Forms.Label
    Friend WithEvents lblAsObject As System.Windows.Forms.Label
    Friend WithEvents lblObj As System.Windows.Forms.Label
    Friend WithEvents lblByVal As System.Windows.Forms.Label
    Friend WithEvents lblFirstRound As System.Windows.Forms.Label
    Friend WithEvents lblProcessAllItems As System.Windows.Forms.Label
    Friend WithEvents lblSecondRound As System.Windows.Forms.Label
    Friend WithEvents lblProcessAllItemsByVal As System.Windows.Forms.Label
    Friend WithEvents lblHotSpot As System.Windows.Forms.Label
    Friend WithEvents lblEndSub As System.Windows.Forms.Label
    Friend WithEvents lblCodeHere As System.Windows.Forms.Label
    Friend WithEvents colorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
