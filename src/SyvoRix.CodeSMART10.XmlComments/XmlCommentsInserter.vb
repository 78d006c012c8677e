Option Strict Off
Option Explicit On
Imports System.Collections.Generic

Partial Public Class XmlCommentsInserter

#Region "Private Constants"

	''' <summary>
	''' Markers recognised by InsertXMLComment inside a template body. They are stripped before
	''' insertion and only steer the caret or the selection afterwards.
	''' </summary>
	Private Const RW_SELBEGIN As String = "{SB}" 'redirect to beginning of selection here
	Private Const RW_SELEND As String = "{SE}" 'redirect to end of selection here
	Private Const RW_CURSOR As String = "{C}" 'position cursor here

	''' <summary>
	''' Registry section that holds the per-language enable switches. ReadSettings reads it, and it
	''' is written when the user accepts the enable prompt.
	''' </summary>
	Private Const S_REG_XML As String = "XML Comments"

#End Region

#Region "Private static variables"

	''' <summary>
	''' These are shared so the nested XmlCommentsVB and XMLCommentsCSharp classes can read and set
	''' them. ReadSettings refreshes both before each key or insert request.
	''' </summary>
	Private Shared m_bEnableXMLVB As Boolean
	Private Shared m_bEnableXMLCSharp As Boolean

#End Region

#Region "Private object variables"

	Private m_oXMLCommentsVB As XmlCommentsVB
	Private m_oXMLCommentsCSharp As XMLCommentsCSharp
	Private m_bFromCommandLine As Boolean

#End Region

#Region "Private static objects"

	''' <summary>
	''' This is shared, so every new instance overwrites it. The shared helpers and the nested
	''' classes use whichever value was stored last. m_oAppSettings_HKCU and m_oDBServer work the
	''' same way.
	''' </summary>
	Private Shared m_dteMain As EnvDTE80.DTE2
	Private m_addinMain As EnvDTE.AddIn

	Private Shared m_oAppSettings_HKCU As DraraRen.CAppSettings
	Private m_oAppSettings_HKLM As DraraRen.CAppSettings

	Private Shared m_oDBServer As SyvoRix.CodeSMART10.Globals.DbServer
	Private m_WindowHandler As Utility.WindowHandler

#End Region

#Region "Construction and destruction"

	''' <summary>
	''' Stores the environment objects, creates one handler per language and loads the enable
	''' switches. ReadSettings must run after m_oAppSettings_HKCU is assigned, because it reads
	''' through that field.
	''' </summary>
	Public Sub New(oDTE As EnvDTE80.DTE2, _
								oAddIn As EnvDTE.AddIn, _
								ByVal oAppSettings_HKCU As DraraRen.CAppSettings, _
								ByVal oAppSettings_HKLM As DraraRen.CAppSettings, _
								ByVal oDbServer As SyvoRix.CodeSMART10.Globals.DbServer, _
								ByVal oWindowHandler As Utility.WindowHandler, _
								ByVal bFromCommandLine As Boolean)

		'Save a copy here for the rest of the class to use, when needed
		m_dteMain = oDTE
		m_addinMain = oAddIn
		m_oAppSettings_HKCU = oAppSettings_HKCU
		m_oAppSettings_HKLM = oAppSettings_HKLM
		m_oDBServer = oDbServer
		m_WindowHandler = oWindowHandler
		m_bFromCommandLine = bFromCommandLine

		m_oXMLCommentsVB = New XmlCommentsVB
		m_oXMLCommentsCSharp = New XMLCommentsCSharp

		'Set our class variables depending on what is in the registry
		ReadSettings()

	End Sub

	Public Sub Shutdown()
		Try
		Catch
		End Try

		Try
			m_oXMLCommentsVB = Nothing
		Catch
		End Try

		Try
			m_oXMLCommentsCSharp = Nothing
		Catch
		End Try

	End Sub

#End Region

#Region "Public Functions"

	''' <summary>
	''' Returns True only when a language handler acted on the key. KeyCode and Shift are declared
	''' ByRef but are passed on by value, so the caller's values are never changed. A missing
	''' document returns False before any setting is read.
	''' </summary>
	Public Function IsXMLSpecialKey(ByRef KeyCode As Short, _
											   ByRef Shift As Short, _
											   ByVal sChar As String, _
											   ByVal tdX As EnvDTE.TextDocument, _
											   ByVal sLanguage As String) As Boolean
		Dim bIsXMLSpecialKey As Boolean = False

		If Not tdX Is Nothing Then
			If IsXMLSpecialKeyEx(KeyCode, Shift, sChar, tdX, sLanguage) Then
				bIsXMLSpecialKey = True
			End If
		End If

		Return bIsXMLSpecialKey

	End Function

	''' <summary>
	''' Dispatches on the code-model language of the active document. If there is no document, no
	''' file code model, or reading it fails, nothing is done. Languages other than the two handled
	''' ones are ignored.
	''' </summary>
	Public Sub InsertXMLCommentsInActiveDocument()
		Dim CurrentLanguage As String = ""

		'Set our class variables depending on what is in the registry
		ReadSettings()

		Dim tdX As EnvDTE.TextDocument
		Try
			tdX = m_dteMain.ActiveDocument.Object("TextDocument")
			CurrentLanguage = tdX.Parent.ProjectItem.FileCodeModel.Language
		Catch
			tdX = Nothing
		End Try
		If Not tdX Is Nothing Then
			Select Case CurrentLanguage
				Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
					m_oXMLCommentsVB.InsertXMLCommentsInActiveDocument()
				Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
					m_oXMLCommentsCSharp.InsertXMLCommentsInActiveDocument()
			End Select
		End If
	End Sub

#End Region

#Region "Private Functions"

	 ''' <summary>
	 ''' The enable switches are re-read on every keystroke, so a changed option takes effect at
	 ''' once. The VB path handles Enter, slash and quote; the C# path handles only slash. Any other
	 ''' language or key returns False.
	 ''' </summary>
	 Private Function IsXMLSpecialKeyEx(ByVal KeyCode As Short, _
											ByVal Shift As Short, _
											ByVal sChar As String, _
											ByVal tdX As EnvDTE.TextDocument, _
											ByVal sLanguage As String) As Boolean

		Dim sKey As String = ""
		Dim CurrentLanguage As String = ""
		Dim bIsSpecialKey As Boolean

		'Set our class variables depending on what is in the registry
		ReadSettings()

		CurrentLanguage = sLanguage

		Select Case CurrentLanguage
			Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"

				'Check to see if the VB.NET XML comments are enabled or not.
				'-----------------------------------------------------------
				If Not m_bEnableXMLVB Then
					Return False
				End If

				Try
					sKey = GetXMLSpecialKey(KeyCode, Shift, sChar, sLanguage)
				Catch
					sKey = ""
				End Try

				Select Case sKey
					Case vbCr
						bIsSpecialKey = m_oXMLCommentsVB.HandleEnterKey(tdX)
					' The closing '>' is recognised by GetXMLSpecialKey but is left to the editor
					' here.
					Case ">"
						bIsSpecialKey = False
					Case "/"
						bIsSpecialKey = m_oXMLCommentsVB.HandleSlashKey(tdX)
					Case "'"
						bIsSpecialKey = m_oXMLCommentsVB.HandleQuoteKey(tdX)
					Case Else
						bIsSpecialKey = False
				End Select

			Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"

				'Check to see if the C# XML comments are enabled or not.
				'--------------------------------------------------------
				If Not m_bEnableXMLCSharp Then
					Return False
				End If

				Try
					sKey = GetXMLSpecialKey(KeyCode, Shift, sChar, sLanguage)
				Catch
					sKey = ""
				End Try

				Select Case sKey
					Case "/"
						bIsSpecialKey = m_oXMLCommentsCSharp.HandleSlashKey(tdX)
					Case Else
						bIsSpecialKey = False
				End Select

			Case Else
				bIsSpecialKey = False
		End Select

		Return bIsSpecialKey

	End Function

#End Region

#Region "Private application settings methods"

	''' <summary>
	''' Under Option Strict Off the GetSetting result converts to Boolean. The default of 1 means a
	''' missing value leaves the feature enabled.
	''' </summary>
	Private Sub ReadSettings()

		'Get Enable/disable XML comments for members (Visual Basic)
		'-----------------------------------------------------------
		m_bEnableXMLVB = m_oAppSettings_HKCU.GetSetting(S_REG_XML, "EnableTemplatesSupportVB", 1)

		'Get Enable/disable XML comments for members (C#)
		'-------------------------------------------------
		m_bEnableXMLCSharp = m_oAppSettings_HKCU.GetSetting(S_REG_XML, "EnableTemplatesSupportCSharp", 1)

	End Sub

	''' <summary>
	''' Reduces the typed character to the ones the language handler cares about; anything else
	''' becomes "". KeyCode and Shift are not consulted. A Nothing sChar throws inside the Try and
	''' also gives "".
	''' </summary>
	Private Function GetXMLSpecialKey(ByVal KeyCode As Short, ByVal Shift As Short, ByVal sChar As String, ByVal CurrentLanguage As String) As String
		Try
			Select Case CurrentLanguage
				Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
					If sChar.Equals("'") OrElse sChar.Equals(vbCr) OrElse sChar.Equals(">") OrElse sChar.Equals("/") Then
						Return sChar
					Else
						Return ""
					End If
				Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
					If sChar.Equals("/") Then
						Return sChar
					Else
						Return ""
					End If
				Case Else
					Return ""
			End Select
		Catch
		End Try
		Return ""
	End Function

#End Region

#Region "Private Utility Functions"

	''' <summary>
	''' Returns the leading whitespace of Line. Example: "    Sub Run()" gives "    ". An all-blank
	''' line gives the whole line, because TrimStart leaves it empty.
	''' </summary>
	Private Shared Function GetLineIndentString(ByVal Line As String) As String
		Return Line.Substring(0, Line.Length - Line.TrimStart.Length)
	End Function
	''' <summary>
	''' The TemplateTypes value is the key of a row in the XMLComments table, and that row's Comment
	''' text overrides the generated default. Unmapped kinds keep 0, skip the database and go
	''' straight to GetDefaultXMLTemplate.
	''' </summary>
	Private Shared Function GetCustomXMLTemplate(ByVal celX As EnvDTE.CodeElement) As String

		'Look up a custom template for the code element in the database,
		'falling back to the default template if there is none.
		'-----------------------------------------------------------------------
		Dim sAns As String = ""
		Dim iTemplateID As Integer

		Select Case celX.Kind
			Case EnvDTE.vsCMElement.vsCMElementNamespace
				iTemplateID = TemplateTypes.TTNamespace

			Case EnvDTE.vsCMElement.vsCMElementClass
				iTemplateID = TemplateTypes.TTClass

			Case EnvDTE.vsCMElement.vsCMElementInterface
				iTemplateID = TemplateTypes.TTInterface

			Case EnvDTE.vsCMElement.vsCMElementStruct
				iTemplateID = TemplateTypes.TTStructure

			Case EnvDTE.vsCMElement.vsCMElementEnum
				iTemplateID = TemplateTypes.TTEnum

			Case EnvDTE.vsCMElement.vsCMElementDelegate
				iTemplateID = TemplateTypes.TTDelegate

			Case EnvDTE.vsCMElement.vsCMElementVariable
				iTemplateID = TemplateTypes.TTField

			Case EnvDTE.vsCMElement.vsCMElementProperty
				iTemplateID = TemplateTypes.TTProperty

			' Declare statements share the method template row. GetDefaultXMLTemplate does not
			' list DeclareDecl, so without a stored row they get no template.
			Case EnvDTE.vsCMElement.vsCMElementFunction, _
					EnvDTE.vsCMElement.vsCMElementDeclareDecl

				iTemplateID = TemplateTypes.TTMethod

			Case EnvDTE.vsCMElement.vsCMElementEventsDeclaration, _
					EnvDTE.vsCMElement.vsCMElementEvent
				iTemplateID = TemplateTypes.TTEvent

			Case Else
				iTemplateID = 0
		End Select

		sAns = ""
		If iTemplateID > 0 Then
			' sAns stays "" and the default template is used when the database cannot be opened,
			' the recordset cannot be opened, no row matches, or Comment is null or empty.
			If m_oDBServer.InsureDbOpened(False) Then
				Dim rs As DAO.Recordset
				Try
					rs = m_oDBServer.gDbTeam.OpenRecordset("XMLComments", DAO.RecordsetTypeEnum.dbOpenTable)
				Catch
					rs = Nothing
				End Try

				If Not rs Is Nothing Then
					With rs
						' A table-type DAO recordset needs its Index set before Seek. NoMatch then
						' reports whether the key was found.
						.Index = "XMLCommentID"
						.Seek("=", iTemplateID)
						If Not .NoMatch Then
							If Not IsDBNull(.Fields("Comment").Value) Then
								sAns = .Fields("Comment").Value
							End If
						End If
					End With
					rs.Close()
					rs = Nothing
				End If
			End If
		End If

		If sAns.Length = 0 Then
			sAns = GetDefaultXMLTemplate(celX)
		End If

		Return sAns

	End Function

	''' <summary>
	''' Returns "" for kinds outside the list, and the callers then insert nothing. Only functions
	''' get param and returns lines. The {C} marker puts the caret inside the summary.
	''' </summary>
	Private Shared Function GetDefaultXMLTemplate(ByVal celX As EnvDTE.CodeElement) As String

		'Automatically generate XML comment template for given code element
		'------------------------------------------------------------------
		Dim cfX As EnvDTE.CodeFunction
		Dim prX As EnvDTE.CodeProperty
		Dim prmX As EnvDTE.CodeParameter
		Dim sPrototype As String = ""
		Dim sAns As String = ""

		Select Case celX.Kind
			Case EnvDTE.vsCMElement.vsCMElementNamespace, _
			EnvDTE.vsCMElement.vsCMElementClass, _
			EnvDTE.vsCMElement.vsCMElementInterface, _
			EnvDTE.vsCMElement.vsCMElementStruct, _
			EnvDTE.vsCMElement.vsCMElementEnum, _
			EnvDTE.vsCMElement.vsCMElementDelegate, _
			EnvDTE.vsCMElement.vsCMElementVariable, _
			EnvDTE.vsCMElement.vsCMElementProperty, _
			EnvDTE.vsCMElement.vsCMElementEvent, _
			EnvDTE.vsCMElement.vsCMElementFunction, _
			EnvDTE.vsCMElement.vsCMElementEventsDeclaration
				'Do nothing, remain with code

			Case Else
				Return ""
		End Select

		sAns = "<summary>" & vbCrLf

		'We put a special string here that specifies where the cursor should go
		'----------------------------------------------------------------------
		sAns &= "    " & RW_CURSOR & vbCrLf

		sAns &= "</summary>"
		If celX.Kind = EnvDTE.vsCMElement.vsCMElementFunction Then
			cfX = celX
			If cfX.Parameters.Count > 0 Then
				' Adds the param pattern line after the summary; ParseParameters repeats it once per
				' parameter, in declaration order.
				sAns &= vbCrLf & "<param name=""{ParameterName}""></param>"
			End If

			'Get function prototype including its type, in lower case
			'--------------------------------------------------------------------
			sPrototype = cfX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeType).ToLower
			' The lowered type prototype begins with the return type, so a C# method returning
			' nothing starts with "system.void " and gets no returns line.
			If cfX.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" Then

				'Use Void instead of .NET Types List for
				'Void for functions with no return type
				'-------------------------------------
				If Not (sPrototype.StartsWith("system.void ")) Then
					sAns &= vbCrLf & "<returns></returns>"
				End If

			Else

				'Include a returns for VB.NET function with a return type
				'---------------------------------------------------------

				If cfX.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
					' A VB prototype contains " as " only when a type clause follows the name. An
					' IndexOf at or below 0 means there is no such clause, so no returns line is
					' added.
					If Not sPrototype.IndexOf(" as ") <= 0 Then
						sAns &= vbCrLf & "<returns></returns>"
					End If
				End If
			End If
		End If

		Return sAns

	End Function

	''' <summary>
	''' {SB} takes precedence over {C}. When {SB} is present, every {C} is dropped and the text
	''' between {SB} and the last {SE} is selected after insertion; without an {SE} the selection
	''' runs to the end of the body. When {SB} is absent, stray {SE} markers are dropped and {C}
	''' alone places the caret. With no marker at all the caret is not moved and epX ends after the
	''' inserted text. Any exception is swallowed.
	''' </summary>
	Private Shared Sub InsertXMLComment(ByVal epX As EnvDTE.EditPoint, ByVal XMLBody As String, Optional ByVal bAddVbCrLf As Boolean = False)
		' Purpose   : Inserts an xml comment body starting at epX
		'             Recognizes entries of {SB} for beginning
		'               of selection, and {SE} for end of selection
		'               {C} for position of cursor
		'             If no entry at all, puts cursor following insertion
		' Inputs    : epX - EnvDTE.EditPoint object that XMLBody will be inserted at
		'             XMLBody - string containing xml comments
		Dim iSBLoc As Int32
		Dim iSELoc As Int32
		Dim sPreY As String = ""
		Dim sSelY As String = ""
		Dim sPostY As String = ""
		Dim epY As EnvDTE.EditPoint
		Dim epSY As EnvDTE.EditPoint = Nothing
		Dim epEY As EnvDTE.EditPoint = Nothing
		Dim cgX As New DraraRen.CSuppGlobal
		Dim undoY As DraraRen.CUndoContextClass = Nothing
		Dim bUndoOpen As Boolean = False

		' Since this routine is centralized, validate non-blank XMLBody
		'--------------------------------------------------------------
		If XMLBody.Trim.Length = 0 Then
			Exit Sub
		End If

		Try
			' Parse XMLBody into the three sections
			' Default is using location of cursor {C}
			'   as the start and end pts.
			'------------------------------------------
			iSBLoc = XMLBody.IndexOf(RW_SELBEGIN)
			If iSBLoc >= 0 Then
				' Has a value for {SB}, need to remove {SB}, then find {SE},
				'   and remove it, if there is a value
				'-------------------------------------------------------------

				' Remove selection begin delimiter
				'---------------------------------
				XMLBody = XMLBody.Replace(RW_SELBEGIN, "")

				XMLBody = XMLBody.Replace(RW_CURSOR, "")

				' Remove selection end delimiter
				' Look for last, since theoretically may be some in the selection
				'----------------------------------------------------------------
				iSELoc = XMLBody.LastIndexOf(RW_SELEND)

				If iSELoc >= 0 Then
					' Removes every {SE} before the last one, so only the last survives, then
					' finds that one again in the shortened string. Example: "{SB}a{SE}b{SE}c"
					' becomes "ab{SE}c" here, so the selection is "ab" and "c" follows it.
					XMLBody = XMLBody.Substring(0, iSELoc).Replace(RW_SELEND, "") & XMLBody.Substring(iSELoc)
					' Update iSELoc to the new location for alter substring routine
					'--------------------------------------------------------------
					iSELoc = XMLBody.LastIndexOf(RW_SELEND)
					XMLBody = XMLBody.Replace(RW_SELEND, "")
				Else
					' Use end of string for iSELoc
					'-----------------------------
					iSELoc = XMLBody.Length
				End If
				' Worked example: "x{SB}yy{SE}z" gives iSBLoc 1 and iSELoc 3, so sPreY is "x",
				' sSelY is "yy" and sPostY is "z".
				sPreY = XMLBody.Substring(0, iSBLoc)
				sSelY = XMLBody.Substring(iSBLoc, iSELoc - iSBLoc)
				sPostY = XMLBody.Substring(iSELoc)
			Else

				XMLBody = XMLBody.Replace(RW_SELEND, "")

				iSBLoc = XMLBody.IndexOf(RW_CURSOR)
				If iSBLoc >= 0 Then
					' Need to insert XMLBody, then move the cursor
					' back to the start of the selection positions
					'------------------------------------------------------------

					' Remove cursor location tag
					'---------------------------
					iSELoc = iSBLoc
					XMLBody = XMLBody.Replace(RW_CURSOR, "")
					' With only {C}, iSBLoc equals iSELoc, so sSelY is empty and the caret lands
					' between sPreY and sPostY. Example: "<summary>{C}" splits at 9 into
					' "<summary>" and "".
					sPreY = XMLBody.Substring(0, iSBLoc)
					sPostY = XMLBody.Substring(iSBLoc)
					sSelY = ""
				End If
			End If

			' The inserts and SmartFormat run inside one undo context, so a single Undo removes
			' the whole comment. The caret is moved only after the context closes.
			undoY = New DraraRen.CUndoContextClass
			undoY.Init(m_dteMain)
			undoY.OpenContext("Insert XML comment", True)
			bUndoOpen = True

			' Need to make sure epX is still an EditPoint var upon entry
			'-----------------------------------------------------------
			epY = epX.CreateEditPoint

			If iSBLoc >= 0 Then
				' Insert the Pre then Selected sections
				'--------------------------------------
				epX.Insert(sPreY)
				' epSY and epEY mark the bounds of the selected section. They are set only on this
				' branch, and the selection step below checks for that.
				epSY = epX.CreateEditPoint
				epX.Insert(sSelY)
				epEY = epX.CreateEditPoint
				epX.Insert(sPostY)
			Else
				' Insert XMLComment, no position determined
				'-------------------------------------------
				epX.Insert(XMLBody)
			End If

			' Optionally appending a VbCrLf
			'------------------------------
			If bAddVbCrLf Then
				epX.Insert(vbCrLf)
			End If

			' epY was taken before any insert and epTemp after the last one, so SmartFormat covers
			' exactly the inserted text, including the optional trailing CrLf.
			Dim epTemp As EnvDTE.EditPoint = epX.CreateEditPoint
			epY.SmartFormat(epTemp)

			undoY.CloseContext()
			bUndoOpen = False

			If Not epSY Is Nothing Then
				' Need to select the selection if present
				'----------------------------------------
				epX.Parent.Selection.MoveToPoint(epSY, False)
				' An empty selected section (the {C} case) only positions the caret. A range is
				' selected only when its end lies after its start.
				If iSBLoc < iSELoc And Not epEY Is Nothing Then
					epX.Parent.Selection.MoveToPoint(epEY, True)
				End If
			End If
		Catch
			If bUndoOpen Then
				Try
					undoY.CloseContext()
				Catch
				End Try
			End If
		End Try

	End Sub

	''' <summary>
	''' Each placeholder is resolved only when it appears in the template, and a lookup that throws
	''' replaces it with "". Substitution runs first, then ignore blocks are removed, and param and
	''' returns blocks are expanded last on the already substituted text.
	''' </summary>
	Private Shared Function ParseTemplate(ByVal Template As String, ByVal celX As EnvDTE.CodeElement) As String

		Dim sSolutionName As String = ""
		Dim sProjectName As String = ""
		Dim sDocumentName As String = ""
		Dim sClassName As String = ""
		Dim sMemberName As String = ""
		Dim sMemberType As String = ""
		Dim sMemberReturnType As String = ""
		Dim sMemberScope As String = ""
		Dim sComputerName As String = ""
		Dim sUserName As String = ""
		Dim sDate As String = ""
		Dim sTime As String = ""
		Dim sAns As String
		Dim iPos As Integer
		Dim iEndPos As Integer
		Dim cgX As New DraraRen.CSuppGlobal
		Dim utilsX As SyvoRix.CodeSMART10.Utility.Utils = New SyvoRix.CodeSMART10.Utility.Utils
		Dim cpX As DraraRen.CParamParser = New DraraRen.CParamParser
		Dim eType As EnvDTE.vsCMElement
		Dim eAccess As EnvDTE.vsCMAccess
		Dim sLanguage As String


		cpX.Init(m_dteMain)

		sAns = Template

		If sAns.IndexOf("{SolutionName}") >= 0 Then
			Try
				sSolutionName = cpX.GetSolutionName()
			Catch
				sSolutionName = ""
			End Try
			sAns = sAns.Replace("{SolutionName}", sSolutionName)
		End If

		If sAns.IndexOf("{ProjectName}") >= 0 Then
			Try
				sProjectName = cpX.GetProjectName()
			Catch
				sProjectName = ""
			End Try
			sAns = sAns.Replace("{ProjectName}", sProjectName)
		End If

		If sAns.IndexOf("{DocumentName}") >= 0 Then
			Try
				sDocumentName = cpX.GetDocumentName()
			Catch
				sDocumentName = ""
			End Try
			sAns = sAns.Replace("{DocumentName}", sDocumentName)
		End If

		If sAns.IndexOf("{ClassName}") >= 0 Then
			Try
				sClassName = cpX.GetClassName()
			Catch
				sClassName = ""
			End Try
			sAns = sAns.Replace("{ClassName}", sClassName)
		End If

		If sAns.IndexOf("{MemberName}") >= 0 Then
			Try
				sMemberName = cpX.GetMemberName(celX)
				' Some members always return empty. So use the name of celX for any member type.
				If sMemberName.Trim.Length = 0 Then
					sMemberName = celX.Name
				End If
			Catch
				sMemberName = ""
			End Try
			sAns = sAns.Replace("{MemberName}", sMemberName)
		End If

		If sAns.IndexOf("{MemberType}") >= 0 Then
			Try
				eType = celX.Kind
				Select Case eType
					Case EnvDTE.vsCMElement.vsCMElementNamespace
						sMemberType = "namespace"
					Case EnvDTE.vsCMElement.vsCMElementClass
						sMemberType = "class"
					Case EnvDTE.vsCMElement.vsCMElementInterface
						sMemberType = "interface"
					Case EnvDTE.vsCMElement.vsCMElementStruct
						' The wording depends on the file's language. The VB path yields
						' "structure", "sub" or "function"; the C# path yields "struct" or
						' "function"; any other language yields "".
						sLanguage = celX.ProjectItem.FileCodeModel.Language
						Select Case sLanguage
							Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
								sMemberType = "structure"
							Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
								sMemberType = "struct"
							Case Else
								sMemberType = ""
						End Select
					Case EnvDTE.vsCMElement.vsCMElementEnum
						sMemberType = "enum"
					Case EnvDTE.vsCMElement.vsCMElementDelegate
						sMemberType = "delegate"
					Case EnvDTE.vsCMElement.vsCMElementVariable
						sMemberType = "field"
					Case EnvDTE.vsCMElement.vsCMElementProperty
						sMemberType = "property"
					Case EnvDTE.vsCMElement.vsCMElementEvent
						sMemberType = "event"
					Case EnvDTE.vsCMElement.vsCMElementFunction
						sLanguage = celX.ProjectItem.FileCodeModel.Language
						Select Case sLanguage
							Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
								' A VB function whose type string begins with "system.void" is
								' reported as a sub.
								If CType(celX, EnvDTE.CodeFunction).Type.AsString.Trim.ToLower.StartsWith("system.void") Then
									sMemberType = "sub"
								Else
									sMemberType = "function"
								End If
							Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
								sMemberType = "function"
							Case Else
								sMemberType = ""
						End Select
					Case EnvDTE.vsCMElement.vsCMElementDeclareDecl
						sLanguage = celX.ProjectItem.FileCodeModel.Language
						Select Case sLanguage
							Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
								Try
									If CType(celX, EnvDTE.CodeFunction).Type.AsString.Trim.ToLower.StartsWith("system.void") Then
										sMemberType = "sub"
									Else
										sMemberType = "function"
									End If
								Catch
									sMemberType = ""
								End Try
							Case Else
								sMemberType = ""
						End Select
					Case Else
						sMemberType = ""
				End Select
			Catch
				sMemberType = ""
			End Try
			sAns = sAns.Replace("{MemberType}", sMemberType)
		End If

		If sAns.IndexOf("{MemberScope}") >= 0 Then
			Try
				Select Case celX.Kind
					Case EnvDTE.vsCMElement.vsCMElementClass
						eAccess = CType(celX, EnvDTE.CodeClass).Access
					Case EnvDTE.vsCMElement.vsCMElementFunction, _
						EnvDTE.vsCMElement.vsCMElementDeclareDecl
						eAccess = CType(celX, EnvDTE.CodeFunction).Access
					Case EnvDTE.vsCMElement.vsCMElementProperty
						eAccess = CType(celX, EnvDTE.CodeProperty).Access
					Case Else
						eAccess = EnvDTE.vsCMAccess.vsCMAccessDefault
				End Select
				' Access keywords use the casing of the file's language; for example,
				' vsCMAccessProject gives "Friend" in VB and "internal" otherwise. Kinds other
				' than class, function, declare and property get vsCMAccessDefault and therefore
				' an empty scope.
				Select Case eAccess
					Case EnvDTE.vsCMAccess.vsCMAccessPrivate
						If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
							sMemberScope = "Private"
						Else
							sMemberScope = "private"
						End If
					Case EnvDTE.vsCMAccess.vsCMAccessProject
						If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
							sMemberScope = "Friend"
						Else
							sMemberScope = "internal"
						End If
					Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
						If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
							sMemberScope = "Protected Friend"
						Else
							sMemberScope = "protected internal"
						End If
					Case EnvDTE.vsCMAccess.vsCMAccessProtected
						If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
							sMemberScope = "Protected"
						Else
							sMemberScope = "protected"
						End If
					Case EnvDTE.vsCMAccess.vsCMAccessPublic
						If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
							sMemberScope = "Public"
						Else
							sMemberScope = "public"
						End If
					Case Else
						sMemberScope = ""
				End Select
			Catch
				sMemberScope = ""
			End Try
			sAns = sAns.Replace("{MemberScope}", sMemberScope)
		End If

		' {Full Parameter Type Declaration}
		If sAns.IndexOf("{MemberReturnType}") >= 0 Then
			Try
				Select Case celX.Kind
					Case EnvDTE.vsCMElement.vsCMElementFunction
						Try
							sMemberReturnType = CType(celX, EnvDTE.CodeFunction).Type.AsString
						Catch
							sMemberReturnType = ""
						End Try
					Case EnvDTE.vsCMElement.vsCMElementProperty
						Try
							sMemberReturnType = CType(celX, EnvDTE.CodeProperty).Type.AsString
						Catch
							sMemberReturnType = ""
						End Try
					Case EnvDTE.vsCMElement.vsCMElementDeclareDecl
						Try
							sMemberReturnType = CType(celX, EnvDTE.CodeFunction).Type.AsString
						Catch
							sMemberReturnType = ""
						End Try
					Case Else
						sMemberReturnType = ""
				End Select
			Catch
				sMemberReturnType = ""
			End Try
			sAns = sAns.Replace("{MemberReturnType}", sMemberReturnType)
		End If

		If sAns.IndexOf("{ComputerName}") >= 0 Then
			Try
				' A custom name is used only when its flag is set and the stored name is
				' non-empty. Otherwise the machine value from Utils is used.
				If m_oAppSettings_HKCU.GetSetting("General", "CustomComputerName", 0) Then
					sComputerName = m_oAppSettings_HKCU.GetSetting("General", "ComputerName", "")
				End If
				If sComputerName.Length = 0 Then
					sComputerName = utilsX.GetComputerName()
				End If
			Catch
				sComputerName = ""
			End Try
			sAns = sAns.Replace("{ComputerName}", sComputerName)
		End If

		If sAns.IndexOf("{UserName}") >= 0 Then
			Try
				If m_oAppSettings_HKCU.GetSetting("General", "CustomUserName", 0) Then
					sUserName = m_oAppSettings_HKCU.GetSetting("General", "UserName", "")
				End If
				If sUserName.Length = 0 Then
					sUserName = utilsX.GetUserName()
				End If
			Catch
				sUserName = ""
			End Try
			sAns = sAns.Replace("{UserName}", sUserName)
		End If

		If sAns.IndexOf("{Date}") >= 0 Then
			sDate = ""
			Try
				' The DateFormat value acts only as a switch: when it is non-empty,
				' cpX.GetCurrentDate supplies the text. An empty setting or any failure falls back
				' to Today(), converted to a string by Option Strict Off using the current
				' culture.
				sDate = m_oAppSettings_HKCU.GetSetting("StandardParameters", "DateFormat", "")
				If sDate.Length > 0 Then
					sDate = cpX.GetCurrentDate
				End If
			Catch
				sDate = ""
			Finally
				If sDate.Length = 0 Then
					sDate = Today()
				End If
			End Try
			sAns = sAns.Replace("{Date}", sDate)
		End If

		If sAns.IndexOf("{Time}") >= 0 Then
			Try
				' The same switch applies to the time, with TimeOfDay as the fallback.
				sTime = m_oAppSettings_HKCU.GetSetting("StandardParameters", "TimeFormat", "")
				If sTime.Length > 0 Then
					sTime = cpX.GetCurrentTime
				End If
			Catch
				sTime = ""
			End Try
			If sTime.Length = 0 Then
				sTime = TimeOfDay
			End If
			sAns = sAns.Replace("{Time}", sTime)
		End If

		' {Prompt} is removed and nothing is put in its place.
		If sAns.IndexOf("{Prompt}") >= 0 Then
			sAns = sAns.Replace("{Prompt}", "")
		End If

		' remove ignored block.
		iPos = sAns.ToLower.IndexOf("<ignore>")
		While iPos >= 0
			iEndPos = sAns.ToLower.IndexOf("</ignore>", iPos + "<ignore>".Length)
			If iEndPos >= 0 And iEndPos > iPos Then
				sAns = sAns.Substring(0, iPos) + sAns.Substring(iEndPos + "</ignore>".Length)
			Else
				Exit While
			End If
			iPos = sAns.ToLower.IndexOf("<ignore")
		End While

		'' assume exactly 1 ignore string per template
		sAns = sAns.Replace("<ignore>", "")
		' Any lowercase ignore tags left after the loop are dropped, but the text between them is
		' kept.
		sAns = sAns.Replace("</ignore>", "")

		If sAns.IndexOf("<param") >= 0 Then
			' Remove <param>...</param> if no parameters, or if language not allowed
			sAns = ParseParameters(celX, sAns)
		End If

		If sAns.IndexOf("<returns") >= 0 Then
			' Remove <returns>...</returns> if no parameters, or if language not allowed
			sAns = ParseReturnType(celX, sAns)
		End If

		cpX = Nothing
		Return sAns

	End Function

	''' <summary>
	''' The first &lt;param ...&gt;...&lt;/param&gt; block is a pattern that is repeated once per
	''' parameter, joined by CrLf, with {ParameterName} and {ParameterType} filled in. Example: the
	''' pattern &lt;param name="{ParameterName}"&gt;&lt;/param&gt; for Sub F(a As Integer, b As
	''' String) yields two param lines, one for a and one for b. The block must start after position
	''' 0; otherwise only the placeholders are cleared.
	''' </summary>
	Private Shared Function ParseParameters(ByVal celX As EnvDTE.CodeElement, ByVal Template As String) As String

		' Purpose   : If has a parameter string, for each parameter
		'             inserts a copy of the between the tags string
		Dim sResult As String = ""
		Dim sAns As String = ""
		Dim sReplace As String = ""
		Dim iPos As Integer
		Dim iEndPos As Integer
		Dim prmX As EnvDTE.CodeParameter
		Dim fnX As EnvDTE.CodeFunction
		Dim prX As EnvDTE.CodeProperty
		Dim dgX As EnvDTE.CodeDelegate
		Dim eFType As EnvDTE.vsCMElement

		' Used in property and function circumstances
		'--------------------------------------------
		Const S_PNAME_TAG As String = "{ParameterName}"
		Const S_PTYPE_TAG As String = "{ParameterType}"

		sAns = Template
		iPos = sAns.IndexOf("<param")
		If iPos > 0 Then
			' Took out the "</param>" in the place of the vbCrLf
			' of the original string before template processing
			'--------------------------------------------------
			iEndPos = sAns.IndexOf("</param>", iPos + 6)
			' sReplace runs from "<param" through the first following "</param>" and is the text
			' copied for each parameter.
			sReplace = sAns.Substring(iPos, iEndPos - iPos + "</param>".Length)

			' Need to take out the starting <param ...> from the string
			' then for each parameter, create a copy by replacing
			' the {Parameter} content with the information
			'------------------------------------------------------------
			sResult = ""
			eFType = celX.Kind

			' Parameter Name, type is most valid for function, sub
			' delegate, and property
			'----------------------------------------------------
			Select Case eFType
				Case EnvDTE.vsCMElement.vsCMElementFunction, _
					EnvDTE.vsCMElement.vsCMElementDeclareDecl

					fnX = celX
					For Each prmX In fnX.Parameters
						sAns = sReplace.Replace(S_PNAME_TAG, prmX.Name)
						Try
							sAns = sAns.Replace(S_PTYPE_TAG, prmX.Type.AsString)
						Catch
							sAns = sAns.Replace(S_PTYPE_TAG, "Could not determine")
						End Try
						If sAns.Length > 0 Then
							If sResult.Length > 0 Then
								sResult = sResult & vbCrLf & sAns
							Else
								sResult = sResult & sAns
							End If
						End If
					Next prmX

				Case EnvDTE.vsCMElement.vsCMElementEventsDeclaration, _
					EnvDTE.vsCMElement.vsCMElementEvent
					' For events, use the parameters of the function
					' at the start point that has the same name

					Try
						' An event's parameters are taken from the function found at the event's
						' start point, and only when its name matches the event's name
						' case-insensitively.
						fnX = celX.StartPoint.CodeElement(EnvDTE.vsCMElement.vsCMElementFunction)
					Catch
						fnX = Nothing
					End Try
					If Not fnX Is Nothing Then
						If fnX.Name.ToLower.Equals(celX.Name.ToLower) Then
							For Each prmX In fnX.Parameters
								sAns = sReplace.Replace(S_PNAME_TAG, prmX.Name)
								Try
									sAns = sAns.Replace(S_PTYPE_TAG, prmX.Type.AsString)
								Catch
									sAns = sAns.Replace(S_PTYPE_TAG, "Could not determine")
								End Try
								If sAns.Length > 0 Then
									If sResult.Length > 0 Then
										sResult = sResult & vbCrLf & sAns
									Else
										sResult = sResult & sAns
									End If
								End If
							Next prmX
						End If
					End If

				Case EnvDTE.vsCMElement.vsCMElementDelegate
					dgX = celX
					For Each prmX In dgX.Parameters
						sAns = sReplace.Replace(S_PNAME_TAG, prmX.Name)
						Try
							sAns = sAns.Replace(S_PTYPE_TAG, prmX.Type.AsString)
						Catch
							sAns = sAns.Replace(S_PTYPE_TAG, "Could not determine")
						End Try
						If sAns.Length > 0 Then
							If sResult.Length > 0 Then
								sResult = sResult & vbCrLf & sAns
							Else
								sResult = sResult & sAns
							End If
						End If
					Next prmX

				Case EnvDTE.vsCMElement.vsCMElementProperty
					prX = celX

					' Get a handle to possible parameters

					Try
						' Property parameters come from the setter, or from the getter when there
						' is no setter. Any parameter named "value" is skipped.
						fnX = prX.Setter
					Catch
						fnX = Nothing
					End Try

					If fnX Is Nothing Then
						'if prX.Setter fails, walk through the parameter list
						Try
							fnX = prX.Getter
						Catch
							fnX = Nothing
						End Try
					End If

					If Not fnX Is Nothing Then
						For Each prmX In fnX.Parameters
							If Not prmX.Name.ToLower = "value" Then
								sAns = sReplace.Replace(S_PNAME_TAG, prmX.Name)
								Try
									sAns = sAns.Replace(S_PTYPE_TAG, prmX.Type.AsString)
								Catch
									sAns = sAns.Replace(S_PTYPE_TAG, "Could not determine")
								End Try
								If sAns.Length > 0 Then
									If sResult.Length > 0 Then
										sResult = sResult & vbCrLf & sAns
									Else
										sResult = sResult & sAns
									End If
								End If
							End If
						Next prmX
					End If

				Case Else
					sResult = "" 'Get rid of the param comment if it is not supported 
			End Select

			' If there was no parameter, replay will be "", but
			' other values should have been filled in, so need to
			' remove the {ParameterName} and {ParameterType}
			'-----------------------------------------------------
			sResult = sResult.Replace(S_PNAME_TAG, "")
			sResult = sResult.Replace(S_PTYPE_TAG, "")

			' With no parameters, the block is removed together with the two characters before it,
			' which in templates built with vbCrLf is the line break that put it on its own line.
			If sResult.Length > 0 Then
				Return Template.Substring(0, iPos) & sResult & Template.Substring(iEndPos + "</param>".Length)
			Else
				Return Template.Substring(0, iPos - 2) & sResult & Template.Substring(iEndPos + "</param>".Length)
			End If
		Else
			' Remove the {ParameterName} and {ParameterType}
			'-----------------------------------------------------
			sResult = Template.Replace(S_PNAME_TAG, "")
			sResult = sResult.Replace(S_PTYPE_TAG, "")
			Return sResult
		End If

	End Function

	''' <summary>
	''' Fills {MemberReturnType} in the first &lt;returns ...&gt;...&lt;/returns&gt; block with the
	''' member's type. The block is removed when the type is empty, contains "void", or the function
	''' is an operator. Example: a function typed Integer keeps the block.
	''' </summary>
	Private Shared Function ParseReturnType(ByVal celX As EnvDTE.CodeElement, ByVal Template As String) As String

		' Purpose   : if has a parameter string, for each parameter
		'             inserts a copy of the between the tags string
		Dim sAns As String = ""
		Dim sReplace As String = ""
		Dim sResult As String = ""
		Dim iPos As Integer
		Dim iEndPos As Integer
		Dim prX As EnvDTE.CodeProperty
		Dim fnX As EnvDTE.CodeFunction

		Const S_RT_TAG As String = "{MemberReturnType}"

		iPos = Template.IndexOf("<returns")
		If iPos > 0 Then
			' Erase the <returns> ... </returns> tags
			' and return the Template without them
			'---------------------------------------
			iEndPos = Template.IndexOf("</returns>", iPos + 8)
			' Substitute the type here
			'-------------------------
			sAns = Template.Substring(iPos, iEndPos - iPos + "</returns>".Length)
			sReplace = ""
			sResult = ""
			Select Case celX.Kind
				Case EnvDTE.vsCMElement.vsCMElementFunction, _
					EnvDTE.vsCMElement.vsCMElementDeclareDecl
					' Force a return statement unless the function is an operator
					'-------------------------------------
					fnX = celX

					If Not fnX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionOperator Then
						' Try/Catch to handle errors of System.__ComObject
						' thrown if type is an array consisting of enums.
						'-------------------------------------------------
						Try
							sResult = fnX.Type.AsString
						Catch ae As Exception
							' If you are here, added due to development issue
							'------------------------------------------------
							sResult = " "
							Debug.WriteLine("got error from " & fnX.Name & "; " & ae.Message)

							' If you have no error, created in development of
							' development ticket CSHARP-257.
							'------------------------------------------------
						End Try
					Else
						' Force a space in this circumstance, get rid of return
						'------------------------------------------------------
						sResult = " "
					End If

				Case EnvDTE.vsCMElement.vsCMElementProperty
					prX = celX

					Try
						sResult = prX.Type.AsString
					Catch aeX As Exception
						' If you are here, added due to development issue
						'------------------------------------------------
						sResult = " "
						Debug.WriteLine("got error from " & prX.Name & "; " & aeX.Message)

						' If you have no error, created in development of
						' development ticket CSHARP-257.
						'------------------------------------------------
					End Try
			End Select

			' This needs to be handled in VB.NET:
			'   both VS.NET 2002 and 2003 account when does not have a
			'   return type of vbVoid and also return type of ""
			'---------------------------------------------------------------
			If (sResult.Trim.Length > 0) AndAlso (Not (sResult.ToLower.StartsWith("system.void") Or sResult.ToLower.Contains("void"))) Then
				' Any lowered type that contains "void" anywhere counts as having no return type.
				sReplace = sAns.Replace(S_RT_TAG, sResult)
			End If

			' Took out the "</returns>" in the place of the vbCrLf
			' of the original string before template processing
			'--------------------------------------------------
			If sReplace.Length > 0 Then
				Return Template.Substring(0, iPos) & sReplace & Template.Substring(iEndPos + "</returns>".Length)
			Else
				' As in ParseParameters, the block and the two characters before it are removed
				' together.
				Return Template.Substring(0, iPos - 2) & sReplace & Template.Substring(iEndPos + "</returns>".Length)
			End If

		Else
			' Remove the {MemberReturnType}
			'-----------------------------------------------------
			sReplace = Template.Replace(S_RT_TAG, "")
			Return sReplace
		End If

	End Function

	''' <summary>
	''' Puts XMLComment and a space before the first line, and Prefix, XMLComment and a space after
	''' every CrLf; the first line gets no Prefix. Example: "&lt;summary&gt;" &amp; vbCrLf &amp;
	''' "&lt;/summary&gt;" with Prefix "    " and "'''" gives "''' &lt;summary&gt;" &amp; vbCrLf
	''' &amp; "    ''' &lt;/summary&gt;". SkipFirstCommentMarkers cuts the first two characters, so
	''' "''' &lt;summary&gt;" becomes "' &lt;summary&gt;", because two markers are already on the
	''' line.
	''' </summary>
	Private Shared Function PrependTemplate(ByVal Template As String, ByVal Prefix As String, ByVal XMLComment As String, ByVal SkipFirstCommentMarkers As Boolean) As String
		Dim sAns As String = ""

		' Purpose   : Add prefix to each line of the template
		sAns = Template.Replace(vbCrLf, vbCrLf & Prefix & XMLComment & " ").TrimStart

		'Add prefix to the first line of the template
		'--------------------------------------------
		sAns = XMLComment & " " & sAns

		If SkipFirstCommentMarkers Then
			sAns = sAns.Substring(2)
		End If

		Return sAns
	End Function

#End Region

#Region "Public Properties"

	Public ReadOnly Property FromCommandLine() As Boolean
		Get
			Return m_bFromCommandLine
		End Get
	End Property

#End Region

#Region "Private Enumerated constants"

	''' <summary>
	''' These numbers are the XMLCommentID keys of stored templates. Renumbering them would attach
	''' stored comments to the wrong element kind.
	''' </summary>
	Private Enum TemplateTypes As Integer
		TTNamespace = 1
		TTClass = 2
		TTInterface = 3
		TTStructure = 4
		TTEnum = 5
		TTDelegate = 6
		TTField = 7
		TTProperty = 8
		TTMethod = 9
		TTEvent = 10
	End Enum

#End Region

End Class
