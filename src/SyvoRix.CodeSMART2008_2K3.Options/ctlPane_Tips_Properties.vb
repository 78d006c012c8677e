' Lets the user choose which control properties appear in the property-tips list and which of them
' are checked, loading and saving both through g_oAppSettings_HKCU under one settings section.
' InitOptions fills the checked list from a semicolon-separated setting plus one Boolean setting
' per property, and SaveOptions writes them back in the same form. The Remove button stays
' disabled for the nine built-in properties. Entering a control raises ShowHint at once, while
' mouse moves go through a 500 ms timer that raises ShowHint with the hovered control's text, or a
' generic prompt when the pointer is over the pane itself.
Imports System.Timers
Imports SyvoRix.CodeSMART2008_2K3.Globals.GlobalTypes
Imports SyvoRix.CodeSMART2008_2K3.Globals.CodeSMART
Friend Class ctlPane_Tips_Properties
    ''' <summary>
    ''' Settings section that holds both the "Properties" list and one checked flag per property
    ''' name.
    ''' </summary>
    Private Const S_REG_KEY As String = "PropertyTips"

    ''' <summary>
    ''' Raised directly from the Enter handlers and, after a delay, from the timer's Elapsed
    ''' handler.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Created on first use in SetDelayedHint and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ''' <summary>
    ''' Hint waiting for the timer to fire; it stays Nothing until the first SetDelayedHint call,
    ''' which Me_Load triggers.
    ''' </summary>
    Private sDelayedHint As String
    ''' <summary>
    ''' These three texts are set in SetHintVariables during Load, so they are Nothing before that.
    ''' </summary>
    Private sHintclbProperties As String
    Private sHintbtnAdd As String
    Private sHintbtnRemove As String

    Public Sub InitOptions()
        Dim sSavedProperties_ As String
        Dim sSavedPropertiesArr_() As String
        Dim l As Integer, lUBound_ As Integer

        With g_oAppSettings_HKCU
            clbProperties.Items.Clear()
            ' The default value is the same nine built-in names that the selection handlers
            ' protect from removal.
            sSavedProperties_ = .GetSetting(S_REG_KEY, "Properties", "(Type);Name;Text;TabStop;TabIndex;Location.X;Location.Y;Size.Width;Size.Height")
            sSavedPropertiesArr_ = Split(sSavedProperties_, ";")

            'Be sensitive to error because coming up will be the old 'Properties' key with old values stored there.
            On Error Resume Next
            ' The loop only runs when the split yields at least two entries.
            lUBound_ = UBound(sSavedPropertiesArr_)
            If lUBound_ - LBound(sSavedPropertiesArr_) > 0 Then
                For l = LBound(sSavedPropertiesArr_) To lUBound_
                    ' Older stored names are mapped to their current equivalents before lookup.
                    ' For example, "Name;Left;Top" loads as Name, Location.X, Location.Y.
                    If sSavedPropertiesArr_(l).Equals("Left") Then
                        sSavedPropertiesArr_(l) = "Location.X"
                    ElseIf sSavedPropertiesArr_(l).Equals("Top") Then
                        sSavedPropertiesArr_(l) = "Location.Y"
                    ElseIf sSavedPropertiesArr_(l).Equals("Width") Then
                        sSavedPropertiesArr_(l) = "Size.Width"
                    ElseIf sSavedPropertiesArr_(l).Equals("Height") Then
                        sSavedPropertiesArr_(l) = "Size.Height"
                    End If
                    ' The checked state comes from the property's own setting and defaults to True
                    ' when none has been stored.
                    clbProperties.Items.Add(sSavedPropertiesArr_(l), .GetSetting(S_REG_KEY, sSavedPropertiesArr_(l), True))
                Next l
            End If
            clbProperties.SelectedIndex = 0
            ' Called directly to set btnRemove for the first item; sender and e are not used.
            clbProperties_Click(Nothing, Nothing)
        End With
    End Sub

    Public Sub SaveOptions()
        Dim sSavedProperties_ As String = ""
        Dim l As Integer

        For l = 0 To clbProperties.Items.Count - 1
            ' Every item is prefixed with ";" and the first one is dropped by the Mid below. For
            ' example, Name and Text give ";Name;Text", which is saved as "Name;Text".
            sSavedProperties_ &= ";" & clbProperties.Items(l).ToString
            If clbProperties.GetItemChecked(l) = True Then
                ' A checked flag is written only when the stored value is not already True, while
                ' an unchecked item always writes False.
                If Not g_oAppSettings_HKCU.GetSetting(S_REG_KEY, clbProperties.Items(l).ToString, True) Then
                    g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, clbProperties.Items(l).ToString, True)
                End If
            Else
                g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, clbProperties.Items(l).ToString, False)
            End If
        Next l
        sSavedProperties_ = Mid(sSavedProperties_, 2)
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Properties", sSavedProperties_)
    End Sub

    Private Sub clbProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbProperties.Click
        Dim sSelected As String = clbProperties.SelectedItem.ToString
        ' The same nine-name test appears in the GotFocus and SelectedIndexChanged handlers, so a
        ' change to the built-in set must be made in all three.
        btnRemove.Enabled = (sSelected <> "(Type)" And sSelected <> "Name" And sSelected <> "Text" And sSelected <> "TabStop" And sSelected <> "TabIndex" _
                            And sSelected <> "Location.X" And sSelected <> "Location.Y" And sSelected <> "Size.Width" And sSelected <> "Size.Height")
    End Sub

    Private Sub clbProperties_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbProperties.Enter
        RaiseEvent ShowHint(sHintclbProperties)
    End Sub

    Private Function PropertyExists(ByVal Name As String) As Boolean
        Dim l As Integer
        Dim bPropertyExists As Boolean = False

        With clbProperties
            For l = 0 To .Items.Count - 1
                ' The comparison ignores case, so entering "text" is reported as a duplicate of
                ' "Text".
                If LCase(.Items(l).ToString) = LCase(Name) Then
                    bPropertyExists = True
                    Exit For
                End If
            Next l
        End With
        Return bPropertyExists
    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim sNewProperty As String = ""

        sNewProperty = Trim(InputBox("Please enter below the name of the property to include in the PropertyTips grid:", "CodeSMART"))
        ' A blank or all-space entry, including the empty string InputBox returns on Cancel, is
        ' ignored.
        If Len(sNewProperty) > 0 Then
            If Not PropertyExists(sNewProperty) Then
                ' Items added without a checked state start unchecked, so SaveOptions stores False
                ' for them unless the user checks them.
                clbProperties.Items.Add(sNewProperty)
            Else
                MsgBox("The '" & sNewProperty & "' property already exists.", MsgBoxStyle.Exclamation, "CodeSMART")
            End If
        End If
    End Sub

    Private Sub btnAdd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Enter
        RaiseEvent ShowHint(sHintbtnAdd)
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            clbProperties.Items.Remove(clbProperties.SelectedItem)
        Catch
        End Try
        ' Reselecting the first item refreshes btnRemove through SelectedIndexChanged when the
        ' index actually changes.
        clbProperties.SelectedIndex = 0
    End Sub

    Private Sub btnRemove_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Enter
        RaiseEvent ShowHint(sHintbtnRemove)
    End Sub

    Private Sub clbProperties_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbProperties.GotFocus
        Dim sSelected As String = clbProperties.SelectedItem.ToString
        btnRemove.Enabled = (sSelected <> "(Type)" And sSelected <> "Name" And sSelected <> "Text" And sSelected <> "TabStop" And sSelected <> "TabIndex" _
                             And sSelected <> "Location.X" And sSelected <> "Location.Y" And sSelected <> "Size.Width" And sSelected <> "Size.Height")
    End Sub

    Private Sub clbProperties_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbProperties.SelectedIndexChanged
        Dim sSelected As String = clbProperties.SelectedItem.ToString
        btnRemove.Enabled = (sSelected <> "(Type)" And sSelected <> "Name" And sSelected <> "Text" And sSelected <> "TabStop" And sSelected <> "TabIndex" _
                             And sSelected <> "Location.X" And sSelected <> "Location.Y" And sSelected <> "Size.Width" And sSelected <> "Size.Height")
    End Sub

    Private Sub SetHintVariables()
        sHintclbProperties = "The Property Tips list contains a custom subset of designer/control properties which will be automatically displayed in designer mode in a dedicated window."
        sHintbtnAdd = "Click to add a new property to the Property Tips window."
        sHintbtnRemove = "Click this button in order to remove a property from the Property Tips window."

    End Sub

    Private Sub clbProperties_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles clbProperties.MouseMove
        SetDelayedHint(e.X, e.Y, sHintclbProperties)
    End Sub

    Private Sub btnAdd_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAdd.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnAdd)
    End Sub

    Private Sub btnRemove_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRemove.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnRemove)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' A MouseMove at the last recorded point with the same hint does nothing, so the pending
        ' hint is not restarted.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If
        ' The timer restarts only when the hint text changes, so moving within one control does
        ' not push back its pending hint. The Is Nothing test matters on the first call: VB treats
        ' "" and Nothing as equal, so ClearDescription(-1, -1) from Me_Load would otherwise start
        ' nothing.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval() = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop before Start resets the 500 ms countdown when the pointer moves to a different
            ' control.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so this runs on the UI thread. ShowHint
    ''' subscribers are therefore called on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' The timer is stopped at once, so each restart produces exactly one ShowHint.
        oTmrDelayedHint.Stop()
        ' An empty pending hint, left by a move over the pane itself, shows the generic prompt
        ' instead.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
            Exit Sub
        End If
        RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
    End Sub


    ''' <summary>
    ''' Returns False only when the point matches the last recorded one. Passing (-1, -1) always
    ''' returns True and records nothing. The statics start at 0, so a first call at (0, 0) returns
    ''' False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = (-1), Optional ByVal Y As Integer = (-1)) As Boolean
        Static iLastX As Integer
        Static iLastY As Integer
        Dim ShowDesc_ As Boolean

        If X = -1 And Y = -1 Then
            ShowDesc_ = True
        ElseIf iLastX = X And iLastY = Y Then
            ShowDesc_ = False
        Else
            iLastX = X : iLastY = Y
            ShowDesc_ = True
        End If

        Return ShowDesc_
    End Function


    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' A move over the pane background queues an empty hint, which leads to the generic prompt
        ' after the delay.
        ClearDescription(e.X, e.Y)
    End Sub


    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            ' Stopping and disposing the timer means it raises no more Elapsed events against the
            ' disposed pane.
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' Queues the generic prompt for display 500 ms after the pane loads.
        ClearDescription(-1, -1)
    End Sub


End Class
