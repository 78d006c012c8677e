' Loads and saves three on/off highlight settings (method, type and namespace names) under the
' "Markers" key of the per-user settings object, and shows a hint for the checkbox the user points
' at or focuses. InitOptions fills the checkboxes and snapshots their states. SaveOptions writes
' the states back as 1 or 0 and compares them with that snapshot to set HighlightModeChanged, so
' InitOptions must run first. Mouse moves feed SetDelayedHint, which restarts a 500 ms timer only
' when the hint text changes. When the timer fires, ShowHint is raised with that text, or with a
' general prompt when the text is empty.
Imports CyvaTor.GlobalConsts

Friend Class ctlPane_CH_TypeName

#Region " InternalMembers "
    Private Const S_REG_KEY As String = "Markers"
#End Region

#Region " OptionsPageValues "
    Private m_bMethod As Boolean
    Private m_bType As Boolean
    Private m_bNamespace As Boolean
#End Region


#Region " HighlightModeChanged "
    ''' <summary>
    ''' Set to True by SaveOptions when any checkbox differs from the state InitOptions loaded;
    ''' nothing in this class sets it back to False.
    ''' </summary>
    Private bHighlightModeChanged As Boolean = False
    Public ReadOnly Property HighlightModeChanged() As Boolean
        Get
            Return bHighlightModeChanged
        End Get
    End Property
#End Region

#Region " Initialize Options "
    Public Sub InitOptions()

        With GlobalTypes.g_oAppSettings_HKCU

            ' The stored value goes through CInt then CBool, so 0 reads as unchecked and any other
            ' number as checked; each m_b field keeps the loaded state for SaveOptions to compare.
            chkEnableMethod.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "MarkersMethodNameEnabled", 1)))
            m_bMethod = chkEnableMethod.Checked

            chkEnableType.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "MarkersTypeNameEnabled", 1)))
            m_bType = chkEnableType.Checked

            chkEnableNamespace.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "MarkersNamespaceNameEnabled", 1)))
            m_bNamespace = chkEnableNamespace.Checked

        End With
    End Sub
#End Region

#Region " Save Options "
    Public Sub SaveOptions()

        With GlobalTypes.g_oAppSettings_HKCU

            ' Booleans are stored as 1 or 0, matching the CInt/CBool conversion in InitOptions.
            .SaveSetting(S_REG_KEY, "MarkersMethodNameEnabled", IIf(chkEnableMethod.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "MarkersTypeNameEnabled", IIf(chkEnableType.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "MarkersNamespaceNameEnabled", IIf(chkEnableNamespace.Checked, 1, 0))

            ' Or does not short-circuit, so all three comparisons run; loaded True/True/False and
            ' saved True/True/True counts as a change.
            If m_bMethod <> chkEnableMethod.Checked Or _
                    m_bType <> chkEnableType.Checked Or _
                    m_bNamespace <> chkEnableNamespace.Checked Then

                bHighlightModeChanged = True
            End If
        End With

    End Sub
#End Region

#Region " Enter Method "
    Private Sub chkEnableMethod_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkEnableMethod)
    End Sub
#End Region

#Region " Show Hint Event "
    Public Event ShowHint(ByVal HintMsg As String)
#End Region

    ''' <summary>
    ''' Created lazily by SetDelayedHint; WithEvents wires oTmrDelayedHint_Elapsed once it is
    ''' assigned, and Me_Disposed releases it.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer

#Region " SetHintVariables "
    Private sHintchkEnableMethod As String
    Private sHintchkEnableType As String
    Private sHintchkEnableNamespace As String

    ''' <summary>
    ''' Me_Load calls this first, because the Enter and MouseMove handlers pass these fields on as
    ''' hint text.
    ''' </summary>
    Private Sub SetHintVariables()

        sHintchkEnableMethod = "Check this in order to highlight in code the methods' name."
        sHintchkEnableType = "Check this in order to highlight in code the types' name."
        sHintchkEnableNamespace = "Check this in order to highlight in code the namespaces' name."

    End Sub
#End Region

#Region " Mouse Move "
    Private Sub chkEnableMethod_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableMethod.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableMethod)
    End Sub

    Private Sub chkEnableNamespace_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableNamespace.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableNamespace)
    End Sub

    Private Sub chkEnableType_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableType.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableType)
    End Sub
#End Region

#Region " ClearDescription "
    ''' <summary>
    ''' Passes an empty hint, so when the timer fires the general prompt replaces any checkbox hint.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        'reset mouse position
        SetDelayedHint(X, Y)

    End Sub
#End Region

#Region " SetDelayedHint "
    Private sDelayedHint As String
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' ShowDescription runs first and stores the position as a side effect; the same position
        ' with the same hint leaves any pending countdown untouched.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' Only a new hint text, or the first call while sDelayedHint is still Nothing, restarts
        ' the timer; moving from (5,7) to (6,7) over the same checkbox keeps the running
        ' countdown.
        If sDelayedHint Is Nothing OrElse Not sHint = sDelayedHint Then

            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then

                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' SynchronizingObject makes Elapsed run on this control's UI thread, so the
                ' handler can raise ShowHint for UI code.
                oTmrDelayedHint.SynchronizingObject = Me

            End If

            ' Stop then Start resets the countdown, so a hint appears only after the text has
            ' stayed unchanged for 500 ms.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()

        End If

    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here turns the repeating timer into a one-shot, giving one ShowHint per
        ' restart.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)    'the moved-on-control description
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")    'the form description
        End If
    End Sub
#End Region

#Region " ShowDescription "
    Private m_iLastX As Integer
    Private m_iLastY As Integer
    ''' <summary>
    ''' The pair -1,-1 (the Load call) always counts as new and is never stored; any other pair
    ''' returns False only when it equals the last stored pair, and otherwise becomes the new last
    ''' pair.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If X = -1 And Y = -1 Then
            Return True
        ElseIf m_iLastX = X And m_iLastY = Y Then
            Return False
        End If
        m_iLastX = X
        m_iLastY = Y
        Return True

    End Function
#End Region

#Region " MouseMove "
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
#End Region

#Region " Form Load "
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        SetHintVariables()
        ' With sDelayedHint still Nothing, this starts the timer, so the general prompt appears
        ' 500 ms after loading.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then oTmrDelayedHint.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' Focus arriving by keyboard or click shows the hint at once, without the timer.
    ''' </summary>
    Private Sub chkEnableNamespace_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableNamespace.Enter
        RaiseEvent ShowHint(sHintchkEnableNamespace)
    End Sub

    Private Sub chkEnableType_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableType.Enter
        RaiseEvent ShowHint(sHintchkEnableType)
    End Sub

    Private Sub chkEnableMethod_Enter1(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableMethod.Enter
        RaiseEvent ShowHint(sHintchkEnableMethod)
    End Sub


End Class
