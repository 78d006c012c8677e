''' <summary>
''' Options pane that loads four on/off switches for the text-suggestion list from the current-user
''' settings store, lets the user edit them, and writes them back as 1 or 0. The host calls
''' InitOptions to fill the boxes, SaveOptions to persist them, and NeedMessage to warn that a
''' restart is needed if any box was clicked. The first box gates the other three: when it is
''' cleared, they are disabled but keep their values. Status-bar hints go out through ShowHint,
''' either at once on focus or through a 500 ms timer when the pointer rests.
''' </summary>
Friend Class ctlPane_CodingTools_TextSuggest
    Inherits System.Windows.Forms.UserControl

#Region " Event Handlers "
    Public Event ShowHint(ByVal HintMsg As String)
    ''' <summary>
    ''' Settings section shared by every read in InitOptions and every write in SaveOptions, so the
    ''' value names under it must match in both places.
    ''' </summary>
    Private Const S_REG_KEY As String = "TextSuggest"
#End Region

    ''' <summary>
    ''' The checkbox clicks set m_IsDirty; InitOptions and NeedMessage clear it.
    ''' </summary>
    Private m_IsDirty As Boolean
    ''' <summary>
    ''' Set by any of the four click handlers and exposed through EnableChanged; unlike m_IsDirty,
    ''' neither InitOptions nor NeedMessage resets it.
    ''' </summary>
    Private m_bEnableChanged As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

#Region " Initialize Options "

    Public Sub InitOptions()
        With g_oAppSettings_HKCU
            ' Each value defaults to 1 when absent, so a fresh profile shows every box checked;
            ' CInt then CBool turns any nonzero stored value into True and 0 into False.
            chkEnableText.Checked = _
                CBool(CInt(.GetSetting(S_REG_KEY, "EnableTextSuggestList", 1)))

            chkADd.Checked = _
                CBool(CInt(.GetSetting(S_REG_KEY, "AddControlStatements", 1)))

            chkAddStatements.Checked = _
                CBool(CInt(.GetSetting(S_REG_KEY, "AddStandardStatements", 1)))

            chkAddUser.Checked = _
                CBool(CInt(.GetSetting(S_REG_KEY, "AddUserDefinedStatements", 1)))
        End With
        ' Applies the same gating as chkEnableText_Click, so loaded state and clicked state look
        ' alike.
        If chkEnableText.Checked = False Then
            chkADd.Enabled = False
            chkAddStatements.Enabled = False
            chkAddUser.Enabled = False
        Else
            chkADd.Enabled = True
            chkAddStatements.Enabled = True
            chkAddUser.Enabled = True
        End If
        ' Loading counts as no change, so a NeedMessage call right after it stays silent.
        m_IsDirty = False
    End Sub
#End Region

#Region " Save Options "

    ''' <summary>
    ''' Writes 1 for checked and 0 for cleared, the form InitOptions reads back; disabled
    ''' sub-options are saved with whatever value they still hold.
    ''' </summary>
    Public Sub SaveOptions()
        With g_oAppSettings_HKCU

            .SaveSetting( _
                S_REG_KEY, "EnableTextSuggestList", _
                IIf(chkEnableText.Checked, 1, 0))

            .SaveSetting( _
                S_REG_KEY, "AddControlStatements", _
                IIf(chkADd.Checked, 1, 0))

            .SaveSetting( _
                S_REG_KEY, "AddStandardStatements", _
                IIf(chkAddStatements.Checked, 1, 0))

            .SaveSetting( _
                S_REG_KEY, "AddUserDefinedStatements", _
                IIf(chkAddUser.Checked, 1, 0))

        End With
    End Sub

    ''' <summary>
    ''' Shows the restart notice at most once per batch of clicks, because clearing the flag makes a
    ''' second call silent until another box is clicked.
    ''' </summary>
    Public Sub NeedMessage()


        If m_IsDirty = True Then

            MsgBox("Changing these options require for 'CodeSMART 2009 for VS.NET' " & _
               "to be re-initialized. Please restart all currently " & _
               "loaded Visual Basic/C# instances or unload/reload " & _
               "CodeSMART by using the 'Add-In Manager' in each " & _
               "of these instances.", vbExclamation, _
               "CodeSMART")
            m_IsDirty = False

        End If

    End Sub
#End Region

#Region " Check Boxes "
    ''' <summary>
    ''' The handler reads Checked after the click has toggled it, so clearing the master box
    ''' disables the three sub-options in the same step.
    ''' </summary>
    Private Sub chkEnableText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableText.Click

        If chkEnableText.Checked = False Then
            chkADd.Enabled = False
            chkAddStatements.Enabled = False
            chkAddUser.Enabled = False
        Else
            chkADd.Enabled = True
            chkAddStatements.Enabled = True
            chkAddUser.Enabled = True
        End If
        m_bEnableChanged = True
        m_IsDirty = True
    End Sub

    ''' <summary>
    ''' Each sub-option click marks the pane as changed in both flags; the checkbox value itself is
    ''' read only in SaveOptions.
    ''' </summary>
    Private Sub chkADd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkADd.Click
        m_bEnableChanged = True
        m_IsDirty = True

    End Sub

    ''' <summary>
    ''' Keyboard focus shows the hint at once through ShowHint, bypassing the delay timer used for
    ''' mouse movement.
    ''' </summary>
    Private Sub chkEnableText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableText.Enter
        RaiseEvent ShowHint(sHintchkEnableText)

    End Sub

    Private Sub chkADd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkADd.Enter
        RaiseEvent ShowHint(sHintchkADd)

    End Sub

    Private Sub chkAddStatements_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAddStatements.Click
        m_bEnableChanged = True
        m_IsDirty = True

    End Sub

    Private Sub chkAddStatements_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAddStatements.Enter
        RaiseEvent ShowHint(sHintchkAddStatements)

    End Sub

    Private Sub chkAddUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAddUser.Click
        m_bEnableChanged = True
        m_IsDirty = True

    End Sub

    Private Sub chkAddUser_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAddUser.Enter
        RaiseEvent ShowHint(sHintchkAddUser)
    End Sub

#End Region

#Region " Hint Display Stuff "
    ''' <summary>
    ''' Created lazily on the first SetDelayedHint call and shared by every control on the pane;
    ''' sDelayedHint holds the text it will publish.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String
    ''' <summary>
    ''' These hint texts stay Nothing until Me_Load calls SetHintVariables.
    ''' </summary>
    Private sHintchkEnableText As String
    Private sHintchkADd As String
    Private sHintchkAddStatements As String
    Private sHintchkAddUser As String

    Private Sub SetHintVariables()
        ' Fill hint variable with text which should appear in the status bar at the bottom of the CodeSMART options control.

        sHintchkEnableText = "Check this option in order to activate the SmartComplete feature."
        sHintchkADd = "Use this option to specify whether or not should CodeSMART show control statement items when displaying the SmartComplete window."
        sHintchkAddStatements = "Use this option to specify whether or not should CodeSMART show regular statement items when displaying the SmartComplete window."
        sHintchkAddUser = "Use this option to specify whether or not should CodeSMART show user defined statement items when displaying the SmartComplete window."

    End Sub

    ''' <summary>
    ''' Coordinates are relative to the checkbox under the pointer and serve only the repeat check
    ''' in ShowDescription.
    ''' </summary>
    Private Sub chkEnableText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableText.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableText)

    End Sub
    Private Sub chkADd_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkADd.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkADd)

    End Sub

    Private Sub chkAddStatements_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAddStatements.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkAddStatements)

    End Sub

    Private Sub chkAddUser_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAddUser.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkAddUser)

    End Sub

    ''' <summary>
    ''' An empty hint makes the timer publish the general prompt instead of a setting description.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' If the mouse is moved from a checkbox to a none, we should not show any hint.
        SetDelayedHint(X, Y, "")

    End Sub

    ''' <summary>
    ''' A repeat of the last coordinates is ignored. The timer restarts only when the text changes,
    ''' so a hint shows 500 ms after the pointer settles on a new target. VB compares Nothing and ""
    ''' as equal, so an empty hint before any hint was stored is let through explicitly.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' First check whether the X and Y has changed, otherwise no need to spend CPU time in setting a new hint.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                ' The SynchronizingObject is the pane, so Elapsed runs on the UI thread.
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500.0!
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' Stopping first makes the timer fire once per restart in SetDelayedHint, since it would
    ''' otherwise repeat every 500 ms; an empty stored hint is replaced by the general prompt.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        oTmrDelayedHint.Stop()


        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    ''' <summary>
    ''' The remembered point starts at 0,0 and persists across calls, while -1,-1 always counts as a
    ''' change and is not remembered. Example: (4,9) then (4,9) returns True then False, while (4,9)
    ''' then (5,9) returns True both times.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static oldX As Integer
        Static oldY As Integer

        If X = -1 And Y = -1 Then
            Return True
        End If

        If oldX = X And oldY = Y Then
            Return False
        End If

        oldX = X
        oldY = Y

        Return True

    End Function

    ''' <summary>
    ''' A pointer over the pane itself, not over a checkbox, clears the hint back to the general
    ''' prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Trace: sDelayedHint is Nothing and ShowDescription(-1,-1) is True, so the empty hint is
    ''' stored and the timer started; 500 ms later the general prompt appears.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

#End Region

    ''' <summary>
    ''' Tells the host whether any checkbox was clicked since the pane was created.
    ''' </summary>
    Public ReadOnly Property EnableChanged() As Boolean
        Get
            Return m_bEnableChanged
        End Get
    End Property
End Class
