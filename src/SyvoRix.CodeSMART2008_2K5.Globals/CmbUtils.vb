' Builds and queries the IDE's command bar UI for the add-in: named commands, popup menus and
' buttons, reusing what is already present rather than adding duplicates. AddCommand and AddButton
' both look up the command through GetCommandByName, which also hands back the command's current
' key binding through its ByRef argument, so an existing shortcut is kept. Popups are matched by
' accessible name with '&' accelerators stripped, and buttons are matched by caption. The
' control-to-command helpers map a bar control back to its command and drop commands that do not
' belong to the given add-in. Most failures are swallowed or reported through Utils message calls
' instead of propagating.
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART2008_2K5.Utility

Public Class CmbUtils

	''' <summary>
	''' Adds a popup menu to the applicable parent commandbar.
	'''	Position variable could be very important to display the appearance order of different popup menus.
	''' </summary>
	Public Shared Function AddPopupMenu(ByVal oDTE As EnvDTE.DTE, ByVal ParentCommandbar As CommandBar, ByVal PopupName As String, Optional ByVal Tag As String = "", Optional ByVal BeginGroup As Boolean = False, Optional ByVal Position As Integer = 0) As CommandBar
		' Stays Nothing, and is returned as Nothing, when ParentCommandbar is Nothing or when both
		' lookup and creation fail.
		Dim NewPopupMenu As CommandBar = Nothing
		' Tells the error handler whether the failure came from creating the popup or from finding
		' it, so the right message is chosen.
		Dim Created As Boolean
		Dim PopupPosition As Integer

		Created = False
		PopupPosition = Position
		If ParentCommandbar Is Nothing Then Return Nothing

		' No error windows at all!
		Try
			For Each entryX As CommandBarControl In ParentCommandbar.Controls
				' Captions keep '&' accelerators but the accessible name does not, so the name is
				' stripped before comparing; for example '&Tools' is compared as 'Tools'.
				If entryX.accName.Equals(PopupName.Replace("&", "")) Then
					NewPopupMenu = CType(entryX, CommandBarPopup).CommandBar
					' A popup found disabled is re-enabled so that it shows again.
					If NewPopupMenu.Enabled = False Then NewPopupMenu.Enabled = True

					Exit For
				End If
			Next

			If NewPopupMenu Is Nothing Then
				' Position 0 means append: with 5 controls on the parent, the popup goes to
				' position 6.
				If PopupPosition = 0 Then PopupPosition = ParentCommandbar.Controls.Count() + 1
				Created = True

				NewPopupMenu = oDTE.Commands.AddCommandBar(PopupName, EnvDTE.vsCommandBarType.vsCommandBarTypeMenu, ParentCommandbar, PopupPosition)
				' BeginGroup is applied afterwards by finding the new control by caption; a
				' failure there is ignored, so the popup is still returned.
				If BeginGroup = True Then
					Try
						For Each entryX As CommandBarControl In ParentCommandbar.Controls
							If entryX.Caption.Equals(PopupName) Then
								entryX.BeginGroup = BeginGroup

								Exit For
							End If
						Next
					Catch
					End Try
				End If
			End If

		Catch ex As Exception
			If Created = True Then
				Utils.MyExceptionMessage("Error while creating popup menu: " + PopupName + " (in '" + ParentCommandbar.Name + "', position " + CStr(PopupPosition) + ").", ex)
			Else
				Utils.MyExceptionMessage("Error while retrieving popup menu: " + PopupName + " (in '" + ParentCommandbar.Name + "', position " + CStr(PopupPosition) + ").", ex)
			End If
		End Try

		Return NewPopupMenu
	End Function

	''' <summary>
	''' Adds a command to the approppriate Commands collection if not already there.
	''' </summary>
	Public Shared Function AddCommand(ByVal oDTE As EnvDTE.DTE, ByVal oAddin As EnvDTE.AddIn, ByVal CommandName As String, ByVal Caption As String, ByVal ToolTip As String, Optional ByVal ImageIndex As EResImage = EResImage.eciNone, Optional ByVal ShortcutString As String = "") As EnvDTE.Command
		Dim NewCommand As EnvDTE.Command = Nothing
		Dim Shortcut As String = ShortcutString
	
		Try
			' Reuses the command if it is already registered; in that case Shortcut is overwritten
			' with its current binding, and an existing binding is left untouched.
			NewCommand = GetCommandByName(oDTE, oAddin, CommandName, Shortcut)
			If NewCommand Is Nothing Then
				' Only new commands get a binding; the status is supported plus enabled, and a
				' failure to bind is ignored, so the command is still returned.
				NewCommand = oDTE.Commands.AddNamedCommand(oAddin, CommandName, Caption, ToolTip, False, ImageIndex, Nothing, EnvDTE.vsCommandStatus.vsCommandStatusSupported + EnvDTE.vsCommandStatus.vsCommandStatusEnabled)
				If (Not Shortcut Is Nothing) AndAlso (Shortcut.Length > 0) Then
					Try
						' The 'Global::' scope prefix is added, so 'Ctrl+Shift+F' becomes
						' 'Global::Ctrl+Shift+F'.
						NewCommand.Bindings = "Global::" + Shortcut
					Catch
					End Try
				End If
			End If

		Catch ex As Exception
			Utils.ExceptionMessage("Exception when adding command: " + CommandName, ex)
		End Try

		Return NewCommand
	End Function

	''' <summary>
	''' 	Adds a new button to a given parent commandbar at the desired Position.
	'''	Position variable might be very important depending on plenty of circumstances.
	''' </summary>
	Public Shared Function AddButton(ByVal oDTE As EnvDTE.DTE, ByVal oAddin As EnvDTE.AddIn, ByVal ParentCommandbar As CommandBar, ByVal CommandName As String, ByVal Caption As String, ByVal ToolTip As String, Optional ByVal ImageIndex As EResImage = EResImage.eciNone, Optional ByVal Tag As String = "", Optional ByVal BeginGroup As Boolean = False, Optional ByVal ButtonStyle As MsoButtonStyle = MsoButtonStyle.msoButtonIconAndCaption, Optional ByVal ShortcutString As String = "", Optional ByVal Position As Integer = 0, Optional ByVal AcceptSimilars As Boolean = False, Optional ByVal OlderCaption As String = Nothing) As CommandBarButton
		Dim NewCommandBarButton As CommandBarButton
		Dim NewCommand As EnvDTE.Command
		Dim ButtonPosition As Integer
		Dim Shortcut As String = ShortcutString

		If ParentCommandbar Is Nothing Then Return Nothing

		' The command must already be registered, for instance through AddCommand; otherwise no
		' button is made and Nothing is returned.
		NewCommand = GetCommandByName(oDTE, oAddin, CommandName, Shortcut)
		If NewCommand Is Nothing Then Return Nothing

		NewCommandBarButton = Nothing
		' Unless similar buttons are accepted, an existing control with the same caption stops the
		' method, and so does one with OlderCaption, which is first renamed to Caption; Nothing is
		' returned instead of the existing button.
		If AcceptSimilars = False Then
			Dim Exists As Boolean = False
			For Each entryX As CommandBarControl In ParentCommandbar.Controls
				If entryX.Caption = Caption Then
					' The same previous Caption
					Exists = True
					Exit For
				ElseIf OlderCaption IsNot Nothing Then
					If entryX.Caption = OlderCaption Then
						' An older Caption
						Try
							entryX.Caption = Caption
						Catch
						End Try

						Exists = True
						Exit For
					End If
				End If

			Next
			If Exists Then Exit Function
		End If

		ButtonPosition = Position
		' Same append rule as for popups: 0 puts the button after the last control.
		If ButtonPosition = 0 Then ButtonPosition = ParentCommandbar.Controls.Count() + 1
		Try
			NewCommandBarButton = NewCommand.AddControl(ParentCommandbar, ButtonPosition)
		Catch ex As Exception
			Utils.ExceptionMessage("Exception when mounting button: " + Caption + " on commandbar: " + ParentCommandbar.Name, ex)
		End Try

		If NewCommandBarButton IsNot Nothing Then
			With NewCommandBarButton
				.Caption = Caption
				.TooltipText = ToolTip
				.Style = ButtonStyle
				.BeginGroup = BeginGroup
				' Uses the caller's ShortcutString, not the Shortcut variable that
				' GetCommandByName overwrote; ShortcutText only sets the text displayed beside the
				' caption.
				If ShortcutString.Length > 0 Then
					Try
						' Updates the keystroke shortcut
						.ShortcutText = ShortcutString
					Catch
					End Try
				End If
				' Only positive image indexes set a picture on the button.
				If ImageIndex > 0 Then CbrButtonInitializer.SetCommandBarButtonImage(NewCommandBarButton, ImageIndex)
			End With
		End If

		Return NewCommandBarButton
	End Function

	Private Shared Function GetCommandByName(ByVal dteX As EnvDTE.DTE, ByVal addinX As EnvDTE.AddIn, ByVal CommandName As String, ByRef ShortcutString As String) As EnvDTE.Command
		' No error windows at all!
		On Error Resume Next

		' Add-in commands are named '<ProgID>.<CommandName>'; under On Error Resume Next a failing
		' lookup leaves entryX as Nothing.
		Dim entryX As EnvDTE.Command = dteX.Commands.Item(addinX.ProgID + "." + CommandName)
		If (Not entryX Is Nothing) Then
			' Retrieves the existing keyboard shortcut (if any)
			Dim bindingsArray As System.Array = entryX.Bindings
			' Only the first binding is read. For 'Global::Ctrl+K', the text after the last '::'
			' gives 'Ctrl+K'; bindings in other scopes keep their scope prefix.
			ShortcutString = CType(bindingsArray.GetValue(0), String)
			If ShortcutString.Length > 0 Then
				If ShortcutString.LastIndexOf("Global::") > -1 Then ShortcutString = ShortcutString.Substring(ShortcutString.LastIndexOf("::") + 2)
			End If
		End If

		Return entryX

	End Function

	Public Shared Function GetCommandFromControl(ByVal dteX As EnvDTE.DTE, ByVal addinX As EnvDTE.AddIn, ByVal entryX As CommandBarControl) As EnvDTE.Command
		' No error windows at all!
		On Error Resume Next

		Dim CommandName As String = ""
		Dim Guid As String = ""
		Dim Id As Integer = 0

		' CommandInfo yields the control's command Guid and Id, which are used to fetch the
		' command; when an add-in is given, commands whose name does not start with its ProgID
		' give Nothing.
		dteX.Commands.CommandInfo(entryX, Guid, Id)
		Dim cmdX As EnvDTE.Command = dteX.Commands.Item(Guid, Id)
		If (Not cmdX Is Nothing) Then
			If (Not addinX Is Nothing) AndAlso (Not cmdX.Name.StartsWith(addinX.ProgID)) Then
				cmdX = Nothing
			End If
		End If

		Return cmdX

	End Function

	Public Shared Function GetCommandNameFromControl(ByVal dteX As EnvDTE.DTE, ByVal addinX As EnvDTE.AddIn, ByVal entryX As CommandBarControl) As String
		' No error windows at all!
		On Error Resume Next

		Dim CommandName As String = ""
		Dim Guid As String = ""
		Dim Id As Integer = 0

		dteX.Commands.CommandInfo(entryX, Guid, Id)
		Dim cmdX As EnvDTE.Command = dteX.Commands.Item(Guid, Id)
		If (Not cmdX Is Nothing) Then
			If (Not addinX Is Nothing) Then
				If cmdX.Name.StartsWith(addinX.ProgID) Then
					' Strips '<ProgID>.', so 'MyAddin.Connect.Find' gives 'Find'; a command from
					' another source, or any error, gives an empty string, and with no add-in the
					' full name is returned.
					CommandName = cmdX.Name.Substring((addinX.ProgID + ".").Length)
				End If
			Else
				CommandName = cmdX.Name
			End If
		End If

		Return CommandName

	End Function

	Public Shared Sub ShowPopup(ByVal commandbarX As CommandBar)
		commandbarX.ShowPopup()
	End Sub

	Public Shared Function GetPopupMenu(ByVal ParentCommandbar As CommandBar, ByVal PopupName As String) As CommandBar
		Dim NewPopupMenu As CommandBar = Nothing

		' Uses the same '&'-stripped accessible-name match as AddPopupMenu but never creates
		' anything; returns Nothing when the popup is absent.
		For Each entryX As CommandBarControl In ParentCommandbar.Controls
			If entryX.accName.Equals(PopupName.Replace("&", "")) Then
				NewPopupMenu = CType(entryX, CommandBarPopup).CommandBar
				Exit For
			End If
		Next
		Return NewPopupMenu
	End Function

	''' <summary>
	''' Returns the command bar of this exact name; a missing one is made as a popup bar when
	''' CreateIfMissing is set, else Nothing is returned.
	''' </summary>
	Public Shared Function GetCommandbar(ByVal oDTE As EnvDTE.DTE, ByVal Name As String, ByVal CreateIfMissing As Boolean) As CommandBar
		' Top-level bars are matched by exact, case-sensitive name; a bar created here is a popup
		' with no parent, at position 1.
		For Each CmbX As CommandBar In CType(oDTE.CommandBars, CommandBars)
			If CmbX.Name.Equals(Name) Then Return CmbX
		Next
		If Not CreateIfMissing Then Return Nothing
		Return CType(oDTE.Commands.AddCommandBar(Name, EnvDTE.vsCommandBarType.vsCommandBarTypePopup, Nothing, 1), CommandBar)
	End Function

End Class
