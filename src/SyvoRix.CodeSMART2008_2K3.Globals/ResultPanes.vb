' Drives the result pane's context menu, the command bar named by CMB_MENU_RESULT_PANE.
' SetNewButtonsVisibility records the active pane in the shared CurrentPane and shows only the
' entries that fit it. ShowPopup later reads CurrentPane, enables entries from the grid state
' passed in, stores the clicked column info in GroupByFieldTag and opens the menu. ShowPopup
' therefore expects SetNewButtonsVisibility to have run first, because CurrentPane is dereferenced
' for the OpenAll entry.
Option Strict On
Option Explicit On

Imports Microsoft.Office.Core
Imports EnvDTE

Public Class ResultPanes

  Public Shared CurrentPane As String
  Public Shared GroupByFieldTag As String

  Public Shared Sub SetNewButtonsVisibility(ByVal oDTE As DTE, ByVal oAddin As AddIn, ByVal NewCommandName As String)
    Dim ResultCmb As CommandBar
    Dim CmbControl As CommandBarControl
    Dim CommandName As String

    ResultCmb = CmbUtils.GetCommandbar(oDTE, CodeSmartCommandbars.CMB_MENU_RESULT_PANE)
    If ResultCmb Is Nothing Then Exit Sub
    CurrentPane = NewCommandName
    ' Entries with no add-in command name, common ResultPane_ entries and the entry matching the
    ' new pane stay visible; switching to FindAndReplace1, for example, hides a FindAndReplace2
    ' entry.
    For Each CmbControl In ResultCmb.Controls()
      CommandName = CmbUtils.GetCommandNameFromControl(oDTE, oAddin, CmbControl)
      If CommandName.Length = 0 Then
        CmbControl.Visible = True
      ElseIf CommandName = NewCommandName Then
        CmbControl.Visible = True
      ElseIf CommandName.StartsWith("ResultPane_") Then
        CmbControl.Visible = True
      Else
        CmbControl.Visible = False
      End If
    Next
  End Sub

  Public Shared Sub ShowPopup(ByVal oDTE As DTE, ByVal oAddin As AddIn, ByVal iHitTest As Integer, ByVal Docked As Boolean, ByVal GroupByBoxVisible As Boolean, ByVal RowCount As Integer, ByVal IsRowSelected As Boolean, ByVal CanRefresh As Boolean, ByVal HitExtraInfo As String)
    Dim ResultCmb As CommandBar
    Dim CmbControl As CommandBarControl
    Dim CommandName As String
    Dim UnderAddin As Boolean

    ResultCmb = CmbUtils.GetCommandbar(oDTE, CodeSmartCommandbars.CMB_MENU_RESULT_PANE)
    If ResultCmb Is Nothing Then Exit Sub

    ' Most entries need an open solution with at least one project.
    UnderAddin = oDTE.Solution.Projects.Count > 0

    For Each CmbControl In ResultCmb.Controls
      CommandName = CmbUtils.GetCommandNameFromControl(oDTE, oAddin, CmbControl)
      Select Case CommandName
        Case "ResultPane_BrowseInCode"
          CmbControl.Enabled = UnderAddin And IsRowSelected
        Case "ResultPane_Clear", "ResultPane_SaveFile", "ResultPane_Print"
          CmbControl.Enabled = UnderAddin And RowCount > 0
        Case "ResultPane_GrouByBox"
          CmbControl.Enabled = True
        Case "ResultPane_GroupBy", "ResultPane_Hide", "ResultPane_ShowFields", "ResultPane_SortBy"
          CmbControl.Enabled = True
        Case "ResultPane_GroupByField"
          ' HitExtraInfo starting with C in either case offers grouping, and any other non-empty
          ' value offers ungrouping; an empty value disables the entry.
          If HitExtraInfo.Length = 0 Then
            CmbControl.Caption = "&Group By This Field"
            CmbControl.Enabled = False
          Else
            If HitExtraInfo.ToUpper.StartsWith("C") Then
              CmbControl.Caption = "&Group By This Field"
            Else
              CmbControl.Caption = "Don't &Group By This Field"
            End If
            CmbControl.Enabled = True
          End If
          GroupByFieldTag = HitExtraInfo

        Case "ResultPane_LoadFile"
          CmbControl.Enabled = UnderAddin
        Case "ResultPane_Refresh"
          CmbControl.Enabled = CanRefresh
        Case "ResultPane_OpenAll"
          CmbControl.Visible = CurrentPane.Equals("FindAndReplace1") Or CurrentPane.Equals("FindAndReplace2")
          CmbControl.Enabled = UnderAddin And RowCount > 0
        ' Entries without a command name also land here, because the lookup returns an empty
        ' string for them.
        Case Else
          CmbControl.Enabled = UnderAddin
      End Select
    Next

    ResultCmb.ShowPopup()
  End Sub
End Class
