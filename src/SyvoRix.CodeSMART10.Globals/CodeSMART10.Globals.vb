' Manages the shared popup menu "CodeSMART Result Pane Menu" that all result panes use.
' SetNewButtonsVisibility runs when a pane becomes current. It records the pane's command name in
' CurrentPane and hides controls that belong to other commands. ShowPopup then sets each control's
' enabled state or caption from the pane's state and shows the menu. The two shared fields carry
' state between calls: ShowPopup reads CurrentPane, and it stores GroupByFieldTag for the later
' command event. Both methods return quietly if the command bar cannot be obtained.
Option Explicit On 

Imports DAO

Public Class ResultPanes

    ''' <summary>
    ''' A control stays visible if it has no command name, if its command is the new pane's own
    ''' command, or if its command starts with "ResultPane_". For example, "ResultPane_Print" stays
    ''' visible, while a command owned by another add-in is hidden.
    ''' </summary>
    Shared Sub SetNewButtonsVisibility(ByVal oDTE As EnvDTE80.DTE2, ByVal oAddin As EnvDTE.AddIn, ByVal NewCommandName As String)

        Dim cb As Microsoft.VisualStudio.CommandBars.CommandBar = CommandbarGlobals.GetCommandbar(oDTE, "CodeSMART Result Pane Menu", EnvDTE.vsCommandBarType.vsCommandBarTypePopup, True)

        If cb Is Nothing Then Exit Sub

        ' Set before the loop so that ShowPopup can read it later, even if no control matches.
        CurrentPane = NewCommandName

        ' more efficient: do not update all at each OnRefresh...
        ' advantage: menu has finer granularity (per Addin's Result Pane
        ' necessary because there is only one commandbar per Addin for all the Addin's Result Pane
        ' Disadvantage: complicated to maintain. 
        Dim ctrl As Microsoft.VisualStudio.CommandBars.CommandBarControl
        For Each ctrl In cb.Controls
            Dim sCmd As String = CommandbarGlobals.GetCommandNameFromControl(oDTE, oAddin, ctrl)

            ' if anonymous button, show it, otherwise hide alien commands (which are owned by different AddIns) and alien menu commands
            If sCmd.Length = 0 Then
                ctrl.Visible = True
            ElseIf sCmd = NewCommandName Then
                ctrl.Visible = True
            ElseIf sCmd.StartsWith("ResultPane_") Then
                ctrl.Visible = True
            Else
                ctrl.Visible = False
            End If
        Next

    End Sub

    Shared Sub ShowPopup(ByVal oDTE As EnvDTE80.DTE2, ByVal oAddin As EnvDTE.AddIn, ByVal iHitTest As Integer, ByVal Docked As Boolean, ByVal GroupByBoxVisible As Boolean, ByVal RowCount As Integer, ByVal IsRowSelected As Boolean, ByVal CanRefresh As Boolean, ByVal HitExtraInfo As String)

        Dim cb As Microsoft.VisualStudio.CommandBars.CommandBar = CommandbarGlobals.GetCommandbar(oDTE, "CodeSMART Result Pane Menu", EnvDTE.vsCommandBarType.vsCommandBarTypePopup, True)

        If cb Is Nothing Then Exit Sub

        ' A solution counts as open only when it has at least one project, and most commands below
        ' require that.
        Dim IsOpenSolutionEnabled As Boolean = oDTE.Solution.Projects.Count > 0

        Dim ctrl As Microsoft.VisualStudio.CommandBars.CommandBarControl
        For Each ctrl In cb.Controls
            Dim sCmd As String = CommandbarGlobals.GetCommandNameFromControl(oDTE, oAddin, ctrl)

            Select Case sCmd

                Case "ResultPane_BrowseInCode"
                    ' Needs both an open solution and a selected row, so a right-click on an empty
                    ' area leaves it disabled.
                    ctrl.Enabled = IsOpenSolutionEnabled And IsRowSelected

                Case "ResultPane_Clear", _
                    "ResultPane_SaveFile", _
                    "ResultPane_Print"
                    ' With RowCount 0, Clear, Save and Print stay disabled even when a solution is
                    ' open.
                    ctrl.Enabled = IsOpenSolutionEnabled And RowCount > 0

                Case "ResultPane_GrouByBox"
                    ctrl.Enabled = True

                Case "ResultPane_GroupBy", _
                    "ResultPane_Hide", _
                    "ResultPane_ShowFields", _
                    "ResultPane_SortBy"
                    ctrl.Enabled = True

                ' An empty HitExtraInfo disables the item. A value starting with "C" or "c" offers
                ' grouping. Any other non-empty value offers ungrouping. The tag is stored in all
                ' three cases, including the empty one.
                Case "ResultPane_GroupByField"
                    If HitExtraInfo.Length = 0 Then
                        ctrl.Caption = "&Group By This Field"
                        ctrl.Enabled = False
                    Else
                        If HitExtraInfo.ToUpper.StartsWith("C") Then
                            ctrl.Caption = "&Group By This Field"
                        Else
                            ctrl.Caption = "Don't &Group By This Field"
                        End If
                        ctrl.Enabled = True
                    End If
                    ' save the tag of the selected control for the command event
                    GroupByFieldTag = HitExtraInfo

                Case "ResultPane_LoadFile"
                    ctrl.Enabled = IsOpenSolutionEnabled

                Case "ResultPane_Refresh"
                    ctrl.Enabled = CanRefresh

                Case "ResultPane_OpenAll"
                    ' OpenAll is shown only for the two find-and-replace panes. CurrentPane must
                    ' already be set by SetNewButtonsVisibility, because calling Equals on Nothing
                    ' throws.
                    ctrl.Visible = CurrentPane.Equals("FindAndReplace1") Or CurrentPane.Equals("FindAndReplace2")
                    ctrl.Enabled = IsOpenSolutionEnabled And RowCount > 0

                ' Covers every other command, including unnamed controls (an empty sCmd), which
                ' are enabled only with an open solution.
                Case Else
                    ctrl.Enabled = IsOpenSolutionEnabled

            End Select
        Next

        ' The menu is shown only after every control's state has been set.
        cb.ShowPopup()

    End Sub

    ''' <summary>
    ''' Command name of the active result pane, written by SetNewButtonsVisibility.
    ''' </summary>
    Public Shared CurrentPane As String
    ''' <summary>
    ''' Hit-test info from the last popup, kept for the group-by command event.
    ''' </summary>
    Public Shared GroupByFieldTag As String

End Class
