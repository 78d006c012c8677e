Option Explicit On 
Option Strict On

Partial Public Class CtlSemiAccolade

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  Private Sub CtlSemiAccolade_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    Dim pSize As Size

    pSize = Me.Size
    Try
      ' The top of the frame sits above the control and the right edge extends past it, so only
      ' part of the frame shows. At 34x111 the bounds are (2,-10,44,111).
      Me.GroupBox1.SetBounds(2, -10, pSize.Width + 10, pSize.Height)
    Catch ex As Exception
    End Try
  End Sub

End Class
