Public Class ctlShape

#Region " Vars "
	Private m_iLastWidth As Int32
	Private m_iLastHeight As Int32
#End Region

#Region "Methods"

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Private Sub ctlShape_Paint( ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs ) Handles MyBase.Paint

		DrawBounds()

	End Sub

	Private Sub ctlShape_Resize( ByVal sender As Object, ByVal e As System.EventArgs ) Handles MyBase.Resize

		Me.Invalidate()
		DrawBounds()

	End Sub

	''' <summary>
	''' The rectangle is Width-1 by Height-1 because DrawRectangle covers one pixel past its
	''' size. At 174x85 the frame spans pixels 0-173 and 0-84.
	''' </summary>
	Private Sub DrawBounds()
		On Error Resume Next
		Dim gTemp As Graphics = Me.CreateGraphics()

		m_iLastWidth = (Me.Width - 2)
		m_iLastHeight = (Me.Height - 2)

		' Draw the new frame.
		Dim pTemp As New Pen( System.Drawing.SystemColors.ControlDark )
		gTemp.DrawRectangle( pTemp, New Rectangle( 0, 0, ( m_iLastWidth + 1 ), ( m_iLastHeight + 1 ) ) )
		pTemp.Dispose()
		gTemp.Dispose()
	End Sub

#End Region

End Class
