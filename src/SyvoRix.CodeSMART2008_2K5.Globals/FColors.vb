''' <summary>
''' A dialog for picking two colors, each kept as a Win32 integer color and previewed as a picture
''' box fill and a sample label's text color. Init must run before the form is shown, because it
''' seeds both previews and stores the settings object and DTE that OnLoad hands to FormRestore.
''' Clicking either picture box opens the shared color dialog at the current value and, on OK,
''' updates that field and both previews. After the form closes, the caller checks bOK to tell OK
''' from Cancel, then reads EolColor and HSpotColor.
''' </summary>
Public Class FColors
    Private m_oFormRestore As FormRestore
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
    Private m_dteMain As EnvDTE.DTE

    Private m_intHSpotColor As Integer
    Private m_intEolColor As Integer
    ''' <summary>
    ''' Set only by btnOK, so closing with Cancel or the window's close box leaves it False.
    ''' </summary>
    Private m_bOk As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub Init( _
        ByVal EolColor As Integer, _
        ByVal HSpotColor As Integer, _
        ByVal oAppHKCU As CyvaTor.CAppSettings, _
        ByVal dteMain As EnvDTE.DTE)

        m_oAppSettings_HKCU = oAppHKCU
        m_dteMain = dteMain
        m_intEolColor = EolColor
        m_intHSpotColor = HSpotColor

        ' Win32 colors are COLORREF integers in 0x00BBGGRR order, so 255 converts to pure red.
        lblHotSpot.ForeColor = ColorTranslator.FromWin32(m_intHSpotColor)
        lblProcessAllItemsByVal.ForeColor = ColorTranslator.FromWin32(m_intEolColor)

        ' The picture boxes copy the label colors so both previews show the same stored value.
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
        Set(ByVal Value As Integer)
            m_intEolColor = Value
        End Set
    End Property

    Public Property HSpotColor() As Integer
        Get
            Return m_intHSpotColor
        End Get
        Set(ByVal Value As Integer)
            m_intHSpotColor = Value
        End Set
    End Property

    Private Sub picEOL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picEOL.Click

        colorDialog1.Color = ColorTranslator.FromWin32(m_intEolColor)

        If colorDialog1.ShowDialog() = DialogResult.OK Then
            ' ToWin32 drops the alpha channel, so the stored integer converts back exactly on the
            ' next click.
            m_intEolColor = ColorTranslator.ToWin32(colorDialog1.Color)
            picEOL.BackColor = ColorTranslator.FromWin32(m_intEolColor)
            lblProcessAllItemsByVal.ForeColor = picEOL.BackColor
        End If

    End Sub

    Private Sub picHSpot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picHSpot.Click

        colorDialog1.Color = ColorTranslator.FromWin32(m_intHSpotColor)

        If colorDialog1.ShowDialog() = DialogResult.OK Then
            m_intHSpotColor = ColorTranslator.ToWin32(colorDialog1.Color)
            picHSpot.BackColor = ColorTranslator.FromWin32(m_intHSpotColor)
            lblHotSpot.ForeColor = picHSpot.BackColor
        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        m_bOk = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    '+++ Move this Form’s position according to the previous setting
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)


        ' FormRestore is built here, not in New, because its settings and DTE arrive later through
        ' Init.
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        AutoScaleMode = Windows.Forms.AutoScaleMode.None
        m_oFormRestore.GetPosition(Me)
        MyBase.OnLoad(e)
    End Sub

    '+++ Save this Form’s position before closing
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        '+++ Save position
        Try
            ' A failed save is ignored so that it cannot keep the form from closing.
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try

        '+++ Clear FormRestore
        m_oFormRestore = Nothing

        '-- Call MyBase.OnClosing finally
        Try
            MyBase.OnClosing(e)
        Catch
        End Try

    End Sub
End Class
