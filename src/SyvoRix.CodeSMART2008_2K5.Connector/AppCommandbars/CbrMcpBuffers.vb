' Registers a set of numbered copy and paste buffer commands plus a command that opens a buffer
' dialog, and carries them out when the IDE invokes them. UISetup_AddCommands registers all
' twenty-one commands with DTE, and UISetup_AddToMenu places only the dialog command on a given
' commandbar. HandleCommand dispatches by command name. Copy commands read the selected text of
' the active text document and store it in a numbered slot through CMCPBuffers. Paste commands
' read that slot back and insert it at the caret as one undo step. All state is reached through
' GlobalTypes: the DTE and add-in objects, keyboard shortcut settings and the database server
' whose gDbCode keys the stored buffers.
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports Microsoft.VisualStudio
Imports EnvDTE
Imports CyvaTor
Imports AxCsDialogsNet2K5

Namespace AppCommandbars

	''' <summary>
	''' Stateless handler; every method works through GlobalTypes, so those globals must be set
	''' before any of these methods run.
	''' </summary>
	Class CbrMcpBuffers
#Region " MENU ENTRIES SETUP "
		''' <summary>
		''' Adds only the dialog command as a button. Its name string must match the one registered
		''' in UISetup_AddCommands and the Case label in HandleCommand, or the button will not route
		''' back here.
		''' </summary>
		Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

			CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, _
				 "ViewMultipleCopyAndPasteBuffers", _
				 "Multiple Copy-and-Paste Buffers &View...", _
				 "Shows the 'Multiple Copy && Paste Buffers' dialog box", _
				 EResImage.eciMultipleCopyAndPaste, "", True, MsoButtonStyle.msoButtonIconAndCaption, _
				 "", 0, False, Nothing)

		End Sub

		''' <summary>
		''' Registers every command name that HandleCommand accepts. The copy and paste commands get
		''' no image and take their shortcut text from the user's keyboard shortcut settings, one
		''' enum member per slot.
		''' </summary>
		Sub UISetup_AddCommands()

			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			  "ViewMultipleCopyAndPasteBuffers", _
			  "Multiple Copy-and-Paste Buffers &View...", _
			  "Shows the 'Multiple Copy && Paste Buffers' dialog box", EResImage.eciMultipleCopyAndPaste, "")

			' Each copy name must end in its slot digit, because CopyBuffer takes the slot number
			' from the last character of the command name.
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "CopyBuffer0", "Copy Buffer &0...", "Copy Buffer 0", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrCopyMemoryBuffer0))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "CopyBuffer1", "Copy Buffer &1...", "Copy Buffer 1", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrCopyMemoryBuffer1))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "CopyBuffer2", "Copy Buffer &2...", "Copy Buffer 2", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrCopyMemoryBuffer2))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "CopyBuffer3", "Copy Buffer &3...", "Copy Buffer 3", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrCopyMemoryBuffer3))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "CopyBuffer4", "Copy Buffer &4...", "Copy Buffer 4", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrCopyMemoryBuffer4))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "CopyBuffer5", "Copy Buffer &5...", "Copy Buffer 5", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrCopyMemoryBuffer5))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "CopyBuffer6", "Copy Buffer &6...", "Copy Buffer 6", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrCopyMemoryBuffer6))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "CopyBuffer7", "Copy Buffer &7...", "Copy Buffer 7", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrCopyMemoryBuffer7))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "CopyBuffer8", "Copy Buffer &8...", "Copy Buffer 8", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrCopyMemoryBuffer8))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "CopyBuffer9", "Copy Buffer &9...", "Copy Buffer 9", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrCopyMemoryBuffer9))

			' The same naming rule holds for paste commands: PasteBuffer parses the trailing
			' digit, so "PasteBuffer4" reads slot 4.
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "PasteBuffer0", "Paste Buffer &0...", "Paste Buffer 0", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrPasteMemoryBuffer0))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "PasteBuffer1", "Paste Buffer &1...", "Paste Buffer 1", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrPasteMemoryBuffer1))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "PasteBuffer2", "Paste Buffer &2...", "Paste Buffer 2", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrPasteMemoryBuffer2))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "PasteBuffer3", "Paste Buffer &3...", "Paste Buffer 3", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrPasteMemoryBuffer3))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "PasteBuffer4", "Paste Buffer &4...", "Paste Buffer 4", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrPasteMemoryBuffer4))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "PasteBuffer5", "Paste Buffer &5...", "Paste Buffer 5", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrPasteMemoryBuffer5))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "PasteBuffer6", "Paste Buffer &6...", "Paste Buffer 6", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrPasteMemoryBuffer6))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "PasteBuffer7", "Paste Buffer &7...", "Paste Buffer 7", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrPasteMemoryBuffer7))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "PasteBuffer8", "Paste Buffer &8...", "Paste Buffer 8", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrPasteMemoryBuffer8))
			CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
			   "PasteBuffer9", "Paste Buffer &9...", "Paste Buffer 9", EResImage.eciNone, _
				  GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CbrPasteMemoryBuffer9))

		End Sub
#End Region

#Region " EXECUTE COMMANDS "
		''' <summary>
		''' Empty; it needs no setup beyond what the globals already provide.
		''' </summary>
		Sub Initialize()
		End Sub

		''' <summary>
		''' Returns True for any name this class owns, even when the action exits early or reports
		''' an error, and False otherwise.
		''' </summary>
		Function HandleCommand(ByVal CmdName As String) As Boolean

			Dim returnValue As Boolean = True

			Select Case CmdName
				Case "CopyBuffer0", _
				"CopyBuffer1", _
				"CopyBuffer2", _
				"CopyBuffer3", _
				"CopyBuffer4", _
				"CopyBuffer5", _
				"CopyBuffer6", _
				"CopyBuffer7", _
				"CopyBuffer8", _
				"CopyBuffer9"
					CopyBuffer(CmdName)
				Case "PasteBuffer0", _
				"PasteBuffer1", _
				"PasteBuffer2", _
				"PasteBuffer3", _
				"PasteBuffer4", _
				"PasteBuffer5", _
				"PasteBuffer6", _
				"PasteBuffer7", _
				"PasteBuffer8", _
				"PasteBuffer9"
					PasteBuffer(CmdName)
				Case "ViewMultipleCopyAndPasteBuffers"
					ShowMCPB()
				Case Else
					' Unrecognised names are left untouched so the caller can offer them to
					' another handler.
					returnValue = False
			End Select

			Return returnValue

		End Function

		''' <summary>
		''' Stores the current selection in the slot named by the command.
		''' </summary>
		Private Sub CopyBuffer(ByVal CmdName As String)

			Try


				Dim nSelectedIndex As Short
				Dim sText As String
				Dim oDoc As EnvDTE.TextDocument
				Dim oMcbs As CMCPBuffers

				sText = ""

				' The last character becomes the slot index; for "CopyBuffer7", Right gives "7",
				' which converts to 7. A non-digit would throw and reach the generic handler
				' below.
				nSelectedIndex = CType(Right(CmdName, 1), Int16)
				If nSelectedIndex >= 0 And nSelectedIndex <= 9 Then
					' try to get the active text document
					Try
						' ActiveDocument can be Nothing or a non-text document; either failure is
						' turned into Nothing so the command quietly does nothing.
						oDoc = DirectCast(GlobalTypes.g_dteMain.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
					Catch
						oDoc = Nothing
					End Try
					If oDoc Is Nothing Then Exit Sub

					' retrieve the selected text
					Try
						sText = ""
						sText = oDoc.Selection.Text
					Catch
						sText = ""
					End Try
					' An empty selection exits without writing, so the slot keeps its previous
					' contents rather than being cleared.
					If sText.Length = 0 Then Exit Sub

					oMcbs = New CMCPBuffers
					' Buffers are stored per database code and slot index, so the same slot number
					' under another gDbCode is a separate buffer.
					oMcbs.LetMCPBuffer(GlobalTypes.g_oDbServer.gDbCode, nSelectedIndex, sText)
					oMcbs = Nothing
				End If

			Catch oEx As Utility.SyvoRixException
				'Just throw so we don't display it twice
				Throw
			Catch ex As Exception
				' Other exceptions are reported here and not rethrown, while SyvoRixException is
				' passed up unchanged so it is shown only once.
				Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrMcpBuffers.CopyBuffer", ex)
			End Try

		End Sub

		''' <summary>
		''' Replaces the selection, or inserts at the caret, with the contents of the numbered slot.
		''' </summary>
		Private Sub PasteBuffer(ByVal CmdName As String)

			Try


				Dim oEP As EnvDTE.EditPoint
				Dim nSelectedIndex As Short
				Dim sText As String
				Dim oDoc As EnvDTE.TextDocument
				Dim oMcbs As CMCPBuffers
				Dim nLineCharOffset As Integer
				Dim nVirtualCharOffset As Integer

				sText = ""

				nSelectedIndex = CType(Right(CmdName, 1), Int16)

				If nSelectedIndex >= 0 And nSelectedIndex <= 9 Then
					' try to get the active text document
					Try
						oDoc = DirectCast(GlobalTypes.g_dteMain.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
					Catch
						oDoc = Nothing
					End Try
					If oDoc Is Nothing Then Exit Sub

					' if the file isn't modifiable then try to check it out
					If Not Utility.IdeSupport.InsureDocumentIsModifiable(oDoc.DTE, oDoc.Parent) Then
						' Exits before the buffer is read, so a document that cannot be made
						' writable is never touched.
						MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "CodeSMART")
						Exit Sub
					End If

					oMcbs = New CMCPBuffers
					' An empty slot skips everything below, so no undo context is opened and the
					' document is left unchanged.
					sText = oMcbs.GetMCPBuffer(GlobalTypes.g_oDbServer.gDbCode, nSelectedIndex)
					oMcbs = Nothing

					If sText.Length > 0 Then
						Try
							' The edit point is created before the undo context opens, so a
							' failure here leaves no empty undo entry behind.
							oEP = oDoc.Selection.ActivePoint.CreateEditPoint
						Catch
							oEP = Nothing
						End Try

						If oEP Is Nothing Then Exit Sub

						' Groups the delete and the insert into one undo step. The Finally block
						' closes the context even when an edit throws.
						GlobalTypes.g_dteMain.UndoContext.Open("Paste from extended buffer", False)

						Try
							' A non-empty selection is removed first, so pasting replaces the
							' selected text.
							If oDoc.Selection.Text.Length > 0 Then
								Call oDoc.Selection.Delete()
							End If

							With oDoc.Selection.ActivePoint
								nLineCharOffset = .LineCharOffset
								nVirtualCharOffset = .VirtualCharOffset
							End With

							' The offsets differ only when the caret sits in virtual space past
							' the end of the line. For example, on a 4-character line
							' LineCharOffset is 5 while the caret may be at virtual column 9, so 9
							' - 5 = 4 spaces are added before the text.
							If nLineCharOffset = nVirtualCharOffset Then
								oEP.Insert(sText)
							Else
								oEP.Insert(Space(nVirtualCharOffset - nLineCharOffset) & sText)
								' Only in the padded case is the selection moved to the edit
								' point, which EditPoint.Insert leaves just after the inserted
								' text.
								Call oDoc.Selection.MoveToPoint(oEP)
							End If
						Finally
							GlobalTypes.g_dteMain.UndoContext.Close()
						End Try
					End If
				End If

			Catch oEx As Utility.SyvoRixException
				'Just throw so we don't display it twice
				Throw
			Catch ex As Exception
				Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrMcpBuffers.PasteBuffer", ex)
			End Try

		End Sub

		''' <summary>
		''' Opens the buffer dialog with the DTE, the current-user settings and the database code.
		''' </summary>
		Private Sub ShowMCPB()

			Try


				Dim oDlg As CDialogs

				oDlg = New CDialogs
				' The dialog is initialised and shown only if InsureDbOpened reports success;
				' otherwise the command ends silently.
				If GlobalTypes.g_oDbServer.InsureDbOpened(False) Then
					oDlg.Init(GlobalTypes.g_dteMain, GlobalTypes.g_oAppSettings_HKCU, GlobalTypes.g_oDbServer.gDbCode)
					oDlg.ShowMCPBuffers()
				End If
				oDlg = Nothing

			Catch oEx As Utility.SyvoRixException
				'Just throw so we don't display it twice
				Throw
			Catch ex As Exception
				Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrMcpBuffers.ShowMCPB_t", ex)
			End Try

		End Sub
#End Region

	End Class

End Namespace
