''' <summary>
''' On resize, GroupBox1 is pushed past the control's top and right edges, so only its left and
''' bottom borders show. Errors while setting its bounds are ignored.
''' </summary>
Public Class CtlSemiAccolade

    Private Sub CtlSemiAccolade_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim sz As Size = Me.Size

        Try
            GroupBox1.SetBounds(2, -10, sz.Width + 10, sz.Height)
        Catch
        End Try

    End Sub

End Class
