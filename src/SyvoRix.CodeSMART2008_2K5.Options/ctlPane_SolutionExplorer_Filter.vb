' Options pane that loads and saves the Solution Explorer filter check boxes and the namespace
' display format through g_oAppSettings_HKCU, and shows hint text for whichever setting the user
' focuses or hovers. InitOption copies stored values into the controls and SaveOptions writes them
' back, both through GetCheckBoxData and SetCheckBoxData, which store each flag as 1 or 0 under
' the S_REG_KEY section. Focus (Enter) handlers raise ShowHint at once. MouseMove handlers go
' through SetDelayedHint, which restarts a 500 ms timer only when the hint text changes, so the
' hint appears after the pointer settles. Me_Load must run SetHintVariables before any hint is
' raised, because the hint fields are Nothing until then.
Option Explicit On
Option Strict On
Imports CyvaTor.CSSupportNet2005
Imports SyvoRix.CodeSMART2008_2K5.Utility

Partial Public Class ctlPane_SolutionExplorer_Filter

#Region "Variables"

#Region "Events"
    ''' <summary>
    ''' Raised with the hint text for the focused or hovered setting, or with a default prompt when
    ''' the pointer is over the pane itself; the pane does not display the text on its own.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)
#End Region

#Region "Constants"
    ''' <summary>
    ''' Section name shared by all reads and writes of this pane's settings.
    ''' </summary>
    Private Const S_REG_KEY As String = ("Solution Explorer")
#End Region

#Region "Options Properties"
    ''' <summary>
    ''' WithEvents lets oTmrDelayedHint_Elapsed attach through its Handles clause; the field stays
    ''' Nothing until SetDelayedHint first sees a changed hint.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer
#End Region

#Region "Local strings"
    ''' <summary>
    ''' Hint queued for the timer. It is Nothing until the first SetDelayedHint call, and an empty
    ''' string means the default prompt.
    ''' </summary>
    Private sDelayedHint As String
    ''' <summary>
    ''' Hint texts for each control, filled by SetHintVariables on load and passed unchanged to
    ''' ShowHint or SetDelayedHint.
    ''' </summary>
    Private sHintchkDoNot As String
    Private sHintcmbComboBox1 As String
    Private sHintchkShowBookmarkNodes As String
    Private sHintchkShowCodeFlowNodes As String
    Private sHintchkShowRegionNodes As String
    Private sHintchkShowVarsConstsAndEnumItems As String
    Private sHintchkOnlyIfBookmarks As String
    Private sHintchkOnlyIfCodeFlow As String
    Private sHintchkDerivedTypes As String
    Private sHintchkShowAPI As String
#End Region

#End Region

#Region "Public methods and properties"

#Region "Init the panel"
    ''' <summary>
    ''' Copies stored settings into the controls. Setting Checked from code does not raise the Click
    ''' handlers, so each dependent control's Enabled state is set here explicitly, mirroring what
    ''' the Click handlers do on user clicks.
    ''' </summary>
    Public Sub InitOption()
        ' chkDoNot holds the inverse of the stored ShowNamespaces flag. With nothing stored, the
        ' default Checked gives ShowNamespaces = True, so chkDoNot starts unchecked and the combo
        ' starts disabled.
        With GlobalTypes.g_oAppSettings_HKCU
            ' 0 - Include the namespace info at the end of the names
            ' 1 - Include only the namespace categories w/o including namespace info in names
            chkDoNot.Checked = Not CBool(GetCheckBoxData("ShowNamespaces", CheckState.Checked))

            ' ShowNamespacesAtEnd defaults to 0, so with nothing stored the combo shows
            ' "Namespace.Type"; any nonzero stored value selects "Type [Namespace]". The section
            ' is given here as a literal with the same text as S_REG_KEY.
            If Not CBool(GlobalTypes.g_oAppSettings_HKCU.GetSetting("Solution Explorer", "ShowNamespacesAtEnd", 0)) Then
                cmbComboBox1.Text = "Namespace.Type"
            Else
                cmbComboBox1.Text = "Type [Namespace]"
            End If

            ' According to the note above
            cmbComboBox1.Enabled = chkDoNot.Checked

            ' Default Unchecked: variables, constants and enum items stay hidden unless a nonzero
            ' value is stored.
            chkShowVarsConstsAndEnumItems.Checked = CBool(GetCheckBoxData("ShowVariables", CheckState.Unchecked))

            chkShowCodeFlowNodes.Checked = CBool(GetCheckBoxData("ShowCodeFlow", CheckState.Checked))
            ' The OnlyIf box is enabled only while its parent box is checked; its own Checked
            ' value is still loaded while it is disabled.
            If chkShowCodeFlowNodes.Checked = False Then chkOnlyIfCodeFlow.Enabled = False Else chkOnlyIfCodeFlow.Enabled = True

            chkOnlyIfCodeFlow.Checked = CBool(GetCheckBoxData("ShowCodeFlowOnlyIfExist", CheckState.Checked))

            chkShowRegionNodes.Checked = CBool(GetCheckBoxData("ShowRegions", CheckState.Checked))

            chkShowBookmarkNodes.Checked = CBool(GetCheckBoxData("ShowBookmarks", CheckState.Checked))

            ' Same parent and child rule as for the code flow pair.
            If chkShowBookmarkNodes.Checked = False Then chkOnlyIfBookmarks.Enabled = False Else chkOnlyIfBookmarks.Enabled = True

            chkOnlyIfBookmarks.Checked = CBool(GetCheckBoxData("ShowBookmarksOnlyIfExist", CheckState.Checked))

            chkDerivedTypes.Checked = CBool(GetCheckBoxData("ShowDerivedTypes", CheckState.Checked))

            chkShowAPI.Checked = CBool(GetCheckBoxData("ShowApi", CheckState.Checked))
        End With
    End Sub

#End Region

#Region "Save the panel"
    ''' <summary>
    ''' Writes each control back as 1 or 0 using the inverse of InitOption's mapping, so saving and
    ''' then loading restores the same states.
    ''' </summary>
    Public Sub SaveOptions()
        With GlobalTypes.g_oAppSettings_HKCU
            ' Stored inverted: a checked chkDoNot saves ShowNamespaces = 0.
            SetCheckBoxData("ShowNamespaces", chkDoNot.Checked = False)

            ' Only the exact text "Type [Namespace]" saves 1. Any other text, including an empty
            ' combo, saves 0, which InitOption turns back into "Namespace.Type".
            If cmbComboBox1.Text = "Type [Namespace]" Then

                GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowNamespacesAtEnd", 1)
            Else
                GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowNamespacesAtEnd", 0)
            End If

            SetCheckBoxData("ShowVariables", chkShowVarsConstsAndEnumItems.Checked)

            SetCheckBoxData("ShowCodeFlow", chkShowCodeFlowNodes.Checked)

            ' Child flags are saved even while their box is disabled, so the choice survives
            ' turning the parent off and on again.
            SetCheckBoxData("ShowCodeFlowOnlyIfExist", chkOnlyIfCodeFlow.Checked)

            SetCheckBoxData("ShowRegions", chkShowRegionNodes.Checked)

            SetCheckBoxData("ShowBookmarks", chkShowBookmarkNodes.Checked)

            SetCheckBoxData("ShowBookmarksOnlyIfExist", chkOnlyIfBookmarks.Checked)

            SetCheckBoxData("ShowDerivedTypes", chkDerivedTypes.Checked)

            SetCheckBoxData("ShowApi", chkShowAPI.Checked)
        End With
End Sub
#End Region

#End Region

#Region "Supporting methods"

#Region "Get data"
    ''' <summary>
    ''' Reads an integer flag from the S_REG_KEY section, passing vDefault as 0 (Unchecked) or 1
    ''' (Checked) for a missing value. Any nonzero value maps to Checked and zero maps to Unchecked,
    ''' so Indeterminate is never returned. Callers wrap the result in CBool, which turns Checked
    ''' into True and Unchecked into False.
    ''' </summary>
    Private Function GetCheckBoxData(ByVal RegKey As String, _
                                     Optional ByVal vDefault As CheckState = CheckState.Unchecked) As CheckState
        On Error Resume Next

        Dim bTemp As CheckState = CheckState.Checked

        If CBool(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, _
                                                 RegKey, CInt(vDefault))) Then
            bTemp = CheckState.Checked
        Else
            bTemp = CheckState.Unchecked
        End If

        Return bTemp
    End Function
#End Region

#Region "Save data"
    ''' <summary>
    ''' Stores Value as 1 or 0 so that GetCheckBoxData can read it back through CBool. Errors from
    ''' SaveSetting are not reported to the caller.
    ''' </summary>
    Private Sub SetCheckBoxData(ByVal RegKey As String, ByVal Value As Boolean)
        On Error Resume Next
        If (Value = True) Then
            GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, RegKey, 1)
        Else
            GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, RegKey, 0)
        End If
    End Sub
#End Region

#End Region

#Region "Handlers"

#Region "Handlers - chkDoNot"
    ''' <summary>
    ''' Keeps the format combo enabled only while chkDoNot is checked, the same rule InitOption
    ''' applies on load.
    ''' </summary>
    Private Sub chkDoNot_Click(ByVal sender As Object, _
                           ByVal e As System.EventArgs) _
                           Handles chkDoNot.Click
        ' According to the note above
        cmbComboBox1.Enabled = chkDoNot.Checked
    End Sub

    ''' <summary>
    ''' Focus hints are raised at once, without the 500 ms delay used for mouse hints.
    ''' </summary>
    Private Sub chkDoNot_Enter(ByVal sender As Object, _
                           ByVal e As System.EventArgs) _
                           Handles chkDoNot.Enter
        RaiseEvent ShowHint(sHintchkDoNot)
    End Sub
#End Region

#Region "Handlers - chkShowBookmarkNodes"
    Private Sub chkShowBookmarkNodes_Click(ByVal sender As Object, _
                           ByVal e As System.EventArgs) _
                           Handles chkShowBookmarkNodes.Click

        ' The result equals chkShowBookmarkNodes.Checked; disabling the child box leaves its own
        ' Checked value untouched.
        chkOnlyIfBookmarks.Enabled = CBool(IIf(chkShowBookmarkNodes.Checked, True, False))
    End Sub

    Private Sub chkShowBookmarkNodes_Enter(ByVal sender As Object, _
                           ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkShowBookmarkNodes)
    End Sub

#End Region

#Region "Handlers - chkShowCodeFlowNodes"
    Private Sub chkShowCodeFlowNodes_Click(ByVal sender As Object, _
                                           ByVal e As System.EventArgs) _
                                           Handles chkShowCodeFlowNodes.Click

        ' Same rule for the code flow pair: the child box is enabled exactly when the parent box
        ' is checked.
        chkOnlyIfCodeFlow.Enabled = CBool(IIf(chkShowCodeFlowNodes.Checked, True, False))
    End Sub
    Private Sub chkShowCodeFlowNodes_Enter(ByVal sender As Object, _
                           ByVal e As System.EventArgs)

        RaiseEvent ShowHint(sHintchkShowCodeFlowNodes)
    End Sub
#End Region

#Region "Handlers - chkShowRegionNodes"
    Private Sub chkShowRegionNodes_Enter(ByVal sender As Object, _
                           ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkShowRegionNodes)
    End Sub
#End Region

#Region "Handlers - chkShowVarsConstsAndEnumItems"
    Private Sub chkShowVarsConstsAndEnumItems_Enter(ByVal sender As Object, _
                           ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkShowVarsConstsAndEnumItems)
    End Sub
#End Region

#Region "Handlers - chkOnlyIfBookmarks"
    Private Sub chkOnlyIfBookmarks_Enter(ByVal sender As Object, _
                                         ByVal e As System.EventArgs)

        RaiseEvent ShowHint(sHintchkOnlyIfBookmarks)

    End Sub

#End Region

#Region "Handlers - chkOnlyIfCodeFlow"
    Private Sub chkOnlyIfCodeFlow_Enter(ByVal sender As Object, _
                                         ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkOnlyIfCodeFlow)
    End Sub

#End Region

#Region "Handlers - chkShowAPI"
    Private Sub chkShowAPI_Enter(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles chkShowAPI.Enter

        RaiseEvent ShowHint(sHintchkShowAPI)
    End Sub

#End Region

#Region "Handlers - cmbComboBox1"
    Private Sub cmbComboBox1_Enter(ByVal sender As Object, _
                             ByVal e As System.EventArgs) _
                             Handles cmbComboBox1.Enter

        RaiseEvent ShowHint(sHintcmbComboBox1)

    End Sub

#End Region

#Region "Handlers - chkDerivedTypes"
    Private Sub chkDerivedTypes_Enter(ByVal sender As Object, _
                                         ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkDerivedTypes)
    End Sub

#End Region

#Region "Hint handlers"
#Region "Getters/Setters"
    ''' <summary>
    ''' Fills the hint fields. It is called from Me_Load, and until it runs every hint field is
    ''' Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkDoNot = "With this option checked, CodeSMART will not mount distinct namespace nodes, but " & _
                        "will include the namespace information in the type node text."

        sHintcmbComboBox1 = "Select a type display format which would include the namespace information."

        sHintchkShowBookmarkNodes = "Check this option to ensure CodeSMART bookmarks are displayed in the Code " & _
                                    "Explorer tree."

        sHintchkShowCodeFlowNodes = "Check this option to ensure that procedure's code flow tree is automatically " & _
                                    "displayed as a child node in the Code Explorer tree."

        sHintchkShowRegionNodes = "Check this option to ensure region directives are displayed in the Code Explorer" & _
                                  " tree."

        sHintchkShowVarsConstsAndEnumItems = "Check this option if you want CodeSMART to show all code element types" & _
                                             " in the Code Explorer tree (variables, constants, C++ typedefs, etc)."

        sHintchkOnlyIfBookmarks = "Check this option to ensure that CodeSMART mount the 'Bookmarks' node in the Code" & _
                                  " Explorer tree only if the corresponding method contains bookmark comments."

        sHintchkOnlyIfCodeFlow = "Check this option to ensure that CodeSMART mount the 'Code Flow' node in the Code " & _
                                 "Explorer tree only if the corresponding method contains parseable code."

        sHintchkDerivedTypes = "Check this option to ensure that derived types are displayed in the Code Explorer " & _
                                "tree."

        sHintchkShowAPI = "Check this option to ensure that CodeSMART mount the 'API' nodes in the Code Explorer."
    End Sub
#End Region

#Region "Handlers"
    ''' <summary>
    ''' Mouse hints pass the pointer coordinates, which are relative to the control raising the
    ''' event, so SetDelayedHint can ignore repeated events at the same point.
    ''' </summary>
    Private Sub chkShowBookmarkNodes_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkShowBookmarkNodes)
    End Sub

    Private Sub chkShowCodeFlowNodes_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkShowCodeFlowNodes)
    End Sub

    Private Sub chkShowRegionNodes_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkShowRegionNodes)
    End Sub

    Private Sub chkShowVarsConstsAndEnumItems_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkShowVarsConstsAndEnumItems)
    End Sub

    Private Sub chkOnlyIfBookmarks_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkOnlyIfBookmarks)
    End Sub

    Private Sub chkOnlyIfCodeFlow_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkOnlyIfCodeFlow)
    End Sub

    Private Sub chkDerivedTypes_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkDerivedTypes)
    End Sub

    Private Sub chkDoNot_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkDoNot.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkDoNot)
    End Sub

    Private Sub cmbComboBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbComboBox1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbComboBox1)
    End Sub

    Private Sub chkShowAPI_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowAPI.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowAPI)
    End Sub

#End Region

#Region "Delayed hint support procedures"
    'Clear the Description frame when moving the mouse.
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' An empty hint makes the timer raise the default prompt from oTmrDelayedHint_Elapsed.
        SetDelayedHint(X, Y, "")
    End Sub

    'SetDelayedHint sets the hint string that is displayed. It is used (among 
    'other places) in the mouse move events of the controls. The text string that is passed 
    'into this routine by the mouse move event is moved to the sDelayedHint variable. It then enables
    'a timer that has been set up with an interval of 500 ms. When the timer expires it stops itself 
    'and displays the hint. If another hint has been set before that, the timer is reset and waits 
    'until it expires before displaying that text. This forces the user to hold 
    'the mouse over a control for 1/2 a second before the hint text is displayed.
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' ShowDescription runs first on every pass because it records the new pointer position.
        ' When the hint is unchanged, nothing else happens whether or not the pointer moved,
        ' because the next test also fails.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        ' Only a change of hint restarts the countdown. For example, moving from chkDoNot onto the
        ' pane surface passes "" against the queued chkDoNot text, so sDelayedHint becomes "" and
        ' the default prompt is raised 500 ms later. Further moves over the surface pass "" again
        ' and leave the timer alone.
        If Not String.Equals(sHint, sDelayedHint) Then
            sDelayedHint = sHint
            ' The timer is created on the first hint change, and later changes reuse it.
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            'if the timer hasn't expired yet, this will stop the timer so it starts fresh with the value of 
            'the interval property of 500. This is how it delays while action is being taken.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so Elapsed and the ShowHint handlers reached
    ''' from this method run on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' System.Timers.Timer repeats by default (AutoReset), so without the Stop below the same
        ' hint would be raised every 500 ms.
        On Error Resume Next
        'stop the timer so it won't execute again.
        oTmrDelayedHint.Stop()

        'display the hint
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            ' Raised when the queued hint is empty, which happens after Me_Load and whenever the
            ' pointer moves onto the pane surface.
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    'tracks the previous mouse position; if it has not changed, 
    'we don't want to display the hint again. 
    'we only return to display the hint, if there is a change.
    Dim lngPrevX As Integer
    Dim lngPrevY As Integer
    ''' <summary>
    ''' Returns True and stores the position when it differs from the last one recorded; (-1, -1)
    ''' always returns True without being stored. For example, after (10, 4) is stored, a call with
    ''' (10, 4) returns False, and a call with (11, 4) stores it and returns True. The stored
    ''' position starts at (0, 0), so a first call at (0, 0) counts as no movement.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf lngPrevX = X And lngPrevY = Y Then
            ShowDescription = False
        Else
            lngPrevX = X
            lngPrevY = Y
            ShowDescription = True
        End If
    End Function
#End Region
#End Region
#End Region

    ''' <summary>
    ''' Keeps the combo placed right after lblDisplayStyle on every layout pass, so a change in
    ''' label width does not make them overlap.
    ''' </summary>
    Private Sub ctlPane_SolutionExplorer_Filter_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        cmbComboBox1.Left = lblDisplayStyle.Left + lblDisplayStyle.Width
    End Sub

    ''' <summary>
    ''' A pointer over the pane background rather than a child control queues the empty hint, and so
    ''' the default prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Fills the hint texts before any hint can be raised, then queues the empty hint with the (-1,
    ''' -1) sentinel. ShowDescription returns True, and "" differs from the initial Nothing under
    ''' String.Equals, so the timer starts and the default prompt appears 500 ms after loading.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()

        ClearDescription(-1, -1)
    End Sub

End Class
