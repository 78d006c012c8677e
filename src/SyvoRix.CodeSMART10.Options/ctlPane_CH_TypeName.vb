''' <summary>
''' Reads three on/off marker settings (method, type and namespace names) from g_oAppSettings_HKCU
''' under the Markers section into check boxes, writes them back on save, and records whether any of
''' them differ from what was loaded. InitOptions must run before SaveOptions, because the change
''' test compares the boxes against the m_b snapshots that InitOptions takes. The pane also raises
''' ShowHint with explanatory text: at once when a box gains focus, and after a 500 ms pause when
''' the mouse moves over a box or over the pane itself. The delayed path runs through
''' SetDelayedHint, which shares sDelayedHint, the timer and the last mouse point with the timer
''' handler and ShowDescription.
''' </summary>
Friend Class ctlPane_CH_TypeName
    Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Section name shared by all three stored values, so reads and writes must use the same value
    ''' names under it.
    ''' </summary>
    Const S_REG_KEY = "Markers"

    ''' <summary>
    ''' Values as loaded by InitOptions; SaveOptions compares the current boxes against these.
    ''' </summary>
    Dim m_bMethod As Boolean
    Dim m_bType As Boolean
    Dim m_bNamespace As Boolean

    ''' <summary>
    ''' Only SaveOptions changes this and only ever to True, so once a save detects a difference it
    ''' stays True for this instance.
    ''' </summary>
    Dim bHighlightModeChanged As Boolean = False

    ReadOnly Property HighlightModeChanged() As Boolean
        Get
            Return bHighlightModeChanged
        End Get
    End Property

    Public Sub InitOptions()

        With GlobalTypes.g_oAppSettings_HKCU
            ' A missing value defaults to 1, so each marker starts enabled; any nonzero stored
            ' number reads as checked.
            chkEnableMethod.Checked = CInt(.GetSetting(S_REG_KEY, "MarkersMethodNameEnabled", 1)) <> 0
            m_bMethod = chkEnableMethod.Checked

            chkEnableType.Checked = CInt(.GetSetting(S_REG_KEY, "MarkersTypeNameEnabled", 1)) <> 0
            m_bType = chkEnableType.Checked

            chkEnableNamespace.Checked = CInt(.GetSetting(S_REG_KEY, "MarkersNamespaceNameEnabled", 1)) <> 0
            m_bNamespace = chkEnableNamespace.Checked

        End With
    End Sub

    Public Sub SaveOptions()
        With GlobalTypes.g_oAppSettings_HKCU
            ' IIf writes 1 or 0, which the nonzero test in InitOptions reads back as the same
            ' state.
            .SaveSetting(S_REG_KEY, "MarkersMethodNameEnabled", IIf(chkEnableMethod.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "MarkersTypeNameEnabled", IIf(chkEnableType.Checked, 1, 0)) 'Enables marking a class name in code.
            .SaveSetting(S_REG_KEY, "MarkersNamespaceNameEnabled", IIf(chkEnableNamespace.Checked, 1, 0))
        End With

        ' A save with no differences leaves the flag as it was rather than clearing it.
        If (m_bMethod <> chkEnableMethod.Checked) Or (m_bType <> chkEnableType.Checked) Or (m_bNamespace <> chkEnableNamespace.Checked) Then bHighlightModeChanged = True

    End Sub

    Private Sub chkEnableMethod_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkEnableMethod)
    End Sub

    ''' <summary>
    ''' Created on first use in SetDelayedHint; SynchronizingObject = Me makes Elapsed run on the
    ''' control's UI thread, where raising ShowHint is expected.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String

#Region "HintVariables"
    'Hints begin
    Dim sHintchkEnableMethod As String
    Dim sHintchkEnableType As String
    Dim sHintchkEnableNamespace As String

    Private Sub SetHintVariables()

        'Hints
        sHintchkEnableMethod = "Check this in order to highlight in code the methods' name."
        sHintchkEnableType = "Check this in order to highlight in code the types' name."
        sHintchkEnableNamespace = "Check this in order to highlight in code the namespaces' name."
    End Sub
#End Region

    Private Sub chkEnableMethod_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableMethod.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableMethod)
    End Sub

    Private Sub chkEnableNamespace_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableNamespace.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableNamespace)
    End Sub

    Private Sub chkEnableType_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableType.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableType)
    End Sub

    ''' <summary>
    ''' Omits the hint, so the empty default makes the timer handler show the general prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Int32, ByVal Y As Int32, Optional ByVal sHint As String = "")
        ' ShowDescription runs first and updates the stored point, but the timer is only restarted
        ' when the hint text differs. For example, moving within chkEnableType from (5,7) to (6,7)
        ' keeps the same hint, so nothing is restarted.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If

                ' Stop then Start resets the 500 ms countdown, so the hint appears only once the
                ' pointer rests on a new area.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        ' An empty hint means the pointer is over the pane, not a box, so the general prompt is
        ' shown.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Dim m_iLastX As Integer
    Dim m_iLastY As Integer

    ''' <summary>
    ''' Returns False when called again with the same coordinates as the last call, so a MouseMove
    ''' that reports an unchanged point does not restart the hint timer, unless the hint changed.
    ''' Passing -1, -1 skips the check and leaves the stored point unchanged.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Int32 = -1, Optional ByVal Y As Int32 = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            If m_iLastX = X And m_iLastY = Y Then
                ShowDescription = False
            Else
                m_iLastX = X
                m_iLastY = Y
                ShowDescription = True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        ' Must run before any hint is raised, or the hint fields are still Nothing.
        Call SetHintVariables()

        ' sDelayedHint starts as Nothing and the empty default differs from it, so the timer
        ' starts and the general prompt appears 500 ms after load.
        Call ClearDescription(-1, -1)

    End Sub

    Private Sub chkEnableNamespace_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableNamespace.Enter
        RaiseEvent ShowHint(sHintchkEnableNamespace)
    End Sub

    Private Sub chkEnableType_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableType.Enter
        RaiseEvent ShowHint(sHintchkEnableType)
    End Sub

    Private Sub chkEnableMethod_Enter1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableMethod.Enter
        RaiseEvent ShowHint(sHintchkEnableMethod)
    End Sub

    Private Sub chkEnableNamespace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableNamespace.CheckedChanged

    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Stopping and disposing the timer keeps Elapsed from firing into a disposed control.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

End Class
