' Provides a modal dialog, built on the development environment's automation model (EnvDTE), that
' generates Equals, GetHashCode, equality and inequality operators and ICloneable.Clone members
' for the class or structure at the insertion point, and inserts them at the end of that type's
' body. Init stores the host objects, builds the shared naming helper, restores the last-used
' options from the current-user settings and locates the target code type. GenerateCode must
' follow it: it shows the dialog and, on Insert, saves the options and hands them to a
' per-language generator. CGenerateCSCode and CGenerateVBCode each collect the type's non-constant
' field names and concatenate member text around the S_ comment constants; the C# generator may
' add the ICloneable interface, and either generator may add the Serializable attribute. The
' insertion, formatting and these type edits all happen inside one undo context, while the
' remaining handlers keep option enable states consistent and show hints.
Imports EnvDTE
Imports EnvDTE80
Imports DAO
Imports System.ComponentModel
Imports DraraRen
Imports SyvoRix.CodeSMART10
Imports SyvoRix.CodeSMART10.Globals
Imports System.Timers
Imports AxCsNamingStandardsNet10

''' <summary>
''' Dialog form whose checkboxes and radio buttons choose which common object members to generate.
''' Its fields carry the host objects from Init to GenerateCode, and m_bOK records which button
''' closed it.
''' </summary>
Friend Class FCommonObjOps
    Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Shared naming helper created in Init and read by both nested generator classes and by the
    ''' two GetStd* helpers, so Init must run before any code is generated. Because it is Shared, a
    ''' later Init on another instance replaces it for every instance.
    ''' </summary>
    Private Shared m_oStdNames As CNameBuilder
    Private m_dteMain As DTE2
    Private m_addinMain As AddIn
    ''' <summary>
    ''' Current-user settings store: Init reads the dialog options from it under S_REG_KEY,
    ''' SaveControlsStatus writes them back, and FormRestore uses it for the window position.
    ''' </summary>
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    ''' <summary>
    ''' Created in the Load handler and released in OnClosing after the window position has been
    ''' saved.
    ''' </summary>
    Private m_oFormRestore As FormRestore
    Private m_oDBServer As DbServer
    Private m_Workspace As Workspace
    ''' <summary>
    ''' Receives the active text document through CheckInsertionPoint in Init; GenerateCode uses its
    ''' selection to move to and show the inserted code.
    ''' </summary>
    Private m_TextDoc As TextDocument
    ''' <summary>
    ''' Target class or structure found in Init; GenerateCode reads its bases, name and body end
    ''' point, and the generators may edit its declaration.
    ''' </summary>
    Private m_CodeType As CodeType
    ''' <summary>
    ''' True only when Insert closed the dialog; Cancel and any other way of closing leave it False,
    ''' so nothing is generated.
    ''' </summary>
    Private m_bOK As Boolean
    Private m_iTimes As Integer
    ''' <summary>
    ''' Language passed to GenerateCode; it selects both the generator class and the insertion path.
    ''' </summary>
    Private m_eLanguageType As ELanguageType
    Private m_oSupp As CSuppGlobal = New CSuppGlobal
    ''' <summary>
    ''' True when the target type lists no base or its first base is named Object; UpdateControls
    ''' then disables the base-Equals-first option.
    ''' </summary>
    Private m_bBaseTypeIsObject As Boolean
	
    ''' <summary>
    ''' Settings subkey under which every dialog option is read in Init and saved in
    ''' SaveControlsStatus.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CommonObjectOperations"
	
    ''' <summary>
    ''' The S_ strings below are comment texts placed into the generated members through
    ''' Utils.GetXmlComment or Utils.GetStdComment. The C# operator texts are reused for VB after
    ''' swapping == for = and != for &lt;&gt;.
    ''' </summary>
    Private Const S_CONSTR_DESER As String = "Deserialization constructor"
    Private Const S_EQUALS_XML As String = "Overrides System.Object's virtual 'Equals' method"
    Private Const S_EQUALS_STD As String = "Override System.Object's virtual 'Equals' method"
    Private Const S_EQUALS_STD_CODE As String = "Call our strongly-typed version of 'Equals'"
    Private Const S_EQUALS_XML_STRONG As String = "Strongly-typed version of Equals which should compare every field of the class"
    Private Const S_EQUALS_TODO_CSHARP As String = "TODO: Here you should compare each field according to the field type, like this:" & vbNewLine & _
		"      - for reference type fields: if ( !Object.Equals(this.[FieldNameHere], replthis.[FieldNameHere])) return false;" & vbNewLine & _
		"      - for value type fields:     if ( !this.[FieldNameHere].Equals(replthis.[FieldNameHere])) return false;"
    Private Const S_EQUALS_TODO_VB As String = "TODO: Here you should compare each field according to the field type, like this:" & vbNewLine & _
		"      for reference type fields: If Not Object.Equals(Me.[FieldNameHere], replthis.[FieldNameHere]) Then Return False" & vbNewLine & _
		"      for value type fields:     If Not Me.[FieldNameHere].Equals(replthis.[FieldNameHere]) Then Return False"
    Private Const S_EQUALS_BASE As String = "If the base type compares its fields and returns false, then the objects can't be equal" & vbNewLine & _
		"This should not rely on Object.Equals (otherwise, equality will be signaled in case of objects identity only)."
    ''' <summary>
    ''' The word other in these null-check texts is replaced with the actual parameter name, so with
    ''' a parameter named obj the comment reads "if the obj object is null".
    ''' </summary>
    Private Const S_EQUALS_NULL_CSHARP As String = "Since this instance isn't null, if the other object is null then they're not equal"
    Private Const S_EQUALS_BOTH_NULL_CSHARP As String = "If both instances are null, consider them equal"
    Private Const S_EQUALS_NULL_VB As String = "Since this instance isn't nothing, if the other object is null then they're not equal"
    Private Const S_EQUALS_DIFFTYPES As String = "If the objects are of different types then they can't be equal"
    Private Const S_EQUALS_PARTICULAR As String = "From now on we will look for issues particular to this type"
    Private Const S_EQUALS_AREEQUALS As String = "The objects are equal (no other information to compare)"
    Private Const S_EQUALS_DEFAULT As String = "TODO: The following is just a suggestion and should be changed if necessary"
    Private Const S_HASHING_XML As String = "Overrides System.Object's GetHashCode method"
    Private Const S_HASHING_STD As String = "Override System.Object's GetHashCode method"
    Private Const S_HASHING_TODO As String = "TODO: Provide here an algorithm to compute the hash value for the object" & vbNewLine & _
		"Please note that equal objects should have the same hash value"
    Private Const S_CLONE_XML_SUMMARY As String = "Inherited from the ICloneable interface"
    Private Const S_CLONE_XML_REMARKS_DEEP As String = "Supports deep cloning"
    Private Const S_CLONE_XML_REMARKS_SHALLOW As String = "Supports only shallow cloning"
    Private Const S_CLONE_STD_DEEP As String = "Inherited from the ICloneable interface, supports deep cloning"
    Private Const S_CLONE_STD_SHALLOW As String = "Inherited from the ICloneable interface, supports only shallow cloning"
    Private Const S_CLONE_CODE As String = "Pass it on to System.Object's MemberwiseClone"
    Private Const S_DEEPCLONE_SERIALIZE As String = "Serialize the object into the memory stream"
    Private Const S_DEEPCLONE_MOVEPOINTER As String = "Move the stream pointer to the beginning of the memory stream"
    Private Const S_DEEPCLONE_DESERIALIZE As String = "Get the serialized object from the memory stream"
    Private Const S_DEEPCLONE_RELEASE As String = "Release the memory stream"
    Private Const S_DEEPCLONE_RETURN As String = "Return the deeply cloned object"
	
    Private Const S_OPS_EQUALITY_XML As String = "Overrides the equality (==) operator"
    Private Const S_OPS_INEQUALITY_XML As String = "Overrides the inequality (!=) operator"
    Private Const S_OPS_EQUALITY_STD As String = "Override the equality (==) operator"
    Private Const S_OPS_INEQUALITY_STD As String = "Override the inequality (!=) operator"
    Private Const S_OPS_RETEQUALS As String = "Now we know the first object isn't null, so call its 'Equals' method"
    Private Const S_OPS_RETINEQUALS As String = "Simply negate the equality (==) operator"
    Private Const S_OPS_NULL As String = "If one object is null, then the objects can't be equal"
	
    ''' <summary>
    ''' Builds C# source text for the selected members of one type from option flags fixed in the
    ''' constructor. GetCode is the only entry point, and Shutdown releases the field-name list
    ''' afterwards.
    ''' </summary>
    Private Class CGenerateCSCode
        Private mm_Codetype As CodeType
        Private m_sClassName As String = ""
        Private bOverrideEquals As Boolean
        Private bValueType As Boolean
        Private bRefType As Boolean
        Private bBaseFirst As Boolean
        Private bOverrideOps As Boolean
        Private bOverrideHash As Boolean
        Private bClone As Boolean
        Private bShallow As Boolean
        Private bDeep As Boolean
        Private bProvide As Boolean
        ''' <summary>
        ''' Member indent from Globals_Local.GetCSIndent, used only when wrapping the output in
        ''' region directives.
        ''' </summary>
        Private sCSIndent As String = ""
        ''' <summary>
        ''' Names of the type's non-constant fields in member order, rebuilt by
        ''' GetVarNamesCollection on each GetCode call. The equality and hashing builders read it
        ''' with 1-based indexes.
        ''' </summary>
        Private mm_colVarNames As Microsoft.VisualBasic.Collection
		
        ''' <summary>
        ''' Only stores the options. The caller has already combined dependent flags, such as
        ''' OverrideOps requiring OverrideEquals and BaseFirst requiring its checkbox to be enabled.
        ''' </summary>
        Public Sub New( _
				ByVal ctCodeType As CodeType, _
                ByVal ClassName As String, _
				ByVal OverrideEquals As Boolean, _
				ByVal ValueType As Boolean, _
				ByVal RefType As Boolean, _
				ByVal BaseFirst As Boolean, _
				ByVal OverrideOps As Boolean, _
				ByVal OverrideHash As Boolean, _
				ByVal Cloone As Boolean, _
				ByVal Shallow As Boolean, _
				ByVal Deep As Boolean, _
				ByVal Provide As Boolean, _
				ByVal CSIndent As String _
			)
			
            mm_Codetype = ctCodeType
            m_sClassName = ClassName
            bOverrideEquals = OverrideEquals
            bValueType = ValueType
            bRefType = RefType
            bBaseFirst = BaseFirst
            bOverrideOps = OverrideOps
            bOverrideHash = OverrideHash
            bClone = Cloone
            bShallow = Shallow
            bDeep = Deep
            bProvide = Provide
            sCSIndent = CSIndent
			
        End Sub
		
        ''' <summary>
        ''' Drops the field list; the form calls this right after GetCode.
        ''' </summary>
        Public Sub Shutdown()
            mm_colVarNames = Nothing
        End Sub
		
        ''' <summary>
        ''' Builds the members in a fixed order (Equals, operators, GetHashCode, Clone), and each
        ''' section is an empty string when its option is off. The field list must be gathered first
        ''' because the equality and hashing sections read it.
        ''' </summary>
        Public Function GetCode( _
		 ByVal EncloseInRegion As Boolean, _
		 ByVal GenerateXmlComments As Boolean _
		) As String
			
            Dim sCode As String
			
            GetVarNamesCollection()
			
            sCode = GetEqualsCode(GenerateXmlComments) & GetOverloadOpsCode(GenerateXmlComments) & GetHashingCode(GenerateXmlComments) & GetCloneCode(GenerateXmlComments)
			
            ' The region wraps the whole concatenation and uses the member indent, so the
            ' directives line up with the type's other members.
            If EncloseInRegion Then
                sCode = Globals_Local.ApplyRegion(sCode, "Common object operations", ELanguageType.eltCSharp, sCSIndent)
            End If
			
            ' The interface is added to the type declaration itself, after the text is built, and
            ' only when TypeHasInterface reports it missing, so repeated runs don't list it twice.
            If (bClone) Then
                If Not (Globals_Local.TypeHasInterface(mm_Codetype, "ICloneable", True, True)) Then
                    Globals_Local.AddInterfaceCS(mm_Codetype, "ICloneable", True, True)
                End If
            End If
			
            ' The trailing newline separates the inserted block from the closing brace that
            ' follows it in the document.
            sCode = sCode & vbNewLine
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Returns an empty string when Equals overriding is off. A value type gets an object
        ''' overload that type-tests and casts, then a strongly typed overload holding the field
        ''' checks. A reference type gets one override that checks the base (optionally), null, the
        ''' exact runtime type and then the fields.
        ''' </summary>
        Private Function GetEqualsCode( _
		 ByVal GenerateXmlComments As Boolean _
		) As String
			
            Dim sVarDeclSimple As String = ""
            Dim sVarDeclStrong As String = ""
            Dim sCode As String
			
            ' Parameter names come from the naming standards, so obj and other are only the base
            ' names handed to the helper.
            sVarDeclSimple = m_oStdNames.GetStdVariableName("obj", "System.Object", , EFileType.EFile_CSharp)
            sVarDeclStrong = m_oStdNames.GetStdVariableName("other", m_sClassName, , EFileType.EFile_CSharp)
			
            sCode = ""
			
            If Me.bOverrideEquals Then
                Dim sEQ As String = ""
                sEQ &= vbNewLine & IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_EQUALS_XML, , False), Utils.GetStdComment(S_EQUALS_STD, False))
                ' The value-type form needs no null check on the strongly typed parameter, because
                ' the is test rejects null as well as other types before the cast.
                If Me.bValueType Then
                    sEQ &= "public override bool Equals(object " & sVarDeclSimple & ")" & vbNewLine & _
						"{" & vbNewLine & _
						  "if ( !(" & sVarDeclSimple & " is " & m_sClassName & ") ) return false;" & vbNewLine & _
						  vbNewLine & Utils.GetStdComment(S_EQUALS_STD_CODE, False) & "return this.Equals((" & m_sClassName & ") " & sVarDeclSimple & ");" & vbNewLine & _
						"}" & vbNewLine & vbNewLine & _
						IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_EQUALS_XML_STRONG, , False), Utils.GetStdComment(S_EQUALS_XML_STRONG, False)) & _
						"public bool Equals(" & m_sClassName & " " & sVarDeclStrong & ")" & vbNewLine & _
						"{" & vbNewLine & _
							vbNewLine & GetEqualsCodeForAllFields(sVarDeclStrong, sVarDeclSimple, True) & _
							"return true;" & vbNewLine & _
						"}" & vbNewLine
                ElseIf (Me.bRefType) Then
                    ' The order of checks in the generated override matters. The null test must
                    ' come before the GetType call on the parameter, and the exact GetType
                    ' comparison must come before the cast that GetEqualsCodeForAllFields emits,
                    ' so that cast can't fail.
                    sEQ &= "public override bool Equals(object " & sVarDeclSimple & ")" & vbNewLine & _
						"{" & vbNewLine & _
						IIf(Me.bBaseFirst, Utils.GetStdComment(S_EQUALS_BASE, False) & "if (!base.Equals(" & sVarDeclSimple & ")) return false;" & vbNewLine & vbNewLine, "") & _
						  Utils.GetStdComment(S_EQUALS_NULL_CSHARP.Replace("other", sVarDeclSimple), False) & "if (" & sVarDeclSimple & " == null) return false;" & vbNewLine & vbNewLine & _
						  Utils.GetStdComment(S_EQUALS_DIFFTYPES, False) & "if (this.GetType() != " & sVarDeclSimple & ".GetType()) return false;" & vbNewLine & vbNewLine & _
						GetEqualsCodeForAllFields(sVarDeclStrong, sVarDeclSimple, False) & _
						  "return true;" & vbNewLine & _
						"}" & vbNewLine
                End If
                sCode = sEQ
            End If
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Emits one test block per collected field, prefixed by a section comment. For reference
        ''' types it first declares the strongly typed variable by casting the object parameter,
        ''' since the override only receives object; for value types the typed parameter already
        ''' exists. With no fields it emits only a comment, so the caller's return true makes any
        ''' two same-typed instances equal.
        ''' </summary>
        Private Function GetEqualsCodeForAllFields( _
		 ByVal sVarOtherStrong As String, _
		 ByVal sVarOther As String, _
		 ByVal bValueType As Boolean _
		) As String
			
            Dim sCode As String = ""
			
            Dim i As Integer, iFields As Integer
            Dim sFieldCode As String = ""
            Dim sVarName As String = ""
			
            Try
                sCode = ""
                iFields = Me.mm_colVarNames.Count
                If iFields > 0 Then
                    For i = 1 To iFields
                        sVarName = mm_colVarNames.Item(i)
                        sFieldCode = GetEqualsCodeForAField(sVarName, sVarOtherStrong) & vbNewLine
                        sCode = sCode & sFieldCode
                    Next
                    If bValueType = True Then
                        sCode = Utils.GetStdComment(S_EQUALS_PARTICULAR, False) & vbNewLine & sCode
                    Else
                        ' Example: for class Point with strong variable other and object parameter
                        ' obj this gives "Point other = (Point) obj;" followed by a blank line and
                        ' the field tests.
                        sCode = Utils.GetStdComment(S_EQUALS_PARTICULAR, False) & vbNewLine & m_sClassName & " " & sVarOtherStrong & " = (" & m_sClassName & ") " & sVarOther & ";" & vbNewLine & vbNewLine & sCode
                    End If
                Else
                    ' No fields means nothing to compare, so only a comment precedes the caller's
                    ' return true.
                    sCode = Utils.GetStdComment(S_EQUALS_AREEQUALS, False) & vbNewLine
                End If
            Catch
                ' replthis in the template becomes the strong variable name, so the example lines
                ' refer to the real parameter.
                sCode = Utils.GetStdComment(S_EQUALS_TODO_CSHARP, False).Replace("replthis", sVarOtherStrong)
            End Try

            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Fills a template by text replacement. For field x and other variable other, it yields a
        ''' block that calls this.x.Equals(other.x) when this.x is non-null and boxes as a value
        ''' type. Otherwise it uses the static object.Equals(this.x, other.x), which also handles
        ''' null on either side. The cast to object makes the null test a reference comparison even
        ''' if the field type overloads !=.
        ''' </summary>
        Private Function GetEqualsCodeForAField( _
		 ByVal sVarName As String, _
		 ByVal sVarOtherStrong As String _
		) As String
			
            Return ("// Test {FieldName}" & vbNewLine & _
						"if (((object) this.{FieldName}) != null && this.{FieldName}.GetType().IsValueType)" & vbNewLine & _
						"{" & vbNewLine & _
						"if (!this.{FieldName}.Equals({OtherObject}.{FieldName})) return false;" & vbNewLine & _
						"}" & vbNewLine & _
						"else" & vbNewLine & _
						"{" & vbNewLine & _
						"if (!object.Equals(this.{FieldName}, {OtherObject}.{FieldName})) return false;" & vbNewLine & _
						"}" & vbNewLine) _
			.Replace("{FieldName}", sVarName).Replace("{OtherObject}", sVarOtherStrong)
			
        End Function
		
        ''' <summary>
        ''' Emits == and != only for reference types with the option on. The generated == returns
        ''' true when both arguments are null, false when only the first is, and otherwise delegates
        ''' to Equals. != is the negation of ==, so both operators stay consistent with Equals.
        ''' </summary>
        Private Function GetOverloadOpsCode( _
		 ByVal GenerateXmlComments As Boolean _
		) As String
			
            Dim sVar1 As String = ""
            Dim sVar2 As String = ""
            Dim sCode As String
			
            sCode = ""
            If (Me.bRefType And Me.bOverrideOps) Then
                sVar1 = m_oStdNames.GetStdArgumentName("obj1", m_sClassName, EFileType.EFile_CSharp)
                sVar2 = m_oStdNames.GetStdArgumentName("obj2", m_sClassName, EFileType.EFile_CSharp)
                ' The casts to object inside the generated operator are needed: comparing the
                ' arguments to null directly would call this same == operator again and recurse
                ' without end.
                sCode = vbNewLine & IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_OPS_EQUALITY_XML, , False), Utils.GetStdComment(S_OPS_EQUALITY_STD, False)) & _
					"public static bool operator == (" & m_sClassName & " " & sVar1 & ", " & m_sClassName & " " & sVar2 & ")" & vbNewLine & _
					"{" & vbNewLine & _
						Utils.GetStdComment(S_EQUALS_BOTH_NULL_CSHARP, False) & "if (((object) " & sVar1 & " == null) && ((object) " & sVar2 & " == null)) return true;" & vbNewLine & vbNewLine & _
						Utils.GetStdComment(S_EQUALS_NULL_CSHARP.Replace("other", sVar1), False) & "if ((object) " & sVar1 & " == null) return false;" & vbNewLine & vbNewLine & _
						Utils.GetStdComment(S_OPS_RETEQUALS, False) & "return " & sVar1 & ".Equals(" & sVar2 & ");" & vbNewLine & _
					"}" & vbNewLine & vbNewLine & _
					IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_OPS_INEQUALITY_XML, , False), Utils.GetStdComment(S_OPS_INEQUALITY_STD, False)) & _
					"public static bool operator != (" & m_sClassName & " " & sVar1 & ", " & m_sClassName & " " & sVar2 & ")" & vbNewLine & _
					"{" & vbNewLine & _
					   Utils.GetStdComment(S_OPS_RETINEQUALS, False) & "return !(" & sVar1 & " == " & sVar2 & ");" & vbNewLine & _
					"}" & vbNewLine
            End If
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Produces a GetHashCode override whenever the hash flag is set. The form passes the
        ''' Equals option for this flag, so Equals and GetHashCode are generated together.
        ''' </summary>
        Private Function GetHashingCode( _
		 ByVal GenerateXmlComments As Boolean _
		) As String
			
            Dim sCode As String = ""
			
            If (Me.bOverrideHash) Then
                sCode = vbNewLine & IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_HASHING_XML, , False), Utils.GetStdComment(S_HASHING_STD, False)) & _
					"public override int GetHashCode()" & vbNewLine & _
					"{" & vbNewLine & _
					   Utils.GetStdComment(S_HASHING_TODO, False) & vbNewLine & _
					  GetHashingCodeSuggested() & vbNewLine & _
					"}" & vbNewLine
            End If
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Suggests a body that XORs every collected field's hash code. For fields a, b and c it
        ''' yields "return a.GetHashCode() ^ b.GetHashCode() ^ c.GetHashCode();". This sits inside a
        ''' try whose catch returns the fallback, so a null field, which throws when GetHashCode is
        ''' called on it, falls back instead of failing.
        ''' </summary>
        Private Function GetHashingCodeSuggested() As String
			
            Dim sCode As String = ""
			
            Dim i As Integer, iFields As Integer
            Dim sVarName As String = ""
            Dim sCodeFinal As String = ""
            Dim sCodeAlternate As String = ""
			
            ' Fallback body: reference types defer to the base implementation, while value types
            ' return the constant 0, which still gives equal values equal hashes.
            If (Me.bRefType) Then
                sCodeAlternate = Utils.GetStdComment(S_EQUALS_DEFAULT, False) & "return base.GetHashCode();"
            Else
                sCodeAlternate = Utils.GetStdComment(S_EQUALS_DEFAULT, False) & "return 0;"
            End If
			
            Try
                sCodeFinal = ""
                iFields = Me.mm_colVarNames.Count
                If iFields > 0 Then
                    For i = 1 To iFields
                        sVarName = mm_colVarNames.Item(i)
                        ' The first term has no operator before it; every later term is joined
                        ' with ^.
                        If sCodeFinal.Length = 0 Then
                            sCodeFinal = sCodeFinal & sVarName & ".GetHashCode()"
                        Else
                            sCodeFinal = sCodeFinal & " ^ " & sVarName & ".GetHashCode()"
                        End If
                    Next
                    sCodeFinal = "try" & vbNewLine & _
						"{" & vbNewLine & _
						"return " & sCodeFinal & ";" & vbNewLine & _
						"}" & vbNewLine & _
						"catch" & vbNewLine & _
						"{" & vbNewLine & _
						sCodeAlternate & vbNewLine & _
						"}"
                End If
            Catch
                ' Any failure while reading the list clears the suggestion so that only the
                ' fallback body is emitted, the same outcome as when no fields were found.
                sCodeFinal = ""
            End Try

            If (sCodeFinal.Length = 0) Then
                sCodeFinal = sCodeAlternate
            End If
            sCode = sCodeFinal & vbNewLine
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Emits an explicit ICloneable.Clone implementation. The shallow form returns
        ''' MemberwiseClone; the deep form takes its body from GetDeepCloneCode, which returns an
        ''' empty string when deep-cloning code wasn't requested.
        ''' </summary>
        Private Function GetCloneCode( _
		 ByVal GenerateXmlComments As Boolean _
		) As String
			
            Dim sCode As String = ""
			
            If (Me.bClone) Then
                ' The XML form puts the shallow or deep note in the remarks part; the plain form
                ' folds it into a single comment line.
                sCode = vbNewLine & IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_CLONE_XML_SUMMARY, IIf(Me.bShallow, S_CLONE_XML_REMARKS_SHALLOW, S_CLONE_XML_REMARKS_DEEP), False), Utils.GetStdComment(IIf(Me.bShallow, S_CLONE_STD_SHALLOW, S_CLONE_STD_DEEP), False)) & _
					"object ICloneable.Clone()" & vbNewLine & _
					"{" & vbNewLine
                If Me.bShallow Then
                    sCode &= Utils.GetStdComment(S_CLONE_CODE, False) & _
							"return MemberwiseClone();" & vbNewLine
                Else
                    sCode &= GetDeepCloneCode(Me.bProvide, GenerateXmlComments) & vbNewLine
                End If
                sCode = sCode & "}" & vbNewLine
            End If
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Builds a serialize-then-deserialize body. BinaryFormatter writes the object into a
        ''' memory stream, the stream is rewound and read back into a new object graph, and the
        ''' stream is closed before the copy is returned. Requesting this code also marks the target
        ''' type Serializable, which the formatter requires.
        ''' </summary>
        Private Function GetDeepCloneCode( _
		 ByVal ProvideCode As Boolean, _
		 ByVal GenerateXmlComments As Boolean _
		) As String
			
            Dim sCode As String
			
            Dim sMemoryStreamVar As String = ""
            Dim sFormatterVar As String = ""
            Dim sItemCloneVar As String = ""
			
            ' Local variable names are resolved through the naming standards from the base names
            ' buffer, serializer and itemClone.
            sMemoryStreamVar = m_oStdNames.GetStdVariableName("buffer", "System.IO.MemoryStream", , EFileType.EFile_CSharp)
            sFormatterVar = m_oStdNames.GetStdVariableName("serializer", "System.Runtime.Serialization.Formatters.Binary.BinaryFormatter", , EFileType.EFile_CSharp)
            sItemCloneVar = m_oStdNames.GetStdVariableName("itemClone", "System.Object", , EFileType.EFile_CSharp)
			
            If (ProvideCode) Then
                ' Edits the target type in the document as a side effect of building text. This
                ' runs while GenerateCode's undo context is open, so it is undone together with
                ' the insertion.
                Dim bIsSerial As Boolean = (Globals_Local.TypeHasAttribute(mm_Codetype, "Serializable"))
                If Not bIsSerial Then
                    mm_Codetype.AddAttribute("Serializable", "")
                End If
                ' The StreamingContextStates.Clone context lets serialization callbacks tell that
                ' the stream is only used for copying. The Seek back to the start is required
                ' because Serialize leaves the position at the end, and Deserialize reads from the
                ' current position.
                sCode = _
					"System.IO.MemoryStream " & sMemoryStreamVar & " = new System.IO.MemoryStream();" & vbNewLine & _
					"System.Runtime.Serialization.Formatters.Binary.BinaryFormatter " & sFormatterVar & " = " & vbNewLine & _
					"    new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter(" & vbNewLine & _
					"        null, " & vbNewLine & _
					"        new System.Runtime.Serialization.StreamingContext(" & vbNewLine & _
					"            System.Runtime.Serialization.StreamingContextStates.Clone));" & vbNewLine & _
					"object " & sItemCloneVar & ";" & vbNewLine & _
					vbNewLine & Utils.GetStdComment(S_DEEPCLONE_SERIALIZE, False) & sFormatterVar & ".Serialize(" & sMemoryStreamVar & ", this);" & vbNewLine & _
					vbNewLine & Utils.GetStdComment(S_DEEPCLONE_MOVEPOINTER, False) & sMemoryStreamVar & ".Seek(0, System.IO.SeekOrigin.Begin);" & vbNewLine & _
					vbNewLine & Utils.GetStdComment(S_DEEPCLONE_DESERIALIZE, False) & sItemCloneVar & " = " & sFormatterVar & ".Deserialize(" & sMemoryStreamVar & ");" & vbNewLine & _
					vbNewLine & Utils.GetStdComment(S_DEEPCLONE_RELEASE, False) & sMemoryStreamVar & ".Close();" & vbNewLine & _
					vbNewLine & Utils.GetStdComment(S_DEEPCLONE_RETURN, False) & "return " & sItemCloneVar & ";"
            Else
                sCode = ""
            End If
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Rebuilds the field list from the code model. Members that are not variables, and
        ''' constant variables, are skipped; the remaining variable names are added in member order.
        ''' An empty type leaves an empty list, which makes the equality and hashing builders use
        ''' their no-field forms.
        ''' </summary>
        Private Sub GetVarNamesCollection()
			
            Dim i As Integer, members As Integer
            Dim oElem As CodeElement
            Dim oCodeVar As CodeVariable
            Dim oCodeType As CodeType
            Dim bIsIface As Boolean
			
            ' A fresh collection on each call, so calling GetCode again doesn't duplicate names.
            mm_colVarNames = New Microsoft.VisualBasic.Collection
			
            members = mm_Codetype.Members.Count
            If members = 0 Then Exit Sub
            For i = 1 To members
                oElem = mm_Codetype.Members.Item(i)
                If oElem.Kind <> vsCMElement.vsCMElementVariable Then
                Else
                    oCodeVar = oElem
                    If (oCodeVar.IsConstant = True) Then
                    Else
                        bIsIface = False
                        ' Reading the field's code type can throw; the catch leaves the flag
                        ' False, so such fields are still added to the list.
                        Try
                            oCodeType = oCodeVar.Type.CodeType
                            If (oCodeType.Name.Length > 2) Then
                                If oCodeType.Name.StartsWith("I") = True Then
                                    If oCodeType.Name.Substring(1, 1) <> oCodeType.Name.Substring(1, 1).ToUpper Then
                                    End If
                                End If
                            End If
                        Catch
                            bIsIface = False
                        End Try
                        If bIsIface = True Then
                        Else
                            mm_colVarNames.Add(oCodeVar.Name)
                        End If
                    End If
                End If
            Next
			
        End Sub
		
    End Class
	
    ''' <summary>
    ''' VB counterpart of CGenerateCSCode with the same section order and flags. It differs in
    ''' syntax, takes the class name from the code type, and leaves adding Implements ICloneable to
    ''' the form.
    ''' </summary>
    Private Class CGenerateVBCode
        Private mm_CodeType As CodeType
        Private m_sClassName As String = ""
        Private bOverrideEquals As Boolean
        Private bValueType As Boolean
        Private bRefType As Boolean
        Private bBaseFirst As Boolean
        Private bOverrideOps As Boolean
        Private bOverrideHash As Boolean
        Private bClone As Boolean
        Private bShallow As Boolean
        Private bDeep As Boolean
        Private bProvide As Boolean
        Private mm_colVarNames As Microsoft.VisualBasic.Collection
		
        Public Sub New( _
				ByVal oCodeType As CodeType, _
				ByVal OverrideEquals As Boolean, _
				ByVal ValueType As Boolean, _
				ByVal RefType As Boolean, _
				ByVal BaseFirst As Boolean, _
				ByVal OverrideOps As Boolean, _
				ByVal OverrideHash As Boolean, _
				ByVal Cloone As Boolean, _
				ByVal Shallow As Boolean, _
				ByVal Deep As Boolean, _
				ByVal Provide As Boolean _
			)
			
            mm_CodeType = oCodeType
            ' The class name is read from the code type here, whereas the C# builder receives it
            ' from the caller.
            m_sClassName = mm_CodeType.Name
            bOverrideEquals = OverrideEquals
            bValueType = ValueType
            bRefType = RefType
            bBaseFirst = BaseFirst
            bOverrideOps = OverrideOps
            bOverrideHash = OverrideHash
            bClone = Cloone
            bShallow = Shallow
            bDeep = Deep
            bProvide = Provide
			
        End Sub
		
        Public Sub Shutdown()
            mm_colVarNames = Nothing
        End Sub
		
        ''' <summary>
        ''' Same order as the C# builder: the field list first, then Equals, operators, GetHashCode
        ''' and Clone, optionally wrapped in #Region without an indent.
        ''' </summary>
        Public Function GetCode( _
		 ByVal EncloseInRegion As Boolean, _
		 ByVal GenerateXmlComments As Boolean _
		) As String
			
            Dim sCode As String
			
            GetVarNamesCollection()
			
            sCode = GetEqualsCode(GenerateXmlComments) & GetOverloadOpsCode(GenerateXmlComments) & GetHashingCode(GenerateXmlComments) & GetCloneCode(GenerateXmlComments)
			
            If EncloseInRegion Then
                sCode = Globals_Local.ApplyRegion(sCode, "Common object operations", ELanguageType.eltVBasic, "")
            End If
			
            sCode = sCode & vbNewLine
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Mirrors the C# builder in VB syntax. A value type gets a TypeOf test and a DirectCast
        ''' into a typed overload; a reference type gets base, Nothing, exact-type and field checks
        ''' in that order.
        ''' </summary>
        Private Function GetEqualsCode( _
			  ByVal GenerateXmlComments As Boolean _
			) As String
			
            Dim sVarDeclSimple As String = ""
            Dim sVarDeclStrong As String = ""
            Dim sCode As String
			
            ' Names are resolved from the base names obj and Other with the VB file type, so the
            ' standards may shape them differently than for C#.
            sVarDeclSimple = m_oStdNames.GetStdVariableName("obj", "System.Object", , EFileType.EFile_Basic)
            sVarDeclStrong = m_oStdNames.GetStdVariableName("Other", m_sClassName, , EFileType.EFile_Basic)
			
			
            sCode = ""
			
            If Me.bOverrideEquals Then
                Dim sEQ As String = ""
                sEQ &= vbNewLine & IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_EQUALS_XML, , True), Utils.GetStdComment(S_EQUALS_STD, True))
                If Me.bValueType Then
                    sEQ &= "Public Overloads Overrides Function Equals (ByVal " & sVarDeclSimple & " as Object) as Boolean" & vbNewLine & _
						  vbNewLine & "If Not (TypeOf " & sVarDeclSimple & " Is " & m_sClassName & ") Then Return False" & vbNewLine & _
						  vbNewLine & Utils.GetStdComment(S_EQUALS_STD_CODE, True) & "Return Me.Equals(DirectCast(" & sVarDeclSimple & ", " & m_sClassName & "))" & vbNewLine & _
						  vbNewLine & "End Function" & vbNewLine & _
						  vbNewLine & IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_EQUALS_XML_STRONG, , True), Utils.GetStdComment(S_EQUALS_XML_STRONG, True)) & _
						"Public Overloads Function Equals(ByVal " & sVarDeclStrong & " as " & m_sClassName & ") as Boolean" & vbNewLine & _
						  vbNewLine & GetEqualsCodeForAllFields(sVarDeclStrong, sVarDeclSimple, True) & _
						  "Return True" & vbNewLine & _
						  vbNewLine & "End Function" & vbNewLine
                ElseIf (Me.bRefType) Then
                    ' The Nothing test precedes the GetType call on the parameter, and the Is
                    ' comparison of the two Type objects demands the exact runtime type, so the
                    ' DirectCast emitted next can't fail.
                    sEQ &= "Public Overloads Overrides Function Equals (ByVal " & sVarDeclSimple & " as Object) as Boolean" & vbNewLine & vbNewLine & _
						IIf(Me.bBaseFirst, Utils.GetStdComment(S_EQUALS_BASE, True) & "If Not MyBase.Equals(" & sVarDeclSimple & ") Then Return False" & vbNewLine & vbNewLine, "") & _
						  Utils.GetStdComment(S_EQUALS_NULL_VB.Replace("other", sVarDeclSimple), True) & "If " & sVarDeclSimple & " Is Nothing Then Return False" & vbNewLine & vbNewLine & _
						  Utils.GetStdComment(S_EQUALS_DIFFTYPES, True) & "If Not (" & sVarDeclSimple & ".GetType() is Me.GetType()) Then Return False" & vbNewLine & vbNewLine & _
						GetEqualsCodeForAllFields(sVarDeclStrong, sVarDeclSimple, False) & _
						  "Return True" & vbNewLine & vbNewLine & _
						"End Function" & vbNewLine
                End If
                sCode = sEQ
            End If
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Same structure as the C# version; for reference types the typed variable is declared
        ''' with DirectCast from the Object parameter.
        ''' </summary>
        Private Function GetEqualsCodeForAllFields( _
		 ByVal sVarOtherStrong As String, _
		 ByVal sVarOther As String, _
		 ByVal bIsValueType As Boolean _
		) As String
			
            Dim sCode As String = ""
			
            Dim i As Integer, iFields As Integer
            Dim sFieldCode As String = ""
            Dim sVarName As String = ""
			
            Try
                sCode = ""
                iFields = Me.mm_colVarNames.Count
                If iFields > 0 Then
                    For i = 1 To iFields
                        sVarName = mm_colVarNames.Item(i)
                        sFieldCode = GetEqualsCodeForAField(sVarName, sVarOtherStrong) & vbNewLine
                        sCode = sCode & sFieldCode
                    Next
                    If bIsValueType Then
                        sCode = Utils.GetStdComment(S_EQUALS_PARTICULAR, True) & vbNewLine & sCode
                    Else
                        ' Example: for class Point with variable Other and parameter obj this
                        ' gives "Dim Other As Point = DirectCast(obj, Point)" before the field
                        ' tests.
                        sCode = Utils.GetStdComment(S_EQUALS_PARTICULAR, True) & vbNewLine & "Dim " & sVarOtherStrong & " As " & m_sClassName & " = DirectCast(" & sVarOther & ", " & m_sClassName & ")" & vbNewLine & vbNewLine & sCode
                    End If
                Else
                    sCode = Utils.GetStdComment(S_EQUALS_AREEQUALS, True) & vbNewLine
                End If
            Catch
                sCode = Utils.GetStdComment(S_EQUALS_TODO_VB, True).Replace("replthis", sVarOtherStrong)
            End Try

            Return sCode
			
        End Function
		
        ''' <summary>
        ''' VB template. CObj lets the Nothing test work for any field type, and AndAlso keeps
        ''' GetType from being called on a Nothing field. The Else branch uses the shared
        ''' Object.Equals, which tolerates Nothing on either side.
        ''' </summary>
        Private Function GetEqualsCodeForAField( _
		 ByVal sVarName As String, _
		 ByVal sVarOtherStrong As String _
		) As String
			
            Return ("' Test {FieldName}" & vbNewLine & _
						"If Not (CObj(Me.{FieldName}) Is Nothing) AndAlso Me.{FieldName}.GetType().IsValueType Then" & vbNewLine & _
						"If Not (Me.{FieldName}.Equals({OtherObject}.{FieldName})) Then Return False" & vbNewLine & _
						"Else" & vbNewLine & _
						"If Not (Object.Equals(Me.{FieldName}, {OtherObject}.{FieldName})) Then Return False" & vbNewLine & _
						"End If" & vbNewLine) _
			.Replace("{FieldName}", sVarName).Replace("{OtherObject}", sVarOtherStrong)
			
        End Function
		
        Private Function GetHashingCode( _
		 ByVal GenerateXmlComments As Boolean _
		) As String
			
            Dim sCode As String = ""
			
            If (Me.bOverrideHash) Then
                sCode = vbNewLine & IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_HASHING_XML, , True), Utils.GetStdComment(S_HASHING_STD, True)) & _
					"Public Overrides Function GetHashCode() as Integer" & vbNewLine & vbNewLine & _
					  Utils.GetStdComment(S_HASHING_TODO, True) & vbNewLine & _
					  GetHashingCodeSuggested() & vbNewLine & vbNewLine & _
					"End Function" & vbNewLine
            End If
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' VB version of the hash suggestion. Field hash codes are joined with Xor inside a Try
        ''' whose Catch returns MyBase.GetHashCode() for reference types or 0 for value types. With
        ''' no fields, or on failure, only that fallback is emitted.
        ''' </summary>
        Private Function GetHashingCodeSuggested() As String
			
            Dim sCode As String = ""
			
            Dim i As Integer, iFields As Integer
            Dim sVarName As String = ""
            Dim sCodeFinal As String = ""
            Dim sCodeAlternate As String = ""
			
            If (Me.bRefType) Then
                sCodeAlternate = Utils.GetStdComment(S_EQUALS_DEFAULT, True) & "Return MyBase.GetHashCode()"
            Else
                sCodeAlternate = Utils.GetStdComment(S_EQUALS_DEFAULT, True) & "Return 0"
            End If
			
            Try
                sCodeFinal = ""
                iFields = Me.mm_colVarNames.Count
                If iFields > 0 Then
                    For i = 1 To iFields
                        sVarName = mm_colVarNames.Item(i)
                        If sCodeFinal.Length = 0 Then
                            sCodeFinal = sCodeFinal & sVarName & ".GetHashCode()"
                        Else
                            ' Example: fields A and B give "A.GetHashCode() Xor B.GetHashCode()".
                            sCodeFinal = sCodeFinal & " Xor " & sVarName & ".GetHashCode()"
                        End If
                    Next
                    sCodeFinal = "Try" & vbNewLine & _
						"Return " & sCodeFinal & vbNewLine & _
						"Catch" & vbNewLine & _
						sCodeAlternate & vbNewLine & _
						"End Try"
                End If
            Catch
                sCodeFinal = ""
            End Try

            If (sCodeFinal.Length = 0) Then
                sCodeFinal = sCodeAlternate
            End If
            sCode = sCodeFinal & vbNewLine
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Emits a public Clone that Implements ICloneable.Clone. The form adds the Implements
        ''' System.ICloneable line to the type, because this builder does not edit the declaration.
        ''' </summary>
        Private Function GetCloneCode( _
		 ByVal GenerateXmlComments As Boolean _
		) As String
			
            Dim sCode As String = ""
			
            If (Me.bClone) Then
                sCode = sCode & vbNewLine & IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_CLONE_XML_SUMMARY, IIf(Me.bShallow, S_CLONE_XML_REMARKS_SHALLOW, S_CLONE_XML_REMARKS_DEEP), True), Utils.GetStdComment(IIf(Me.bShallow, S_CLONE_STD_SHALLOW, S_CLONE_STD_DEEP), True)) & _
					"Public Function Clone() as Object Implements ICloneable.Clone" & vbNewLine & vbNewLine
                If Me.bShallow Then
                    sCode &= Utils.GetStdComment(S_CLONE_CODE, True) & _
							"Return MemberwiseClone()" & vbNewLine
                Else
                    sCode &= GetDeepCloneCode(Me.bProvide, GenerateXmlComments) & vbNewLine
                End If
                sCode = sCode & vbNewLine & "End Function" & vbNewLine
            End If
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Same serialize, rewind and deserialize sequence as the C# builder in VB syntax, with the
        ''' same side effect of adding the Serializable attribute when it is missing.
        ''' </summary>
        Private Function GetDeepCloneCode( _
		 ByVal ProvideCode As Boolean, _
		 ByVal GenerateXmlComments As Boolean _
		) As String
			
            Dim sCode As String
			
            Dim sMemoryStreamVar As String = ""
            Dim sFormatterVar As String = ""
            Dim sItemCloneVar As String = ""
			
            sMemoryStreamVar = m_oStdNames.GetStdVariableName("Buffer", "System.IO.MemoryStream",  , EFileType.EFile_Basic)
            sFormatterVar = m_oStdNames.GetStdVariableName("Serializer", "System.Runtime.Serialization.Formatters.Binary.BinaryFormatter",  , EFileType.EFile_Basic)
            sItemCloneVar = m_oStdNames.GetStdVariableName("ItemClone", "System.Object",  , EFileType.EFile_Basic)
			
            If (ProvideCode) Then
                Dim bIsSerial As Boolean = Globals_Local.TypeHasAttribute(mm_CodeType, "Serializable")
                If Not bIsSerial Then
                    mm_CodeType.AddAttribute("Serializable", "")
                End If
                sCode = _
					"Dim " & sMemoryStreamVar & " As New System.IO.MemoryStream()" & vbNewLine & _
					"Dim " & sFormatterVar & " As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter( _" & vbNewLine & _
					"    Nothing, _" & vbNewLine & _
					"    New System.Runtime.Serialization.StreamingContext( _" & vbNewLine & _
					"        System.Runtime.Serialization.StreamingContextStates.Clone))" & vbNewLine & _
					"Dim " & sItemCloneVar & " As Object" & vbNewLine & _
					vbNewLine & Utils.GetStdComment(S_DEEPCLONE_SERIALIZE, True) & sFormatterVar & ".Serialize(" & sMemoryStreamVar & ", Me)" & vbNewLine & _
					vbNewLine & Utils.GetStdComment(S_DEEPCLONE_MOVEPOINTER, True) & sMemoryStreamVar & ".Seek(0, System.IO.SeekOrigin.Begin)" & vbNewLine & _
					vbNewLine & Utils.GetStdComment(S_DEEPCLONE_DESERIALIZE, True) & sItemCloneVar & " = " & sFormatterVar & ".Deserialize(" & sMemoryStreamVar & ")" & vbNewLine & _
					vbNewLine & Utils.GetStdComment(S_DEEPCLONE_RELEASE, True) & sMemoryStreamVar & ".Close()" & vbNewLine & _
					vbNewLine & Utils.GetStdComment(S_DEEPCLONE_RETURN, True) & "Return " & sItemCloneVar
            Else
                sCode = ""
            End If
			
            Return sCode
			
        End Function
		
        ''' <summary>
        ''' Same filtering as the C# version: variables only, constants skipped, names kept in
        ''' member order in a freshly created collection.
        ''' </summary>
        Private Sub GetVarNamesCollection()
			
            Dim i As Integer, members As Integer
            Dim oElem As CodeElement
            Dim oCodeVar As CodeVariable
            Dim oCodeType As CodeType
            Dim bIsIface As Boolean
			
            mm_colVarNames = New Microsoft.VisualBasic.Collection
			
            members = mm_CodeType.Members.Count
            If members = 0 Then Return
            For i = 1 To members
                oElem = mm_CodeType.Members.Item(i)
                If oElem.Kind <> vsCMElement.vsCMElementVariable Then
                Else
                    oCodeVar = oElem
                    If (oCodeVar.IsConstant = True) Then
                    Else
                        bIsIface = False
                        Try
                            oCodeType = oCodeVar.Type.CodeType
                            If (oCodeType.Name.Length > 2) Then
                                If oCodeType.Name.StartsWith("I") = True Then
                                    If oCodeType.Name.Substring(1, 1) <> oCodeType.Name.Substring(1, 1).ToUpper Then
                                    End If
                                End If
                            End If
                        Catch
                            bIsIface = False
                        End Try
                        If bIsIface = True Then
                        Else
                            mm_colVarNames.Add(oCodeVar.Name)
                        End If
                    End If
                End If
            Next
			
        End Sub
		
        ''' <summary>
        ''' VB operators: the S_ texts are adapted by replacing == with = and != with &lt;&gt;. Is
        ''' Nothing is already a reference comparison, so no cast is needed to avoid calling the
        ''' operator being defined, and &lt;&gt; is the negation of =.
        ''' </summary>
        Private Function GetOverloadOpsCode( _
		 ByVal GenerateXmlComments As Boolean _
		) As String
			
            Dim sVar1 As String = ""
            Dim sVar2 As String = ""
            Dim sCode As String
			
            sCode = ""
            If (Me.bRefType And Me.bOverrideOps) Then
                sVar1 = m_oStdNames.GetStdArgumentName("obj1", m_sClassName, EFileType.EFile_Basic)
                sVar2 = m_oStdNames.GetStdArgumentName("obj2", m_sClassName, EFileType.EFile_Basic)
                sCode = vbNewLine & IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_OPS_EQUALITY_XML.Replace("==", "="), , True), Utils.GetStdComment(S_OPS_EQUALITY_STD.Replace("==", "="), True)) & _
					"Public Shared Operator = (" & sVar1 & " As " & m_sClassName & ", " & sVar2 & " As " & m_sClassName & ") As Boolean" & vbNewLine & _
					Utils.GetStdComment(S_EQUALS_BOTH_NULL_CSHARP, True) & "If ((" & sVar1 & " Is Nothing) And (" & sVar2 & " Is Nothing)) Then Return True" & vbNewLine & vbNewLine & _
					Utils.GetStdComment(S_EQUALS_NULL_CSHARP.Replace("other", sVar1), True) & "If (" & sVar1 & " Is Nothing) Then Return False" & vbNewLine & vbNewLine & _
					Utils.GetStdComment(S_OPS_RETEQUALS, True) & "Return " & sVar1 & ".Equals(" & sVar2 & ")" & vbNewLine & _
					"End Operator" & vbNewLine & vbNewLine & _
					IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_OPS_INEQUALITY_XML.Replace("!=", "<>"), , True), Utils.GetStdComment(S_OPS_INEQUALITY_STD.Replace("!=", "<>"), True)) & _
					"Public Shared Operator <> (" & sVar1 & " As " & m_sClassName & ", " & sVar2 & " As " & m_sClassName & ") As Boolean" & vbNewLine & _
					Utils.GetStdComment(S_OPS_RETINEQUALS.Replace("==", "="), True) & "Return NOT (" & sVar1 & " = " & sVar2 & ")" & vbNewLine & _
					"End Operator" & vbNewLine
            End If
			
            Return sCode
			
        End Function
		
    End Class
	
    ''' <summary>
    ''' Must be called before GenerateCode. Stores the host objects, builds the shared naming
    ''' helper, loads the saved options (each defaulting to 1 when absent) and locates the code
    ''' element at the insertion point. Returns False, leaving m_CodeType unset, when there is no
    ''' valid insertion point or the element is an enum or a module.
    ''' </summary>
    Public Function Init( _
	 ByVal DteObject As DTE2, _
	 ByVal AddinObject As AddIn, _
	 ByVal AppSettingsObject_HKCU As CAppSettings, _
	 ByVal AppSettingsObject_HKLM As CAppSettings, _
	 ByVal oDBServer As DbServer, _
	 ByVal oWorkspace As Workspace, _
	 ByVal iTimes As Integer _
	) As Boolean
		
        Dim oCodeType As CodeType = Nothing
        Dim oCodeNameSpace As CodeNamespace = Nothing
		
        m_iTimes = iTimes
        m_dteMain = DteObject
        m_addinMain = AddinObject
        'Set our AppSettings objects
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer
        m_Workspace = oWorkspace
		
        ' The helper is Shared, so this assignment is what the nested generators and the GetStd*
        ' helpers will use.
        m_oStdNames = New CNameBuilder
        m_oStdNames.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer.gDbCode, m_oDBServer.gDbTeam, oWorkspace)
		
        m_oSupp.InitHtmlHelp()
		
        ' Each stored 1 or 0 becomes a checked state; the type-kind check below may override the
        ' value/reference choice.
        With m_oAppSettings_HKCU
            ckbOverrideEquals.Checked = .GetSetting(S_REG_KEY, "Override Equals method", 1)
            rdbValueType.Checked = .GetSetting(S_REG_KEY, "Value type", 1)
            rdbRefType.Checked = .GetSetting(S_REG_KEY, "Reference type", 1)
            ckbBaseFirst.Checked = .GetSetting(S_REG_KEY, "Base Equals method first", 1)
            ckbOverloadOps.Checked = .GetSetting(S_REG_KEY, "Overload operators", 1)
            ckbClone.Checked = .GetSetting(S_REG_KEY, "Clone method", 1)
            rdbShallow.Checked = .GetSetting(S_REG_KEY, "Shallow copy", 1)
            rdbDeep.Checked = .GetSetting(S_REG_KEY, "Deep copy", 1)
            chkAddDeep.Checked = .GetSetting(S_REG_KEY, "Provide deep cloning code", 1)
            chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateXMLComments", 1)
            chkEncloseTheInsertedTextInARegion.Checked = .GetSetting(S_REG_KEY, "EncloseInRegion", 1)
            chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateXmlComments", 1)
        End With
		
        'Get a reference to the active code type
        If Globals_Local.CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, oCodeNameSpace, True, True, False) = False Then
            Return False
        End If
        ' Classes force the reference-type option and structures the value-type option regardless
        ' of the saved setting; other kinds fall through and keep the saved choice.
        Select Case oCodeType.Kind
            Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementModule
                MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                Return False
            Case vsCMElement.vsCMElementClass
                rdbValueType.Checked = False
                rdbRefType.Checked = True
            Case vsCMElement.vsCMElementStruct
                rdbValueType.Checked = True
                rdbRefType.Checked = False
        End Select
		
        m_CodeType = oCodeType
        Return True
		
    End Function
	
    ''' <summary>
    ''' Shows the dialog for the type found in Init and, on Insert, generates and inserts the code.
    ''' It sets control states and captions, works out whether the base is Object, and shows the
    ''' dialog modally. It then saves the options, builds the text, inserts it at the body end,
    ''' formats it and scrolls to it, all within one undo context.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)
		
        Dim iLine As Integer
				
        m_eLanguageType = eeLanguageType
        Me.UpdateInsert()
        ' The deep-code option only matters when deep cloning is chosen.
        Me.chkAddDeep.Enabled = Me.rdbDeep.Checked
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case ELanguageType.eltCSharp
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
        End Select
		
        'Get our base class/struct
        Dim oBase As CodeElement = Nothing
        ' Only the first listed base is examined. No bases, or a Nothing first base, counts as
        ' Object; an exception while reading them counts as not Object, which leaves the
        ' base-Equals-first option available.
        Try
            If (m_CodeType.Bases.Count > 0) Then
                oBase = m_CodeType.Bases.Item(1)
                m_bBaseTypeIsObject = (oBase Is Nothing) OrElse (oBase.Name = "Object")
            Else
                m_bBaseTypeIsObject = True
            End If
        Catch
            m_bBaseTypeIsObject = False
        Finally
            oBase = Nothing
        End Try
		
        ' Enable states depend on m_bBaseTypeIsObject, so they are computed only after the base
        ' check above.
        Me.UpdateControls()
        ckbOverrideEquals.Focus()
        ' ShowDialog blocks until Insert or Cancel closes the form and sets m_bOK.
        Me.ShowDialog()
		
        If (m_bOK = True) Then
            Me.SaveControlsStatus()
            'Generate the code for this type
            m_dteMain.UndoContext.Open("Implement common object operations for: " & m_CodeType.Name, False)
            ' The undo context opened just above groups the insertion and any attribute or
            ' interface edits into one undo step; the Finally closes it even when an exception is
            ' rethrown.
            Try
                Dim sCode As String = ""
                Select Case (m_eLanguageType)
                    Case ELanguageType.eltVBasic
                        ' GetHashCode is driven by the Equals option so the two are generated
                        ' together. Base-first counts only when its checkbox is enabled, and
                        ' operators only when Equals is on.
                        Dim cgen As New CGenerateVBCode( _
						 m_CodeType, _
						 ckbOverrideEquals.Checked, _
						 rdbValueType.Checked, _
						 rdbRefType.Checked, _
						 (ckbBaseFirst.Enabled And ckbBaseFirst.Checked), _
						 (ckbOverrideEquals.Checked And ckbOverloadOps.Checked), _
						 ckbOverrideEquals.Checked, _
						 ckbClone.Checked, _
						 rdbShallow.Checked, _
						 rdbDeep.Checked, _
						 chkAddDeep.Checked _
						)
                        sCode = cgen.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked)
                        cgen.Shutdown()
                    Case ELanguageType.eltCSharp
                        ' The C# generator also receives the class name and the member indent,
                        ' which it uses when wrapping the code in a region.
                        Dim cgen As New CGenerateCSCode( _
						 m_CodeType, _
						 m_CodeType.Name, _
						 ckbOverrideEquals.Checked, _
						 rdbValueType.Checked, _
						 rdbRefType.Checked, _
						 (ckbBaseFirst.Enabled And ckbBaseFirst.Checked), _
						 (ckbOverrideEquals.Checked And ckbOverloadOps.Checked), _
						 ckbOverrideEquals.Checked, _
						 ckbClone.Checked, _
						 rdbShallow.Checked, _
						 rdbDeep.Checked, _
						 chkAddDeep.Checked, _
						Globals_Local.GetCSIndent(m_CodeType, Nothing) _
						)
                        sCode = cgen.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked)
                        cgen.Shutdown()
                    Case ELanguageType.eltCPP
                        ' Not implemented
                        sCode = ""
                End Select
				
                ' Insertion goes at the start of the line holding the body's end point, just
                ' before the closing brace or End line. iLine keeps that line so formatting and
                ' scrolling can start at the new text after Insert has moved epEnd past it.
                Dim epStart As EditPoint = Nothing
                Dim epEnd As EditPoint = Nothing
                Select Case Me.m_eLanguageType
                    Case ELanguageType.eltCSharp
                        epStart = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
                        iLine = epStart.Line
                        epEnd = epStart.CreateEditPoint()
                        epEnd.StartOfLine()
                        epEnd.Insert(sCode)
                    Case ELanguageType.eltVBasic
                        ' For VB the Implements line is inserted at the start of the body before
                        ' the end point is read, so iLine already reflects the line shift this
                        ' extra line causes.
                        If (ckbClone.Checked And (rdbShallow.Checked Or rdbDeep.Checked)) Then
                            If Not (Globals_Local.TypeHasInterface(m_CodeType, "ICloneable", True, True)) Then
                                epStart = m_CodeType.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
                                epStart.StartOfLine()
                                epStart.Insert("Implements System.ICloneable" & System.Environment.NewLine)
                            End If
                        End If
                        epStart = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
                        iLine = epStart.Line
                        epEnd = epStart.CreateEditPoint()
                        epEnd.StartOfLine()
                        epEnd.Insert(sCode)
                    Case ELanguageType.eltCPP
                        ' Not implemented
                End Select
				
                ' SmartFormat reindents from the first inserted line up to epEnd, which Insert
                ' left after the inserted text.
                If Not ((epStart Is Nothing Or epEnd Is Nothing)) Then
                    epStart.MoveToLineAndOffset(iLine, 1)
                    epStart.SmartFormat(epEnd)
                End If
				
                ' Moves the caret to the first inserted line and scrolls it into view.
                Dim tsDest As TextSelection = m_TextDoc.Selection
                tsDest.MoveToLineAndOffset(iLine, 1, False)
                tsDest.ActivePoint.TryToShow()
				
            Catch
                Throw 
            Finally
                m_dteMain.UndoContext.Close()
            End Try
        End If
		
    End Sub
	
    ''' <summary>
    ''' Setting m_bOK before closing is what lets GenerateCode proceed after ShowDialog returns.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsert.Click
        Me.m_bOK = True
        Me.Close()
    End Sub
	
    ''' <summary>
    ''' Leaves m_bOK False so GenerateCode skips saving and insertion.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        m_bOK = False
        Me.Close()
    End Sub
	
    ''' <summary>
    ''' Derives enable states from the Equals option, on which the type choice and both
    ''' Equals-related options depend. Base-Equals-first also needs a reference type whose base is
    ''' not Object, matching the generated comment's warning that Object.Equals would only report
    ''' identical instances as equal.
    ''' </summary>
    Private Sub UpdateControls()
        Dim bEnabled As Boolean = Me.ckbOverrideEquals.Checked
        Me.rdbRefType.Enabled = bEnabled
        Me.rdbValueType.Enabled = bEnabled
        Me.ckbBaseFirst.Enabled = bEnabled And Me.rdbRefType.Checked And Not (Me.m_bBaseTypeIsObject)
        Me.ckbOverloadOps.Enabled = bEnabled And Me.rdbRefType.Checked
    End Sub
	
    Private Sub ckbOverrideEquals_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbOverrideEquals.CheckedChanged
        Me.UpdateControls()
        Me.UpdateInsert()
    End Sub

    ''' <summary>
    ''' Keeps the two dependent options in step with the reference-type choice.
    ''' </summary>
    Private Sub rdbValueType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbValueType.CheckedChanged
        Me.ckbBaseFirst.Enabled = Me.rdbRefType.Checked And Not (Me.m_bBaseTypeIsObject)
        Me.ckbOverloadOps.Enabled = Me.rdbRefType.Checked
    End Sub

    Private Sub rdbRefType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbRefType.CheckedChanged
        Me.ckbBaseFirst.Enabled = Me.rdbRefType.Checked And Not (Me.m_bBaseTypeIsObject)
        Me.ckbOverloadOps.Enabled = Me.rdbRefType.Checked
    End Sub

    ''' <summary>
    ''' Reapplies the operator and cloning enable rules each time the form is activated, so the
    ''' states loaded in Init are reflected on display.
    ''' </summary>
    Private Sub FCommonObjOps_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        If (Me.ckbOverrideEquals.Checked = True) Then
            Me.ckbOverloadOps.Enabled = Me.rdbRefType.Checked
        Else
            Me.ckbOverloadOps.Enabled = False
        End If
		
        Me.rdbShallow.Enabled = Me.ckbClone.Checked
        Me.rdbDeep.Enabled = Me.ckbClone.Checked
        If (Me.ckbClone.Checked = True) Then
            Me.chkAddDeep.Enabled = (Me.rdbDeep.Enabled And Me.rdbDeep.Checked)
        Else
            Me.chkAddDeep.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The shallow/deep choice and the deep-code option follow the Clone option. Insert's state is
    ''' refreshed because Clone alone is enough to justify inserting.
    ''' </summary>
    Private Sub ckbClone_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbClone.CheckedChanged
        Me.rdbShallow.Enabled = Me.ckbClone.Checked
        Me.rdbDeep.Enabled = Me.ckbClone.Checked
        Me.chkAddDeep.Enabled = (Me.rdbDeep.Enabled And Me.rdbDeep.Checked)
        Me.UpdateInsert()
    End Sub

    ''' <summary>
    ''' Insert is enabled only when Equals or Clone is chosen; otherwise no member would be
    ''' generated.
    ''' </summary>
    Private Sub UpdateInsert()
        Me.cmdInsert.Enabled = (Me.ckbOverrideEquals.Checked Or Me.ckbClone.Checked)
    End Sub

    ''' <summary>
    ''' Failures to open the help topic are reported in a message rather than thrown.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Try: m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_CommonObjOps.htm")
        Catch oEx As Exception: Utils.ExceptionMessage("Exception while looking for help.", oEx)
        End Try
    End Sub

    ''' <summary>
    ''' The deep-code option follows the deep choice.
    ''' </summary>
    Private Sub rdbDeep_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbDeep.CheckedChanged
        Me.chkAddDeep.Enabled = Me.rdbDeep.Checked
    End Sub

    ''' <summary>
    ''' Stores each option as 1 or 0 under the same names Init reads, so the next dialog opens with
    ''' these choices.
    ''' </summary>
    Private Sub SaveControlsStatus()
        Dim CAS As CAppSettings = m_oAppSettings_HKCU
        CAS.SaveSetting(S_REG_KEY, "Override Equals method", IIf(Me.ckbOverrideEquals.Checked = True, 1, 0))
        CAS.SaveSetting(S_REG_KEY, "Value type", IIf(Me.rdbValueType.Checked = True, 1, 0))
        CAS.SaveSetting(S_REG_KEY, "Reference type", IIf(Me.rdbRefType.Checked = True, 1, 0))
        CAS.SaveSetting(S_REG_KEY, "Base Equals method first", IIf(Me.ckbBaseFirst.Checked = True, 1, 0))
        CAS.SaveSetting(S_REG_KEY, "Overload operators", IIf(Me.ckbOverloadOps.Checked = True, 1, 0))
        CAS.SaveSetting(S_REG_KEY, "Clone method", IIf(Me.ckbClone.Checked = True, 1, 0))
        CAS.SaveSetting(S_REG_KEY, "Shallow copy", IIf(Me.rdbShallow.Checked = True, 1, 0))
        CAS.SaveSetting(S_REG_KEY, "Deep copy", IIf(Me.rdbDeep.Checked = True, 1, 0))
        CAS.SaveSetting(S_REG_KEY, "Provide deep cloning code", IIf(Me.chkAddDeep.Checked = True, 1, 0))
        CAS.SaveSetting(S_REG_KEY, "GenerateXMLComments", IIf(Me.chkGenerateComments.Checked = True, 1, 0))
        CAS.SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(Me.chkEncloseTheInsertedTextInARegion.Checked = True, 1, 0))
        CAS.SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(Me.chkGenerateComments.Checked = True, 1, 0))
    End Sub

    ''' <summary>
    ''' Stops the hint timer so it can't fire on a closing form, saves the window position, and then
    ''' lets the base class raise Closing. Errors in each step are ignored so that closing always
    ''' proceeds.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As  CancelEventArgs)
        If Not (Me.oTmrDelayedHint Is Nothing) Then
            Try: Me.oTmrDelayedHint.Stop()
            Catch
            End Try
            Me.oTmrDelayedHint = Nothing
        End If
        Try: m_oFormRestore.SavePosition(Me)
        Catch : End Try
        m_oFormRestore = Nothing
        Try : MyBase.OnClosing(e)
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Returns the standards-based argument name, or Name itself when the shared helper is missing
    ''' or returns a blank name.
    ''' </summary>
    Private Shared Function GetStdParamName( _
     ByVal Name As String, _
     ByVal TypeName As String, _
     ByVal iLang As EFileType _
    ) As String
		
        Dim sStandardName As String = ""
        GetStdParamName = Name
        If (Not (m_oStdNames Is Nothing)) Then
            sStandardName = m_oStdNames.GetStdArgumentName(Name, TypeName, iLang)
        End If
        If (sStandardName.Trim.Length > 0) Then
            GetStdParamName = sStandardName
        End If
		
    End Function

    ''' <summary>
    ''' Returns the standards-based variable name, with the same fallback to Name when the helper is
    ''' missing or returns a blank name.
    ''' </summary>
    Private Shared Function GetStdVariableName( _
     ByVal Name As String, _
     ByVal TypeName As String, _
     ByVal iLang As EFileType _
    ) As String
		
        Dim sStandardName As String = ""
        GetStdVariableName = Name
        If (Not (m_oStdNames Is Nothing)) Then
            sStandardName = m_oStdNames.GetStdVariableName(Name, TypeName, Nothing, iLang)
        End If
        If (sStandardName.Trim.Length > 0) Then
            GetStdVariableName = sStandardName
        End If
		
    End Function

    ''' <summary>
    ''' Focus handlers show the matching hint at once, without the mouse delay.
    ''' </summary>
    Private Sub ckbOverrideEquals_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbOverrideEquals.Enter
        lblHint.Text = sHintckbOverrideEquals
    End Sub

    Private Sub rdbObjectType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbRefType.Enter, rdbValueType.Enter
        lblHint.Text = sHintrdbObjectType
    End Sub

    Private Sub ckbBaseFirst_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbBaseFirst.Enter
        lblHint.Text = sHintckbBaseFirst
    End Sub

    Private Sub ckbOverloadOps_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbOverloadOps.Enter
        lblHint.Text = sHintckbOverloadOps
    End Sub

    Private Sub ckbClone_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbClone.Enter
        lblHint.Text = sHintckbClone
    End Sub

    Private Sub rdbCloningType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbShallow.Enter, rdbDeep.Enter
        lblHint.Text = sHintrdbCloningType
    End Sub

    Private Sub chkAddDeep_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAddDeep.Enter
        lblHint.Text = sHintchkAddDeep
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdHelp_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdCancel_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private Sub cmdInsert_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub

    ''' <summary>
    ''' Opens the standards manager with the same host objects; failures are reported rather than
    ''' thrown.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStandards.Click
        Try
            Dim oStdMgr As New Standards.StandardsManager( _
             m_dteMain, _
             m_addinMain, _
             Me.m_oAppSettings_HKCU, _
             Me.m_oAppSettings_HKLM, _
             Me.m_oDBServer, _
			Me.m_Workspace _
            )
            oStdMgr.ShowManager()
        Catch oEx As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", oEx)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    ''' <summary>
    ''' Timer and pending text for the delayed hint; the sHint fields below are filled by
    ''' SetHintVariables from OnLoad.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String
    Private sHintckbOverrideEquals As String
    Private sHintrdbObjectType As String
    Private sHintckbBaseFirst As String
    Private sHintckbOverloadOps As String
    Private sHintckbClone As String
    Private sHintrdbCloningType As String
    Private sHintchkAddDeep As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintcmdHelp As String
    Private sHintcmdCancel As String
    Private sHintcmdInsert As String
    Private sHintbtnStandards As String

    ''' <summary>
    ''' Texts shown by both the focus handlers and the mouse-move handlers.
    ''' </summary>
    Private Sub SetHintVariables()
        Me.sHintckbOverrideEquals = "Check this option if you want to provide your own implementation for the 'Equals' and 'GetHashCode' methods."
        Me.sHintrdbObjectType = "Use these options to specify whether the active object is a value type or a reference type."
        Me.sHintckbBaseFirst = "Check this option to make sure that the implementation of the 'Equals' method starts with a call to the base type's Equals (other than Object.Equals)."
        Me.sHintckbOverloadOps = "Check this option if you want to provide overloaded methods for the '==' and '!=' operators."
        Me.sHintckbClone = "Check this option if you want to provide a custom cloning mechanism for the active type."
        Me.sHintrdbCloningType = "Use these options to specify the cloning style: shallow (use of System.Object's MemberwiseClone method) or deep (creation of a new independent object)."
        Me.sHintchkAddDeep = "Check this option if you want CodeSMART to provide code for deep cloning (based on a serialization algorithm)."
        Me.sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        Me.sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        Me.sHintcmdHelp = "Click to open this subsystem's online documentation."
        Me.sHintcmdCancel = "Click to cancel changes and close this dialog."
        Me.sHintcmdInsert = "Click to close this dialog and insert the generated code into the active document window."
        Me.sHintbtnStandards = "Click to review the current naming standards used when generating the code."
    End Sub

    ''' <summary>
    ''' Mouse handlers pass the pointer position so that repeated events at the same spot don't
    ''' restart the delay.
    ''' </summary>
    Private Sub ckbOverrideEquals_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckbOverrideEquals.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintckbOverrideEquals)
    End Sub

    Private Sub rdbObjectType_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles rdbRefType.MouseMove, rdbValueType.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintrdbObjectType)
    End Sub

    Private Sub ckbBaseFirst_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckbBaseFirst.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintckbBaseFirst)
    End Sub

    Private Sub ckbOverloadOps_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckbOverloadOps.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintckbOverloadOps)
    End Sub

    Private Sub ckbClone_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckbClone.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintckbClone)
    End Sub

    Private Sub rdbCloningType_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles rdbShallow.MouseMove, rdbDeep.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintrdbCloningType)
    End Sub

    Private Sub chkAddDeep_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkAddDeep.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintchkAddDeep)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintcmdHelp)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintcmdCancel)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintcmdInsert)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, Me.sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' Requests the default hint; it is called on form mouse moves, and from OnLoad with -1, -1 to
    ''' force it.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "Select or move your mouse over a setting to see a quick explanation here.")
    End Sub

    ''' <summary>
    ''' Debounces hint changes: a new text restarts a 500 ms timer, and the label only changes when
    ''' the timer elapses. Nothing happens when the pointer hasn't moved or the requested text
    ''' equals the pending one, so hovering steadily over one control doesn't keep postponing its
    ''' hint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")
        If (Me.ShowDescription(X, Y) = True) Then
            If (sHint <> Me.sDelayedHint) Then
                Me.sDelayedHint = sHint
                If (Me.oTmrDelayedHint Is Nothing) Then
                    Me.oTmrDelayedHint = New System.Timers.Timer
                    Me.oTmrDelayedHint.Interval = 500
                    ' With the form as SynchronizingObject, the Elapsed handler runs on the UI
                    ' thread, where setting the label text is allowed.
                    Me.oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop followed by Start restarts the full interval from now.
                Me.oTmrDelayedHint.Stop()
                Me.oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer so each change is applied once; an empty pending text shows the default
    ''' message instead.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal eventSender As System.Object, ByVal eventArgs As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next ' Mask any internal timer errors

        Me.oTmrDelayedHint.Stop()
        If (Me.sDelayedHint.Length > 0) Then
            Me.lblHint.Text = Me.sDelayedHint
        Else
            Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub

    Private m_iLastX As Integer
    Private m_iLastY As Integer
    ''' <summary>
    ''' Returns True for the -1, -1 sentinel and False when the coordinates equal the last ones
    ''' seen; otherwise it records the new coordinates and returns True.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If (X = -1) And (Y = -1) Then
            ShowDescription = True
        ElseIf (Me.m_iLastX = X) And (Me.m_iLastY = Y) Then
            ShowDescription = False
        Else
            Me.m_iLastX = X
            Me.m_iLastY = Y
            ShowDescription = True
        End If
    End Function

    ''' <summary>
    ''' Creates the position helper and restores the saved window position before the form is shown.
    ''' </summary>
    Private Sub FCommonObjOps_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Me.ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Fills the hint strings and queues the default hint; the sentinel coordinates bypass the
    ''' unchanged-position check.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As  EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        Me.SetHintVariables()
        Me.ClearDescription(-1, -1)
    End Sub

End Class
