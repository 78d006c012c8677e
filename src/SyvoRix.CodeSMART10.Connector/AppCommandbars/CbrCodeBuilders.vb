#Region " Imports "

Imports Microsoft.VisualStudio.CommandBars

Imports DraraRen
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.CodeBuilders
Imports SyvoRix.CodeSMART10.Utility

#End Region

Namespace AppCommandbars

  ''' <summary>
  ''' Puts the code builder commands on a popup menu, the toolbar and the code window menus, and
  ''' dispatches them by name through HandleCommand. Each command checks the editor state and then
  ''' hands off to a new CodeBuilders instance. The three wizard commands also use a busy flag to
  ''' ignore a second request while one is still running.
  ''' </summary>
  Friend Class CbrCodeBuilders

#Region " Member Variables "

    ''' <summary>
    ''' Wizard busy flags. The Finally block in each wizard method clears its flag on every exit,
    ''' including the early Exit Sub paths.
    ''' </summary>
    Private mbBusyAddProperty As Boolean
    Private mbBusyAddMethod As Boolean
    Private mbBusyInsertClass As Boolean

#End Region

#Region " Public Procedures "

    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

      ' cbrTemp holds the popup returned by AddPopupMenu, so the five buttons below go into that
      ' submenu and not straight into ParentCommandbar.
      Dim cbrTemp As CommandBar

      '------------------
      cbrTemp = AddPopupMenu(g_dteMain, ParentCommandbar, "Simple Code &Builders", False, 0)
      AddButton(g_dteMain, g_addinMain, cbrTemp, "InsertNewClass", "Insert New &Class...", "Open the 'Insert New Class' wizard", EResImage.eciNone, False, MsoButtonStyle.msoButtonIconAndCaption)
      AddButton(g_dteMain, g_addinMain, cbrTemp, "AddNewProperty", "Add New &Property...", "Open the 'Add New Property' wizard", EResImage.eciNewProp, True, MsoButtonStyle.msoButtonIconAndCaption)
      AddButton(g_dteMain, g_addinMain, cbrTemp, "AddNewMethod", "Add New &Method...", "Open the 'Add New Method' wizard", EResImage.eciNewMeth, False, MsoButtonStyle.msoButtonIconAndCaption)
      AddButton(g_dteMain, g_addinMain, cbrTemp, "SwitchAssignmentValues", "&Switch Assignment Values", "Switch values around the '=' character", EResImage.eciNone, True, MsoButtonStyle.msoButtonIconAndCaption)
      AddButton(g_dteMain, g_addinMain, cbrTemp, "NewLongOrSQLString", "New &Long or SQL String...", "Turn the selected text into a long or SQL string variable", EResImage.eciNewSql, False, MsoButtonStyle.msoButtonIconAndCaption)

    End Sub

    Public Sub UISetup_AddCommands()

      ' The last argument carries the shortcut text. Only AddNewProperty and AddNewMethod get one
      ' (Ctrl+Shift+P and Ctrl+Shift+M); the other commands pass an empty string.
      AddCommand(g_dteMain, g_addinMain, "InsertNewClass", "Insert New &Class...", "Open the 'Insert New Class' wizard", EResImage.eciNone, "")
      AddCommand(g_dteMain, g_addinMain, "AddNewProperty", "Add New &Property...", "Open the 'Add New Property' wizard", EResImage.eciNewProp, "Ctrl+Shift+P")
      AddCommand(g_dteMain, g_addinMain, "AddNewMethod", "Add New &Method...", "Open the 'Add New Method' wizard", EResImage.eciNewMeth, "Ctrl+Shift+M")
      AddCommand(g_dteMain, g_addinMain, "SwitchAssignmentValues", "&Switch Assignment Values", "Switch values around the '=' character", EResImage.eciNone, "")
      AddCommand(g_dteMain, g_addinMain, "NewLongOrSQLString", "New &Long or SQL String...", "Turn the selected text into a long or SQL string variable", EResImage.eciNewSql, "")

    End Sub

    Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

      ' Only the property and method wizards go on the toolbar, as icons. They use the same
      ' command names as the menu buttons, so both run the same command.
      AddButton(g_dteMain, g_addinMain, ParentCommandbar, "AddNewProperty", "Add New &Property...", "Open the 'Add New Property' wizard", EResImage.eciNewProp, True, MsoButtonStyle.msoButtonIcon)
      AddButton(g_dteMain, g_addinMain, ParentCommandbar, "AddNewMethod", "Add New &Method...", "Open the 'Add New Method' wizard", EResImage.eciNewMeth, False, MsoButtonStyle.msoButtonIcon)

    End Sub

    ''' <summary>
    ''' Either command bar may be Nothing; the private overload skips it, so the other still gets
    ''' the button.
    ''' </summary>
    Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, ByVal PopupCommandbar As CommandBar)

      UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
      UISetup_AddToCodeWindowMenu(PopupCommandbar)

    End Sub

    Private Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)

      If Not ParentCommandbar Is Nothing Then
        AddButton(g_dteMain, g_addinMain, ParentCommandbar, "SwitchAssignmentValues", "&Switch Assignment Values", "Switch values around the '=' character", EResImage.eciNone, True, MsoButtonStyle.msoButtonIconAndCaption)
      End If

    End Sub

    ''' <summary>
    ''' When LastApiError is 0 a warning is shown and False is returned, so no command in this class
    ''' runs.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

      ' Return True if handled, false if not

      If g_oAppSettings_HKLM.LastApiError = 0 Then
        ' The warning gets an empty string. The Return leaves before the Select, so CmdName is
        ' never looked at in this branch.
        Dim cs As New CSuppGlobalClass
        cs.ShowWarning("")
        Return False
      Else
        ' True is set before dispatch, so a command whose error was shown and swallowed still
        ' counts as handled.
        HandleCommand = True
      End If

      ' Each name calls exactly one private method directly, so HandleCommand returns only after
      ' that method returns.
      Select Case CmdName
        Case "InsertNewClass"
          InsertClass()
        Case "AddNewProperty"
          AddProperty()
        Case "AddNewMethod"
          AddMethod()
        Case "SwitchAssignmentValues"
          ' The ByRef flags get literals here, so any value the handler writes to them is
          ' discarded.
          cbeSwitchAssignmentValues_Click(Nothing, False, False)
        Case "NewLongOrSQLString"
          ' This is the same literal-argument call as the one above. CommandBarControl is passed
          ' Nothing, and neither handler reads any of its three parameters.
          cbeNewLongOrSQLString_m_Click(Nothing, False, False)
        Case Else
          ' An unknown name returns False so the caller can offer it to another handler.
          HandleCommand = False
      End Select

    End Function

#End Region

#Region " Private Procedures "

    Private Sub AddProperty()

      ' A second request while the wizard is still running returns at once, with no message.
      ' Because this exit comes before the Try, the Finally does not run, so the flag that the
      ' running call owns is not cleared early.
      If mbBusyAddProperty Then Exit Sub
      Try
        mbBusyAddProperty = True

        ' The checks run in this order: open project, then a code editor window, then a supported
        ' language; the last two show the same no-document message.
        If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

        ' Any other editor window type, such as a designer, fails here before the language check
        ' runs.
        If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        ' A new CodeBuilders instance is built for each command from the current global settings,
        ' database and workspace.
        With New CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
          .AddProperty()
        End With

      Catch ex As SyvoRixException
        ' Throw without an argument keeps the original stack trace. The exception passes up
        ' through HandleCommand to its caller, and the Finally clears the busy flag before it
        ' leaves.
        Throw
      Catch ex As Exception
        ' Other exceptions are shown to the user and swallowed, so HandleCommand still returns
        ' True for this command.
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
           "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCodeBuilders.AddProperty", ex)
      Finally
        mbBusyAddProperty = False
      End Try

    End Sub

    Private Sub AddMethod()

      ' This uses the same guard as AddProperty but its own flag, so a running property wizard
      ' does not block this command, and the reverse.
      If mbBusyAddMethod Then Exit Sub
      Try
        mbBusyAddMethod = True

        If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

        If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        With New CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
          .AddMethod()
        End With

      Catch ex As SyvoRixException
        ' The Finally below also runs on this rethrow, so the flag is cleared even when a
        ' SyvoRixException escapes.
        Throw
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
           "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCodeBuilders.AddMethod", ex)
      Finally
        mbBusyAddMethod = False
      End Try

    End Sub

    ''' <summary>
    ''' Unlike the wizards, this handler has no busy flag, so a second call is not blocked. Its
    ''' three parameters are never read or written in the body.
    ''' </summary>
    Private Sub cbeSwitchAssignmentValues_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean)

      ' This command does not set a busy flag, unlike the wizard commands.
      Try
        ' These are the same three checks, in the same order, as in the wizard methods. The first
        ' failing check ends the command.
        If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

        If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        With New CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
          ' The instance is not kept after End With. What SwitchAssignmentValues changes in the
          ' document is decided inside CodeBuilders.
          .SwitchAssignmentValues()
        End With

      Catch ex As SyvoRixException
        ' Only this exception type reaches the caller. Since no Finally exists here, nothing needs
        ' resetting on the way out.
        Throw
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
           "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCodeBuilders.cbeSwitchAssignmentValues_Click (System.Object, System.Boolean, System.Boolean)", ex)
      End Try

    End Sub

    ''' <summary>
    ''' Inserting a class still needs an active text document in a supported language, the same as
    ''' adding a property or a method.
    ''' </summary>
    Private Sub InsertClass()

      ' This is the same re-entry guard as in AddProperty, with its own flag.
      If mbBusyInsertClass Then Exit Sub
      Try
        mbBusyInsertClass = True

        If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

        If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        With New CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
          .InsertClass()
        End With

      Catch ex As SyvoRixException
        Throw
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
           "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCodeBuilders.InsertClass", ex)
      Finally
        ' The Finally also runs on the three Exit Sub paths and on the rethrow above. That keeps
        ' mbBusyInsertClass from staying True and blocking every later Insert New Class request.
        mbBusyInsertClass = False
      End Try

    End Sub

    ''' <summary>
    ''' This handler is shaped like cbeSwitchAssignmentValues_Click: it has no busy flag, and its
    ''' parameters go unused.
    ''' </summary>
    Private Sub cbeNewLongOrSQLString_m_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean)

      Try
        If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

        If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        With New CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
          ' NewLongOrSQLString works on whatever the CodeBuilders instance reads from the active
          ' document. This method only makes sure that a supported text document is active.
          .NewLongOrSQLString()
        End With

      Catch ex As SyvoRixException
        Throw
      Catch ex As Exception
        ' The reported procedure name includes the parameter types, matching the message text used
        ' in cbeSwitchAssignmentValues_Click.
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
           "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCodeBuilders.cbeNewLongOrSQLString_m_Click (System.Object, System.Boolean, System.Boolean)", ex)
      End Try

    End Sub

#End Region

  End Class

End Namespace
