' Lets the user edit which property names appear as Property Tips and which are checked, storing
' them per user under the PropertyTips settings key. InitOptions fills the checked list from a
' semicolon-separated "Properties" value and one 1/0 value per name. SaveOptions writes both back
' from whatever the list holds, so it relies on InitOptions having filled the list first. Add and
' Remove edit the list in place, and the nine built-in names can be unchecked but not removed.
' Hint texts reach the host through ShowHint: at once on Enter, and after a 500 ms wait on one
' shared timer on mouse moves.
#Region "Imports directives"
Imports System.Diagnostics.Debug
Imports System.ComponentModel
#End Region

Friend Class ctlPane_Tips_Properties

#Region "Local variables"
    ''' <summary>
    ''' Raised with the text to display, either directly from an Enter handler or from the timer's
    ''' Elapsed handler.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)
    ''' <summary>
    ''' The status pane uses the same key for its "Enabled" flag; per-property check values sit
    ''' beside the "Properties" list value.
    ''' </summary>
    Private Const S_REG_KEY As String = "PropertyTips"
#End Region

#Region "Init options"
    Public Sub InitOptions()
        With g_oAppSettings_HKCU
            Dim sProperties As String
            Dim sData() As String
            Dim iCounter, iMinIdx, iMaxIdx As Integer

            'Populate property tips
            clbProperties.Items.Clear()
            ' The default is the nine built-in names, which are the ones the Click handler refuses
            ' to remove.
            sProperties = CStr(.GetSetting(S_REG_KEY, "Properties", "(Type);Name;Text;TabStop;TabIndex;Location.X;Location.Y;Size.Width;Size.Height"))
            sData = Split(sProperties, ";")
            ' From here on, a failing statement is skipped, including setting SelectedIndex when
            ' nothing was added.
            On Error Resume Next
            iMinIdx = LBound(sData)
            iMaxIdx = UBound(sData)
            ' Entries are added only when the split yields at least two names; a stored value
            ' holding a single name adds nothing.
            If iMaxIdx - iMinIdx > 0 Then
                For iCounter = iMinIdx To iMaxIdx
                    'Fix missing characters "." from older versions
                    If sData(iCounter).Equals("Left") Then
                        sData(iCounter) = "Location.X"
                    ElseIf sData(iCounter).Equals("Top") Then
                        sData(iCounter) = "Location.Y"
                    ElseIf sData(iCounter).Equals("Width") Then
                        sData(iCounter) = "Size.Width"
                    ElseIf sData(iCounter).Equals("Height") Then
                        sData(iCounter) = "Size.Height"
                    End If
                    'Add entry
                    clbProperties.Items.Add(sData(iCounter), CBool(.GetSetting(S_REG_KEY, sData(iCounter), 1)))
                Next iCounter
            End If

            'Reset controls 
            clbProperties.SelectedIndex = 0
            ' Called directly so that the Remove button reflects item 0 using the Click handler's
            ' rule.
            clbProperties_Click(Nothing, Nothing)
        End With
    End Sub
#End Region

#Region "Save options"
    ''' <summary>
    ''' For items A and B this builds ";A;B", and Mid then drops the first character to give "A;B";
    ''' an empty list saves "".
    ''' </summary>
    Public Sub SaveOptions()
        Dim sProperties As String = ""
        Dim iCounter As Integer

        For iCounter = 0 To clbProperties.Items.Count - 1
            sProperties = sProperties & ";" & clbProperties.Items(iCounter).ToString
            If clbProperties.GetItemChecked(iCounter) Then
                ' A checked item is written as 1 only when the stored value is not already true,
                ' and unchecked items are always written as 0; values for removed names remain
                ' stored.
                If Not CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, clbProperties.Items(iCounter).ToString, 1)) Then
                    g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, clbProperties.Items(iCounter).ToString, 1)
                End If
            Else
                g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, clbProperties.Items(iCounter).ToString, 0)
            End If
        Next iCounter

        'Save property list
        sProperties = Mid(sProperties, 2)
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Properties", sProperties)
    End Sub
#End Region

#Region "clbProperties"
    Private Sub clbProperties_Click(sender As Object, e As EventArgs) Handles clbProperties.Click
        Dim sProperty As String
        sProperty = clbProperties.SelectedItem.ToString
        ' Remove is enabled only for names outside the nine built-ins; GotFocus and
        ' SelectedIndexChanged repeat this list, and it must match the default in InitOptions.
        btnRemove.Enabled = sProperty <> "(Type)" And sProperty <> "Name" And sProperty <> "Text" _
                        And sProperty <> "TabStop" And sProperty <> "TabIndex" _
                        And sProperty <> "Location.X" And sProperty <> "Location.Y" _
                        And sProperty <> "Size.Width" And sProperty <> "Size.Height"
    End Sub

    Private Sub clbProperties_Enter(sender As Object, e As EventArgs) Handles clbProperties.Enter
        RaiseEvent ShowHint(sHintclbProperties)
    End Sub

    ''' <summary>
    ''' Compares lower-cased text, so "text" counts as a duplicate of "Text".
    ''' </summary>
    Private Function PropertyExists(Name As String) As Boolean
        Dim iCounter As Integer
        With clbProperties
            For iCounter = 0 To .Items.Count - 1
                If LCase(.Items(iCounter).ToString) = LCase(Name) Then Return True
            Next iCounter
        End With
        Return False
    End Function

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim sNewProperty As String = ""
        ' Trim turns blank or cancelled input into "", which the length check ignores.
        sNewProperty = Trim(InputBox("Please enter below the name of the property to include in the PropertyTips grid:", "CodeSMART", ""))
        If Len(sNewProperty) > 0 Then
            If Not PropertyExists(sNewProperty) Then
                ' Added without a check state, so the new name starts unchecked and is stored only
                ' by SaveOptions.
                clbProperties.Items.Add(sNewProperty)
            Else
                MsgBox("The '" & sNewProperty & "' property already exists.", MsgBoxStyle.Exclamation, "CodeSMART")
            End If
        End If
    End Sub

    Private Sub btnAdd_Enter(sender As Object, e As EventArgs) Handles btnAdd.Enter
        RaiseEvent ShowHint(sHintbtnAdd)
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        Try
            ' Any removal error is discarded; selecting index 0 raises SelectedIndexChanged, which
            ' updates the Remove button for the new selection.
            clbProperties.Items.Remove(clbProperties.SelectedItem)
        Catch
        End Try
        clbProperties.SelectedIndex = 0
    End Sub

    Private Sub btnRemove_Enter(sender As Object, e As EventArgs) Handles btnRemove.Enter
        RaiseEvent ShowHint(sHintbtnRemove)
    End Sub

    Private Sub clbProperties_GotFocus(sender As Object, e As EventArgs) Handles clbProperties.GotFocus
        Dim sProperty As String
        sProperty = clbProperties.SelectedItem.ToString
        btnRemove.Enabled = sProperty <> "(Type)" And sProperty <> "Name" And sProperty <> "Text" _
                        And sProperty <> "TabStop" And sProperty <> "TabIndex" _
                        And sProperty <> "Location.X" And sProperty <> "Location.Y" _
                        And sProperty <> "Size.Width" And sProperty <> "Size.Height"
    End Sub

    Private Sub clbProperties_SelectedIndexChanged(sender As Object, e As EventArgs) Handles clbProperties.SelectedIndexChanged
        Dim sProperty As String
        sProperty = clbProperties.SelectedItem.ToString
        btnRemove.Enabled = sProperty <> "(Type)" And sProperty <> "Name" And sProperty <> "Text" _
                        And sProperty <> "TabStop" And sProperty <> "TabIndex" _
                        And sProperty <> "Location.X" And sProperty <> "Location.Y" _
                        And sProperty <> "Size.Width" And sProperty <> "Size.Height"
    End Sub
#End Region

#Region "Methods"

#Region "Delayed hint handler"
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Holds the queued hint and stays Nothing until Me_Load makes the first SetDelayedHint call
    ''' with "".
    ''' </summary>
    Private sDelayedHint As String
#End Region

#Region "Set hint types and variables"
    Private sHintclbProperties As String
    Private sHintbtnAdd As String
    Private sHintbtnRemove As String

    ''' <summary>
    ''' Must run before the Enter and MouseMove handlers read these fields, which is why Me_Load
    ''' calls it first.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintclbProperties = "The Property Tips list contains a custom subset of designer/control properties " _
                    & "which will be automatically displayed in designer mode in a dedicated window."

        sHintbtnAdd = "Click to add a new property to the Property Tips window."
        sHintbtnRemove = "Click this button in order to remove a property from the Property Tips window."
    End Sub
#End Region

#Region "clbProperties"
    Private Sub clbProperties_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles clbProperties.MouseMove
        SetDelayedHint(e.X, e.Y, sHintclbProperties)
    End Sub
#End Region

#Region "btnAdd"
    Private Sub btnAdd_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnAdd.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnAdd)
    End Sub
#End Region

#Region "btnRemove"
    Private Sub btnRemove_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnRemove.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnRemove)
    End Sub
#End Region

#Region "Mouse movement handler"

#Region "Clear description method"
    ''' <summary>
    ''' Queues an empty hint, which the timer turns into the generic prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub
#End Region

#Region "Set delayed hint method"
    ''' <summary>
    ''' Or does not short-circuit, so ShowDescription always records the position, but only the hint
    ''' text decides the result. Moving within btnAdd repeats the same hint and changes nothing,
    ''' while moving onto the background passes "" and restarts the wait.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' The hint is queued again only when the hint text changed; Stop
        ' then Start restarts the 500 ms wait.
        If (ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint)) AndAlso Not String.Equals(sHint, sDelayedHint) Then
            'Update hint
            sDelayedHint = sHint
            'Set delayed hint handler
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            Call oTmrDelayedHint.Stop()
            Call oTmrDelayedHint.Start()
        End If
    End Sub
#End Region

#Region "Set delayed hint timer handler"
    ''' <summary>
    ''' The pane is the SynchronizingObject, so Elapsed and the ShowHint it raises run on the UI
    ''' thread. Stopping the timer here makes each restart fire only once.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        'Prepare to bail out on error
        On Error Resume Next
        'Stop timer
        Call oTmrDelayedHint.Stop()
        'Set hint
        If sDelayedHint.Length > 0 Then
            ' sDelayedHint is set before every Start, so it is not Nothing here; an empty string
            ' selects the generic prompt.
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub
#End Region

#Region "ShowDescription"
    ''' <summary>
    ''' The (-1, -1) pair returns True without being stored. A repeat of the last point returns
    ''' False, and any other point is stored and returns True. Because the statics start at 0, a
    ''' first call with (0, 0) returns False, and (10, 5) followed by (10, 5) gives True, then
    ''' False.
    ''' </summary>
    Private Function ShowDescription(Optional X As Integer = -1, Optional Y As Integer = -1) As Boolean
        Static iLastX, iLastY As Integer
        '-1 means Dont Calculate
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

#Region "ctlPane_Tips_Properties_MouseMove"
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Call ClearDescription(e.X, e.Y)
    End Sub
#End Region

#Region "Me_Load"
    Private Sub Me_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Call SetHintVariables()
        ' The "" hint differs from the initial Nothing, so the timer starts and the generic prompt
        ' appears 500 ms after loading.
        Call ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Stops the timer before disposing it and clears the field, so a later SetDelayedHint
        ' would create a fresh timer.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
#End Region

#End Region

#End Region

End Class
