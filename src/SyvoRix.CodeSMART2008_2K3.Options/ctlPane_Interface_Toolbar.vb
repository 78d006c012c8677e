' Shows and saves a set of check boxes that control toolbar visibility and main-menu entries, and
' reports a short explanation of each box through the ShowHint event. InitOptions loads each box
' from g_oAppSettings_HKCU, and SaveOptions writes the same section and key names back as 1 or 0.
' Focusing a box raises its hint at once. Mouse movement instead goes through SetDelayedHint,
' which uses ShowDescription to ignore repeated positions and restarts a 500 ms timer whose
' Elapsed handler raises the pending hint.
Imports SolvaRen


Friend Class ctlPane_Interface_Toolbar
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised with the text the host should show, either directly on focus or after the hint timer
    ''' elapses.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Section shared by every key except SaveRestoreCSVisibility, which lives under "Settings".
    ''' </summary>
    Const S_REG_KEY As String = "Settings\Toolbars"

    ''' <summary>
    ''' The hint waiting for the timer to fire, where an empty string means the default prompt. It
    ''' stays Nothing until the first SetDelayedHint call.
    ''' </summary>
    Private sDelayedHint As String
    ''' <summary>
    ''' These hint fields stay Nothing until SetHintVariables runs on Load.
    ''' </summary>
    Private sHintchkEnableChangeNT As String
    Private sHintchkEnableBulkCR As String
    Private sHintchkEnableNSM As String
    Private sHintchkEnableWindows As String
    Private sHintchkSaveRestore As String
    Private sHintchkEnableLN As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Mouse moves only schedule a hint; the matching Enter handlers below raise it at once for
    ''' keyboard focus.
    ''' </summary>
    Private Sub chkEnableChangeNT_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableChangeNT.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintchkEnableChangeNT)
    End Sub
    Private Sub chkEnableBulkCR_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableBulkCR.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintchkEnableBulkCR)
    End Sub
    Private Sub chkEnableNSM_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableNSM.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintchkEnableNSM)
    End Sub
    Private Sub chkEnableWindows_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableWindows.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintchkEnableWindows)
    End Sub
    Private Sub chkSaveRestore_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSaveRestore.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintchkSaveRestore)
    End Sub
    Private Sub chkEnableLN_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableLN.Enter
        RaiseEvent ShowHint(sHintchkEnableLN)
    End Sub
    Private Sub chkEnableLN_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableLN.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintchkEnableLN)
    End Sub
    Private Sub chkEnableChangeNT_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableChangeNT.Enter
        RaiseEvent ShowHint(sHintchkEnableChangeNT)
    End Sub
    Private Sub chkEnableBulkCR_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableBulkCR.Enter
        RaiseEvent ShowHint(sHintchkEnableBulkCR)
    End Sub
    Private Sub chkEnableNSM_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableNSM.Enter
        RaiseEvent ShowHint(sHintchkEnableNSM)
    End Sub
    Private Sub chkEnableWindows_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableWindows.Enter
        RaiseEvent ShowHint(sHintchkEnableWindows)
    End Sub
    Private Sub chkSaveRestore_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSaveRestore.Enter
        RaiseEvent ShowHint(sHintchkSaveRestore)
    End Sub
    ''' <summary>
    ''' Any stored value converts through CInt, and nonzero means checked. Defaults leave only
    ''' SaveRestore checked on first use.
    ''' </summary>
    Public Sub InitOptions()
        chkSaveRestore.Checked = CInt(g_oAppSettings_HKCU.GetSetting("Settings", "SaveRestoreCSVisibility", 1)) <> 0
        chkEnableChangeNT.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowChangeNT", 0)) <> 0
        chkEnableBulkCR.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowBulkCR", 0)) <> 0
        chkEnableNSM.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowNSM", 0)) <> 0
        chkEnableWindows.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowWindows", 0)) <> 0
        chkEnableLN.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowLN", 0)) <> 0
    End Sub

    ''' <summary>
    ''' Writes 1 or 0 under the same section and key names InitOptions reads, so a key renamed in
    ''' one method must be renamed in the other.
    ''' </summary>
    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            .SaveSetting("Settings", "SaveRestoreCSVisibility", IIf(chkSaveRestore.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowChangeNT", IIf(chkEnableChangeNT.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowBulkCR", IIf(chkEnableBulkCR.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowNSM", IIf(chkEnableNSM.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowWindows", IIf(chkEnableWindows.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowLN", IIf(chkEnableLN.Checked, 1, 0))
        End With
    End Sub

    Private Sub SetHintVariables()
        sHintchkSaveRestore = "CodeSMART toolbars can be visible even of the addin is not loaded (toolbars are maintained by Visual Studio). Since this feature may be confusing, it can be configured here."
        sHintchkEnableChangeNT = "Check in order to show the 'Change Name and Text' entry in CodeSMART main menu."
        sHintchkEnableBulkCR = "Check in order to show the 'Bulk Controls Renamer' entry in CodeSMART main menu."
        sHintchkEnableNSM = "Check in order to show the 'Naming Standards Manager' entry in CodeSMART main menu."
        sHintchkEnableWindows = "Check in order to show the 'Windows Layout Manager' entry in CodeSMART main menu."
        sHintchkEnableLN = "Check in order to show the 'Insert/Remove Line Numbers' entries in CodeSMART main menu."
    End Sub

    ''' <summary>
    ''' Scheduling an empty hint makes the timer show the default prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' ShowDescription runs first and records X and Y as a side effect. The call ends only when
        ' the pointer has not moved and the hint is unchanged.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        ' A new position with the same hint does not restart the timer, so the hint is not delayed
        ' again while the pointer moves over one box.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer()
                oTmrDelayedHint.Interval = 500
                ' Makes Elapsed run on this control's thread, so the handler can raise ShowHint
                ' safely for UI code.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            With oTmrDelayedHint
                ' Stop then Start resets the countdown, so the hint appears 500 ms after the last
                ' change.
                .Stop()
                .Start()
            End With
        End If

    End Sub

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        With oTmrDelayedHint
            ' Stopping here makes each scheduled hint fire only once.
            .Stop()
        End With
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Returns True for a new position or the -1,-1 sentinel. The statics start at 0, so a first
    ''' call at (0,0) returns False. Calling at (10,5) twice returns True, then False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static lLastX As Integer
        Static lLastY As Integer

        ' The sentinel does not update the stored position.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf (lLastX = X And lLastY = Y) Then
            ShowDescription = False
        Else
            lLastX = X
            lLastY = Y
            ShowDescription = True
        End If

    End Function

    ''' <summary>
    ''' Moving over the background, outside any box, falls back to the default prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Setting the WithEvents field to Nothing also unhooks the Elapsed handler.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' sDelayedHint is still Nothing here and "" equals Nothing in VB, so the Is Nothing test
        ' schedules the default prompt, which appears after 500 ms.
        ClearDescription(-1, -1)
    End Sub

End Class
