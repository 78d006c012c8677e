' Runs a dialog that generates a strongly typed collection class and puts it either into the
' active VB or C# document or into a new file next to it. Init stores the IDE, settings, database
' and naming objects in form fields, works out the insertion line and restores the options last
' saved under the per-user settings key. cmdInsert_Click later reads those same fields. The two
' name handlers keep the collection name tied to the base name until the user types a different
' one. ValidateEntries decides whether Insert is enabled. cmdInsert_Click closes the form, opens
' an undo context, builds the code with the VB or C# generator and writes it out.
#Region " Imports "

Imports System.IO

Imports SyvoRix.CodeSMART2008_2K5.Globals

Imports EnvDTE
Imports System.Windows.Forms

#End Region

Partial Friend Class StronglyTypedCollection
	Inherits Form

	''' <summary>
	''' Key under which Init reads every remembered option of this dialog from the per-user settings
	''' object.
	''' </summary>
	Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CollectionClass"	'HKCU
	''' <summary>
	''' Appended to the base name to form the default collection name, so "MyItem" gives
	''' "MyItemCollection"; txtCollectionName_TextChanged compares against the same concatenation to
	''' detect a user edit.
	''' </summary>
	Private Const S_SUFFIX As String = "Collection"

#Region " Init() "

	''' <summary>
	''' Returns True only when CheckInsertionPoint accepts the position, the containing type is
	''' neither an enum nor a struct, a project is found and IsProjLangOK accepts it; if
	''' CheckInsertionPoint fails, the function ends without a Return and so yields False.
	''' </summary>
	Public Function Init(ByVal DTEObject As DTE, ByVal AddinObject As AddIn, _
		ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, _
		ByVal oDBServer As Globals.DbServer, ByVal oWorkspace As DAO.Workspace, ByVal StdNamesObject As AxCsNamingStandardsNet2K5.CNameBuilder, ByVal iTimes As Integer) As Boolean

		Dim sProgrammingLanguage As String = ""

		Dim CS As CodeElement
		Dim CC As CodeClass = Nothing
		Dim CN As CodeNamespace = Nothing
		Dim cT As CodeType
		Dim objApp As New CyvaTor.CDTESupport
		Dim objGlobal As New CyvaTor.CSuppGlobal

		cT = Nothing

		m_iTimes = iTimes

		m_DteMain = DTEObject
		m_addinMain = AddinObject

		m_oAppSettings_HKCU = AppSettingsObject_HKCU
		m_oAppSettings_HKLM = AppSettingsObject_HKLM

		m_oDBServer = oDBServer
		m_Workspace = oWorkspace

		m_oStdNames = StdNamesObject

		' cT starts as Nothing and is only checked afterwards; when it is still Nothing,
		' m_CodeType is not assigned here.
		If CheckInsertionPoint(m_DteMain.ActiveDocument, m_tdX, cT, m_CodeNamespace, True, False, True) Then
			If Not cT Is Nothing Then
				'Adds a strongly-typed collection inside a class, struct, module or inside another strongly-typed collection.
				Select Case cT.Kind
					' Enums and structs are refused; any other kind becomes m_CodeType, which
					' cmdInsert_Click uses for the namespace when m_CodeNamespace is Nothing.
					Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementStruct
						MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "CodeSMART")
						Return False

					Case Else
						m_CodeType = cT

				End Select
			End If

			Dim activeSolutionProjects As System.Array
			Dim objProject As EnvDTE.Project
			Try
				' Uses the first project selected in Solution Explorer, or failing that the first
				' project of the solution (Projects.Item is 1-based); any exception here ends Init
				' with False.
				activeSolutionProjects = m_DteMain.ActiveSolutionProjects
				If activeSolutionProjects.Length > 0 Then
					objProject = DirectCast(activeSolutionProjects.GetValue(0), EnvDTE.Project)
				Else
					objProject = m_DteMain.Solution.Projects.Item(1)
				End If
			Catch
				objProject = Nothing
				Return False
			End Try

			If Not Utils.IsProjLangOK(objProject, False) Then
				Return False
			End If

			sProgrammingLanguage = objProject.CodeModel.Language

			m_eLanguageType = Utils.GetActiveDocumentLanguageType(m_DteMain, ELanguageType.eltUnknown)

			Try
				' Fetches the TextDocument again, replacing whatever m_tdX held; if this fails,
				' both document flags stay False, so Insert remains disabled.
				m_tdX = DirectCast(m_DteMain.ActiveDocument.Object("TextDocument"), TextDocument)
			Catch
				m_tdX = Nothing
			End Try

			m_bDocumentOK = False
			m_bReadOnly = False
			m_line = 1 'For safety
			If Not m_tdX Is Nothing Then
				' Either a VB or a C# document is accepted.
				m_bDocumentOK = objApp.IsDocLangOK(m_tdX.Parent, CyvaTor.EDocLanguage.dlVbOrCsharp, False)
				If m_bDocumentOK Then
					'Do not allow modification of read-only files:
					m_bReadOnly = Not objGlobal.CanModifySingleDocument(m_tdX.Parent, False)
					If Not m_bReadOnly Then
						Try
							CS = objGlobal.CEFP(m_DteMain.ActiveDocument, Nothing, CyvaTor.CEFP_MaxDepth.depthFields)
						Catch
							CS = Nothing
						End Try
						If Not CS Is Nothing Then
							Try
								Select Case CS.Kind
									Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
										CC = DirectCast(CS, CodeClass)
									Case vsCMElement.vsCMElementNamespace
										CN = DirectCast(CS, CodeNamespace)
									Case Else
										CC = Nothing
										CN = Nothing
								End Select
							Catch
							End Try

							If Not CC Is Nothing Then
								m_line = CC.EndPoint.Line - 1
							ElseIf Not CN Is Nothing Then
								m_line = CN.EndPoint.Line - 1
							Else
								m_line = m_tdX.EndPoint.Line
							End If
						Else
							m_line = m_tdX.Selection.ActivePoint.Line
						End If
					End If
				End If
			End If

			' Each stored value passes through CBool, so 0 clears a box and any other number
			' checks it.
			With m_oAppSettings_HKCU
				chkNestedEnumerator.Checked = CBool(.GetSetting(S_REG_KEY, "NestedEnumerator", 1))

				chkImplementValidations.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementValidation", 0))

				chkOnSet.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnSet", 0))
				chkOnInsert.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnInsert", 0))
				chkOnRemove.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnRemove", 0))
				chkOnClear.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnClear", 0))
				chkOnValidate.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnValidate", 0))
				chkOnGet.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnGet", 0))

				chkSerializable.Checked = CBool(.GetSetting(S_REG_KEY, "Serializable", 0))
				chkGenerateComments.Checked = CBool(.GetSetting(S_REG_KEY, "GenerateComments", 1))

				chkEncloseTheInsertedTextInARegion.Checked = CBool(.GetSetting(S_REG_KEY, "EncloseInRegion", 1))

				chkNewFile.Checked = CBool(.GetSetting(S_REG_KEY, "CodeInNewFile", 0))
			End With

			' Called explicitly so the collection name is derived even when the text was already
			' "MyItem" and TextChanged would not fire.
			txtBaseName.Text = "MyItem"
			txtBaseName_TextChanged(Nothing, New EventArgs)

			With cmbModifiers.Items
				.Clear()
				' The modifier list follows the document's language, and a separate saved index is
				' kept per language; the stored index must fall in 0 to 4, or setting
				' SelectedIndex throws.
				Select Case m_DteMain.ActiveDocument.ProjectItem.FileCodeModel.Language
					Case CodeModelLanguageConstants.vsCMLanguageVB
						.Add("Public")				'Do not localize
						.Add("Friend")				'Do not localize
						.Add("Protected")			'Do not localize
						.Add("Protected Friend")	'Do not localize
						.Add("Private")				'Do not localize
						cmbModifiers.SelectedIndex = CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "VBModifier", 0))

						chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"

					Case CodeModelLanguageConstants.vsCMLanguageCSharp
						.Add("public")				'Do not localize
						.Add("internal")			'Do not localize
						.Add("protected")			'Do not localize
						.Add("protected internal")	'Do not localize
						.Add("private")				'Do not localize
						cmbModifiers.SelectedIndex = CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CSModifier", 0))

						chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"

				End Select
			End With

			' Item order matters: cmdInsert_Click maps SelectedIndex 0 to the List accessor and
			' any other index to Dictionary.
			With cmbBaseClass.Items
				.Clear()
				.Add("System.Collections.CollectionBase")	'Do not localize
				.Add("System.Collections.DictionaryBase ")	'Do not localize
				cmbBaseClass.SelectedIndex = CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "BaseClass", 0))
			End With

			CheckValidations()

			Return True
		End If
	End Function

#End Region

	''' <summary>
	''' While the collection name has not been edited, it follows the base name, so typing "Order"
	''' makes it "OrderCollection".
	''' </summary>
	Private Sub txtBaseName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBaseName.TextChanged

		On Error Resume Next

		If Not m_bCollectionNameEdited Then
			txtCollectionName.Text = txtBaseName.Text & S_SUFFIX
		End If

		ValidateEntries()

	End Sub

	''' <summary>
	''' Also runs when txtBaseName_TextChanged sets the text, and then the names match, so the flag
	''' stays False; if the user types the name back to exactly base name plus suffix, the automatic
	''' link resumes.
	''' </summary>
	Private Sub txtCollectionName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCollectionName.TextChanged

		On Error Resume Next

		If txtCollectionName.Text <> txtBaseName.Text & S_SUFFIX Then
			m_bCollectionNameEdited = True
		Else
			m_bCollectionNameEdited = False
		End If

		ValidateEntries()

	End Sub

	''' <summary>
	''' Checks only a lowercase final letter: "Bus" gives "Buses", "Category" gives "Categories",
	''' "Item" gives "Items", and an empty string is returned unchanged.
	''' </summary>
	Private Function GetPlural(ByVal sInput As String) As String

		Dim iChars As Integer
		Dim sLastChar As String

		iChars = sInput.Length
		If iChars = 0 Then Return sInput

		sLastChar = sInput.Substring(iChars - 1, 1)

		If sLastChar = "s" Then
			Return sInput & "es"	 'do not localize
		ElseIf sLastChar = "y" Then
			Return sInput.Substring(0, iChars - 1) & "ies"	 'do not localize
		Else
			Return sInput & "s"	 'do not localize
		End If

	End Function

#Region " Event Handlers "

	Private Sub chkImplementValidations_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkImplementValidations.CheckedChanged

		CheckValidations()

	End Sub

	''' <summary>
	''' Both names must be non-blank after trimming and must differ when case is ignored, so "Item"
	''' with "ITEM" is rejected; on failure the cached m_sCode is cleared.
	''' </summary>
	Private Function ValidateEntries() As Boolean
		Dim bOK As Boolean = True

		If txtBaseName.Text.Trim.Length = 0 Then
			bOK = False
		End If

		If txtCollectionName.Text.Trim.Length = 0 Then
			bOK = False
		End If

		If txtBaseName.Text.Trim.ToLower.Equals(txtCollectionName.Text.Trim.ToLower) Then
			bOK = False
		End If

		If Not bOK Then
			m_sCode = ""
		End If

		' Insert also requires a VB or C# document that can be modified, as decided in Init.
		cmdInsert.Enabled = bOK And m_bDocumentOK And Not m_bReadOnly

		CheckValidations()

		Return bOK
	End Function

	''' <summary>
	''' Checks run in order: each name through ControlTextIsValid, the evaluation warning when
	''' m_iTimes is positive, then the optional parent confirmation, and only after that does the
	''' form close and editing begin.
	''' </summary>
	Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInsert.Click

		Try
			If Not ControlTextIsValid(txtBaseName.Text, True) Then
				txtBaseName.Focus()
				Return
			End If
		Catch
			Return
		End Try

		Try
			If Not ControlTextIsValid(txtCollectionName.Text, True) Then
				txtCollectionName.Focus()
				Return
			End If
		Catch
			Return
		End Try

		Dim objGlobals As New CyvaTor.CSuppGlobal

		If m_iTimes > 0 Then
			objGlobals.ShowWarning("This feature is available two times per session in the evaluation version.")
		End If

		Dim bUndoContext As CyvaTor.CUndoContext = Nothing

		Dim sCode As String = ""
		Dim sExt As String = ""

		If m_bAskForParent Then
			If MsgBox(S_ASK_PARENT, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "CodeSMART") = MsgBoxResult.No Then
				Return
			End If
		End If

		Me.Close()

		Try
			' All edits share one undo context, so a single undo removes the insertion; the
			' Finally block closes the context even on an early Return or an exception.
			bUndoContext = New CyvaTor.CUndoContext
			bUndoContext.Init(m_DteMain)
			bUndoContext.OpenContext("Insert strongly typed collection class", False)	'Do not localize

			If ValidateEntries() Then
			Else
				Return
			End If

			Dim sNameSpace As String = ""
			Try
				' Takes the namespace from the one recorded by CheckInsertionPoint, otherwise from
				' the containing type; any failure leaves an empty string for the generator.
				If Not m_CodeNamespace Is Nothing Then 'this code type is in a namespace
					sNameSpace = m_CodeNamespace.FullName
				Else
					sNameSpace = m_CodeType.Namespace.FullName
				End If
			Catch ex As Exception
				sNameSpace = ""
			End Try

			' The two generator calls differ only in the class and language and in the accessor
			' text, "MyBase.List" versus "base.List" and likewise for Dictionary.
			Select Case m_tdX.Parent.ProjectItem.FileCodeModel.Language
				Case CodeModelLanguageConstants.vsCMLanguageVB
					Dim CGv As New CGenerateVBCode(m_oStdNames, _
																	 txtBaseName.Text, _
																	 txtCollectionName.Text, _
																	 cmbModifiers.Text, _
																	 cmbBaseClass.Text, _
																	 chkNestedEnumerator.Checked, _
																	 chkImplementValidations.Checked, _
																	 chkOnSet.Checked, _
																	 chkOnInsert.Checked, _
																	 chkOnClear.Checked, _
																	 chkOnRemove.Checked, _
																	 chkOnValidate.Checked, _
																	 chkOnGet.Checked, _
																	 chkGenerateComments.Checked, _
																	 chkEncloseTheInsertedTextInARegion.Checked, _
																	 chkSerializable.Checked, _
																	 IIf(cmbBaseClass.SelectedIndex = 0, "MyBase.List", "MyBase.Dictionary").ToString, _
																	 chkNewFile.Checked, _
																	 sNameSpace _
																	 )
					sCode = CGv.GetCode
					CGv = Nothing

					sExt = ".vb"

				Case CodeModelLanguageConstants.vsCMLanguageCSharp
					Dim CGc As New CGenerateCSCode(m_oStdNames, _
																	 txtBaseName.Text, _
																	 txtCollectionName.Text, _
																	 cmbModifiers.Text, _
																	 cmbBaseClass.Text, _
																	 chkNestedEnumerator.Checked, _
																	 chkImplementValidations.Checked, _
																	 chkOnSet.Checked, _
																	 chkOnInsert.Checked, _
																	 chkOnClear.Checked, _
																	 chkOnRemove.Checked, _
																	 chkOnValidate.Checked, _
																	 chkOnGet.Checked, _
																	 chkGenerateComments.Checked, _
																	 chkEncloseTheInsertedTextInARegion.Checked, _
																	 chkSerializable.Checked, _
																	 IIf(cmbBaseClass.SelectedIndex = 0, "base.List", "base.Dictionary").ToString, _
																	 chkNewFile.Checked, _
																	 sNameSpace _
																	 )
					sCode = CGc.GetCode
					CGc = Nothing

					sExt = ".cs"

			End Select

			If Not chkNewFile.Checked Then
				Dim ep As EditPoint
				Dim sp As EditPoint

				' sp goes to the end of line m_line and the code is inserted after that line's
				' text; ep stays at the start of m_line, so SmartFormat re-indents from there
				' through the end of the inserted block.
				sp = m_tdX.EndPoint.CreateEditPoint
				sp.MoveToLineAndOffset(m_line, 1)

				ep = sp.CreateEditPoint

				sp.EndOfLine()
				sp.Insert(sCode)

				ep.MoveToLineAndOffset(m_line, 1)
				ep.SmartFormat(sp)

				' Puts the caret on m_line and scrolls it to the centre of the pane.
				With m_tdX.Selection
					.MoveToLineAndOffset(m_line, 1, False)
					.ActivePoint.TryToShow(EnvDTE.vsPaneShowHow.vsPaneShowCentered) 'show the inserted property
				End With
			Else
				Dim fi As FileInfo
				' The new file goes in the same folder as the active document, named after the
				' collection, for example "MyItemCollection.vb".
				fi = New FileInfo(m_tdX.Parent.ProjectItem.FileNames(1))
				Dim sFileName As String = fi.DirectoryName & "\" & txtCollectionName.Text & sExt    'do not localize

				' If the file already exists, only a message is shown; nothing is written and the
				' project is left unchanged.
				If File.Exists(sFileName) Then
					MsgBox("There is already a '" & txtCollectionName.Text & sExt & "' file on disk." & Environment.NewLine & "(" & sFileName & ")", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "CodeSMART") 'do not localize
				Else
					Using sw As TextWriter = New StreamWriter(sFileName)
						sw.Write(sCode)
					End Using

					Dim objItem As ProjectItem
					' The file is added to the collection that holds the active document, opened
					' in code view and formatted from start to end.
					objItem = m_tdX.Parent.ProjectItem.Collection.AddFromFile(sFileName)
					Dim objWin As Window = objItem.Open(Constants.vsViewKindCode)

					Dim objDocument As TextDocument = DirectCast(objItem.Document.Object("TextDocument"), TextDocument)	 'do not localize
					objDocument.StartPoint.CreateEditPoint.SmartFormat(objDocument.EndPoint)

					objWin.Activate()
				End If
			End If

		Catch ex As Exception
			Utils.ExceptionMessage("Exception while inserting the collection class.", ex)
		Finally
			If Not bUndoContext Is Nothing Then	'This will close the Undo context
				If bUndoContext.IsOpen Then
					bUndoContext.CloseContext()
				End If
			End If
		End Try

	End Sub

	''' <summary>
	''' Opens the help topic for this builder; a failure to show it is reported rather than thrown.
	''' </summary>
	Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
		Dim objG As New CyvaTor.CSuppGlobal
		objG.InitHtmlHelp()
		Try
			objG.htmlhelp.ShowTopic("htm/AdvCodeBuilders_CollectionClass.htm")	'Do not localize
		Catch ex As Exception
			Utils.ExceptionMessage("Exception while looking for help.", ex)
		End Try
	End Sub

	Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub

#End Region

End Class
