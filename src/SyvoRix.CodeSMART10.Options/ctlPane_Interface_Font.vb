' Options pane that loads and saves two font choices as 1/0 values under one settings key: whether
' Explorer and Results tool windows use a custom font. Each choice appears as a Default/Custom
' radio pair. The host calls InitOptions to fill the buttons and SaveOptions to persist them.
' Mouse moves feed SetDelayedHint, which restarts a 500 ms timer when the pending hint text
' changes. When the timer elapses, ShowHint is raised with that text or a generic prompt, while
' focus entering a radio button raises ShowHint at once.
#Region " Imports... "

Imports System.Timers

#End Region

Public Class ctlPane_Interface_Font

#Region " Private Constants... "

    ''' <summary>
    ''' Subkey passed to g_oAppSettings_HKCU for both font flags.
    ''' </summary>
    Private Const S_REG_KEY As String = "Settings\Fonts"

#End Region

#Region " Events Declarations... "

    Public Event ShowHint(ByVal HintMsg As String)

#End Region

#Region " Private variables... "

    ''' <summary>
    ''' Set only by InitOptions; SaveOptions reads the radio buttons instead of these flags.
    ''' </summary>
    Private _bExplorer As Boolean
    Private _bResults As Boolean

#End Region

#Region " Event Handlers (Public)... "

    Public Sub InitOptions()

        ' Explorer.
        _bExplorer = True
        Try
            ' The stored number converts to Boolean, with any nonzero value meaning custom; if the
            ' read throws, the preset True remains, so Explorer falls back to custom.
            _bExplorer = GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Explorer", 1)
        Catch

        End Try
        radExplorerDefault.Checked = Not _bExplorer
        radExplorerCustom.Checked = _bExplorer

        ' Result.
        _bResults = False
        Try
            ' Same conversion, but a failed read leaves False, so Results falls back to the
            ' default font.
            _bResults = GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Results", 0)
        Catch

        End Try
        radResultDefault.Checked = Not _bResults
        radResultCustom.Checked = _bResults

    End Sub

    Public Sub SaveOptions()
        ' Writes 1 or 0 so the value round-trips through the Boolean conversion in InitOptions.
        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Explorer", IIf(radExplorerCustom.Checked, 1, 0))
        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Results", IIf(radResultCustom.Checked, 1, 0))
    End Sub

#End Region

#Region " Private - Hint system... "

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String

    ' Setup all hint messages.
    Private sHintradExplorer As String
    Private sHintradResults As String

    Private Sub SetHintVariables()
        sHintradExplorer = _
            "Use these options to specify whether or not CodeSMART should apply the system 'icon' font " & _
            "style to its Explorer toolwindows, instead of the 'Tahoma' default font."

        sHintradResults = _
            "Use these options to specify whether or not CodeSMART should apply the Visual Studio 'Find Results' " & _
            "toolwindow font style to its Results toolwindows, instead of the 'Tahoma' default font."
    End Sub

    ' Clear the description of a label.
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        Call SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' An empty sHint stands for the generic prompt shown when the timer elapses.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' X and Y are relative to whichever control raised the mouse move, so equal numbers from
        ' this control and a radio button count as the same spot; a changed hint passes anyway.
        If (ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint)) AndAlso Not String.Equals(sHint, sDelayedHint) Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                ' Created on first use; SynchronizingObject marshals Elapsed onto the pane's
                ' thread.
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            With oTmrDelayedHint
                ' Stop then Start restarts the full 500 ms countdown, so rapidly changing hints
                ' show only the last one.
                .Stop()
                .Start()
            End With
        End If
    End Sub

    ''' <summary>
    ''' The pane is the SynchronizingObject, so Elapsed and the ShowHint raised from it run on
    ''' the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) _
        Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' The timer repeats by default, so stopping here gives one Elapsed per start.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    ' Must avoid refreshing the same label at the same coords.
    Private iLastX As Integer, iLastY As Integer
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' (-1, -1) is a sentinel that always passes and is not recorded as the last position.
        If X = -1 And Y = -1 Then
            Return True
        ElseIf iLastX = X And iLastY = Y Then
            Return False

        Else
            iLastX = X
            iLastY = Y
            Return True
        End If
    End Function

#End Region

#Region " Event Handlers... "

    ' On Mouse Move, clear Property Control Description.
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Passes an empty hint, so moving from a radio button onto the pane background brings back
        ' the generic prompt after the delay.
        Call ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Call SetHintVariables()
        Call ClearDescription(-1, -1)
    End Sub

    Private Sub radExplorer_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles radExplorerDefault.Enter, radExplorerCustom.Enter
        ' Shows the hint immediately without touching sDelayedHint or the timer.
        RaiseEvent ShowHint(sHintradExplorer)
    End Sub

    Private Sub radExplorer_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles radExplorerDefault.MouseMove, radExplorerCustom.MouseMove
        Call Me.SetDelayedHint(e.X, e.Y, sHintradExplorer)
    End Sub

    Private Sub radResult_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles radResultDefault.Enter, radResultCustom.Enter
        RaiseEvent ShowHint(sHintradResults)
    End Sub

    Private Sub radResult_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles radResultDefault.MouseMove, radResultCustom.MouseMove
        Call Me.SetDelayedHint(e.X, e.Y, sHintradResults)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            ' Clearing the WithEvents field also detaches the Elapsed handler.
            oTmrDelayedHint = Nothing
        End If
    End Sub

#End Region

End Class
