' Options pane for the extended find and replace results: it loads two checkbox settings from the
' per-user settings store, saves them back as 1 or 0, and flags whether either differs from the
' values last loaded. InitOptions must run before SaveOptions so the comparison uses a current
' snapshot, and SettingsChanged then reports the flag. Hint text goes out through ShowHint: at
' once when a checkbox gains focus, or after a 500 ms timer when the mouse moves over a checkbox
' or the pane background, which shows a default message.
Option Strict On
Option Explicit On

Imports System.Timers

Friend Class ctlPane_ExtendedFind_Color

#Region "Constants"
    Private Const S_REG_KEY As String = "ExtendedFindReplace"
#End Region

#Region "Member Variables"
    Private m_bColorMatches As Boolean
    Private m_bTrimResults As Boolean
    Private m_bSettingChanged As Boolean = False

#End Region

    Public Sub InitOptions()
        ' The default of 1 leaves the box checked when nothing is stored, and any non-zero stored
        ' value counts as checked.
        Me.chkColorMatches.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ColorResultPane", 1)) <> 0
        Me.chkLeftTrim.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "TrimResults", 1)) <> 0

        ' Set setting local variables to the current (reloaded) value for leaving check criteria.
        m_bColorMatches = Me.chkColorMatches.Checked
        m_bTrimResults = Me.chkLeftTrim.Checked
    End Sub

    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            ' Written as 1 or 0, which matches the non-zero test in InitOptions.
            .SaveSetting(S_REG_KEY, "ColorResultPane", IIf(Me.chkColorMatches.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "TrimResults", IIf(Me.chkLeftTrim.Checked, 1, 0))
        End With

        'Setting check for each change.
        If ((Not (m_bColorMatches = Me.chkColorMatches.Checked)) Or (Not (m_bTrimResults = Me.chkLeftTrim.Checked))) Then
            ' Compared with the snapshot from InitOptions. The flag is only ever set, never
            ' cleared, so it stays True for the life of the pane.
            m_bSettingChanged = True
        End If
    End Sub


    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            Return m_bSettingChanged
        End Get
    End Property


    'Update status bar text and assign shortcut hint text depending on current active control.
    Public Event ShowHint(ByVal HintMsg As String)

    Private Sub chkColorMatches_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkColorMatches.Enter
        RaiseEvent ShowHint(sHintchkColorMatches)
    End Sub

    Private Sub chkLeftTrim_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLeftTrim.Enter
        RaiseEvent ShowHint(sHintchkLeftTrim)
    End Sub

    ''' <summary>
    ''' Runs from Load. Until then, both hint strings are Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkColorMatches = "Check this option if you want to color the Extended Find and Replace 'Code' result list field corresponding to matches in strings and comments."
        sHintchkLeftTrim = "Check this option to left trim whitespaces from the 'Code' result list field."
    End Sub

#Region "Mousemove Code to see if the mouse is over a descriptor. If so, set it's associated tooltip."

    'Used to delay the tooltips
    Private WithEvents oTmrDelayedHint As Timer

    Private sDelayedHint As String
    Private sHintchkColorMatches As String
    Private sHintchkLeftTrim As String


    Private Sub chkLeftTrim_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkLeftTrim.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkLeftTrim)
    End Sub

    Private Sub chkColorMatches_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkColorMatches.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkColorMatches)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' ShowDescription is always evaluated first and records the new coordinates. If the mouse
        ' has not moved and the hint is the same, nothing happens.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' In VB, "" equals Nothing, so the Is Nothing test lets the first call (from Load, with an
        ' empty hint) still start the timer. Moving within one checkbox keeps the same hint and
        ' does not restart the delay.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timer
                oTmrDelayedHint.Interval = 500
                ' Marshals Elapsed onto the control's UI thread, so ShowHint handlers can touch
                ' controls.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start restarts the full 500 ms countdown.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes each hint change fire only once.
        oTmrDelayedHint.Stop()
        ' An empty hint, which comes from the pane background, shows the default message.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private m_iLastX As Integer
    Private m_iLastY As Integer
    ''' <summary>
    ''' (-1, -1) always returns True without recording. Coordinates are relative to whichever
    ''' control raised MouseMove.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        'Returns False if mouse coordinates don't change from last call
        If (X = -1) And (Y = -1) Then Return True
        If (m_iLastX = X) And (m_iLastY = Y) Then Return False
        m_iLastX = X : m_iLastY = Y
        Return True
    End Function
#End Region

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' Forces ShowDescription to return True, so the default message appears about 500 ms after
        ' load.
        ClearDescription(-1, -1)
    End Sub


End Class
