Option Strict On
Option Explicit On
Option Infer Off

Imports EnvDTE

Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.VisualStudio.OLE.Interop

Imports SyvoRix.VS10X.Common

Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Options
Imports SyvoRix.CodeSMART10.Utility


Namespace AppCommandbars

  '''
  '''  This class handles the Window Layouts Add-in Command commandbar.
  '''

  Friend Class CbrWindowLayouts

#Region " 'Window Layouts' Add-in menu creation "

    '  Procedure CbrWindowLayouts.UISetup_AddToMenu
    '********
    '  DESCRIPTION: Adds the 'Window Layouts Manager' commandbar entry, hidden.
    '********
    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

      '  Before adding any code to this sub, keep this
      '  in mind: this line simply adds a commandbar entry
      '  *in memory*, to the visual studio editor window.

      ' 'WindowLayouts Manager' commandbar entry. 

      Dim cbWindowLayoutsManager As CommandBarButton

      ' The command name "WindowLayoutsManager" ties this button to UISetup_AddCommands,
      ' HandleCommand and ShowHideObsoleteCommands, so all four strings have to stay identical.
      cbWindowLayoutsManager =
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar,
                    "WindowLayoutsManager", "Window Layouts &Manager...", "Open the 'Window Layouts Manager' dialog box",
                      EResImage.eciNone, True, MsoButtonStyle.msoButtonIconAndCaption)

      ' Hide it, it will be shown later by ShowHideObsoleteCommands().
      If cbWindowLayoutsManager IsNot Nothing Then
        ' The check covers AddButton returning Nothing. The entry starts hidden, so it does not
        ' appear before ShowHideObsoleteCommands has read the user setting.
        cbWindowLayoutsManager.Visible = False
      End If

      End Sub ' CbrWindowLayouts.UISetup_AddToMenu

    '  Procedure CbrWindowLayouts.UISetup_AddCommands
    '********
    '  DESCRIPTION: Ensures commands identifiers are set at the IDE level. 
    '    Note: this method must be called once for every new commandbar
    '    entry added to the 'WindowLayouts' add-in child popup menu.
    '********
    Public Sub UISetup_AddCommands()

      ' Name, caption and tooltip repeat those given to AddButton in UISetup_AddToMenu; keep the
      ' two calls in step.
      CommandbarGlobals.AddCommand(g_dteMain, g_addinMain,
                "WindowLayoutsManager", "Window Layouts &Manager...", "Open the 'Window Layouts Manager' dialog box",
                EResImage.eciNone, "")

      End Sub ' CbrWindowLayouts.UISetup_AddCommands

#End Region ' 'Window Layouts' Add-in menu creation

#Region " 'WindowLayouts.' commands processing "

    '  Procedure CbrWindowLayouts.HandleCommand
    '********
    '  DESCRIPTION: Dispatches the current add-in feature commands.
    '  INPUT: CmdName: the window layouts command identifier.
    '  OUTPUT:
    '         Commands not handled by this method (not handled *here*) are
    '         handled either by the OnCommandExec method when they are external tools
    '         called by this add-in, or by Visual Studio.
    '********
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

      Dim oAppSuppG As DraraRen.CSuppGlobal

      '// Handle an invalid Regcode.

      If g_oAppSettings_HKLM.LastApiError = 0 Then
        ' The support object is created only on this path, to show the warning. Returning False
        ' tells the caller the command was not handled.
        oAppSuppG = New DraraRen.CSuppGlobal()
        oAppSuppG.ShowWarning("")
        Return False
      End If

      ' True is the default result and only Case Else clears it, so a recognised name counts as
      ' handled even when its dialog reports an exception.
      HandleCommand = True

      Select Case CmdName

        '//****
        Case "WindowLayoutsManager" ' 'Window Layout Manager' command.
          WindowLayoutsManager()

          '  External add-in call made by the command above. Not handled here.
        Case Else
          HandleCommand = False

      End Select

      End Function ' CbrWindowLayouts.HandleCommand

    '  Sub WindowLayoutsManager()
    '************
    '  DESCRIPTION: Popup the window layouts manager dialog box.
    '    Global settings modal dialog box.
    '************
    Private Sub WindowLayoutsManager()

      ' Static keeps this flag between calls on the same instance. It is set while the manager
      ' dialog is being opened and shown.
      Static b_isActive As Boolean

      '********** Exclusive dialog box handling. **********

      If b_isActive Then
        Exit Sub
      Else
        b_isActive = True
      End If

      Try

        '********** Object instanciation and initialization. **********

        Dim oWindowLayouts As AxCsWindowLayoutsNet10.CWindowLayouts = New AxCsWindowLayoutsNet10.CWindowLayouts()
        oWindowLayouts.Init(g_dteMain, g_oAppSettings_HKCU)

        '********** Show the dialog box. **********

        oWindowLayouts.ShowManager()

      Catch ax As SyvoRixException
        ' A SyvoRixException is passed up unchanged. Any other exception is reported here and not
        ' rethrown.
        Throw
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " &
              "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrWindowLayouts.WindowLayoutsManager", ex)
      Finally
        '********** Exclusive dialog box handling. **********

        b_isActive = False
      End Try

      End Sub ' WindowLayoutsManager

    '  Sub ShowHideObsoleteCommands()
    '************
    '  DESCRIPTION: Show/hide commandbar items.
    '    The window layouts feature may not be active (enabled by user).
    '    In this case hide the corresponding commandbar entry.
    '************
    Public Sub ShowHideObsoleteCommands(ByVal oDTE As EnvDTE80.DTE2, ByVal oAddin As EnvDTE.AddIn,
          ByVal cbMain As Microsoft.VisualStudio.CommandBars.CommandBar)

      ' A failing call, such as reading a control's name, is skipped and the loop carries on. VB
      ' allows no Try block in a method that uses On Error.
      On Error Resume Next

      '  If no 'Code Window' commandbar, exit.
      If cbMain Is Nothing Then
        Exit Sub
      End If

      ' The default of 1 shows the entry when no value is stored. Any non-zero value converts to
      ' True.
      Dim bShowWindowLayouts As Boolean = CBool(g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "ShowWindows", 1))

      For Each cbcMenu As Microsoft.VisualStudio.CommandBars.CommandBarControl In cbMain.Controls

        If cbcMenu.accName = "Windows" And cbcMenu.Type = MsoControlType.msoControlPopup Then

          Dim cbWindows As Microsoft.VisualStudio.CommandBars.CommandBarPopup
          cbWindows = CType(cbcMenu, Microsoft.VisualStudio.CommandBars.CommandBarPopup)

          For Each Gotcha As Microsoft.VisualStudio.CommandBars.CommandBarControl In cbWindows.Controls

            Dim sCmdName As String

            ' The entry is found by its command name, not by its caption.
            sCmdName = CodeSMART10.Globals.CommandbarGlobals.GetCommandNameFromControl(oDTE, oAddin, Gotcha)

            If sCmdName = "WindowLayoutsManager" Then

              Gotcha.Visible = bShowWindowLayouts

              Exit For

            End If

          Next Gotcha

          ' Only the first 'Windows' popup is searched; any later ones are left as they are.
          Exit For

        End If

      Next cbcMenu

      End Sub ' CbrWindowLayouts.ShowHideObsoleteCommands

#End Region ' 'WindowLayouts.' commands processing

  End Class ' CbrWindowLayouts
End Namespace
