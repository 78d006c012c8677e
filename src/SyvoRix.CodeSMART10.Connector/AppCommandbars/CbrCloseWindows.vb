' Adds two commands, one closing all code windows and one closing all designer windows, to a menu
' and a toolbar, registers them with the IDE, and runs them by name through HandleCommand. Both
' close routines follow one pattern. Each remembers the first window of the active document,
' pauses the timers and the designer-explorer events, closes every other matching document window
' with a save prompt, and then closes the remembered window last. A COMException carrying E_ABORT
' stops the sequence. In each routine a Finally block restarts the timers, turns the designer
' explorer's events back on and refreshes its tree, whether or not an error occurred.
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility

Namespace AppCommandbars

    Friend Class CbrCloseWindows

        ''' <summary>
        ''' This is the COM HRESULT E_ABORT. Without a type suffix the literal &amp;H80004004 is an
        ''' Integer, so the constant holds -2147467260, the same signed value that
        ''' COMException.ErrorCode reports. With an L suffix it would become 2147500036, and the
        ''' comparisons below would never match.
        ''' </summary>
        Private Const ERROR_OPERATION_ABORTED As Long = &H80004004

#Region "Methods called durign UI setup (see UIHandler)"

        ' Adds the commandbar.
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

            ' Menu buttons show both icon and caption; UISetup_AddToToolbar adds the same two
            ' names as icon-only buttons. The names must match the Cases in HandleCommand.
            CommandbarGlobals.AddButton _
            (g_dteMain, _
             g_addinMain, _
             ParentCommandbar, _
             "CloseAllCodeWindows", _
             "Close All &Code Windows", _
             "Closes all open code windows", _
             EResImage.eciCloseCodeWindows, _
             False, _
             Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton _
            (g_dteMain, _
             g_addinMain, _
             ParentCommandbar, _
             "CloseAllDesignerWindows", _
             "Close All &Designer Windows", _
             "Closes all open designer windows", _
             EResImage.eciCloseDesignerWindows, _
             False, _
             Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

        End Sub

        ' Creates/sets commands and keyboard shortcuts.
        Public Sub UISetup_AddCommands()

            CommandbarGlobals.AddCommand _
            (g_dteMain, _
             g_addinMain, _
             "CloseAllCodeWindows", _
             "Close All &Code Windows", _
             "Closes all open code windows", _
             EResImage.eciCloseCodeWindows, _
             "")

            CommandbarGlobals.AddCommand _
            (g_dteMain, _
             g_addinMain, _
             "CloseAllDesignerWindows", _
             "Close All &Designer Windows", _
             "Closes all open designer windows", _
             EResImage.eciCloseDesignerWindows, _
             "")

        End Sub

        ''' <summary>
        ''' Toolbar version of UISetup_AddToMenu: the names, captions and images are the same, but
        ''' msoButtonIcon displays only the image.
        ''' </summary>
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

            CommandbarGlobals.AddButton _
            (g_dteMain, _
             g_addinMain, _
             ParentCommandbar, _
             "CloseAllCodeWindows", _
             "Close All &Code Windows", _
             "Closes all open code windows", _
             EResImage.eciCloseCodeWindows, _
             True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIcon)

            CommandbarGlobals.AddButton _
            (g_dteMain, _
             g_addinMain, _
             ParentCommandbar, _
             "CloseAllDesignerWindows", _
             "Close All &Designer Windows", _
             "Closes all open designer windows", _
             EResImage.eciCloseDesignerWindows, _
             False, _
             Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIcon)

        End Sub

#End Region

#Region "PerformMenuCommand"

        ' Called by uiCommandHandler; this function only exists to make uiCommandHandler more
        ' compact and should therefore not be used from other places.
        ' [in] CmdName: The command's internal name (eCmdNameMain).  
        ' [retval] True if the command will be handled by the Perform functions below; false if not.
        Public Function HandleCommand(ByVal CmdName As String) As Boolean

            Dim sCmdName As String

            ' Uses the same gate as CbrBookmarks.HandleCommand: a LastApiError of 0 calls
            ' ShowWarning and returns False without running either close routine.
            If g_oAppSettings_HKLM.LastApiError = 0 Then

                sCmdName = ""
                Call New DraraRen.CSuppGlobalClass().ShowWarning(sCmdName)
                HandleCommand = False

            Else

                ' Set the default return value to true.
                HandleCommand = True

                sCmdName = CmdName

                ' Handle the command.
                Select Case sCmdName

                    Case "CloseAllCodeWindows" : CloseCodeWindows()

                    Case "CloseAllDesignerWindows" : CloseDesignerWindows()

                    Case Else : HandleCommand = False

                End Select

            End If

        End Function

        ' Used to close ALL code windows
        Private Sub CloseCodeWindows()

            Dim oWin As EnvDTE.Window
            Dim iCount As Integer
            Dim bDone As Boolean
            ' Stays Nothing when there is no active document. The loop then considers every
            ' window, and the final close step throws on .Type, which its own Try catches.
            Dim oMainDocWin As EnvDTE.Window = Nothing

            Try

                bDone = False

                Try
                    ' Get "parent" window of current window.
                    oMainDocWin = g_dteMain.ActiveDocument.Windows.Item(1)
                Catch ex As Exception
                    ' Do nothing.
                End Try

                ' Stop the timers.
                Timers_FullStop(False, True, False)
                ' No events.
                If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.StopEventTriggers = True

                iCount = g_dteMain.Windows.Count

                ' Windows are closed with vsSaveChangesPrompt, so each modified file asks the
                ' user. The loop walks the IDE's whole window collection, not just the documents.
                For Each oWin In g_dteMain.Windows

                    Try

                        If Not oWin Is oMainDocWin Then

                            ' Starts empty, so a window without a project item or code model,
                            ' where the lookup throws and is ignored, fails the Length > 0 test
                            ' and stays open.
                            Dim sLanguage As String = String.Empty

                            Try
                                sLanguage = oWin.ProjectItem.FileCodeModel.Language
                            Catch
                                ' Do nothing.
                            End Try

                            ' A window is closed only when all three conditions hold: it is a
                            ' document window, its file reports a code model language, and its
                            ' automation object's type name is exactly "TextWindow". Document
                            ' windows of other kinds are skipped.
                            If oWin.Type = EnvDTE.vsWindowType.vsWindowTypeDocument AndAlso _
                               sLanguage.Length > 0 AndAlso _
                               TypeName(oWin.Object).Equals("TextWindow") Then
                                oWin.Close(EnvDTE.vsSaveChanges.vsSaveChangesPrompt)
                            End If

                        End If

                    Catch ex As System.Runtime.InteropServices.COMException

                        ' Only E_ABORT stops the loop; any other error on a single window is
                        ' ignored, and the loop moves on to the next one.
                        If ex.ErrorCode = ERROR_OPERATION_ABORTED Then
                            ' Then the user more than likely pressed cancel.
                            bDone = True
                        End If

                    Catch ex As Exception
                        ' Do nothing.
                    End Try

                    ' Checked after the Try, so the loop ends at the window where E_ABORT occurred
                    ' and leaves the rest, including the remembered window, open.
                    If bDone Then Exit For

                Next

                ' Close the "parent" code window.
                Try
                    ' A cancel in the loop leaves it open too. Unlike the loop, it does not check for
                    ' a code model language.
                    If Not bDone AndAlso oMainDocWin.Type = EnvDTE.vsWindowType.vsWindowTypeDocument AndAlso _
                       TypeName(oMainDocWin.Object).Equals("TextWindow") Then
                        Try
                            oMainDocWin.Close(EnvDTE.vsSaveChanges.vsSaveChangesPrompt)
                        Catch ex As Exception
                            'Do nothing.
                        End Try
                    End If
                Catch ex As Exception
                    'Do nothing.
                End Try

            Catch ex As Exception

                Globals.Utils.ExceptionMessage("Exception while closing the code windows.", ex)

            Finally

                ' Runs even after a cancel or an error and passes the same flags as
                ' Timers_FullStop, so the timers stopped above get the matching restart call.
                Timers_StartIfNecessary(False, True, False)
                ' Reset.
                If Not g_oDesignerExplorer Is Nothing Then
                    g_oDesignerExplorer.StopEventTriggers = False
                    ' The tree is refreshed once, after all closes, because event triggers were
                    ' off while the windows were closing.
                    g_oDesignerExplorer.RefreshTree("")
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Same structure as CloseCodeWindows, but it chooses windows by their automation object's
        ''' type name instead of by code model language.
        ''' </summary>
        Private Sub CloseDesignerWindows()

            Try

                Dim oWin As EnvDTE.Window
                Dim iCount As Integer
                Dim bDone As Boolean
                Dim oMainWin As EnvDTE.Window

                ' Get the current active window. Will be active after the closing of all the other
                ' windows.
                oMainWin = Nothing

                Try
                    oMainWin = g_dteMain.ActiveDocument.Windows.Item(1)
                Catch ex As Exception
                    ' Do nothing.
                End Try

                Try

                    Dim sWinType As String = ""

                    bDone = False

                    Timers_FullStop(False, True, False)
                    'no events
                    If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.StopEventTriggers = True

                    iCount = g_dteMain.Windows.Count

                    For Each oWin In g_dteMain.Windows

                        Try

                            ' The remembered window is skipped here and handled after the loop, so
                            ' all the other matches close first.
                            If oWin Is oMainWin Then Continue For

                            If oWin.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then

                                ' TypeName returns "Nothing" when oWin.Object is Nothing, so the
                                ' third test below also closes document windows that have no
                                ' automation object.
                                sWinType = TypeName(oWin.Object)

                                ' These are substring matches: a type name containing "Designer"
                                ' or "HTMLWindow" qualifies, but "TextWindow" contains none of the
                                ' three strings, so code windows stay open.
                                If InStr(sWinType, "Designer") > 0 OrElse _
                                   InStr(sWinType, "HTMLWindow") > 0 OrElse _
                                   InStr(sWinType, "Nothing") > 0 Then
                                    oWin.Close(EnvDTE.vsSaveChanges.vsSaveChangesPrompt)
                                End If

                            End If

                        Catch ex As System.Runtime.InteropServices.COMException

                            ' Only COMException is caught per window. Any other exception leaves
                            ' the loop and is reported by the Catch below as a failure while
                            ' closing designer windows; the Finally still restores the timers and
                            ' events.
                            If ex.ErrorCode = ERROR_OPERATION_ABORTED Then
                                ' Then the user more than likely pressed cancel.
                                bDone = True
                            End If

                        End Try

                        If bDone Then Exit For

                    Next

                    Try
                        ' If oMainWin is Nothing, the .Type access throws and the empty Catch
                        ' below ignores it, so no remembered window is closed.
                        If Not bDone AndAlso oMainWin.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then
                            sWinType = TypeName(oMainWin.Object)
                            If InStr(sWinType, "Designer") > 0 OrElse _
                               InStr(sWinType, "HTMLWindow") > 0 OrElse _
                               InStr(sWinType, "Nothing") > 0 Then
                                oMainWin.Close(EnvDTE.vsSaveChanges.vsSaveChangesPrompt)
                            End If
                        End If
                    Catch
                        ' Do nothing here.
                    End Try

                Catch ex As Exception

                    Globals.Utils.ExceptionMessage("Exception while closing the designer windows.", ex)

                Finally

                    ' Mirrors CloseCodeWindows: restarts the timers, re-enables events and
                    ' refreshes the tree even when the loop was cancelled or failed.
                    Timers_StartIfNecessary(False, True, False)
                    'reset
                    If Not g_oDesignerExplorer Is Nothing Then
                        g_oDesignerExplorer.StopEventTriggers = False
                        g_oDesignerExplorer.RefreshTree("")
                    End If

                End Try

            Catch ex As SyvoRixException
                ' SyvoRixException goes up to the caller unchanged; anything else is reported
                ' here.
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCloseWindows.CloseDesignerWindows", ex)
            End Try

        End Sub

#End Region

    End Class

End Namespace
