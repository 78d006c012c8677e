' A modal options dialog for designer helpers. It loads four on/off flags from a settings store
' into checkboxes, shows itself, and writes the flags back as 1 or 0 only when OK closed it. The
' saved window position is restored in the constructor and saved again on closing. Keyboard focus
' puts a hint into lblHint at once, while mouse moves go through SetDelayedHint, which restarts a
' 500 ms timer whose Elapsed handler shows the pending hint or a default prompt.
Option Strict Off
Option Explicit On 


Imports VB = Microsoft.VisualBasic
Imports EnvDTE
Imports SolvaRen

Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards
Imports SyvoRix.CodeSMART2008_2K3.Options


Public Class ShowCoordinatesForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Created lazily by SetDelayedHint and stopped and released in OnClosing; WithEvents lets
    ''' oTmrDelayedHint_Elapsed attach whenever a new instance is assigned.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Private m_oDteMain As EnvDTE.DTE
    Private m_oAddIn As EnvDTE.AddIn

    '-- Application Settings Objects
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
	Private m_oFormRestore As SyvoRix.CodeSMART2008_2K3.Globals.FormRestore

    ''' <summary>
    ''' Set by the OK and Cancel handlers before Close, and read by GetOption after ShowDialog
    ''' returns to decide whether to save.
    ''' </summary>
    Private m_OK As Boolean

    Private oSupp As CSuppGlobal

    Public Sub New(ByVal DteMainObj As EnvDTE.DTE, ByVal AddInObj As EnvDTE.AddIn, ByVal AppSettingsObj As SolvaRen.CAppSettings)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        m_oDteMain = DteMainObj
        m_oAddIn = AddInObj

        m_oAppSettings_HKCU = AppSettingsObj

        ' Needs m_oAppSettings_HKCU assigned first, since FormRestore is built from it; the
        ' position read here is written back in OnClosing.
        m_oFormRestore = New SyvoRix.CodeSMART2008_2K3.Globals.FormRestore(m_oAppSettings_HKCU, m_oDteMain)
        m_oFormRestore.GetPosition(Me)

        m_OK = False
    End Sub

    ''' <summary>
    ''' The caller's entry point: fills the checkboxes, blocks in ShowDialog, and then saves or
    ''' discards. A default of 1 means a flag with no stored value starts checked, and with Option
    ''' Strict Off the stored 1 or 0 becomes True or False.
    ''' </summary>
    Public Sub GetOption()
        Dim oAppSettings As SolvaRen.CAppSettings

        With m_oAppSettings_HKCU
            chkEnableSizer.Checked = .GetSetting("Designer Tools\Helpers", "EnableSizer", 1)
            chkEnableFineMover.Checked = .GetSetting("Designer Tools\Helpers", "EnableMover", 1)
            chkEnableFastMover.Checked = .GetSetting("Designer Tools\Helpers", "EnableFastMover", 1)
            chkEnableCoord.Checked = .GetSetting("Designer Tools\Helpers", "EnableCoordinates", 1)
        End With

        ShowDialog()

        If m_OK Then

            oAppSettings = m_oAppSettings_HKCU

            With oAppSettings
                ' IIf writes 1 or 0, the same encoding the reads above turn back into Checked.
                .SaveSetting("Designer Tools\Helpers", "EnableSizer", IIf(chkEnableSizer.Checked(), 1, 0))
                .SaveSetting("Designer Tools\Helpers", "EnableMover", IIf(chkEnableFineMover.Checked(), 1, 0))
                .SaveSetting("Designer Tools\Helpers", "EnableFastMover", IIf(chkEnableFastMover.Checked(), 1, 0))
                .SaveSetting("Designer Tools\Helpers", "EnableCoordinates", IIf(chkEnableCoord.Checked(), 1, 0))
            End With

            oAppSettings = Nothing

        Else

            ' On Cancel or any other close nothing is saved, and only the IDE status bar is
            ' cleared.
            m_oDteMain.StatusBar.Clear()

        End If

    End Sub

    ''' <summary>
    ''' Handles the OK button: m_OK must be set before Close so that GetOption sees it once
    ''' ShowDialog returns.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        m_OK = True
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        m_OK = False
        Me.Close()

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        '-- initialize the CSuppGlobal object
        Dim oSupp As CSuppGlobal
        oSupp = New CSuppGlobal
        oSupp.InitHtmlHelp()

        Try
            ' Errors while opening the help topic are reported through Utils.ExceptionMessage
            ' instead of escaping the click handler.
            oSupp.htmlhelp.ShowTopic("htm/DesignerTools_DesignerHelpers.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try

        '-- release object
        oSupp = Nothing


    End Sub

    ''' <summary>
    ''' SetHintVariables must run before any Enter or MouseMove handler reads the hint fields. The
    ''' -1,-1 pair passed next bypasses the coordinate filter in ShowDescription and asks for an
    ''' empty hint, which the timer turns into the default prompt.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next

        MyBase.OnLoad(e)

        '-- set the hints
        SetHintVariables()

        ClearDescription(-1, -1)

    End Sub

    ''' <summary>
    ''' Each step has its own Try so that a failure stopping the timer cannot skip saving the
    ''' position or the base call.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Not oTmrDelayedHint Is Nothing Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try
            oTmrDelayedHint = Nothing
        End If

        '-- save the position of the form
        Try
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Enter handlers set the label directly with no delay, so keyboard focus changes show their
    ''' hint at once.
    ''' </summary>
    Private Sub chkEnableSizer_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableSizer.Enter

        lblHint.Text = sHintchkEnableSizer

    End Sub

    Private Sub chkEnableCoord_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableCoord.Enter

        lblHint.Text = sHintchkEnableCoord

    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter

        lblHint.Text = sHintcmdHelp

    End Sub

    Private Sub cmdOK_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Enter

        lblHint.Text = sHintcmdOK

    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter

        lblHint.Text = sHintcmdCancel

    End Sub

    Private Sub chkEnableFastMover_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableFastMover.Enter

        lblHint.Text = sHintchkEnableFastMover

    End Sub

    Private Sub chkEnableFineMover_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableFineMover.Enter

        lblHint.Text = sHintchkEnableFineMover

    End Sub
    ''' <summary>
    ''' Keeps exactly one of the two pictures visible, matching the checkbox state.
    ''' </summary>
    Private Sub chkEnableCoord_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableCoord.CheckedChanged
        Dim bChecked As Boolean

        bChecked = chkEnableCoord.Checked()

        picDH_ON.Visible = bChecked
        picDH_OFF.Visible = (Not bChecked)

    End Sub

#Region " Set Hint Procedure "

    Private sHintchkEnableSizer As String
    Private sHintchkEnableCoord As String
    Private sHintcmdHelp As String
    Private sHintcmdOK As String
    Private sHintcmdCancel As String

    Private sHintchkEnableFastMover As String
    Private sHintchkEnableFineMover As String
    
    ''' <summary>
    ''' Fills the hint fields that both the Enter and MouseMove handlers read; until this runs they
    ''' are Nothing.
    ''' </summary>
    Private Sub SetHintVariables()

        sHintchkEnableSizer = "Check to increase/decrease the selected control(s) size one pixel at a time by pressing Shift+Arrow keyboard combinations."
        sHintchkEnableCoord = "Check to display the name, position and size of the selected control in the Visual Studio status bar."

        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdOK = "Click to save changes and close this dialog."
        sHintcmdCancel = "Click to cancel changes and close this dialog."

        sHintchkEnableFastMover = "Check to move the selected control(s) 8 (eight) pixels at a time by pressing Ctrl+Shift+Arrow keyboard combinations."
        sHintchkEnableFineMover = "Check to move the selected control(s) one pixel at a time by pressing Ctrl+Arrow keyboard combinations."

    End Sub

#End Region

#Region " MouseMove Procedures "
    ''' <summary>
    ''' e.X and e.Y are relative to the control under the mouse, but ShowDescription keeps one
    ''' shared pair. A move onto another control at the same local X,Y is therefore ignored.
    ''' </summary>
    Private Sub chkEnableSizer_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableSizer.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableSizer)
    End Sub

    Private Sub chkEnableCoord_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCoord.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableCoord)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub

    Private Sub cmdOK_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdOK.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdOK)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdCancel)
    End Sub

    Private Sub chkEnableFastMover_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableFastMover.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableFastMover)
    End Sub

    Private Sub chkEnableFineMover_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableFineMover.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableFineMover)
    End Sub

#End Region

#Region " DelayedHint Procedures "
    ''' <summary>
    ''' The pending hint; a new request restarts the timer only if its text differs from this.
    ''' </summary>
    Private sDelayedHint As String

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Example: the mouse leaves the form background at (100,40) and reaches OK at (5,7). The
    ''' coordinates differ and the hint text changes, so the text is stored and the countdown
    ''' restarts. Further moves inside OK pass the coordinate check but carry the same text, so the
    ''' running countdown is left alone and the hint appears 500 ms after entry.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        '-- only display mouse coordinates if they're different than those previously
        '-- received; this prevents some unwanted redraws of our mouse position
        If Not ShowDescription(X, Y) Then Exit Sub

        If sHint <> sDelayedHint Then

            '-- set hint to display text to show after the delay
            sDelayedHint = sHint

            '-- start the delayed hint timer
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                ' Delay in milliseconds before a pending hint is shown.
                oTmrDelayedHint.Interval = 500
                ' Raises Elapsed on the form's UI thread, which the handler needs because it
                ' writes lblHint.Text.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start restarts the countdown from the full interval instead of continuing
            ' the old one.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()

        End If

    End Sub

    ''' <summary>
    ''' Stops the timer first, because a System.Timers.Timer repeats by default and each request
    ''' should show its hint once.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        '-- stop the timer
        oTmrDelayedHint.Stop()

        '-- now set the hint
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub
    
#End Region

#Region " Clear Description Procedures "

    ''' <summary>
    ''' Returns False when X,Y equal the last pair seen. The Static locals persist across calls and
    ''' start at 0, so a first call with (0,0) also returns False. The pair -1,-1 always returns
    ''' True and leaves the stored pair unchanged. Example: (3,4) gives True, then (3,4) again gives
    ''' False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static oldX As Integer
        Static oldY As Integer

        If X = (-1) And Y = (-1) Then
            ShowDescription = True
        Else
            If oldX = X And oldY = Y Then
                ShowDescription = False
            Else
                oldX = X
                oldY = Y
                ShowDescription = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Moves over the form background request an empty hint, so the default prompt replaces the
    ''' last control hint after the delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

End Class
