' Options pane for Solution Explorer filtering: it loads check box and drop-down states from the
' settings object g_oAppSettings_HKCU under one section, writes them back, and shows a hint text
' for the control the user focuses or hovers. The host calls InitOptions and SaveOptions, and each
' check box maps to one 0/1 value read through GetCheckBoxData and written through
' SetCheckBoxData. Focus raises ShowHint at once. Mouse movement goes through SetDelayedHint,
' ShowDescription and a 500 ms timer whose Elapsed handler raises ShowHint. The hint strings are
' filled in Load.
Option Strict Off
Option Explicit On

Imports System.Timers

Public Class ctlPane_SolutionExplorer_Filter
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Created on first use in SetDelayedHint with a 500 ms interval. Elapsed runs on the UI
    ''' thread, because the SynchronizingObject is the pane.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Raised with the hint text to display; the host handles it to show the text. Shadows hides
    ''' any inherited member of the same name.
    ''' </summary>
    Public Shadows Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Section name under which every setting of this pane is read and written.
    ''' </summary>
    Private Const S_REG_KEY As String = "Solution Explorer"
    ''' <summary>
    ''' Hint waiting for the timer. It stays Nothing until the first SetDelayedHint call, which lets
    ''' that first call pass the change check.
    ''' </summary>
    Private sDelayedHint As String


    ''' <summary>
    ''' Hint texts per control, assigned in SetHintVariables during Load; an Enter event raised
    ''' before Load would pass Nothing.
    ''' </summary>
    Private sHintchkDoNot As String
    Private sHintcmbNamespaceStyle As String
    Private sHintchkShowBookmarkNodes As String
    Private sHintchkShowCodeFlowNodes As String
    Private sHintchkShowNamespaces As String
    Private sHintchkShowRegionNodes As String
    Private sHintchkShowVarsConstsAndEnumItems As String
    Private sHintchkShowThe As String

    Public Sub InitOptions()

        With GlobalTypes.g_oAppSettings_HKCU
            ' The stored value says whether to show namespaces, and the check box says the
            ' opposite. With nothing stored, the default Checked (1) gives True, so the box starts
            ' unchecked.
            chkDoNot.Checked = Not CBool(GetCheckBoxData("ShowNamespaces", CheckState.Checked))
            With GlobalTypes.g_oAppSettings_HKCU
                ' Any nonzero stored value selects the trailing-namespace format; Option Strict
                ' Off lets the value be tested as a Boolean.
                If .GetSetting(S_REG_KEY, "ShowNamespacesAtEnd", 0) Then
                    cmbNamespaceStyle.Text = "Type [Namespace]"
                Else
                    cmbNamespaceStyle.Text = "Namespace.Type"
                End If
            End With

            'enable the first drop-down depending on the state of the Do Not Show Namespaces checkbox
            cmbNamespaceStyle.Enabled = chkDoNot.Checked = True

            ' GetCheckBoxData returns a CheckState that is assigned to a Boolean: Checked (1)
            ' becomes True and Unchecked (0) becomes False.
            chkShowVarsConstsAndEnumItems.Checked = (GetCheckBoxData("ShowVariables"))
            ' Code flow nodes start unchecked on every load, whatever ShowCodeFlow holds.
            chkShowCodeFlowNodes.Checked = (False)
            ' Regions and bookmarks default to shown when nothing is stored; variables, API and
            ' derived types default to hidden.
            chkShowRegionNodes.Checked = (GetCheckBoxData("ShowRegions", CheckState.Checked))
            chkShowBookmarkNodes.Checked = (GetCheckBoxData("ShowBookmarks", CheckState.Checked))
            chkShowAPI.Checked = (GetCheckBoxData("ShowApi"))
            chkShowThe.Checked = (GetCheckBoxData("ShowDerivedTypes"))

        End With

    End Sub

    Public Sub SaveOptions()

        With GlobalTypes.g_oAppSettings_HKCU
            ' Saved as the inverse of the box, matching the inversion in InitOptions, so a checked
            ' box writes ShowNamespaces = 0.
            SetCheckBoxData("ShowNamespaces", chkDoNot.Checked = False)
            ' Only the exact text "Type [Namespace]" writes 1; any other text, including an empty
            ' one, writes 0.
            If cmbNamespaceStyle.Text = "Type [Namespace]" Then
                .SaveSetting(S_REG_KEY, "ShowNamespacesAtEnd", 1)
            Else
                .SaveSetting(S_REG_KEY, "ShowNamespacesAtEnd", 0)
            End If
            SetCheckBoxData("ShowVariables", chkShowVarsConstsAndEnumItems.Checked = True)
            SetCheckBoxData("ShowCodeFlow", chkShowCodeFlowNodes.Checked = True)
            SetCheckBoxData("ShowRegions", chkShowRegionNodes.Checked = True)
            SetCheckBoxData("ShowBookmarks", chkShowBookmarkNodes.Checked = True)
            SetCheckBoxData("ShowApi", chkShowAPI.Checked = True)
            SetCheckBoxData("ShowDerivedTypes", chkShowThe.Checked = True)

        End With

    End Sub

    ''' <summary>
    ''' Reads a 0/1 setting under S_REG_KEY and maps any nonzero value to Checked. vDefault goes to
    ''' GetSetting as its integer value (Checked = 1, Unchecked = 0).
    ''' </summary>
    Private Function GetCheckBoxData(ByVal RegKey As String, Optional ByVal vDefault As System.Windows.Forms.CheckState = CheckState.Unchecked) As System.Windows.Forms.CheckState

        On Error Resume Next
        If GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, RegKey, CInt(vDefault)) Then
            GetCheckBoxData = CheckState.Checked
        Else
            GetCheckBoxData = CheckState.Unchecked
        End If

    End Function

    ''' <summary>
    ''' Writes 1 for True and 0 for False, the same encoding GetCheckBoxData reads back.
    ''' </summary>
    Private Sub SetCheckBoxData(ByVal RegKey As String, ByVal Value As Boolean)

        On Error Resume Next
        If Value = True Then
            GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, RegKey, 1)
        Else
            GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, RegKey, 0)
        End If

    End Sub

    ''' <summary>
    ''' Focus shows the hint immediately, without going through the delay timer.
    ''' </summary>
    Private Sub chkShowVarsConstsAndEnumItems_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkShowVarsConstsAndEnumItems)
    End Sub

    Private Sub chkShowBookmarkNodes_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkShowBookmarkNodes)
    End Sub

    Private Sub chkShowCodeFlowNodes_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkShowCodeFlowNodes)
    End Sub

    Private Sub chkShowNamespaces_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkShowNamespaces)
    End Sub

    Private Sub chkShowRegionNodes_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent ShowHint(sHintchkShowRegionNodes)
    End Sub

    ''' <summary>
    ''' Must run before any hint is raised; Load calls it first.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkDoNot = "With this option checked, CodeSMART will not mount distinct namespace nodes, but will include the namespace information in the type node text."

        sHintcmbNamespaceStyle = "Select a type display format which would include the namespace information."

        sHintchkShowBookmarkNodes = "Check this option to ensure CodeSMART bookmarks are displayed in the Code Explorer tree."

        sHintchkShowCodeFlowNodes = "Check this option to ensure that procedure's code flow tree is automatically " & _
                        "displayed as a child node in the Code Explorer tree."

        sHintchkShowNamespaces = "Check this option if you want CodeSMART to show distinct namespace nodes in the Code Explorer tree."

        sHintchkShowRegionNodes = "Check this option to ensure region directives are displayed in the Code Explorer tree."

        sHintchkShowVarsConstsAndEnumItems = "Check this option if you want CodeSMART to show all code element " & _
                        "types in the Code Explorer tree (variables, constants, C++ typedefs, etc)."

        sHintchkShowThe = "Check this option to ensure that CodeSMART mount the " & _
                        "'Derived Types' folder node for each class in the Code Explorer tree."
    End Sub

    ''' <summary>
    ''' Coordinates are relative to the control that raised the event, so equal X,Y on two different
    ''' controls count as the same position in ShowDescription.
    ''' </summary>
    Private Sub chkShowBookmarkNodes_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkShowBookmarkNodes)
    End Sub

    Private Sub chkDoNot_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkDoNot.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkDoNot)
    End Sub

    Private Sub chkShowCodeFlowNodes_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkShowCodeFlowNodes)
    End Sub

    Private Sub chkShowNamespaces_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkShowNamespaces)
    End Sub

    Private Sub chkShowRegionNodes_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkShowRegionNodes)
    End Sub

    Private Sub chkShowVarsConstsAndEnumItems_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SetDelayedHint(e.X, e.Y, sHintchkShowVarsConstsAndEnumItems)
    End Sub

    Private Sub cmbNamespaceStyle_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbNamespaceStyle.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbNamespaceStyle)
    End Sub

    Private Sub chkShowThe_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowThe.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowThe)
    End Sub

    ''' <summary>
    ''' An empty hint makes the timer show the general prompt text once it elapses.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Repeated events at the same coordinates with the same hint are ignored. The pair (-1, -1)
        ' always passes.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub
        ' The timer restarts only when the hint changes, so moving within one control does not
        ' postpone its hint. The Is Nothing test matters on the first call: VB compares Nothing
        ' and "" as equal, so the empty hint from Load would otherwise not start the timer.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop followed by Start resets the countdown, so the hint appears 500 ms after the
            ' last change of hint.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' This handler runs on the UI thread, so ShowHint handlers may touch controls
    ''' directly.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping makes the timer fire once per Start; otherwise it would repeat every 500 ms.
        oTmrDelayedHint.Stop()
        ' An empty pending hint, as set by ClearDescription, shows the general prompt instead.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    'returns True if the X or Y at which the last description was shown another
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        'remember last X,Y
        Static nLastX As Integer
        Static nLastY As Integer

        ' (-1, -1) always counts as new and does not overwrite the stored position.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf nLastX = X And nLastY = Y Then
            ShowDescription = False
        Else
            ' The statics start at 0, so a first call at (0, 0) returns False. Example: calls at
            ' (5, 7), (5, 7), (6, 7) return True, False, True.
            nLastX = X
            nLastY = Y
            ShowDescription = True
        End If

    End Function

    ''' <summary>
    ''' Moving over the pane's own surface, outside any child control, schedules the general prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stopping and disposing the timer keeps Elapsed from firing after the control is gone.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' (-1, -1) passes the position check and sDelayedHint is still Nothing, so the general
        ' prompt appears 500 ms after load.
        ClearDescription(-1, -1)
    End Sub

    Private Sub chkDoNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDoNot.Click
        ' Keeps the drop-down's enabled state in step with the check box, as InitOptions does on
        ' load.
        cmbNamespaceStyle.Enabled = chkDoNot.Checked = True
    End Sub

    Private Sub chkDoNot_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDoNot.Enter
        RaiseEvent ShowHint(sHintchkDoNot)
    End Sub

    Private Sub cmbNamespaceStyle_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNamespaceStyle.Enter
        RaiseEvent ShowHint(sHintcmbNamespaceStyle)
    End Sub

    Private Sub chkShowThe_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowThe.Enter
        RaiseEvent ShowHint(sHintchkShowThe)
    End Sub

End Class
