' Drives a dialog that generates a strongly typed collection class and either inserts it into the
' active code document or writes it to a new file in the project. Init must run before the form is
' shown, because the event handlers rely on the fields it fills. It stores the host, settings and
' database objects and checks the insertion point. It then picks the line where code will go and
' restores checkbox and combo choices from the user settings. While the user types, the
' text-change handlers derive the collection name from the base name and revalidate to enable
' Insert. cmdInsert_Click closes the form and opens an undo context, then has a language-specific
' generator build the code and places it at the chosen line or in a new file beside the active
' one.
Imports EnvDTE
Imports SolvaRen
Imports AxCsNamingStandardsNet2K3
Imports SyvoRix.CodeSMART2008_2K3.Globals


Partial Friend Class StronglyTypedCollection

	Inherits System.Windows.Forms.Form
	' Local vars
	'** Can be used to access to workspaces definition (directly without DAO controls)
	
	Public Function Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject As SolvaRen.CAppSettings, ByVal AppSettingsHKLMObject As SolvaRen.CAppSettings, ByVal StdNamesObject As CNameBuilder, ByVal oDBPers As DAO.Database, ByVal oDBTeam As DAO.Database, ByVal oWorkspace As DAO.Workspace, ByVal iTimes As Integer) As Boolean
		' Init returns False when the insertion point is rejected or the cursor is in an enum or
		' struct; the Exit Function paths also return False, the Boolean default.
		Dim sLanguage As String = ""
		Dim ccCurrent As EnvDTE.CodeClass
		Dim cnCurrent As EnvDTE.CodeNamespace
		Dim oCodeType As EnvDTE.CodeType
		Dim cmesCurrent As EnvDTE.CodeElement
        Dim oDTESupp As New CDTESupport
        Dim oGlobalSupp As New CSuppGlobal

		' The fields are stored first because CheckInsertionPoint and every later step read
		' m_DteMain and the settings objects.
		m_iTimes = iTimes
		m_DteMain = DTEObject
		m_addinMain = AddinObject
		m_oAppSettings_HKCU = AppSettingsObject
		m_oAppSettings_HKLM = AppSettingsHKLMObject
		m_oStdNames = StdNamesObject
		m_DBPers = oDBPers
		m_DBTeam = oDBTeam
		m_Workspace = oWorkspace
		
		' CheckInsertionPoint fills m_tdX, oCodeType and m_CodeNamespace by reference; a False
		' result ends Init before any control is loaded.
		If Globals_Local.CheckInsertionPoint(m_DteMain.ActiveDocument, m_tdX, oCodeType, m_CodeNamespace, True, False, True) = False Then Return False
		If Not oCodeType Is Nothing Then
			' Only enum and struct types are refused; any other enclosing type is kept in
			' m_CodeType for the namespace lookup in cmdInsert_Click.
			Select Case oCodeType.Kind
				Case EnvDTE.vsCMElement.vsCMElementEnum, EnvDTE.vsCMElement.vsCMElementStruct
					MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
					Return False
			End Select
			m_CodeType = oCodeType
		End If

		Dim itemsCurrent As System.Array
		Dim projCurrent As Project
		Try
			' Takes the first project selected in the solution, else the solution's first project
			' (DTE collections start at 1); any exception, such as an empty solution, ends Init
			' with False.
			itemsCurrent = m_DteMain.ActiveSolutionProjects
			If itemsCurrent.Length > 0 Then
				projCurrent = itemsCurrent.GetValue(0)
			Else
				projCurrent = m_DteMain.Solution.Projects.Item(1)
			End If
		Catch ex As Exception
			projCurrent = Nothing
			Exit Function
		End Try
		If Utils.IsProjLangOK(projCurrent, False) = False Then Exit Function
		sLanguage = projCurrent.CodeModel.Language

		m_eLanguageType = Utils.GetActiveDocumentLanguageType(m_DteMain)

		Try
			' Re-reads the text document from the active document; if the cast fails, m_tdX is
			' Nothing, the document stays not OK and Insert stays disabled.
			m_tdX = CType(m_DteMain.ActiveDocument.Object("TextDocument"), TextDocument)
		Catch ex As Exception
			m_tdX = Nothing
		End Try
		m_bDocumentOK = False
		m_bReadOnly = False
		m_line = 1
		If Not m_tdX Is Nothing Then
			m_bDocumentOK = oDTESupp.IsDocLangOK(m_tdX.Parent, EDocLanguage.dlCsharp)
			If m_bDocumentOK = True Then
				' A document that can't be modified keeps m_bReadOnly True, which ValidateEntries
				' uses to keep Insert disabled.
				m_bReadOnly = Not oGlobalSupp.CanModifySingleDocument(m_tdX.Parent)
				If (m_bReadOnly = False) Then
					Try
						cmesCurrent = oGlobalSupp.CEFP(m_DteMain.ActiveDocument)
					Catch ex As Exception
						cmesCurrent = Nothing
					End Try
					If Not cmesCurrent Is Nothing Then
						Try
							' An exception while reading Kind is swallowed, leaving both variables
							' Nothing so the document end is used.
							Select Case cmesCurrent.Kind
								Case EnvDTE.vsCMElement.vsCMElementClass, EnvDTE.vsCMElement.vsCMElementModule
									ccCurrent = cmesCurrent
								Case EnvDTE.vsCMElement.vsCMElementNamespace
									cnCurrent = cmesCurrent
								Case Else
									ccCurrent = Nothing
									cnCurrent = Nothing
							End Select
						Catch ex As Exception
						End Try
						If Not ccCurrent Is Nothing Then
							m_line = ccCurrent.EndPoint.Line - 1
						ElseIf Not cnCurrent Is Nothing Then
							m_line = cnCurrent.EndPoint.Line - 1
						Else
							m_line = m_tdX.EndPoint.Line
						End If
					Else
						m_line = m_tdX.Selection.ActivePoint.Line
					End If
				End If
			End If
		End If

        ' Each option restores its last saved value under S_REG_KEY; the third argument is the
        ' default when nothing is stored, so nested enumerator, comments and region start checked.
        With m_oAppSettings_HKCU
            chkNestedEnumerator.Checked = .GetSetting(S_REG_KEY, "NestedEnumerator", 1)
            chkImplementValidations.Checked = .GetSetting(S_REG_KEY, "ImplementValidation", 0)
            chkOnSet.Checked = .GetSetting(S_REG_KEY, "ImplementOnSet", 0)
            chkOnInsert.Checked = .GetSetting(S_REG_KEY, "ImplementOnInsert", 0)
            chkOnRemove.Checked = .GetSetting(S_REG_KEY, "ImplementOnRemove", 0)
            chkOnClear.Checked = .GetSetting(S_REG_KEY, "ImplementOnClear", 0)
            chkOnValidate.Checked = .GetSetting(S_REG_KEY, "ImplementOnValidate", 0)
            chkOnGet.Checked = .GetSetting(S_REG_KEY, "ImplementOnGet", 0)
            chkSerializable.Checked = .GetSetting(S_REG_KEY, "Serializable", 0)
            chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateComments", 1)
            chkEncloseTheInsertedTextInARegion.Checked = .GetSetting(S_REG_KEY, "EncloseInRegion", 1)
            chkNewFile.Checked = .GetSetting(S_REG_KEY, "CodeInNewFile", 0)
        End With

        ' The direct call derives the collection name and runs ValidateEntries even when the text
        ' was already "MyItem" and TextChanged would not fire.
        txtBaseName.Text = "MyItem"
        txtBaseName_TextChanged(Nothing, New System.EventArgs)

        Dim itemsComboBox As ComboBox.ObjectCollection
        itemsComboBox = cmbModifiers.Items
        itemsComboBox.Clear()
        ' The modifier list, saved index and region caption follow the active file's code model
        ' language; a language matching neither branch leaves the combo empty.
        Select Case m_DteMain.ActiveDocument.ProjectItem.FileCodeModel.Language
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                itemsComboBox.Add("Public")
                itemsComboBox.Add("Friend")
                itemsComboBox.Add("Protected")
                itemsComboBox.Add("Protected Friend")
                itemsComboBox.Add("Private")
                cmbModifiers.SelectedIndex = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "VBModifier", 0)
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                itemsComboBox.Add("public")
                itemsComboBox.Add("internal")
                itemsComboBox.Add("protected")
                itemsComboBox.Add("protected internal")
                itemsComboBox.Add("private")
                cmbModifiers.SelectedIndex = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CSModifier", 0)
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
        End Select
        itemsComboBox = Nothing

        Dim itemsCombo As ComboBox.ObjectCollection
        itemsCombo = cmbBaseClass.Items
        itemsCombo.Clear()
        ' Index 0 later makes the generator use "List"; any other index makes it use "Dictionary".
        itemsCombo.Add("System.Collections.CollectionBase")
        itemsCombo.Add("System.Collections.DictionaryBase ")
        cmbBaseClass.SelectedIndex = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "BaseClass", 0)
        itemsCombo = Nothing

        ' Runs the same update that chkImplementValidations_CheckedChanged triggers, now that
        ' every checkbox is restored.
        CheckValidations()

		' The window position is restored last, after the controls are filled.
		m_oFormRestore = New Globals.FormRestore(m_oAppSettings_HKCU, m_DteMain)
		m_oFormRestore.GetPosition(Me)

		Return True
	End Function

	Private Sub txtBaseName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBaseName.TextChanged
		On Error Resume Next
		' Until the user types a collection name of their own, it follows the base name plus
		' S_SUFFIX.
		If m_bCollectionNameEdited = False Then
			txtCollectionName.Text = txtBaseName.Text & S_SUFFIX
		End If
		ValidateEntries()
	End Sub
	Private Sub txtCollectionName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCollectionName.TextChanged
		On Error Resume Next
		' The flag clears again once the text equals base name plus suffix, so following resumes;
		' the assignment made by txtBaseName_TextChanged also lands here with the flag False.
		If txtCollectionName.Text <> txtBaseName.Text & S_SUFFIX Then
			m_bCollectionNameEdited = True
		Else
			m_bCollectionNameEdited = False
		End If
		ValidateEntries()
	End Sub
	''' <summary>
	''' Looks only at the last character: "Class" gives "Classes", "Entry" gives "Entries", "Item"
	''' gives "Items", and an empty string is returned unchanged.
	''' </summary>
	Private Function GetPlural(ByVal sInput As String) As String
		If sInput.Length = 0 Then Return sInput
		Select Case sInput.Substring(sInput.Length - 1, 1)
			Case "s"
				Return sInput & "es"
			Case "y"
				Return sInput.Substring(0, sInput.Length - 1) & "ies"
		End Select
		Return sInput & "s"
	End Function
	Private Sub chkImplementValidations_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImplementValidations.CheckedChanged
		CheckValidations()
	End Sub
	Private Function ValidateEntries() As Boolean
		Dim bEntriesAreValid As Boolean
		bEntriesAreValid = True
		' Entries fail when either name is blank after trimming, or when both match ignoring case
		' and surrounding spaces, such as "Item" and " item ".
		If txtBaseName.Text.Trim.Length = 0 Then
			bEntriesAreValid = False
		End If
		If txtCollectionName.Text.Trim.Length = 0 Then
			bEntriesAreValid = False
		End If
		If txtBaseName.Text.Trim.ToLower.Equals(txtCollectionName.Text.Trim.ToLower) Then
			bEntriesAreValid = False
		End If
		' Invalid input clears the cached m_sCode.
		If bEntriesAreValid = False Then
			m_sCode = ""
		End If
		' Insert is enabled only when the names pass and Init accepted a writable document of the
		' checked language.
		cmdInsert.Enabled = bEntriesAreValid And m_bDocumentOK And Not m_bReadOnly
		CheckValidations()
		Return bEntriesAreValid
	End Function
	Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
		Dim uc As CUndoContext

		Try
			' Each name goes through ControlTextIsValid; a rejection moves focus to that box and
			' keeps the dialog open, and an exception silently aborts.
			If Globals_Local.ControlTextIsValid(txtBaseName.Text, True) = False Then
				txtBaseName.Focus()
				Exit Sub
			End If
		Catch
			Exit Sub
		End Try
		Try
			If Globals_Local.ControlTextIsValid(txtCollectionName.Text, True) = False Then
				txtCollectionName.Focus()
				Exit Sub
			End If
		Catch
			Exit Sub
		End Try
        Dim oGlobalSupp As New CSuppGlobal
		' m_iTimes is the count passed to Init; a positive value shows a warning before insertion
		' goes ahead.
		If m_iTimes > 0 Then
		oGlobalSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
		End If
		Dim epEnd As EditPoint
		Dim tsCurrent As TextSelection
		' Display here a warning if needed
		Dim sCollectionDefinition As String
		sCollectionDefinition = ""

		' When m_bAskForParent is set, answering No leaves the dialog open and inserts nothing.
		If m_bAskForParent Then
			If MsgBox(S_ASK_PARENT, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "CodeSMART") = MsgBoxResult.No Then
				Exit Sub
			End If
		End If
		' From here on the dialog is closed, so failures below are reported by message box or end
		' silently.
		Me.Close()

		Try
			' Every edit below goes into one undo context, closed in Finally, so a single undo
			' reverts the insertion.
			uc = New CUndoContext
			uc.Init(m_DteMain)
			uc.OpenContext("Insert strongly typed collection class")
			'-- Undo context definition
			If ValidateEntries() = False Then Exit Sub

            Dim sFileExtension As String
            Dim sNamespace As String

            sFileExtension = ""
            sNamespace = ""
            'Determine the namespace of the object
            Try
                ' The namespace comes from CheckInsertionPoint if set, else from the enclosing
                ' type when its parent is a namespace; otherwise, or on error, it is empty.
                If (Not m_CodeNamespace Is Nothing) Then
                    sNamespace = m_CodeNamespace.Name
                ElseIf (TypeName(m_CodeType.Parent) = "CodeNamespace") Then
                    sNamespace = m_CodeType.Namespace.Name
                End If
            Catch ex As Exception
                sNamespace = ""
            End Try

            Dim language As String
            language = m_tdX.Parent.ProjectItem.FileCodeModel.Language

            ' Both branches pass identical arguments; only the generator class and extension
            ' differ, and a language matching neither leaves the definition and extension empty.
            If language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                Dim oCodeGen As New CGenerateVBCode(m_oStdNames, txtBaseName.Text, txtCollectionName.Text, cmbModifiers.Text, _
                    cmbBaseClass.Text, chkNestedEnumerator.Checked, chkImplementValidations.Checked, chkOnSet.Checked, chkOnInsert.Checked, chkOnClear.Checked, _
                    chkOnRemove.Checked, chkOnValidate.Checked, chkOnGet.Checked, chkGenerateComments.Checked, chkEncloseTheInsertedTextInARegion.Checked, _
                    chkSerializable.Checked, IIf(cmbBaseClass.SelectedIndex = 0, "List", "Dictionary").ToString(), chkNewFile.Checked, sNamespace)
                sCollectionDefinition = oCodeGen.GetCode()
                oCodeGen = Nothing
                sFileExtension = ".vb"
            ElseIf language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" Then
                Dim oCodeGen As New CGenerateCSCode(m_oStdNames, txtBaseName.Text, txtCollectionName.Text, cmbModifiers.Text, _
                    cmbBaseClass.Text, chkNestedEnumerator.Checked, chkImplementValidations.Checked, chkOnSet.Checked, chkOnInsert.Checked, chkOnClear.Checked, _
                    chkOnRemove.Checked, chkOnValidate.Checked, chkOnGet.Checked, chkGenerateComments.Checked, chkEncloseTheInsertedTextInARegion.Checked, _
                    chkSerializable.Checked, IIf(cmbBaseClass.SelectedIndex = 0, "List", "Dictionary").ToString(), chkNewFile.Checked, sNamespace)
                sCollectionDefinition = oCodeGen.GetCode()
                oCodeGen = Nothing
                sFileExtension = ".cs"
            End If

            If (chkNewFile.Checked = False) Then
                '------------------------------------------
                '-- Insert the code, format it afterwise
                '------------------------------------------
                'Create two nearly identical edit points pointing to the insertion line
                epEnd = m_tdX.EndPoint.CreateEditPoint
                ' The code is appended at the end of line m_line; epStart is set to column 1 so
                ' SmartFormat covers that line through the end of the inserted text.
                epEnd.MoveToLineAndOffset(m_line, 1)
                Dim epStart As EditPoint
                epStart = epEnd.CreateEditPoint
                'Move one of the edit points to the end of the line
                epEnd.EndOfLine()
                'Insert the code at the end of that line
                epEnd.Insert(sCollectionDefinition)
                'Format the code that lies between the two edit points
                epStart.MoveToLineAndOffset(m_line, 1)
                epStart.SmartFormat(epEnd)
                'Put the TextSelection back to the beginning of the inserted code
                tsCurrent = m_tdX.Selection
                ' The caret returns to the start of line m_line and the view is centred on it.
                tsCurrent.MoveToLineAndOffset(m_line, 1, False)
                tsCurrent.ActivePoint.TryToShow(EnvDTE.vsPaneShowHow.vsPaneShowCentered)
            Else
                '------------------------------------
                '-- Insert in new document
                '------------------------------------
                Dim oFileNameOrig As New IO.FileInfo(m_tdX.Parent.ProjectItem.FileNames(1))
                Dim sFileName As String
                sFileName = txtCollectionName.Text & sFileExtension
                Dim sOutFile As String
                ' The new file sits in the active file's folder, named after the collection with
                ' the language extension; an existing file aborts with a message and is never
                ' overwritten.
                sOutFile = oFileNameOrig.DirectoryName & "\" & sFileName
                If System.IO.File.Exists(sOutFile) = True Then
                    MsgBox("There is already a '" & sFileName & "' file on disk." & _
                        System.Environment.NewLine & "(" & sOutFile & ")", MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Sub
                End If
                Dim oSI As System.IO.TextWriter = Nothing
                Try
                    'Create a file from the custom code
                    oSI = New IO.StreamWriter(sOutFile)
                    oSI.Write(sCollectionDefinition)
                Finally
                    ' Finally closes the writer even if Write throws, so the file is flushed and
                    ' released before AddFromFile reads it.
                    If (Not (oSI Is Nothing)) Then
                        oSI.Close()
                    End If
                End Try
                '-- Add file to project
                Dim oProjItem As EnvDTE.ProjectItem
                ' Adding to the collection that holds the active item puts the new file beside it
                ' in the project.
                oProjItem = m_tdX.Parent.ProjectItem.Collection.AddFromFile(sOutFile)
                '-- Indent the created file
                Dim oWin As EnvDTE.Window
                oWin = oProjItem.Open(EnvDTE.Constants.vsViewKindPrimary)
                Dim oTDNew As EnvDTE.TextDocument
                oTDNew = CType(oProjItem.Document.Object("TextDocument"), EnvDTE.TextDocument)
                ' The whole new file is formatted before its window is brought to the front.
                oTDNew.StartPoint.CreateEditPoint.SmartFormat(oTDNew.EndPoint)
                oWin.Activate()
            End If
            '-- End of undo context
		Catch ex As Exception
			' Any exception is reported here, and Finally still closes the undo context.
			Utils.ExceptionMessage("Exception while inserting the collection class.", ex)
		Finally
			uc.CloseContext()
			uc = Nothing
		End Try
	End Sub
	Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim oGlobalSupp As New CSuppGlobal
		'-- Initializes help
		oGlobalSupp.InitHtmlHelp()
		'-- Display the form's help topic
		Try
            ' ShowTopic opens the page for this dialog within the help that InitHtmlHelp set up;
            ' failures are reported, not thrown.
            oGlobalSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_CollectionClass.htm")
		Catch ex As Exception
			Utils.ExceptionMessage("Exception while looking for help.", ex)
		End Try
		
	End Sub
	Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
		' Closes the dialog without inserting anything.
		Me.Close()
	End Sub

End Class
