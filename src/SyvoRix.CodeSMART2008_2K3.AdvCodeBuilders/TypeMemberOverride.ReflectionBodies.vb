' Builds source text for override stubs from reflection metadata, in either Visual Basic or C#.
' GetBodyString writes a method body that calls the base member and returns its value, and takes
' its argument list from GetParamsString_Simple. ParamTypeName and TypeName turn reflection type
' names into the spelling each language uses. MemberInfoFilter picks which members are worth
' offering. GetBodyString receives the language as an argument, but ParamTypeName and TypeName
' read the shared mm_LangType, so that field must hold the target language before they run.
Imports System.Reflection

Imports SyvoRix.CodeSMART2008_2K3.Globals

Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

    Partial Private Class CGenerateCode

        Partial Private Class ReflectionHelper

            Public Shared Function GetBodyString(ByVal mmX As System.Reflection.MemberInfo, ByVal LangType As ELanguageType) As String
                Dim bIsProperty As Boolean
                Dim s, s1, result As String
                Dim sBody As String
                Dim sRetVar As String

                s1 = ""
                s = ""
                sBody = ""

                '----------------------------------------------------------
                s1 = GetReturnTypeString(mmX, LangType) & " "

                ' Properties are called by name without parentheses or arguments, so indexer
                ' arguments are not forwarded.
                bIsProperty = (mmX.MemberType = MemberTypes.Property)

                'create a default return value
                '----------------------------------------------------------

                Select Case s1.Trim().ToLower()

                    ' s1 ends with a space, so it is trimmed and lowercased before matching; these
                    ' three spellings all mean no return value, in line with TypeName mapping
                    ' System.Void to Sub or void.
                    Case "void", "sub", "system.void"   ' => no return is needed
                        s = ""

                    Case "int", "byte", "decimal", "double", "long", "float", "short", "sbyte", "uint", "ushort", "ulong", "integer", "single", "system.int16", "system.int32", "system.int64", "system.decimal", "system.byte", "system.double", "system.sbyte", "system.single", "system.uint16", "system.uint32", "system.uint64"
                        s = "0"

                    Case "char", "system.char"
                        s = Chr(34) & Chr(34) & "c"

                    Case "string", "system.string"
                        s = Chr(34) & Chr(34)

                    Case "bool", "boolean", "system.boolean"
                        s = "false"

                    ' Any unlisted type, such as a class or structure, still gets a non-empty s,
                    ' so it also gets the result-variable form of the body; below, only whether s
                    ' is empty is consulted, not its text.
                    Case Else
                        s = " "

                End Select

                'returned value
                sRetVar = ""
                ' The result variable's name is chosen by EnvDTEHelper from the trimmed return
                ' type and the language.
                sRetVar = EnvDTEHelper.GetStdVariableName("Value", s1.Trim(), LangType)


                ' + default comments
                '----------------------------------------------------------

                If LangType = ELanguageType.eltVBasic Then    '-- VB

                    If s.Length > 0 Then
                        ' For a property the assignment reads "MyBase.Name" with no parentheses;
                        ' the declared type is written exactly as GetReturnTypeString produced it.
                        sBody = "Dim " & sRetVar & " As " & s1.Trim() & System.Environment.NewLine & System.Environment.NewLine & S_TODO_VB & System.Environment.NewLine & sRetVar & " = MyBase." & mmX.Name & IIf(Not bIsProperty, "(" & GetParamsString_Simple(mmX, LangType) & ")", "").ToString & System.Environment.NewLine & System.Environment.NewLine & "Return " & sRetVar
                    Else
                        sBody = S_TODO_VB & System.Environment.NewLine & "MyBase." & mmX.Name & "(" & GetParamsString_Simple(mmX, LangType) & ")"
                    End If

                Else    '-- C#

                    If s.Length > 0 Then
                        ' Mirrors the VB form; for a property the statement ends in a bare ";"
                        ' instead of an argument list.
                        sBody = s1.Trim() & " " & sRetVar & ";" & System.Environment.NewLine & System.Environment.NewLine & S_TODO_CS & System.Environment.NewLine & sRetVar & " = base." & mmX.Name & IIf(Not bIsProperty, "(" & GetParamsString_Simple(mmX, LangType) & ");", ";").ToString & System.Environment.NewLine & System.Environment.NewLine & "return " & sRetVar & ";"
                    Else
                        sBody = S_TODO_CS & System.Environment.NewLine & "base." & mmX.Name & "(" & GetParamsString_Simple(mmX, LangType) & ");"
                    End If

                End If

                result = sBody

                Return result
            End Function


            ''' <summary>
            ''' Produces the argument list for forwarding a call: names only, separated by commas,
            ''' with "ref" or "out" prefixes in C#. Methods use their own parameters, and events use
            ''' those of the add_ accessor on the declaring type. Properties get an empty list, and
            ''' so does any lookup that throws. Example: C# parameters a, ByRef b and out c give "a,
            ''' ref b, out c".
            ''' </summary>
            Private Shared Function GetParamsString_Simple(ByVal mmX As System.Reflection.MemberInfo, ByVal LangType As ELanguageType) As String
                ' the parameters are offered without the datatype

                Dim mi As System.Reflection.MethodInfo
                Dim pis() As System.Reflection.ParameterInfo
                Dim ei As System.Reflection.EventInfo
                Dim toReturn As String
                Dim pi As System.Reflection.ParameterInfo
                Dim result As String = ""

                toReturn = ""

                Try
                    Select Case mmX.MemberType
                        Case MemberTypes.Method
                            ' The MemberInfo is converted implicitly to MethodInfo, which holds
                            ' because the member type is Method.
                            mi = mmX
                        Case MemberTypes.Event
                            ei = CType(mmX, System.Reflection.EventInfo)
                            ' Events have no parameters of their own, so the add_ accessor's
                            ' handler parameter is used, searched across instance, static, public
                            ' and non-public members.
                            mi = ei.DeclaringType.GetMethod("add_" & ei.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                    End Select
                Catch
                End Try

                ' Any exception from the accessor lookup is swallowed above and leaves mi Nothing,
                ' giving an empty list.
                If Not (mi Is Nothing) Then
                    pis = CType(mi, System.Reflection.MethodBase).GetParameters()
                    If pis.GetLength(0) <> 0 Then
                        For Each pi In pis
                            If LangType = ELanguageType.eltVBasic Then
                                result &= pi.Name & ", "
                            Else
                                ' Out parameters are written with "out"; other by-reference parameters with "ref".
                                If pi.IsOut Then
                                    result &= "out "
                                ElseIf pi.ParameterType.IsByRef Then
                                    result &= "ref "
                                End If

                                result &= pi.Name & ", "
                            End If
                        Next
                        ' Drops the trailing ", " left by the loop.
                        If result.Length > 2 Then
                            result = result.Substring(0, result.Length - 2)
                        End If
                        toReturn = result
                    End If
                End If

                Return toReturn
            End Function


            Private Shared Function GetName(ByVal mmX As System.Reflection.MemberInfo) As String
                Return mmX.Name
            End Function


            ''' <summary>
            ''' Lists parameter type names separated by commas, each spelled by ParamTypeName. For
            ''' example, Int32 and a ByRef String give "System.Int32, ref System.String" in C# or
            ''' "System.Int32, ByRef System.String" in VB. A parameterless method gives "".
            ''' </summary>
            Private Shared Function GetParamTypes(ByVal miX As System.Reflection.MethodInfo) As String
                Dim pis() As System.Reflection.ParameterInfo
                Dim result As String
                Dim pi As System.Reflection.ParameterInfo
                Dim sParams As String = ""

                result = ""

                pis = CType(miX, System.Reflection.MethodBase).GetParameters()
                If pis.GetLength(0) <> 0 Then
                    For Each pi In pis
                        sParams = sParams & ParamTypeName(pi.ParameterType.FullName) & ", "
                    Next
                    If sParams.Length > 2 Then
                        sParams = sParams.Substring(0, sParams.Length - 2)
                    End If
                    result = sParams
                End If

                Return result
            End Function


            ''' <summary>
            ''' Converts a reflection full type name into a parameter type spelling for mm_LangType.
            ''' Reflection marks by-reference types with a trailing "&amp;", which becomes a "ByRef
            ''' " or "ref " prefix. For VB, a name already starting with "ref " or "out " is
            ''' rewritten to "ByRef ", and array brackets become parentheses. Example:
            ''' "System.Int32[]&amp;" in VB becomes "ByRef System.Int32()".
            ''' </summary>
            Private Shared Function ParamTypeName(ByVal sFullName As String) As String
                Dim result As String = ""

                result = TypeName(sFullName.Trim())

                If result.EndsWith("&") Then
                    If mm_LangType = ELanguageType.eltVBasic Then
                        result = "ByRef " & result.Substring(0, result.Length - 1)
                    Else
                        result = "ref " & result.Substring(0, result.Length - 1)
                    End If
                ElseIf mm_LangType = ELanguageType.eltVBasic AndAlso (result.StartsWith("ref ") Or result.StartsWith("out ")) Then
                    result = "ByRef " & result.Substring(4)
                End If

                If mm_LangType = ELanguageType.eltVBasic Then
                    result = result.Replace("[]", "()")
                End If

                Return result
            End Function


            ''' <summary>
            ''' Reflection writes nested types as Outer+Inner, so replacing "+" with "." gives the
            ''' form used in source code. System.Void becomes the VB or C# keyword, matching the
            ''' void cases GetBodyString tests for.
            ''' </summary>
            Private Shared Function TypeName(ByVal sTypeName As String) As String
                Dim sResult As String = sTypeName

                sResult = sResult.Replace("+", ".")

                If mm_LangType = ELanguageType.eltVBasic Then
                    sResult = sResult.Replace("System.Void", "Sub")
                Else
                    sResult = sResult.Replace("System.Void", "void")
                End If

                Return sResult
            End Function


            ''' <summary>
            ''' The signature matches the System.Reflection.MemberFilter delegate, and the criteria
            ''' object must be a Type, since the cast fails otherwise; accessors are looked up on
            ''' that type.
            ''' </summary>
            Private Shared Function MemberInfoFilter(ByVal mmX As System.Reflection.MemberInfo, ByVal objFilterCriteria As Object) As Boolean
                Dim tType As System.Type = CType(objFilterCriteria, System.Type)

                ' Accessor methods are dropped by name because their property or event is offered
                ' instead; any other method whose name begins with one of these prefixes is
                ' dropped as well.
                If mmX.Name.StartsWith("set_") Or mmX.Name.StartsWith("get_") Or mmX.Name.StartsWith("add_") Or mmX.Name.StartsWith("remove_") Then
                    Return False
                End If

                Dim mi, miGet, miSet, miAdd, miRemove As System.Reflection.MethodInfo

                Select Case mmX.MemberType
                    Case MemberTypes.Method
                        mi = CType(mmX, System.Reflection.MethodInfo)
                        If mi.IsPrivate Then
                            Return False
                        End If
                        ' Only Public, Protected and Protected Friend methods remain; Friend-only
                        ' and Private Protected methods are excluded.
                        If Not (mi.IsPublic Or mi.IsFamily Or mi.IsFamilyOrAssembly) Then
                            Return False
                        End If

                    Case MemberTypes.Property
                        ' A property counts if either accessor is visible to a derived type.
                        ' GetMethod throws AmbiguousMatchException when several accessors share
                        ' the name, as with overloaded indexers; the Catch then leaves that
                        ' accessor Nothing.
                        Try
                            miGet = tType.GetMethod("get_" & mmX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                        End Try
                        If Not (miGet Is Nothing) AndAlso (miGet.IsPublic Or miGet.IsFamily Or miGet.IsFamilyOrAssembly) Then
                            Return True
                        End If

                        Try
                            miSet = tType.GetMethod("set_" & mmX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                        End Try
                        If Not (miSet Is Nothing) AndAlso (miSet.IsPublic Or miSet.IsFamily Or miSet.IsFamilyOrAssembly) Then
                            Return True
                        End If

                        Return False

                    Case MemberTypes.Event
                        ' Events follow the same rule through their add_ and remove_ accessors.
                        Try
                            miAdd = tType.GetMethod("add_" & mmX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                        End Try
                        If Not (miAdd Is Nothing) AndAlso (miAdd.IsPublic Or miAdd.IsFamily Or miAdd.IsFamilyOrAssembly) Then
                            Return True
                        End If

                        Try
                            miRemove = tType.GetMethod("remove_" & mmX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                        End Try
                        If Not (miRemove Is Nothing) AndAlso (miRemove.IsPublic Or miRemove.IsFamily Or miRemove.IsFamilyOrAssembly) Then
                            Return True
                        End If

                        Return False
                End Select

                ' Fields, constructors, nested types and other member kinds are kept without any
                ' visibility check.
                Return True
            End Function
        End Class

        ''' <summary>
        ''' Values run from 0 to 3 in declaration order: emiClass is set to 0 and each later member
        ''' is one more.
        ''' </summary>
        Private Enum EMemberImageIndex
            emiClass = 0
            emiMethod
            emiProperty
            emiEvent
        End Enum

    End Class

End Class
