' Draws a one-pixel border in the system ControlDark colour around the control on every paint and
' resize, using a Graphics made from the control rather than the one the paint event supplies.
Option Strict Off
Option Explicit On

Public Class ctlShape

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private m_iLastWidth As Integer
    Private m_iLastHeight As Integer

    Private Sub ctlShape_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        DrawBounds()
    End Sub

    Private Sub ctlShape_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        DrawBounds()
    End Sub

    Private Sub DrawBounds()
        On Error Resume Next
        Dim oForeGround As System.Drawing.Graphics
        Dim oPen As System.Drawing.Pen
        Dim oRectNet As System.Drawing.Rectangle

        oForeGround = CreateGraphics

        ' DrawRectangle's outline reaches one pixel past its size, so a 100x50 control gives a
        ' 99x49 rectangle whose edges sit on pixels 0 and 99, 0 and 49.
        m_iLastWidth = Me.Width - 2
        m_iLastHeight = Me.Height - 2

        oPen = New System.Drawing.Pen(System.Drawing.SystemColors.ControlDark)
        oRectNet = New System.Drawing.Rectangle(0, 0, m_iLastWidth + 1, m_iLastHeight + 1)
        oForeGround.DrawRectangle(oPen, oRectNet)
        oPen.Dispose()
        oForeGround.Dispose()
    End Sub
End Class
