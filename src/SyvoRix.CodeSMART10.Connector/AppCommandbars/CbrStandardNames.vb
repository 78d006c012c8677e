' Adds the Naming Standards Manager entry to the CodeSMART menu, registers its command, and opens
' the manager when HandleCommand receives that name; nothing is added to the toolbar.
' ShowHideObsoleteCommands sets the visibility of that entry's control on a given bar from the
' ShowNSM user setting.
Imports Microsoft.VisualStudio.CommandBars
Imports EnvDTE
Imports EnvDTE80

Imports DraraRen

Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility
Imports SyvoRix.CodeSMART10.Standards


Namespace AppCommandbars

Friend Class CbrStandardNames

  '**********************************************************************
  '  Sub-menu of the CodeSMART menu. Create includes large and small 
  '  buttons displayed on the CodeSMART toolbar
  '
  Public Sub UISetup_AddToMenu(ParentCommandbar As CommandBar)

    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar,
      CommandName:="NamingStandardsManager",
      Caption:="&Naming Standards Manager...",
      ToolTip:="Open the 'Naming Standards Manager' window",
      ImageIndex:=EResImage.eciStandardsManager)

  End Sub

  Public Sub UISetup_AddCommands()

    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, CommandName:="NamingStandardsManager", Caption:="&Naming Standards Manager...", ToolTip:="Open the 'Naming Standards Manager' window", ImageIndex:=EResImage.eciStandardsManager)

  End Sub

  Public Sub UISetup_AddToToolbar(ParentCommandbar As CommandBar)
    'Does nothing.
  End Sub

  Public Function HandleCommand(ByVal CmdName As String) As Boolean
    Dim bCommandSupported As Boolean

    ' Same LastApiError gate as the outlining bar: a warning and False before the name is looked
    ' at.
    If g_oAppSettings_HKLM.LastApiError = 0 Then
      Dim oCSUPP As New DraraRen.CSuppGlobalClass
      oCSUPP.ShowWarning("")
      Return False  ' this is the only case where the result is "not handled now"
    End If

    bCommandSupported = True

    Select Case CmdName
      Case "NamingStandardsManager"
        StandardsManager()

      Case Else
        bCommandSupported = False

    End Select

    Return bCommandSupported

  End Function

  '******************************************************************
  'Invoke "Naming Standards Manager".
  '
  Private Sub StandardsManager()
    ' Static, so the flag survives between calls on this instance. It makes a second call return
    ' at once while a manager is still being loaded or shown, and Finally clears it even when
    ' ShowManager throws.
    Static bThreadCalled As Boolean

    If bThreadCalled Then Exit Sub
    Try
      bThreadCalled = True
      g_dteMain.StatusBar.Text = "Loading the Naming Standards Manager..."

      Dim oStandardsManager As New StandardsManager(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
      oStandardsManager.ShowManager()

    Catch ex As SyvoRixException
      Throw

    Catch ex As Exception
      ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrStandardNames.StandardsManager", ex)

    Finally
      bThreadCalled = False

    End Try

  End Sub

  '** This method is required to show/hide the CodeSMART obsolete commands.
  Public Sub ShowHideObsoleteCommands(ByVal oDTE As DTE2, ByVal oAddin As AddIn, ByVal cbMain As CommandBar)
    On Error Resume Next
    If cbMain Is Nothing Then Exit Sub
    ' The stored value, which defaults to 0, converts to Boolean, so 0 hides the control and any
    ' nonzero value shows it.
    Dim bShowNSM As Boolean = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "ShowNSM", 0)

    ' Only the first control bound to NamingStandardsManager is changed: other controls reach
    ' Continue For, and Exit For stops after the match. Under On Error Resume Next, a failing step
    ' moves on to the next statement instead of ending the method.
    For Each oCommandbarControl As CommandBarControl In cbMain.Controls
      Dim sCommand As String = CommandbarGlobals.GetCommandNameFromControl(oDTE, oAddin, oCommandbarControl)

      Select Case sCommand
        Case "NamingStandardsManager"
          oCommandbarControl.Visible = bShowNSM

        Case Else
          Continue For
      End Select

      Exit For
    Next

  End Sub

End Class

End Namespace
