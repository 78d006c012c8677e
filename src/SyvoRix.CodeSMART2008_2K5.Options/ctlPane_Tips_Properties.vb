' Options pane for editing which control properties appear in Property Tips. InitOptions reads a
' semicolon-separated list from the HKCU "PropertyTips" settings, renames old
' Left/Top/Width/Height entries, and fills a checked list whose check marks come from one setting
' per property name. SaveOptions writes both the list and the check marks back. Add and Remove
' buttons edit the list, and Remove is disabled for the nine default names. Mouse moves and focus
' changes feed a shared delayed-hint state: the text waits in sDelayedHint and a 500 ms timer
' raises it through ShowHint, while ShowDescription drops repeat moves at the same coordinates.
Imports System.Timers

Friend Class ctlPane_Tips_Properties

    ''' <summary>
    ''' Raised in order to display hint messages
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Settings subkey holding the "Properties" list value plus one 1/0 value per listed property
    ''' name.
    ''' </summary>
    Private Const S_REG_KEY As String = "PropertyTips"

    ''' <summary>
    ''' Populates the screen controls with registry-saved values
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitOptions()

        Dim lLbound As Integer
        Dim lUbound As Integer
        Dim sTemp As String
        Dim sItems() As String
        Dim i As Integer

        With GlobalTypes.g_oAppSettings_HKCU

            'reinitialize the checklistbox control
            Me.clbProperties.Items.Clear()

            'get the stored property list
            sTemp = .GetSetting(S_REG_KEY, "Properties", "(Type);Name;Text;TabStop;TabIndex;Location.X;Location.Y;Size.Width;Size.Height")
        End With

        'load the list items
        sItems = Split(sTemp, ";")
        'on error resume next
        On Error Resume Next
        ' Split returns a zero-based array, e.g. "Name;Text" gives LBound 0 and UBound 1.
        lLbound = LBound(sItems)
        lUbound = UBound(sItems)
        ' Items load only when the list has at least two entries; a stored list with one entry, or
        ' an empty one, leaves the box empty.
        If lUbound - lLbound > 0 Then

            For i = lLbound To lUbound

                ' Entries saved under the older Left/Top/Width/Height names are renamed to their
                ' Location/Size forms, so the check-state lookup below and the next save use the
                ' new names.
                If sItems(i).Equals("Left") Then
                    sItems(i) = "Location.X"
                ElseIf sItems(i).Equals("Top") Then
                    sItems(i) = "Location.Y"
                ElseIf sItems(i).Equals("Width") Then
                    sItems(i) = "Size.Width"
                ElseIf sItems(i).Equals("Height") Then
                    sItems(i) = "Size.Height"
                End If

                ' Each item's check state is read from a setting named after the item itself,
                ' defaulting to 1, so a property with no stored flag starts checked.
                Me.clbProperties.Items.Add(sItems(i), CBool(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, sItems(i), 1)))

            Next i

        End If

        ' Selecting the first item and calling the click handler directly sets btnRemove's state
        ' for it; On Error Resume Next is still active, so errors here on an empty list are
        ' skipped.
        Me.clbProperties.SelectedIndex = 0
        clbProperties_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Saves the options displayed on this page
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveOptions()

        Dim sTemp As String
        Dim i As Integer

        sTemp = vbNullString

        For i = 0 To Me.clbProperties.Items.Count - 1

            ' Builds the list with a leading separator, e.g. items Name and Text give
            ' ";Name;Text", which the Mid call below trims.
            sTemp = sTemp & ";" & Me.clbProperties.Items(i).ToString

            ' Unchecked items always get 0; a checked item is written only when its stored flag is
            ' not already true, so an item with no stored flag is left unwritten because the
            ' default of 1 already reads as checked.
            If Me.clbProperties.GetItemChecked(i) Then

                If Not CBool(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, Me.clbProperties.Items(i).ToString, 1)) Then
                    GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, Me.clbProperties.Items(i).ToString, 1)
                End If

            Else
                GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, Me.clbProperties.Items(i).ToString, 0)
            End If

        Next i

        'strip out the first ';' character
        sTemp = Mid(sTemp, 2)

        ' An empty list saves an empty string, since Mid of "" from position 2 is ""; InitOptions
        ' then loads nothing.
        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Properties", sTemp)

    End Sub

    ''' <summary>
    ''' Handle selection
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub clbProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbProperties.Click
        Dim sItem As String
        sItem = Me.clbProperties.SelectedItem.ToString
        ' Remove is enabled only when the selected item is none of the nine default names; the
        ' GotFocus and SelectedIndexChanged handlers repeat this test, so all three must change
        ' together.
        Me.btnRemove.Enabled = (sItem <> "(Type)" And sItem <> "Name" And sItem <> "Text" And sItem <> "TabStop" And sItem <> "TabIndex" And sItem <> "Location.X" And sItem <> "Location.Y" And sItem <> "Size.Width" And sItem <> "Size.Height")
    End Sub

    Private Sub clbProperties_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbProperties.Enter
        RaiseEvent ShowHint(sHintclbProperties)
    End Sub

    ''' <summary>
    ''' Case-insensitive linear search, so "text" matches an existing "Text".
    ''' </summary>
    Private Function PropertyExists(ByVal Name As String) As Boolean

        Dim i As Integer
        Dim bExists As Boolean

        bExists = False

        With Me.clbProperties

            For i = 0 To .Items.Count - 1
                If LCase(.Items(i).ToString) = LCase(Name) Then
                    bExists = True
                    Exit For
                End If
            Next i

        End With

        Return bExists

    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Dim sValue As String
        sValue = vbNullString

        ' InputBox returns an empty string on Cancel, which the length check drops along with
        ' blank or all-space entries after Trim.
        sValue = Trim(InputBox("Please enter below the name of the property to include in the PropertyTips grid:", "CodeSMART", ""))

        If Len(sValue) > 0 Then
            If (PropertyExists(sValue) = False) Then
                ' Added without a check state, so the new item starts unchecked.
                Me.clbProperties.Items.Add(sValue)
            Else
                MsgBox("The '" & sValue & "' property already exists.", MsgBoxStyle.Exclamation, "CodeSMART")
            End If
        End If

    End Sub

    Private Sub btnAdd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Enter
        RaiseEvent ShowHint(sHintbtnAdd)
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            ' Any failure of the removal is ignored, and the first item is then selected so the
            ' list keeps a selection.
            Me.clbProperties.Items.Remove(Me.clbProperties.SelectedItem)
        Catch
        End Try
        Me.clbProperties.SelectedIndex = 0
    End Sub

    Private Sub btnRemove_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Enter
        RaiseEvent ShowHint(sHintbtnRemove)
    End Sub

    Private Sub clbProperties_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbProperties.GotFocus
        Dim sItem As String
        sItem = Me.clbProperties.SelectedItem.ToString
        Me.btnRemove.Enabled = (sItem <> "(Type)" And sItem <> "Name" And sItem <> "Text" And sItem <> "TabStop" And sItem <> "TabIndex" And sItem <> "Location.X" And sItem <> "Location.Y" And sItem <> "Size.Width" And sItem <> "Size.Height")
    End Sub

    Private Sub clbProperties_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbProperties.SelectedIndexChanged
        Dim sItem As String
        sItem = Me.clbProperties.SelectedItem.ToString
        Me.btnRemove.Enabled = (sItem <> "(Type)" And sItem <> "Name" And sItem <> "Text" And sItem <> "TabStop" And sItem <> "TabIndex" And sItem <> "Location.X" And sItem <> "Location.Y" And sItem <> "Size.Width" And sItem <> "Size.Height")
    End Sub

    #Region "Description Mgmt"

    ''' <summary>
    ''' With the pane as SynchronizingObject, Elapsed, and so ShowHint, run on the UI thread.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer
    ''' <summary>
    ''' Hint text waiting for the timer: Nothing until the first SetDelayedHint call, and an empty
    ''' string stands for the general default message.
    ''' </summary>
    Private sDelayedHint As String

    Private sHintclbProperties As String
    Private sHintbtnAdd As String
    Private sHintbtnRemove As String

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
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' Skips repeat moves that have the same coordinates and the same hint. Coordinates come
        ' from each control's own MouseMove, so equal numbers over different controls still pass
        ' because their hints differ.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Return

        ' The countdown restarts only when the hint text changes, so steady moves over the list
        ' let the first 500 ms countdown run out. The Is Nothing test is needed because VB
        ' compares Nothing and "" as equal, and without it the first empty hint from Me_Load would
        ' never start the timer.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            oTmrDelayedHint.Stop()  'avoid previous event being raised
            oTmrDelayedHint.Start() 'start a fresh countdown
        End If

    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Timers.Timer repeats by default, so stopping here makes each countdown raise ShowHint
        ' once.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' Static locals keep the last coordinates across calls; (-1,-1) always passes and is not
        ' recorded.
        Static iLastX As Integer
        Static iLastY As Integer

        If X = -1 And Y = -1 Then
            Return True
        ElseIf iLastX = X And iLastY = Y Then
            'don't show description
            Return False
        Else
            iLastX = X
            iLastY = Y
            Return True
        End If

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moves over the pane background pass an empty hint, which after the delay shows the
        ' default message.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' Runs after SetHintVariables and starts the first countdown, so the default message
        ' appears 500 ms after loading.
        ClearDescription(-1, -1)
    End Sub

    #End Region

End Class
