' Builds and queries the add-in's menus, buttons and commands in the IDE command bar model.
' Commands are registered under a full name made of the add-in ProgID plus a short name. AddButton
' only mounts a control for a command that already exists, so AddCommand must run first for each
' name. GetCommandByName reads back an existing command's first key binding, and the shared
' KBObject, when set, assigns shortcuts to newly created commands. The control-to-command lookups
' resolve a menu entry back to its command and strip the ProgID prefix, so callers can compare
' short names.
Option Strict On
Option Explicit On

Imports EnvDTE
Imports Microsoft.Office.Core

Public Class CmbUtils
  ''' <summary>
  ''' Sends a string to the attached debugger's output through the Win32 OutputDebugStringA call.
  ''' </summary>
  Public Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

  ''' <summary>
  ''' Shared shortcut assigner that stays Nothing until KBObject is set; while it is Nothing, new
  ''' commands get no key binding.
  ''' </summary>
  Shared m_KBObject As KeyboardShortcuts

  ''' <summary>
  ''' Reuses the matching popup and re-enables it if it was disabled, or creates a new menu bar at
  ''' Position, where 0 means after the last control (5 existing controls give position 6).
  ''' </summary>
  Public Shared Function AddPopupMenu(ByVal oDTE As DTE, ByVal ParentCommandbar As CommandBar, ByVal PopupName As String, Optional ByVal Tag As String = "", Optional ByVal BeginGroup As Boolean = False, Optional ByVal Position As Integer = 0) As CommandBar
    Dim Iter As CommandBarControl
    Dim AddMenu As CommandBar

    For Each Iter In ParentCommandbar.Controls
      ' Accessible names carry no access-key marker, so "&Tools" is compared as "Tools".
      If Iter.accName(Type.Missing).Equals(PopupName.Replace("&", "")) Then
        AddMenu = CType(Iter, CommandBarPopup).CommandBar
        If AddMenu.Enabled Then
          Exit For
        Else
          AddMenu.Enabled = True
          Exit For
        End If
      End If
    Next

AddNewPopup:
    If AddMenu Is Nothing Then
      Dim Pos As Integer = Position
      If Pos = 0 Then Pos = ParentCommandbar.Controls.Count + 1
      AddMenu = CType(oDTE.Commands.AddCommandBar(PopupName, vsCommandBarType.vsCommandBarTypeMenu, ParentCommandbar, Pos), Microsoft.VisualStudio.CommandBars.CommandBar)
      ' The new popup is found again by its caption, compared with PopupName as given, so that
      ' BeginGroup can be applied to it.
      For Each Iter In ParentCommandbar.Controls
        If Iter.Caption.Equals(PopupName) Then
          Iter.BeginGroup = BeginGroup
          Exit For
        End If
      Next
    End If
    Return AddMenu
  End Function

  ''' <summary>
  ''' Returns the existing command of that name with its bindings untouched. Only a newly created
  ''' command, registered as enabled and supported, gets ShortcutString through KBObject, and a
  ''' failed assignment is ignored. Other exceptions go to Utils.ExceptionMessage.
  ''' </summary>
  Public Shared Function AddCommand(ByVal oDTE As DTE, ByVal oAddin As AddIn, ByVal CommandName As String, ByVal Caption As String, ByVal ToolTip As String, Optional ByVal ImageIndex As EResImage = EResImage.eciNone, Optional ByVal ShortcutString As String = "") As Command
    AddCommand = Nothing
    Dim LocalShortcutString As String = ShortcutString
    Try
      AddCommand = GetCommandByName(oDTE, oAddin, CommandName, LocalShortcutString)
      If AddCommand Is Nothing Then
        AddCommand = oDTE.Commands.AddNamedCommand(oAddin, CommandName, Caption, ToolTip, False, CInt(ImageIndex), Nothing, CType(vsCommandStatus.vsCommandStatusEnabled + vsCommandStatus.vsCommandStatusSupported, Integer))
        If Not AddCommand Is Nothing AndAlso Not m_KBObject Is Nothing Then
          Try
            m_KBObject.AssignShortcut(AddCommand, LocalShortcutString)
          Catch
          End Try
        End If
      End If
    Catch ex As Exception
      Utils.ExceptionMessage("Exception when adding command: " & CommandName, ex)
    End Try
  End Function

  ''' <summary>
  ''' Returns Nothing when the command is not registered yet. It also returns Nothing when
  ''' AcceptSimilars is False and a control with the same caption is already on the bar, so two
  ''' calls with one caption add one button.
  ''' </summary>
  Public Shared Function AddButton(ByVal oDTE As DTE, ByVal oAddin As AddIn, ByVal ParentCommandbar As CommandBar, ByVal CommandName As String, ByVal Caption As String, ByVal ToolTip As String, Optional ByVal ImageIndex As EResImage = EResImage.eciNone, Optional ByVal Tag As String = "", Optional ByVal BeginGroup As Boolean = False, Optional ByVal ButtonStyle As MsoButtonStyle = MsoButtonStyle.msoButtonIconAndCaption, Optional ByVal ShortcutString As String = "", Optional ByVal Position As Integer = 0, Optional ByVal AcceptSimilars As Boolean = False) As CommandBarButton
    Dim NewButton As CommandBarButton
    Dim Iter As CommandBarControl
    Dim BtnCommand As Command
    Dim Pos As Integer
    Dim Duplicate As Boolean
    Dim LocalShortcutString As String = ShortcutString

    BtnCommand = GetCommandByName(oDTE, oAddin, CommandName, LocalShortcutString)
    If BtnCommand Is Nothing Then Return Nothing

    NewButton = Nothing
    If Not AcceptSimilars Then
      Duplicate = False
      For Each Iter In ParentCommandbar.Controls
        If Iter.Caption = Caption Then
          Duplicate = True
          Exit For
        End If
      Next
      If Duplicate Then Return Nothing
    End If
    Pos = Position
    If Pos = 0 Then Pos = ParentCommandbar.Controls.Count + 1
    Try
      ' If mounting fails, the error is reported and Nothing is returned, because the property
      ' block below is skipped.
      NewButton = CType(BtnCommand.AddControl(ParentCommandbar, Pos), CommandBarButton)
    Catch ex As Exception
      Utils.ExceptionMessage("Exception when mounting button: " & Caption & " on commandbar: " & ParentCommandbar.Name, ex)
    End Try

    If Not NewButton Is Nothing Then
      With NewButton
        .Caption = Caption
        .TooltipText = ToolTip
        .Style = ButtonStyle
        .BeginGroup = BeginGroup
        ' The displayed shortcut text comes from the ShortcutString argument, and any error from
        ' setting it is ignored so the button is still returned.
        If ShortcutString.Length > 0 Then
          Try
            .ShortcutText = ShortcutString
          Catch
          End Try
        End If
        If ImageIndex > 0 Then
          CbrButtonInitializer.SetCommandBarButtonImage(oDTE, oAddin, NewButton, ImageIndex)
        End If
      End With
    End If
    Return NewButton
  End Function

  ''' <summary>
  ''' With On Error Resume Next, a missing command leaves the result Nothing and ShortcutString
  ''' unchanged. For an existing command, ShortcutString becomes its first binding, and a global
  ''' binding is cut after the last "::", so "Global::Ctrl+Shift+K" becomes "Ctrl+Shift+K".
  ''' </summary>
  Private Shared Function GetCommandByName(ByVal dteX As DTE, ByVal addinX As AddIn, ByVal CommandName As String, ByRef ShortcutString As String) As Command
    Dim oCmd As EnvDTE.Command
    On Error Resume Next
    oCmd = dteX.Commands.Item(addinX.ProgID & "." & CommandName, -1)
    If Not oCmd Is Nothing Then
      Dim bindingsArray As System.Array = CType(oCmd.Bindings, Array)
      ShortcutString = CStr(bindingsArray.GetValue(0))
      If ShortcutString.Length > 0 Then
        If ShortcutString.LastIndexOf("Global::") > -1 Then
          ShortcutString = ShortcutString.Substring(ShortcutString.LastIndexOf("::") + 2)
        End If
      End If
    End If
    Return oCmd
  End Function

  ''' <summary>
  ''' When addinX is given, commands whose name does not start with its ProgID are discarded. A
  ''' control with no command leaves the result Nothing.
  ''' </summary>
  Public Shared Function GetCommandFromControl(ByVal dteX As DTE, ByVal addinX As AddIn, ByVal entryX As CommandBarControl) As Command
    Dim commandNameX As String
    Dim commandIndexX As Integer
    commandNameX = ""
    commandIndexX = 0
    On Error Resume Next
    dteX.Commands.CommandInfo(entryX, commandNameX, commandIndexX)
    GetCommandFromControl = dteX.Commands.Item(commandNameX, commandIndexX)
    If Not GetCommandFromControl Is Nothing Then
      If Not addinX Is Nothing Then
        If Not GetCommandFromControl.Name.StartsWith(addinX.ProgID) Then
          GetCommandFromControl = Nothing
        End If
      End If
    End If
  End Function

  ''' <summary>
  ''' With ProgID "A.Connect", a command "A.Connect.ResultPane_Clear" yields "ResultPane_Clear". The
  ''' result is empty for controls without a command or owned by another add-in, and is the full
  ''' name when addinX is Nothing.
  ''' </summary>
  Public Shared Function GetCommandNameFromControl(ByVal dteX As DTE, ByVal addinX As AddIn, ByVal entryX As CommandBarControl) As String
    GetCommandNameFromControl = ""
    Dim commandX As EnvDTE.Command
    Dim commandNameX As String
    Dim commandIndexX As Integer
    commandNameX = ""
    commandIndexX = 0
    On Error Resume Next
    dteX.Commands.CommandInfo(entryX, commandNameX, commandIndexX)
    commandX = dteX.Commands.Item(commandNameX, commandIndexX)
    If Not commandX Is Nothing Then
      If Not addinX Is Nothing Then
        If commandX.Name.StartsWith(addinX.ProgID) Then
          GetCommandNameFromControl = commandX.Name.Substring((addinX.ProgID & ".").Length)
        End If
      Else
        GetCommandNameFromControl = commandX.Name
      End If
    End If
  End Function

  ''' <summary>
  ''' Matches by exact name; if none matches, a top-level popup bar with that name is created at
  ''' position 1, so a missing bar appears on first request.
  ''' </summary>
  Public Shared Function GetCommandbar(ByVal oDTE As DTE, ByVal Name As String) As CommandBar
    Dim CmbBars As CommandBars

    CmbBars = CType(oDTE.CommandBars, CommandBars)
    For Each CmbX As CommandBar In CmbBars
      If CmbX.Name.Equals(Name) Then
        GetCommandbar = CmbX
        Exit For
      End If
    Next

    If GetCommandbar Is Nothing Then
      GetCommandbar = CType(oDTE.Commands.AddCommandBar(Name, vsCommandBarType.vsCommandBarTypePopup, Nothing, 1), Microsoft.VisualStudio.CommandBars.CommandBar)
    End If
  End Function

  Public Shared Property KBObject() As KeyboardShortcuts
    Get
      Return m_KBObject
    End Get
    Set(ByVal Value As KeyboardShortcuts)
      m_KBObject = Value
    End Set
  End Property

  ''' <summary>
  ''' Lookup-only counterpart of AddPopupMenu with the same ampersand-free name match; it returns
  ''' Nothing when no popup matches.
  ''' </summary>
  Public Shared Function GetPopupMenu(ByVal ParentCommandbar As CommandBar, ByVal PopupName As String) As CommandBar
    Dim Iter As CommandBarControl

    GetPopupMenu = Nothing

    For Each Iter In ParentCommandbar.Controls
      If Iter.accName(Type.Missing).Equals(PopupName.Replace("&", "")) Then
        GetPopupMenu = CType(Iter, CommandBarPopup).CommandBar
        Exit Function
      End If
    Next
  End Function
End Class
