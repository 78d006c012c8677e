' Loads eight exception-handling options from per-user settings into checkboxes, writes them back
' on request, and tells the host which hint text to show for the option under focus or under the
' mouse. InitOptions fills the boxes and then refreshes which dependent boxes are enabled, and
' SaveOptions stores them under the same key and value names. Focusing a box raises ShowHint at
' once. Mouse moves go through SetDelayedHint, which records the pending text and restarts a 500
' ms timer whose Elapsed handler raises ShowHint. Me_Load fills the hint strings and queues the
' general prompt.
Imports System.Timers
Friend Class ctlPane_ExceptionH_Settings

#Region "Delegates"
    Delegate Sub ShowHintEventHandler(ByVal HintMsg As String)

#End Region

#Region "Variable declaration"
    ''' <summary>
    ''' Both InitOptions and SaveOptions use this key, so each value name must match between the
    ''' two.
    ''' </summary>
    Private Const S_REG_KEY As String = "CodeAutomation\Error Handling"

#End Region

#Region "Events"
    ''' <summary>
    ''' Raised at once when a box gets focus, and again when the hint timer elapses; handlers
    ''' receive the text to display.
    ''' </summary>
    Public Event ShowHint As ShowHintEventHandler

#End Region

#Region "Public methods"

    ''' <summary>
    ''' Each value defaults to 1 when it is absent and is assigned to Checked, so a stored nonzero
    ''' value shows as checked.
    ''' </summary>
    Public Sub InitOptions()
        With g_oAppSettings_HKCU
            chkEntryPoint.Checked = .GetSetting(S_REG_KEY, "InsertInEntryPointRoutines", 1)
            chkEventHandler.Checked = .GetSetting(S_REG_KEY, "EventHandler", 1)
            chkImplementor.Checked = .GetSetting(S_REG_KEY, "Implementors", 1)
            chkConstructors.Checked = .GetSetting(S_REG_KEY, "Constructors", 1)
            chkUseParentForEntryPoint.Checked = .GetSetting(S_REG_KEY, "EPUseParentScheme", 1)

            chkNonEntryPoint.Checked = .GetSetting(S_REG_KEY, "InsertInNonEntryPointRoutines", 1)
            chkUseParentForNonEntryPoint.Checked = .GetSetting(S_REG_KEY, "NEPUseParentScheme", 1)
            chkEnableComments.Checked = .GetSetting(S_REG_KEY, "InsertCSComments", 1)

        End With

        ' Called directly because assigning Checked raises CheckedChanged only when the value
        ' actually changes; if a loaded value equals the designer state, the dependent boxes'
        ' Enabled state would not be refreshed. Nothing is passed because the handlers ignore both
        ' arguments.
        chkEntryPoint_CheckedChanged(Nothing, Nothing)
        chkNonEntryPoint_CheckedChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' CInt(True) is -1 in VB and CInt(False) is 0, so a checked box is stored as -1, which
    ''' InitOptions reads back as checked.
    ''' </summary>
    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "InsertInEntryPointRoutines", CInt(chkEntryPoint.Checked))
            .SaveSetting(S_REG_KEY, "EventHandler", CInt(chkEventHandler.Checked))
            .SaveSetting(S_REG_KEY, "Implementors", CInt(chkImplementor.Checked))
            .SaveSetting(S_REG_KEY, "Constructors", CInt(chkConstructors.Checked))
            .SaveSetting(S_REG_KEY, "EPUseParentScheme", CInt(chkUseParentForEntryPoint.Checked))

            .SaveSetting(S_REG_KEY, "InsertInNonEntryPointRoutines", CInt(chkNonEntryPoint.Checked))
            .SaveSetting(S_REG_KEY, "NEPUseParentScheme", CInt(chkUseParentForNonEntryPoint.Checked))
            .SaveSetting(S_REG_KEY, "InsertCSComments", CInt(chkEnableComments.Checked))
        End With
    End Sub

#End Region

#Region "Private methods"

    ''' <summary>
    ''' The entry-point sub-options can be edited only while this box is checked. Disabling them
    ''' keeps their Checked values, and SaveOptions still saves those values.
    ''' </summary>
    Private Sub chkEntryPoint_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEntryPoint.CheckedChanged
        chkEventHandler.Enabled = chkEntryPoint.Checked
        chkImplementor.Enabled = chkEntryPoint.Checked
        chkConstructors.Enabled = chkEntryPoint.Checked
        chkUseParentForEntryPoint.Enabled = chkEntryPoint.Checked
        lblForEntryPoint.Enabled = chkEntryPoint.Checked
    End Sub

    ''' <summary>
    ''' Same dependency for the single non-entry-point sub-option and its label.
    ''' </summary>
    Private Sub chkNonEntryPoint_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNonEntryPoint.CheckedChanged
        chkUseParentForNonEntryPoint.Enabled = chkNonEntryPoint.Checked
        lblForNonEntryPoint.Enabled = chkNonEntryPoint.Checked
    End Sub

    ''' <summary>
    ''' Focus changes show their hint immediately, without the timer delay used for mouse moves.
    ''' </summary>
    Private Sub chkEntryPoint_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEntryPoint.Enter
        RaiseEvent ShowHint(sHintchkEntryPoint)
    End Sub

    Private Sub chkEventHandler_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEventHandler.Enter
        RaiseEvent ShowHint(sHintchkEventHandler)
    End Sub

    Private Sub chkImplementor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkImplementor.Enter
        RaiseEvent ShowHint(sHintchkImplementor)
    End Sub

    Private Sub chkConstructors_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConstructors.Enter
        RaiseEvent ShowHint(sHintchkConstructors)
    End Sub

    Private Sub chkUseParentForEntryPoint_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseParentForEntryPoint.Enter
        RaiseEvent ShowHint(sHintchkUseParentForEntryPoint)
    End Sub

    Private Sub chkUseParentForNonEntryPoint_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseParentForNonEntryPoint.Enter
        RaiseEvent ShowHint(sHintchkUseParentForNonEntryPoint)
    End Sub

    Private Sub chkNonEntryPoint_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNonEntryPoint.Enter
        RaiseEvent ShowHint(sHintchkNonEntryPoint)
    End Sub

    Private Sub chkEnableComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableComments.Enter
        RaiseEvent ShowHint(sHintchkEnableComments)
    End Sub

    ''' <summary>
    ''' Created lazily on the first SetDelayedHint call and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ''' <summary>
    ''' Text the timer will show next; Nothing until the first SetDelayedHint call, and an empty
    ''' string selects the general prompt.
    ''' </summary>
    Dim sDelayedHint As String
    Dim sHintchkEntryPoint As String
    Dim sHintchkEventHandler As String
    Dim sHintchkImplementor As String
    Dim sHintchkConstructors As String
    Dim sHintchkUseParentForEntryPoint As String
    Dim sHintchkUseParentForNonEntryPoint As String
    Dim sHintchkNonEntryPoint As String
    Dim sHintchkEnableComments As String


    ''' <summary>
    ''' Runs from Me_Load, so the hint fields stay Nothing until the pane has loaded.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkEntryPoint = "Check this option to insert exception handling code in constructors (VB.NET and C#), implementor and event handler routines (VB.NET only)."
        sHintchkEventHandler = "Check this option if you want CodeSMART to insert exception handling code in event handler routines (option available only for VB.NET)."
        sHintchkImplementor = "Check this option if you want CodeSMART to insert exception handling code in implementor routines (option available only for VB.NET)."
        sHintchkConstructors = "Check this option if you want CodeSMART to insert exception handling code in constructor routines."
        sHintchkUseParentForEntryPoint = "Check this option to make sure that entry-point routines with no explicit exception handling scheme specified will inherit the parent's scheme."
        sHintchkUseParentForNonEntryPoint = "Check this option to make sure that non entry-point routines with no explicit handler scheme specified will inherit the parent's scheme."
        sHintchkNonEntryPoint = "Check this option to insert exception handling code in other methods that don't belong to the above mentioned categories."
        sHintchkEnableComments = "With this option checked, CodeSMART will embrace the inserted error handling text within comment markers, in order to make possible future removals."

    End Sub

    Private Sub chkEntryPoint_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEntryPoint.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEntryPoint)
    End Sub

    Private Sub chkEventHandler_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEventHandler.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEventHandler)
    End Sub

    Private Sub chkImplementor_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkImplementor.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkImplementor)
    End Sub

    Private Sub chkConstructors_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkConstructors.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkConstructors)
    End Sub

    Private Sub chkUseParentForEntryPoint_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkUseParentForEntryPoint.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkUseParentForEntryPoint)
    End Sub

    Private Sub chkUseParentForNonEntryPoint_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkUseParentForNonEntryPoint.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkUseParentForNonEntryPoint)
    End Sub

    Private Sub chkNonEntryPoint_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkNonEntryPoint.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkNonEntryPoint)
    End Sub

    Private Sub chkEnableComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableComments)
    End Sub

    ''' <summary>
    ''' An empty hint makes the Elapsed handler show the general prompt; used when the pointer is
    ''' over the pane background.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' Because Or does not short-circuit, ShowDescription runs on every call and so always records
    ''' the latest position. Example: moves over chkConstructors at (3,4), then at (5,4), start the
    ''' timer once and leave it counting. Moving next onto the pane background passes "", which
    ''' differs from the pending text and restarts the timer.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Moves that would show the hint already pending, at the same position or not,
        ' do not restart the timer.
        If (ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint)) AndAlso (sDelayedHint Is Nothing OrElse sHint <> sDelayedHint) Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer()
                ' 500 ms is the pause after the last hint change before the text is shown.
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop followed by Start resets the countdown, so the hint appears 500 ms after the
            ' most recent change rather than after the first one.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' This timer's SynchronizingObject is the pane, so Elapsed runs on the UI thread, and ShowHint
    ''' handlers are called there too.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping on the first tick means each Start yields at most one ShowHint.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' The pair (-1, -1) means "no position": it returns True without being stored. Otherwise it
    ''' returns False only when the coordinates equal the previous call's. The statics start at 0,
    ''' so a first call with (0, 0) returns False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iMouseX As Integer
        Static iMouseY As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            If iMouseX = X And iMouseY = Y Then
                ShowDescription = False
            Else
                iMouseX = X
                iMouseY = Y
                ShowDescription = True
            End If
        End If

    End Function

    ''' <summary>
    ''' The pane's own MouseMove fires only while the pointer is outside the child controls, so the
    ''' pending hint falls back to the general prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        SetHintVariables()
        ' Sets the pending hint to "" and starts the timer, so the general prompt appears about
        ' 500 ms after loading.
        ClearDescription(-1, -1)

    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The timer exists only if a hint was ever queued, so it may still be Nothing here.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Dispose()
        End If
    End Sub

#End Region


End Class
