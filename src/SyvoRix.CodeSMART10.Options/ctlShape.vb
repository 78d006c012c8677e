''' <summary>
''' Draws a one-pixel border in the system ControlDark colour around the control's edge on every
''' Paint and Resize, using a Graphics object it creates itself rather than the one Paint supplies.
''' The last width and height are stored minus two, and any drawing error is skipped.
''' </summary>
Friend Class ctlShape
    Private m_iLastWidth As Integer
    Private m_iLastHeight As Integer

    Private Sub ctlShape_Paint( _
      ByVal sender As Object, _
      ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        DrawBounds()

    End Sub

    Private Sub ctlShape_Resize( _
      ByVal sender As Object, _
      ByVal e As System.EventArgs) Handles Me.Resize

        DrawBounds()

    End Sub


    Private Sub DrawBounds()


        On Error Resume Next

        Dim g As System.Drawing.Graphics = Me.CreateGraphics()

        m_iLastWidth = Me.Width - 2
        m_iLastHeight = Me.Height - 2

        Dim p As New Pen([System].Drawing.SystemColors.ControlDark)
        ' DrawRectangle spans width plus one pixel, so a 174-wide control draws 173 wide, reaching
        ' column 173, the last visible one.
        Dim rec As New Rectangle(0, 0, m_iLastWidth + 1, m_iLastHeight + 1)
        g.DrawRectangle(p, rec)
        p.Dispose()
        g.Dispose()


    End Sub


End Class
