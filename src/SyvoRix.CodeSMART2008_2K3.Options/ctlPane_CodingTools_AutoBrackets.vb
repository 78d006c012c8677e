' Options pane for the AutoBrackets feature. It loads five on/off flags from the per-user settings
' store into checkboxes and writes them back as 1 or 0. The four bracket-pair boxes are greyed out
' while the master box is unchecked. It also raises ShowHint with help text: focusing a box raises
' it at once, while mouse movement queues it behind a 500 ms timer that is created on first use.
' Moving over the pane's background queues the default prompt instead.
#Region " Imports "

Imports System
Imports EnvDTE
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports System.Math

#End Region

Friend Class ctlPane_CodingTools_AutoBrackets

#Region " Constants "

    ''' <summary>
    ''' All five values share this key name as the first argument to GetSetting and SaveSetting.
    ''' </summary>
    Private Const S_REG_KEY As String = "AutoBrackets"

#End Region

#Region " Events "

#End Region

#Region " Properties "

#End Region

#Region " Methods "

#Region " Constructors and Destructors "


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Backend Code "

    ''' <summary>
    ''' A missing value defaults to 0, so a user with no saved settings starts with every box
    ''' unchecked; any nonzero stored value, such as 1 or 2, checks the box.
    ''' </summary>
    Public Sub InitOptions()

        'Init AutoBrackets options
        With g_oAppSettings_HKCU
            chkAutoBrackets.Checked = CInt(.GetSetting(S_REG_KEY, "EnableAutoBrackets", 0)) <> 0
            chkRound.Checked = CInt(.GetSetting(S_REG_KEY, "EnableRound", 0)) <> 0
            chkSquare.Checked = CInt(.GetSetting(S_REG_KEY, "EnableSquare", 0)) <> 0
            chkCurly.Checked = CInt(.GetSetting(S_REG_KEY, "EnableCurly", 0)) <> 0
            chkQuote.Checked = CInt(.GetSetting(S_REG_KEY, "EnableQuote", 0)) <> 0
        End With

    End Sub

    ''' <summary>
    ''' Writes 1 for checked and 0 for unchecked, the encoding InitOptions reads back. Pair boxes
    ''' are saved even while disabled, so their choices survive switching the master option off and
    ''' on.
    ''' </summary>
    Public Sub SaveOptions()

        With g_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "EnableAutoBrackets", IIf(chkAutoBrackets.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EnableRound", IIf(chkRound.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EnableSquare", IIf(chkSquare.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EnableCurly", IIf(chkCurly.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EnableQuote", IIf(chkQuote.Checked, 1, 0))
        End With

    End Sub

    ''' <summary>
    ''' Only Enabled changes; the pair boxes keep their Checked state while greyed out.
    ''' </summary>
    Private Sub chkAutoBrackets_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoBrackets.CheckedChanged
        chkRound.Enabled = chkAutoBrackets.Checked
        chkSquare.Enabled = chkAutoBrackets.Checked
        chkCurly.Enabled = chkAutoBrackets.Checked
        chkQuote.Enabled = chkAutoBrackets.Checked
    End Sub
#End Region

#Region " Handle Options selection and Show Hint "

    Public Event ShowHint(ByVal HintMsg As String)
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ''' <summary>
    ''' Hint waiting for the timer; it stays Nothing until the first SetDelayedHint call.
    ''' </summary>
    Private sDelayedHint As String

#Region " Index of Options "

    ''' <summary>
    ''' Both hint fields are empty until Me_Load calls SetHintVariables.
    ''' </summary>
    Private sHintchkAutoBrackets As String
    Private sHintchkCustomEnables As String

#End Region

    Private Sub chkAutoBrackets_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoBrackets.Enter
        RaiseEvent ShowHint(sHintchkAutoBrackets)
    End Sub
    ''' <summary>
    ''' The four pair checkboxes share one hint.
    ''' </summary>
    Private Sub chkCustomEnables_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCurly.Enter, _
                                                                                    chkSquare.Enter, chkRound.Enter, chkQuote.Enter
        RaiseEvent ShowHint(sHintchkCustomEnables)
    End Sub

    Private Sub SetHintVariables()
        sHintchkAutoBrackets = "Check this option in order to turn on the AutoBrackets feature."
        sHintchkCustomEnables = "Check this option to turn the AutoBrackets feature on only for the indicated character pair."

    End Sub

    Private Sub chkAutoBrackets_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAutoBrackets.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkAutoBrackets)
    End Sub
    Private Sub chkCustomEnables_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkCurly.MouseMove, _
                                                                                    chkSquare.MouseMove, chkRound.MouseMove, chkQuote.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkCustomEnables)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Only the first MouseMove at a given point counts. Repeats at the same X,Y with the same
        ' hint are ignored, while (-1,-1) always gets through.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' VB treats Nothing and "" as equal here, so the Is Nothing test is what lets Load's first
        ' empty hint start the timer. Because the timer restarts only when the text changes,
        ' moving from chkRound to chkSquare does not postpone the hint.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start resets the countdown, so the 500 ms run from the latest change.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so this handler, and any ShowHint handler it
    ''' triggers, runs on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) _
    Handles oTmrDelayedHint.Elapsed

        On Error Resume Next
        ' Stopping makes the timer one-shot, so each queued hint is raised once.
        oTmrDelayedHint.Stop()
        ' SetDelayedHint assigns sDelayedHint before starting the timer, so it is not Nothing
        ' here; an empty string selects the default prompt.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

#End Region

#Region " Options Form Events "

    'finds out if coordinates belong to an item other than the last one
    Private iLastX, iLastY As Integer
    ''' <summary>
    ''' (-1,-1) returns True without being recorded. Any other point returns True and is stored only
    ''' if it differs from the last one, so (10,5) then (10,5) gives True, then False. Points come
    ''' from different controls' client coordinates, so equal numbers over two controls also count
    ''' as a repeat.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            Return True
        ElseIf iLastX = X And iLastY = Y Then
            Return False
        Else
            iLastX = X : iLastY = Y
            Return True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Stops and releases the timer so Elapsed cannot fire after the pane is gone.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The hint texts must be set before any hint is raised; ClearDescription(-1,-1) then queues
    ''' the default prompt.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

#End Region

#End Region

End Class
