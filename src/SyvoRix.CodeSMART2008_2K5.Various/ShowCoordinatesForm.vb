' A modal options dialog for four designer-helper switches stored under "Designer Tools\Helpers".
' GetOption loads the settings into check boxes, shows the form and writes them back as 1 or 0
' only if OK closed it. Cancel clears the DTE status bar instead. A hint label explains each
' control: focus sets the text at once, while mouse movement goes through SetDelayedHint, which
' restarts a 500 ms timer whose Elapsed handler shows the text. The form's position is restored on
' Load and saved in OnClosing through a Globals.FormRestore built from the settings object and
' DTE.
Option Strict Off
Option Explicit On

Imports EnvDTE
Imports CyvaTor

Public Class ShowCoordinatesForm

#Region "Local variables"

    ''' <summary>
    ''' Used to clear the status bar on cancel and to build the form-restore helper.
    ''' </summary>
    Private m_oDteMain As DTE
    Private m_oAddIn As AddIn

    ''' <summary>
    ''' GetOption reads and writes through this, and the Load handler passes it to FormRestore, so
    ''' it must be supplied through the second constructor.
    ''' </summary>
    Private m_oAppSettings_HKCU As CAppSettings
    ''' <summary>
    ''' Created in the Load handler and released in OnClosing after the position is saved.
    ''' </summary>
    Private m_oFormRestore As Globals.FormRestore

    ''' <summary>
    ''' GetOption reads this after ShowDialog returns. Only the OK handler sets it True, so any
    ''' other way of closing the form counts as cancel.
    ''' </summary>
    Private m_OK As Boolean
    Private oSupp As CSuppGlobal
#End Region

    ''' <summary>
    ''' Sets neither DTE nor settings, so GetOption and the Load handler need the other constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The runtime constructor; both references are needed before the form loads.
    ''' </summary>
    Public Sub New(ByVal DteMainObj As DTE, ByVal AddInObj As AddIn, ByVal AppSettingsObj As CAppSettings)
        MyBase.new()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_oDteMain = DteMainObj
        m_oAddIn = AddInObj

        ' Set a local reference to the AppSettings object passed in
        m_oAppSettings_HKCU = AppSettingsObj

        m_OK = False

    End Sub


    ''' <summary>
    ''' Reads the four settings, shows the dialog and, only on OK, saves them back. The call blocks
    ''' until the form closes.
    ''' </summary>
    Public Sub GetOption()

        With m_oAppSettings_HKCU
            ' The default System.Convert.ToInt32(True) is 1, so a setting that was never saved
            ' reads back as checked.
            chkEnableSizer.Checked = CBool(.GetSetting("Designer Tools\Helpers", "EnableSizer", _
                System.Convert.ToInt32(True)))
            chkEnableFineMover.Checked = CBool(.GetSetting("Designer Tools\Helpers", "EnableMover", _
                System.Convert.ToInt32(True)))
            chkEnableFastMover.Checked = CBool(.GetSetting("Designer Tools\Helpers", "EnableFastMover", _
                System.Convert.ToInt32(True)))
            chkEnableCoord.Checked = CBool(.GetSetting("Designer Tools\Helpers", "EnableCoordinates", _
                System.Convert.ToInt32(True)))
        End With

        ' The dialog is modal, so the settings below are read only after it has gone away. m_OK
        ' must be set by the button handlers before the form closes.
        Me.ShowDialog()


        If m_OK Then
            With m_oAppSettings_HKCU
                ' IIf stores 1 or 0, which CBool turns back into True or False on the next
                ' GetOption.
                .SaveSetting("Designer Tools\Helpers", "EnableSizer", _
                    IIf(chkEnableSizer.Checked, 1, 0))
                .SaveSetting("Designer Tools\Helpers", "EnableMover", _
                    IIf(chkEnableFineMover.Checked, 1, 0))
                .SaveSetting("Designer Tools\Helpers", "EnableFastMover", _
                    IIf(chkEnableFastMover.Checked, 1, 0))
                .SaveSetting("Designer Tools\Helpers", "EnableCoordinates", _
                    IIf(chkEnableCoord.Checked, 1, 0))
            End With
        Else
            ' The cancel path saves nothing and only clears the Visual Studio status bar.
            m_oDteMain.StatusBar.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Wired to cmdOK despite its name. It marks the result accepted before closing, so GetOption
    ''' saves.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        m_OK = True
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        m_OK = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' A fresh help helper is made on each click, and any error showing the topic is reported
    ''' instead of thrown.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim oSupp As CSuppGlobal
        oSupp = New CSuppGlobal
        oSupp.InitHtmlHelp()
        Try
            oSupp.htmlhelp.ShowTopic("htm/DesignerTools_DesignerHelpers.htm")
        Catch exc As Exception
            Globals.Utils.ExceptionMessage("Exception while looking for help.", exc)
        End Try
        oSupp = Nothing
    End Sub


    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        ' Errors during hint setup are ignored so the dialog still opens.
        On Error Resume Next

        ' The base call raises Load, so the position restore in the Load handler runs before the
        ' hints are set.
        MyBase.OnLoad(e)

        SetHintVariables()
        ' The -1, -1 pair skips the position filter in ShowDescription.
        ClearDescription(-1, -1)

    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' The timer is stopped first so Elapsed cannot fire into a closing form.
        If (Not oTmrDelayedHint Is Nothing) Then
            Try
                oTmrDelayedHint.Stop()
            Catch
                ' Suppress any error - used to prevent possible endless error condition
            End Try
            oTmrDelayedHint = Nothing
        End If

        ' Each step has its own Try so that one failure does not stop the later ones or the base
        ' call.
        Try
            m_oFormRestore.SavePosition(Me)
        Catch
            ' Suppress any error - used to prevent possible endless error condition
        End Try

        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch
            ' Suppress any error - used to prevent possible endless error condition
        End Try

    End Sub

    ''' <summary>
    ''' Focus shows the hint at once, with no timer delay.
    ''' </summary>
    Private Sub chkEnableSizer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableSizer.Enter
        lblHint.Text = sHintchkEnableSizer
    End Sub

    Private Sub chkEnableCoord_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableCoord.Enter
        lblHint.Text = sHintchkEnableCoord
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdOK_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Enter
        lblHint.Text = sHintcmdOK
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private Sub chkEnableFastMover_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableFastMover.Enter
        lblHint.Text = sHintchkEnableFastMover
    End Sub

    Private Sub chkEnableFineMover_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableFineMover.Enter
        lblHint.Text = sHintchkEnableFineMover
    End Sub

    ''' <summary>
    ''' Shows one of the two pictures to match the coordinates setting.
    ''' </summary>
    Private Sub chkEnableCoord_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableCoord.CheckedChanged
        Dim blnEnabled As Boolean

        blnEnabled = chkEnableCoord.Checked
        picDH_ON.Visible = blnEnabled
        picDH_OFF.Visible = Not blnEnabled
    End Sub

    ''' <summary>
    ''' Created lazily in SetDelayedHint. SynchronizingObject = Me runs Elapsed on the UI thread, so
    ''' it can set lblHint.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' The pending hint. An empty value makes Elapsed show the default prompt.
    ''' </summary>
    Private sDelayedHint As String

    Private sHintchkEnableSizer As String
    Private sHintchkEnableCoord As String
    Private sHintcmdHelp As String
    Private sHintcmdOK As String
    Private sHintcmdCancel As String
    Private sHintchkEnableFastMover As String
    Private sHintchkEnableFineMover As String

    ''' <summary>
    ''' Called from OnLoad, before any focus or mouse handler can read these fields.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkEnableSizer = "Check to increase/decrease the selected control(s) size one pixel at a time by " & _
            "pressing Shift+Arrow keyboard combinations."
        sHintchkEnableCoord = "Check to display the name, position and size of the selected control in the " & _
            "Visual Studio status bar."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdOK = "Click to save changes and close this dialog."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintchkEnableFastMover = "Check to move the selected control(s) 8 (eight) pixels at a time by pressing " & _
            "Ctrl+Shift+Arrow keyboard combinations."
        sHintchkEnableFineMover = "Check to move the selected control(s) one pixel at a time by pressing " & _
            "Ctrl+Arrow keyboard combinations."

    End Sub

    ''' <summary>
    ''' Each MouseMove handler passes coordinates relative to its own control, together with that
    ''' control's hint.
    ''' </summary>
    Private Sub chkEnableSizer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableSizer.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkEnableSizer)

    End Sub

    Private Sub chkEnableCoord_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCoord.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkEnableCoord)

    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdHelp)

    End Sub

    Private Sub cmdOK_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdOK.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdOK)

    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdCancel)

    End Sub

    Private Sub chkEnableFastMover_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableFastMover.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkEnableFastMover)

    End Sub

    Private Sub chkEnableFineMover_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableFineMover.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkEnableFineMover)

    End Sub


    ''' <summary>
    ''' Queues an empty hint, so after the delay the default prompt replaces any control hint.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y)

    End Sub

    ''' <summary>
    ''' Moving from OK to Cancel changes the pending hint and restarts the timer, so Cancel's text
    ''' appears 500 ms later. Further moves inside Cancel keep the same hint and do not restart it,
    ''' so the first countdown still fires.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' Special case - X & Y bypass current position checking
        If Not ShowDescription(X, Y) Then
            Exit Sub
        End If

        ' See if this is the mouse being over the same object we already have the new hint for...
        If sHint = sDelayedHint Then
            ' ...if yes, do nothing - hint for this object is already set...
        Else
            ' ...if no, reset hint for the new object (could already even be cleared)...
            sDelayedHint = sHint
            ' ...and set new delay
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start resets the countdown, so the hint appears only after the mouse
            ' settles on one target for the full interval.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub


    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes the auto-resetting timer fire once per restart.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
            Exit Sub
        End If
        lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
    End Sub

    ''' <summary>
    ''' One pair shared by the form and every control, though each reports coordinates in its own
    ''' space.
    ''' </summary>
    Private m_iLastX As Integer
    Private m_iLastY As Integer

    ''' <summary>
    ''' Returns False when the position equals the last one recorded, which filters out repeated
    ''' MouseMove events. For example, (10,5) followed again by (10,5) returns False. The -1, -1
    ''' pair always returns True and leaves the recorded position unchanged.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If (X = -1 And Y = -1) Then
            Return True
        End If

        If (X = m_iLastX And Y = m_iLastY) Then
            Return False
        Else
            m_iLastX = X
            m_iLastY = Y
            Return True
        End If
    End Function


    ''' <summary>
    ''' The helper is created here and reused by OnClosing to save the position.
    ''' </summary>
    Private Sub ShowCoordinatesForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Restore form last position/size
        m_oFormRestore = New Globals.FormRestore(m_oAppSettings_HKCU, m_oDteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

    ''' <summary>
    ''' Mouse moves over the form's own surface, outside the controls, queue the default prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Clear the hint area every time we have not hit a control here.
        ClearDescription(e.X, e.Y)
    End Sub
End Class
