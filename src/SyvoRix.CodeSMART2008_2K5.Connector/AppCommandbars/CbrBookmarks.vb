' Adds the add-in's bookmark commands to Visual Studio's menus and runs the matching bookmark
' actions when those commands fire. The UISetup methods register four named commands and build the
' buttons in the main menu and the code-window menus, and HandleCommand maps each command name to
' a private handler. Most handlers check that a project is open and a supported text document is
' active, then build and initialise a fresh CBookmark to do the work. FindBookmarks goes through
' the shared g_oBmk object and guards against re-entry.
#Region "Imports Statements..."

Imports System.Windows.Forms

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility

Imports ObvaVo

#End Region

Namespace AppCommandbars

    ''' <summary>
    ''' Holds no state of its own apart from the re-entry flag used by FindBookmarks, so its
    ''' handlers depend entirely on the global DTE, add-in, window handler and settings objects.
    ''' </summary>
    Friend Class CbrBookmarks

#Region "Umbrella commands / Menu setup"

        ''' <summary>
        ''' Builds the Bookmarks submenu under the given parent command bar and fills it with all
        ''' four commands.
        ''' </summary>
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

            ' The returned popup becomes the parent for every button below, so the four buttons
            ' appear inside this submenu.
            Dim MyCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar = _
                CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "Boo&kmarks", "AXCS070b", False, 0)

            ' Each button's command name must match a Case label in HandleCommand, or clicking it
            ' will not reach a handler.
            CmbUtils.AddButton(g_dteMain, g_addinMain, MyCommandbar, _
                "InsertBookmark", "Insert &Bookmark", "Inserts a new Bookmark at the current line", _
                EResImage.eciInsertBookmark, "", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, MyCommandbar, _
                "InsertCSBookmarks", "&Insert Control Statement Bookmarks...", "Opens the 'Insert Control Statement Bookmarks' dialog box", _
                EResImage.eciNone, "", True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, MyCommandbar, _
                "RemoveCSBookmarks", "&Remove Control Statement Bookmarks...", "Opens the 'Remove Control Statement Bookmarks' dialog box", _
                EResImage.eciNone, "", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, MyCommandbar, _
                "FindBookmarks", "&Find Bookmarks and Task List tokens...", "Searches for CodeSMART bookmarks and VS Task List tokens...", _
                EResImage.eciFindBookmarks, "", True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

        End Sub


        ''' <summary>
        ''' Registers the same four command names, captions and images as the menu buttons, so the
        ''' captions here should stay in step with those in UISetup_AddToMenu.
        ''' </summary>
        Public Sub UISetup_AddCommands()

            CmbUtils.AddCommand(g_dteMain, g_addinMain, _
                "InsertBookmark", "Insert &Bookmark", "Inserts a new Bookmark at the current line", EResImage.eciInsertBookmark, "")

            CmbUtils.AddCommand(g_dteMain, g_addinMain, _
                "InsertCSBookmarks", "&Insert Control Statement Bookmarks...", "Opens the 'Insert Control Statement Bookmarks' dialog box", EResImage.eciNone, "")

            CmbUtils.AddCommand(g_dteMain, g_addinMain, _
                "RemoveCSBookmarks", "&Remove Control Statement Bookmarks...", "Opens the 'Remove Control Statement Bookmarks' dialog box", EResImage.eciNone, "")

            CmbUtils.AddCommand(g_dteMain, g_addinMain, _
                "FindBookmarks", "&Find Bookmarks and Task List tokens...", "Searches for CodeSMART bookmarks and VS Task List tokens...", EResImage.eciFindBookmarks, "")

        End Sub

        ''' <summary>
        ''' Runs the single-bar overload on the code window's own bar and then on the popup bar, so
        ''' both receive the same three buttons.
        ''' </summary>
        Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar, ByVal PopupCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

            UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
            UISetup_AddToCodeWindowMenu(PopupCommandbar)

        End Sub

        ''' <summary>
        ''' Puts only the Insert, Insert-CS and Remove-CS commands on a code-window bar;
        ''' FindBookmarks is not added here. Each button carries its own "CodeSMART_D_n" string, and
        ''' these captions have no trailing ellipsis.
        ''' </summary>
        Friend Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

            ' Lets callers pass a missing bar, so one absent context menu does not stop the other
            ' from being filled.
            If ParentCommandbar Is Nothing Then Exit Sub

            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
                "InsertBookmark", "Insert &Bookmark", "Inserts a new Bookmark at the current line", EResImage.eciInsertBookmark, "CodeSMART_D_8", True, _
                Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
                "InsertCSBookmarks", "&Insert Control Statement Bookmarks", "Opens the 'Insert Control Statement Bookmarks' dialog box", EResImage.eciNone, "CodeSMART_D_9", False, _
                Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
                "RemoveCSBookmarks", "&Remove Control Statement Bookmarks", "Opens the 'Remove Control Statement Bookmarks' dialog box", EResImage.eciNone, "CodeSMART_D_10", False, _
                Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

        End Sub

        Public Sub SetEditCommandButtonsVisibility()

            With g_oAppSettings_HKCU
            End With

        End Sub

        ''' <summary>
        ''' Returns True when CmdName is one of this class's four commands and the handler ran, so
        ''' the caller can try other command groups when it gets False.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean

            ' Assumes the name is recognised and lets Case Else reset the result, which keeps each
            ' matching branch to a single call.
            HandleCommand = True

            Select Case CmdName
                Case "InsertBookmark"
                    Call InsertBookmark()
                Case "InsertCSBookmarks"
                    Call InsertCSBookmarks()
                Case "RemoveCSBookmarks"
                    Call RemoveCSBookmarks()
                Case "FindBookmarks"
                    Call FindBookmarks()
                ' An unknown name runs nothing and reports False.
                Case Else
                    HandleCommand = False
            End Select

        End Function

#End Region


        ''' <summary>
        ''' Inserts control-statement bookmarks from the menu path, passing False where the
        ''' code-window handler passes True.
        ''' </summary>
        Private Sub InsertCSBookmarks()

            Try

                ' With no project open the command stops quietly, and no message is shown.
                If (Globals.Utils.IsProjectOpen(g_dteMain, False)) = False Then Exit Sub
                ' Anything other than a text document in the active editor, such as a designer,
                ' gets the standard "no document" message before the command stops.
                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) = True Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If
                ' The mask combines the VB, C# and Other language flags. Repeating a flag inside
                ' an Or leaves the mask unchanged, so this accepts the same documents as a mask
                ' that lists each flag once.
                If (Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltVBasic Or ELanguageType.eltOther Or ELanguageType.eltCSharp Or ELanguageType.eltOther)) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' A new CBookmark is built for every invocation and receives the DTE, add-in and
                ' HKCU settings through Init before the action is called.
                Dim oBookmark As New CBookmark
                oBookmark.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                oBookmark.InsertCSBookmarks(False)
                oBookmark = Nothing

            Catch ex1 As SyvoRixException
                Throw
            Catch ex2 As Exception
                ' Any other failure is shown to the user and swallowed, so the command returns
                ' normally.
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.CbrBookmarks.InsertCSBookmarks", ex2)
            End Try

        End Sub

        ''' <summary>
        ''' Works like InsertCSBookmarks, with the same three guards and error handling, but calls
        ''' RemoveCSBookmarks(False).
        ''' </summary>
        Private Sub RemoveCSBookmarks()

            Try

                If (Globals.Utils.IsProjectOpen(g_dteMain, False)) = False Then Exit Sub
                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) = True Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If
                If (Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltVBasic Or ELanguageType.eltOther Or ELanguageType.eltCSharp Or ELanguageType.eltOther)) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                Dim oBookmark As New CBookmark
                oBookmark.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                oBookmark.RemoveCSBookmarks(False)
                oBookmark = Nothing

            Catch ex1 As SyvoRixException
                Throw
            Catch ex2 As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.CbrBookmarks.RemoveCSBookmarks", ex2)
            End Try

        End Sub

        ''' <summary>
        ''' Uses the same guards as the control-statement commands, then calls the argument-less
        ''' InsertBookmark on a fresh CBookmark.
        ''' </summary>
        Private Sub InsertBookmark()

            Try

                If (Globals.Utils.IsProjectOpen(g_dteMain, False)) = False Then Exit Sub
                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) = True Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If
                If (Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltVBasic Or ELanguageType.eltOther Or ELanguageType.eltCSharp Or ELanguageType.eltOther)) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                Dim oBookmark As New CBookmark
                oBookmark.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                oBookmark.InsertBookmark()
                oBookmark = Nothing

            Catch ex1 As SyvoRixException
                Throw
            Catch ex2 As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.CbrBookmarks.InsertBookmark", ex2)
            End Try

        End Sub

        ''' <summary>
        ''' Set while FindBookmarks is running, so a second invocation that arrives before the first
        ''' one finishes is ignored.
        ''' </summary>
        Private m_FindBookmarksActive As Boolean

        ''' <summary>
        ''' Skips the project, document and language checks that the other handlers make, and uses
        ''' the shared g_oBmk instead of a new CBookmark.
        ''' </summary>
        Private Sub FindBookmarks()

            ' This check sits outside the Try. An early exit here therefore does not run the
            ' Finally, which would otherwise clear the flag still owned by the call in progress.
            If (m_FindBookmarksActive = True) Then Exit Sub
            Try

                m_FindBookmarksActive = True

                ' The flag stays True for the whole duration of this call, including any nested
                ' command that arrives while it runs.
                g_oBmk.FindBookmarks()

            Catch ex1 As SyvoRixException
                Throw
            Catch ex2 As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.CbrBookmarks.FindBookmarks", ex2)

            Finally
                ' Clears the flag on every path out of the Try, including when a SyvoRixException
                ' is rethrown. Without this, one failure would block FindBookmarks until the
                ' add-in reloads.
                m_FindBookmarksActive = False
            End Try

        End Sub

#Region "Code Window command handlers"

        ''' <summary>
        ''' Has the parameter shape of a command-bar control Click handler. It never sets handled or
        ''' CancelDefault, so both keep whatever values the caller passed in.
        ''' </summary>
        Private Sub cbeInsertCSBookmarks_cw_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean)

            Try

                If (Globals.Utils.IsProjectOpen(g_dteMain, False)) = False Then Exit Sub
                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If
                If (Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltVBasic Or ELanguageType.eltOther Or ELanguageType.eltCSharp Or ELanguageType.eltOther)) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                Dim oBookmark As New CBookmark
                oBookmark.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                ' The code-window path passes True, where the main-menu path in InsertCSBookmarks
                ' passes False for the same action.
                oBookmark.InsertCSBookmarks(True)
                oBookmark = Nothing

            Catch ex1 As SyvoRixException
                Throw
            Catch ex2 As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.CbrBookmarks.cbeInsertCSBookmarks_cw_Click", ex2)
            End Try

        End Sub

        ''' <summary>
        ''' Mirrors cbeInsertCSBookmarks_cw_Click, with the same three guards and exception
        ''' handling, but removes control-statement bookmarks.
        ''' </summary>
        Private Sub cbeRemoveCSBookmarks_cw_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean)

            Try

                If (Globals.Utils.IsProjectOpen(g_dteMain, False)) = False Then Exit Sub
                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If
                If (Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltVBasic Or ELanguageType.eltOther Or ELanguageType.eltCSharp Or ELanguageType.eltOther)) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                Dim oBookmark As New CBookmark
                oBookmark.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                ' Passes True, as the other code-window handler does, where the main-menu
                ' RemoveCSBookmarks passes False.
                oBookmark.RemoveCSBookmarks(True)
                oBookmark = Nothing

            Catch ex1 As SyvoRixException
                Throw
            Catch ex2 As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.CbrBookmarks.cbeRemoveCSBookmarks_cw_Click", ex2)
            End Try

        End Sub

#End Region


    End Class

End Namespace
