Partial Class ctlPane_General_ErrorReporting
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.chkReportErrors = New System.Windows.Forms.CheckBox()
		Me.chkLogging = New System.Windows.Forms.CheckBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Text1 = New System.Windows.Forms.TextBox()
		Me.chkDebugTrace = New System.Windows.Forms.CheckBox()
		Me.lblTrace = New System.Windows.Forms.Label()
		Me.pnlLogFileLocation = New System.Windows.Forms.Panel()
		Me.lblLogFileLocation = New System.Windows.Forms.Label()
		Me.pnlLogFileLocation.SuspendLayout()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(12, 9)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(94, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Error reporting:"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(12, 67)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(82, 13)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "Error logging:"
		'
		'chkReportErrors
		'
		Me.chkReportErrors.AutoSize = True
		Me.chkReportErrors.Location = New System.Drawing.Point(28, 34)
		Me.chkReportErrors.Name = "chkReportErrors"
		Me.chkReportErrors.Size = New System.Drawing.Size(163, 17)
		Me.chkReportErrors.TabIndex = 2
		Me.chkReportErrors.Text = "&Report all errors immediately"
		'
		'chkLogging
		'
		Me.chkLogging.AutoSize = True
		Me.chkLogging.Location = New System.Drawing.Point(28, 92)
		Me.chkLogging.Name = "chkLogging"
		Me.chkLogging.Size = New System.Drawing.Size(240, 17)
		Me.chkLogging.TabIndex = 3
		Me.chkLogging.Text = "&Log errors and other events to 'ErrorLog.txt'"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(28, 153)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(181, 13)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "Limit log file &size to maximum (in KB):"
		'
		'Text1
		'
		Me.Text1.Location = New System.Drawing.Point(218, 150)
		Me.Text1.Name = "Text1"
		Me.Text1.Size = New System.Drawing.Size(37, 21)
		Me.Text1.TabIndex = 5
		Me.Text1.Text = "512"
		'
		'chkDebugTrace
		'
		Me.chkDebugTrace.AutoSize = True
		Me.chkDebugTrace.Location = New System.Drawing.Point(28, 218)
		Me.chkDebugTrace.Name = "chkDebugTrace"
		Me.chkDebugTrace.Size = New System.Drawing.Size(210, 17)
		Me.chkDebugTrace.TabIndex = 9
		Me.chkDebugTrace.Text = "&Trace program execution (debug only)"
		Me.chkDebugTrace.Visible = False
		'
		'lblTrace
		'
		Me.lblTrace.AutoSize = True
		Me.lblTrace.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTrace.Location = New System.Drawing.Point(12, 196)
		Me.lblTrace.Name = "lblTrace"
		Me.lblTrace.Size = New System.Drawing.Size(89, 13)
		Me.lblTrace.TabIndex = 8
		Me.lblTrace.Text = "Debug tracing:"
		Me.lblTrace.Visible = False
		'
		'pnlLogFileLocation
		'
		Me.pnlLogFileLocation.Controls.Add(Me.lblLogFileLocation)
		Me.pnlLogFileLocation.Location = New System.Drawing.Point(28, 113)
		Me.pnlLogFileLocation.Name = "pnlLogFileLocation"
		Me.pnlLogFileLocation.Size = New System.Drawing.Size(371, 30)
		Me.pnlLogFileLocation.TabIndex = 12
		'
		'lblLogFileLocation
		'
		Me.lblLogFileLocation.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblLogFileLocation.Location = New System.Drawing.Point(0, 0)
		Me.lblLogFileLocation.Name = "lblLogFileLocation"
		Me.lblLogFileLocation.Size = New System.Drawing.Size(371, 30)
		Me.lblLogFileLocation.TabIndex = 0
		Me.lblLogFileLocation.Text = "(log file location)"
		'
		'ctlPane_General_ErrorReporting
		'
		Me.Controls.Add(Me.pnlLogFileLocation)
		Me.Controls.Add(Me.chkDebugTrace)
		Me.Controls.Add(Me.lblTrace)
		Me.Controls.Add(Me.Text1)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.chkLogging)
		Me.Controls.Add(Me.chkReportErrors)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Name = "ctlPane_General_ErrorReporting"
		Me.Size = New System.Drawing.Size(422, 409)
		Me.pnlLogFileLocation.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub

	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents chkReportErrors As System.Windows.Forms.CheckBox
	Friend WithEvents chkLogging As System.Windows.Forms.CheckBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Text1 As System.Windows.Forms.TextBox
	Friend WithEvents lblTrace As System.Windows.Forms.Label
	Friend WithEvents chkDebugTrace As System.Windows.Forms.CheckBox
	Friend WithEvents pnlLogFileLocation As System.Windows.Forms.Panel
	Friend WithEvents lblLogFileLocation As System.Windows.Forms.Label
End Class
