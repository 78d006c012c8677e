' Expands short typed words into stored code bodies in the editor. The constructor reads the
' AutoText settings and the key table, updates the code database once, and loads into m_items each
' enabled language with its lowercased extensions and its aliases, stored as "MacroID_Code"
' strings. It then creates the CAutoText object and attaches the window hook. While typing,
' GetLastWordEx must run first: it finds the word ending at the caret and saves its position, its
' indentation and a line cache, which GetAutoTextBodyIfAny, HiglightLastAT and the Format
' functions read later. GetAutoTextBodyIfAny looks the word up by file extension and can reject it
' inside comments, and FormatCodeString or FormatCodeStringEx fill placeholders and indent the
' body, while hook messages go to the CAutoText object, whose events clear highlights or re-raise
' ShowAutoTextManager.
Option Strict Off
Option Explicit On

Imports CytaTra
Imports Microsoft.VisualBasic
Imports System

Namespace SubsystemAutoText
Partial Public Class AutoText
	
	'###INFO
	'Adding new AutoText Items.
	'=========================
	'1) Build the Dll with the revision data in the Revision property page (for Product Version and Assembly Version)
	'2) Publish the program in location x:\SyvoRix.CodeSMART2008_2K5.inst\ and run the Setup.exe
	'3) Download the FeedFromXLS.dll from X:\SyvoRix.CodeSMART2008_2K5.inst\Binaries\
	'4) Connect the FeedFromXLS program with the Personal.mdb and the xls file with the new AutoText Items
	'5) If new fields and tables have been inserted in the Personal.mdb code, also make the appropriate changes inside the EnsureDatabaseIntegrity() procedure
	'6) To force the Database update you create a MessageBox/STDOUT/etc and you open Personal.mdb and you clear the value of "NewLangItems" from the "Properties" table
	'	that being done, will inform CodeSMART to run again the FeedFromXLS program and this time it will not stop.
	'	This procedure will create--> "Personal_BackUp.mdb", "Personal_UpdateInfo.txt" and "Personal_UpdateInfo.xls" inside '%MyDocuments%\SyvoRix.CodeSMART2008_2K5\AutoText'
	'7) Use the CodeSMART_Installer to create a Setup and add the Images folder also inside the CodeSMART_Installer.mdb
	'###INFO
	
	Private Const S_AUTOTEXT_REG_KEY As String = "AutoText"
	''' <summary>
	''' Separates the macro ID from the body in each alias value that LoadAutoTextItems builds;
	''' GetAutoTextBodyIfAny splits the value at the first occurrence.
	''' </summary>
	Private Const S_SEP As String = "_"
	Private m_dteMain As EnvDTE.DTE
	Private m_addinMain As EnvDTE.AddIn

	''' <summary>
	''' Settings stores read for the AutoText options and handed on to every manager created in
	''' ShowManager and ParseUDParameters.
	''' </summary>
	Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
	Private m_oAppSettings_HKLM As CyvaTor.CAppSettings

    Private m_oDbServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer
    Private m_oWorkspace As DAO.Workspace
    Private m_codeEngine As CyvaTor.CCodeEngine
	''' <summary>
	''' Zero-based index, within the line text before the caret, at which the last found word
	''' starts; every GetLastWordEx call resets it to 0.
	''' </summary>
	Private m_iWordCharOffset As Integer
	
	'-----------------------------------
	'KEYS THAT CAN TERMINATE A WORD
	'-----------------------------------
	Private Const KEYS_COUNT As Integer = 15
	''' <summary>
	''' Key table filled by LoadAutoTextKeys: row 1 holds the key character and row 2 holds "1" or
	''' "0" for enabled, in columns 1 to KEYS_COUNT; row 0 and column 0 stay empty.
	''' </summary>
	Private m_AutoTextKeys(,) As String
	''' <summary>
	''' Whitespace as wide as the text before the last word. It is appended after each line break of
	''' an expanded body so that later lines line up under the word.
	''' </summary>
	Private m_sIndentChars As String = ""
	
	''' <summary>
	''' State of the last word found by GetLastWordEx: the word, its 1-based line and start column,
	''' and its document. HiglightLastAT reads all four.
	''' </summary>
	Private m_sLastWord As String = ""
	Private m_iLastWordStartLine As Integer
	Private m_iLastWordStartCol As Integer
	Private m_tdLastWord As EnvDTE.TextDocument
	
	Private m_oUtils As SyvoRix.CodeSMART2008_2K5.Utility.Utils = New SyvoRix.CodeSMART2008_2K5.Utility.Utils
	''' <summary>
	''' One enabled row of the Languages table: its ID, its name, its lowercased file extensions and
	''' the aliases defined for it, keyed by lowercased alias with "MacroID_Code" values.
	''' </summary>
	Private Class LangItem
		Public LangID As Integer
		Public LangName As String
		Public Extensions As Hashtable
		Public Aliases As Hashtable
		Public Sub New(ByVal iLangID As Integer, ByVal sName As String, ByVal sExts As String)

			Me.LangID = iLangID
			Me.LangName = sName
			
			' Extensions are split on ";" and empty entries are skipped, so "h;hpp;;c" yields h,
			' hpp and c. A repeated extension makes Hashtable.Add throw.
			Dim ar() As String = sExts.ToLower.Split(";")
			Dim i As Integer

			Me.Extensions = New Hashtable(ar.GetLength(0) + 1)
			For i = 0 To ar.GetLength(0) - 1
				If ar(i).Trim.Length > 0 Then
					Me.Extensions.Add(ar(i), ar(i))
				End If
			Next
			
			Me.Aliases = New Hashtable
		End Sub
	End Class
	
	''' <summary>
	''' Enabled languages keyed by LangID and rebuilt by LoadLanguages; every lookup by extension
	''' walks the values in order and takes the first match.
	''' </summary>
	Private m_items As Generic.Dictionary(Of Integer, LangItem)
	
	Private _textDocumentAssist As SyvoRix.CodeSMART2008_2K5.CvaServer.TextDocumentAssist
	
	''' <summary>
	''' Shows the tip window; its HideHighlighting and ShowAutoTextManager events are handled below.
	''' </summary>
	Private WithEvents m_AutoTextCOM As LordeRiaTextSuggestNet2K5.CAutoText
	Public Event ShowAutoTextManager()
	
	Private WithEvents oCodeWindowHook As CyvaTor.CCodeWndHandler
	
	''' <summary>
	''' Created on the first HiglightLastAT call; m_bMarked records that a mark was placed, so
	''' ClearHighlights never calls an engine that was not created.
	''' </summary>
	Private m_oMarkerServerEngine As SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine = Nothing
	Private m_bMarked As Boolean = False
	
	''' <summary>
	''' GetLastWordEx saves the line text up to the word, its line and its caret offset when
	''' comments are excluded, so GetAutoTextBodyIfAny can run the comment test without rereading
	''' the caret.
	''' </summary>
	Private m_cacheLineString As String = ""
	Private m_cacheLine As Integer
	Private m_cacheOffset As Integer
	
	Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, ByVal DbServerObject As SyvoRix.CodeSMART2008_2K5.Globals.DbServer, ByVal WorkspaceObject As DAO.Workspace, ByVal oCodeEngine As CyvaTor.CCodeEngine, ByVal oTextDocumentAssist As SyvoRix.CodeSMART2008_2K5.CvaServer.TextDocumentAssist, ByVal CWHook As CyvaTor.CCodeWndHandler)
		
		'DTE, ADD-IN
		m_dteMain = DteObject
		m_addinMain = AddinObject
		
		
		'HKCU
		m_oAppSettings_HKCU = AppSettingsObject_HKCU
		m_oAppSettings_HKLM = AppSettingsObject_HKLM
		
		
		'DB SERVER [This is centrally initiated - usually the CvaServer object will create 3 instances of a Template and 1 instance of a CodeSnippet]
		m_oDbServer = DbServerObject
		m_oWorkspace = WorkspaceObject
		
		'CODE ENGINE
		m_codeEngine = oCodeEngine
		
		'TEXT CONNECITION
		_textDocumentAssist = oTextDocumentAssist
		
		'LOAD THE AUTO TEXT ITEMS FROM THE DATABASE
		LoadAutoTextKeys()
		' Needs m_oDbServer, assigned above; on its first run against a database it also runs
		' EnsureDatabaseIntegrity through LoadLanguages.
		LoadAutoTextItems()
		
		'GLUE THE 2 COMPONENTS
		m_AutoTextCOM = New LordeRiaTextSuggestNet2K5.CAutoText
		m_AutoTextCOM.Init(m_dteMain)
		
		' The hook's WithEvents handler calls into m_AutoTextCOM, so the hook is attached only
		' after that object is created and initialized.
		oCodeWindowHook = CWHook
		
	End Sub
	
	Public Sub Shutdown()
		' On Error Resume Next lets every step run even when m_AutoTextCOM is already Nothing or
		' its Shutdown fails.
		On Error Resume Next
		
		m_oUtils = Nothing
		
		m_items = Nothing
		
		m_AutoTextCOM.Shutdown()
		m_AutoTextCOM = Nothing
	End Sub
	
	Public Sub ShowTipWindow(ByVal TipText As String, ByVal LastWord As String, ByVal CodeWindowHandle As Integer)
		
		Try
			
			' The word is passed with a leading "1" when Shift+Tab mode is on and "0" otherwise,
			' so "fr" becomes "1fr". Failures from the tip window are ignored.
			If m_bUseShiftTab Then
				m_AutoTextCOM.ShowTipWindow(TipText, "1" & LastWord, CodeWindowHandle)
			Else
				m_AutoTextCOM.ShowTipWindow(TipText, "0" & LastWord, CodeWindowHandle)
			End If
			
		Catch ex As Exception

		End Try
		
	End Sub
	
	Public Sub HideTipWindow()
		Try
			m_AutoTextCOM.HideTipWindow()
		Catch ex As Exception
			
		End Try
	End Sub
	
	''' <summary>
	''' Every hooked message is forwarded as is, including the return value and window handle passed
	''' by reference.
	''' </summary>
	Private Sub oCodeWindowHook_CodeWindowMessageEx(ByVal MsgVal As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByRef lplRetVal As Integer, ByRef msghkHwnd As Integer) Handles oCodeWindowHook.CodeWindowMessageEx
		m_AutoTextCOM.CodeWindowMessageEx(MsgVal, wParam, lParam, lplRetVal, msghkHwnd)
	End Sub
	
	Public ReadOnly Property TipWindowVisible() As Boolean
		Get
			TipWindowVisible = False
			Try
				' Any failure while reading the object's state reports False.
				TipWindowVisible = (m_AutoTextCOM.Visible = True)
			Catch ex As Exception
				
			End Try
		End Get
	End Property
	
	Private Sub m_AutoTextCOM_HideHighlighting() Handles m_AutoTextCOM.HideHighlighting
		ClearHighlights()
	End Sub
	
	''' <summary>
	''' Re-raised so that the owner of this class can open the manager.
	''' </summary>
	Private Sub m_AutoTextCOM_ShowAutoTextManager() Handles m_AutoTextCOM.ShowAutoTextManager
		RaiseEvent ShowAutoTextManager()
	End Sub
	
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
	
	''' <summary>
	''' Looks up m_sLastWord, as set by GetLastWordEx, in the aliases of the first language whose
	''' extensions include the document's extension. It returns the body and sets MacroID to its
	''' macro ID. It returns "" with MacroID 0 when there is no word, no extension or no alias, or
	''' when comments are excluded and the caret is in one.
	''' </summary>
	Public Function GetAutoTextBodyIfAny(ByVal DocX As EnvDTE.Document, ByRef MacroID As Integer) As String
		
		' These statics keep the last hit across calls. They change only after a successful
		' lookup, so a miss leaves the previous hit cached.
		Static sLastWord As String = ""
		Static iLastOffset As Integer
		Static sLastText As String = ""
		Static iLastMacroID As Integer
		Static sLastLang As String = ""
		
		Dim iOffset As Integer
		Dim sLang As String = ""
		Dim sBodyHit As String = ""
		
		MacroID = 0
		If m_sLastWord.Length = 0 Then Return ""
		
		sLang = GetFileExtension(DocX).ToLower
		If sLang.Length = 0 Then Return ""
		
		' The same word in a document with the same extension returns the cached hit at once,
		' skipping both the alias search and the comment test.
		If sLastWord = m_sLastWord Then
			If sLastLang = sLang Then
				MacroID = iLastMacroID
				Return sLastText
			End If
		End If
		
		Try
			sBodyHit = ""
			' For a missing alias the Hashtable returns Nothing and ToString throws; the empty
			' Catch turns that, and a Nothing m_items, into an empty result. Only the first
			' language that claims the extension is searched.
			For Each oLangItem As LangItem In m_items.Values
				If oLangItem.Extensions.Contains(sLang) Then
					sBodyHit = oLangItem.Aliases(m_sLastWord.ToLower).ToString
					Exit For
				End If
			Next
		Catch
		End Try
		
		
		If sBodyHit.Length = 0 Then Return ""
		If Not m_bEnabledInComments Then
			' Uses the line, line number and offset cached by the last GetLastWordEx call rather
			' than the live caret.
			If Me.InComment(DocX, m_cacheLineString, m_cacheLine, m_cacheOffset) Then Return ""
		End If
		
		' The value has the form "MacroID_Code" and is split at the first underscore, so
		' underscores in the body are kept: "42_my_var = 1" gives MacroID 42 and the body "my_var
		' = 1".
		MacroID = CInt(sBodyHit.Substring(0, sBodyHit.IndexOf(S_SEP)))
		iLastMacroID = MacroID
		
		sLastText = sBodyHit.Substring(sBodyHit.IndexOf(S_SEP) + 1)
		iLastOffset = iOffset
		sLastWord = m_sLastWord
		
		
		Return sLastText
	End Function
	
	Public Sub ClearHighlights()
		' Clears only after a mark was placed, because the engine is created lazily.
		If m_bMarked = True Then m_oMarkerServerEngine.ClearAllMarkers()
	End Sub
	
	Public Sub HiglightLastAT()
		
		If m_oMarkerServerEngine Is Nothing Then
			m_oMarkerServerEngine = New SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine
			m_oMarkerServerEngine.Init(m_dteMain, _textDocumentAssist, SyvoRix.CodeSMART2008_2K5.MarkerServer.CsMarkerType.CsMarkerTypeAutoText)
		End If
		
		m_oMarkerServerEngine.Mark(m_tdLastWord, m_iLastWordStartLine - 1, m_iLastWordStartCol - 1, m_iLastWordStartLine - 1, m_iLastWordStartCol + m_sLastWord.Length - 1)
		
		m_bMarked = True
		
	End Sub
	
	''' <summary>
	''' Resolves placeholders through CParamParser against the active text document, then indents
	''' the continuation lines. With no active text document the code comes back unchanged and
	''' unindented; if parsing throws, the raw code is still indented.
	''' </summary>
	Public Function FormatCodeStringEx(ByRef sCode As String) As String
		Dim sRet As String = ""
		Dim sParam As CyvaTor.CParamParser
		
		Dim tdX As EnvDTE.TextDocument
		Try
			tdX = m_dteMain.ActiveDocument.Object("TextDocument")
		Catch
			tdX = Nothing
		End Try
		
		If Not (tdX Is Nothing) Then
			
			sParam = New CyvaTor.CParamParserClass
			sParam.Init2(m_dteMain, m_codeEngine)
			
			Try
				sRet = sParam.ParseInDocument(sCode, tdX, False, False)
			Catch
				sRet = sCode
			End Try
			
			sRet = Replace(sRet, vbCrLf, vbCrLf & m_sIndentChars)
			
		Else
			sRet = sCode
		End If
		
		Return sRet
	End Function
	
	''' <summary>
	''' Fills placeholders in a fixed order: solution, project and document names, then class and
	''' member, then computer, user, date and time, and last each {Prompt}. A lookup that fails
	''' leaves its name empty. An exception in the replacement block returns the original code, with
	''' only the indentation applied.
	''' </summary>
	Public Function FormatCodeString(ByRef sCode As String) As String
		
		Dim iPos As Integer = 0
		Dim sPenDeclaration As String
		Dim sSolutionName As String = ""
		Dim sProjectName As String = ""
		Dim sDocumentName As String = ""
		
		
		'result code to whom we will add the css to
		sPenDeclaration = ""
		
		Try
			sSolutionName = GetSolutionName(m_dteMain.Solution)
		Catch
		End Try
		
		Try
			Dim prjX As EnvDTE.Project
			
			' Only the first of the active solution projects supplies {ProjectName}.
			With CType(m_dteMain.ActiveSolutionProjects, System.Array)
				If .Length > 0 Then
					prjX = .GetValue(0)
					If Not prjX Is Nothing Then
						sProjectName = prjX.Name
					End If
				End If
			End With
		Catch
		End Try
		
		Try
			sDocumentName = m_dteMain.ActiveDocument.ProjectItem.Name
		Catch
		End Try
		
		'Add support info
		Try
			
			Dim sParamParser As CyvaTor.CParamParser
			
			sParamParser = New CyvaTor.CParamParserClass
			sParamParser.Init(m_dteMain)
			
			'we will replace paramters within the code string
			sPenDeclaration = Replace(sCode, "{SolutionName}", sSolutionName)
			sPenDeclaration = Replace(sPenDeclaration, "{ProjectName}", sProjectName)
			sPenDeclaration = Replace(sPenDeclaration, "{DocumentName}", sDocumentName)
			
			'// STANDARDS PARAMETERS
			sPenDeclaration = GetClassAndMemberInfo(sPenDeclaration)
			
			'User the ParamParser here to be consistent with other parameterized
			'fields that may occur in the future
			sPenDeclaration = Replace(sPenDeclaration, "{ComputerName}", sParamParser.GetComputerName)
			sPenDeclaration = Replace(sPenDeclaration, "{UserName}", sParamParser.GetUserName)
			sPenDeclaration = Replace(sPenDeclaration, "{Date}", sParamParser.GetCurrentDate)
			sPenDeclaration = Replace(sPenDeclaration, "{Time}", sParamParser.GetCurrentTime)
			
			sParamParser = Nothing
			
			'// USER INPUT PARAMETERS
			iPos = InStr(sPenDeclaration, "{Prompt}")
			' Each pass replaces the first remaining {Prompt} with what the user types into an
			' input box, then searches again from the start, so a body with two {Prompt} fields
			' asks twice.
			While (iPos > 0)
				sPenDeclaration = Left$(sPenDeclaration, iPos - 1) & InputBox("Insert the text", "CodeSMART - Text") & Mid$(sPenDeclaration, iPos + Len("{Prompt}"))
				iPos = InStr(sPenDeclaration, "{Prompt}")
			End While
			
			
		Catch ex As Exception
			sPenDeclaration = sCode
		End Try
		
		'// CAREFUL HERE - WE DON'T WANT TO INDENT THE LINES WHICH CONTAIN USER INPUT USER DEFINED PARAMETERS OTHERWISE WHAT
		'   THE USER TYPES IN WILL CONTAIN A CRLF FOLLOWED BY THE TAB (not good for now, only the very last occurence of the
		'   STANDARDS parameterized info shoudl not be indented, the only way to achieve this is to do UD parametrization
		'   after the STANDARDS one which is the case since the STANDARDS one is already done -syntactically-)
		
		'// THIS NEWLY ADDED CRLF'S SHOULD JUST HAVE AS MANY BLANKS AS THE PREVIOUS ROW WHICH GENERATED THEM HAD
		sPenDeclaration = Replace(sPenDeclaration, vbCrLf, vbCrLf & m_sIndentChars)
		
		FormatCodeString = sPenDeclaration
		
	End Function
	
	''' <summary>
	''' Creates a new manager on each call, using the same DTE, add-in, settings, code and team
	''' databases and workspace; the reference is dropped once Show returns.
	''' </summary>
	Public Sub ShowManager()
		
		Dim oAutoTextManager As BelveTor.CAutoTextManager
		
		
		oAutoTextManager = New BelveTor.CAutoTextManagerClass
		oAutoTextManager.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer.gDbCode, m_oDbServer.gDbTeam, m_oWorkspace)
		oAutoTextManager.Show()
		oAutoTextManager = Nothing
		
	End Sub
	
	''' <summary>
	''' Hands the work to a newly initialized manager; any exception is shown to the user and gives
	''' an empty string.
	''' </summary>
	Public Function ParseUDParameters(ByRef MacroID As Integer, ByRef sText As String) As String
		
		Dim oTemplManager As BelveTor.CAutoTextManager
		
		Try
			
			oTemplManager = New BelveTor.CAutoTextManagerClass
			oTemplManager.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer.gDbCode, m_oDbServer.gDbTeam, m_oWorkspace)
			ParseUDParameters = oTemplManager.ParseUDParameters(MacroID, sText)
			
		Catch ex As Exception
			
			SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while parsing the user defined parameters.", ex)
			ParseUDParameters = ""
			
		End Try
		
	End Function
	
	''' <summary>
	''' Finds the word that ends exactly at the caret and records it with its position, its
	''' indentation and the comment-test cache. It returns False when the document or caret is
	''' unavailable, when the caret sits before a word character, when a required period is absent,
	''' or when the caret is inside a string. Otherwise it returns True, even when no word was
	''' found, and LastWord then stays "".
	''' </summary>
	Public Function GetLastWordEx(ByVal tdX As EnvDTE.TextDocument, Optional ByVal NextCharIsPoint As Boolean = False) As Boolean
		Dim sLine As String = ""
		Dim iLine As Integer
		Dim m As System.Text.RegularExpressions.Match
		Dim R As System.Text.RegularExpressions.Regex
		
		Dim chCharAtCursor As Char
		Dim epActivePoint As EnvDTE.EditPoint
		
		
		' Cleared first, so that every early exit leaves no stale word or offset.
		m_sLastWord = ""
		m_iWordCharOffset = 0
		
		If (tdX Is Nothing) Then
			GetLastWordEx = False
			Exit Function
		End If
        Dim _
            tdActiveDocument As EnvDTE.TextDocument = tdX

        Try
			epActivePoint = tdX.Selection.ActivePoint.CreateEditPoint
		Catch
			GetLastWordEx = False
			Exit Function
		End Try
		
		If (epActivePoint Is Nothing) Then
			GetLastWordEx = False
			Exit Function
		End If
		
		If (epActivePoint.LineCharOffset = 1) Then
			'the cursor is placed before the first char on the line
			'so for now we are clear here
		End If
		
		iLine = epActivePoint.Line
		
		' GetLines from iLine to iLine+1 returns only the caret's line.
		sLine = epActivePoint.GetLines(iLine, iLine + 1)
		
		' A character exists at the caret only when the 1-based offset lies within the line. For
		' the line "abc", offset 2 looks at "b" and stops, while offset 4 is past the end and
		' skips the test.
		If (epActivePoint.LineCharOffset <= sLine.Length) Then
			'so in case the cursor is before some random char or between 2 random chars we stop here
			chCharAtCursor = sLine.Substring(epActivePoint.LineCharOffset - 1, 1).Chars(0)
			If Not (Char.IsWhiteSpace(chCharAtCursor) Or Char.IsPunctuation(chCharAtCursor)) Then
				'we cannot continue because the previous checking has failed
				Return False
			End If
		End If
		
		'UNTIL RIGHT NOW WE HAVE DONE ONLY SYNTACTICAL VERIFICATIONS (cursor alignement is now placed to the right of last word)
		
		'BUT NOW WE NEED A SEMANTICAL VERIFICATION & OBS : WE CANNOT PERFORM THIS VALIDATION WITHIN THE C++ COMPONENT (where we also
		'											do syntactical -alignement- validations) BECAUSE WE DON'T HAVE AC"CESS TO A DOCUMENT -WORD-RANGE OBJECT
		'										WITH WHICH WE CAN VALIDATE IF THE CLAIMED WORD IS IN BOLD OR ITALIC -WAS ALWAYS FALSE!!!- SO THIS HAS BEEN
		'										DONE LAST TIME IN THE VB LAND AND THIS IS WHY WE ARE DOING SEMANTICAL VALIDATIONS HERE NOT IN C++ BUT IN VB
		
		If Not m_bUseShiftTab And NextCharIsPoint Then
			' In this mode the word must be followed by a period just left of the caret; the edit
			' point then steps back over the period, so the word is taken from before it.
			If Not LastCharIsPoint(epActivePoint) Then
				Return False
			End If
			epActivePoint.CharLeft(1)
		End If
		
		' Keeps only the text before the caret, or before the period stepped over.
		sLine = sLine.Substring(0, epActivePoint.LineCharOffset - 1)
		
		'If we are in a string then there is no need to treat for auto text insertion
		If SyvoRix.CodeSMART2008_2K5.Globals.Utils.StrCount(sLine, ControlChars.Quote) Mod 2 <> 0 Then
			Return False
		End If
		
		Try
			' RightToLeft makes Match return the last run of word characters in the line.
			R = New System.Text.RegularExpressions.Regex("\w+", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline Or System.Text.RegularExpressions.RegexOptions.RightToLeft)
		Catch
			Return False
		End Try
		If R Is Nothing Then
			Return False
		End If
		
		m = R.Match(sLine)
		' The run counts only if it ends at the caret. "    If fr" gives "fr" at index 7, and 7 +
		' 2 = 9 equals the length; "foo(" gives "foo" ending at 3, not 4, so there is no word.
		If m.Success AndAlso m.Index + m.ToString.Trim.Length = sLine.Length Then
			
			If Not m_bEnabledInComments Then
				'Save this for later evaluation - this avoid to actually calculate if we are in a comment if the line has not changed since the last evaluation
				m_cacheLineString = sLine
				m_cacheLine = epActivePoint.Line
				m_cacheOffset = epActivePoint.LineCharOffset
			End If
			
			m_sLastWord = m.ToString.Trim
			m_iLastWordStartLine = iLine
			' LineCharOffset is 1-based and points just after the word, so subtracting the word's
			' length gives its 1-based start column: offset 10 and "fr" give column 8.
			m_iLastWordStartCol = epActivePoint.LineCharOffset - m_sLastWord.Length
			m_tdLastWord = tdX
			If m_sLastWord.Length > 0 Then
				m_iWordCharOffset = m.Index
				' The indentation is built from the text before the word only, not from the whole
				' line.
				m_sIndentChars = GetIndentChars(sLine.Substring(0, m_iWordCharOffset))
			End If
			
		End If
		
		R = Nothing
		
		epActivePoint = Nothing
		tdX = Nothing
		tdActiveDocument = Nothing
		Return True
	End Function
	
	''' <summary>
	''' GetText(-1) reads the one character before the edit point; any failure counts as no period.
	''' </summary>
	Public Function LastCharIsPoint(ByVal epActivePoint As EnvDTE.EditPoint) As Boolean
		Dim sLastChar As String = ""
		
		Try
			sLastChar = epActivePoint.GetText(-1)
		Catch
		End Try
		
		LastCharIsPoint = sLastChar.Equals(".")
	End Function
	
	''' <summary>
	''' Reads the switches, with AutoText and Shift+Tab on and comments off by default, then builds
	''' the key table. Space and carriage return, in columns 1 and 2, are always "1"; the other
	''' thirteen keys come from the settings.
	''' </summary>
	Public Sub LoadAutoTextKeys()
		
		Dim bVal As Boolean
		
		With m_oAppSettings_HKCU
			m_bEnabled = CType(.GetSetting(S_AUTOTEXT_REG_KEY, "EnableAutoText", 1), Boolean)
			m_bEnabledInComments = CType(.GetSetting(S_AUTOTEXT_REG_KEY, "AllowInComments", 0), Boolean)
			m_bUseShiftTab = CType(.GetSetting(S_AUTOTEXT_REG_KEY, "UseShiftTab", 1), Boolean)
		End With
		
		ReDim m_AutoTextKeys(2, 15)
		
		m_AutoTextKeys(1, 1) = " "
		m_AutoTextKeys(2, 1) = "1"
		
		m_AutoTextKeys(1, 2) = vbCr
		m_AutoTextKeys(2, 2) = "1"
		
		With m_oAppSettings_HKCU
			
			m_bSpaceKeyEnabled = CType(.GetSetting(S_AUTOTEXT_REG_KEY, "EnableSpaceKey", 1), Boolean)
			' A modifier is read only when its key is enabled; otherwise the previous value stays.
			' Any value other than "No Modifier", "Ctrl" or "Shift" falls back to "No Modifier".
			If m_bSpaceKeyEnabled Then
				m_sSpace = CType(.GetSetting("AutoText\SpaceKey", "SpaceWith", "No Modifier"), String)
				If m_sSpace <> "No Modifier" And m_sSpace <> "Ctrl" And m_sSpace <> "Shift" Then
					m_sSpace = "No Modifier"
				End If
			End If
			m_bEnterKeyEnabled = CType(.GetSetting(S_AUTOTEXT_REG_KEY, "EnableEnterKey", 1), Boolean)
			If m_bEnterKeyEnabled Then
				m_sEnter = CType(.GetSetting("AutoText\EnterKey", "EnterWith", "No Modifier"), String)
				If m_sEnter <> "No Modifier" And m_sEnter <> "Ctrl" And m_sEnter <> "Shift" Then
					m_sEnter = "No Modifier"
				End If
			End If
			'&
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "Up", 0), Boolean)
			m_AutoTextKeys(1, 3) = "&"
			m_AutoTextKeys(2, 3) = CStr(IIf(bVal, 1, 0))
			
			'(
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "Down", 0), Boolean)
			m_AutoTextKeys(1, 4) = "("
			m_AutoTextKeys(2, 4) = CStr(IIf(bVal, 1, 0))
			
			'.
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "Period", 1), Boolean)
			m_AutoTextKeys(1, 5) = "."
			m_AutoTextKeys(2, 5) = CStr(IIf(bVal, 1, 0))
			
			',
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "Comma", 1), Boolean)
			m_AutoTextKeys(1, 6) = ","
			m_AutoTextKeys(2, 6) = CStr(IIf(bVal, 1, 0))
			
			'(
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "RoundBracketOpen", 1), Boolean)
			m_AutoTextKeys(1, 7) = "("
			m_AutoTextKeys(2, 7) = CStr(IIf(bVal, 1, 0))
			
			')
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "RoundBracketClose", 1), Boolean)
			m_AutoTextKeys(1, 8) = ")"
			m_AutoTextKeys(2, 8) = CStr(IIf(bVal, 1, 0))
			
			'[
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "SquareBracketOpen", 1), Boolean)
			m_AutoTextKeys(1, 9) = "["
			m_AutoTextKeys(2, 9) = CStr(IIf(bVal, 1, 0))
			
			']
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "SquareBracketClose", 1), Boolean)
			m_AutoTextKeys(1, 10) = "]"
			m_AutoTextKeys(2, 10) = CStr(IIf(bVal, 1, 0))
			
			'+
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "Plus", 1), Boolean)
			m_AutoTextKeys(1, 11) = "+"
			m_AutoTextKeys(2, 11) = CStr(IIf(bVal, 1, 0))
			
			'-
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "Minus", 1), Boolean)
			m_AutoTextKeys(1, 12) = "-"
			m_AutoTextKeys(2, 12) = CStr(IIf(bVal, 1, 0))
			
			'*
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "Multiply", 1), Boolean)
			m_AutoTextKeys(1, 13) = "*"
			m_AutoTextKeys(2, 13) = CStr(IIf(bVal, 1, 0))
			
			'/
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "Slash", 1), Boolean)
			m_AutoTextKeys(1, 14) = "/"
			m_AutoTextKeys(2, 14) = CStr(IIf(bVal, 1, 0))
			
			'\
			bVal = CType(.GetSetting("AutoText\AutoTextKeys", "Backslash", 1), Boolean)
			m_AutoTextKeys(1, KEYS_COUNT) = "\"
			m_AutoTextKeys(2, KEYS_COUNT) = CStr(IIf(bVal, 1, 0))
			
		End With
		
	End Sub
	
	''' <summary>
	''' Replaces {ClassName}, {MemberName} and {MemberType} from code elements that CEFP returns for
	''' the active document. Each lookup runs only when its placeholder is present, and a failed
	''' lookup leaves the value empty.
	''' </summary>
	Private Function GetClassAndMemberInfo(ByVal sPseudoCode As String) As String
		
		Dim scX As EnvDTE.CodeElement = Nothing
		Dim cfX As EnvDTE.CodeFunction
		Dim ccX As EnvDTE.CodeClass
		Dim oSuppGlobal As CyvaTor.CSuppGlobal
		
		Dim sClass As String = ""
		Dim sMember As String = ""
		Dim sMemberType As String = ""
		
		Dim sOut As String = ""
		
		sOut = sPseudoCode
		
		oSuppGlobal = New CyvaTor.CSuppGlobalClass
		
		If InStr(sPseudoCode, "{ClassName}") > 0 Then
			sClass = ""
			Try
				scX = oSuppGlobal.CEFP(m_dteMain.ActiveDocument, , 120)
				' The result is cast to CodeClass; if the call or the cast fails, {ClassName}
				' becomes empty.
				ccX = scX
				sClass = ccX.Name
			Catch
			End Try
			
			sOut = Replace(sOut, "{ClassName}", sClass)
			
		End If
		
		If InStr(sPseudoCode, "{MemberName}") > 0 Or InStr(sPseudoCode, "{MemberType}") > 0 Then
			sMember = ""
			sMemberType = ""
			Try
				scX = oSuppGlobal.CEFP(m_dteMain.ActiveDocument, , 130)
			Catch
			End Try
			
			If Not (scX Is Nothing) Then
				' A property gives "property". A function that is not an operator gives "sub" when
				' its prototype starts with "system.void" and "function" otherwise. An operator
				' gives its name with its parameter list and "operator". Every other kind leaves
				' both values empty.
				Select Case scX.Kind
					Case EnvDTE.vsCMElement.vsCMElementProperty
						sMemberType = "property"
						sMember = scX.Name
					Case EnvDTE.vsCMElement.vsCMElementFunction
						Dim sProto As String = ""
						cfX = scX
						If cfX.FunctionKind <> EnvDTE.vsCMFunction.vsCMFunctionOperator Then
							sMember = scX.Name
							sProto = cfX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeInitExpression)
							If sProto.ToLower.StartsWith("system.void") Then
								sMemberType = "sub"
							ElseIf sProto.ToLower.StartsWith("void") Then 
								sMemberType = "function"
							Else
								sMemberType = "function"
							End If
						Else
							sMember = GetOperatorName(cfX)
							sMemberType = "operator"
						End If
				End Select
			End If
			sOut = Replace(sOut, "{MemberName}", sMember)
			sOut = Replace(sOut, "{MemberType}", sMemberType)
		End If
		
		oSuppGlobal = Nothing
		
		GetClassAndMemberInfo = sOut
		
	End Function
	
	''' <summary>
	''' Copies spaces and tabs and turns every other character into one space, keeping the width: a
	''' tab followed by "x = " gives a tab and four spaces.
	''' </summary>
	Private Function GetIndentChars(ByVal Line As String) As String
		Dim i As Integer
		Dim sCrrChar As String = ""
		Dim sRet As String = ""
		
		For i = 0 To Line.Length - 1
			
			sCrrChar = Line.Substring(i, 1)
			If sCrrChar.Equals(" ") OrElse sCrrChar.Equals(vbTab) Then
				sRet = sRet & sCrrChar
			Else
				sRet = sRet & " "
			End If
			
		Next i
		
		GetIndentChars = sRet
		
	End Function
	
	''' <summary>
	''' Appends the prototype from its first "(" to the end: for the prototype "Add(a, b)" the
	''' result is the name, a space and "(a, b)".
	''' </summary>
	Private Function GetOperatorName(ByVal cfX As EnvDTE.CodeFunction) As String
		
		Dim pos As Integer
		Dim sProto As String = ""
		
		GetOperatorName = cfX.Name
		sProto = cfX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeType)
		pos = InStr(1, sProto, "(")
		
		If (pos > 0) Then
			GetOperatorName = GetOperatorName & " " & Right(sProto, sProto.Length - pos + 1)
		End If
		
	End Function
	
	Private Function GetSolutionName(ByVal solX As EnvDTE.Solution) As String
		
		GetSolutionName = ""
		
		Try
			GetSolutionName = solX.Properties.Item("Name").Value
		Catch
			GetSolutionName = ""
		End Try
		
	End Function
	
	''' <summary>
	''' Returns the name of the first enabled language registered for the document's extension, or
	''' "" when none matches.
	''' </summary>
	Private Function GetLanguage(ByVal docX As EnvDTE.Document) As String
		On Error Resume Next
		
		Dim sExt As String = ""
		
		sExt = GetFileExtension(docX)
		
		For Each oLangItem As LangItem In m_items.Values
			If oLangItem.Extensions.Contains(sExt) Then
				Return oLangItem.LangName
			End If
		Next
		
		Return ""
		
	End Function
	
	''' <summary>
	''' Decides by language name whether the given line text, trimmed, lies in a comment; a language
	''' not listed is never treated as being in a comment. Block comments are checked only for the
	''' C-style, SQL and markup groups.
	''' </summary>
	Private Function InComment(ByVal docX As EnvDTE.Document, ByVal Line As String, ByVal iLine As Integer, ByVal iOffset As Integer) As Boolean
		
		Dim sCrrLine As String = Line.Trim
		InComment = False
		
		Select Case GetLanguage(docX).ToLower()
			Case "visual basic"
				' No block comment is tested here: a leading ' or REM, or a ' outside quotes,
				' decides alone.
				InComment = (sCrrLine.StartsWith("'") OrElse sCrrLine.StartsWith("REM ") OrElse IsInInlineComment(sCrrLine, "'"))
			Case "visual c#", "visual c++", "jscript"
				If sCrrLine.StartsWith("//") OrElse sCrrLine.StartsWith("/*") OrElse IsInInlineComment(sCrrLine, "//") OrElse IsInInlineComment(sCrrLine, "/*") Then
					InComment = True
				Else
					InComment = (IsInBlockComment(docX, iLine, iOffset, "/*", "*/"))
				End If
			Case "sql"
				If sCrrLine.StartsWith("--") OrElse sCrrLine.StartsWith("/*") OrElse IsInInlineComment(sCrrLine, "--") OrElse IsInInlineComment(sCrrLine, "/*") Then
					InComment = True
				Else
					InComment = (IsInBlockComment(docX, iLine, iOffset, "/*", "*/"))
				End If
			Case "xml", "html", "asp", "xaml"
				If sCrrLine.StartsWith("<!--") OrElse IsInInlineComment(sCrrLine, "<!--") Then
					InComment = True
				Else
					InComment = (IsInBlockComment(docX, iLine, iOffset, "<!--", "-->"))
				End If
		End Select
		
	End Function
	
	Private Function IsInBlockComment(ByVal docX As EnvDTE.Document, ByVal iLine As Integer, ByVal iOffset As Integer, Optional ByVal StartC As String = "/*", Optional ByVal EndC As String = "*/") As Boolean
		
		Dim epX As EnvDTE.EditPoint
		Dim epStart As EnvDTE.EditPoint
		Dim epEnd As EnvDTE.EditPoint
		Dim iStartC As Integer
		Dim iEndC As Integer
		Dim sText As String = ""
		IsInBlockComment = False
		
		Try
			
			epStart = CType(docX.Object("TextDocument"), EnvDTE.TextDocument).Selection.ActivePoint.CreateEditPoint
			epStart.MoveToLineAndOffset(iLine, iOffset)
			epX = epStart.CreateEditPoint
			epEnd = epStart.CreateEditPoint
			
			epEnd.StartOfLine()
			sText = epStart.GetText(epEnd)
			
			If epStart.Line > 20 Then
				epX.LineUp(20)
			Else
				epX.LineUp(epStart.Line)
			End If
			
			epX.StartOfLine()
			
			' The lines above are placed before the current line's text, so the string reads in
			' document order.
			sText = epX.GetText(epEnd) & sText
			
			iStartC = InStrRev(sText, StartC)
			If iStartC = 0 Then Exit Function
			
			sText = Mid(sText, iStartC)
			
			iEndC = InStr(sText, EndC)
			If iEndC > 0 Then Exit Function
			
			IsInBlockComment = True
			
		Catch
			IsInBlockComment = False
		Finally
			epX = Nothing
			epEnd = Nothing
		End Try
		
	End Function
	
	''' <summary>
	''' Looks at each occurrence of the prefix after position 0 and reports True at the first one
	''' preceded by an even number of quotes, that is, one outside any string. In x = "a'b" ' c the
	''' first ' follows one quote and is skipped, while the second follows two and is a comment.
	''' Position 0 is left to the callers' StartsWith tests.
	''' </summary>
	Private Function IsInInlineComment(ByVal Line As String, ByVal CommentPrefix As String) As Boolean
		
		Dim iPrefIndex As Integer = Line.IndexOf(CommentPrefix)
		
		IsInInlineComment = False
		
		Do While iPrefIndex > 0
			If SyvoRix.CodeSMART2008_2K5.Globals.Utils.StrCount(Line.Substring(0, iPrefIndex), ControlChars.Quote) Mod 2 = 0 Then
				IsInInlineComment = True
				Exit Do
			End If
			iPrefIndex = Line.IndexOf(CommentPrefix, iPrefIndex + 1)
		Loop
		
	End Function
	
	''' <summary>
	''' The backing fields below are loaded by LoadAutoTextKeys and can be changed by callers
	''' afterwards.
	''' </summary>
	Private m_bEnabledInComments As Boolean
	Public Property EnabledInComments() As Boolean
		Get
			EnabledInComments = m_bEnabledInComments
		End Get
		Set(ByVal Value As Boolean)
			m_bEnabledInComments = Value
		End Set
	End Property
	
	Private m_bEnabled As Boolean
	Public Property Enabled() As Boolean
		Get
			Enabled = m_bEnabled
		End Get
		Set(ByVal Value As Boolean)
			m_bEnabled = Value
		End Set
	End Property
	
	Private m_bUseShiftTab As Boolean
	Public Property UseShiftTab() As Boolean
		Get
			UseShiftTab = m_bUseShiftTab
		End Get
		Set(ByVal Value As Boolean)
			m_bUseShiftTab = Value
		End Set
	End Property
	
	Private m_bSpaceKeyEnabled As Boolean
	Public Property SpaceKeyEnabled() As Boolean
		Get
			SpaceKeyEnabled = m_bSpaceKeyEnabled
		End Get
		Set(ByVal Value As Boolean)
			m_bSpaceKeyEnabled = Value
		End Set
	End Property
	
	Private m_bEnterKeyEnabled As Boolean
	Public Property EnterKeyEnabled() As Boolean
		Get
			EnterKeyEnabled = m_bEnterKeyEnabled
		End Get
		Set(ByVal Value As Boolean)
			m_bEnterKeyEnabled = Value
		End Set
	End Property
	
	Private m_sSpace As String = ""
	Private m_sEnter As String = ""
	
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
	
	''' <summary>
	''' Takes the text after the last period of the project item's name, in lower case: "Form1.VB"
	''' gives "vb". A name with no period is returned whole in lower case.
	''' </summary>
	Private Function GetFileExtension(ByVal docX As EnvDTE.Document) As String
		On Error Resume Next
		Dim iPeriod As Integer
		
		Dim sFile As String = docX.ProjectItem.Name
		iPeriod = InStrRev(sFile, ".")
		GetFileExtension = ""
		
		GetFileExtension = LCase(Right(sFile, Len(sFile) - iPeriod))
		
	End Function
	
	''' <summary>
	''' True only when AutoText is enabled and the document's extension belongs to an enabled
	''' language.
	''' </summary>
	Public Function IsDocumentOK(ByVal tdX As EnvDTE.TextDocument) As Boolean
		
		On Error Resume Next
		
		Dim sType As String = ""
		
		If Not m_bEnabled Then Return False
		
		sType = GetFileExtension(tdX.Parent)
		If sType.Trim.Length = 0 Then Return False
		
		For Each oLangItem As LangItem In m_items.Values
			If oLangItem.Extensions.Contains(sType) Then
				Return True
			End If
		Next
		
		Return False
		
	End Function
	
	
	''' <summary>
	''' Runs its updates once per code database: once the "NewLangItems" property exists, it returns
	''' at once. Otherwise it adds the Extensions and Enabled columns, fills empty extensions of
	''' known languages, appends missing language rows, adds default items for six languages and
	''' finally appends the marker property. On Error Resume Next lets the later steps, including
	''' the marker, run after a step fails.
	''' </summary>
	Private Sub EnsureDatabaseIntegrity()
		' Include here anything that need to be done upon updates and hence make it something that can be called
		' from the .addin file or from the LoadAutoTextItems Event.
		
		On Error Resume Next
		
		Dim bAsp As Boolean
		Dim bJScript As Boolean
		Dim bXaml As Boolean
		Dim bXml As Boolean
		Dim bSql As Boolean
		Dim bVC As Boolean
		Dim bVBasic As Boolean
		Dim bVCSharp As Boolean
		Dim bHTML As Boolean
		Dim sDrive As String = ""
		
		'======================================
		'FILL IN THE REQUIRED STATIC LANGUAGES
		'======================================
		Dim rs As DAO.Recordset
		
		If Not m_oDbServer.InsureDbOpened(False) Then Exit Sub
		
		If ExistsPropertyInDB Then Exit Sub
		
		AddFieldIfMissing("Extensions", DAO.DataTypeEnum.dbText, 255, DAO.FieldAttributeEnum.dbVariableField, True, "")
		AddFieldIfMissing("Enabled", DAO.DataTypeEnum.dbBoolean, 1, DAO.FieldAttributeEnum.dbFixedField, False, True)
		
		' Names are compared in lower case, so a row named "Visual Basic" or "VISUAL BASIC" counts
		' as present, and only its empty extensions are filled.
		rs = m_oDbServer.gDbCode.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
		With rs
			.MoveFirst()
			Do While Not .EOF
				
				If Not IsDBNull(.Fields("Name").Value) Then
					Select Case CStr(.Fields("Name").Value).ToLower

                        Case "visual basic"
                            If Not bVBasic Then bVBasic = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CStr(.Fields("Extensions").Value)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "vb"
                                .Fields("Enabled").Value = True
                                .Update()
                            End If

                        Case "visual c#"
                            If Not bVCSharp Then bVCSharp = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CStr(.Fields("Extensions").Value)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "cs"
                                .Fields("Enabled").Value = True
                                .Update()
                            End If

                        Case "visual c++"
                            If Not bVC Then bVC = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CStr(.Fields("Extensions").Value)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "h;hpp;c;cpp;cxx;cc;idl"
                                .Fields("Enabled").Value = True
                                .Update()
                            End If

                        Case "html"
                            If Not bHTML Then bHTML = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CStr(.Fields("Extensions").Value)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "html;htm;css"
                                .Fields("Enabled").Value = True
                                .Update()
                            End If

                        Case "xml"
                            If Not bXml Then bXml = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CStr(.Fields("Extensions").Value)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "xml"
                                .Fields("Enabled").Value = True
                                .Update()
                            End If

                        Case "sql"
                            If Not bSql Then bSql = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CStr(.Fields("Extensions").Value)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "sql"
                                .Fields("Enabled").Value = True
                                .Update()
                            End If

                        Case "asp"
                            If Not bAsp Then bAsp = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CStr(.Fields("Extensions").Value)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "aspx;ascx;asax;asmx;ashx"
                                .Fields("Enabled").Value = True
                                .Update()
                            End If

                        Case "xaml"
                            If Not bXaml Then bXaml = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CStr(.Fields("Extensions").Value)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "xaml"
                                .Fields("Enabled").Value = True
                                .Update()
                            End If

                        Case "jscript"
                            If Not bJScript Then bJScript = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CStr(.Fields("Extensions").Value)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "js"
                                .Fields("Enabled").Value = True
                                .Update()
                            End If
                    End Select
                End If

                .MoveNext()
            Loop
			
		End With
		
		' Each language whose name was not found above is appended, enabled and with its default
		' extensions.
		AddLanguageData(rs, Not bVBasic, "Visual Basic", "vb")
		AddLanguageData(rs, Not bVCSharp, "Visual C#", "cs")
		AddLanguageData(rs, Not bVC, "Visual C++", "h;hpp;c;cpp;cxx;cc;idl")
		AddLanguageData(rs, Not bHTML, "HTML", "html;htm;css")
		AddLanguageData(rs, Not bXml, "XML", "xml")
		AddLanguageData(rs, Not bSql, "SQL", "sql")
		AddLanguageData(rs, Not bAsp, "ASP", "aspx;ascx;asax;asmx;ashx")
		AddLanguageData(rs, Not bXaml, "XAML", "xaml")
		AddLanguageData(rs, Not bJScript, "JScript", "js")
		
		'FILL IN THE STATIC AUTO TEXT
		AddDefaultItems(rs, "HTML")
		AddDefaultItems(rs, "XML")
		AddDefaultItems(rs, "SQL")
		AddDefaultItems(rs, "ASP")
		AddDefaultItems(rs, "XAML")
		AddDefaultItems(rs, "JScript")
		
		AddPropertyInDB()
		
		rs.Close()
		rs = Nothing
		
	End Sub

    ''' <summary>
    ''' Reading a missing property raises an error; On Error Resume Next leaves the variable
    ''' Nothing, which gives False.
    ''' </summary>
    Private Function ExistsPropertyInDB() As Boolean
        On Error Resume Next

        Dim oProperty As DAO.Property = Nothing

        oProperty = m_oDbServer.gDbCode.Properties("NewLangItems")

        ExistsPropertyInDB = Not (oProperty Is Nothing)

    End Function
	
	''' <summary>
	''' Creates a text property with the value "added". Because it exists, later runs of
	''' EnsureDatabaseIntegrity are skipped. A failure is shown to the user.
	''' </summary>
	Private Sub AddPropertyInDB()
		
		Dim oProperty As DAO.Property
		
		Try
			oProperty = m_oDbServer.gDbCode.CreateProperty("NewLangItems", DAO.DataTypeEnum.dbText, "added")
			m_oDbServer.gDbCode.Properties.Append(oProperty)
			
		Catch ex As Exception
			SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Failed marking the 'Personal.mdb' as being updated with default AutoText items.", ex)
		End Try
		
	End Sub
	
	''' <summary>
	''' Checks for the column by reading it from an open recordset; a missing column raises an error
	''' that leaves fld Nothing, and only then is the column created through the table definition.
	''' The recordset is closed before the definition changes.
	''' </summary>
	Private Sub AddFieldIfMissing(ByVal Name As String, ByVal fieldtype As DAO.DataTypeEnum, ByVal length As Integer, ByVal attributes As Integer, ByVal required As Boolean, ByVal defaultvalue As Object)
		
		On Error Resume Next
		
		Dim rs As DAO.Recordset
		Dim fld As DAO.Field
		
		rs = m_oDbServer.gDbCode.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
		If rs Is Nothing Then Exit Sub
		
		fld = Nothing
		
		fld = rs.Fields(Name)
		rs.Close()
		rs = Nothing
		
		If fld Is Nothing Then
			'field not yet in database
			With m_oDbServer.gDbCode.TableDefs("Languages")
				fld = .CreateField(Name, fieldtype, length)
				fld.Attributes = attributes
				fld.DefaultValue = defaultvalue
				fld.Required = required
				.Fields.Append(fld)
			End With
		End If
		
		fld = Nothing
		
	End Sub
	
	''' <summary>
	''' Uses the AppPath setting when the Connector dll exists in that folder, and the folder of
	''' this assembly otherwise; the result always ends in a backslash, so "C:\Tools" becomes
	''' "C:\Tools\" when the dll is there.
	''' </summary>
	Private Function GetAppPath() As String

		Dim sRet As String = ""
		sRet = CStr(m_oAppSettings_HKCU.GetSetting("Settings", "AppPath", ""))
		If sRet.Length > 0 Then
			If Not sRet.EndsWith("\") Then sRet = sRet & "\"
			If Not System.IO.File.Exists(sRet & "SyvoRix.CodeSMART2008_2K5.Connector.dll") Then
				sRet = Me.GetType.Assembly.Location
				sRet = sRet.Substring(0, sRet.LastIndexOf("\"))
				If Not sRet.EndsWith("\") Then sRet = sRet & "\"
			End If
		Else
			sRet = Me.GetType.Assembly.Location
			sRet = sRet.Substring(0, sRet.LastIndexOf("\"))
			If Not sRet.EndsWith("\") Then sRet = sRet & "\"
		End If
		Return sRet
	End Function
	
	''' <summary>
	''' Appends a row only when bCanAdd is True; the recordset stays open for the caller.
	''' </summary>
	Private Sub AddLanguageData(ByVal rs As DAO.Recordset, ByVal bCanAdd As Boolean, ByVal Name As String, ByVal Extensions As String)
		'This sub add the required languages to the "Languages" table
		
		If bCanAdd Then
			With rs
				.AddNew()
				.Fields("Name").Value = Name
				.Fields("Extensions").Value = Extensions
				.Fields("Enabled").Value = True
				.Update()
			End With
		End If
		
	End Sub
	
	''' <summary>
	''' Reloads the languages first, which also runs the database update, then reads every enabled
	''' MacroDefs row that has code into the alias table of its language.
	''' </summary>
	Public Sub LoadAutoTextItems()
		
		Dim langID As Integer
		'----------------------------------
		'READ THE MACROS AND POST THEM TO THE CAutoText WINDOW
		'----------------------------------
		
		Dim rs As DAO.Recordset = Nothing
		
		LoadLanguages()
		
		If Not m_oDbServer.InsureDbOpened(False) Then Exit Sub
		
		Try
			rs = m_oDbServer.gDbCode.OpenRecordset("MacroDefs", DAO.RecordsetTypeEnum.dbOpenTable)
		Catch
		End Try
		If Not rs Is Nothing Then
			
			With rs
				
				' MoveFirst runs only on a non-empty table, avoiding the error it raises when
				' there is no row.
				If Not (.BOF And .EOF) Then .MoveFirst()
				Do While Not .EOF
					
					If CBool(.Fields("Enabled").Value) Then
						If Not IsDBNull(.Fields("Code").Value) AndAlso
						   CStr(.Fields("Code").Value).Length > 0 Then
							
							Try
								
								langID = CInt(.Fields("LangID").Value)
								
								' The key is the lowercased alias and the value is "MacroID_Code".
								' A language missing from m_items, for example a disabled one, or
								' an alias repeated within a language makes this throw, and the
								' row is skipped, so the first such alias wins.
								m_items(langID).Aliases.Add(CStr(.Fields("Alias").Value).ToLower, CStr(.Fields("MacroID").Value) & "_" & CStr(.Fields("Code").Value))
								
							Catch
							End Try
							
						End If
					End If
					
					' A failed move ends the loop instead of reading the same row again.
					Try
						.MoveNext()
					Catch
						Exit Do
					End Try
					
				Loop
				
			End With
			
			rs.Close()
			rs = Nothing
			
		End If
		
	End Sub
	
	''' <summary>
	''' Runs EnsureDatabaseIntegrity, then replaces m_items with a new dictionary before checking
	''' the database, so an unopened database leaves an empty table rather than Nothing. Only rows
	''' that are enabled and have a name, extensions and a positive ID are kept, and a repeated ID
	''' keeps the first row.
	''' </summary>
	Private Sub LoadLanguages()
		
		Dim sName As String
		Dim sExts As String
		Dim iID As Integer
		Dim rs As DAO.Recordset
		
		sName = ""
		sExts = ""
		iID = 0
		
		EnsureDatabaseIntegrity()
		
		m_items = New Generic.Dictionary(Of Integer, LangItem)
		
		If Not m_oDbServer.InsureDbOpened(False) Then Exit Sub
		
		rs = m_oDbServer.gDbCode.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
		If Not rs Is Nothing Then
			
			With rs
				
				Do While Not .EOF
					If Not IsDBNull(.Fields("Enabled").Value) Then
						If CBool(.Fields("Enabled").Value) = True Then
							If Not IsDBNull(.Fields("Name").Value) AndAlso
							   Not IsDBNull(.Fields("Extensions").Value) AndAlso
							   Not IsDBNull(.Fields("LangID").Value) Then
								
								sName = CStr(.Fields("Name").Value)
								sExts = CStr(.Fields("Extensions").Value)
								iID = CInt(.Fields("LangID").Value)
								
								If sName.Length > 0 And sExts.Length > 0 And iID > 0 Then
									If Not m_items.ContainsKey(iID) Then
										m_items.Add(iID, New LangItem(iID, sName, sExts))
									End If
								End If
								
							End If
						End If
					End If
					.MoveNext()
				Loop
				
			End With
			
			rs.Close()
			rs = Nothing
			
		End If
		
	End Sub
	
End Class
End Namespace
