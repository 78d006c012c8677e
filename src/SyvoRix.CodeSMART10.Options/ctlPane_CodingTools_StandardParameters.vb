' Lets the user view and edit the format strings used for the {Date} and {Time} standard
' parameters, stored under the "StandardParameters" key through g_oAppSettings_HKCU. InitOptions
' loads each stored format into a combo item. Edits in txtFormat go straight into the selected
' item's Format in memory, and SaveOptions writes every item back. The m_bIgnoreChange flag stops
' the pane's own writes to txtFormat from being copied into an item. Focus changes raise ShowHint
' at once, while mouse movement schedules the hint through a 500 ms timer.
Imports SyvoRix.CodeSMART10.Globals

Friend Class ctlPane_CodingTools_StandardParameters
    Public Event ShowHint(ByVal HintMsg As String)

    Private Const S_REG_KEY As String = "StandardParameters"
    ''' <summary>
    ''' True only while the pane itself assigns txtFormat.Text, so that txtFormat_TextChanged does
    ''' not copy that text into the selected item.
    ''' </summary>
    Private m_bIgnoreChange As Boolean

    ''' <summary>
    ''' One combo entry holding a parameter's display name, its settings value name, its default
    ''' format and its current format. ToString returns the name, which is what the combo box shows.
    ''' </summary>
    Private Class MyComboItem
        Private sParameterName As String = ""
        Private sRegKey As String = ""
        Private sDefaultFormat As String = ""
        Private sFormat As String = ""
        Private sDescription As String = ""

        Public Sub New(ByVal ParameterName As String, ByVal RegKey As String, ByVal DefaultFormat As String, ByVal Format As String, Optional ByVal Description As String = "")
            sParameterName = ParameterName
            sRegKey = RegKey
            sDefaultFormat = DefaultFormat
            If Format Is Nothing Then Format = ""
            ' A null or whitespace-only stored format falls back to the default; for example, an
            ' empty DateFormat setting yields "m/d/yyyy". Only the check trims, so a non-blank
            ' value is kept with its spaces.
            If Format.Trim.Length = 0 Then
                sFormat = DefaultFormat
            Else
                sFormat = Format
            End If
            sDescription = Description
        End Sub

        Public Property ParameterName() As String
            Get
                Return sParameterName
            End Get
            Set(ByVal Value As String)
                sParameterName = Value
            End Set
        End Property

        Public Property RegKey() As String
            Get
                Return sRegKey
            End Get
            Set(ByVal Value As String)
                sRegKey = Value
            End Set
        End Property

        Public Property DefaultFormat() As String
            Get
                Return sDefaultFormat
            End Get
            Set(ByVal Value As String)
                sDefaultFormat = Value
            End Set
        End Property

        Public Property Format() As String
            Get
                Return sFormat
            End Get
            Set(ByVal Value As String)
                sFormat = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return sDescription
            End Get
            Set(ByVal Value As String)
                sDescription = Value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return sParameterName
        End Function
    End Class

    ''' <summary>
    ''' Each setting is read with "" as the fallback, so a missing value becomes the item's default
    ''' through the constructor.
    ''' </summary>
    Public Sub InitOptions()
        Dim oMyComboItem As MyComboItem

        'Date Format
        oMyComboItem = New MyComboItem("{Date}", "DateFormat", "m/d/yyyy", g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DateFormat", ""))

        oMyComboItem.Description = "Characters you can use to create user-defined date formats:" & vbCrLf & vbCrLf & _
        "    m - Month" & vbCrLf & _
        "    d - Day" & vbCrLf & _
        "    y - Year" & vbCrLf & vbCrLf & _
        "    e.g. mm/d/yyyy, d/m/yyyy"


        cmbStdParameters.Items.Add(oMyComboItem)

        'Time Format
        oMyComboItem = New MyComboItem("{Time}", "TimeFormat", "hh:mm:ss", g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "TimeFormat", ""))

        oMyComboItem.Description = "Characters you can use to create user-defined time formats:" & vbCrLf & vbCrLf & _
        "    h - Hour" & vbCrLf & _
        "    m - Minutes" & vbCrLf & _
        "    s - Seconds" & vbCrLf & vbCrLf & _
        "    e.g. h:mm, hh:mm AM/PM"

        cmbStdParameters.Items.Add(oMyComboItem)

        ' Moving the selection from -1 to 0 raises SelectedIndexChanged, which fills txtFormat and
        ' lblDescription for {Date}.
        cmbStdParameters.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Writes every item, whether changed or not. A format the user cleared is saved as the default
    ''' rather than as an empty string.
    ''' </summary>
    Public Sub SaveOptions()
        Dim oItem As MyComboItem

        Dim sFormat As String = ""
        For Each oItem In cmbStdParameters.Items
            sFormat = oItem.Format
            If sFormat Is Nothing Then
                sFormat = oItem.DefaultFormat
            ElseIf sFormat.Trim.Length = 0 Then
                sFormat = oItem.DefaultFormat
            Else
                sFormat = oItem.Format
            End If
            g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, oItem.RegKey, sFormat)
        Next
    End Sub

    Private Sub cmbStdParameters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStdParameters.SelectedIndexChanged
        Try
            Dim oMyItm As MyComboItem = CType(Me.cmbStdParameters.SelectedItem, MyComboItem)
            ' Assigning txtFormat.Text raises TextChanged synchronously, so the flag must be set
            ' before the assignment below.
            m_bIgnoreChange = True ' to prevent the changes being applied to current item

            ' Format is null only if the property was set to Nothing, because the constructor
            ' never leaves it null.
            If Not oMyItm.Format Is Nothing Then
                Me.txtFormat.Text = oMyItm.Format
            Else
                Me.txtFormat.Text = oMyItm.DefaultFormat
            End If

            ' assign the parameter description in the label
            Me.lblDescription.Text = oMyItm.Description
        Catch ex As Exception
            ExceptionMessage("Exception while selecting standard parameters.", ex)
        End Try

        ' Reset after the Try block so the flag is cleared even when an exception was reported.
        m_bIgnoreChange = False
    End Sub

    Private Sub txtFormat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFormat.TextChanged
        ' With the flag set, the change came from the pane itself rather than from typing.
        If (m_bIgnoreChange) Then Exit Sub

        ' If nothing is selected, oMyItm is Nothing and the failed assignment is skipped. Each
        ' keystroke updates the item in memory, and nothing is persisted until SaveOptions.
        On Error Resume Next
        Dim oMyItm As MyComboItem = CType(Me.cmbStdParameters.SelectedItem, MyComboItem)

        oMyItm.Format = txtFormat.Text
    End Sub

    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        Try
            Dim oMyItm As MyComboItem = CType(Me.cmbStdParameters.SelectedItem, MyComboItem)

            ' The item is reset first, and then the text box is updated under the flag, so
            ' TextChanged does not assign the same value a second time. The reset is not persisted
            ' until SaveOptions runs.
            oMyItm.Format = oMyItm.DefaultFormat

            m_bIgnoreChange = True ' to prevent the changes being applied to current item
            Me.txtFormat.Text = oMyItm.Format
            m_bIgnoreChange = False
        Catch ex As Exception
            ExceptionMessage("Exception while setting default values.", ex)
        End Try
    End Sub

    Private Sub cmbStdParameters_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStdParameters.Enter
        ' Focus hints are raised immediately and do not go through the delay timer.
        RaiseEvent ShowHint(sHintcmbStdParameters)
    End Sub

    Private Sub txtFormat_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFormat.Enter
        RaiseEvent ShowHint(sHinttxtFormat)
    End Sub

    Private Sub btnDefault_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Enter
        RaiseEvent ShowHint(sHintbtnDefault)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)

        ' Applies the font chosen from g_dteMain to the format box. Errors here are ignored so the
        ' pane still loads.
        SetControlFont(txtFormat, g_dteMain)
    End Sub

#Region "Show tooltip with highlight info"
    ''' <summary>
    ''' Created lazily by SetDelayedHint the first time a hint is scheduled.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' The hint currently scheduled. It starts as Nothing until the first call to SetDelayedHint.
    ''' </summary>
    Private sDelayedHint As String

    Private sHintcmbStdParameters As String
    Private sHinttxtFormat As String
    Private sHintbtnDefault As String

    Private Sub SetHintVariables()
        sHintcmbStdParameters = "Select a standard parameter from the list in order to see or change its format string."
        sHinttxtFormat = "Enter here the string format of the currently selected standard parameter."
        sHintbtnDefault = "Click to set the default string format for the currently selected standard parameter."
    End Sub

    Private Sub cmbStdParameters_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbStdParameters.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbStdParameters)
    End Sub
    Private Sub txtFormat_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtFormat.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtFormat)
    End Sub
    Private Sub btnDefault_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDefault.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnDefault)
    End Sub

    ''' <summary>
    ''' Schedules an empty hint, which the Elapsed handler turns into the generic prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' The timer restarts only when the hint changed. The hint then
        ' appears once the pointer rests for 500 ms.
        If (ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint)) AndAlso Not String.Equals(sHint, sDelayedHint) Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop followed by Start resets the countdown, so the 500 ms is measured from the
            ' latest change.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The pane is the SynchronizingObject, so Elapsed runs on the UI thread and ShowHint handlers
    ''' run there too.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' The timer's AutoReset is left at its default, so stopping here makes each scheduled hint
        ' fire once instead of every 500 ms.
        oTmrDelayedHint.Stop()
        ' An empty hint comes from ClearDescription and shows the generic prompt instead.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' The Static locals persist across calls. The function returns True for the (-1, -1) sentinel
    ''' or for a new position, and False for a repeat. For example, (10, 5) followed by (10, 5)
    ''' returns True and then False. Because the Static locals start at 0, a first call at (0, 0)
    ''' returns False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static m_LastX As Integer
        Static m_LastY As Integer

        If X = -1 And Y = -1 Then
            Return True
        ElseIf m_LastX = X And m_LastY = Y Then
            Return False
        Else
            m_LastX = X
            m_LastY = Y
            Return True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' Hint texts must be set before any hint is scheduled. ClearDescription(-1, -1) schedules
        ' "", and String.Equals("", Nothing) is False, so the generic prompt appears 500 ms after
        ' load.
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stops and releases the timer when the pane is disposed, so no further Elapsed runs are
        ' scheduled.
        If Not oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
#End Region

End Class
