' Builds a Bookmarks popup with four commands under a parent menu, registers the same four
' commands with the IDE, adds three of them to the code window and context menus, and runs them
' when HandleCommand receives their name. The command name strings tie these stages together: each
' button and command is created with a name that the Select Case in HandleCommand must match
' exactly. The insert and remove operations check the editor state, then create a new
' SynoLia.CBookmark, initialise it with the shared IDE, add-in and user settings objects, and call
' it. The find command instead uses the shared g_oBmk instance behind a re-entrancy flag.
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility

Namespace AppCommandbars

    ''' <summary>
    ''' Takes the IDE, add-in and settings objects from the globals g_dteMain, g_addinMain and
    ''' g_oAppSettings_* rather than as arguments; its only own state is the find guard.
    ''' </summary>
    Friend Class CbrBookmarks

#Region "Declarations"

        ''' <summary>
        ''' Re-entrancy guard for FindBookmarks. It is True only while a call to
        ''' g_oBmk.FindBookmarks is in progress, so a second request that arrives during that call
        ''' returns at once instead of starting another search.
        ''' </summary>
        Private mbIsInBmkFind As Boolean

#End Region

#Region "Methods called durign UI setup (see UIHandler)"

        ' Adds the commandbar.
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

            Dim oCB As CommandBar

            ' The popup is created first because the four buttons below are added to it (oCB), not
            ' to ParentCommandbar.
            oCB = CommandbarGlobals.AddPopupMenu _
                  (g_dteMain, _
                   ParentCommandbar, _
                   "Boo&kmarks", _
                   True, _
                   0)

            ' Each button name here must match a name registered in UISetup_AddCommands and a Case
            ' in HandleCommand, or clicking it reaches no handler; the caption and tooltip are
            ' repeated in both places.
            CommandbarGlobals.AddButton _
            (g_dteMain, _
             g_addinMain, _
             oCB, _
             "InsertBookmark", _
             "Insert &Bookmark", _
             "Insert a new Bookmark at the current line", _
             EResImage.eciInsertBookmark, _
             False, _
             Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton _
            (g_dteMain, _
             g_addinMain, _
             oCB, _
             "InsertCSBookmarks", _
             "&Insert Control Statement Bookmarks...", _
             "Open the 'Insert Control Statement Bookmarks' dialog box", _
             EResImage.eciNone, _
             True, _
             Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton _
            (g_dteMain, _
             g_addinMain, _
             oCB, _
             "RemoveCSBookmarks", _
             "&Remove Control Statement Bookmarks...", _
             "Open the 'Remove Control Statement Bookmarks' dialog box", _
             EResImage.eciNone, _
             False, _
             Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' FindBookmarks is added only to this popup; the code window menus below get the other
            ' three commands.
            CommandbarGlobals.AddButton _
            (g_dteMain, _
             g_addinMain, _
             oCB, _
             "FindBookmarks", _
             "&Find Bookmarks and Task List tokens...", _
             "Search for CodeSMART bookmarks and VS Task List tokens...", _
             EResImage.eciFindBookmarks, _
             True, _
             Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

        End Sub

        ' Creates/sets commands and keyboard shortcuts.
        Public Sub UISetup_AddCommands()

            ' Registers the same four names as UISetup_AddToMenu, with the same captions, tooltips
            ' and images, so a button and its command show the same text.
            CommandbarGlobals.AddCommand _
            (g_dteMain, _
             g_addinMain, _
             "InsertBookmark", _
             "Insert &Bookmark", _
             "Insert a new Bookmark at the current line", _
             EResImage.eciInsertBookmark, _
             "")

            CommandbarGlobals.AddCommand _
            (g_dteMain, _
             g_addinMain, _
             "InsertCSBookmarks", _
             "&Insert Control Statement Bookmarks...", _
             "Open the 'Insert Control Statement Bookmarks' dialog box", _
             EResImage.eciNone, _
             "")

            CommandbarGlobals.AddCommand _
            (g_dteMain, _
             g_addinMain, _
             "RemoveCSBookmarks", _
             "&Remove Control Statement Bookmarks...", _
             "Open the 'Remove Control Statement Bookmarks' dialog box", _
             EResImage.eciNone, _
             "")

            CommandbarGlobals.AddCommand _
            (g_dteMain, _
             g_addinMain, _
             "FindBookmarks", _
             "&Find Bookmarks and Task List tokens...", _
             "Search for CodeSMART bookmarks and VS Task List tokens...", _
             EResImage.eciFindBookmarks, _
             "")

        End Sub

        ' Used to add an "Insert Bookmark" (or comment line) command to the codewindow menu; is 
        ' called from UIHandler for both the CodeWindow menu as well as the Context menu.
        Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, _
                                               ByVal PopupCommandbar As CommandBar)
            ' Both bars go through the private overload, which ignores a Nothing bar, so a caller
            ' can pass Nothing for either one.
            UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
            UISetup_AddToCodeWindowMenu(PopupCommandbar)
        End Sub

        ' Used to add it to each appropriate menu.
        Private Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)

            ' A missing bar is skipped without raising, so an absent menu does not stop the
            ' buttons being added to the other one.
            If ParentCommandbar Is Nothing Then Exit Sub

            CommandbarGlobals.AddButton _
            (g_dteMain, _
             g_addinMain, _
             ParentCommandbar, _
             "InsertBookmark", _
             "Insert &Bookmark", _
             "Insert a new Bookmark at the current line", _
             EResImage.eciInsertBookmark, _
             True, _
             Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' These captions drop the trailing "..." used in the Bookmarks popup, but the command
            ' names are the same, so both buttons run the same HandleCommand case.
            CommandbarGlobals.AddButton _
            (g_dteMain, _
             g_addinMain, _
             ParentCommandbar, _
             "InsertCSBookmarks", _
             "&Insert Control Statement Bookmarks", _
             "Open the 'Insert Control Statement Bookmarks' dialog box", _
             EResImage.eciNone, _
             False, _
             Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton _
            (g_dteMain, _
             g_addinMain, _
             ParentCommandbar, _
             "RemoveCSBookmarks", _
             "&Remove Control Statement Bookmarks", _
             "Open the 'Remove Control Statement Bookmarks' dialog box", _
             EResImage.eciNone, _
             False, _
             Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

        End Sub

#End Region

#Region "PerformMenuCommand"

        ' Called by uiCommandHandler; this function only exists to make uiCommandHandler more
        ' compact and should therefore not be used from other places.
        ' [in] CmdName: The command's internal name (eCmdNameMain).  
        ' [retval] True if the command will be handled by the Perform functions below; false if not.
        Public Function HandleCommand(ByVal CmdName As String) As Boolean

            Dim sCmdName As String

            ' When LastApiError is 0, no command runs: ShowWarning is called with sCmdName cleared
            ' rather than with CmdName, and the result is False. Any non-zero value lets the name
            ' through to the dispatch below.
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

                    ' Each case runs its routine and leaves the result True. The routines report
                    ' their own non-SyvoRixException errors, so True means the name was
                    ' recognised, not that the action succeeded.
                    Case "InsertBookmark" : InsertBookmark()

                    Case "InsertCSBookmarks" : InsertCSBookmarks()

                    Case "RemoveCSBookmarks" : RemoveCSBookmarks()

                    Case "FindBookmarks" : FindBookmarks()

                    ' A name not listed here, for example "CloseAllCodeWindows", gives False.
                    Case Else : HandleCommand = False

                End Select

            End If

        End Function

        ''' <summary>
        ''' Runs three checks in order, and each one can end the call: a project must be open, the
        ''' active editor window must be a text document, and its language must pass
        ''' IsActiveDocumentLanguageSupported for eltBoth. The last two failures show the same
        ''' no-document message; for the first, IsProjectOpen is passed False and nothing is shown
        ''' from here.
        ''' </summary>
        Private Sub InsertCSBookmarks()

            Dim oBmk As SynoLia.CBookmark

            Try

                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' Only VB cs or C#.
                If Not Globals.Utils.IsActiveDocumentLanguageSupported _
                       (g_dteMain, _
                        ELanguageType.eltBoth) Then
                    ' Display the error message.
                    Globals.Utils.StdNoDocActiveMessage(False)
                    ' Stop.
                    Exit Sub
                End If

                oBmk = New SynoLia.CBookmark

                ' Init supplies the IDE, add-in and HKCU settings objects before InsertCSBookmarks
                ' is called; the instance is local and is dropped when the method returns.
                oBmk.Init(g_dteMain, _
                          g_addinMain, _
                          g_oAppSettings_HKCU)

                oBmk.InsertCSBookmarks(True)

            Catch ex As SyvoRixException
                ' SyvoRixException goes up to the caller unchanged; any other exception is shown
                ' to the user and stops here.
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.CbrBookmarks.InsertCSBookmarks", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Uses the same check sequence and error handling as InsertCSBookmarks, then removes
        ''' control statement bookmarks through a new CBookmark.
        ''' </summary>
        Private Sub RemoveCSBookmarks()

            Dim oBmk As SynoLia.CBookmark

            Try

                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' Only VB cs or C#.
                If Not Globals.Utils.IsActiveDocumentLanguageSupported _
                       (g_dteMain, _
                        ELanguageType.eltBoth) Then
                    ' Display the error message.
                    Globals.Utils.StdNoDocActiveMessage(False)
                    ' Stop.
                    Exit Sub
                End If


                oBmk = New SynoLia.CBookmark

                oBmk.Init(g_dteMain, _
                          g_addinMain, _
                          g_oAppSettings_HKCU)

                oBmk.RemoveCSBookmarks(True)

            Catch ex As SyvoRixException
                ' A bare Throw rethrows with the original stack trace intact; only errors of other
                ' types end here with a message box.
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.CbrBookmarks.RemoveCSBookmarks", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Inserts a single bookmark through a new CBookmark once the project, window-type and
        ''' language checks pass.
        ''' </summary>
        Private Sub InsertBookmark()

            Try

                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' Only VB cs or C#.
                If Not Globals.Utils.IsActiveDocumentLanguageSupported _
                       (g_dteMain, _
                        ELanguageType.eltBoth) Then
                    ' Display the error message.
                    Globals.Utils.StdNoDocActiveMessage(False)
                    ' Stop.
                    Exit Sub
                End If

                Dim oBmk As New SynoLia.CBookmark

                oBmk.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                oBmk.InsertBookmark()

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.CbrBookmarks.InsertBookmark", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Unlike the other commands, this one does no project or document checks and uses the
        ''' shared g_oBmk instead of a new CBookmark, so whatever that object holds carries over
        ''' between searches.
        ''' </summary>
        Private Sub FindBookmarks()

            ' This check sits before the Try. That way a rejected re-entrant call never reaches
            ' the Finally and cannot clear the flag that the running call still owns.
            If mbIsInBmkFind Then Exit Sub
            Try


                mbIsInBmkFind = True

                g_oBmk.FindBookmarks()

            Catch ex As SyvoRixException

                Throw

            Catch ex As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.CbrBookmarks.FindBookmarks", ex)

            Finally

                ' The flag is cleared in the Finally, so an exception from FindBookmarks, whether
                ' shown or rethrown, does not leave the command blocked for good.
                mbIsInBmkFind = False

            End Try

        End Sub

        ''' <summary>
        ''' Has the signature of a CommandBarButton Click handler and repeats InsertCSBookmarks step
        ''' for step; handled and CancelDefault are left unchanged.
        ''' </summary>
        Private Sub cbeInsertCSBookmarks_cw_Click( _
            ByVal CommandBarControl As Object, _
            ByRef handled As Boolean, _
            ByRef CancelDefault As Boolean)

            Dim oBmk As SynoLia.CBookmark

            Try

                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' Only VB cs or C#.
                If Not Globals.Utils.IsActiveDocumentLanguageSupported _
                       (g_dteMain, _
                        ELanguageType.eltBoth) Then
                    ' Display the error message.
                    Globals.Utils.StdNoDocActiveMessage(False)
                    ' Stop.
                    Exit Sub
                End If

                oBmk = New SynoLia.CBookmark

                oBmk.Init(g_dteMain, _
                          g_addinMain, _
                          g_oAppSettings_HKCU)

                oBmk.InsertCSBookmarks(True)

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.CbrBookmarks.cbeInsertCSBookmarks_cw_Click", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Click-handler counterpart of RemoveCSBookmarks, with the same checks and error handling;
        ''' it does not touch handled or CancelDefault.
        ''' </summary>
        Private Sub cbeRemoveCSBookmarks_cw_Click( _
            ByVal CommandBarControl As Object, _
            ByRef handled As Boolean, _
            ByRef CancelDefault As Boolean)

            Dim oBmk As SynoLia.CBookmark

            Try

                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' Only VB cs or C#.
                If Not Globals.Utils.IsActiveDocumentLanguageSupported _
                       (g_dteMain, _
                        ELanguageType.eltBoth) Then
                    ' Display the error message.
                    Globals.Utils.StdNoDocActiveMessage(False)
                    ' Stop.
                    Exit Sub
                End If

                oBmk = New SynoLia.CBookmark

                oBmk.Init(g_dteMain, _
                          g_addinMain, _
                          g_oAppSettings_HKCU)

                oBmk.RemoveCSBookmarks(True)

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.CbrBookmarks.cbeRemoveCSBookmarks_cw_Click", ex)
            End Try

        End Sub

#End Region

    End Class

End Namespace
