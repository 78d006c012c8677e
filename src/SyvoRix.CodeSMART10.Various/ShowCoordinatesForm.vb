' Lets the user switch four designer helper settings, kept under "Designer Tools\Helpers" in a
' CAppSettings store, and saves them only when the dialog is closed with OK. GetOption loads the
' checkboxes, shows the form modally and afterwards reads m_OK to decide between saving and
' clearing the DTE status bar. While the dialog is open, keyboard focus writes a control's hint to
' lblHint at once. Mouse movement goes through SetDelayedHint, which restarts a 500 ms timer whose
' Elapsed handler shows the pending hint or a default text. Window position is restored on Load
' and saved in OnClosing through FormRestore.
#Region "Option Statements"

Option Strict On
Option Explicit On

#End Region

#Region "Imports Statements"

Imports EnvDTE
Imports EnvDTE80
Imports DraraRen
Imports SyvoRix.CodeSMART10.Globals

#End Region

Public Class ShowCoordinatesForm

#Region "Member Variables"

    ''' <summary>
    ''' GetOption, the Load handler and the Cancel path use these fields, and only the
    ''' three-argument constructor sets them.
    ''' </summary>
    Private m_odteMain As DTE2
    Private m_oAddIn As AddIn
    Private m_oAppSettings_HKCU As DraraRen.CAppSettings
    Private m_oFormRestore As FormRestore
    ''' <summary>
    ''' Set True only by the OK handler; GetOption reads it after ShowDialog returns to choose
    ''' between saving and discarding.
    ''' </summary>
    Private m_OK As Boolean
    Dim oSupp As CSuppGlobal

#End Region

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(DteMainObj As DTE2, _
        AddInObj As AddIn, _
        AppSettingsObj As DraraRen.CAppSettings)

        InitializeComponent()

        m_odteMain = DteMainObj
        m_oAddIn = AddInObj
        m_oAppSettings_HKCU = AppSettingsObj
        m_OK = False
    End Sub

#End Region

#Region "Public Functions And Subs"
    Public Sub GetOption()

        With m_oAppSettings_HKCU
            ' CBool turns each stored value into a checkbox state, so a stored 0 reads as
            ' unchecked and any other number as checked.
            chkEnableSizer.Checked = CBool(.GetSetting("Designer Tools\Helpers", "EnableSizer", 1))
            chkEnableFineMover.Checked = CBool(.GetSetting("Designer Tools\Helpers", "EnableMover", 1))
            chkEnableFastMover.Checked = CBool(.GetSetting("Designer Tools\Helpers", "EnableFastMover", 1))
            chkEnableCoord.Checked = CBool(.GetSetting("Designer Tools\Helpers", "EnableCoordinates", 1))
        End With

        ' This blocks until the dialog is closed. Escape, Cancel and the
        ' close box all leave m_OK False.
        Me.ShowDialog()

        If m_OK Then
            With m_oAppSettings_HKCU
                ' IIf returns Object, so the CObj only passes that Object on; 1 or 0 is written so
                ' the values convert back through CBool in the loading block above.
                .SaveSetting("Designer Tools\Helpers", "EnableSizer", CObj(IIf(chkEnableSizer.Checked, 1, 0)))
                .SaveSetting("Designer Tools\Helpers", "EnableMover", CObj(IIf(chkEnableFineMover.Checked, 1, 0)))
                .SaveSetting("Designer Tools\Helpers", "EnableFastMover", CObj(IIf(chkEnableFastMover.Checked, 1, 0)))
                .SaveSetting("Designer Tools\Helpers", "EnableCoordinates", CObj(IIf(chkEnableCoord.Checked, 1, 0)))
            End With
        Else
            Me.m_odteMain.StatusBar.Clear()
        End If

    End Sub

#End Region

#Region "Local Subs And Functions"

    ''' <summary>
    ''' Wired to cmdOK despite its name; m_OK must be set before Close so GetOption sees it once
    ''' ShowDialog returns.
    ''' </summary>
    Private Sub cmdInsert_Click(sender As Object, _
        e As EventArgs) Handles cmdOK.Click

        m_OK = True
        Close()

    End Sub



    Private Sub cmdCancel_Click(sender As Object, _
        e As EventArgs) Handles cmdCancel.Click

        m_OK = False
        Close()

    End Sub

    ''' <summary>
    ''' A fresh local CSuppGlobal hides the field of the same name; only ShowTopic is guarded, so a
    ''' failure in InitHtmlHelp is not caught here.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, _
        e As EventArgs) Handles cmdHelp.Click

        Dim oSupp As New CSuppGlobal

        oSupp.InitHtmlHelp()
        Try
            oSupp.htmlhelp.ShowTopic("htm/DesignerTools_DesignerHelpers.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try

        oSupp = Nothing

    End Sub

    Protected Overrides Sub OnLoad(e As System.EventArgs)

        On Error Resume Next
        ' MyBase.OnLoad raises Load, so the position restore in the Load handler runs before the
        ' hint strings are filled.
        MyBase.OnLoad(e)

        SetHintVariables()
        ' The -1,-1 pair makes ShowDescription return True without storing coordinates; because VB
        ' compares an empty string equal to Nothing, no timer starts on this first call.
        ClearDescription(-1, -1)

    End Sub

    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)

        ' Stopping the timer keeps Elapsed from writing to lblHint while the form is closing;
        ' clearing the field makes any later SetDelayedHint build a new timer.
        If oTmrDelayedHint IsNot Nothing Then

            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try

            oTmrDelayedHint = Nothing
        End If

        ' Each closing step sits in its own empty Try so a failure in one still lets the base
        ' OnClosing run.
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
    ''' Focus from the keyboard shows the hint at once, bypassing the timer used for mouse hovers.
    ''' </summary>
    Private Sub chkEnableSizer_Enter(sender As Object, e As EventArgs) Handles chkEnableSizer.Enter
        lblHint.Text = sHintchkEnableSizer
    End Sub

    Private Sub chkEnableCoord_Enter(sender As Object, e As EventArgs) Handles chkEnableCoord.Enter
        lblHint.Text = sHintchkEnableCoord
    End Sub

    Private Sub cmdHelp_Enter(sender As Object, e As EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdOK_Enter(sender As Object, e As EventArgs) Handles cmdOK.Enter
        lblHint.Text = sHintcmdOK
    End Sub


    Private Sub cmdCancel_Enter(sender As Object, e As EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub


    Private Sub chkEnableFastMover_Enter(sender As Object, e As EventArgs) Handles chkEnableFastMover.Enter
        lblHint.Text = sHintchkEnableFastMover
    End Sub


    Private Sub chkEnableFineMover_Enter(sender As Object, e As EventArgs) Handles chkEnableFineMover.Enter
        lblHint.Text = sHintchkEnableFineMover
    End Sub

    ''' <summary>
    ''' Exactly one of the two pictures is visible, matching the coordinates checkbox.
    ''' </summary>
    Private Sub chkEnableCoord_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkEnableCoord.CheckedChanged
        Dim bValue As Boolean

        bValue = chkEnableCoord.Checked

        picDH_ON.Visible = bValue
        picDH_OFF.Visible = Not bValue
    End Sub

#End Region


#Region "Designer Helper Hints"

#Region "Hint String Variables"
    Dim sDelayedHint As String

    Dim sHintchkEnableSizer As String
    Dim sHintchkEnableCoord As String

    Dim sHintcmdHelp As String
    Dim sHintcmdOK As String
    Dim sHintcmdCancel As String

    Dim sHintchkEnableFastMover As String
    Dim sHintchkEnableFineMover As String

#End Region ' Hint String Variables

#Region "Private Methods"

#Region "Hint Variable Initialization"

    ''' <summary>
    ''' The hints are filled here rather than at declaration; OnLoad calls this before any MouseMove
    ''' handler can pass these strings.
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

#End Region ' Hint Variable Initialization

#End Region ' Private Methods

#Region "Form Controls Handlers"

    Private Sub chkEnableSizer_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles chkEnableSizer.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableSizer)
    End Sub

    Private Sub chkEnableCoord_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCoord.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableCoord)
    End Sub


    Private Sub cmdHelp_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub

    Private Sub cmdOK_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles cmdOK.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdOK)

    End Sub

    Private Sub cmdCancel_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdCancel)
    End Sub

    Private Sub chkEnableFastMover_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles chkEnableFastMover.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableFastMover)
    End Sub

    Private Sub chkEnableFineMover_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles chkEnableFineMover.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableFineMover)
    End Sub

#End Region ' Form Controls Handlers

#Region "Delayed Hints Handling"

    ' timer to display the hint if the mouse hovers longer on a field
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

#Region "Hint Setting and Handling"

    Private Sub ClearDescription(X As Integer, Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Example: the mouse enters chkEnableSizer at (5,7); the position is new, so the sizer hint
    ''' becomes pending and the timer restarts. A move to (6,7) on the same control changes nothing,
    ''' because the hint is unchanged, and 500 ms after the first move the label updates.
    ''' </summary>
    Private Sub SetDelayedHint( _
        X As Integer, _
        Y As Integer, _
        Optional sHint As String = "")

        If ShowDescription(X, Y) Then

            If sHint <> sDelayedHint Then
                sDelayedHint = sHint

                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    ' Raising Elapsed on the form's thread lets the handler set lblHint directly.
                    oTmrDelayedHint.SynchronizingObject = Me
                End If

                ' Stop followed by Start resets the countdown, so the label changes only after the
                ' pointer rests on a new target for 500 ms.
                oTmrDelayedHint.Stop()

                oTmrDelayedHint.Start()
            End If

        End If

    End Sub

    ' set the current help text; if empty default to custom text
    Private Sub oTmrDelayedHint_Elapsed(sender As Object, _
        e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' A System.Timers.Timer repeats by default, so stopping it here makes each hint show once
        ' per restart.
        oTmrDelayedHint.Stop()

        ' An empty pending hint, as sent by Me_MouseMove over the bare form, shows the default
        ' prompt.
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub

    ' so what to show? The default custom message? Or the description?
    Private Function ShowDescription( _
    Optional X As Integer = -1, _
    Optional Y As Integer = -1) As Boolean

        ' Static locals keep their values between calls and start at 0, so a first event at
        ' exactly (0,0) is treated as no movement. MouseMove coordinates are relative to each
        ' control, so equal numbers on a different control also return False.
        Static iX As Integer
        Static iY As Integer

        ' The sentinel pair leaves the stored coordinates untouched.
        If X = -1 And Y = -1 Then
            ' ok first call, we need to show the default message
            Return True
        Else
            If iX = X And iY = Y Then
                ' nope, same position, nothing has changed
                Return False
            Else
                ' a coordinate has changed, since we get an event for every pixel, check
                ' both, so we need to show the default message when the mouse hovers over
                ' another searchhit
                iX = X
                iY = Y
                Return True
            End If
        End If

    End Function

#End Region ' Hint Setting and Handling

#End Region ' Delayed Hints Handling

#End Region ' Designer Helper Hints

#Region "Form Restore"

    Private Sub ShowCoordinatesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' FormRestore is kept in a field so OnClosing can save the position with the same object.
        m_oFormRestore = New SyvoRix.CodeSMART10.Globals.FormRestore(m_oAppSettings_HKCU, m_odteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

#End Region ' Form Restore

    ''' <summary>
    ''' Movement over the form itself passes no hint, so the default prompt appears once the pointer
    ''' rests there.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

End Class
