' Expands short aliases typed in the code editor into stored code snippets, using one hashtable
' per language (VB, C#, C++) filled from the MacroDefs table and keyed by lowercase alias, and
' trigger keys read from per-user settings. A caller first runs GetLastWordEx to capture the word
' before the caret, its indentation and whether it lies in a string or comment. It then asks
' IsAutoTextKey whether the pressed key should trigger, CheckForAutoCode for the snippet and its
' macro ID, and FormatCodeString or FormatCodeStringEx to fill placeholders and indent the result.
' Language names resolve to database IDs through a collection built lazily from the Languages
' table.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SolvaRen

Namespace SubsystemAutoText

	Public Class AutoText

#Region "M e m b e r s "

		''' <summary>
		''' Settings section under which the enable switches and the Space and Enter keys are read
		''' in LoadAutoTextKeys.
		''' </summary>
		Private Const S_AUTOTEXT_REG_KEY As String = "AutoText"
		''' <summary>
		''' Joins macro ID and snippet code in each hashtable value; since the ID is numeric, the
		''' first separator always ends it and the code may itself contain underscores.
		''' </summary>
		Private Const S_SEP As String = "_"

		''' <summary>
		''' Host and storage objects handed in by the constructor and kept for the parser and the
		''' auto-text manager.
		''' </summary>
		Private m_dteMain As EnvDTE.DTE
		Private m_addinMain As EnvDTE.AddIn
		Private m_oAppSettings_HKCU As CAppSettings
		Private m_oAppSettings_HKLM As CAppSettings
		Private m_oDbServer As DbServer
		Private m_oWorkspace As DAO.Workspace

		''' <summary>
		''' Set only by GetLastWordEx, and only when it finds a word before the caret.
		''' </summary>
		Private m_bInComment As Boolean
		Private m_bInString As Boolean
		''' <summary>
		''' Zero-based index of the word's first character within the current line.
		''' </summary>
		Private m_iWordCharOffset As Integer

		Private Const KEYS_COUNT As Integer = 15
		''' <summary>
		''' Row 1 holds the trigger character and row 2 holds "1" or "0" for enabled, in columns 1
		''' to KEYS_COUNT; row 0 and column 0 are unused.
		''' </summary>
		Private m_AutoTextKeys(,) As String
		''' <summary>
		''' Prefix inserted after every line break of an expanded snippet so continuation lines line
		''' up under the alias; set by GetLastWordEx.
		''' </summary>
		Private m_sIndentChars As String = ""
		Private m_sLastWord As String = ""
		''' <summary>
		''' Lowercase language name to LangID, built on first need by LoadLanguages.
		''' </summary>
		Private m_colLanguages As Collection = Nothing
		Private m_oUtils As New SyvoRix.Utility.Utils

		''' <summary>
		''' Lowercase alias to "MacroID_Code" for each language; the lowercase keys make alias
		''' lookup case-insensitive.
		''' </summary>
		Private m_VBItems As Hashtable
		Private m_CSItems As Hashtable
		Private m_CPPItems As Hashtable

		Private m_bEnabled As Boolean
		Private m_bEnabledInComments As Boolean

		''' <summary>
		''' Read from settings by LoadAutoTextKeys and only stored here for callers.
		''' </summary>
		Private m_bSpaceKeyEnabled As Boolean
		Private m_bEnterKeyEnabled As Boolean

		Private m_sSpace As String = ""
		Private m_sEnter As String = ""

		''' <summary>
		''' Returns the virtual key code in the low byte and the shift state in the high byte, which
		''' the KeyCode overload of IsAutoTextKey relies on.
		''' </summary>
		Private Declare Function VkKeyScan Lib "user32" Alias _
		 "VkKeyScanA" (ByVal AChar As Byte) As Short
		' Mono can't hand over Nothing for a ByVal String of a Declare; as LPStr it goes as a null pointer.
		Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" ( _
		ByVal hWnd1 As Integer, _
		ByVal hWnd2 As Integer, _
		ByVal lpsz1 As String, _
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer
		Private Declare Function IsWindowVisible Lib "user32" Alias "IsWindowVisible" _
		(ByVal hwnd As Integer) As Integer
		Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" _
		(ByVal lpOutputString As String)

#End Region	'M e m b e r s

#Region "C o n s t r u c t o r"

		''' <summary>
		''' Keys are loaded before snippets; the hashtables stay Nothing until LoadAutoTextItems
		''' runs, so both calls must finish before any lookup.
		''' </summary>
		Public Sub New _
		(ByVal DteObject As EnvDTE.DTE, _
		ByVal AddinObject As EnvDTE.AddIn, _
		ByVal AppSettingsObject_HKCU As CAppSettings, _
		ByVal AppSettingsObject_HKLM As CAppSettings, _
		ByVal DbServerObject As DbServer, _
		ByVal WorkspaceObject As DAO.Workspace _
		)
			m_dteMain = DteObject
			m_addinMain = AddinObject
			m_oAppSettings_HKCU = AppSettingsObject_HKCU
			m_oAppSettings_HKLM = AppSettingsObject_HKLM
			m_oDbServer = DbServerObject
			m_oWorkspace = WorkspaceObject

			Call LoadAutoTextKeys()
			Call LoadAutoTextItems()

		End Sub

#End Region	'C o n s t r u c t o r 

#Region "P r o p e r t i e s "

		Public ReadOnly Property IsInComment() As Boolean
			Get
				IsInComment = m_bInComment
			End Get
		End Property

		Public ReadOnly Property IsInString() As Boolean
			Get
				IsInString = m_bInString
			End Get
		End Property

		''' <summary>
		''' Settable so a caller can supply the alias directly; CheckForAutoCode looks up whatever
		''' value is here.
		''' </summary>
		Public Property LastWord() As String
			Get
				LastWord = m_sLastWord
			End Get
			Set(ByVal Value As String)
				m_sLastWord = Value
			End Set
		End Property

		Public ReadOnly Property WordCharOffset() As Integer
			Get
				WordCharOffset = m_iWordCharOffset
			End Get
		End Property

		Public Property Enabled() As Boolean
			Get
				Enabled = m_bEnabled
			End Get
			Set(ByVal Value As Boolean)
				m_bEnabled = Value
			End Set
		End Property

		Public Property EnabledInComments() As Boolean
			Get
				EnabledInComments = m_bEnabledInComments
			End Get
			Set(ByVal Value As Boolean)
				m_bEnabledInComments = Value
			End Set
		End Property

		Public Property SpaceKeyEnabled() As Boolean
			Get
				SpaceKeyEnabled = m_bSpaceKeyEnabled
			End Get
			Set(ByVal Value As Boolean)
				m_bSpaceKeyEnabled = Value
			End Set
		End Property

		Public Property EnterKeyEnabled() As Boolean
			Get
				EnterKeyEnabled = m_bEnterKeyEnabled
			End Get
			Set(ByVal Value As Boolean)
				m_bEnterKeyEnabled = Value
			End Set
		End Property

		''' <summary>
		''' After loading, one of "No Modifier", "Ctrl" or "Shift", or left unchanged when the Space
		''' key is disabled.
		''' </summary>
		Public Property SpaceModifier() As String
			Get
				SpaceModifier = m_sSpace
			End Get
			Set(ByVal Value As String)
				m_sSpace = Value
			End Set
		End Property

		Public Property EnterModifier() As String
			Get
				EnterModifier = m_sEnter
			End Get
			Set(ByVal Value As String)
				m_sEnter = Value
			End Set
		End Property

#End Region	'P r o p e r t i e s

#Region "P u b l i c   M e t h o d s "

		''' <summary>
		''' Rebuilds all three alias tables from scratch, so it can be called again to pick up
		''' edited snippets.
		''' </summary>
		Public Sub LoadAutoTextItems()

			Dim rsX As DAO.Recordset, _
			 iLangID As Integer

			m_VBItems = New Hashtable
			m_CSItems = New Hashtable
			m_CPPItems = New Hashtable

			If m_colLanguages Is Nothing Then
				LoadLanguages()
			End If

			' If the database cannot be opened the tables stay empty and every lookup yields no
			' snippet.
			If m_oDbServer.InsureDbOpened(False) Then
				Try
					' An open failure leaves rsX as Nothing, which skips the load.
					rsX = m_oDbServer.gDbCode.OpenRecordset("MacroDefs", DAO.RecordsetTypeEnum.dbOpenTable)
				Catch
				End Try

				If Not (rsX Is Nothing) Then
					Try
					With rsX
						If Not (.BOF And .EOF) Then .MoveFirst()
						While Not .EOF
							' Disabled snippets are never added, so their aliases do not expand.
							If Not CBool(.Fields("Enabled").Value) Then _
							GoTo fldBreak

							' Rows whose code is null or empty are skipped before the language
							' test.
							If Not IsDBNull(.Fields("Code").Value) Then
								If CStr(.Fields("Code").Value).Length = 0 Then _
								GoTo fldBreak
							End If
							If IsDBNull(.Fields("Code").Value) Then _
							GoTo fldBreak

							iLangID = CInt(.Fields("LangID").Value)

							' Rows whose LangID matches none of the three languages are ignored.
							If iLangID = GetLanguageID("VB") Then
								' Example: MacroID 12 with code "a_b" is stored as "12_a_b".
								m_VBItems.Add(CStr(.Fields("Alias").Value).ToLower, _
								 CStr(.Fields("MacroID").Value) & S_SEP & CStr(.Fields("Code").Value))
							ElseIf iLangID = GetLanguageID("C#") Then
								m_CSItems.Add(CStr(.Fields("Alias").Value).ToLower, _
								 CStr(.Fields("MacroID").Value) & S_SEP & CStr(.Fields("Code").Value))
							ElseIf iLangID = GetLanguageID("C++") Then
								m_CPPItems.Add(CStr(.Fields("Alias").Value).ToLower, _
								 CStr(.Fields("MacroID").Value) & S_SEP & CStr(.Fields("Code").Value))
							End If
fldBreak:
							.MoveNext()
						End While
					End With

					Finally
					rsX.Close()
					rsX = Nothing
					End Try
				End If
			End If
		End Sub

		''' <summary>
		''' Returns the snippet text for LastWord in the document's language and sets MacroID, or
		''' returns "" with MacroID 0 when nothing matches.
		''' </summary>
		Public Function CheckForAutoCode _
		(ByVal DocX As EnvDTE.Document, _
		ByRef MacroID As Integer, _
		Optional ByVal FromAlias As Boolean = False) As String

			Dim sData As String = ""
			Dim sResult As String = ""
			Dim sValue As String = ""
			Dim iLang As Integer

			CheckForAutoCode = ""
			MacroID = 0

			' GetLastWordEx must have found a word first; otherwise there is nothing to look up.
			If m_sLastWord.Length = 0 Then _
			GoTo lExit

			If m_colLanguages Is Nothing Then
				LoadLanguages()
			End If

			'-- If we could not find the text document's language in our list, get out of here. 
			'-- We do not want to pull a word of the current linecode only to replace it with 
			'-- a macro of a different language than the actual text document's language. 
			iLang = GetLanguageID(DocX.Language)

			If iLang = 0 Then _
			GoTo lExit

			' A missing alias makes the Hashtable return Nothing, whose ToString throws; the catch
			' turns that into an empty result.
			Try
				Select Case iLang
					Case GetLanguageID("VB")
						sValue = m_VBItems(m_sLastWord.ToLower).ToString()
					Case GetLanguageID("C#")
						sValue = m_CSItems(m_sLastWord.ToLower).ToString()
					Case GetLanguageID("C++")
						sValue = m_CPPItems(m_sLastWord.ToLower).ToString()
				End Select
			Catch
				GoTo lExit
			End Try

			If sValue.Length = 0 Then _
			GoTo lExit

			' Splits at the first separator: "12_a_b" gives MacroID 12 and code "a_b".
			MacroID = CInt(sValue.Substring(0, sValue.IndexOf(S_SEP)))
			sData = sValue.Substring(sValue.IndexOf(S_SEP) + 1)

			sResult = sData

lExit:
			CheckForAutoCode = sResult
			Exit Function
		End Function

		''' <summary>
		''' Runs the snippet through the parameter parser against the active text document, then
		''' re-indents it.
		''' </summary>
		Public Function FormatCodeStringEx(ByRef sCode As String) As String

			Dim oParamParser As CParamParser
			Dim sRet As String = ""
			Dim oTextDoc As EnvDTE.TextDocument

			Try
				' With no active text document the code comes back unparsed and without the extra
				' indentation.
				oTextDoc = CType(m_dteMain.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
			Catch ex As System.Exception
				oTextDoc = Nothing
			End Try

			If oTextDoc Is Nothing Then
				sRet = sCode
				GoTo ErrExit
			End If

			oParamParser = New CParamParserClass
			oParamParser.Init(m_dteMain)

			Try
				' A parser failure falls back to the raw snippet, which is still indented below.
				sRet = oParamParser.ParseInDocument(sCode, oTextDoc, False, False)
			Catch ex As System.Exception
				sRet = sCode
			End Try

			' Each line after the first gets the indent captured by GetLastWordEx, e.g. a word at
			' column 7 after "    If " yields seven spaces after every line break.
			sRet = Replace(sRet, vbCrLf, vbCrLf & m_sIndentChars)

ErrExit:
			FormatCodeStringEx = sRet
			Exit Function
		End Function

		''' <summary>
		''' Replaces the fixed placeholders with values from the environment, prompts the user for
		''' each {Prompt}, then re-indents like FormatCodeStringEx.
		''' </summary>
		Public Function FormatCodeString(ByRef sCode As String) As String

			Dim iPos As Integer = 0
			Dim oParamParser As CParamParser
			Dim sRet As String = ""
			Dim sTmp As String = ""
			Dim sSolutionName As String = ""
			Dim sDocName As String = ""
			Dim sProjName As String = ""

			' Each context value is gathered on its own so one failure only empties that
			' placeholder instead of aborting the whole format.
			Try
				sSolutionName = GetSolutionName(m_dteMain.Solution)
			Catch
			End Try

			Try
				Dim projX As EnvDTE.Project
				Dim projArryX As Array

				projArryX = m_dteMain.ActiveSolutionProjects
				If projArryX.Length > 0 Then
					' Only the first of the active solution projects supplies {ProjectName}.
					projX = CType(projArryX.GetValue(0), EnvDTE.Project)
					If Not projX Is Nothing Then
						sProjName = projX.Name
					End If
				End If
			Catch
			End Try

			Try
				sDocName = m_dteMain.ActiveDocument.ProjectItem.Name
			Catch
			End Try

			Try
				oParamParser = New CParamParserClass
				oParamParser.Init(m_dteMain)

				sRet = Replace(sCode, "{SolutionName}", sSolutionName)
				sRet = Replace(sRet, "{ProjectName}", sProjName)
				sRet = Replace(sRet, "{DocumentName}", sDocName)
				' Class and member placeholders need the code model, so they are handled
				' separately and only when present.
				sRet = GetClassAndMemberInfo(sRet)
				sRet = Replace(sRet, "{ComputerName}", oParamParser.GetComputerName())
				sRet = Replace(sRet, "{UserName}", oParamParser.GetUserName())
				sRet = Replace(sRet, "{Date}", oParamParser.GetCurrentDate())
				sRet = Replace(sRet, "{Time}", oParamParser.GetCurrentTime)

				oParamParser = Nothing

				iPos = InStr(sRet, "{Prompt}")

				' Prompts once per occurrence, left to right, each answer replacing the first
				' remaining {Prompt}.
				While iPos > 0
					sRet = Left(sRet, iPos - 1) _
					 & InputBox("Insert the text", "CodeSMART - Text") _
					 & Mid(sRet, iPos + Len("{Prompt}"))

					iPos = InStr(sRet, "{Prompt}")
				End While

			Catch ex As System.Exception
				' Any failure in the replacements returns the snippet unchanged, but it still gets
				' the indentation below.
				sRet = sCode
			End Try

			sRet = Replace(sRet, vbCrLf, vbCrLf & m_sIndentChars)
			FormatCodeString = sRet
		End Function

		''' <summary>
		''' Checks a typed character against the enabled trigger table; Space and Enter are in slots
		''' 1 and 2 and always enabled there.
		''' </summary>
		Public Function IsAutoTextKey(ByVal sChar As String) As Boolean

			Dim bRet As Boolean = False
			Dim i As Integer

			Try
				' When auto text is off or the completion list is showing, no key triggers
				' expansion.
				If Not m_bEnabled Then _
				GoTo ErrExit

				If IsIntelliTypeVisible() Then _
				GoTo ErrExit

				For i = 1 To KEYS_COUNT
					' Indexes run from 1 to KEYS_COUNT to match the layout built in
					' LoadAutoTextKeys.
					' Slots 3 and 4 hold Up and Down, which are never typed characters.
					If i <> 3 AndAlso i <> 4 AndAlso m_AutoTextKeys(2, i).Equals("1") AndAlso m_AutoTextKeys(1, i).Equals(sChar) Then
						bRet = True
						GoTo ErrExit
					End If
				Next
			Catch
				bRet = False
			End Try

ErrExit:
			IsAutoTextKey = bRet
			Exit Function
		End Function

		'-- Could be called from the KeyDownEvents 
		Public Function IsAutoTextKey(ByRef KeyCode As Short, ByVal Shift As Short) As Boolean

			' Virtual-key variant for key-down handling: the pressed key and shift state are
			' compared as one number with the VkKeyScan result of each enabled trigger character.
			Dim bRet As Boolean = False
			Dim i As Integer
			Dim sKeyComb As Short

			Try
				If Not m_bEnabled Then _
				GoTo ErrExit

				If IsIntelliTypeVisible() Then _
				GoTo ErrExit

				' Shift state goes into the high byte as VkKeyScan reports it, so a shifted key
				' with code k compares as k + 256.
				sKeyComb = KeyCode + Shift * 256

				For i = 1 To KEYS_COUNT
					If m_AutoTextKeys(2, i).Equals("1") Then
						' Up and Down are matched by their virtual key codes 38 and 40; the
						' placeholder characters stored in these slots are not used.
						If i = 3 Then
							If sKeyComb = 38 Then
								bRet = True
								GoTo ErrExit
							Else
								GoTo NextLoop
							End If
						ElseIf i = 4 Then
							If sKeyComb = 40 Then
								bRet = True
								GoTo ErrExit
							Else
								GoTo NextLoop
							End If
						End If

						' The comparison depends on the active keyboard layout; a character with
						' no key gives -1 and never matches.
						If VkKeyScan(CByte(Asc(m_AutoTextKeys(1, i)))) = sKeyComb Then
							bRet = True
							GoTo ErrExit
						End If
					End If
NextLoop:   Next
			Catch ex As System.Exception
				bRet = False
			End Try

ErrExit:
			IsAutoTextKey = bRet
			Exit Function
		End Function

		''' <summary>
		''' Builds a fresh auto-text manager on every call and delegates to it; on failure it shows
		''' a message and returns Nothing.
		''' </summary>
		Public Function ParseUDParameters(ByRef MacroID As Integer, ByRef sText As String) As String

			Dim oAutoText As AlveNex.CAutoTextManager

			Try
				oAutoText = New AlveNex.CAutoTextManagerClass
				oAutoText.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, _
				 m_oDbServer.gDbCode, m_oDbServer.gDbTeam, m_oWorkspace)


				ParseUDParameters = oAutoText.ParseUDParameters(MacroID, sText)

			Catch ex As System.Exception
				Utils.ExceptionMessage("Exception while parsing the user defined parameters.", ex)
			End Try

		End Function

		''' <summary>
		''' Captures the word that ends at the caret, with its offset, indentation and string and
		''' comment state, for the other methods to use.
		''' </summary>
		Public Sub GetLastWordEx(ByVal tdX As EnvDTE.TextDocument)

			Dim sBuffer As String = ""
			Dim sTmp As String = ""
			Dim sLanguage As String = ""
			Dim reWord As System.Text.RegularExpressions.Regex
			Dim reMatch As System.Text.RegularExpressions.Match
			Dim epX As EnvDTE.EditPoint
			Dim iLine As Integer

			' Cleared first so a failed scan leaves no stale word for CheckForAutoCode.
			m_sLastWord = ""
			m_bInString = False
			m_iWordCharOffset = 0

			If tdX Is Nothing Then _
			GoTo lExit

			With tdX
				Try
					epX = tdX.Selection.ActivePoint.CreateEditPoint
				Catch ex As System.Exception
					GoTo lExit
				End Try

				If epX Is Nothing Then _
				GoTo lExit

				' At column 1 there is no text before the caret.
				If epX.LineCharOffset = 1 Then
					GoTo lExit
				End If

				iLine = epX.Line
				' GetLines with the range iLine to iLine + 1 returns just the current line.
				sTmp = epX.GetLines(iLine, iLine + 1)

				'-- If Cursor is one Column behind word:
				If epX.LineCharOffset <= sTmp.Length Then
					' LineCharOffset is one-based, so this is the character right of the caret;
					' anything other than whitespace means the caret is inside a word.
					sBuffer = sTmp.Substring((epX.LineCharOffset - 1), 1)
					If sBuffer <> " " And sBuffer <> vbTab And sBuffer <> vbCr Then _
					GoTo lExit
				End If

				' Keeps only the text left of the caret.
				sTmp = sTmp.Substring(0, epX.LineCharOffset - 1)

				Try
					' RightToLeft makes the first match the last run of word characters before the
					' caret.
					reWord = New Regex("\w+", _
					System.Text.RegularExpressions.RegexOptions.RightToLeft Or _
					System.Text.RegularExpressions.RegexOptions.Singleline Or _
					System.Text.RegularExpressions.RegexOptions.IgnoreCase)
				Catch
					GoTo lExit
				End Try

				If reWord Is Nothing Then _
				GoTo lExit

				reMatch = reWord.Match(sTmp)

				If reMatch.Success Then
					' The word must end exactly at the caret: for "    If abc" the match at index
					' 7 of length 3 ends at 10, the text length, while "abc " matches nothing.
					If reMatch.Index + reMatch.ToString().Trim.Length = sTmp.Length Then
						m_sLastWord = reMatch.ToString().Trim
						If m_sLastWord.Length > 0 Then
							m_iWordCharOffset = reMatch.Index
							m_sIndentChars = GetIndentChars(sTmp.Substring(0, m_iWordCharOffset))
							' An odd number of double quotes before the caret means the word sits
							' inside a string literal.
							m_bInString = (Utils.StrCount(sTmp, Chr(34)) Mod 2) <> 0

							Try
								' Maps the document language to the identifiers InComment tests;
								' any other language keeps its name, and InComment then returns
								' False.
								sLanguage = .Parent.Language

								Select Case sLanguage
									Case "CSharp", "C#"
										sLanguage = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
									Case "Basic", "VB", "VB7"
										sLanguage = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
									Case "C/C++"
										sLanguage = "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
								End Select

							Catch
								sLanguage = ""
							End Try

							m_bInComment = InComment(sLanguage, sTmp, m_iWordCharOffset, epX)
						End If
					End If
				End If
			End With

			reWord = Nothing
			epX = Nothing
			tdX = Nothing

lExit:
		End Sub

		''' <summary>
		''' Reads the enable switches and trigger keys from per-user settings; defaults are on
		''' except Up, Down and comments.
		''' </summary>
		Public Sub LoadAutoTextKeys()
			Dim bEnabled As Boolean
			Dim oReg_CU As CAppSettings

			m_bEnabled = CBool(m_oAppSettings_HKCU.GetSetting(S_AUTOTEXT_REG_KEY, "EnableAutoText", True))
			m_bEnabledInComments = CBool(m_oAppSettings_HKCU.GetSetting(S_AUTOTEXT_REG_KEY, "AllowInComments", 0))
			m_AutoTextKeys = Nothing
			' Bounds 2 and 15 allow index 1 to 2 and 1 to KEYS_COUNT; adding a key needs both this
			' bound and KEYS_COUNT raised.
			m_AutoTextKeys = New String(2, 15) {}
			m_AutoTextKeys(1, 1) = " " : m_AutoTextKeys(2, 1) = "1"
			m_AutoTextKeys(1, 2) = vbCr : m_AutoTextKeys(2, 2) = "1"

			oReg_CU = m_oAppSettings_HKCU

			'-- Space key
			m_bSpaceKeyEnabled = CBool(oReg_CU.GetSetting(S_AUTOTEXT_REG_KEY, "EnableSpaceKey", 1))

			If m_bSpaceKeyEnabled Then
				m_sSpace = CStr(oReg_CU.GetSetting("AutoText\SpaceKey", "SpaceWith", "No Modifier"))

				' Any unrecognised stored modifier falls back to "No Modifier".
				If m_sSpace <> "No Modifier" And m_sSpace <> "Ctrl" And m_sSpace <> "Shift" Then _
				m_sSpace = "No Modifier"
			End If

			'-- Enter key
			m_bEnterKeyEnabled = CBool(oReg_CU.GetSetting(S_AUTOTEXT_REG_KEY, "EnableEnterKey", 1))

			If m_bEnterKeyEnabled Then
				m_sEnter = CStr(oReg_CU.GetSetting("AutoText\EnterKey", "EnterWith", "No Modifier"))

				If m_sEnter <> "No Modifier" And m_sEnter <> "Ctrl" And m_sEnter <> "Shift" Then _
				m_sEnter = "No Modifier"
			End If

			'-- Up Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "Up", 0))
			' "&" and "(" are placeholders whose character codes equal the Up and Down key codes;
			' only the key-down overload tests these slots.
			m_AutoTextKeys(1, 3) = "&" : m_AutoTextKeys(2, 3) = IIf(bEnabled, "1", "0")

			'-- Down Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "Down", 0))
			m_AutoTextKeys(1, 4) = "(" : m_AutoTextKeys(2, 4) = IIf(bEnabled, "1", "0")

			'-- Period Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "Period", 1))
			m_AutoTextKeys(1, 5) = "." : m_AutoTextKeys(2, 5) = IIf(bEnabled, "1", "0")

			'-- Comma Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "Comma", 1))
			m_AutoTextKeys(1, 6) = "," : m_AutoTextKeys(2, 6) = IIf(bEnabled, "1", "0")

			'-- Round Bracket Open Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "RoundBracketOpen", 1))
			m_AutoTextKeys(1, 7) = "(" : m_AutoTextKeys(2, 7) = IIf(bEnabled, "1", "0")

			'-- Round Bracket Close Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "RoundBracketClose", 1))
			m_AutoTextKeys(1, 8) = ")" : m_AutoTextKeys(2, 8) = IIf(bEnabled, "1", "0")

			'-- Square Bracket Open Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "SquareBracketOpen", 1))
			m_AutoTextKeys(1, 9) = "[" : m_AutoTextKeys(2, 9) = IIf(bEnabled, "1", "0")

			'-- Square Bracket Close Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "SquareBracketClose", 1))
			m_AutoTextKeys(1, 10) = "]" : m_AutoTextKeys(2, 10) = IIf(bEnabled, "1", "0")

			'-- Plus Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "Plus", 1))
			m_AutoTextKeys(1, 11) = "+" : m_AutoTextKeys(2, 11) = IIf(bEnabled, "1", "0")

			'-- Minus Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "Minus", 1))
			m_AutoTextKeys(1, 12) = "-" : m_AutoTextKeys(2, 12) = IIf(bEnabled, "1", "0")

			'-- Multiply Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "Multiply", 1))
			m_AutoTextKeys(1, 13) = "*" : m_AutoTextKeys(2, 13) = IIf(bEnabled, "1", "0")

			'-- Slash Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "Slash", 1))
			m_AutoTextKeys(1, 14) = "/" : m_AutoTextKeys(2, 14) = IIf(bEnabled, "1", "0")

			'-- Backslash Key
			bEnabled = CBool(oReg_CU.GetSetting("AutoText\AutoTextKeys", "Backslash", 1))
			m_AutoTextKeys(1, KEYS_COUNT) = "\" : m_AutoTextKeys(2, KEYS_COUNT) = IIf(bEnabled, "1", "0")

			oReg_CU = Nothing
		End Sub

#End Region 'P u b l i c   M e t h o d s 

#Region "P r i v a t e   M e t h o d s"

		''' <summary>
		''' Fills {ClassName}, {MemberName} and {MemberType} from the code element at the caret;
		''' each lookup failure leaves its value empty.
		''' </summary>
		Private Function GetClassAndMemberInfo(ByVal sPseudoCode As String) As String

			Dim sClassName As String = ""
			Dim sMemberName As String = ""
			Dim sMemberType As String = ""
			Dim cdeX As EnvDTE.CodeElement
			Dim cfX As EnvDTE.CodeFunction
			Dim ccX As EnvDTE.CodeClass
			Dim suppGlobal As CSuppGlobal
			Dim sPseudoCodeRep As String = ""

			sPseudoCodeRep = sPseudoCode

			suppGlobal = New CSuppGlobal

			' The code model is only queried when the snippet uses the placeholder.
			If InStr(sPseudoCode, "{ClassName}") > 0 Then
				'- Get class info
				sClassName = ""
				Try
					cdeX = suppGlobal.CEFP(m_dteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthClasses)
					ccX = CType(cdeX, EnvDTE.CodeClass)
					sClassName = ccX.Name
				Catch ex As System.Exception
				End Try
				sPseudoCodeRep = Replace(sPseudoCodeRep, "{ClassName}", sClassName)
			End If

			If InStr(sPseudoCode, "{MemberName}") > 0 Or _
			InStr(sPseudoCode, "{MemberType}") > 0 Then
				'- Get function info
				sMemberName = ""
				sMemberType = ""
				Try
					cdeX = suppGlobal.CEFP(m_dteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthMethods)
				Catch ex As System.Exception
				End Try

				If Not (cdeX Is Nothing) Then
					' Kinds other than property and function leave name and type empty.
					Select Case cdeX.Kind
						Case EnvDTE.vsCMElement.vsCMElementProperty
							sMemberType = "property"
							sMemberName = cdeX.Name
							Exit Select
						Case EnvDTE.vsCMElement.vsCMElementFunction
							Dim sPrototype As String = ""
							cfX = CType(cdeX, EnvDTE.CodeFunction)
							If cfX.FunctionKind <> EnvDTE.vsCMFunction.vsCMFunctionOperator Then
								sMemberName = cdeX.Name
								sPrototype = cfX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeType)
								' A return type starting with "system.void" becomes "sub"; every
								' other return type, including plain "void", becomes "function".
								If sPrototype.ToLower.StartsWith("system.void") Then
									sMemberType = "sub"
								ElseIf sPrototype.ToLower.StartsWith("void") Then
									sMemberType = "function"
								Else
									sMemberType = "function"
								End If
							Else
								' Operators get their parameter list appended so overloads can be
								' told apart.
								sMemberName = GetOperatorName(cfX)
								sMemberType = "operator"
							End If
							Exit Select
					End Select
				End If
				sPseudoCodeRep = Replace(sPseudoCodeRep, "{MemberName}", sMemberName)
				sPseudoCodeRep = Replace(sPseudoCodeRep, "{MemberType}", sMemberType)
			End If
			suppGlobal = Nothing
			GetClassAndMemberInfo = sPseudoCodeRep
		End Function

		''' <summary>
		''' Keeps spaces and tabs and turns every other character into a space, so a tab followed by
		''' "If x " gives a tab and five spaces.
		''' </summary>
		Private Function GetIndentChars(ByVal Line As String) As String

			Dim i As Integer
			Dim sChar As String = ""
			Dim sResult As String = ""

			GetIndentChars = ""

			For i = 0 To Line.Length - 1
				sChar = Line.Substring(i, 1)

				If sChar.Equals(" ") OrElse sChar.Equals(vbTab) Then
					sResult &= sChar
				Else
					sResult &= " "
				End If

			Next

			GetIndentChars = sResult
		End Function

		''' <summary>
		''' Maps a host or short language name to a lowercase table name and returns its LangID;
		''' unknown names or names missing from the table give 0.
		''' </summary>
		Private Function GetLanguageID(ByVal ALanguage As String) As Integer

			Dim iRet As Integer = 0
			Dim sKey As String = ""

			sKey = ALanguage

			Select Case sKey
				'-- CodeModelLanguageConstants replacement
				Case "CSharp", "C#"
					sKey = "visual c#"
				Case "Basic", "VB", "VB7"
					sKey = "visual basic"
				Case "C/C++", "C++"
					sKey = "visual c++"
				Case Else
					sKey = ""
			End Select

			Try
				' Collection.Item throws for a missing key, which is read as language not found.
				iRet = CInt(m_colLanguages.Item(sKey))
			Catch
				iRet = 0
			End Try

			GetLanguageID = iRet
		End Function

		''' <summary>
		''' Returns the name plus the prototype from its first "(": prototype "T op(A, B)" gives
		''' name &amp; " (A, B)"; without "(" it returns "".
		''' </summary>
		Private Function GetOperatorName(ByVal cfX As EnvDTE.CodeFunction) As String

			Dim sName As String
			Dim iPos As Integer
			Dim sPrototype As String

			GetOperatorName = ""

			sName = cfX.Name
			sPrototype = cfX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeType)
			iPos = InStr(1, sPrototype, "(")

			If iPos > 0 Then
				GetOperatorName = sName & " " & Right(sPrototype, sPrototype.Length - iPos + 1)
			End If

		End Function

		''' <summary>
		''' Returns "" when the solution or its Name property is unavailable.
		''' </summary>
		Private Function GetSolutionName(ByVal solX As EnvDTE.Solution) As String

			GetSolutionName = ""

			Try
				GetSolutionName = CStr(solX.Properties.Item("Name").Value)
			Catch
				GetSolutionName = ""
			End Try

		End Function

		''' <summary>
		''' Decides whether the caret text is a comment, using the single-line rules for VB and
		''' adding the block-comment scan for C# and C++.
		''' </summary>
		Private Function InComment _
		(ByVal Language As String, _
		ByVal Line As String, _
		ByVal Position As Integer, _
		ByVal epX As EnvDTE.EditPoint) _
		As Boolean

			Dim sPrefix As String = ""
			Dim sTmp As String = ""

			InComment = False

			Select Case Language
				' A trimmed line starting with ' or "REM ", or an apostrophe outside quotes, marks
				' a comment.
				Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
					sTmp = Line.Trim
					If Not sTmp.StartsWith("'") AndAlso _
					 Not sTmp.StartsWith("REM ") AndAlso _
					 Not IsInInlineComment(sTmp, Position, "'") Then
						InComment = False
					Else
						InComment = True
					End If
				' Same-line openers are checked first; only then is the block-comment scan run.
				Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}", "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
					sTmp = Line.Trim

					If Not sTmp.StartsWith("//") AndAlso _
					 Not sTmp.StartsWith("/*") AndAlso _
					 Not IsInInlineComment(sTmp, Position, "//") AndAlso _
					 Not IsInInlineComment(sTmp, Position, "/*") AndAlso _
					 Not IsInBlockComment(epX) Then
						InComment = False
					Else
						InComment = True
					End If
			End Select

		End Function

		Private Function IsInBlockComment(ByVal epX As EnvDTE.EditPoint) As Boolean

			Dim sBuffer As String = ""
			Dim iEndPos As Integer
			Dim iStartPos As Integer
			Dim epBoth As EnvDTE.EditPoint
			Dim epBufferLine As EnvDTE.EditPoint

			IsInBlockComment = False

			Try
				epBoth = epX.CreateEditPoint()
				epBufferLine = epX.CreateEditPoint()
				epBufferLine.StartOfLine()
				' Text of the current line from its start to the caret.
				sBuffer = epX.GetText(epBufferLine)

				'-- Get 20 lines above the current one:
				If epX.Line > 20 Then
					' The scan looks at most 20 lines back, so a block comment opened earlier than
					' that is not detected.
					epBoth.LineUp(20)
				Else
					epBoth.LineUp(epX.Line)
				End If

				epBoth.StartOfLine()
				sBuffer = epBoth.GetText(epBufferLine) & sBuffer

				iStartPos = InStrRev(sBuffer, "/*")

				If iStartPos = 0 Then
					GoTo ErrExit
				End If

				sBuffer = Mid(sBuffer, iStartPos)
				iEndPos = InStr(sBuffer, "*/")

				If iEndPos > 0 Then
					GoTo ErrExit
				End If

				'-- Block comment found:
				IsInBlockComment = True
			Catch
				IsInBlockComment = False

			Finally
				epBoth = Nothing
				epBufferLine = Nothing
			End Try

ErrExit:
		End Function

		''' <summary>
		''' Finds a comment prefix preceded by an even number of double quotes: in x = "a'b" ' c the
		''' first apostrophe follows one quote and is skipped, the second follows two and counts.
		''' </summary>
		Private Function IsInInlineComment _
		(ByVal Line As String, _
		ByVal Position As Integer, _
		ByVal CommentPrefix As String) _
		As Boolean

			Dim i As Integer

			IsInInlineComment = False

			i = Line.IndexOf(CommentPrefix)
			' Index 0 is not tested because callers already check for a line that starts with the
			' prefix.
			While i > 0
				If (Utils.StrCount(Line.Substring(0, i), Chr(34)) Mod 2) = 0 Then
					IsInInlineComment = True
					Exit Function
				End If
				i = Line.IndexOf(CommentPrefix, i + 1)
			End While

		End Function

		''' <summary>
		''' Looks for a top-level window of class VsCompletorPane and reports whether it is visible.
		''' </summary>
		Private Function IsIntelliTypeVisible() As Boolean

			Dim iHandle As Integer = 0
			Dim sName As String = "VsCompletorPane"
			Dim sClass As String

			IsIntelliTypeVisible = False

			sClass = Nothing
			' Passing Nothing as the title matches any window of that class.
			iHandle = FindWindowEx(0, 0, sName, sClass)

			If iHandle > 0 Then
				IsIntelliTypeVisible = (IsWindowVisible(iHandle) <> 0)
			End If

		End Function

		''' <summary>
		''' Loads lowercase language names and their IDs; rows with null or empty names or IDs of
		''' zero or less are skipped.
		''' </summary>
		Private Sub LoadLanguages()

			Dim rsX As DAO.Recordset
			Dim sName As String = ""
			Dim iLang As Integer

			m_colLanguages = New Collection

			If m_oDbServer.InsureDbOpened(False) Then
				rsX = m_oDbServer.gDbCode.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)

				If Not (rsX Is Nothing) Then
					With rsX
						While Not .EOF
							If Not IsDBNull(.Fields("Name").Value) Then
								sName = CStr(.Fields("Name").Value)

								If sName.Length > 0 Then
									If Not IsDBNull(.Fields("LangID").Value) Then
										iLang = CInt(.Fields("LangID").Value)

										If iLang > 0 Then
											Try
												' A duplicate name makes Collection.Add throw, so
												' the first row wins.
												m_colLanguages.Add(iLang, LCase(sName))
											Catch
											End Try
										End If

									End If
								End If
							End If

							.MoveNext()
						End While
					End With

					rsX.Close()
					rsX = Nothing
				End If
			End If
		End Sub

#End Region	'P r i v a t e   M e t h o d s 

	End Class

End Namespace
