''' <summary>
''' Draws a one-pixel border in the system's dark control colour around the control's edge. Paint
''' and Resize both call DrawBounds, and Resize invalidates the control first so the old border is
''' redrawn. Example: a 100 by 40 control draws a 99 by 39 rectangle ending on its last pixel column
''' and row.
''' </summary>
Public Class ctlShape

#Region " Private Members "

	Private m_iLastWidth As Integer
	Private m_iLastHeight As Integer

#End Region

#Region " UserControl Methods "

	Private Sub ctlShape_Paint(ByVal sender As Object, _
										ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

		DrawBounds()

	End Sub

	Private Sub ctlShape_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

		Me.Invalidate()
		DrawBounds()

	End Sub

#End Region

#Region " Private Methods "

	Private Sub DrawBounds()

		Dim g As Graphics
		Dim aRect As Rectangle
		Dim p As Pen

		On Error Resume Next

		g = Me.CreateGraphics()

		m_iLastWidth = Me.Width - 2
		m_iLastHeight = Me.Height - 2

		p = New Pen(System.Drawing.SystemColors.ControlDark)
		aRect = New Rectangle(0, 0, m_iLastWidth + 1, m_iLastHeight + 1)

		g.DrawRectangle(p, aRect)

		p.Dispose()
		g.Dispose()

	End Sub

#End Region

End Class
