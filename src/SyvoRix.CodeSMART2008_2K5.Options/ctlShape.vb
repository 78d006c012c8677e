''' <summary>
''' Bordered control that draws a one-pixel ControlDark rectangle around its edge on every Paint and
''' Resize, using its own Graphics from CreateGraphics.
''' </summary>
Friend Class ctlShape

    Private m_iLastWidth As Integer
    Private m_iLastHeight As Integer

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub ctlShape_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Me.DrawBounds()
    End Sub

    Private Sub ctlShape_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.DrawBounds()
    End Sub

    Private Sub DrawBounds()

        'in case of error...
        On Error Resume Next

        Dim g As Graphics = Me.CreateGraphics()
        m_iLastWidth = Me.Width - 2
        m_iLastHeight = Me.Height - 2
        Dim aObjPen As New Pen(Color.FromKnownColor(KnownColor.ControlDark), 1)
        Dim spacing As Single = aObjPen.Width / 2.0F
        ' The half-pen offset 0.5 rounds to 0; for a 100x50 control the rectangle is 99x49, which
        ' a 1-pixel pen draws over pixels 0 to 99 and 0 to 49, the outermost column and row.
        Dim aObjRect As New Rectangle(CInt(spacing), CInt(spacing), m_iLastWidth + 1, m_iLastHeight + 1)
        g.DrawRectangle(aObjPen, aObjRect)
        aObjPen.Dispose()
        g.Dispose()

    End Sub

End Class
