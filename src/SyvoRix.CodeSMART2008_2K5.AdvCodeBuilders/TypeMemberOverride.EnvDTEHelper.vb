' Builds the source text of a member that overrides or shadows a base-type member, in Visual Basic
' or C#, by reading the base member through the EnvDTE code model. GetBaseMembers collects a base
' class's or interface's functions, properties and event declarations as CBaseMember entries keyed
' by GetKey. GetFullBody later turns one entry into a full declaration. It does this by joining
' the pieces from the private helpers: XML comment, access, modifier, return type, parameters and
' body. HasOverloads and GetTheXMLComment read the shared mm_LangType and mm_bUseXMLComments
' settings, so these must be set before any code is generated.
Imports EnvDTE
Imports SyvoRix.CodeSMART2008_2K5.Globals
Partial Friend Class TypeMemberOverride : Inherits System.Windows.Forms.Form
	Partial Private Class CGenerateCode
		Partial Private Class EnvDTEHelper
			''' <summary>
			''' Each helper returns its piece with any trailing space it needs, so the declaration
			''' is plain concatenation. For example, "Public " &amp; "Overrides " &amp; "Integer "
			''' &amp; "Foo" gives the start of a Function line. A kind other than function, event
			''' declaration or property leaves sDef empty.
			''' </summary>
			Public Shared Function GetFullBody(ByVal oMember As CBaseMember, ByVal sKey As String, ByVal sParentKey As String, ByVal LangType As ELanguageType) As String
				Dim sDef As String = ""
				Dim sXMLComment As String = ""
				Dim sAccess As String = ""
				Dim sModifier As String = ""
				Dim sName As String = ""
				Dim sRetType As String = ""
				Dim sParams As String = ""
				Dim sBody As String = ""
				Dim bHasGet As Boolean
				Dim bHasSet As Boolean
				Dim ceX As CodeElement

				ceX = oMember.AsCodeElement
				sXMLComment = GetTheXMLComment(ceX, LangType)
				sAccess = GetAccessString(ceX, mm_LangType)
				sModifier = GetModifierString(sParentKey, sKey, oMember.CanBeOverriden, oMember.HasOverloads, mm_LangType)
				sRetType = GetReturnTypeString(ceX, mm_LangType)
				sParams = GetParamsString(ceX, mm_LangType)
				sBody = GetBodyString(ceX, sRetType, mm_LangType)
				sName = ceX.Name

				' Visual Basic output is picked by this test, while the helpers above are passed
				' mm_LangType. The two should agree for the pieces to match the syntax chosen
				' here.
				If LangType = ELanguageType.eltVBasic Then
					Select Case ceX.Kind
						Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementEventsDeclaration
							' GetReturnTypeString ends its text with a space. A Visual Basic type
							' text of "Sub" is trimmed before the test and then doubles as the
							' declaring keyword, so no "Function" or "As" clause is written.
							If sRetType.Trim().Equals("Sub") Then
								sDef = sXMLComment & sAccess & sModifier & sRetType & sName & "(" & sParams & ")" & _
									Environment.NewLine & _
									sBody & _
									Environment.NewLine & _
									"End Sub"

							Else
								sDef = sXMLComment & sAccess & sModifier & "Function " & sName & "(" & sParams & ") As " & sRetType & _
									Environment.NewLine & _
									sBody & _
									Environment.NewLine & _
									"End Function"
							End If


						Case vsCMElement.vsCMElementProperty
							' Reading Getter or Setter can throw, so each is probed in its own
							' Try. An accessor that cannot be read counts as absent.
							Dim ceProp As CodeProperty = ceX
							Try
								bHasGet = Not ceProp.Getter Is Nothing
							Catch ex As Exception
								bHasGet = False
							End Try
							Try
								bHasSet = Not ceProp.Setter Is Nothing
							Catch ex As Exception
								bHasSet = False
							End Try

							' Only the Get block receives the generated body, and a Set block is
							' written empty. A property with neither accessor readable gets no
							' text.
							If bHasGet And bHasSet Then
								sDef = sXMLComment & sAccess & sModifier & "Property " & sName & "() As " & sRetType & Environment.NewLine & _
									"Get" & Environment.NewLine & _
									sBody & Environment.NewLine & _
									"End Get" & Environment.NewLine & _
									"Set (Value As " & sRetType & ")" & Environment.NewLine & Environment.NewLine & _
									"End Set" & Environment.NewLine & _
									"End Property"
							ElseIf bHasGet Then
								sDef = sXMLComment & sAccess & sModifier & "ReadOnly Property " & sName & "() As " & sRetType & Environment.NewLine & _
									"Get" & Environment.NewLine & _
									sBody & Environment.NewLine & _
									"End Get" & Environment.NewLine & _
									"End Property"
							ElseIf bHasSet Then
								sDef = sXMLComment & sAccess & sModifier & "WriteOnly Property " & sName & "() As " & sRetType & Environment.NewLine & _
									"Set (Value As " & sRetType & ")" & Environment.NewLine & Environment.NewLine & _
									"End Set" & Environment.NewLine & _
									"End Property"
							End If

					End Select
				Else
					Select Case ceX.Kind
						Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementEventsDeclaration
							' In C# the return type text comes straight before the name, so a
							' function and an event declaration are emitted the same way, with the
							' body inside braces.
							sDef = sXMLComment & sAccess & sModifier & sRetType & sName & "(" & sParams & ")" & _
									Environment.NewLine & _
									"{" & Environment.NewLine & _
									sBody & Environment.NewLine & _
									"}"
						Case vsCMElement.vsCMElementProperty
							Dim ceProp As CodeProperty = ceX

							Try
								bHasGet = Not ceProp.Getter Is Nothing
							Catch ex As Exception
								bHasGet = False
							End Try
							Try
								bHasSet = Not ceProp.Setter Is Nothing
							Catch ex As Exception
								bHasSet = False
							End Try

							' IIf evaluates both of its branches, and its result is an Object,
							' hence the ToString calls. The get block holds the body and the set
							' block is left empty.
							sDef = sXMLComment & sAccess & sModifier & sRetType & sName & Environment.NewLine & _
									"{" & Environment.NewLine & _
									IIf(bHasGet, "get" & Environment.NewLine & _
										"{" & Environment.NewLine & _
										sBody & Environment.NewLine & _
										"}" & Environment.NewLine, "").ToString() & _
									IIf(bHasSet, "set" & Environment.NewLine & _
										"{" & Environment.NewLine & _
										"}" & Environment.NewLine, "").ToString() & _
									"}"
					End Select
				End If

				Return sDef
			End Function
			''' <summary>
			''' The key has the form project name &amp; "_" &amp; full name, then m_Sep, GetText's
			''' signature text, m_Sep and the parent key. With project "App" and full name
			''' "NS.Base.Foo", it starts "App_NS.Base.Foo". Including the signature keeps overloads
			''' with the same name apart.
			''' </summary>
			Public Shared Function GetKey(ByVal ceX As EnvDTE.CodeElement, ByVal ParentKey As String) As String
				Dim sKey As String = ""
				Dim sProjName As String = ""
				Try
					sProjName = ceX.ProjectItem.ContainingProject.Name
				Catch ex As Exception
				End Try
				' An element whose project cannot be read, for example one outside any project
				' item, is keyed by its full name alone.
				If sProjName.Length = 0 Then
					sKey = ceX.FullName
				Else
					sKey = ceX.ProjectItem.ContainingProject.Name & "_" & ceX.FullName
				End If
				sKey &= m_Sep & GetText(ceX) & m_Sep & ParentKey
				Return sKey
			End Function
			''' <summary>
			''' For functions and properties the text is the prototype with parameter types, so
			''' overloads give different texts. If that prototype cannot be read or comes back
			''' empty, the plain name is used instead.
			''' </summary>
			Public Shared Function GetText(ByVal ceX As EnvDTE.CodeElement, Optional ByVal UseFullName As Boolean = False) As String
				Dim sText As String = ""
				Dim sParams As String = ""
				Select Case ceX.Kind
					Case EnvDTE.vsCMElement.vsCMElementClass
						If UseFullName Then
							sText = ceX.FullName
						Else
							sText = ceX.Name
						End If
					Case EnvDTE.vsCMElement.vsCMElementInterface
						If UseFullName Then
							sText = ceX.FullName
						Else
							sText = ceX.Name
						End If
					Case EnvDTE.vsCMElement.vsCMElementFunction
						Dim ceFunc As EnvDTE.CodeFunction = ceX
						Try
							sText = ceFunc.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeParamTypes)
						Catch
						End Try
						If sText.Length = 0 Then
							sText = ceX.Name
						End If
					Case EnvDTE.vsCMElement.vsCMElementProperty
						Dim ceProp As EnvDTE.CodeProperty = ceX
						Try
							sText = ceProp.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeParamTypes)
						Catch
						End Try
						If sText.Length = 0 Then
							sText = ceX.Name
						End If
					Case Else
						sText = ceX.Name
				End Select

				Return sText
			End Function
			''' <summary>
			''' Kinds not listed here return an empty string.
			''' </summary>
			Public Shared Function GetControlLetter(ByVal ceX As EnvDTE.CodeElement) As String
				Dim sLetter As String = ""
				Select Case ceX.Kind
					Case EnvDTE.vsCMElement.vsCMElementClass : sLetter = "a"
					Case EnvDTE.vsCMElement.vsCMElementInterface : sLetter = "b"
					Case EnvDTE.vsCMElement.vsCMElementStruct : sLetter = "c"
					Case EnvDTE.vsCMElement.vsCMElementEnum : sLetter = "d"
					Case EnvDTE.vsCMElement.vsCMElementFunction : sLetter = "e"
					Case EnvDTE.vsCMElement.vsCMElementProperty : sLetter = "f"
					Case EnvDTE.vsCMElement.vsCMElementEventsDeclaration : sLetter = "g"
					Case EnvDTE.vsCMElement.vsCMElementEvent : sLetter = "h"
					Case EnvDTE.vsCMElement.vsCMElementDelegate : sLetter = "i"
					Case EnvDTE.vsCMElement.vsCMElementVariable : sLetter = "j"
					Case EnvDTE.vsCMElement.vsCMElementOther : sLetter = "z"
				End Select
				Return sLetter
			End Function
			''' <summary>
			''' Returns Nothing when no base element is given or its member list cannot be read.
			''' Only functions, properties and event declarations are added, each keyed by
			''' CBaseMember.Key, and Hashtable.Add throws if two members yield the same key.
			''' </summary>
			Public Shared Function GetBaseMembers(ByVal ceBase As EnvDTE.CodeElement, ByVal sBaseKey As String, ByVal bParentIsInterface As Boolean) As Hashtable
				Dim bCanBeOverriden As Boolean
				Dim ceX As EnvDTE.CodeElement
				Dim ceMembers As EnvDTE.CodeElements = Nothing
				Dim cbX As CBaseMember
				Dim htReturn As Hashtable

				If ceBase Is Nothing Then
					Return Nothing
				End If

				Try
					If ceBase.Kind = vsCMElement.vsCMElementClass Then
						ceMembers = CType(ceBase, CodeClass).Members
					ElseIf ceBase.Kind = vsCMElement.vsCMElementInterface Then
						ceMembers = CType(ceBase, CodeInterface).Members
					End If
				Catch ex As Exception
					Return Nothing
				End Try
				htReturn = New Hashtable
				bCanBeOverriden = False
				For iMember As Integer = 1 To ceMembers.Count
					ceX = ceMembers.Item(iMember)
					Select Case ceX.Kind
						Case EnvDTE.vsCMElement.vsCMElementFunction, EnvDTE.vsCMElement.vsCMElementProperty, vsCMElement.vsCMElementEventsDeclaration
						Case Else
							Continue For
					End Select
					If Not bParentIsInterface Then
						bCanBeOverriden = CanBeOverriden(ceX)
					End If
					cbX = New CBaseMember
					cbX.InitInfo(ceX, ceBase, sBaseKey)
					htReturn.Add(cbX.Key, cbX)
				Next
				Return htReturn
			End Function
			''' <summary>
			''' A property is judged by its getter, or by its setter when the getter is missing or
			''' throws. The Finally block makes that fallback run whether or not reading Getter
			''' failed. Other kinds, such as event declarations, never count as overridable.
			''' </summary>
			Public Shared Function CanBeOverriden(ByVal ceX As EnvDTE.CodeElement) As Boolean
				Dim cfX As CodeFunction = Nothing
				Dim bReturn As Boolean = False
				Select Case ceX.Kind
					Case EnvDTE.vsCMElement.vsCMElementFunction
						cfX = ceX
					Case EnvDTE.vsCMElement.vsCMElementProperty
						With CType(ceX, CodeProperty)
							Try
								cfX = .Getter
							Catch ex As Exception
							Finally
								If cfX Is Nothing Then
									Try
										cfX = .Setter
									Catch ex2 As Exception

									End Try
								End If
							End Try
						End With
				End Select
				If Not cfX Is Nothing Then
					Try
						' Overridable here means overridable, non-shared and Public, Protected or
						' Protected Friend; any exception leaves the result False.
						If cfX.CanOverride AndAlso Not cfX.IsShared AndAlso (cfX.Access = vsCMAccess.vsCMAccessPublic Or _
						cfX.Access = vsCMAccess.vsCMAccessProtected Or cfX.Access = vsCMAccess.vsCMAccessProjectOrProtected) Then
							bReturn = True
						End If
					Catch ex As Exception
					End Try
				End If
				Return bReturn
			End Function
			''' <summary>
			''' Only Visual Basic needs an Overloads keyword, so any other language answers False at
			''' once. The member's own entry in the base list has the same signature and does not
			''' count. Only another member with the same name and a different unique signature makes
			''' the result True.
			''' </summary>
			Public Shared Function HasOverloads(ByVal ceX As EnvDTE.CodeElement, ByVal ceBase As EnvDTE.CodeElement) As Boolean
				Dim cfX As CodeFunction = Nothing
				Dim ceOther As EnvDTE.CodeElement
				Dim ceMembers As EnvDTE.CodeElements
				Dim sSig, sSig2 As String
				Dim bReturn As Boolean
				sSig = ""
				sSig2 = ""
				bReturn = False
				Try
					If mm_LangType <> ELanguageType.eltVBasic Then
						Return False
					End If
				Catch
					Return False
				End Try
				Select Case ceX.Kind
					Case EnvDTE.vsCMElement.vsCMElementFunction
						cfX = ceX
					Case EnvDTE.vsCMElement.vsCMElementProperty
						With CType(ceX, CodeProperty)
							Try
								cfX = .Getter
							Catch ex As Exception
							Finally
								If cfX Is Nothing Then
									Try
										cfX = .Setter
									Catch ex2 As Exception

									End Try
								End If
							End Try
						End With
				End Select
				' Nothing returned from a Boolean function reaches the caller as False, so a
				' member with no readable function, or a base that is neither class nor interface,
				' reports no overloads.
				If cfX Is Nothing Then
					Return Nothing
				End If
				sSig = cfX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeUniqueSignature)
				If ceBase.Kind = vsCMElement.vsCMElementClass Then
					ceMembers = CType(ceBase, CodeClass).Members
				ElseIf ceBase.Kind = vsCMElement.vsCMElementInterface Then
					ceMembers = CType(ceBase, CodeInterface).Members
				Else
					Return Nothing
				End If

				For Each ceOther In ceMembers
					If ceX.Name = ceOther.Name Then
						Try
							' A property is read through its getter or setter, as cfX is. Any other
							' same-named member that is not a function fails the cast, gets an
							' empty signature and so counts as different.
							If ceOther.Kind = vsCMElement.vsCMElementProperty Then
								Dim cfOther As CodeFunction = Nothing
								Try
									cfOther = CType(ceOther, CodeProperty).Getter
								Catch
								End Try
								' If the other property has no readable getter either, the setter
								' is used. A failure there falls to the outer Catch and leaves an
								' empty signature.
								If cfOther Is Nothing Then cfOther = CType(ceOther, CodeProperty).Setter
								sSig2 = cfOther.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeUniqueSignature)
							Else
								sSig2 = CType(ceOther, CodeFunction).Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeUniqueSignature)
							End If
						Catch
							sSig2 = ""
						End Try
						If Not sSig2.Equals(sSig) Then
							bReturn = True
							Exit For
						End If

					End If
				Next

				Return bReturn
			End Function
			''' <summary>
			''' The owner is the parent of the collection holding the member, that is, the base type
			''' whose name goes into the summary text. The last argument tells the formatter whether
			''' to use Visual Basic comment syntax.
			''' </summary>
			Private Shared Function GetTheXMLComment(ByVal ceX As EnvDTE.CodeElement, ByVal LangType As ELanguageType) As String
				Dim sXML As String = ""
				Dim ceOwner As EnvDTE.CodeElement
				If Not mm_bUseXMLComments Then
					Return ""
				End If

				ceOwner = Nothing
				Try
					ceOwner = ceX.Collection.Parent
				Catch ex As Exception
				End Try

				' When the owner cannot be found, no comment is produced even with XML comments
				' turned on.
				If Not ceOwner Is Nothing Then
					If ceX.Kind = vsCMElement.vsCMElementProperty Then
						sXML = Globals.Utils.GetXmlComment("Overrides the corresponding property from the " & ceOwner.Name & " base type.", "", LangType = ELanguageType.eltVBasic)
					Else
						sXML = Globals.Utils.GetXmlComment("Overrides the corresponding method from the " & ceOwner.Name & " base type.", "", LangType = ELanguageType.eltVBasic)
					End If
				End If
				Return sXML
			End Function
			''' <summary>
			''' Access is read only for functions and properties and keeps its default for other
			''' kinds. Private and any access not listed map to an empty string, so no keyword is
			''' written.
			''' </summary>
			Private Shared Function GetAccessString(ByVal ceX As EnvDTE.CodeElement, ByVal LangType As ELanguageType) As String
				Dim Access As vsCMAccess
				Dim sAccess As String = ""
				Select Case ceX.Kind
					Case EnvDTE.vsCMElement.vsCMElementFunction : Access = CType(ceX, CodeFunction).Access
					Case EnvDTE.vsCMElement.vsCMElementProperty : Access = CType(ceX, CodeProperty).Access
				End Select
				Select Case LangType
					Case ELanguageType.eltVBasic
						Select Case Access
							Case EnvDTE.vsCMAccess.vsCMAccessPublic : sAccess = "Public "
							Case EnvDTE.vsCMAccess.vsCMAccessProtected : sAccess = "Protected "
							Case EnvDTE.vsCMAccess.vsCMAccessProject : sAccess = "Friend "
							Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected : sAccess = "Protected Friend "
						End Select
					Case ELanguageType.eltCSharp
						Select Case Access
							Case EnvDTE.vsCMAccess.vsCMAccessPublic : sAccess = "public "
							Case EnvDTE.vsCMAccess.vsCMAccessProtected : sAccess = "protected "
							Case EnvDTE.vsCMAccess.vsCMAccessProject : sAccess = "internal "
							Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected : sAccess = "protected internal "
						End Select
				End Select
				Return sAccess
			End Function
			''' <summary>
			''' Overrides or override is used when the base member can be overridden. Otherwise the
			''' member hides the base one with Shadows or new. Overloads is added only beside
			''' Overrides in Visual Basic.
			''' </summary>
			Private Shared Function GetModifierString(ByVal BaseKey As String, ByVal MemberKey As String, ByVal bCanBeOverriden As Boolean, ByVal bHasOverloads As Boolean, ByVal LangType As ELanguageType) As String
				Dim sModifier As String = ""
				sModifier = ""
				Select Case LangType
					Case ELanguageType.eltVBasic
						If bCanBeOverriden Then
							sModifier = "Overrides "
							If bHasOverloads Then
								sModifier &= "Overloads "
							End If
						Else
							sModifier = "Shadows "
						End If

					Case ELanguageType.eltCSharp
						If bCanBeOverriden Then
							sModifier = "override "
						Else
							sModifier = "new "
						End If
				End Select
				Return sModifier
			End Function
			Private Shared Function GetReturnTypeString(ByVal ceX As EnvDTE.CodeElement, ByVal LangType As ELanguageType) As String
				Dim cfX As EnvDTE.CodeFunction
				Dim cpx As EnvDTE.CodeProperty
				Dim sType As String = ""
				sType = ""
				Select Case ceX.Kind
					Case EnvDTE.vsCMElement.vsCMElementFunction, EnvDTE.vsCMElement.vsCMElementEventsDeclaration
						cfX = ceX
						' The type prototype may carry more than the type, and only the part up to
						' the first top-level space is kept below.
						sType = cfX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeType).Trim
					Case EnvDTE.vsCMElement.vsCMElementProperty
						cpx = ceX
						sType = cpx.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeType)
				End Select
				' Keeps the text before the first space outside brackets, e.g. "Integer x" gives
				' "Integer"; a space at index 0 leaves the text whole.
				If IndexOfTopLevelSpace(sType) > 0 Then
					sType = sType.Substring(0, IndexOfTopLevelSpace(sType))
				End If
				If LangType = Globals.ELanguageType.eltVBasic Then
					' The trimmed type is mapped to the target language's spelling, and a trailing
					' space is added so callers can join it straight onto the name.
					sType = GetVBType(sType)
				Else
					sType = GetCSType(sType)
				End If
				sType = sType.Trim & " "
				Return sType
			End Function
			''' <summary>
			''' Spaces inside parentheses, angle brackets or square brackets are skipped. With
			''' "Dictionary(Of String, Integer) x", depth is 1 over the inner spaces and back to 0
			''' at ")", so the space before "x" is returned. The result is -1 when there is no such
			''' space.
			''' </summary>
			Private Shared Function IndexOfTopLevelSpace(ByVal s As String) As Integer
				Dim iDepth As Integer = 0
				For i As Integer = 0 To s.Length - 1
					Select Case s(i)
						Case "("c, "<"c, "["c
							iDepth += 1
						Case ")"c, ">"c, "]"c
							iDepth -= 1
						Case " "c
							If iDepth = 0 Then
								Return i
							End If
					End Select
				Next
				Return -1
			End Function
			Private Shared Function GetParamsString(ByVal ceX As EnvDTE.CodeElement, ByVal LangType As ELanguageType) As String
				Dim cfX As EnvDTE.CodeFunction
				Dim sParams As String = ""
				Dim sNames(-1) As String
				Dim sTypes(-1) As String
				Dim sDEFNAMES() As String
				Dim iChar As Integer
				Dim epTemp As EnvDTE.EditPoint
				Dim pX As EnvDTE.CodeParameter
				sParams = ""
				Select Case ceX.Kind
					Case EnvDTE.vsCMElement.vsCMElementFunction, EnvDTE.vsCMElement.vsCMElementEventsDeclaration
						cfX = ceX
						' For a prototype "Foo(a, b)", the text after "(" is "a, b)". Cutting at
						' the last ")" leaves "a, b", which splits into "a" and " b". For "Foo()",
						' the remainder is just ")", so the list becomes empty.
						sParams = cfX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeParamNames).Trim
						iChar = sParams.IndexOf("("c)
						If iChar > 0 Then
							sParams = sParams.Substring(iChar + 1)
						End If
						If Not sParams.Trim.Equals(")") Then
							iChar = sParams.LastIndexOf(")"c)
							If iChar > 0 Then
								sParams = sParams.Substring(0, iChar)
							End If
						Else
							sParams = ""
						End If
						sParams = sParams.Trim
						sNames = sParams.Split(","c)
						sParams = cfX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeParamTypes).Trim
						iChar = sParams.IndexOf("("c)
						If iChar > 0 Then
							sParams = sParams.Substring(iChar + 1)
						End If
						If Not sParams.Trim.Equals(")") Then
							iChar = sParams.LastIndexOf(")"c)
							If iChar > 0 Then
								sParams = sParams.Substring(0, iChar)
							End If
						Else
							sParams = ""
						End If
						sParams = sParams.Trim
						' Splitting an empty string yields one empty element. The final loop skips
						' it because its trimmed length is zero.
						sTypes = sParams.Split(","c)
						Try
							Dim i As Integer
							' sDEFNAMES refers to the same array as sTypes, so each slot starts as
							' the type text. It is replaced by the parameter's full source text
							' read between the parameter's start and end points. If reading fails
							' partway, slots already replaced keep the source text and the rest
							' keep the type text.
							sDEFNAMES = sTypes

							epTemp = cfX.StartPoint.CreateEditPoint
							For i = 1 To cfX.Parameters.Count
								pX = cfX.Parameters.Item(i)
								epTemp.MoveToLineAndOffset(pX.StartPoint.Line, pX.StartPoint.LineCharOffset)
								sDEFNAMES(i - 1) = epTemp.GetText(pX.EndPoint)
							Next
						Catch ex As Exception
							sDEFNAMES = sTypes
						Finally
							epTemp = Nothing
						End Try

						' Each non-blank name position contributes its entry followed by ", ", and
						' the last two characters are trimmed afterwards. For example, "ByVal a As
						' Integer, ByVal b As String, " becomes the list without the trailing
						' separator.
						sParams = ""
						If sNames.GetLength(0) > 0 Then
							For i As Integer = 0 To sNames.GetLength(0) - 1
								If sNames(i).Trim().Length > 0 Then
									If LangType = ELanguageType.eltVBasic Then
										sParams = sParams & sDEFNAMES(i) & ", "
									Else
										sParams = sParams & sDEFNAMES(i) & ", "

									End If
								End If
							Next
						Else
							sParams = ""
						End If
						If sParams.Length > 2 Then
							sParams = sParams.Substring(0, sParams.Length - 2)
						End If
				End Select

				Return sParams
			End Function
		End Class
	End Class
End Class
