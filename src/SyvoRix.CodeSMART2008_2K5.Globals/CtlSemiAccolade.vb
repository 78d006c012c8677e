''' <summary>
''' On each resize, places GroupBox1 at x 2, y -10, ten pixels wider than the control, so its top
''' and right edges fall outside the control; errors from setting the bounds are ignored.
''' </summary>
Public Class CtlSemiAccolade

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub CtlSemiAccolade_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Dim sizSA As System.Drawing.Size = Me.Size
        Try
            Me.GroupBox1.SetBounds(2, -10, (sizSA.Width + 10), sizSA.Height)
        Catch
        End Try
    End Sub

End Class
