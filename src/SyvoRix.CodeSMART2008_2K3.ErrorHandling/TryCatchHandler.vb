Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.Utility

''' <summary>
''' Reads and writes the CSEH marker comment above a code element that names its error-handling
''' template, looks the template up in the EHTemplates table and decides from the settings
''' whether a method qualifies. The marker is "' CSEH: &lt;Name&gt;" in VB and "// CSEH:
''' &lt;Name&gt;" in C#.
''' </summary>
Public Class TryCatchHandler

	'Class members
	'Private Members
	Private m_dteMain As EnvDTE.DTE
	Private m_DBTeam As DAO.Database
	Private m_Settings As TryCatchSettings
	Private m_LanguageType As ELanguageType
	'End Private Members
	'End Class members

	'Class constructors
	Public Sub New(ByVal DTEMainObject As EnvDTE.DTE)
		' Database, settings and language are left unset here; set LanguageName before use.
		Me.m_dteMain = DTEMainObject
	End Sub
	Public Sub New(ByVal DTEMainObject As EnvDTE.DTE, ByVal DBTeamDatabase As DAO.Database, ByVal SettingsStructure As TryCatchSettings)
		Me.m_dteMain = DTEMainObject 'Set EnvDTE object reference
		Me.m_DBTeam = DBTeamDatabase 'Set DAO database
		Me.m_Settings = SettingsStructure 'Set class settings
	End Sub
	Public Sub New(ByVal DTEMainObject As EnvDTE.DTE, _
				   ByVal DBTeamDatabase As DAO.Database, _
				   ByVal SettingsStructure As TryCatchSettings, _
				   ByVal LanguageName As String)

		Me.m_dteMain = DTEMainObject 'Set EnvDTE object reference
		Me.m_DBTeam = DBTeamDatabase 'Set DAO database
		Me.m_Settings = SettingsStructure 'Set class settings
		Call SetLangType(LanguageName) 'Set language type
	End Sub
	'End Class constructors

	'Class Properties
	Public WriteOnly Property LanguageName() As String
		Set(ByVal Value As String)
			Call SetLangType(Value)
		End Set
	End Property
	'End Class Properties

	'Private Class methods
	Private Sub SetLangType(ByVal sLangName As String)
		' Any other string, Nothing included, makes the language unsupported; GetScheme and
		' AreSettingsValid then return without work.
		Select Case sLangName
			Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" : Me.m_LanguageType = ELanguageType.eltVBasic
			Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" : Me.m_LanguageType = ELanguageType.eltCSharp
			Case Else : Me.m_LanguageType = ELanguageType.eltOther
		End Select
	End Sub

	'------------------------------------------------------------------------------------ 
	'End Private class methods

	'Class public methods
	Public Function GetDefaultScheme() As HandlerScheme
		Dim eiDefault As HandlerScheme

		'Retrieve only once the default scheme for a specific language
		If (Me.m_LanguageType = ELanguageType.eltVBasic) Then
			' The cache is filled only when a row marked Default is found, so a language
			' without one reads the database on every call.
			If (GlobalConsts.VBDefaultSchemeReaded = True) Then
				GetDefaultScheme = GlobalConsts.VBDefaultScheme
				Exit Function
			End If
		ElseIf (Me.m_LanguageType = ELanguageType.eltCSharp) Then
			If (GlobalConsts.CSDefaultSchemeReaded = True) Then
				GetDefaultScheme = GlobalConsts.CSDefaultScheme
				Exit Function
			End If
		End If

		'Set the initial data
		eiDefault.SetInitialData()
		' Assigned now so every early Exit Function returns the initial data.
		GetDefaultScheme = eiDefault
		'Get the default scheme from DB
		Dim iLanguage As Integer
		If Me.m_LanguageType = ELanguageType.eltVBasic Then
			iLanguage = 1
		ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
			iLanguage = 2
		Else
			Exit Function
		End If
		Try
			If Me.m_DBTeam Is Nothing Then
				'Database object isn't defined
				Exit Function
			Else
				'Try to determine if this language supports error handling
				Dim RecordsetLangs As DAO.Recordset = Nothing
				Try
					RecordsetLangs = Me.m_DBTeam.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
				Catch exRecOpen As Exception
				End Try
				If RecordsetLangs Is Nothing Then
					MsgBox("There was a problem opening the 'Languages' table.", MsgBoxStyle.Critical + _
							MsgBoxStyle.OKOnly, "CodeSMART")
					Exit Function
				Else
					' LangID 1 is VB and 2 is C#. This stays -1 when the row is missing or
					' SupportsEH is false; the template query is then skipped. A found LangID
					' is used as the CategID of its templates.
					Dim lLanguageCategID As Long = -1
					With RecordsetLangs
						' Seek needs the table-type recordset opened above and an Index set
						' before it is called.
						.Index = "LangID"
						.Seek("=", iLanguage)
						If (.NoMatch = False) Then
							If CBool(.Fields("SupportsEH").Value) = True Then
								lLanguageCategID = CLng(.Fields("LangID").Value)
							End If
						End If
						.Close()
					End With
					RecordsetLangs = Nothing

					'Now let's try to populate the scheme
					If lLanguageCategID > 0 Then
						Dim rs As DAO.Recordset = Me.m_DBTeam.OpenRecordset("SELECT * FROM EHTemplates WHERE " & _
																			"(CategID = " & CStr(lLanguageCategID) & ")", DAO.RecordsetTypeEnum.dbOpenDynaset)
						Try
						If (Not (rs Is Nothing)) Then
							' An empty recordset has BOF and EOF both true, so the loop body
							' never runs and eiDefault keeps its initial data.
							Do While ((rs.EOF <> True) And (rs.BOF <> True) And (rs.RecordCount <> 0))
								If CBool(rs.Fields("Default").Value) = True Then
									'This is the default scheme. Will set it up 
									eiDefault.IsValid = True
									eiDefault.HandlerType = HandlerType.AHandler
									eiDefault.Name = CStr(rs.Fields("Name").Value)
									eiDefault.Header = CStr(rs.Fields("Header").Value)
									eiDefault.Footer = CStr(rs.Fields("Footer").Value)

									If Me.m_LanguageType = ELanguageType.eltVBasic Then
										GlobalConsts.VBDefaultScheme = eiDefault
										GlobalConsts.VBDefaultSchemeReaded = True
									ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
										GlobalConsts.CSDefaultScheme = eiDefault
										GlobalConsts.CSDefaultSchemeReaded = True
									End If

									Exit Do
								Else
									rs.MoveNext()
									Continue Do
								End If
							Loop
						End If
						Finally
							rs.Close()
						End Try
						rs = Nothing
					End If
				End If
			End If
		Catch exX As Exception
			eiDefault.SetInitialData()
		End Try

		GetDefaultScheme = eiDefault
	End Function

	Public Function GetScheme(ByVal ceX As EnvDTE.CodeElement, ByVal ParentHandlerScheme As HandlerScheme, _
								ByVal RequestedHandlerScheme As HandlerScheme, _
								Optional ByVal LookUpForParentHandler As Boolean = False, _
								Optional ByVal IgnoreBadSettings As Boolean = False, _
								Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme

		Dim eiReturn As HandlerScheme
		eiReturn.SetInitialData()
		GetScheme = eiReturn

		'Check to be sure that the method is valid
		If TypeOf ceX Is EnvDTE.CodeElement = False Then Exit Function
		'Check for a valid language
		If (Me.m_LanguageType = ELanguageType.eltOther) Then Exit Function

		If (Not (RequestedHandlerScheme.Name Is Nothing)) AndAlso _
			(RequestedHandlerScheme.Name.Length > 0) Then

			Dim Result As HandlerScheme = Me.GetScheme_GetHandlerFromCode(ceX, False)
			' Compares with the current marker read without database validation, so the marker
			' is rewritten only when the name differs, and an unchanged handler adds no edit
			' or undo step.
			If (Result.Name <> RequestedHandlerScheme.Name) Then
				'Insert new handler
				If Me.m_LanguageType = ELanguageType.eltVBasic Then
					Call Me.InsertHandler(ceX, RequestedHandlerScheme.Name, "VB")
				ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
					Call Me.InsertHandler(ceX, RequestedHandlerScheme.Name, "CS")
				End If
			End If
			'Return the new handler
			GetScheme = RequestedHandlerScheme
		Else
			'This is propably a try/catch block. A look up is needed to determine the handler name
			'or use the default scheme

			'Try to determine the code element's handler.
			Dim Result As HandlerScheme = Me.GetScheme_GetHandlerFromCode(ceX, CheckHandlerValidity)

			' Invalid, skip and named markers are final; only a not-specified marker goes on
			' to the parent rules below.
			If Result.IsValid = False Then
				'Invalid handler
				GetScheme = Result
				Exit Function
			Else
				If (Result.HandlerType = HandlerType.SKIPHandler) Then
					'Return the handler scheme
					GetScheme = Result
					Exit Function
				ElseIf (Result.HandlerType = HandlerType.AHandler) Then
					'Return the handler scheme
					GetScheme = Result
					Exit Function
				Else
					'Before go more let's check if we can get a non-function parent handler
					If (Me.GetScheme_CanGetParentHandler(ceX, IgnoreBadSettings) = False) Then
						Result.IsValid = False
						GetScheme = Result
						Exit Function
					End If

					'The handler wasn't specified. This first attemp will be to determine the parent one (if the look up is requested,
					'and the parent handler to exist)
					If (LookUpForParentHandler = True) Then
						'An attemp will be made to determine the parent function's handler
						Result = Me.GetScheme_GetParentHandler(ceX)
						' No element up to the enclosing namespace names a handler, so the
						' language's default scheme is used.
						If (Result.HandlerType = HandlerType.NotSpecifiedHandler) Then
							'The parent function doesn't have a handler specified. This will be used the default scheme.
							Result = Me.GetDefaultScheme
						End If

						GetScheme = Result
						Exit Function
					Else
						'Uses the handler of the parent function of the try/catch block to determine if this try/catch has a handler specified or it must be changed
						If (Not (ParentHandlerScheme.Name Is Nothing)) Then
							' A parent scheme counts as given whenever its Name is not
							' Nothing, even when empty.
							GetScheme = ParentHandlerScheme
							Exit Function
						Else
							Result.SetNotSpecifiedData()
							GetScheme = Result
							Exit Function
						End If
					End If
				End If
			End If
		End If
	End Function
	'------------------------------------------------------------------------------------ 
	Private Function GetScheme_GetHandlerFromCode(ByVal ceX As EnvDTE.CodeElement, _
									Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme

		If (Me.m_LanguageType = ELanguageType.eltVBasic) Then
			GetScheme_GetHandlerFromCode = Me.GetScheme_GetHandlerFromCode_VB(ceX, CheckHandlerValidity)
		ElseIf (Me.m_LanguageType = ELanguageType.eltCSharp) Then
			GetScheme_GetHandlerFromCode = Me.GetScheme_GetHandlerFromCode_CS(ceX, CheckHandlerValidity)
		End If
	End Function
	'------------------------------------------------------------------------------------ 
	Private Function GetScheme_GetHandlerFromCode_VB(ByVal ceX As EnvDTE.CodeElement, _
														Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme
		'Set initial data
		Dim ResultedScheme As HandlerScheme
		Dim bContinue = True
		Dim epX As EnvDTE.EditPoint
		Dim Line = ""
		Dim Handler = ""
		ResultedScheme.SetInitialData()
		GetScheme_GetHandlerFromCode_VB = ResultedScheme

		'Look for the handler using his line number
		epX = ceX.StartPoint.CreateEditPoint()
		epX.StartOfLine()
		'We already explore this line for a line like 
		'End Function / End Sub /End Property /End Enum / End Namespace / End Interface / End Structure

		Do While (bContinue = True)
			With epX
				If (.Line = 1) Then
					bContinue = False
				Else
					.LineUp(1)
					'Keeps a copy of the current line
					Line = .GetLines(.Line, .Line + 1)
					'Look for a CodeSMART inserted handler
					If (Me.IsHandlerLine(Line, Handler) = True) Then
						bContinue = False
					ElseIf (LocalUtils.IsCommentLine(Line, Me.m_LanguageType) Or (Line.Trim.Length = 0)) Then
						'Don't do anything with comment lines or with empty lines
					Else
						bContinue = False
					End If
				End If
			End With
		Loop

		Call Me.CheckHandler(Handler, ResultedScheme, CheckHandlerValidity)
		Return ResultedScheme
	End Function

	Private Function GetScheme_GetHandlerFromCode_CS(ByVal ceX As EnvDTE.CodeElement, _
														Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme
		'Set initial data
		Dim ResultedScheme As HandlerScheme
		Dim bContinue = True
		Dim bCommentedBlock As Boolean
		Dim epX As EnvDTE.EditPoint
		Dim Line = ""
		Dim Handler = ""

		ResultedScheme.SetInitialData()
		GetScheme_GetHandlerFromCode_CS = ResultedScheme
		'Look for the handler using his line number
		epX = ceX.StartPoint.CreateEditPoint()
		epX.StartOfLine()
		'We already explore this line for a line like 
		'End Function / End Sub /End Property /End Enum / End Namespace / End Interface / End Structure
		bCommentedBlock = False
		Do While (bContinue)
			With epX
				If (.Line = 1) Then
					bContinue = False
				Else
					.LineUp(1)
					'Keeps a copy of the current line
					Line = .GetLines(.Line, .Line + 1)
					'Check for commented block
					If (bCommentedBlock = False) AndAlso _
						(InStr(Line, "*/", CompareMethod.Text) > 0) Then
						bCommentedBlock = True
					End If

					If (bCommentedBlock = False) Then
						'Look for a CodeSMART inserted handler
						If (Me.IsHandlerLine(Line, Handler) = True) Then
							bContinue = False
						ElseIf (LocalUtils.IsCommentLine(Line, Me.m_LanguageType) Or (Line.Trim.Length = 0) Or _
								LocalUtils.IsDiezLine(Line)) Then

							'Don't do anything with comment lines or with empty lines
						Else
							bContinue = False
						End If
					Else
						If (InStr(Line, "/*", CompareMethod.Text) > 0) AndAlso _
							(Left(Line.Trim, 2).Equals("//") = False) Then

							bCommentedBlock = False
						End If
					End If
				End If
			End With
		Loop

		Call Me.CheckHandler(Handler, ResultedScheme, CheckHandlerValidity)
		Return ResultedScheme
	End Function

	''' <summary>
	''' Nothing gives False. Classes, modules, structures and properties give True, and so does
	''' any element when IgnoreBadSettings is set. A function qualifies only if insertion is on
	''' for entry or non-entry points and the matching UseParentScheme setting is on.
	''' </summary>
	Private Function GetScheme_CanGetParentHandler(ByVal ceX As EnvDTE.CodeElement, _
													ByVal IgnoreBadSettings As Boolean) As Boolean
		Dim cfOp As EnvDTE.CodeFunction
		Dim epX As EnvDTE.EditPoint
		'Set defaults
		Dim ReturnedValue As Boolean
		Dim Previous As String = ""
		Dim curDecl As String = ""
		ReturnedValue = False

		If (Not (ceX Is Nothing)) Then
			ReturnedValue = True

			'Do some checks
			If (IgnoreBadSettings = False) AndAlso _
				Not ((ceX.Kind = EnvDTE.vsCMElement.vsCMElementClass) Or _
					(ceX.Kind = EnvDTE.vsCMElement.vsCMElementModule) Or _
					(ceX.Kind = EnvDTE.vsCMElement.vsCMElementStruct)) AndAlso _
				(ceX.Kind <> EnvDTE.vsCMElement.vsCMElementProperty) Then

				'Set normal
				ReturnedValue = False

				If (ceX.Kind = EnvDTE.vsCMElement.vsCMElementFunction) Then
					'Check for entry points
					If Not ((Not Me.m_Settings.bInsertInEntryPoints) And _
							(Not Me.m_Settings.bInsertInNonEntryPoints)) Then

						cfOp = ceX
						epX = cfOp.StartPoint.CreateEditPoint()

						' The declaration runs from the start line to the body's start line.
						' Line continuations are joined and the text lowered so " handles "
						' and " implements " match across lines: "Sub A() _" then "Handles
						' B.Click" becomes "sub a() handles b.click".
						If (Me.m_LanguageType = ELanguageType.eltVBasic) Then
							'VB function
							Previous = epX.GetLines(cfOp.StartPoint.Line, cfOp.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).Line)

							'remove trailing line breaks
							Previous = Previous.Replace(" _" & Environment.NewLine, " ").ToLower()
							'Here are a few special prefixes that need to be checked up....
							'Event Handlers
							'Implements
							'Constructor
							If ((Previous.IndexOf(" handles ") >= 0) Or (Previous.IndexOf(" implements ") >= 0) Or (cfOp.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor)) Then
								If (Me.m_Settings.bEPUseParentScheme = False) Then
									Exit Function
								End If
							Else
								If (Me.m_Settings.bNEPUseParentScheme = False) Then
									Exit Function
								End If
							End If
						Else
							'C#
							If (cfOp.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) Then
								If (Me.m_Settings.bEPUseParentScheme = False) Then
									Exit Function
								End If
							Else
								If (Me.m_Settings.bNEPUseParentScheme = False) Then
									Exit Function
								End If
							End If
						End If

						ReturnedValue = True
					End If
				End If
			End If
		End If
		'Return true of false
		GetScheme_CanGetParentHandler = ReturnedValue
	End Function

	''' <summary>
	''' colTree is filled deepest first: the element itself, then each enclosing element, up to
	''' the top level. Example: function F in class C in namespace N gives F, C, N. F is
	''' checked, then C, and the walk stops at N, so markers above a namespace are never read.
	''' When no element qualifies, the last scheme read is returned. When the element is not
	''' found or the document can't be reached, the initial data is returned.
	''' </summary>
	Private Function GetScheme_GetParentHandler(ByVal ceX As EnvDTE.CodeElement) As HandlerScheme
		'Set initial data
		Dim ResultedScheme As HandlerScheme
		Dim colTree As New Collection
		Dim HandlerName = ""
		Dim ElementName = ""
		ResultedScheme.SetInitialData()
		GetScheme_GetParentHandler = ResultedScheme
		'Again we used a different algorithm for searching a function
		'We will starts with makes a collection with the parents of the new catch/try block
		ElementName = ceX.FullName
		Dim tdX As EnvDTE.TextDocument = Nothing
		Dim Element As EnvDTE.CodeElement
		Dim iCount As Integer
		Try
			tdX = ceX.ProjectItem.Document.Object("TextDocument")
		Catch exx As Exception
		End Try
		If (Not (tdX Is Nothing)) Then
			For Each Element In tdX.Parent.ProjectItem.FileCodeModel.CodeElements
				If (Me.GetScheme_GetParentHandler_CodeElExists(Element, ElementName, colTree) = True) Then
					colTree.Add(Element)
					Exit For
				End If
			Next Element

			For iCount = 1 To colTree.Count
				Element = colTree.Item(iCount)
				If (Element.Kind = EnvDTE.vsCMElement.vsCMElementNamespace) Then
					Exit For
				Else
					ResultedScheme = Me.GetScheme_GetHandlerFromCode(Element)

					If (ResultedScheme.IsValid = True) And (ResultedScheme.HandlerType <> HandlerType.NotSpecifiedHandler) Then
						'Then return this handler
						Exit For
					End If
				End If
			Next iCount
			'Return the value
			GetScheme_GetParentHandler = ResultedScheme
		End If
	End Function

	''' <summary>
	''' Returns True when sName is ceX or lies below it. The target is not added to colTree
	''' here; each caller adds the child it went into, which for the innermost call is the
	''' target itself.
	''' </summary>
	Private Function GetScheme_GetParentHandler_CodeElExists(ByVal ceX As EnvDTE.CodeElement, _
															ByVal sName As String, _
															ByRef colTree As Collection) As Boolean

		Dim CElem As EnvDTE.CodeElement
		'Default value
		Dim ReturnedValue As Boolean = False

		'This sub will be used in a recursive way in order to update the colTree
		'variable to include all the elements in the path to the requested element 

		If (ceX.FullName = sName) Then
			'Found the element. Return the root
			ReturnedValue = True
		Else
			If (ceX.Kind = EnvDTE.vsCMElement.vsCMElementClass) OrElse (ceX.Kind = EnvDTE.vsCMElement.vsCMElementModule) Then
				Dim CodeClassX As EnvDTE.CodeClass = CType(ceX, EnvDTE.CodeClass)
				For Each CElem In CodeClassX.Members
					' An exception from one member is swallowed so the search goes on with the
					' next member.
					Try
						If (Me.GetScheme_GetParentHandler_CodeElExists(CElem, sName, colTree) = True) Then
							'Update collection and add the current code element to it
							Call colTree.Add(CElem)
							ReturnedValue = True
							Exit For
						End If
					Catch exC As Exception
					End Try
				Next CElem
			ElseIf (ceX.Kind = EnvDTE.vsCMElement.vsCMElementStruct) Then
				Dim CodeStructX As EnvDTE.CodeStruct = CType(ceX, EnvDTE.CodeStruct)
				For Each CElem In CodeStructX.Members
					Try
						If (Me.GetScheme_GetParentHandler_CodeElExists(CElem, sName, colTree) = True) Then
							'Update collection and add the current code element to it
							Call colTree.Add(CElem)
							ReturnedValue = True
							Exit For
						End If
					Catch exC As Exception
					End Try
				Next CElem
			ElseIf (ceX.Kind = EnvDTE.vsCMElement.vsCMElementNamespace) Then
				Dim CodeNamespaceX As EnvDTE.CodeNamespace = CType(ceX, EnvDTE.CodeNamespace)
				For Each CElem In CodeNamespaceX.Members
					Try
						If (Me.GetScheme_GetParentHandler_CodeElExists(CElem, sName, colTree) = True) Then
							'Update collection and add the current code element to it
							Call colTree.Add(CElem)
							ReturnedValue = True
							Exit For
						End If
					Catch exC As Exception
					End Try
				Next CElem
			ElseIf (ceX.Kind = EnvDTE.vsCMElement.vsCMElementProperty) Then
				Dim CodePropX As EnvDTE.CodeProperty = CType(ceX, EnvDTE.CodeProperty)
				CElem = CodePropX.Getter
				'Search into it's getter
				If (CElem IsNot Nothing) AndAlso (Me.GetScheme_GetParentHandler_CodeElExists(CElem, sName, colTree) = True) Then
					'Update collection and add the current code element to it
					Call colTree.Add(CElem)
					ReturnedValue = True
				Else
					'Search into it's setter
					CElem = CodePropX.Setter
					If (Me.GetScheme_GetParentHandler_CodeElExists(CElem, sName, colTree) = True) Then
						'Update collection and add the current code element to it
						Call colTree.Add(CodePropX.Setter)
						ReturnedValue = True
					End If
				End If
			End If
		End If

		'Return the value
		GetScheme_GetParentHandler_CodeElExists = ReturnedValue
	End Function

	Private Sub CheckHandler(ByVal HandlerName As String, ByRef ResultedScheme As HandlerScheme, _
							Optional ByVal CheckHandlerValidity As Boolean = True)

		'Set initial data
		Dim ReturnScheme As HandlerScheme
		ReturnScheme.SetInitialData()

		If (HandlerName.Trim.Length = 0) Then
			'No handler specified. Will return the initial data
			ReturnScheme.SetNotSpecifiedData()
		ElseIf (CheckHandlerValidity = True) Then
			If (HandlerName.Trim.Length = 0) Then
				ReturnScheme.SetNotSpecifiedData()
			ElseIf (HandlerName.Trim.Equals("<Skip>")) Then
				ReturnScheme.SetSkipData()
			Else
				'Handler is specified and it must be checked if it exists in the database
				Call CheckHandler_SetHandlerFromDb(HandlerName, ReturnScheme)
			End If
		Else
			'Really at this time there is no need for checking if this handler is defined in DB. We do care if we have a handler
			'name specified. thats all
			ReturnScheme.HandlerType = HandlerType.AHandler

			' Cuts off the brackets written by InsertHandler: "<Default>" becomes "Default". A
			' name of two characters or fewer leaves Name as SetInitialData set it.
			If (HandlerName.Trim.Length > 2) Then
				ReturnScheme.Name = (HandlerName.Substring(1, HandlerName.Length - 2))
			End If
			' A "<Skip>" marker read without validation still gives skip data.
			If ReturnScheme.Name.Equals("Skip") Then
				ReturnScheme.SetSkipData()
			End If
		End If

		'Set the returned value
		ResultedScheme = ReturnScheme
	End Sub
	Private Sub CheckHandler_SetHandlerFromDb(ByVal HandlerName As String, ByRef ResultedScheme As HandlerScheme)
		Dim ReturnScheme As HandlerScheme
		ReturnScheme.SetInitialData()
		ResultedScheme = ReturnScheme


		Dim iLanguage As Integer
		If Me.m_LanguageType = ELanguageType.eltVBasic Then
			iLanguage = 1
		ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
			iLanguage = 2
		Else
			Exit Sub
		End If
		Try
			If Me.m_DBTeam Is Nothing Then
				'Database object isn't defined
				Exit Sub
			Else
				'Try to determine if this language supports error handling
				Dim RecordsetLangs As DAO.Recordset = Nothing
				Try
					RecordsetLangs = Me.m_DBTeam.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
				Catch exRecOpen As Exception
				End Try
				If RecordsetLangs Is Nothing Then
					MsgBox("There was a problem opening the 'Languages' table.", MsgBoxStyle.Critical + _
							MsgBoxStyle.OKOnly, "CodeSMART")
					Exit Sub
				Else
					Dim lLanguageCategID As Long = -1
					With RecordsetLangs
						.Index = "LangID"
						.Seek("=", iLanguage)
						If (.NoMatch = False) Then
							If CBool(.Fields("SupportsEH").Value) = True Then
								lLanguageCategID = CLng(.Fields("LangID").Value)
							End If
						End If
						.Close()
					End With
					RecordsetLangs = Nothing

					'Now let's try to populate the scheme
					If lLanguageCategID > 0 Then
						' The first and last characters, the brackets, are dropped, and single
						' quotes are doubled for the Jet string literal, so a name like Err's
						' still forms valid SQL. A marker shorter than two characters makes
						' Substring throw, and the outer Catch leaves the initial data.
						Dim rs As DAO.Recordset = Me.m_DBTeam.OpenRecordset("SELECT * FROM EHTemplates WHERE " & _
																			"(CategID = " & CStr(lLanguageCategID) & ") AND " & _
																			"(Name = '" & HandlerName.Substring(1, HandlerName.Length - 2).Replace("'", "''") & "')", _
																			DAO.RecordsetTypeEnum.dbOpenDynaset)
						Try
						If (Not (rs Is Nothing)) Then
							Do While ((rs.EOF <> True) And (rs.BOF <> True) And (rs.RecordCount <> 0))
								' A row is taken only if "<" + Name + ">" equals the marker
								' exactly, letter case included; other rows returned are
								' passed over.
								If HandlerName.Equals("<" + CStr(rs.Fields("Name").Value) + ">") = True Then
									'this is the handler 
									ReturnScheme.IsValid = True
									ReturnScheme.HandlerType = HandlerType.AHandler
									ReturnScheme.Name = CStr(rs.Fields("Name").Value)
									ReturnScheme.Header = CStr(rs.Fields("Header").Value)
									ReturnScheme.Footer = CStr(rs.Fields("Footer").Value)

									Exit Do
								Else
									rs.MoveNext()
									Continue Do
								End If
							Loop
						End If
						Finally
							rs.Close()
						End Try
						rs = Nothing
					End If
				End If
			End If
		Catch exX As Exception
			ReturnScheme.SetInitialData()
		End Try

		'set the returned value
		ResultedScheme = ReturnScheme
	End Sub

	Private Function IsHandlerLine(ByVal Line As String, ByRef HandlerName As String) As Boolean
		Dim Handler As String
		Dim ReturnedValue As Boolean

		Handler = Line.Trim
		ReturnedValue = False

		Select Case Me.m_LanguageType
			Case ELanguageType.eltVBasic
				' The prefix must start the trimmed line. The rest, trimmed, is returned with
				' its brackets: "' CSEH: <Default>" gives "<Default>". HandlerName is left as
				' it was when the line does not match.
				If InStr(Handler, "' CSEH:") = 1 Then
					HandlerName = Handler.Substring("' CSEH:".Length, Handler.Length - "' CSEH:".Length).Trim
					ReturnedValue = True
				End If
			Case ELanguageType.eltCSharp
				If InStr(Handler, "// CSEH:") = 1 Then
					HandlerName = Handler.Substring("// CSEH:".Length, Handler.Length - "// CSEH:".Length).Trim
					ReturnedValue = True
				End If
		End Select

		'Return the value
		IsHandlerLine = ReturnedValue
	End Function

	''' <summary>
	''' Only functions can qualify; any other kind, an unsupported language or a designer
	''' InitializeComponent gives False.
	''' </summary>
	Public Function AreSettingsValid(ByVal ceX As EnvDTE.CodeElement) As Boolean

		Dim ReturnedValue As Boolean
		ReturnedValue = False

		'at the moment will check only for functions
		If (ceX.Kind = EnvDTE.vsCMElement.vsCMElementFunction) Then
			If (Me.m_LanguageType = ELanguageType.eltOther) Then
				AreSettingsValid = ReturnedValue
				Exit Function
			End If

			Dim cfX As EnvDTE.CodeFunction = CType(ceX, EnvDTE.CodeFunction)
			If Not (Me.IsInitializeComponentMethod(cfX)) Then
				If (Me.m_LanguageType = ELanguageType.eltVBasic) Then
					ReturnedValue = Me.AreSettingsValid_VB(cfX)
				ElseIf (Me.m_LanguageType = ELanguageType.eltCSharp) Then
					ReturnedValue = Me.AreSettingsValid_CS(cfX)
				End If
			End If
		End If

		'return the value
		AreSettingsValid = ReturnedValue
	End Function

	Private Function IsInitializeComponentMethod(ByVal cfX As EnvDTE.CodeFunction) As Boolean
		Dim ProjectItemSubType = ""
		Try
			If (cfX.Name.ToLower.Equals("initializecomponent")) Then
				Try
					ProjectItemSubType = CType(cfX.ProjectItem.Properties.Item("SubType").Value, String)
				Catch exProjectTypex As Exception
					ProjectItemSubType = ""
				End Try
				' InitializeComponent is excluded only in items with one of these SubTypes; if
				' SubType can't be read it is treated as an ordinary method.
				Select Case ProjectItemSubType.ToLower
					Case "component", "designer", "form", "usercontrol", "aspxcodebehind"
						IsInitializeComponentMethod = True
					Case Else
						IsInitializeComponentMethod = False
				End Select
				Exit Function
			End If
		Catch exX As Exception
		End Try
		IsInitializeComponentMethod = False
	End Function

	''' <summary>
	''' An entry point is a method with a Handles or Implements clause, or a constructor. Each
	''' kind present needs its own setting plus bInsertInEntryPoints, so a method that both
	''' handles and implements needs both. Other methods need bInsertInNonEntryPoints. A method
	''' whose text contains "On Error Resume Next" or "On Error GoTo ", comments and strings
	''' included, is rejected; that search is case-sensitive. Leaving without assignment returns
	''' False.
	''' </summary>
	Private Function AreSettingsValid_VB(ByVal cfX As EnvDTE.CodeFunction) As Boolean

		Dim epX As EnvDTE.EditPoint
		Dim PrevDecl = ""
		Dim Content = ""

		'Set the default editpoint of this function at start point
		epX = cfX.StartPoint.CreateEditPoint()

		'Do some checks

		'get the function DECLARATION.
		'NOTE text on the same line as the start of declaration but BEFORE
		'it will also be shown in PrevDecl.  At the moment this can be ignored
		'as normally declaration starts at start of own line
		PrevDecl = epX.GetLines(cfX.StartPoint.Line, cfX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).Line)

		'Convert to LCase once now to make future Instr checks easier...

		'remove trailing line breaks
		PrevDecl = PrevDecl.Replace(" _" & Environment.NewLine, " ").ToLower

		'Here are a few special prefixes that need to be checked up....
		'Event Handlers
		'Implements
		'Constructor
		If (PrevDecl.IndexOf(" handles ") >= 0) Or (PrevDecl.IndexOf(" implements ") >= 0) Or Not (cfX.FunctionKind <> EnvDTE.vsCMFunction.vsCMFunctionConstructor) Then

			'Determine if this kind of procedure should be included
			If ((PrevDecl.IndexOf(" handles ") >= 0) And ((Not Me.m_Settings.bEventHandler) _
															Or (Not Me.m_Settings.bInsertInEntryPoints))) _
				OrElse ((PrevDecl.IndexOf(" implements ") >= 0) And ((Not Me.m_Settings.bImplementor) _
																		Or (Not Me.m_Settings.bInsertInEntryPoints))) _
				OrElse ((cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) And _
					((Not Me.m_Settings.bConstructors) Or (Not Me.m_Settings.bInsertInEntryPoints))) Then

				Exit Function
			End If

		Else
			If (Not Me.m_Settings.bInsertInNonEntryPoints) Then
				Exit Function
			End If
		End If

		'Ok, if here, then procedure should be wrapped
		'Do a check if needed. It must be placed in code before the edited function
		Content = epX.GetLines(cfX.StartPoint.Line, cfX.EndPoint.Line)
		'Look for On Errror Resume Next in the function

		If (Content.IndexOf("On Error Resume Next") < 0) AndAlso (Content.IndexOf("On Error GoTo ") < 0) Then
			'Procedure is safe to be included
			AreSettingsValid_VB = True
			Exit Function
		End If

		Exit Function
	End Function
	''' <summary>
	''' Only constructors count as entry points here, and the body is not examined.
	''' </summary>
	Private Function AreSettingsValid_CS(ByVal cfX As EnvDTE.CodeFunction) As Boolean
		Dim epX As EnvDTE.EditPoint
		Dim PrevDecl = ""
		Dim Content = ""

		'Set the default editpoint of this function at start point
		epX = cfX.StartPoint.CreateEditPoint()

		'Do some checks

		'Determine if this kind of procedure should be included
		If (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) Then
			If (Not Me.m_Settings.bConstructors) Or (Not Me.m_Settings.bInsertInEntryPoints) Then
				Exit Function
			End If
		Else
			If Not (Me.m_Settings.bInsertInNonEntryPoints) Then
				Exit Function
			End If
		End If
		'Ok, if here, then procedure should be wrapped
		AreSettingsValid_CS = True
		Exit Function
	End Function

	Public Sub InsertHandler(ByVal ceX As EnvDTE.CodeElement, ByVal sHandler As String, ByVal sLanguage As String)
		Dim dX As EnvDTE.Document
		Dim epX As EnvDTE.EditPoint
		Dim epII As EnvDTE.EditPoint
		Dim lInsertLine As Integer
		Dim csUtilGlobal As SolvaRen.CSuppGlobal
		Dim tsX As EnvDTE.TextSelection
		Dim sHandlerName As String = ""

		If (sLanguage = "VB") Then
			' This replaces the language set by the constructor or LanguageName, and the new
			' value stays for later calls on this instance.
			Me.m_LanguageType = ELanguageType.eltVBasic
		ElseIf (sLanguage = "CS") Then
			Me.m_LanguageType = ELanguageType.eltCSharp
		Else
			Me.m_LanguageType = ELanguageType.eltOther
		End If
		If (sHandler.Length = 0) Then Exit Sub
		' Without an element, the code element at the caret of the active document is used.
		If (ceX Is Nothing) Then
			Try
				dX = DirectCast(Me.m_dteMain, EnvDTE._DTE).ActiveDocument
			Catch exDoc As Exception
			End Try
			If dX Is Nothing Then Exit Sub
			If (Not (SyvoRix.Utility.IdeSupport.InsureDocumentIsModifiable(m_dteMain, dX))) Then
				Exit Sub
			End If
			Try
				tsX = DirectCast(dX.Selection, EnvDTE.TextSelection)
			Catch exTS As Exception
			End Try
			If tsX Is Nothing Then Exit Sub
			'Get current code element
			csUtilGlobal = New SolvaRen.CSuppGlobal
			ceX = csUtilGlobal.CEFP(dX, tsX.ActivePoint, SolvaRen.CEFP_MaxDepth.depthFields)
			If ceX Is Nothing Then Exit Sub
		End If
		If Not (ceX.Kind = EnvDTE.vsCMElement.vsCMElementClass _
					Or ceX.Kind = EnvDTE.vsCMElement.vsCMElementModule _
					Or ceX.Kind = EnvDTE.vsCMElement.vsCMElementStruct _
					Or ceX.Kind = EnvDTE.vsCMElement.vsCMElementFunction _
					Or ceX.Kind = EnvDTE.vsCMElement.vsCMElementProperty) Then
			MsgBox("Cannot insert the requested code here. " & _
					"Not a valid insertion location.", _
					MsgBoxStyle.Exclamation, "CodeSMART")
			Exit Sub
		End If
		Dim bIsPropEvent As Boolean = False
		Try
			' CType to CodeProperty throws when the parent is not a property, and the Catch
			' turns that into False. Functions whose parent is a property get no marker.
			If (ceX.Kind = EnvDTE.vsCMElement.vsCMElementFunction) Then
				Dim mtDet As EnvDTE.CodeFunction = CType(ceX, EnvDTE.CodeFunction)
				Dim propTest As EnvDTE.CodeProperty = CType(mtDet.Parent, EnvDTE.CodeProperty)
				If propTest IsNot Nothing Then
					bIsPropEvent = True
				Else
					bIsPropEvent = False
				End If
			End If
		Catch exX As Exception
			bIsPropEvent = False
		End Try
		If (bIsPropEvent = True) Then
			'Insertion in propertys is forbiden
			Exit Sub
		End If
		'Setup the undo context
		Dim csUtilUndo As New SolvaRen.CUndoContext
		csUtilUndo.Init(m_dteMain)

		' Everything until CloseContext, including removal of an old marker in
		' InsertHandler_GetInsertionLine, forms one undo step.
		csUtilUndo.OpenContext("Insert '" & sHandler & "' exception handler in '" & ceX.Name & "'")
		Try
			'Insert the handler
			epII = ceX.StartPoint.CreateEditPoint()
			lInsertLine = Me.InsertHandler_GetInsertionLine(epII, sLanguage)
			epII.MoveToLineAndOffset(lInsertLine, 1)
		Catch exPos As Exception
			If (csUtilUndo.IsOpen) Then csUtilUndo.CloseContext()
			Throw
		End Try

		'Move at first column
		epII.StartOfLine()
		epX = epII.CreateEditPoint

		'Determine the code line to be inserted for this handler
		If (sLanguage.Equals("VB")) Then
			' The name is wrapped in angle brackets, which CheckHandler removes again on
			' reading. Example: "Default" gives "' CSEH: <Default>".
			sHandlerName = "' CSEH: <" & sHandler & ">" & Environment.NewLine
		ElseIf (sLanguage.Equals("CS")) Then
			sHandlerName = "// CSEH: <" & sHandler & ">" & Environment.NewLine
		End If

		' The Finally closes the undo context even when Insert or SmartFormat throws; the
		' exception itself is swallowed.
		Try
			'Insert the line
			epII.Insert(sHandlerName)
			' epX stays at the start of the line while epII ends after the inserted text, so
			' only the new marker line is formatted.
			epX.SmartFormat(epII)
		Catch exIns As Exception
		Finally
			'Close the undo
			If (csUtilUndo.IsOpen) Then csUtilUndo.CloseContext()
			csUtilUndo = Nothing
		End Try
	End Sub

	Private Function InsertHandler_GetInsertionLine(ByVal epX As EnvDTE.EditPoint, ByVal LanguageName As String) As Integer
		Dim ReturnedValue As Integer

		If (LanguageName.Equals("VB")) Then
			ReturnedValue = InsertHandler_GetInsertionLine_VB(epX)
		ElseIf (LanguageName.Equals("CS")) Then
			ReturnedValue = InsertHandler_GetInsertionLine_CS(epX)
		End If

		Return ReturnedValue
	End Function
	Private Function InsertHandler_GetInsertionLine_VB(ByVal epX As EnvDTE.EditPoint) As Integer
		'Declare local variables
		Dim bContinue As Boolean
		Dim bCommentedLine As Boolean
		Dim ReturnedValue As Integer
		Dim iLineBackup As Integer
		Dim Line = ""

		'Set initial values
		ReturnedValue = epX.Line
		iLineBackup = epX.Line
		epX.StartOfLine()

		bCommentedLine = False
		bContinue = True
		' Walks upward over comment lines only. A blank line or a code line ends the walk and
		' LineDown steps back below it, so the marker goes above the comment block right over
		' the element. Unlike the lookup in GetScheme_GetHandlerFromCode_VB, a blank line is
		' not passed over here.
		Do While (bContinue = True)
			With epX
				If (.Line = 1) Then
					bContinue = False
				Else
					.LineUp(1)
					' GetLines stops before its end line, so Line holds only the current line.
					Line = .GetLines(.Line, .Line + 1)

					' IsHandlerLine gets a literal for its ByRef argument, so the name it
					' extracts lands in a temporary and is thrown away; only the Boolean
					' result is used here.
					bCommentedLine = Me.IsHandlerLine(Line, "' CSEH:")
					If (bCommentedLine = True) Then
						bContinue = False
					ElseIf (LocalUtils.IsCommentLine(Line, Me.m_LanguageType)) Then
						'Don't do anything with comment lines
					Else
						bContinue = False
						.LineDown(1)
					End If
				End If
			End With
		Loop

		If (bCommentedLine = True) Then
			Dim iOldLine As Integer
			Dim epII As EnvDTE.EditPoint
			'Delete the handler
			iOldLine = epX.Line
			epII = epX.CreateEditPoint
			epII.LineDown(1)
			epII.StartOfLine()

			epX.Delete(epII)
			epX.MoveToLineAndOffset(iOldLine, 1)
		End If

		'Return the value
		ReturnedValue = epX.Line
		Return ReturnedValue
	End Function
	Private Function InsertHandler_GetInsertionLine_CS(ByVal epX As EnvDTE.EditPoint) As Integer
		'Declare local variables
		Dim bContinue As Boolean
		Dim bCommentedBlock As Boolean
		Dim bCommentedLine As Boolean
		Dim ReturnedValue As Integer
		Dim iLineBackup As Integer
		Dim Line = ""

		'Set initial values
		ReturnedValue = epX.Line
		iLineBackup = epX.Line
		epX.StartOfLine()

		bCommentedBlock = False
		bContinue = True
		Do While (bContinue = True)
			With epX
				If (.Line = 1) Then
					bContinue = False
				Else
					.LineUp(1)
					Line = .GetLines(.Line, .Line + 1)

					If (bCommentedBlock = False) Then
						If (InStr(Line, "*/", CompareMethod.Text) > 0) AndAlso _
							(LocalUtils.IsCommentLine(Line, Me.m_LanguageType) = False) Then

							bCommentedBlock = True
						End If
					End If

					If (bCommentedBlock = False) Then
						bCommentedLine = Me.IsHandlerLine(Line, "// CSEH:")
						If (bCommentedLine = True) Then
							bContinue = False
						ElseIf (LocalUtils.IsCommentLine(Line, Me.m_LanguageType) Or _
								LocalUtils.IsDiezLine(Line)) Then

							'Don't do anything with comment lines
						Else
							bContinue = False
							.LineDown(1)
						End If
					Else
						If (InStr(Line, "/*", CompareMethod.Text) > 0) AndAlso _
							(LocalUtils.IsCommentLine(Line, Me.m_LanguageType) = False) Then

							bCommentedBlock = False
						End If
					End If
				End If
			End With
		Loop

		If (bCommentedLine = True) Then
			Dim iOldLine As Integer
			Dim epII As EnvDTE.EditPoint
			'Delete the handler
			iOldLine = epX.Line
			epII = epX.CreateEditPoint
			epII.LineDown(1)
			epII.StartOfLine()

			epX.Delete(epII)
			epX.MoveToLineAndOffset(iOldLine, 1)
		End If

		'Return the value
		ReturnedValue = epX.Line
		Return ReturnedValue
	End Function
	'End Class public methods
End Class 'TryCatchHandler
