' Dialog for choosing two colors, kept as Win32 integer colors and shown both as label text and as
' clickable swatches that open a color picker. Callers must call Init before showing the form,
' because OnLoad builds the position helper from the settings and DTE2 passed there. After the
' form closes, callers read bOK and then the EolColor and HSpotColor properties. The window
' position is restored on load and saved on closing.
Imports EnvDTE80
Imports System.ComponentModel
Imports DraraRen

Public Class FColors
    Inherits Form

    Private m_oFormRestore As FormRestore
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_dteMain As DTE2
    ''' <summary>
    ''' Win32 color order puts red in the low byte, so pure red is held as 255 and pure blue as
    ''' 16711680; ColorTranslator converts both ways.
    ''' </summary>
    Private m_intHSpotColor As Integer, m_intEolColor As Integer
    ''' <summary>
    ''' Set only by the OK button, so Cancel or the window's close box leaves it False even if
    ''' colors were picked.
    ''' </summary>
    Private m_bOk As Boolean

    Public Sub Init(ByVal EolColor As Integer, ByVal HSpotColor As Integer, ByVal oAppHKCU As CAppSettings, ByVal dteMain As DTE2)
        m_oAppSettings_HKCU = oAppHKCU
        m_dteMain = dteMain

        m_intEolColor = EolColor
        m_intHSpotColor = HSpotColor

        ' Each label previews its color and the matching swatch copies the label's color.
        lblHotSpot.ForeColor = ColorTranslator.FromWin32(m_intHSpotColor)
        lblProcessAllItemsByVal.ForeColor = ColorTranslator.FromWin32(m_intEolColor)
        picHSpot.BackColor = lblHotSpot.ForeColor
        picEOL.BackColor = lblProcessAllItemsByVal.ForeColor
    End Sub
    Public Sub Shutdown()

    End Sub

    Public ReadOnly Property bOK() As Boolean
        Get
            Return m_bOk
        End Get
    End Property
    Public Property EolColor() As Integer
        Get
            Return m_intEolColor
        End Get
        Set(ByVal value As Integer)
            m_intEolColor = value
        End Set
    End Property
    Public Property HSpotColor() As Integer
        Get
            Return m_intHSpotColor
        End Get
        Set(ByVal value As Integer)
            m_intHSpotColor = value
        End Set
    End Property

    Private Sub picEOL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picEOL.Click
        ' The picker opens on the current color; a non-OK result leaves both the field and the
        ' previews unchanged.
        colorDialog1.Color = ColorTranslator.FromWin32(m_intEolColor)

        If colorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_intEolColor = ColorTranslator.ToWin32(colorDialog1.Color)

            picEOL.BackColor = ColorTranslator.FromWin32(m_intEolColor)
            lblProcessAllItemsByVal.ForeColor = picEOL.BackColor
        End If
    End Sub

    Private Sub picHSpot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picHSpot.Click
        colorDialog1.Color = ColorTranslator.FromWin32(m_intHSpotColor)

        If colorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_intHSpotColor = ColorTranslator.ToWin32(colorDialog1.Color)

            picHSpot.BackColor = ColorTranslator.FromWin32(m_intHSpotColor)
            lblHotSpot.ForeColor = picHSpot.BackColor
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_bOk = True

        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)

        AutoScaleMode = System.Windows.Forms.AutoScaleMode.None

        m_oFormRestore.GetPosition(Me)
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        Try
            ' A failure to save the position is swallowed, so the form still closes.
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch
        End Try
    End Sub

End Class
