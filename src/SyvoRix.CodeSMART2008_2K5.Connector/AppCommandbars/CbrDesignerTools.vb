Imports System.Runtime.InteropServices
Imports AxCsDialogsNet2K5
Imports CyvaTor
Imports EnvDTE
Imports CyvaTor.Constants
Imports Microsoft.VisualStudio.CommandBars

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports SyvoRix.CodeSMART2008_2K5.Connector.GlobalTypes

Namespace AppCommandbars

    ''' <summary>
    ''' This class provides the DesignerTools related commandbars and commands.
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' </remarks>
    Friend Class CbrDesignerTools

#Region " Menu and Toolbar - Create, Command Handler and ButtonVisibility "

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' This creates SyvoRix related new menu items for the DesignerTools module inside 
        ''' the calling (and parent) menu Visual Studio .Net menu (commandbar).
        ''' </summary>
        ''' 
        ''' <param name="ParentCommandbar">
        ''' The commandbar that represents the menu whose child sub-menu items represent
        ''' the newly created commands.
        ''' </param>
        ''' 
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
            ' Command names here must equal those in UISetup_AddCommands, HandleCommand and
            ' ShowHideObsoleteCommands. The visibility toggle finds buttons by command name, not
            ' by caption, so captions may differ between menus.
            Dim oBtn As Microsoft.VisualStudio.CommandBars.CommandBarButton

            '--- Add commandbar and button(s).
            '--- Every menu item must be done into global code to have 
            '--- the command name in the same internal format!
            oBtn = CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "TabOrderDesigner", "&Tab Order Designer...", "Opens the 'Tab Order Designer' window", EResImage.eciTabOrderDesigner, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
            oBtn = CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "HotKeyDesigner", "&HotKey Designer...", "Opens the 'HotKey Designer' window", EResImage.eciHotKeyDesigner, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            '--- The menu entry must be exist in case of user toolbar customizing.
            oBtn = CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "BulkControlsRenamer", "&Bulk Controls Renamer...", "Opens the Bulk Controls Renamer dialog box", EResImage.eciNone, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
            ' The button is created but hidden, so the command still exists when the user
            ' customises toolbars. ShowHideObsoleteCommands shows it when the ShowBulkCR setting
            ' is True. AddButton can return Nothing, so the result is checked before it is used.
            If Not (oBtn Is Nothing) Then oBtn.Visible = False '--- BOOL

            oBtn = CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "ChangeNameAndTextProperties", "&Change Name and Text Properties...", "Prompts for Name and Text properties of the selected control", EResImage.eciChangeNameAndText, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
            ' Hidden in the same way. Its visibility follows the ShowChangeNT setting.
            If Not (oBtn Is Nothing) Then oBtn.Visible = False '--- BOOL

        End Sub

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' This creates SyvoRix related new commands inside the Commands collection
        ''' of the Visual Studio .Net IDE of the actual instance. 
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' The commands that are attached to the menu and toolbar items are created here.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Public Sub UISetup_AddCommands()
            '--- Add commands to the Command collection.
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "TabOrderDesigner", "&Tab Order Designer...", "Opens the 'Tab Order Designer' window", EResImage.eciTabOrderDesigner, "")
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "HotKeyDesigner", "&HotKey Designer...", "Opens the 'HotKey Designer' window", EResImage.eciHotKeyDesigner, "")

            ' Registered even though its menu button starts hidden, so the command can still be
            ' placed by the user and dispatched by HandleCommand.
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "BulkControlsRenamer", "&Bulk Controls Renamer...", "Opens the Bulk Controls Renamer dialog box", EResImage.eciNone, "")

            CmbUtils.AddCommand(g_dteMain, g_addinMain, "ChangeNameAndTextProperties", "&Change Name and Text Properties...", "Prompts for Name and Text properties of the selected control", EResImage.eciChangeNameAndText, "")

        End Sub

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' This adds SyvoRix related menu items to a toolbar. 
        ''' </summary>
        ''' 
        ''' <param name="ParentCommandbar">
        ''' The commandbar that represents the toolbar.
        ''' </param>
        ''' 
        ''' <remarks>
        ''' This is a "fallback" procedure only (since 4.1.7.0 in use only for the Code Designer) 
        ''' but may be activated by user settings.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
            '--- Add commandbar and button(s).
            '--- Order and caption are given from other toolbar control usage.
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "TabOrderDesigner", "&Tab Order Designer...", "Opens the 'Tab Order Designer' window", EResImage.eciTabOrderDesigner, "E_1", True, MsoButtonStyle.msoButtonIcon, "", 0, False, Nothing)
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "HotKeyDesigner", "&HotKey Designer...", "Opens the 'HotKey Designer' window", EResImage.eciHotKeyDesigner, "E_2", False, MsoButtonStyle.msoButtonIcon, "", 0, False, Nothing)

            ' The tooltip differs from the menu entry's tooltip. Only the command name ties this
            ' button to the same handler.
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "ChangeNameAndTextProperties", "&Change Name and Text Properties...", "Opens the 'Change Name and Text Properties' window", EResImage.eciChangeNameAndText, "E_3", True, MsoButtonStyle.msoButtonIcon, "", 0, False, Nothing)
        End Sub

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' This translates the incomming (passed) command names into calls to the appropriate
        ''' procedures. 
        ''' </summary>
        ''' 
        ''' <param name="CmdName">
        ''' The internal name that represent the selected command related to the invoking commandbar
        ''' element (control).
        ''' </param>
        ''' 
        ''' <returns>
        ''' If returns <see langword="True"/> as processing of command took place; otherwise <see langword="False"/>.
        ''' </returns>
        ''' 
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            '--- Assume that we know everything that comes in as command ;-)
            HandleCommand = True
            '--- This should be a sub(?) but will be called from a function.
            Select Case CmdName
                ' Names must match the registered command names exactly.
                ' ChangeNameAndTextProperties dispatches to ChangeNameAndText, whose method name
                ' differs from the command name.
                Case "TabOrderDesigner" : TabOrderDesigner()
                Case "HotKeyDesigner" : HotKeyDesigner()

                Case "BulkControlsRenamer" : BulkControlsRenamer()

                Case "ChangeNameAndTextProperties" : ChangeNameAndText()

                ' Commands that are not supported or not documented.
                Case Else
                    '--- We do not know this "command" here.
                    HandleCommand = False
            End Select
        End Function

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' This prepares the state of the DesignerTools related Visual Studio .Net commandbar 
        ''' elements (commands).
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' This is a "fallback" procedure only.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Public Sub SetToolbarButtonsVisibility()

            With g_oAppSettings_HKCU
            End With

        End Sub

#End Region

        ''' ==================================================================================================
        ''' <summary>
        ''' This adds SyvoRix related menu items (commands) to a VisualStudio.NET related
        ''' popup (context) menu. 
        ''' </summary>
        ''' 
        ''' <param name="ParentCommandbar">
        ''' The commandbar that represents the menu.
        ''' </param>
        ''' 
        ''' <remarks>
        ''' </remarks>
        ''' ==================================================================================================
        Public Sub UISetup_AddToDesignerMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
            ' The context-menu caption uses H as its accelerator where the main menu uses C. The
            ' command name is the same, so both entries reach ChangeNameAndText.
            Dim oBtn As Microsoft.VisualStudio.CommandBars.CommandBarButton

            '--- Add button(s).
            oBtn = CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "ChangeNameAndTextProperties", "C&hange Name and Text Properties...", "Prompts for Name and Text properties of the selected control", EResImage.eciChangeNameAndText, "CodeSMART_", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
        End Sub

#Region " Commands (DesignerTools associated) "

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Aids to visually re-arrange the tab order in a window/control.
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Dim m_TabOrderDesigner_Counter_10 As Integer
        Dim m_TabOrderDesigner_IdleLoadTime As Integer
        Dim m_TabOrderDesigner_InProcess As Boolean
        ''' <summary>
        ''' Opens the tab order designer for the active designer window. The in-process flag blocks
        ''' a nested call. It is cleared in Finally, so the early returns for no project or no
        ''' designer window do not lock the command.
        ''' </summary>
        Private Sub TabOrderDesigner()
            Dim oTO As Various.SubsystemDesigner.TabOrder

            '--- Check if this procedure is IN process.
            If m_TabOrderDesigner_InProcess = True Then
                Exit Sub
            Else
                m_TabOrderDesigner_InProcess = True
            End If
            Try

                '--- Anti-idle (load) mode.
                m_TabOrderDesigner_Counter_10 += 1
                ' This is a load-time ramp. The counter grows on every call, including calls that
                ' return early below. The first five calls pass 0. The sixth passes 10, the
                ' seventh 20, and the eighth and every later call pass 30, the cap. Neither field
                ' is ever reset.
                If m_TabOrderDesigner_Counter_10 > 5 Then
                    If m_TabOrderDesigner_IdleLoadTime < 30 Then
                        m_TabOrderDesigner_IdleLoadTime += 10
                    End If
                End If

                If Globals.Utils.IsProjectOpen(g_dteMain, False) = False Then
                    Exit Sub
                End If

                ' The active window is handed to the designer object, so it must be a designer
                ' window. Otherwise the standard message is shown and nothing else runs.
                If g_WindowHandler.IsActiveWindowADesignerWindow = False Then
                    Globals.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                '--- Prevent triggering of enter/exit events.
                If Not (g_oDesignerExplorer Is Nothing) Then g_oDesignerExplorer.StopEventTriggers = True

                ' The ramped load time goes to the TabOrder constructor. ShutDown runs before the
                ' reference is dropped and before explorer events are switched back on.
                oTO = New Various.SubsystemDesigner.TabOrder(g_dteMain, g_oAppSettings_HKCU, g_WindowHandler.ActiveWindow, m_TabOrderDesigner_IdleLoadTime)
                oTO.SetTabOrder()
                oTO.ShutDown()
                oTO = Nothing

                '--- Re-enable triggering of enter/exit events.
                If Not (g_oDesignerExplorer Is Nothing) Then
                    ' g_oDesignerExplorer may be Nothing, so this is guarded like the switch-off
                    ' above. Events are re-enabled only after the designer has shut down, and the
                    ' tree is then refreshed to reflect the changes.
                    g_oDesignerExplorer.StopEventTriggers = False
                    g_oDesignerExplorer.RefreshTree("")
                End If

            Catch ex As SyvoRixException
                '--- Throw(n) a new exception to the (main) calling procedure 
                '--- handler. This allows to log information from this
                '--- point and provides the ability to dispose local variables
                '--- automatically due to the fact they are running of the scope 
                '--- until a (next) calling procedure handler will be reached.
                Throw

            Catch ex As Exception
                '--- Put some extended information in front of the exception itself.
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrDesignerTools.TabOrderDesigner", ex)
                '--- Re-enable triggering of enter/exit events.
                If Not (g_oDesignerExplorer Is Nothing) Then g_oDesignerExplorer.StopEventTriggers = False
            Finally
                m_TabOrderDesigner_InProcess = False
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Renames Controls of a designer window.
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' Replaces the Add-In "ControlRenamer" with integration of new class "CAxcBulkControlsRenamer".
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Dim m_BulkControlsRenamer_Counter_10 As Integer
        Dim m_BulkControlsRenamer_IdleLoadTime As Integer
        ''' <summary>
        ''' Runs the bulk renamer for the active designer window. It uses the same ramp as
        ''' TabOrderDesigner, with its own counter: 0 for the first five calls, then 10, 20 and 30
        ''' as the cap.
        ''' </summary>
        Private Sub BulkControlsRenamer()
            Dim oBCR As Various.QuickControlsRenamer

            Try
                '--- Anti-idle (load) mode.
                m_BulkControlsRenamer_Counter_10 += 1
                If m_BulkControlsRenamer_Counter_10 > 5 Then
                    If m_BulkControlsRenamer_IdleLoadTime < 30 Then
                        m_BulkControlsRenamer_IdleLoadTime += 10
                    End If
                End If

                If Globals.Utils.IsProjectOpen(g_dteMain, False) = False Then
                    Exit Sub
                End If

                If g_WindowHandler.IsActiveWindowADesignerWindow = False Then
                    Globals.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                'Rename it 
                oBCR = New Various.QuickControlsRenamer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler.ActiveWindow, m_BulkControlsRenamer_IdleLoadTime)
                oBCR.RenameControls()
                oBCR = Nothing

            Catch ex As SyvoRixException
                '--- Throw(n) a new exception to the (main) calling procedure 
                '--- handler. This allows to log information from this
                '--- point and provides the ability to dispose local variables
                '--- automatically due to the fact they are running of the scope 
                '--- until a (next) calling procedure handler will be reached.
                Throw

            Catch ex As Exception
                '--- Put some extended information in front of the exception itself.
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrDesignerTools.BulkControlsRenamer", ex)

            End Try
        End Sub

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' This displays the name and Text properties of the selcted control and allows
        ''' the change of the values in one action.
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' Replaces the Add-In "tool SetNameAndText" with integration of new class "CAxcSetNameAndText".
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Dim m_ChangeNameAndText_InProcess As Boolean
        ''' <summary>
        ''' Shows the selected control's Name and Text so both can be changed in one step. It needs
        ''' an open project and an active designer window, like the other designer commands.
        ''' </summary>
        Private Sub ChangeNameAndText()
            Dim oSet As Various.NewControlSpy

            '--- Check if this procedure is IN process.
            If m_ChangeNameAndText_InProcess = True Then
                Exit Sub
            Else
                m_ChangeNameAndText_InProcess = True
            End If
            Try

                If Globals.Utils.IsProjectOpen(g_dteMain, False) = False Then
                    Exit Sub
                End If

                If g_WindowHandler.IsActiveWindowADesignerWindow = False Then
                    Globals.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                oSet = New Various.NewControlSpy(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler.ActiveWindow)
                ' OnApplyChanges is attached only around HandleSelectedControl, so each applied
                ' change refreshes that control in the designer explorer. The handler is removed
                ' before Shutdown, so ApplyChanges events raised from then on no longer reach it.
                AddHandler oSet.ApplyChanges, AddressOf OnApplyChanges
                Try
                    oSet.HandleSelectedControl(True)
                Finally
                    RemoveHandler oSet.ApplyChanges, AddressOf OnApplyChanges
                    '--- ReSharper complains but with diverse sub-lines it might never exit with ending scope 
                    '--- on that way triggering the event handler.
                    oSet.Shutdown()
                End Try
                oSet = Nothing

            Catch ex As SyvoRixException
                '--- Throw(n) a new exception to the (main) calling procedure 
                '--- handler. This allows to log information from this
                '--- point and provides the ability to dispose local variables
                '--- automatically due to the fact they are running of the scope 
                '--- until a (next) calling procedure handler will be reached.
                Throw

            Catch ex As Exception
                '--- Put some extended information in front of the exception itself.
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrDesignerTools.ChangeNameAndText", ex)

            Finally
                ' Cleared in Finally so that an exception or early return does not leave the
                ' command blocked.
                m_ChangeNameAndText_InProcess = False
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Shows the option dialog of the coordinates form.
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Private Sub DesignerHelper_m()
            Dim oCframe As Various.ShowCoordinatesForm

            Try
                oCframe = New Various.ShowCoordinatesForm(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                oCframe.GetOption()
                oCframe = Nothing

            Catch ex As SyvoRixException
                '--- Throw(n) a new exception to the (main) calling procedure 
                '--- handler. This allows to log information from this
                '--- point and provides the ability to dispose local variables
                '--- automatically due to the fact they are running of the scope 
                '--- until a (next) calling procedure handler will be reached.
                Throw

            Catch ex As Exception
                '--- Put some extended information in front of the exception itself.
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrDesignerTools.DesignerHelper_m", ex)
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' changes from 5.0.8.0 US005O:P018
        ''' New - after user changes Name/Text in the control
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Private Sub OnApplyChanges(ByVal ControlName As String)
            ' Receives the control name from ApplyChanges and refreshes the designer explorer for
            ' that control. Does nothing when no explorer exists.
            If Not (g_oDesignerExplorer Is Nothing) Then g_oDesignerExplorer.RefreshTree(ControlName)
        End Sub

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Aids configuring Hot Keys in the application.
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' 
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Dim m_HotKeyDesigner_Counter_10 As Integer
        Dim m_HotKeyDesigner_IdleLoadTime As Integer
        Dim m_HotKeyDesigner_InProcess As Boolean
        ''' <summary>
        ''' Uses the same guard, ramp and explorer-event handling as TabOrderDesigner, with its own
        ''' counter and flag, so using one designer never changes the other's load time. The HotKey
        ''' object also receives the database server and workspace.
        ''' </summary>
        Private Sub HotKeyDesigner()
            Dim oHotKey As Various.SubsystemDesigner.HotKey

            '--- Check if this procedure is IN process.
            If m_HotKeyDesigner_InProcess = True Then
                Exit Sub
            Else
                m_HotKeyDesigner_InProcess = True
            End If
            Try

                '--- Anti-idle (load) mode.
                m_HotKeyDesigner_Counter_10 += 1
                ' The ramp is 0 for the first five calls, then 10, 20, and 30 from the eighth call
                ' on.
                If m_HotKeyDesigner_Counter_10 > 5 Then
                    If m_HotKeyDesigner_IdleLoadTime < 30 Then
                        m_HotKeyDesigner_IdleLoadTime += 10
                    End If
                End If

                If Globals.Utils.IsProjectOpen(g_dteMain, False) = False Then
                    Exit Sub
                End If

                If g_WindowHandler.IsActiveWindowADesignerWindow = False Then
                    Globals.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                '--- Prevent triggering of enter/exit events.
                If Not (g_oDesignerExplorer Is Nothing) Then g_oDesignerExplorer.StopEventTriggers = True
                oHotKey = New Various.SubsystemDesigner.HotKey(g_dteMain, g_oAppSettings_HKCU, g_WindowHandler.ActiveWindow, g_oDbServer, g_oWorkspace, m_HotKeyDesigner_IdleLoadTime)
                oHotKey.SetHotKey()
                oHotKey.ShutDown()
                oHotKey = Nothing

                '--- Re-enable triggering of enter/exit events.
                If Not (g_oDesignerExplorer Is Nothing) Then
                    ' Switched back on only after ShutDown, then the tree is refreshed to show the
                    ' new hotkeys.
                    g_oDesignerExplorer.StopEventTriggers = False
                    g_oDesignerExplorer.RefreshTree("")
                End If

            Catch ex As SyvoRixException
                '--- Throw(n) a new exception to the (main) calling procedure 
                '--- handler. This allows to log information from this
                '--- point and provides the ability to dispose local variables
                '--- automatically due to the fact they are running of the scope 
                '--- until a (next) calling procedure handler will be reached.
                Throw

            Catch ex As Exception
                '--- Put some extended information in front of the exception itself.
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrDesignerTools.HotKeyDesigner", ex)
                '--- Re-enable triggering of enter/exit events.
                If Not (g_oDesignerExplorer Is Nothing) Then g_oDesignerExplorer.StopEventTriggers = False

            Finally
                m_HotKeyDesigner_InProcess = False
            End Try
        End Sub

#End Region

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Shows or hides the obsolete commands of the given commandbar according to the user settings.
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Public Sub ShowHideObsoleteCommands(ByVal oDTE As DTE, ByVal oAddin As AddIn, ByVal cbMain As Microsoft.VisualStudio.CommandBars.CommandBar)
            ' Applies the ShowChangeNT and ShowBulkCR user settings to the buttons on cbMain. Both
            ' settings default to False, so the two commands stay hidden unless the user enables
            ' them.
            Dim oCbcMain As Microsoft.VisualStudio.CommandBars.CommandBarControl
            Dim bShowChangeNT As Boolean
            Dim bShowBulkCR As Boolean

            ' Every runtime error in this method is ignored and execution continues with the next
            ' statement. If a setting read fails, its flag keeps the Boolean default False and the
            ' button is hidden. A failing control does not stop the remaining controls from being
            ' processed.
            On Error Resume Next

            ' With no commandbar there is nothing to show or hide, so the settings are not read.
            If cbMain Is Nothing Then
                Exit Sub
            End If

            With g_oAppSettings_HKCU
                bShowChangeNT = .GetSetting("Settings\Toolbars", "ShowChangeNT", False)
                bShowBulkCR = .GetSetting("Settings\Toolbars", "ShowBulkCR", False)
            End With

            For Each oCbcMain In cbMain.Controls
                ' Controls are matched by command name, so a caption or accelerator change does
                ' not break the match. Controls whose name matches neither case keep their current
                ' visibility.
                Select Case CmbUtils.GetCommandNameFromControl(oDTE, oAddin, oCbcMain)
                    Case "ChangeNameAndTextProperties" : oCbcMain.Visible = bShowChangeNT
                    Case "BulkControlsRenamer" : oCbcMain.Visible = bShowBulkCR
                End Select
            Next oCbcMain
        End Sub
    End Class
End Namespace
