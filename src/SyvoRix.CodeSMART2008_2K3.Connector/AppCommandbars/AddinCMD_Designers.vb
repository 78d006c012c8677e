' Builds the menu, context-menu, toolbar and command entries for the designer tools and the
' iterative-code tools, and routes command names back to the handlers that run them. Each class's
' HandleCommand maps a command name to a private handler and returns False for names it does not
' own, so the names given to CmbUtils.AddCommand and AddButton must match its Case labels. Every
' handler first tries to hide g_oTextSuggest, then checks its busy flag where it has one, and,
' except for the Designer Assistant, verifies an open project before creating a tool object around
' the shared global DTE, add-in and settings objects, running it and releasing it.
' SyvoRixException is rethrown to the caller, while any other exception is reported through
' Globals.Utils.ExceptionMessage. The tab-order, hotkey and bulk-renamer handlers count their
' calls and pass a growing count to their tools, while the iterative-code handlers stop the timers
' around the edit and restart them afterwards.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Core
Imports Extensibility
Imports EnvDTE

Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.SpChecker
Imports SyvoRix.CodeSMART2008_2K3.CodeBuilders
Imports SyvoRix.CodeSMART2008_2K3.SolExplorer
Imports SyvoRix.CodeSMART2008_2K3.Standards
Imports SyvoRix.CodeSMART2008_2K3.Options
Imports SyvoRix.CodeSMART2008_2K3.Various
Imports SyvoRix.CodeSMART2008_2K3.XmlComments
Imports SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders
Imports SyvoRix.CodeSMART2008_2K3.ExtFind
Imports SyvoRix.CodeSMART2008_2K3.ErrorHandling
Imports SyvoRix.CodeSMART2008_2K3.FindRefs
Imports SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
Imports SyvoRix.CodeSMART2008_2K3.XMLAnalyzer
Imports SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer

Namespace AppCommandbars

    ''' <summary>
    ''' Owns the five designer commands: TabOrderDesigner, HotKeyDesigner, BulkControlsRenamer,
    ''' ChangeNameAndTextProperties and DesignerAssistant. Its fields hold per-command state for the
    ''' life of the instance, so call counts, escalation counts and busy flags carry over from one
    ''' invocation of a command to the next.
    ''' </summary>
    Friend Class CbrDesignerTools

#Region " CDesignerTools"

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Adds the DesignerTools menu to the Designer's context menu
        ''' </summary>
        '''-----------------------------------------------------------------------------
        Friend Sub UISetup_AddToDesignerMenu( _
                    ByVal ParentCommandbar As CommandBar)

            Dim oButton As CommandBarButton

            ' Uses the same command name as the main-menu entry, so a click on this context-menu
            ' item is dispatched by HandleCommand to ChangeNameAndText. Apart from the access key
            ' in the caption (&h rather than &C), only the CodeSMART_ argument differs from the
            ' main-menu call.
            oButton = CmbUtils.AddButton(g_dteMain, g_addinMain, _
                                ParentCommandbar, "ChangeNameAndTextProperties", _
                                "C&hange Name and Text Properties...", _
                                "Prompts for Name and Text properties of the selected control", _
                                EResImage.eciChangeNameAndText, _
                                "CodeSMART_", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        End Sub

#End Region

#Region " CDesignerTools + CBR_DesignerTools"

        ''' <summary>
        ''' Counts handed to the tool constructors. Each starts at 0 and, once the matching call
        ''' count passes 5, grows by 10 per call until it reaches 30; TabOrderDesigner has a worked
        ''' trace.
        ''' </summary>
        Private m_nTabOrderFullStopCount As Integer
        ''' <summary>
        ''' Used only by BulkControlsRenamer, which has no busy flag, so this count can rise on
        ''' every click.
        ''' </summary>
        Private m_nBulkCRFullStopCount As Integer
        ''' <summary>
        ''' Kept apart from the tab-order count so that the two designer tools escalate
        ''' independently.
        ''' </summary>
        Private m_nHotKeyFullStopCount As Integer
        '''<summary>
        ''' Separate semaphores are required for multithreaded processes.
        ''' Otherwise, check for: 0 and set it to 1. Does not work between
        ''' thread hops
        '''</summary>
        Private m_bTabOrderDesignerIsActive As Boolean
        ''' <summary>
        ''' Busy flag for ChangeNameAndText, set on entry and cleared in its Finally, so a second
        ''' click while the control spy is running returns at once.
        ''' </summary>
        Private m_bChangeNTIsActive As Boolean
        Private m_bHotKeyDesignerIsActive As Boolean

        ''' <summary>
        ''' Invocation counters that are never reset; they only decide when the matching
        ''' FullStopCount starts to rise. For tab order and hotkey they count only calls that get
        ''' past the busy flag.
        ''' </summary>
        Private m_nTabOrderCallCount As Integer
        Private m_nBulkCRCallCount As Integer
        Private m_nHotKeyCallCount As Integer

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Adds the DesignerTools menu to the main menu
        ''' </summary>
        '''-----------------------------------------------------------------------------
        Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

            Dim oButton As CommandBarButton

            ' Adds all five designer commands to the main menu. The bulk renamer and the Name and
            ' Text entries are created but then hidden, and ShowHideObsoleteCommands can show them
            ' again from the user's settings.
            oButton = CmbUtils.AddButton(g_dteMain, g_addinMain, _
                                ParentCommandbar, "TabOrderDesigner", _
                                "&Tab Order Designer...", _
                                "Opens the 'Tab Order Designer' window", _
                                EResImage.eciTabOrderDesigner, _
                                "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

            oButton = CmbUtils.AddButton(g_dteMain, g_addinMain, _
                                ParentCommandbar, "HotKeyDesigner", _
                                "&HotKey Designer...", _
                                "Opens the 'HotKey Designer' window", _
                                EResImage.eciHotKeyDesigner, _
                                "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

            oButton = CmbUtils.AddButton(g_dteMain, g_addinMain, _
                                ParentCommandbar, "BulkControlsRenamer", _
                                "&Bulk Controls Renamer...", _
                                "Opens the Bulk Controls Renamer dialog box", _
                                EResImage.eciNone, _
                                "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            ' The Nothing check guards against AddButton returning no button. Hiding leaves the
            ' command registered and reachable through HandleCommand while it is absent from the
            ' menu.
            If Not oButton Is Nothing Then
                oButton.Visible = False
            End If

            oButton = CmbUtils.AddButton(g_dteMain, g_addinMain, _
                                ParentCommandbar, "ChangeNameAndTextProperties", _
                                "&Change Name and Text Properties...", _
                                "Prompts for Name and Text properties of the selected control", _
                                EResImage.eciChangeNameAndText, _
                                "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            If Not oButton Is Nothing Then
                oButton.Visible = False
            End If

            oButton = CmbUtils.AddButton(g_dteMain, g_addinMain, _
                                ParentCommandbar, "DesignerAssistant", _
                                "Designer &Assistant...", _
                                "Configure the CodeSMART Designer Assistant", _
                                EResImage.eciDesignerAssistant, _
                                "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

        End Sub

        Sub UISetup_AddCommands()

            ' Registers the same five command names that HandleCommand recognizes, with captions
            ' and tooltips matching the menu buttons, so the commands exist independently of where
            ' they are placed in menus or toolbars.
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "TabOrderDesigner", "&Tab Order Designer...", _
                                "Opens the 'Tab Order Designer' window", _
                                EResImage.eciTabOrderDesigner, "")
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "HotKeyDesigner", "&HotKey Designer...", _
                                "Opens the 'HotKey Designer' window", EResImage.eciHotKeyDesigner, "")
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "BulkControlsRenamer", "&Bulk Controls Renamer...", _
                                "Opens the Bulk Controls Renamer dialog box", EResImage.eciNone, "")
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "ChangeNameAndTextProperties", "&Change Name and Text Properties...", _
                                            "Prompts for Name and Text properties of the selected control", EResImage.eciChangeNameAndText, "")
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "DesignerAssistant", "Designer &Assistant...", _
                                "Configure the CodeSMART Designer Assistant", EResImage.eciDesignerAssistant, "")

        End Sub

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Adds only the most visible ones (buttons) to the toolbar. All commands
        ''' associated with hiding are performed at runtime, and will not be carried
        ''' over to be used with other solutions.
        ''' </summary>
        '''-----------------------------------------------------------------------------
        Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

            Dim oButton As CommandBarButton

            ' Toolbar buttons are icon-only and cover three of the five commands; the bulk renamer
            ' and the Designer Assistant are not placed on the toolbar.
            oButton = CmbUtils.AddButton(g_dteMain, g_addinMain, _
                                ParentCommandbar, "TabOrderDesigner", _
                                "&Tab Order Designer...", _
                                "Opens the 'Tab Order Designer' window", _
                                EResImage.eciTabOrderDesigner, _
                                "E_1", True, MsoButtonStyle.msoButtonIcon, "", 0, False)

            oButton = CmbUtils.AddButton(g_dteMain, g_addinMain, _
                                ParentCommandbar, "HotKeyDesigner", _
                                "&HotKey Designer...", _
                                "Opens the 'HotKey Designer' window", _
                                EResImage.eciHotKeyDesigner, _
                                "E_2", False, MsoButtonStyle.msoButtonIcon, "", 0, False)

            oButton = CmbUtils.AddButton(g_dteMain, g_addinMain, _
                                ParentCommandbar, "ChangeNameAndTextProperties", _
                                "&Change Name and Text Properties...", _
                                "Opens the 'Change Name and Text Properties' window", _
                                EResImage.eciChangeNameAndText, _
                                "E_3", True, MsoButtonStyle.msoButtonIcon, "", 0, False)

        End Sub

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Processes a command.
        ''' </summary>
        ''' <param name="CmdName">The name of the command to process.</param>
        ''' <returns>False if the command was not handled by this object.</returns>
        '''-----------------------------------------------------------------------------
        Function HandleCommand(ByVal CmdName As String) As Boolean
            ' bDone starts True, so a matched Case needs no assignment of its own and only Case
            ' Else clears it. True means the name was recognized, not that the tool ran: a handler
            ' that returns early or reports an exception through ExceptionMessage still yields
            ' True.
            Dim bDone As Boolean = True
            Select Case CmdName
                Case "TabOrderDesigner" : TabOrderDesigner()
                Case "HotKeyDesigner" : HotKeyDesigner()
                Case "BulkControlsRenamer" : BulkControlsRenamer()
                Case "ChangeNameAndTextProperties" : ChangeNameAndText()
                Case "DesignerAssistant" : DesignerHelper_m()
                Case Else
                    bDone = False
            End Select
            Return bDone 'indicates whether the command was recognized
        End Function

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Toolbar visibility is set only once during connection, however popup 
        ''' customizations could be toggled at run time
        ''' </summary>
        '''-----------------------------------------------------------------------------
        Sub SetToolbarButtonsVisibility()

            '-- even though we removed everything (at the moment) this should stay (for future use)
            With g_oAppSettings_HKCU
            End With
        End Sub


        Private Sub TabOrderDesigner()

            ' Hiding the text-suggestion window is best effort: any exception, including a
            ' NullReferenceException when g_oTextSuggest is Nothing, is swallowed so the command
            ' still runs.
            Try
                'return focus to the window
                If g_oTextSuggest.Visible = True Then g_oTextSuggest.Hide()
            Catch
            End Try

            ' Escalation constants: once more than TIME_THRESHOLD calls have been made, each
            ' further call adds TIME_STEP_incr to the full-stop count until the count reaches
            ' TIME_STEP_max.
            Const TIME_STEP_incr As Integer = 10
            Const TIME_STEP_max As Integer = 30
            Const TIME_THRESHOLD As Integer = 5

            Dim oTabOrder As Various.SubsystemDesigner.TabOrder
            Dim bTriggersStopped As Boolean

            'problem with this procedure: if an undetected dialog box appears
            'the user is forced to dismiss the dialog box to call this procedure
            'again.  Similar to a modal window, only different.  So, now used picklock
            'addition: 4/28/2002
            If m_bTabOrderDesignerIsActive Then Exit Sub
            ' Because the busy-flag check sits outside this Try, a rejected second call returns
            ' without reaching the Finally below, so it cannot clear the flag or resume the
            ' explorer triggers that belong to the run still in progress.
            Try
                m_bTabOrderDesignerIsActive = True

                ' Trace: calls 1 to 5 leave m_nTabOrderFullStopCount at 0. Call 6 makes it 10,
                ' call 7 makes it 20 and call 8 makes it 30. From call 9 on it stays 30, because
                ' 30 is not less than TIME_STEP_max. The count is raised before the project and
                ' designer checks, so calls that return there still advance it.
                m_nTabOrderCallCount = m_nTabOrderCallCount + 1
                'accounts for time steady increase
                If m_nTabOrderCallCount > TIME_THRESHOLD Then
                    If m_nTabOrderFullStopCount < TIME_STEP_max Then
                        m_nTabOrderFullStopCount = m_nTabOrderFullStopCount + TIME_STEP_incr
                    End If
                End If

        Startup:

                ' On either early return the Finally clears the busy flag but leaves the explorer
                ' alone, because bTriggersStopped is still False at this point.
                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                If Not g_WindowHandler.IsActiveWindowADesignerWindow Then
                    Globals.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                ' The explorer's event triggers are switched off while the tab-order tool works on
                ' the active designer. They are switched back on, followed by a tree refresh, once
                ' the tool has finished, whether or not it succeeded.
                If Not (g_oDesignerExplorer Is Nothing) Then _
                    g_oDesignerExplorer.StopEventTriggers = True
                ' bTriggersStopped is set even when g_oDesignerExplorer is Nothing; the Finally
                ' checks the explorer again, so this flag only records that execution got this
                ' far.
                bTriggersStopped = True
                ' The current escalation count is passed in at construction, and the tool works on
                ' g_WindowHandler.ActiveWindow, the window that was just confirmed to be a
                ' designer.
                oTabOrder = New Various.SubsystemDesigner.TabOrder( _
                                g_dteMain, g_oAppSettings_HKCU, g_WindowHandler.ActiveWindow, _
                                m_nTabOrderFullStopCount)
                oTabOrder.SetTabOrder()
                ' ShutDown is reached only when SetTabOrder returns normally.
                oTabOrder.ShutDown()
                oTabOrder = Nothing

            Catch oAxEx As SyvoRixException
                ' SyvoRixException passes to the caller unchanged. Any other exception is shown
                ' by ExceptionMessage and goes no further, so HandleCommand still returns
                ' normally.
                Throw
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrDesignerTools.TabOrderDesigner", oEx)
            Finally

                ' Clearing the flag here covers every exit after it was set: the early returns,
                ' success, and both Catch branches, including the rethrown SyvoRixException.
                m_bTabOrderDesignerIsActive = False
                ' Triggers are restored and the tree refreshed only when this run paused them.
                ' RefreshTree receives an empty string here, whereas OnApplyChanges passes the
                ' name of the changed control.
                If bTriggersStopped AndAlso Not (g_oDesignerExplorer Is Nothing) Then
                    g_oDesignerExplorer.StopEventTriggers = False
                    g_oDesignerExplorer.RefreshTree("")
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Runs the bulk controls renamer on the active designer. Unlike the tab-order and hotkey
        ''' tools, it has no busy flag, so repeated clicks each construct a new renamer, and it does
        ''' not pause the designer explorer's triggers.
        ''' </summary>
        Private Sub BulkControlsRenamer()

            Try
                'return focus to the window
                If g_oTextSuggest.Visible = True Then g_oTextSuggest.Hide()
            Catch
            End Try

            Const TIME_STEP_incr As Integer = 10
            Const TIME_STEP_max As Integer = 30
            Const TIME_THRESHOLD As Integer = 5

            Dim oBulkControlsRenamer As Various.QuickControlsRenamer

            Try

                ' Same escalation as in TabOrderDesigner, but this counter rises on every click,
                ' because no busy flag filters the calls first.
                m_nBulkCRCallCount = m_nBulkCRCallCount + 1
                'accounts for time steady increase
                If m_nBulkCRCallCount > TIME_THRESHOLD Then
                    If m_nBulkCRFullStopCount < TIME_STEP_max Then
                        m_nBulkCRFullStopCount = m_nBulkCRFullStopCount + TIME_STEP_incr
                    End If
                End If

        Startup:

                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                If Not g_WindowHandler.IsActiveWindowADesignerWindow Then
                    Globals.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                oBulkControlsRenamer = New Various.QuickControlsRenamer( _
                                                            g_dteMain, g_addinMain, _
                                                            g_oAppSettings_HKCU, _
                                                            g_oAppSettings_HKLM, _
                                                            g_oDbServer, g_oWorkspace, _
                                                            g_WindowHandler.ActiveWindow, _
                                                            m_nBulkCRFullStopCount)
                oBulkControlsRenamer.RenameControls()
                oBulkControlsRenamer = Nothing

            Catch oAxEx As SyvoRixException
                Throw
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrDesignerTools.BulkControlsRenamer", oEx)
            End Try

        End Sub

        ''' <summary>
        ''' Opens the control spy on the control selected in the active designer. It has a busy flag
        ''' but no escalation counter, and it keeps the explorer up to date by listening to the
        ''' spy's ApplyChanges event instead of pausing the explorer's triggers.
        ''' </summary>
        Private Sub ChangeNameAndText()

            Try
                'return focus to the window
                If g_oTextSuggest.Visible = True Then g_oTextSuggest.Hide()
            Catch
            End Try

            Dim oControlSpy As Various.NewControlSpy

            'problem with this procedure: if an undetected dialog box appears
            'the user is forced to dismiss the dialog box to call this procedure
            'again.  Similar to a modal window, only different.  So, now used picklock
            'addition: 4/28/2002
            If m_bChangeNTIsActive Then Exit Sub
            Try
                m_bChangeNTIsActive = True

                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                If Not g_WindowHandler.IsActiveWindowADesignerWindow Then
                    Globals.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                oControlSpy = New Various.NewControlSpy(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler.ActiveWindow)
                ' The handler is attached before HandleSelectedControl, so changes applied while
                ' the spy is open reach OnApplyChanges, which refreshes the explorer tree for that
                ' control.
                AddHandler oControlSpy.ApplyChanges, AddressOf OnApplyChanges
                ' The inner Finally detaches the handler and shuts the spy down even when
                ' HandleSelectedControl throws. As a result the spy holds no delegate to this
                ' instance afterwards, and the outer Catch still receives the original exception.
                Try
                    oControlSpy.HandleSelectedControl(True)
                Finally
                    RemoveHandler oControlSpy.ApplyChanges, AddressOf OnApplyChanges
                    oControlSpy.Shutdown()
                End Try
                oControlSpy = Nothing

            Catch oAxEx As SyvoRixException
                Throw
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrDesignerTools.ChangeNameAndText", oEx)
            Finally
                ' Runs on every exit past the flag check, including the project and designer early
                ' returns.
                m_bChangeNTIsActive = False
            End Try

        End Sub

        ''' <summary>
        ''' Opens the Designer Assistant options form for the DesignerAssistant command. It checks
        ''' for neither a project nor a designer window and has no busy flag, so it runs whenever
        ''' the command is issued.
        ''' </summary>
        Private Sub DesignerHelper_m()

            Try
                'return focus to the window
                If g_oTextSuggest.Visible = True Then g_oTextSuggest.Hide()
            Catch
            End Try

            Dim oOptionForm As Various.ShowCoordinatesForm

            Try

                oOptionForm = New Various.ShowCoordinatesForm( _
                                       g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                ' The form is built with only the DTE, the add-in and the HKCU settings store.
                ' GetOption runs it, and the reference is dropped afterwards.
                oOptionForm.GetOption()
                oOptionForm = Nothing


            Catch oAxEx As SyvoRixException
                Throw
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrDesignerTools.DesignerHelper_m", oEx)
            End Try

        End Sub

        ''' <summary>
        ''' Handler for NewControlSpy.ApplyChanges, attached only while ChangeNameAndText runs. It
        ''' refreshes the explorer tree for the named control and does nothing when no explorer
        ''' exists.
        ''' </summary>
        Private Sub OnApplyChanges( _
                                    ByVal ControlName As String)
            If Not (g_oDesignerExplorer Is Nothing) Then g_oDesignerExplorer.RefreshTree(ControlName)
        End Sub

        ''' <summary>
        ''' Runs the hotkey tool on the active designer. It follows the same guard, escalation and
        ''' trigger-pause sequence as TabOrderDesigner, but with its own flag and counters, so heavy
        ''' use of one tool does not raise the other's count.
        ''' </summary>
        Private Sub HotKeyDesigner()

            Try
                'return focus to the window
                If g_oTextSuggest.Visible = True Then g_oTextSuggest.Hide()
            Catch
            End Try

            Const TIME_STEP_incr As Integer = 10
            Const TIME_STEP_max As Integer = 30
            Const TIME_THRESHOLD As Integer = 5

            Dim oHotKey As Various.SubsystemDesigner.HotKey
            Dim bTriggersStopped As Boolean

            'problem with this procedure: if an undetected dialog box appears
            'the user is forced to dismiss the dialog box to call this procedure
            'again.  Similar to a modal window, only different.  So, now used picklock
            'addition: 4/28/2002
            If m_bHotKeyDesignerIsActive Then Exit Sub
            Try
                m_bHotKeyDesignerIsActive = True

                ' Trace as for tab order: the hotkey count stays 0 for the first five accepted
                ' calls, then takes the values 10, 20 and 30 and remains at 30.
                m_nHotKeyCallCount = m_nHotKeyCallCount + 1
                'accounts for time steady increase
                If m_nHotKeyCallCount > TIME_THRESHOLD Then
                    If m_nHotKeyFullStopCount < TIME_STEP_max Then
                        m_nHotKeyFullStopCount = m_nHotKeyFullStopCount + TIME_STEP_incr
                    End If
                End If

        Startup:

                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                If Not g_WindowHandler.IsActiveWindowADesignerWindow Then
                    Globals.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                ' The explorer's event triggers are switched off while the hotkey tool works on
                ' the active designer. They are switched back on, followed by a tree refresh, once
                ' the tool has finished, whether or not it succeeded.
                If Not (g_oDesignerExplorer Is Nothing) Then _
                    g_oDesignerExplorer.StopEventTriggers = True
                bTriggersStopped = True

                ' Besides the window and the escalation count, the hotkey tool also receives the
                ' database server and workspace objects, which the tab-order tool does not.
                oHotKey = New Various.SubsystemDesigner.HotKey( _
                                    g_dteMain, g_oAppSettings_HKCU, _
                                    g_WindowHandler.ActiveWindow, _
                                    g_oDbServer, g_oWorkspace, _
                                    m_nHotKeyFullStopCount)
                ' ShutDown is reached only when SetHotKey returns normally; the Finally restores
                ' the triggers and refreshes the tree in either case.
                oHotKey.SetHotKey()
                oHotKey.ShutDown()
                oHotKey = Nothing

            Catch oAxEx As SyvoRixException
                Throw
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrDesignerTools.HotKeyDesigner", oEx)
            Finally

                m_bHotKeyDesignerIsActive = False
                ' As in TabOrderDesigner, only a run that got past the designer check resumes the
                ' triggers and refreshes the tree.
                If bTriggersStopped AndAlso Not (g_oDesignerExplorer Is Nothing) Then
                    g_oDesignerExplorer.StopEventTriggers = False
                    g_oDesignerExplorer.RefreshTree("")
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Shows or hides the ChangeNameAndTextProperties and BulkControlsRenamer buttons on
        ''' cbMain, based on two flags under Settings\Toolbars in the HKCU settings. Every other
        ''' control on the bar is left as it is.
        ''' </summary>
        Sub ShowHideObsoleteCommands(ByVal oDTE As DTE, ByVal oAddin As AddIn, ByVal cbMain As CommandBar)

            'unfortunately, Exit Sub is not a universal fix for error '-2147467259'
            On Error Resume Next

            ' With On Error Resume Next active, any statement that raises an error is skipped and
            ' execution continues with the next one, so one control that fails does not stop the
            ' loop over the rest.
            If cbMain Is Nothing Then Exit Sub

            Dim bShowChangeNT As Boolean
            Dim bShowBulkCR As Boolean
            Dim ccControl As CommandBarControl
            Dim sCmd As String

            With g_oAppSettings_HKCU
                ' The default of 0 converts to False through CBool, so both buttons stay hidden
                ' unless a nonzero value is stored. For example, a stored 1 gives True and shows
                ' the button.
                bShowChangeNT = CBool(.GetSetting("Settings\Toolbars", "ShowChangeNT", 0))
            End With
            With g_oAppSettings_HKCU
                bShowBulkCR = CBool(.GetSetting("Settings\Toolbars", "ShowBulkCR", 0))
            End With

            ' Each control's command name is looked up through CmbUtils. Because the Case labels
            ' are the names registered in UISetup_AddCommands, the buttons hidden in
            ' UISetup_AddToMenu are exactly the ones this loop can show again.
            For Each ccControl In cbMain.Controls

                Select Case CmbUtils.GetCommandNameFromControl(oDTE, oAddin, ccControl)
                    Case "ChangeNameAndTextProperties" : ccControl.Visible = bShowChangeNT
                    Case "BulkControlsRenamer" : ccControl.Visible = bShowBulkCR
                End Select
            Next ccControl

        End Sub

#End Region

    End Class

#Region " CBR_CustomCode"

    ''' <summary>
    ''' Owns the two iterative-code commands. Both handlers create an ErrorHandling.ErrorHandling
    ''' object, one calling InsertCustomCode and the other RemoveCustomCode, each with its own busy
    ''' flag and with the timers stopped around the edit.
    ''' </summary>
    Friend Class CbrCustomCode

        ''' <summary>
        ''' One busy flag per command, so an insert and a remove are guarded separately, and a
        ''' second click on the same command while it runs returns at once.
        ''' </summary>
        Private m_bInsertIterativeCodeIsActive As Boolean
        Private m_bRemoveIterativeCodeIsActive As Boolean

#Region " CDesignerTools"

        Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

            ' Both buttons are placed on a new popup submenu created under ParentCommandbar, not
            ' directly on the parent bar.
            Dim cbrIterativeMenu As CommandBar = _
                CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "&Iterative Code", "AXCS160", False, 0)

            CmbUtils.AddButton(g_dteMain, g_addinMain, cbrIterativeMenu, _
                                    "InsertIterativeCode", "Iterative Code &Inserter...", _
                                    "Opens the 'Insert Iterative Code' dialog box", _
                                    EResImage.eciCodeLibraryItem, _
                                    "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbrIterativeMenu, _
                                    "RemoveIterativeCode", "Iterative Code &Remover...", _
                                    "Opens the 'Remove Iterative Code' dialog box", _
                                    EResImage.eciNone, _
                                    "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

        End Sub

        Sub UISetup_AddCommands()

            ' Registers the two names that this class's HandleCommand matches; the popup buttons
            ' refer to the same names.
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertIterativeCode", "Iterative Code &Inserter...", _
                                "Opens the 'Insert Iterative Code' dialog box", EResImage.eciCodeLibraryItem, "")
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "RemoveIterativeCode", "Iterative Code &Remover...", _
                                "Opens the 'Remove Iterative Code' dialog box", EResImage.eciNone, "")

        End Sub

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Processes a command.
        ''' </summary>
        ''' <param name="CmdName">The name of the command to process.</param>
        ''' <returns>False if the command was not handled by this object.</returns>
        '''-----------------------------------------------------------------------------
        Function HandleCommand(ByVal CmdName As String) As Boolean
            ' Same dispatch rule as CbrDesignerTools.HandleCommand: True for the two
            ' iterative-code names and False for anything else, whatever the handler then does.
            Dim bDone As Boolean = True
            Select Case CmdName
                Case "InsertIterativeCode" : CustomCodeInsert()
                Case "RemoveIterativeCode" : CustomCodeRemove()
                Case Else
                    bDone = False
            End Select
            Return bDone 'indicates whether the command was recognized
        End Function

        '''-----------------------------------------------------------------------------
        ''' <summary>
        ''' Toolbar visibility is set only once during connection, however popup 
        ''' customizations could be toggled at run time
        ''' </summary>
        '''-----------------------------------------------------------------------------
        Sub SetToolbarButtonsVisibility()

        End Sub

#End Region

        ''' <summary>
        ''' Inserts iterative code through ErrorHandling.ErrorHandling. It requires an open project
        ''' and a supported project in the solution, but does not check for any particular window.
        ''' </summary>
        Private Sub CustomCodeInsert()

            Try
                'return focus to the window
                If g_oTextSuggest.Visible = True Then g_oTextSuggest.Hide()
            Catch
            End Try

            Dim oCustomCode As ErrorHandling.ErrorHandling

            ' As in TabOrderDesigner, the busy check sits outside the Try, so a rejected call
            ' never reaches the Finally and cannot restart the timers while the first call still
            ' has them stopped.
            If m_bInsertIterativeCodeIsActive Then Exit Sub
            Try

                m_bInsertIterativeCodeIsActive = True

                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub
                If Not Globals.Utils.IsSupportedProjectInSolution(g_dteMain, False) Then Exit Sub

                ' Timers are stopped before the code is edited. Finally calls
                ' Timers_StartIfNecessary with the same three arguments on every exit, including
                ' the project checks above.
                Timers_FullStop(False, True, False)
                ' Unlike the designer tools, this object receives g_WindowHandler itself rather
                ' than a single window.
                oCustomCode = New ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oCustomCode.InsertCustomCode("")
                oCustomCode = Nothing

            Catch oAxEx As SyvoRixException
                Throw
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCustomCode.CustomCodeInsert", oEx)
            Finally
                m_bInsertIterativeCodeIsActive = False
                Timers_StartIfNecessary(False, True, False)
            End Try

        End Sub

        ''' <summary>
        ''' Mirror of CustomCodeInsert that calls RemoveCustomCode, with its own busy flag, the same
        ''' two project checks and the same timer stop and restart.
        ''' </summary>
        Private Sub CustomCodeRemove()

            Try
                'return focus to the window
                If g_oTextSuggest.Visible = True Then g_oTextSuggest.Hide()
            Catch
            End Try

            Dim oCustomCode As ErrorHandling.ErrorHandling

            ' A rejected second click returns here, before the Try, leaving the running call's
            ' flag and stopped timers untouched.
            If m_bRemoveIterativeCodeIsActive Then Exit Sub
            Try

                m_bRemoveIterativeCodeIsActive = True

                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub
                If Not Globals.Utils.IsSupportedProjectInSolution(g_dteMain, False) Then Exit Sub

                ' Timers are stopped before the code is edited. Finally calls
                ' Timers_StartIfNecessary with the same three arguments on every exit, including
                ' the project checks above.
                Timers_FullStop(False, True, False)
                ' Built with the same arguments as in CustomCodeInsert; only the method called
                ' next differs.
                oCustomCode = New ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oCustomCode.RemoveCustomCode()
                oCustomCode = Nothing

            Catch oAxEx As SyvoRixException
                Throw
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCustomCode.CustomCodeRemove", oEx)
            Finally
                ' Both the flag reset and the timer restart run even when RemoveCustomCode throws,
                ' including a SyvoRixException that is passed on to the caller.
                m_bRemoveIterativeCodeIsActive = False
                Timers_StartIfNecessary(False, True, False)
            End Try

        End Sub

    End Class

#End Region

End Namespace
