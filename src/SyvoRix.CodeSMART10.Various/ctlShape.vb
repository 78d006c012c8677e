' User control that outlines its own edge with a one-pixel line in the system ControlDark color,
' redrawing the outline through DrawBounds on every paint and again on every resize.
Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic


Partial Public Class ctlShape
    Inherits System.Windows.Forms.UserControl

    Private m_iLastWidth As Integer
    Private m_iLastHeight As Integer

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

	'---------------------------------------------------------------------------------------
	' Procedure : ctlShape_Paint
	'---------------------------------------------------------------------------------------
	Private Sub ctlShape_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

		DrawBounds()

	End Sub

	'---------------------------------------------------------------------------------------
	' Procedure : ctlShape_Resize
	'---------------------------------------------------------------------------------------
	Private Sub ctlShape_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

		' Resizing a UserControl does not raise Paint by default, so the control is invalidated and the border redrawn here.
		Me.Invalidate()
		DrawBounds()

	End Sub

	'---------------------------------------------------------------------------------------
	' Procedure : DrawBounds
	'---------------------------------------------------------------------------------------
	Private Sub DrawBounds()
		' Drawing errors are ignored, so the paint and resize handlers never raise an error from
		' here.
		On Error Resume Next

		Dim oG As Drawing.Graphics
		Dim oP As Drawing.Pen
		Dim [oR] As Drawing.Rectangle

		oG = Me.CreateGraphics()

		m_iLastWidth = Me.Width - 2
		m_iLastHeight = Me.Height - 2

		oP = New Drawing.Pen(Drawing.SystemColors.ControlDark)
		' For a 100 by 50 control the stored sizes are 98 and 48 and the rectangle is 99 by 49, so
		' DrawRectangle puts its right and bottom lines on the last pixel column and row, at x 99
		' and y 49.
		[oR] = New Drawing.Rectangle(0, 0, m_iLastWidth + 1, m_iLastHeight + 1)

		oG.DrawRectangle(oP, [oR])

		oP.Dispose()
		oG.Dispose()

	End Sub

End Class
