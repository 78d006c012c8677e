' Settings pane that loads eight exception-handling insertion options from the current user's
' settings store into checkboxes, writes them back, and explains each option through the ShowHint
' event. The host calls InitOptions to fill the checkboxes and sync which dependent checkboxes are
' enabled, and SaveOptions to persist them. Hints arrive two ways: focusing a checkbox raises its
' text at once, while mouse movement goes through SetDelayedHint. SetDelayedHint restarts a 500 ms
' timer whose Elapsed handler raises the pending text, or a default prompt when that text is
' empty. The last mouse position and the pending hint are state shared by these handlers.
#Region " Imports statements "
Imports SolvaRen
#End Region
Friend Class ctlPane_ExceptionH_Settings

#Region " Class variables "
    ''' <summary>
    ''' Subkey under the per-user settings object where all eight values are read and written.
    ''' InitOptions and SaveOptions must use the same value names, so renaming one side alone would
    ''' lose the stored setting.
    ''' </summary>
    Private Const S_REG_KEY As String = "CodeAutomation\Error Handling" '//REGISTRY KEY FOR SAVING GENERAL SETTINGS
    ''' <summary>
    ''' Created on the first SetDelayedHint call and released in Me_Disposed; WithEvents lets
    ''' oTmrDelayedHint_Elapsed handle it even though it is assigned after construction.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Raised with text for the host to display, either immediately on focus or after the timer
    ''' delay.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)
    'Delayed hint description vars---
    Private sDelayedHint As String 'Holds the current delayed hint (if any)
    Private sHintchkEntryPoint As String 'Holds the hint for the chkEntryPoint control
    Private sHintchkEventHandler As String 'Holds the hint for the chkEventHandler control
    Private sHintchkImplementor As String 'Holds the hint for the chkImplementor control
    Private sHintchkConstructors As String 'Holds the hint for the chkConstructors control
    Private sHintchkUseParentForEntryPoint As String 'Holds the hint for the chkUseParentForEntryPoint control
    Private sHintchkUseParentForNonEntryPoint As String 'Holds the hint for the chkUseParentForNonEntryPoint control
    Private sHintchkNonEntryPoint As String 'Holds the hint for the chkNonEntryPoint control
    Private sHintchkEnableComments As String 'Holds the hint for the chkEnableComments control
#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Public methods "

#Region " Init options"
    ''' <summary>
    ''' Each value defaults to 1 when absent, so a fresh setup starts with every option checked; any
    ''' stored nonzero number converts to True.
    ''' </summary>
    Public Sub InitOptions()

        With GlobalTypes.g_oAppSettings_HKCU

            chkEntryPoint.Checked = .GetSetting(S_REG_KEY, "InsertInEntryPointRoutines", 1)
            chkEventHandler.Checked = .GetSetting(S_REG_KEY, "EventHandler", 1)
            chkImplementor.Checked = .GetSetting(S_REG_KEY, "Implementors", 1)
            chkConstructors.Checked = .GetSetting(S_REG_KEY, "Constructors", 1)
            chkUseParentForEntryPoint.Checked = .GetSetting(S_REG_KEY, "EPUseParentScheme", 1)
            chkNonEntryPoint.Checked = .GetSetting(S_REG_KEY, "InsertInNonEntryPointRoutines", 1)
            chkUseParentForNonEntryPoint.Checked = .GetSetting(S_REG_KEY, "NEPUseParentScheme", 1)
            chkEnableComments.Checked = .GetSetting(S_REG_KEY, "InsertCSComments", 1)

        End With

        ' Assigning Checked the value it already has raises no CheckedChanged, so the handlers are
        ' called directly to make the Enabled states match the loaded values in every case.
        chkEntryPoint_CheckedChanged(Nothing, Nothing)
        chkNonEntryPoint_CheckedChanged(Nothing, Nothing)

    End Sub
#End Region

#Region " Save options"
    ''' <summary>
    ''' CInt of True is -1 in VB, so checked options are stored as -1 and unchecked as 0;
    ''' InitOptions reads -1 back as True.
    ''' </summary>
    Public Sub SaveOptions()

        With GlobalTypes.g_oAppSettings_HKCU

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

#End Region

#Region " Options management "

#Region " Checkboxes management "
    'If the chkEntryPoint is not checked then disable the entry point options
    Private Sub chkEntryPoint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEntryPoint.CheckedChanged

        ' Dependent options keep their Checked state while disabled, so their values survive a
        ' toggle of the parent and are still saved by SaveOptions.
        chkEventHandler.Enabled = chkEntryPoint.Checked
        chkImplementor.Enabled = chkEntryPoint.Checked
        chkConstructors.Enabled = chkEntryPoint.Checked
        chkUseParentForEntryPoint.Enabled = chkEntryPoint.Checked
        lblForEntryPoint.Enabled = chkEntryPoint.Checked

    End Sub
    'If the chkNonEntryPoint is not checked then disable the chkUseParentForNonEntryPoint option
    Private Sub chkNonEntryPoint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNonEntryPoint.CheckedChanged

        ' Same rule as the entry-point handler: only Enabled changes, never the dependent
        ' checkbox's value.
        chkUseParentForNonEntryPoint.Enabled = chkNonEntryPoint.Checked
        lblForNonEntryPoint.Enabled = chkNonEntryPoint.Checked

    End Sub
#End Region

#Region " Show hint events"
    ''' <summary>
    ''' Focus shows the hint at once without the timer; sDelayedHint is left unchanged, so a timer
    ''' already running can still raise its own text afterwards.
    ''' </summary>
    Private Sub chkEntryPoint_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEntryPoint.Enter
        RaiseEvent ShowHint(sHintchkEntryPoint)
    End Sub
    Private Sub chkEventHandler_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEventHandler.Enter
        RaiseEvent ShowHint(sHintchkEventHandler)
    End Sub
    Private Sub chkImplementor_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImplementor.Enter
        RaiseEvent ShowHint(sHintchkImplementor)
    End Sub
    Private Sub chkConstructors_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConstructors.Enter
        RaiseEvent ShowHint(sHintchkConstructors)
    End Sub
    Private Sub chkUseParentForEntryPoint_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseParentForEntryPoint.Enter
        RaiseEvent ShowHint(sHintchkUseParentForEntryPoint)
    End Sub
    Private Sub chkUseParentForNonEntryPoint_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseParentForNonEntryPoint.Enter
        RaiseEvent ShowHint(sHintchkUseParentForNonEntryPoint)
    End Sub
    Private Sub chkNonEntryPoint_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNonEntryPoint.Enter
        RaiseEvent ShowHint(sHintchkNonEntryPoint)
    End Sub
    Private Sub chkEnableComments_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableComments.Enter
        RaiseEvent ShowHint(sHintchkEnableComments)
    End Sub
#End Region

#Region " Delayed hint management"
    'Setup the hints
    Private Sub SetHintVariables()

        ' Must run before any hint is raised; Me_Load calls it first, and until then every hint
        ' field is Nothing.
        sHintchkEntryPoint = "Check this option to insert exception handling code in constructors " & _
          "(VB.NET and C#), implementor and event handler routines (VB.NET only)."
        sHintchkEventHandler = "Check this option if you want CodeSMART to insert exception handling code in event handler routines (option available only for VB.NET)."
        sHintchkImplementor = "Check this option if you want CodeSMART to insert exception handling code in implementor routines (option available only for VB.NET)."
        sHintchkConstructors = "Check this option if you want CodeSMART to insert exception handling code in constructor routines."
        sHintchkUseParentForEntryPoint = "Check this option to make sure that entry-point routines " & _
            "with no explicit exception handling scheme specified will inherit the parent's scheme."
        sHintchkUseParentForNonEntryPoint = "Check this option to make sure that non entry-point routines " & _
            "with no explicit handler scheme specified will inherit the parent's scheme."
        sHintchkNonEntryPoint = "Check this option to insert exception handling code in other methods that don't belong to the above mentioned categories."
        sHintchkEnableComments = "With this option checked, CodeSMART will embrace the inserted error " & _
            "handling text within comment markers, in order to make possible future removals."

    End Sub
    ''' <summary>
    ''' Each checkbox MouseMove passes its control-relative coordinates and its own hint text to
    ''' SetDelayedHint.
    ''' </summary>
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
    ''' An empty hint makes the timer raise the default prompt instead of a checkbox description.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y, "")

    End Sub
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' The position filter compares only X and Y, which are relative to whichever control
        ' raised the event, so a repeated point is dropped here only when the hint is unchanged
        ' too. A move to the same local point on another checkbox gets through.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        ' VB's = treats an empty string and Nothing as equal, so the Is Nothing test is what lets
        ' the first ClearDescription call from Me_Load start the timer: the hint comparison is
        ' False there and only the Nothing check is True.
        If Not sHint = sDelayedHint OrElse sDelayedHint Is Nothing Then

            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then

                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' SynchronizingObject marshals Elapsed onto this control's UI thread, so the
                ' handler can raise ShowHint for UI code.
                oTmrDelayedHint.SynchronizingObject = Me

            End If

            ' Stop then Start restarts the 500 ms countdown, so moving to a new hint before it
            ' fires replaces the pending one rather than showing both.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()

        End If

    End Sub
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' Stopping first makes the timer fire once per SetDelayedHint restart instead of repeating
        ' every 500 ms.
        oTmrDelayedHint.Stop()

        ' sDelayedHint is assigned before the timer is ever started, so it holds the hint chosen
        ' by the latest accepted SetDelayedHint; empty means the mouse was last over the pane
        ' itself.
        If sDelayedHint.Length > 0 Then

            RaiseEvent ShowHint(sDelayedHint)

        Else

            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")

        End If

    End Sub
#End Region

#End Region

#Region " Position vars"
    ''' <summary>
    ''' Last point accepted by ShowDescription; both start at 0, so a first move exactly at (0,0)
    ''' counts as unchanged.
    ''' </summary>
    Private m_iLastX As Integer
    Private m_iLastY As Integer
#End Region

#Region " Private subs"

#Region " ShowDescription"
    ''' <summary>
    ''' Returns False only for a repeat of the last recorded point, and records any new point as a
    ''' side effect. The pair (-1,-1) always returns True without being recorded. Example: calls
    ''' with (5,7), (5,7), (6,7) return True, False, True.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If (X = -1 And Y = -1) Then

            ShowDescription = True

        Else

            If (m_iLastX = X And m_iLastY = Y) Then

                ShowDescription = False

            Else

                m_iLastX = X : m_iLastY = Y
                ShowDescription = True


            End If

        End If

    End Function
#End Region

#Region " Me_MouseMove"
    ''' <summary>
    ''' Moving over the pane background, outside any checkbox, schedules the default prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ClearDescription(e.X, e.Y)

    End Sub
#End Region

    ''' <summary>
    ''' Stopping and disposing the timer keeps Elapsed from running against a disposed control.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

#Region " Me_Load"
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        On Error Resume Next

        SetHintVariables()
        ' The pair (-1,-1) bypasses the position filter, so the default prompt is scheduled on
        ' every load.
        ClearDescription(-1, -1)

    End Sub
#End Region

#End Region

End Class
