' Adds three window-closing commands to the host's command list, menu and toolbar, and runs them
' when HandleCommand receives one of their names. Each closing routine first hides the suggestion
' popup. It then pauses Solution Explorer selection syncing, the timers and the designer
' explorer's event triggers, closes the matching document windows with a save prompt, and restores
' all three in a Finally block. The pauses are shared global state, so every exit from a closing
' loop, including an error, passes through that restore step. A COMException carrying the abort
' code stops a loop early, leaving the remaining windows open.
Option Strict Off
Option Explicit On
Imports EnvDTE
Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SolvaRen

Namespace AppCommandbars

    Friend Class CbrCloseWindows

        ''' <summary>
        ''' The standard COM abort HRESULT. A COMException with this ErrorCode from a window's Close
        ''' ends the closing loop, while any other COM error only skips that one window.
        ''' </summary>
        Private Const ERROR_OPERATION_ABORTED As Long = &H80004004

#Region "    UI setup procedures     "

        'UPGRADE_NOTE: Object ParentCommandbar may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
            ' Each button's command name must match a name registered in UISetup_AddCommands and a
            ' Case in HandleCommand, or HandleCommand returns False for it.
            With New CmbUtils
                .AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CloseAllCodeWindows", "Close All &Code Windows", "Closes all open code windows", EResImage.eciCloseCodeWindows, "", False, MsoButtonStyle.msoButtonIconAndCaption)
                .AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CloseAllDesignerWindows", "Close All &Designer Windows", "Closes all open designer windows", EResImage.eciCloseDesignerWindows, "", False, MsoButtonStyle.msoButtonIconAndCaption)
                .AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CloseAllDocumentWindowsExceptActive", "Close All Document &Windows Except the Active One", "Closes all open document windows, except the active one", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption)
            End With
        End Sub

        ''' <summary>
        ''' Registers the three named commands with the host through CmbUtils. The same name strings
        ''' are repeated by hand in the menu, toolbar and HandleCommand code, so a rename must be
        ''' made in every place.
        ''' </summary>
        Public Sub UISetup_AddCommands()
            ' 3- add the command to VS
            With New CmbUtils
                .AddCommand(g_dteMain, g_addinMain, "CloseAllCodeWindows", "Close All &Code Windows", "Closes all open code windows", EResImage.eciCloseCodeWindows)
                .AddCommand(g_dteMain, g_addinMain, "CloseAllDesignerWindows", "Close All &Designer Windows", "Closes all open designer windows", EResImage.eciCloseDesignerWindows)
                .AddCommand(g_dteMain, g_addinMain, "CloseAllDocumentWindowsExceptActive", "Close All Document &Windows Except the Active One", "Closes all open document windows, except the active one", EResImage.eciNone)
            End With
        End Sub

        'UPGRADE_NOTE: Object ParentCommandbar may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)
            ' Only the code and designer commands get toolbar buttons, shown as icons only, so the
            ' command that keeps the active window is reachable from the menu alone. The second
            ' call leaves one optional argument at its default.
            With New CmbUtils
                .AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CloseAllCodeWindows", "Close All &Code Windows", "Closes all open code windows", EResImage.eciCloseCodeWindows, "A_8", True, MsoButtonStyle.msoButtonIcon)
                .AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CloseAllDesignerWindows", "Close All &Designer Windows", "Closes all open designer windows", EResImage.eciCloseDesignerWindows, "A_9", , MsoButtonStyle.msoButtonIcon)
            End With
        End Sub

#End Region

        Public Sub SetToolbarButtonsVisibility()
            With g_oAppSettings_HKCU
            End With
        End Sub

        ' ----------------------------------------------------------------
        ' Procedure: HandleCommand
        ' Purpose:  Executes the toolbar commands, based on the command object's user identifier value
        ' Input:    The command object's name
        ' Output:   True if the command was handled
        ' ----------------------------------------------------------------
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            ' Defaults to True so a matched Case needs no assignment; only an unknown name sets
            ' False, telling the caller that the command is not handled here.
            HandleCommand = True

            Select Case CmdName
                Case "CloseAllCodeWindows"
                    CloseCodeWindows()
                Case "CloseAllDesignerWindows"
                    CloseDesignerWindows()
                Case "CloseAllDocumentWindowsExceptActive"
                    CloseEditorWindowsExceptActiveOne()
                Case Else
                    HandleCommand = False
            End Select
        End Function

        ''' <summary>
        ''' Closes every document window whose object's type name is exactly TextWindow, prompting
        ''' to save. The first window of the collection is skipped inside the loop and handled on
        ''' its own afterwards.
        ''' </summary>
        Private Sub CloseCodeWindows()
            Try

                ' Hiding the popup is best-effort. Any error, including g_oTextSuggest being
                ' Nothing, is swallowed so that the windows are still closed.
                If g_oTextSuggest.Visible = True Then
                    g_oTextSuggest.Hide()
                End If

            Catch

            End Try

            Try
                Try

                    ' Syncing stays off while windows close; the Finally block turns it back on
                    ' and forces a sync.
                    If Not g_oSolExp Is Nothing Then g_oSolExp.SyncSelection = False

                    Dim iTotal As Integer
                    Dim sType As String = ""
                    iTotal = 0
                    Dim vsWindow As EnvDTE.Window
                    Dim bActiveWindowCheck As Boolean
                    bActiveWindowCheck = False
                    Dim vsActiveWindow As EnvDTE.Window
                    vsActiveWindow = Nothing
                    ' The first entry of the Windows collection is taken as the active window. If
                    ' the lookup fails the variable stays Nothing, so the loop skips no window and
                    ' the later single-window step fails silently in its own Try.
                    Try
                        vsActiveWindow = g_dteMain.Windows.Item(1)
                    Catch
                    End Try

                    ' Timers and designer-explorer events are paused before any window closes, and
                    ' the Finally block resumes them with the same argument pattern.
                    Timers_FullStop(False, True, False)
                    If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.StopEventTriggers = True

                    iTotal = g_dteMain.Windows.Count
                    ' Each window gets its own Try, so a failure on one window does not stop the
                    ' others; only the abort code sets the flag that breaks out.
                    For Each vsWindow In g_dteMain.Windows
                        Try
                            If vsWindow IsNot vsActiveWindow Then 'Otherwise the designer windows would remain opened and could trigger more events
                                If vsWindow.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then
                                    ' TypeName gives the runtime type name of the window's object,
                                    ' and only the exact string TextWindow selects the window. Any
                                    ' other name leaves it open.
                                    sType = TypeName(vsWindow.Object)
                                    If sType.Equals("TextWindow") Then
                                        vsWindow.Close(EnvDTE.vsSaveChanges.vsSaveChangesPrompt)
                                    End If
                                End If
                            End If
                        Catch exCom As System.Runtime.InteropServices.COMException
                            If exCom.ErrorCode = ERROR_OPERATION_ABORTED Then
                                bActiveWindowCheck = True
                            End If
                        End Try
                        If bActiveWindowCheck Then
                            Exit For
                        End If
                    Next

                    Try
                        ' The remembered window is closed last, and only if no close was aborted.
                        ' If it is Nothing, reading its Type throws and the empty Catch skips it.
                        If Not bActiveWindowCheck AndAlso vsActiveWindow.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then
                            sType = TypeName(vsActiveWindow.Object)
                            If sType.Equals("TextWindow") Then
                                vsActiveWindow.Close(EnvDTE.vsSaveChanges.vsSaveChangesPrompt)
                            End If
                        End If
                    Catch

                    End Try
                Catch ex As Exception
                    ' Unexpected errors are reported here rather than rethrown, and the Finally
                    ' block still restores the paused state.
                    ExceptionMessage("Exception while closing the code windows.", ex)
                Finally
                    ' Runs on every exit from the inner Try, so syncing, timers and designer
                    ' events resume even after an error or an aborted close. The designer tree is
                    ' then refreshed with an empty argument.
                    If Not g_oSolExp Is Nothing Then
                        g_oSolExp.SyncSelection = True
                        g_oSolExp.ForceSyncSelection()
                    End If
                    Timers_StartIfNecessary(False, True, False)
                    If Not g_oDesignerExplorer Is Nothing Then
                        g_oDesignerExplorer.StopEventTriggers = False
                        g_oDesignerExplorer.RefreshTree("")
                    End If
                End Try

            Catch ex As SyvoRixException
                ' The application's own exception type is passed up unchanged. Any other exception
                ' is reported and swallowed, so the command returns normally.
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART.Connector.AppCommandbars.CbrCloseWindows.CloseCodeWindows", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Closes every document window of any type, prompting to save each, and keeps only the
        ''' first window of the active document.
        ''' </summary>
        Private Sub CloseEditorWindowsExceptActiveOne()
            Try

                If g_oTextSuggest.Visible = True Then
                    g_oTextSuggest.Hide()
                End If

            Catch

            End Try

            Try
                Dim sType As String = ""
                Dim vsWindow As EnvDTE.Window
                Dim vsActiveWindow As EnvDTE.Window
                Try
                    ' With no active document this lookup throws, and the routine returns before
                    ' anything is paused, so no restore is needed.
                    vsActiveWindow = g_dteMain.ActiveDocument.Windows.Item(1)
                Catch
                    Exit Sub
                End Try

                Try

                    ' Same pause order as the other closing routines, undone in the Finally block
                    ' below.
                    If Not g_oSolExp Is Nothing Then g_oSolExp.SyncSelection = False
                    Timers_FullStop(False, True, False)
                    If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.StopEventTriggers = True
                    Dim bActiveWindowCheck As Boolean
                    Dim iTotal As Integer = 0
                    bActiveWindowCheck = False

                    iTotal = g_dteMain.Windows.Count
                    For Each vsWindow In g_dteMain.Windows
                        Try
                            ' There is no type-name filter here, and the kept window is never
                            ' closed, so no step follows the loop.
                            If vsWindow.Type = EnvDTE.vsWindowType.vsWindowTypeDocument AndAlso vsWindow IsNot vsActiveWindow Then
                                vsWindow.Close(EnvDTE.vsSaveChanges.vsSaveChangesPrompt)
                            End If
                        Catch exCom As System.Runtime.InteropServices.COMException
                            ' The abort code ends the loop at once and leaves the remaining
                            ' windows open; any other COM error just moves on to the next window.
                            If exCom.ErrorCode = ERROR_OPERATION_ABORTED Then
                                bActiveWindowCheck = True
                            End If
                        End Try
                        If bActiveWindowCheck Then
                            Exit For
                        End If
                    Next

                Catch ex As Exception
                    ExceptionMessage("Exception while closing the document windows.", ex)
                Finally
                    ' Restores syncing, timers and designer events whether the loop finished,
                    ' stopped early or threw.
                    If Not g_oSolExp Is Nothing Then
                        g_oSolExp.SyncSelection = True
                        g_oSolExp.ForceSyncSelection()
                    End If
                    Timers_StartIfNecessary(False, True, False)
                    If Not g_oDesignerExplorer Is Nothing Then
                        g_oDesignerExplorer.StopEventTriggers = False
                        g_oDesignerExplorer.RefreshTree("")
                    End If
                End Try

            Catch ex As SyvoRixException
                ' Own exceptions go to the caller; others are reported and swallowed.
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART.Connector.AppCommandbars.CbrCloseWindows.CloseEditorWindowsExceptActiveOne", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Closes document windows whose object type name contains Designer or HTMLWindow, or reads
        ''' Nothing. It follows the same pause, loop, last-window and restore steps as
        ''' CloseCodeWindows.
        ''' </summary>
        Private Sub CloseDesignerWindows()
            Try

                If g_oTextSuggest.Visible = True Then
                    g_oTextSuggest.Hide()
                End If

            Catch

            End Try

            Try
                Try

                    If Not g_oSolExp Is Nothing Then g_oSolExp.SyncSelection = False
                    Dim iTotal As Integer
                    Dim sType As String = ""
                    iTotal = 0
                    Dim vsWindow As EnvDTE.Window
                    Dim bActiveWindowCheck As Boolean
                    bActiveWindowCheck = False
                    Dim vsActiveWindow As EnvDTE.Window
                    vsActiveWindow = Nothing
                    ' As in CloseCodeWindows, the first collection entry is treated as the active
                    ' window and left for after the loop.
                    Try
                        vsActiveWindow = g_dteMain.Windows.Item(1)
                    Catch
                    End Try
                    Timers_FullStop(False, True, False)
                    If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.StopEventTriggers = True

                    iTotal = g_dteMain.Windows.Count
                    For Each vsWindow In g_dteMain.Windows
                        Try
                            If vsWindow IsNot vsActiveWindow Then 'Otherwise the designer windows would remain opened and could trigger more events
                                If vsWindow.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then
                                    sType = TypeName(vsWindow.Object)
                                    ' InStr with CompareMethod.Binary is a case-sensitive
                                    ' substring test. TypeName of a Nothing object returns the
                                    ' string Nothing, so windows without an automation object are
                                    ' closed too. A name containing Designer matches, while
                                    ' TextWindow matches none of the three.
                                    If (InStr(sType, "Designer", CompareMethod.Binary) > 0) OrElse _
                                        (InStr(sType, "HTMLWindow", CompareMethod.Binary) > 0) OrElse _
                                        (InStr(sType, "Nothing", CompareMethod.Binary) > 0) Then
                                        vsWindow.Close(EnvDTE.vsSaveChanges.vsSaveChangesPrompt)
                                    End If
                                End If
                            End If
                        Catch exCom As System.Runtime.InteropServices.COMException
                            If exCom.ErrorCode = ERROR_OPERATION_ABORTED Then
                                bActiveWindowCheck = True
                            End If
                        End Try
                        If bActiveWindowCheck Then
                            Exit For
                        End If
                    Next

                    Try
                        ' Uses the same three-way test on the remembered window, only if the loop
                        ' was not aborted. If that window is Nothing, the empty Catch skips this
                        ' step.
                        If Not bActiveWindowCheck AndAlso vsActiveWindow.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then
                            sType = TypeName(vsActiveWindow.Object)
                            If (InStr(sType, "Designer", CompareMethod.Binary) > 0) OrElse _
                                (InStr(sType, "HTMLWindow", CompareMethod.Binary) > 0) OrElse _
                                (InStr(sType, "Nothing", CompareMethod.Binary) > 0) Then
                                vsActiveWindow.Close(EnvDTE.vsSaveChanges.vsSaveChangesPrompt)
                            End If
                        End If
                    Catch
                    End Try
                Catch ex As Exception
                    ExceptionMessage("Exception while closing the designer windows.", ex)
                Finally
                    If Not g_oSolExp Is Nothing Then
                        g_oSolExp.SyncSelection = True
                        g_oSolExp.ForceSyncSelection()
                    End If
                    Timers_StartIfNecessary(False, True, False)
                    If Not g_oDesignerExplorer Is Nothing Then
                        g_oDesignerExplorer.StopEventTriggers = False
                        g_oDesignerExplorer.RefreshTree("")
                    End If
                End Try

            Catch ex As SyvoRixException
                ' Own exceptions go to the caller; others are reported and swallowed.
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART.Connector.AppCommandbars.CbrCloseWindows.CloseDesignerWindows", ex)
            End Try
        End Sub

    End Class

End Namespace
