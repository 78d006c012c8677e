' Registers one command for viewing the multiple copy-and-paste buffers and ten numbered copy and
' ten numbered paste commands with the IDE, then routes each invocation to the matching handler.
' HandleCommand matches the command name and calls one of three private handlers. The copy and
' paste handlers take the buffer number from the last character of the command name, and they
' store or fetch text through CMCPBuffers against the code database held by g_oDbServer. Paste
' edits the active text document inside a single undo context. The name strings registered in
' UISetup_AddCommands and matched in HandleCommand must stay identical, or a command will be
' registered but never handled.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms

Imports DAO
Imports VB = Microsoft.VisualBasic
Imports EnvDTE
Imports EnvDTE80
Imports SyvoRixException = SyvoRix.CodeSMART10.Utility.SyvoRixException

Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Globals.GlobalTypes
Imports Utils = SyvoRix.CodeSMART10.Globals.Utils
Imports IdeSupport = SyvoRix.CodeSMART10.Utility.IdeSupport

Imports DraraRen
Imports AxCsDialogsNet10


Namespace AppCommandbars


    ''' <summary>
    ''' Holds no state of its own; every step works through the shared globals for the IDE, the
    ''' add-in, the database server, the keyboard shortcuts and the application settings.
    ''' </summary>
    Friend Class CbrMcpBuffers
        ''' <summary>
        ''' Adds only the view command to the given command bar, as a button with both icon and
        ''' caption; its name must match the one registered in UISetup_AddCommands.
        ''' </summary>
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
            'Add the Multiple Copy-and-Paste Buffers command at the top:
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
                                        "ViewMultipleCopyAndPasteBuffers", "Multiple Copy-and-Paste Buffers &View...", _
                                        "Shows the 'Multiple Copy && Paste Buffers' dialog box", _
                                        EResImage.eciMultipleCopyAndPaste, True, _
                                        Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)
        End Sub

        ''' <summary>
        ''' Registers 21 commands: the view command with an image and an empty shortcut string, then
        ''' ten copy and ten paste commands with no image, each taking its key binding string from
        ''' the keyboard shortcut table.
        ''' </summary>
        Public Sub UISetup_AddCommands()
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "ViewMultipleCopyAndPasteBuffers", "Multiple Copy-and-Paste Buffers &View...", _
                                         "Shows the 'Multiple Copy && Paste Buffers' dialog box", _
                                         EResImage.eciMultipleCopyAndPaste, "")

            ' Every numbered command name ends in its single buffer digit, because CopyBuffer and
            ' PasteBuffer read that last character back as the buffer index; a name ending in a
            ' non-digit would make CShort throw there.
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "CopyBuffer0", "Copy Buffer &0...", "Copy Buffer 0", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer0))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "CopyBuffer1", "Copy Buffer &1...", "Copy Buffer 1", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer1))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "CopyBuffer2", "Copy Buffer &2...", "Copy Buffer 2", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer2))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "CopyBuffer3", "Copy Buffer &3...", "Copy Buffer 3", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer3))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "CopyBuffer4", "Copy Buffer &4...", "Copy Buffer 4", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer4))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "CopyBuffer5", "Copy Buffer &5...", "Copy Buffer 5", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer5))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "CopyBuffer6", "Copy Buffer &6...", "Copy Buffer 6", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer6))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "CopyBuffer7", "Copy Buffer &7...", "Copy Buffer 7", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer7))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "CopyBuffer8", "Copy Buffer &8...", "Copy Buffer 8", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer8))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "CopyBuffer9", "Copy Buffer &9...", "Copy Buffer 9", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer9))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "PasteBuffer0", "Paste Buffer &0...", "Paste Buffer 0", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer0))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "PasteBuffer1", "Paste Buffer &1...", "Paste Buffer 1", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer1))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "PasteBuffer2", "Paste Buffer &2...", "Paste Buffer 2", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer2))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "PasteBuffer3", "Paste Buffer &3...", "Paste Buffer 3", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer3))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "PasteBuffer4", "Paste Buffer &4...", "Paste Buffer 4", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer4))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "PasteBuffer5", "Paste Buffer &5...", "Paste Buffer 5", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer5))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "PasteBuffer6", "Paste Buffer &6...", "Paste Buffer 6", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer6))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "PasteBuffer7", "Paste Buffer &7...", "Paste Buffer 7", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer7))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "PasteBuffer8", "Paste Buffer &8...", "Paste Buffer 8", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer8))
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                                         "PasteBuffer9", "Paste Buffer &9...", "Paste Buffer 9", EResImage.eciNone, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer9))
        End Sub

        ''' <summary>
        ''' Nothing to prepare; all work happens per command.
        ''' </summary>
        Public Sub Initialize()
        End Sub

        ''' <summary>
        ''' Returns True when CmdName is one of the 21 names handled here, including when the
        ''' handler itself caught and reported an error, and False for any other name.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            'Prefix Function (optional)
            If (g_oAppSettings_HKLM.LastApiError = 0) Then
                ' While LastApiError is zero, a warning is shown through CSuppGlobal and False is
                ' returned before any dispatch, so no buffer command runs in that state.
                Dim oSupp As New CSuppGlobal
                Dim s As String = ""
                oSupp.ShowWarning(s)
                Return False
            End If

            'Function Body
            Dim bHandled As Boolean = True
            ' The match is exact and case-sensitive, since no Option Compare Text is set.
            Select Case CmdName
                Case "CopyBuffer0", "CopyBuffer1", "CopyBuffer2", "CopyBuffer3", "CopyBuffer4", _
                     "CopyBuffer5", "CopyBuffer6", "CopyBuffer7", "CopyBuffer8", "CopyBuffer9"
                    CopyBuffer(CmdName)

                Case "PasteBuffer0", "PasteBuffer1", "PasteBuffer2", "PasteBuffer3", "PasteBuffer4", _
                     "PasteBuffer5", "PasteBuffer6", "PasteBuffer7", "PasteBuffer8", "PasteBuffer9"
                    PasteBuffer(CmdName)

                Case "ViewMultipleCopyAndPasteBuffers"
                    ShowMCPB()

                Case Else
                    ' Any name not listed above leaves the command unhandled.
                    bHandled = False
            End Select

            Return bHandled
        End Function

        ''' <summary>
        ''' Saves the active document's current selection into the numbered buffer; it returns
        ''' quietly when no text document is active or nothing is selected, leaving the stored
        ''' buffer as it was.
        ''' </summary>
        Private Sub CopyBuffer(ByVal CmdName As String)
            Try
                'Decode which buffer number is needed:
                Dim lIdx As Short
                Dim bfrText As String = ""
                ' For "CopyBuffer7", Right returns "7" and lIdx becomes 7; the names HandleCommand
                ' passes always yield 0 to 9, so the range check below holds for them.
                lIdx = CShort(Microsoft.VisualBasic.Right(CmdName, 1))

                If (lIdx >= 0 And lIdx <= 9) Then
                    'Get the active document:
                    Dim oDoc As TextDocument = Nothing
                    Try
                        ' ActiveDocument can be Nothing or a non-text document, so any failure
                        ' here is treated the same as having no document.
                        oDoc = DirectCast(g_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
                    Catch
                        oDoc = Nothing
                    End Try
                    If (oDoc Is Nothing) Then Return

                    'Get selected text:
                    Try
                        bfrText = ""
                        ' A failure reading the selection is treated as an empty selection.
                        bfrText = oDoc.Selection.Text
                    Catch
                        bfrText = ""
                    End Try
                    ' An empty selection returns early, so it never overwrites a stored buffer
                    ' with empty text.
                    If (bfrText.Length = 0) Then Return

                    'Save selection as buffer:
                    With New CMCPBuffers
                        ' Stores the text under index lIdx in the code database; unlike ShowMCPB,
                        ' this path does not call InsureDbOpened first.
                        .LetMCPBuffer(g_oDbServer.gDbCode, lIdx, bfrText)
                    End With
                End If

                'Exception handling:
            Catch ex As SyvoRixException
                ' SyvoRixException passes up unchanged; any other exception is reported through
                ' ExceptionMessage and swallowed.
                Throw
            Catch ex As Exception
                Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                         "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrMcpBuffers.CopyBuffer", ex)
            End Try
        End Sub


        ''' <summary>
        ''' Inserts the numbered buffer's stored text at the caret, replacing the current selection
        ''' if there is one, and keeps the caret's visible column when it sits in virtual space.
        ''' </summary>
        Private Sub PasteBuffer(ByVal CmdName As String)
            Try
                'Decode which buffer number is needed:
                Dim lIdx As Short
                Dim bfrText As String = ""
                lIdx = CShort(Microsoft.VisualBasic.Right(CmdName, 1))

                If (lIdx >= 0 And lIdx <= 9) Then
                    'Get the active document:
                    Dim oDoc As TextDocument = Nothing
                    Try
                        oDoc = DirectCast(g_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
                    Catch
                        oDoc = Nothing
                    End Try
                    If (oDoc Is Nothing) Then Return

                    'Insure the document is modifiable:
                    If (IdeSupport.InsureDocumentIsModifiable(CType(oDoc.DTE, DTE2), oDoc.Parent) = False) Then
                        ' The document could not be made writable, so the user is told and nothing
                        ' is fetched or pasted.
                        MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "CodeSMART")
                        Return
                    End If

                    'Grab buffer from DB:
                    With New CMCPBuffers
                        ' The buffer is read before any edit begins, so an empty or unset buffer
                        ' leaves the document untouched.
                        bfrText = .GetMCPBuffer(g_oDbServer.gDbCode, lIdx)
                    End With

                    If (bfrText.Length > 0) Then
                        'Paste the text at cursor:
                        Dim epPaste As EditPoint = Nothing
                        Try
                            ' The edit point is taken at the caret before the selection is
                            ' deleted; if it cannot be created, nothing is pasted.
                            epPaste = oDoc.Selection.ActivePoint.CreateEditPoint
                        Catch
                            epPaste = Nothing
                        End Try

                        If (epPaste Is Nothing = False) Then
                            ' Groups the selection delete and the insert into one undo step; the
                            ' Finally block closes the context even if an edit throws.
                            g_dteMain.UndoContext.Open("Paste from extended buffer", False)
                            Try
                                'Overwrite existing text if there is a selection:
                                If (oDoc.Selection.Text.Length > 0) Then
                                    ' Removing the selected text first makes the paste replace the
                                    ' selection instead of inserting beside it.
                                    oDoc.Selection.Delete(1)
                                End If

                                'Insert text at cursor and update selection:
                                Dim vp As VirtualPoint = oDoc.Selection.ActivePoint
                                ' LineCharOffset counts only real characters, while
                                ' VirtualCharOffset also counts virtual space past the end of the
                                ' line.
                                Dim intLineOfs As Integer = vp.LineCharOffset
                                Dim intVirtualOfs As Integer = vp.VirtualCharOffset
                                ' Equal offsets mean the caret sits on real text or at the real
                                ' line end, so the text goes in as is.
                                If (intLineOfs = intVirtualOfs) Then
                                    epPaste.Insert(bfrText)
                                Else
                                    ' Pads with spaces so the text lands where the caret appears;
                                    ' on a 4-character line with the caret at virtual column 9,
                                    ' LineCharOffset is 5 and 9 - 5 = 4 spaces are inserted first.
                                    epPaste.Insert(Microsoft.VisualBasic.Space(intVirtualOfs - intLineOfs) & bfrText)
                                    ' Moves the caret to the edit point without extending the
                                    ' selection, which after the insert follows the pasted text.
                                    oDoc.Selection.MoveToPoint(epPaste, False)
                                End If
                            Finally
                                g_dteMain.UndoContext.Close()
                            End Try
                        End If
                    End If
                End If

                'Exception handling:
            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                         "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrMcpBuffers.PasteBuffer", ex)
            End Try
        End Sub


        ''' <summary>
        ''' Opens the buffers dialog only when InsureDbOpened(False) reports the database as open;
        ''' otherwise it returns without showing anything.
        ''' </summary>
        Private Sub ShowMCPB()
            Try
                Dim oDialog As New CDialogs
                If (g_oDbServer.InsureDbOpened(False) = True) Then
                    ' The dialog gets the IDE object, the per-user settings and the same code
                    ' database handle used by CopyBuffer and PasteBuffer.
                    oDialog.Init(g_dteMain, g_oAppSettings_HKCU, g_oDbServer.gDbCode)
                    oDialog.ShowMCPBuffers()
                End If
                ' Drops the dialog reference once ShowMCPBuffers has returned.
                oDialog = Nothing

                'Exception handling:
            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                         "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrMcpBuffers.ShowMCPB_t", ex)
            End Try
        End Sub


    End Class

End Namespace
