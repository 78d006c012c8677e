' Loads and stores a group of on/off toolbar and menu settings through g_oAppSettings_HKCU, and
' shows an explanation for whichever check box the user points at or focuses. InitOptions copies
' stored integers into the check boxes, and SaveOptions writes them back as 1 or 0 under the same
' keys and names. Focus changes raise ShowHint at once. Mouse moves go through SetDelayedHint
' instead, which records the pending text and restarts a 500 ms timer whose Elapsed handler raises
' ShowHint. Moving over the pane itself queues an empty hint, which the timer turns into a general
' instruction message.
#Region "Imports directives"
Imports System.Timers
Imports VB = Microsoft.VisualBasic
#End Region

Friend Class ctlPane_Interface_Toolbar

    '+--------------------------------------------------------------+
    '| Control for the Toolbar options pane                         |
    '+--------------------------------------------------------------+

    Public Event ShowHint(ByVal HintMsg As String)

#Region "Constants"

    ''' <summary>
    ''' Holds the menu-entry flags. The SaveRestoreCSVisibility value is kept under "Settings"
    ''' instead, so it lives under a different key.
    ''' </summary>
    Private Const S_REG_KEY As String = "Settings\Toolbars"

#End Region

    '+--------------------------------------------------------------+
    '| Construction/destruction                                     |
    '+--------------------------------------------------------------+

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each stored value goes through CInt and then CBool, so any nonzero number checks the box.
    ''' SaveRestoreCSVisibility defaults to 1 (checked), and the other five flags default to 0
    ''' (unchecked).
    ''' </summary>
    Public Sub InitOptions()

        '+--------------------------------------------------------------+
        '| Procedure  : InitOptions                                     |
        '| Description: Initializes the pane's options                  |
        '+--------------------------------------------------------------+

        '===SAVE/RESTORE
        chkSaveRestore.Checked = CBool(CInt(g_oAppSettings_HKCU.GetSetting("Settings", "SaveRestoreCSVisibility", CInt(1))))

        chkEnableChangeNT.Checked = CBool(CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowChangeNT", CInt(0))))
        chkEnableBulkCR.Checked = CBool(CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowBulkCR", CInt(0))))
        chkEnableNSM.Checked = CBool(CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowNSM", CInt(0))))
        chkEnableWindows.Checked = CBool(CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowWindows", CInt(0))))
        chkEnableLN.Checked = CBool(CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowLN", CInt(0))))

    End Sub

    ''' <summary>
    ''' Writes exactly the names read by InitOptions, storing 1 for checked and 0 for unchecked, so
    ''' a save followed by InitOptions restores the same check states.
    ''' </summary>
    Public Sub SaveOptions()

        '+--------------------------------------------------------------+
        '| Procedure  : SaveOptions                                     |
        '| Description: Saves the pane's options                        |
        '+--------------------------------------------------------------+

        With g_oAppSettings_HKCU
            '===SAVE/RESTORE
            .SaveSetting("Settings", "SaveRestoreCSVisibility", IIf(chkSaveRestore.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "ShowChangeNT", IIf(chkEnableChangeNT.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowBulkCR", IIf(chkEnableBulkCR.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowNSM", IIf(chkEnableNSM.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowWindows", IIf(chkEnableWindows.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowLN", IIf(chkEnableLN.Checked, 1, 0))
        End With

    End Sub

    '+--------------------------------------------------------------+
    '| Hint controls/Form events                                    |
    '+--------------------------------------------------------------+

    Private WithEvents oTmrDelayedHint As Timers.Timer
    ''' <summary>
    ''' This is the hint text waiting for the timer. It stays Nothing until the first SetDelayedHint
    ''' call, and an empty string means the general instruction message.
    ''' </summary>
    Private sDelayedHint As String
    Private sHintchkSaveRestore As String
    Private sHintchkEnableChangeNT As String
    Private sHintchkEnableBulkCR As String
    Private sHintchkEnableNSM As String
    Private sHintchkEnableWindows As String
    Private sHintchkEnableLN As String

    ''' <summary>
    ''' Me_Load fills these fields. Until then, a MouseMove or Enter would pass Nothing as the hint.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkSaveRestore = "CodeSMART toolbars can be visible even of the addin is not loaded (toolbars are maintained by Visual Studio). Since this feature may be confusing, it can be configured here."
        sHintchkEnableChangeNT = "Check in order to show the 'Change Name and Text' entry in CodeSMART main menu."
        sHintchkEnableBulkCR = "Check in order to show the 'Bulk Controls Renamer' entry in CodeSMART main menu."
        sHintchkEnableNSM = "Check in order to show the 'Naming Standards Manager' entry in CodeSMART main menu."
        sHintchkEnableWindows = "Check in order to show the 'Windows Layouts Manager' entry in CodeSMART main menu."
        sHintchkEnableLN = "Check in order to show the 'Insert/Remove Line Numbers' entries in CodeSMART main menu."
    End Sub

#Region "Mouse MouseOver handler"

    ''' <summary>
    ''' X and Y are relative to the check box that raised the event, yet they are compared against
    ''' the single coordinate pair shared by all controls.
    ''' </summary>
    Private Sub chkEnableChangeNT_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableChangeNT.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableChangeNT)
    End Sub

    Private Sub chkEnableBulkCR_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableBulkCR.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableBulkCR)
    End Sub

    Private Sub chkEnableNSM_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableNSM.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableNSM)
    End Sub

    Private Sub chkEnableWindows_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableWindows.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableWindows)
    End Sub

    Private Sub chkSaveRestore_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSaveRestore.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkSaveRestore)
    End Sub

#End Region

#Region "Code tab"

    ''' <summary>
    ''' Keyboard or click focus shows the hint at once, without the timer delay used for mouse
    ''' moves.
    ''' </summary>
    Private Sub chkEnableLN_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableLN.Enter
        RaiseEvent ShowHint(sHintchkEnableLN)
    End Sub

    Private Sub chkEnableLN_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableLN.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableLN)
    End Sub

#End Region

#Region "Interface tab"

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

#End Region

#Region "Form events"

    ''' <summary>
    ''' Omitting the hint queues an empty string, and the timer then shows the general instruction
    ''' message.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Moves reported at the last recorded coordinates are ignored unless the hint changes. The
        ' call with (-1, -1) always passes this check.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' VB string comparison treats Nothing like "". Without the Is Nothing test, the first call
        ' from Me_Load with "" would see no change and never start the timer.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' Setting SynchronizingObject to the control makes Elapsed run on the UI thread,
                ' so ShowHint handlers can touch controls.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stopping before starting restarts the 500 ms countdown. A hint therefore appears
            ' only after the text has stayed the same for that long. For example, sliding from
            ' chkEnableNSM to chkEnableWindows within 300 ms cancels the NSM hint.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes each Start fire only once, because the timer would otherwise keep
        ' repeating every 500 ms.
        oTmrDelayedHint.Stop()
        ' sDelayedHint has been assigned before any Start, so it is not Nothing here.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' These hold the last recorded mouse position. Both begin at 0, so a first move reported at
    ''' (0, 0) counts as a repeat.
    ''' </summary>
    Private _nX, _nY As Integer

    ''' <summary>
    ''' Returns True for the (-1, -1) sentinel without recording it. Otherwise it returns False for
    ''' a repeat of the stored point, or stores the new point and returns True. For example, after
    ''' (5, 7) a second (5, 7) gives False, while (6, 7) gives True and stores (6, 7).
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            Return True
        Else
            If _nX = X And _nY = Y Then
                Return False
            Else
                _nX = X
                _nY = Y
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Pointing at the pane background, outside any check box, replaces the pending hint with the
    ''' general message.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' Queues the general message to appear 500 ms after loading. The sentinel skips the
        ' repeated-position check.
        ClearDescription(-1, -1)
    End Sub

#End Region

End Class
