Partial Public Class ctlShape

    Private components As System.ComponentModel.IContainer

    '---------------------------------------------------------------------------------------
    ' Procedure : Dispose
    '---------------------------------------------------------------------------------------
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.components Is Nothing Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

	'---------------------------------------------------------------------------------------
	' Procedure : InitializeComponent
	' Purpose   : Required method for Designer support
	'---------------------------------------------------------------------------------------
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.ForeColor = System.Drawing.SystemColors.ControlDark
		Me.Name = "ctlShape"
		Me.Size = New System.Drawing.Size(174, 85)

	End Sub

End Class
