Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel

Partial Class ctlPane_General_ErrorReporting
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkReportErrors = New System.Windows.Forms.CheckBox
        Me.chkLogging = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.chkDebugTrace = New System.Windows.Forms.CheckBox
        Me.lblTrace = New System.Windows.Forms.Label
        Me.pnlLogFileLocation = New System.Windows.Forms.Panel
        Me.lblLogFileLocation = New System.Windows.Forms.Label
        Me.pnlLogFileLocation.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 14)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Error reporting:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 14)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Error logging:"
        '
        'chkReportErrors
        '
        Me.chkReportErrors.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkReportErrors.Location = New System.Drawing.Point(28, 34)
        Me.chkReportErrors.Name = "chkReportErrors"
        Me.chkReportErrors.Size = New System.Drawing.Size(256, 17)
        Me.chkReportErrors.TabIndex = 2
        Me.chkReportErrors.Text = "&Report all errors immediately"
        '
        'chkLogging
        '
        Me.chkLogging.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkLogging.Location = New System.Drawing.Point(28, 92)
        Me.chkLogging.Name = "chkLogging"
        Me.chkLogging.Size = New System.Drawing.Size(282, 17)
        Me.chkLogging.TabIndex = 3
        Me.chkLogging.Text = "&Log errors and other events to 'ErrorLog.txt'"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(28, 153)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(195, 14)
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
        Me.chkDebugTrace.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDebugTrace.Location = New System.Drawing.Point(28, 218)
        Me.chkDebugTrace.Name = "chkDebugTrace"
        Me.chkDebugTrace.Size = New System.Drawing.Size(225, 22)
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
        Me.lblTrace.Size = New System.Drawing.Size(89, 14)
        Me.lblTrace.TabIndex = 8
        Me.lblTrace.Text = "Debug tracing:"
        Me.lblTrace.Visible = False
        '
        'pnlLogFileLocation
        '
        Me.pnlLogFileLocation.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblLogFileLocation})
        Me.pnlLogFileLocation.Location = New System.Drawing.Point(28, 113)
        Me.pnlLogFileLocation.Name = "pnlLogFileLocation"
        Me.pnlLogFileLocation.Size = New System.Drawing.Size(371, 30)
        Me.pnlLogFileLocation.TabIndex = 12
        '
        'lblLogFileLocation
        '
        Me.lblLogFileLocation.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLogFileLocation.Name = "lblLogFileLocation"
        Me.lblLogFileLocation.Size = New System.Drawing.Size(371, 30)
        Me.lblLogFileLocation.TabIndex = 0
        Me.lblLogFileLocation.Text = "(log file location)"
        '
        'ctlPane_General_ErrorReporting
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlLogFileLocation, Me.chkDebugTrace, Me.lblTrace, Me.Text1, Me.Label3, Me.chkLogging, Me.chkReportErrors, Me.Label2, Me.Label1})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_General_ErrorReporting"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.pnlLogFileLocation.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkDebugTrace As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents chkReportErrors As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogging As System.Windows.Forms.CheckBox
    Friend WithEvents lblTrace As System.Windows.Forms.Label
    Friend WithEvents lblLogFileLocation As System.Windows.Forms.Label
    Friend WithEvents pnlLogFileLocation As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
