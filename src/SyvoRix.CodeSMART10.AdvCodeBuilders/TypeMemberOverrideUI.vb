Imports System.Reflection
Imports SyvoRix.CodeSMART10.Globals

Partial Friend Class TypeMemberOverride
	Inherits Form

#Region "Internal classes"
	Partial Private Class CGenerateCode
		Partial Private Class ReflectionHelper
''' <summary>
'''  Get the string from the body of a method
'''  for now it is a default declaration
'''  We can expand this in later versions to allow other types (methods, properties)
'''  of body generation, or even use RDMS data to base the body of the methods or
'''  events on some data/procedure conventions
''' </summary>
''' <param name="mmX">The member to get the body code for</param>
''' <returns>The string of the body block</returns>
Public Shared Function GetBodyString(mmX As MemberInfo, _
									 LangType As ELanguageType) _
						 As String
    Dim sTmp As String = ""
    Dim sDefaultValue As String = ""
    Dim sBody As String = ""
    Dim sVarName As String
    Dim bIsProp As Boolean

    sTmp = GetReturnTypeString(mmX, LangType) & " "

    bIsProp = (mmX.MemberType = MemberTypes.Property)

    Select Case sTmp.Trim.ToLower
        Case "void", "sub", "system.void"
            sDefaultValue = ""

        Case "int", "byte", "decimal", "double", "long", _
        	"float", "short", "sbyte", "uint", "ushort", _
            "ulong", "integer", "single", "system.int16", _
            "system.int32", "system.int64", "system.decimal", _
            "system.byte", "system.double", "system.sbyte", _
        	"system.single", "system.uint16", "system.uint32", _
        		"system.uint64"
            sDefaultValue = "0"

        Case "char", "system.char"
            sDefaultValue = """""c"

        Case "string", "system.string"
            sDefaultValue = """"""

        Case "bool", "boolean", "system.boolean"
            sDefaultValue = "false"

        Case Else
            ' Must be a complex type. So we need to initialize to nothing or null
            sDefaultValue = " "

    End Select

    sVarName = ""

    sVarName = EnvDTEHelper.GetStdVariableName("Value", _
        sTmp.Trim, _
        LangType)

    If LangType = ELanguageType.eltVBasic Then
        ' An empty default only comes from void or Sub, so this branch is for functions and
        ' properties that return a value.
        If sDefaultValue.Length > 0 Then
            sBody = "Dim " & sVarName & " As " & sTmp.Trim & _
                Environment.NewLine & Environment.NewLine & S_TODO_VB & Environment.NewLine & _
                sVarName & " = MyBase." & mmX.Name & _
                IIf(bIsProp, "", _
                "(" & GetParamsString_Simple(mmX, LangType) & ")").ToString() & _
                Environment.NewLine & Environment.NewLine & "Return " & sVarName
        Else
            sBody = S_TODO_VB & Environment.NewLine & _
                "MyBase." & mmX.Name & "(" & _
                GetParamsString_Simple(mmX, LangType) & ")"
        End If
    Else
        If sDefaultValue.Length > 0 Then
            sBody = sTmp.Trim & " " & sVarName & ";" & Environment.NewLine & Environment.NewLine & _
                S_TODO_CS & Environment.NewLine & _
                sVarName & " = base." & mmX.Name & IIf(bIsProp, ";", _
                "(" & GetParamsString_Simple(mmX, LangType) & ");").ToString() & _
                Environment.NewLine & Environment.NewLine & "return " & sVarName & ";"
        Else
            sBody = S_TODO_CS & Environment.NewLine & _
                "base." & mmX.Name & "(" & GetParamsString_Simple(mmX, LangType) & ");"
        End If
    End If

    Return sBody

End Function

#Region "Member info functions"
''' <summary>
'''  Build the string of parameters to call the inherited (base class) member
''' </summary>
''' <param name="mmX">The member</param>
''' <param name="LangType">The runtime current language of the CS module</param>
''' <returns>The string of parameters</returns>
''' <remarks>Based On GetParamsString but returns the parameters without 
'''  parameter type. For called functions the parameter names must match the
'''                      definition parameter names, so we get those too. 
'''                      TMO-133</remarks>
Private Shared Function GetParamsString_Simple(mmX As MemberInfo,
											   LangType As ELanguageType) _
					   As String
    Dim miThis As MethodInfo = Nothing
    Dim eiThis As EventInfo
    Dim pmAll() As ParameterInfo
    Dim pmThis As ParameterInfo

    Dim sTmp As String = ""
    Dim bTmp As Boolean

    Try
        Select Case mmX.MemberType
            Case MemberTypes.Method
                miThis = CType(mmX, MethodInfo)
            Case MemberTypes.Event
                eiThis = CType(mmX, EventInfo)
                ' An event has no parameter list of its own, so the add accessor's parameters are
                ' used instead. In effect, this is the handler delegate.
                miThis = eiThis.DeclaringType.GetMethod("add_" & eiThis.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        End Select

    Catch ex As Exception
    End Try

    ' Any other member kind, or a failed lookup, gives an empty list, so the call becomes
    ' "Name()".
    If miThis Is Nothing Then
        Return ""
    End If

    pmAll = miThis.GetParameters()

    If pmAll.GetLength(0) = 0 Then
        Return ""
    End If

    For Each pmThis In pmAll
        If LangType = ELanguageType.eltVBasic Then
            sTmp &= pmThis.Name & ", "
        Else
            If pmThis.IsOut Then
                sTmp &= "out "
            Else
                ' Reflection marks by-reference types with a trailing ampersand, for example
                ' "System.Int32&", so any "&" after the first character means by-reference.
                bTmp = TypeName(pmThis.ParameterType.ToString()) _
                    .IndexOf("&") > 0

                If bTmp Then
                    sTmp &= "ref "
                End If
            End If

            sTmp &= pmThis.Name & ", "
        End If

    Next

    ' This strips the trailing ", ". For example, "a, b, " becomes "a, b".
    If sTmp.Length > 2 Then
        sTmp = sTmp.Substring(0, sTmp.Length - 2)
    End If

    Return sTmp
End Function
#End Region

#Region "Type info functions"
''' <summary>
'''  Get the name of a member
''' </summary>
Private Shared Function GetName(mmX As MemberInfo) _
						 As String
    Return mmX.Name
End Function

''' <summary>
'''  Get the type info for a method's parameters
''' </summary>
Private Shared Function GetParamTypes(miX As MethodInfo) _
					   As String
    Dim piX() As ParameterInfo
    Dim piY As ParameterInfo

    Dim sTmp As String = ""

    piX = miX.GetParameters()

    If piX.GetLength(0) = 0 Then
        Return ""
    End If

    For Each piY In piX
        Try
            ' FullName is Nothing for generic type parameters, so Trim throws. The "?" keeps the
            ' list position in that case.
            sTmp &= ParamTypeName(piY.ParameterType.FullName) & ", "
        Catch ex As Exception
            sTmp = sTmp & "?, "
        End Try

    Next

    If sTmp.Length > 2 Then
        sTmp = sTmp.Substring(0, sTmp.Length - 2)
    End If

    Return sTmp
End Function

''' <summary>
'''  Get a parameter type name
''' </summary>
Private Shared Function ParamTypeName(sFullName As String) _
						 As String
    Dim sTmp As String = ""

    ' TypeName and this function read the shared CGenerateCode.mm_LangType, not a LangType
    ' argument, so that field must be set before either is called.
    sTmp = TypeName(sFullName.Trim)

    ' For example, "System.Int32&" becomes "ByRef System.Int32" in VB or "ref System.Int32" in C#.
    If sTmp.EndsWith("&") Then
        If CGenerateCode.mm_LangType = ELanguageType.eltVBasic Then
            sTmp = "ByRef " & sTmp.Substring(0, sTmp.Length - 1)
        Else
            sTmp = "ref " & sTmp.Substring(0, sTmp.Length - 1)
        End If
    Else
        If CGenerateCode.mm_LangType = ELanguageType.eltVBasic _
        										AndAlso _
            (sTmp.StartsWith("ref ") Or _
                sTmp.StartsWith("out ")) _
                Then
            ' Both "ref " and "out " are four characters long, so Substring(4) removes either
            ' prefix.
            sTmp = "ByRef " & sTmp.Substring(4)
        End If
    End If

    If CGenerateCode.mm_LangType = ELanguageType.eltVBasic Then
        ' For example, "System.String[]" becomes "System.String()".
        sTmp = sTmp.Replace("[]", "()")
    End If

    Return sTmp

End Function

''' <summary>
'''  Get the type name from its fully qualified name
''' </summary>
Private Shared Function TypeName(sTypeName As String) _
						 As String
    Dim sRet_TMP As String

    sRet_TMP = sTypeName

    ' Nested types appear as "Outer+Inner" in reflection. This rewrites them to the source form
    ' "Outer.Inner".
    sRet_TMP = sRet_TMP.Replace("+", ".")

    If CGenerateCode.mm_LangType = _
        ELanguageType.eltVBasic Then
        sRet_TMP = sRet_TMP.Replace("System.Void", "Sub")
    Else
        sRet_TMP = sRet_TMP.Replace("System.Void", "void")
    End If

    Return sRet_TMP

End Function
#End Region

''' <summary>
'''  The default filter to apply when asking for all
'''  type info members
''' </summary>
''' <param name="mmX">The member to check</param>
''' <param name="objFilterCriteria">The filter criteria (the owner class)</param>
''' <returns>boolean indicating if the member can be included
'''  in the list of overridable members</returns>
Private Shared Function MemberInfoFilter(mmX As MemberInfo, _
                                         objFilterCriteria As System.Object) _
										 As Boolean
    Dim tp_OwnerClass As Type
    tp_OwnerClass = CType(objFilterCriteria, Type)

    ' Must not be an accessor member
    If mmX.Name.StartsWith("set_") Or _
        mmX.Name.StartsWith("get_") Or _
        mmX.Name.StartsWith("add_") Or _
        mmX.Name.StartsWith("remove_") Then
        Return False
    End If

    Select Case mmX.MemberType
        Case MemberTypes.Method
            Dim miX As MethodInfo = CType(mmX, MethodInfo)

            ' Must not be a private member
            If miX.IsPrivate Then
                Return False
            End If

            ' Must be public, family or family or assembly
            If Not (miX.IsPublic Or _
                miX.IsFamily Or _
                miX.IsFamilyOrAssembly) Then
                Return False
            End If

        Case MemberTypes.Property
            Dim miGetX As MethodInfo = Nothing
            Dim miSetX As MethodInfo = Nothing

            Try
                ' A lookup that throws, for example on an ambiguous match, is treated the same as
                ' no getter, so the setter is still checked.
                miGetX = tp_OwnerClass.GetMethod("get_" & mmX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
            Catch
            End Try

            If Not (miGetX Is Nothing) AndAlso _
               (miGetX.IsPublic Or _
                miGetX.IsFamily Or _
                miGetX.IsFamilyOrAssembly) Then
                ' One visible accessor is enough to include the property.
                Return True
            End If

            Try
                miSetX = tp_OwnerClass.GetMethod("set_" & mmX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
            Catch
            End Try

            If Not (miSetX Is Nothing) AndAlso _
                (miSetX.IsPublic Or _
                 miSetX.IsFamily Or _
                 miSetX.IsFamilyOrAssembly) Then
                Return True
            End If

            Return False

        Case MemberTypes.Event
            Dim miAddX As MethodInfo = Nothing
            Dim miRemoveX As MethodInfo = Nothing

            Try
                miAddX = tp_OwnerClass.GetMethod("add_" & mmX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
            Catch
            End Try
            If Not (miAddX Is Nothing) AndAlso _
                (miAddX.IsPublic Or _
                 miAddX.IsFamily Or _
                 miAddX.IsFamilyOrAssembly) Then
                Return True
            End If

            Try
                miRemoveX = tp_OwnerClass.GetMethod("remove_" & mmX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
            Catch
            End Try
            If Not (miRemoveX Is Nothing) AndAlso _
                (miRemoveX.IsPublic Or _
                 miRemoveX.IsFamily Or _
                 miRemoveX.IsFamilyOrAssembly) Then
                Return True
            End If

            Return False

    End Select


    ' Member kinds not handled above, such as fields and constructors, pass the filter.
    Return True

End Function

		End Class

#Region "Images"
		''' <summary>
		''' Declaration order sets the values 0 to 3. Reordering these entries changes every image
		''' index.
		''' </summary>
		Private Enum EMemberImageIndex
		    emiClass = 0
		    emiMethod
		    emiProperty
		    emiEvent
		End Enum
#End Region
	End Class
#End Region
End Class
