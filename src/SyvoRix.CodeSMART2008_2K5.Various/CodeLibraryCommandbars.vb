' Registers the Code Library explorer's commands with the development environment through
' CmbUtils, then places buttons for the same commands on the explorer's own command bar. The
' constructor stores the DTE and add-in objects, and both setup methods pass them to every
' CmbUtils call. Each command is keyed by a name constant from SpecificCommands and carries a
' caption, tooltip and optional image. The two setup methods repeat the same list, so a command
' added or renamed in one must be matched in the other.
#Region " Imports "

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports EnvDTE

#End Region

Friend Class CodeLibraryCommandbars

#Region " Private Members "

	''' <summary>
	''' Set once in the constructor and never replaced; they are only forwarded to CmbUtils.
	''' </summary>
	Private m_dteMain As DTE
	Private m_addInMain As AddIn

#End Region

#Region " Constructor "

	Public Sub New(ByVal DteObject As DTE, ByVal AddInObject As AddIn)
		m_dteMain = DteObject
		m_addInMain = AddInObject
	End Sub

#End Region

#Region " Public Methods "

	Public Sub UISetup_AddCommands()

		' Adds all required commands for the Code Library explorer

		CmbUtils.AddCommand(m_dteMain, m_addInMain, SpecificCommands.NewFolder, "New &Folder", "Create a new folder", EResImage.eciCodeLibraryFolder, "")
		CmbUtils.AddCommand(m_dteMain, m_addInMain, SpecificCommands.NewItem, "New Code &Item", "Create a new code item", EResImage.eciCodeLibraryItem, "")
		' The image argument is left out here and for Copy to Clipboard, Rename and Change Split
		' Style, so CmbUtils gets that parameter's default value.
		CmbUtils.AddCommand(m_dteMain, m_addInMain, SpecificCommands.InsertInCode, "&Insert Item in Code", "Insert current item in the code window", , "")
		CmbUtils.AddCommand(m_dteMain, m_addInMain, SpecificCommands.InsertIterativeCode, "Insert I&terative Code Item", "Opens the 'Iterative Code Inserter' dialog box", EResImage.eciCustomCodeInsert, "")
		CmbUtils.AddCommand(m_dteMain, m_addInMain, SpecificCommands.CopyToClipboard, "&Copy to Clipboard", "Copy the current item code to Clipboard", , "")
		CmbUtils.AddCommand(m_dteMain, m_addInMain, SpecificCommands.Rename, "Rena&me", "Rename item", , "")
		CmbUtils.AddCommand(m_dteMain, m_addInMain, SpecificCommands.Delete, "&Delete", "Delete item", EResImage.eciDelete, "")
		CmbUtils.AddCommand(m_dteMain, m_addInMain, SpecificCommands.Refresh, "&Refresh", "Refresh the code library", EResImage.eciRefresh, "")
		CmbUtils.AddCommand(m_dteMain, m_addInMain, SpecificCommands.ChangeSplit, "Change Split St&yle", "Change Split Style", , "")

	End Sub

	''' <summary>
	''' The NewItem caption here is "New &amp;Item", shorter than the "New Code &amp;Item" used when
	''' the command is registered.
	''' </summary>
	Public Sub UISetup_AddCommandbars()

		' Adds all required command bars for the Code Library explorer

		Dim cbrCodeLib As Microsoft.VisualStudio.CommandBars.CommandBar

		' This literal is the same text as CMB_CodeLibrary in SpecificCommands, so the two must
		' change together.
		cbrCodeLib = CmbUtils.GetCommandbar(m_dteMain, "Code Library Explorer - by CodeSMART", True)

		' Without a bar there is nothing to attach buttons to, so the method returns and adds no
		' buttons.
		If cbrCodeLib Is Nothing Then
			Exit Sub
		End If

		CmbUtils.AddButton(m_dteMain, m_addInMain, cbrCodeLib, SpecificCommands.NewFolder, "New &Folder", "Create a new folder", EResImage.eciCodeLibraryFolder, "")
		CmbUtils.AddButton(m_dteMain, m_addInMain, cbrCodeLib, SpecificCommands.NewItem, "New &Item", "Create a new item", EResImage.eciCodeLibraryItem, "")
		CmbUtils.AddButton(m_dteMain, m_addInMain, cbrCodeLib, SpecificCommands.InsertInCode, "&Insert Item in Code", "Insert current item in the code window", , "", True)
		CmbUtils.AddButton(m_dteMain, m_addInMain, cbrCodeLib, SpecificCommands.InsertIterativeCode, "Insert I&terative Code Item", "Opens the 'Iterative Code Inserter' dialog box", EResImage.eciCustomCodeInsert, "")
		CmbUtils.AddButton(m_dteMain, m_addInMain, cbrCodeLib, SpecificCommands.CopyToClipboard, "&Copy to Clipboard", "Copy the current item code to Clipboard", , "")
		CmbUtils.AddButton(m_dteMain, m_addInMain, cbrCodeLib, SpecificCommands.Rename, "Rena&me", "Rename item", , "", True)
		CmbUtils.AddButton(m_dteMain, m_addInMain, cbrCodeLib, SpecificCommands.Delete, "&Delete", "Delete item", EResImage.eciDelete, "")
		CmbUtils.AddButton(m_dteMain, m_addInMain, cbrCodeLib, SpecificCommands.Refresh, "&Refresh", "Refresh the code library", EResImage.eciRefresh, "", True)
		CmbUtils.AddButton(m_dteMain, m_addInMain, cbrCodeLib, SpecificCommands.ChangeSplit, "Change Split St&yle", "Change Split Style", , "", True)

	End Sub

	''' <summary>
	''' Has no body, so calling it has no effect.
	''' </summary>
	Public Sub Shutdown()

	End Sub

#End Region

End Class
