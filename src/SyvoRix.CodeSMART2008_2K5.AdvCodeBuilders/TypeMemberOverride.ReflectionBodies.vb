Option Explicit On
Option Strict Off

Imports EnvDTE
Imports VSLangProj
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Standards

Partial Friend Class TypeMemberOverride
  Inherits System.Windows.Forms.Form

    Partial Private Class CGenerateCode

#Region "Nested Class"

        Partial Private Class ReflectionHelper


            Public Shared Function GetBodyString(ByVal mmX As System.Reflection.MemberInfo, _
                       ByVal LangType As ELanguageType) As String

                Dim bIsProperty As Boolean
                Dim sReturn As String
                Dim sBody As String
                Dim sRetVal As String
                Dim sDefault As String


                sReturn = ""
                sDefault = ""
                sBody = ""
                ' The trailing space is removed again by every use below (Trim in the Select and
                ' in both declarations), so it never reaches the output.
                sReturn = GetReturnTypeString(mmX, LangType) & " "
                ' Properties are read without parentheses in the assignment form, so a property
                ' Name yields "retVal = MyBase.Name" in VB and "retVal = base.Name;" in C#.
                bIsProperty = (mmX.MemberType = System.Reflection.MemberTypes.Property)
                ' Matching is case-insensitive and covers C#, VB and System-qualified spellings,
                ' so "Int32", "integer" and "system.int32" all land in the numeric branch.
                Select Case sReturn.Trim.ToLower

                    '------------------------------
                    '   If this is a void type, then we will call it with no assignment
                    '------------------------------

                    Case "void", "sub", "system.void"
                        sDefault = ""

                        '------------------------------
                        '   any of the numeric types without a decimal point should just return 0
                        '------------------------------

                    Case "int", "byte", "decimal", "double", "long", "float", "short", _
                            "sbyte", "uint", "ushort", "ulong", _
                            "integer", "single", _
                            "system.int16", "system.int32", "system.int64", "system.decimal", _
                            "system.byte", "system.double", "system.sbyte", _
                            "system.single", "system.uint16", "system.uint32", "system.uint64"
                        sDefault = "0"

                    Case "char", "system.char"
                        ' Holds the VB literal for an empty Char. Only the emptiness of sDefault
                        ' is tested below, and it is non-empty here.
                        sDefault = """""c"

                    Case "string", "system.string"
                        ' The two-character text "" (an empty string literal), which is again only
                        ' checked for being non-empty.
                        sDefault = """"""

                    Case "bool", "boolean", "system.boolean"
                        sDefault = "false"

                    Case Else
                        ' A single space rather than "" so that unrecognised types, such as user
                        ' classes, are still treated as non-void and get the retVal declaration
                        ' and return.
                        sDefault = " "

                End Select


                '------------------------------
                '   Declare our return value
                '------------------------------

                sRetVal = ""
                ' Fixed local name used in both the declaration and the return statement of the
                ' generated code.
                sRetVal = "retVal"

                If LangType = ELanguageType.eltVBasic Then

                    ' sDefault is empty only for the void names, which get the call-only form
                    ' without assignment or return.
                    If sDefault.Length > 0 Then

                        ' IIf evaluates both branches, so the argument list is built even for
                        ' properties. GetParamsString_Simple returns "" for them because it
                        ' handles only methods and events.
                        sBody = "Dim " & sRetVal & " As " & sReturn.Trim & _
                            System.Environment.NewLine & _
                            System.Environment.NewLine & _
                            S_TODO_VB & _
                            System.Environment.NewLine & _
                            sRetVal & " = MyBase." & mmX.Name & _
                            (IIf(bIsProperty = False, "(" + GetParamsString_Simple(mmX, LangType) + ")", "")).ToString & _
                            System.Environment.NewLine & _
                            System.Environment.NewLine & _
                            "Return " & sRetVal

                    Else

                        ' A void member always gets parentheses here, even when it is a property.
                        sBody = S_TODO_VB & System.Environment.NewLine & _
                                "MyBase." & mmX.Name & _
                                "(" & GetParamsString_Simple(mmX, LangType) & ")"

                    End If

                Else


                    If sDefault.Length > 0 Then

                        sBody = sReturn.Trim & " " & sRetVal & ";" & _
                            System.Environment.NewLine & _
                            System.Environment.NewLine & _
                            S_TODO_CS & _
                            System.Environment.NewLine & _
                            sRetVal & " = base." & mmX.Name & _
                            (IIf(bIsProperty = False, "(" + GetParamsString_Simple(mmX, LangType) + ");", ";")).ToString & _
                            System.Environment.NewLine & _
                            System.Environment.NewLine & _
                            "return " & sRetVal & ";"

                    Else

                        ' Void C# form, ending with the semicolon that the statement needs.
                        sBody = S_TODO_CS & System.Environment.NewLine & _
                                "base." & mmX.Name & _
                                "(" & GetParamsString_Simple(mmX, LangType) & ");"

                    End If

                End If

                GetBodyString = sBody

            End Function

            ''' <summary>
            ''' Builds the comma-separated argument names for the base call. A method uses its own
            ''' parameters. An event uses the parameters of its add_ accessor, found on the
            ''' declaring type. Any other member kind, or a failed lookup, yields "". In C#, (int x,
            ''' ref string s, out bool b) becomes "x, ref s, out b"; in VB it becomes "x, s, b".
            ''' </summary>
            Private Shared Function GetParamsString_Simple(ByVal mmX As System.Reflection.MemberInfo, _
                                               ByVal LangType As ELanguageType) As String

                Dim eThis As System.Reflection.EventInfo
                Dim mForParams As System.Reflection.MethodInfo = Nothing
                Dim prmX As System.Reflection.ParameterInfo
                Dim prmAry() As System.Reflection.ParameterInfo
                Dim sTemp As String = ""
                Dim sExcludes As String = ""
                Dim sReturn As String = ""

                Try
                    With mmX
                        Select Case .MemberType
                            Case System.Reflection.MemberTypes.Method
                                mForParams = CType(mmX, System.Reflection.MethodInfo)
                            Case System.Reflection.MemberTypes.Event
                                eThis = CType(mmX, System.Reflection.EventInfo)
                                ' GetMethod throws AmbiguousMatchException if more than one add_
                                ' method matches. The empty Catch below turns that into an empty
                                ' argument list.
                                mForParams = eThis.DeclaringType.GetMethod("add_" & eThis.Name, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                        End Select
                    End With


                    '------------------------------
                    '   Get the signature for the binding method
                    '------------------------------
                Catch
                End Try


                ' Reached with Nothing for properties, fields and the like, and after any lookup
                ' failure; sReturn then stays "".
                If mForParams Is Nothing Then
                Else

                    prmAry = mForParams.GetParameters
                    If prmAry.GetLength(0) = 0 Then
                    Else

                        For Each prmX In prmAry
                            If LangType = ELanguageType.eltVBasic Then
                                sTemp &= prmX.Name & ", "
                            Else
                                '------------------------------
                                '   Watch for out and ref parameters 
                                '------------------------------
                                If prmX.IsOut Then
                                    ' IsOut is tested first because an out parameter's type is
                                    ' also by-reference and would otherwise get "ref".
                                    sTemp &= "out "
                                ElseIf prmX.ParameterType.IsByRef Then
                                    sTemp &= "ref "
                                End If
                                sTemp &= prmX.Name & ", "
                            End If
                        Next

                        ' Removes the final ", " separator. With at least one parameter the text
                        ' is always longer than two characters.
                        If sTemp.Length > 2 Then
                            sTemp = sTemp.Substring(0, sTemp.Length - 2)
                        End If

                        sReturn = sTemp
                    End If
                End If

                GetParamsString_Simple = sReturn

            End Function

            Private Shared Function GetName(ByVal mmX As System.Reflection.MemberInfo) As String
                Return mmX.Name
            End Function


            ''' <summary>
            ''' Returns the parameter types of miX as text, such as "System.Int32, ByRef
            ''' System.String" for VB. Returns "" when there are no parameters.
            ''' </summary>
            Private Shared Function GetParamTypes(ByVal miX As System.Reflection.MethodInfo) As String

                Dim prmAry() As System.Reflection.ParameterInfo
                Dim prmX As System.Reflection.ParameterInfo
                Dim sTemp As String = ""
                Dim sTempName As String = ""
                Dim sReturn As String = ""

                prmAry = miX.GetParameters
                If prmAry.GetLength(0) = 0 Then

                Else

                    For Each prmX In prmAry
                        Try
                            ' A type whose FullName is Nothing, such as a generic parameter, makes
                            ' Trim throw. That parameter is then shown as "?" so the rest of the
                            ' list still appears.
                            sTemp &= ParamTypeName(prmX.ParameterType.FullName) & ", "
                        Catch
                            sTemp &= "?, "
                        End Try
                    Next

                    If sTemp.Length > 2 Then
                        sTemp = sTemp.Substring(0, sTemp.Length - 2)
                    End If

                    sReturn = sTemp

                End If

                GetParamTypes = sReturn
            End Function

            ''' <summary>
            ''' Converts a reflection type name into source-style text. For example,
            ''' "System.Int32&amp;" becomes "ByRef System.Int32" in VB or "ref System.Int32" in C#,
            ''' and "System.String[]" becomes "System.String()" in VB.
            ''' </summary>
            Private Shared Function ParamTypeName(ByVal sFullName As String) As String
                Dim sReturn As String = ""
                sReturn = TypeName(sFullName.Trim)
                ' Reflection marks by-reference parameter types with a trailing "&". It is
                ' stripped and replaced by the language keyword.
                If sReturn.EndsWith("&") Then
                    If mm_LangType = ELanguageType.eltVBasic Then
                        sReturn = "ByRef " & sReturn.Substring(0, sReturn.Length - 1)
                    Else
                        sReturn = "ref " & sReturn.Substring(0, sReturn.Length - 1)
                    End If
                Else
                    If mm_LangType = ELanguageType.eltVBasic Then
                        ' Converts a leading C# modifier to VB. Substring(4) works for both
                        ' because "ref " and "out " are each four characters long.
                        If sReturn.StartsWith("ref ") Or sReturn.StartsWith("out ") Then
                            sReturn = "ByRef " & sReturn.Substring(4)
                        End If
                    End If
                End If


                '------------------------------
                '   A bit of code to fix typical c# brackets to VB () instead of []
                '------------------------------
                If mm_LangType = ELanguageType.eltVBasic Then
                    ' Runs after the ByRef handling, so "System.Int32[]&" becomes "ByRef
                    ' System.Int32()".
                    sReturn = sReturn.Replace("[]", "()")
                End If

                Return sReturn
            End Function

            ''' <summary>
            ''' Turns "+" into "." so a nested type name like "Outer+Inner" reads "Outer.Inner". It
            ''' also replaces System.Void wherever it appears in the text with "Sub" or "void".
            ''' </summary>
            Private Shared Function TypeName(ByVal sTypeName As String) As String
                Dim sReturn As String = sTypeName
                sReturn = sReturn.Replace("+", ".")
                If TypeMemberOverride.CGenerateCode.mm_LangType = ELanguageType.eltVBasic Then
                    sReturn = sReturn.Replace("System.Void", "Sub")
                Else
                    sReturn = sReturn.Replace("System.Void", "void")
                End If
                Return sReturn
            End Function

            ''' <summary>
            ''' Matches the shape of System.Reflection.MemberFilter. objFilterCriteria must be a
            ''' System.Type, since property and event accessors are looked up on it. It returns True
            ''' for members a derived type can reach: public, protected or protected-friend methods,
            ''' and properties or events with at least one such accessor.
            ''' </summary>
            Private Shared Function MemberInfoFilter(ByVal mmX As System.Reflection.MemberInfo, _
                               ByVal objFilterCriteria As Object) As Boolean

                Dim tThis As System.Type = CType(objFilterCriteria, System.Type)
                Dim mmChild As System.Reflection.MethodInfo

                Dim miGet As System.Reflection.MethodInfo
                Dim miSet As System.Reflection.MethodInfo
                Dim miAdd As System.Reflection.MethodInfo
                Dim miRemove As System.Reflection.MethodInfo


                '------------------------------
                '   Needed To Bail On p/e/m private
                '------------------------------
                If mmX.Name.StartsWith("set_") Or _
                   mmX.Name.StartsWith("get_") Or _
                   mmX.Name.StartsWith("add_") Or _
                   mmX.Name.StartsWith("remove_") _
                         Then
                    ' Accessor methods are judged through their property or event below, so they
                    ' are dropped as separate members. Any member whose name starts with one of
                    ' these prefixes is dropped.
                    Return False
                End If

                Select Case mmX.MemberType
                    Case System.Reflection.MemberTypes.Method
                        mmChild = CType(mmX, System.Reflection.MethodInfo)
                        ' Friend-only and friend-and-protected methods also fail the next test,
                        ' since only public, family and family-or-assembly access pass.
                        If mmChild.IsPrivate() Then Return False

                        '------------------------------
                        '   We can't duplicate Methods that are not public or protected
                        '------------------------------
                        If mmChild.IsPublic Or _
                           mmChild.IsFamily Or _
                           mmChild.IsFamilyOrAssembly _
                           Then
                        Else
                            Return False
                        End If

                    Case System.Reflection.MemberTypes.Property
                        miGet = Nothing
                        miSet = Nothing

                        '------------------------------
                        '   We do not want to try to implement private properties here
                        '------------------------------
                        Try
                            ' Overloaded accessors, as with indexers, can make GetMethod throw.
                            ' The empty Catch leaves miGet as Nothing, so the setter is tried
                            ' next.
                            miGet = tThis.GetMethod("get_" & mmX.Name, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                        Catch
                        End Try

                        ' One accessible accessor is enough. A property with a public getter and a
                        ' private setter is accepted.
                        If Not miGet Is Nothing Then
                            If miGet.IsPublic Or _
                               miGet.IsFamily Or _
                               miGet.IsFamilyOrAssembly _
                               Then
                                Return True
                            End If
                        End If

                        Try
                            miSet = tThis.GetMethod("set_" & mmX.Name, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                        Catch
                        End Try

                        If Not miSet Is Nothing Then
                            If miSet.IsPublic Or _
                               miSet.IsFamily Or _
                               miSet.IsFamilyOrAssembly _
                               Then
                                Return True
                            End If
                        End If

                        '------------------------------
                        '   If this is not public or protected, then we can not use it on a base call
                        '------------------------------
                        Return False

                    Case System.Reflection.MemberTypes.Event
                        miAdd = Nothing
                        miRemove = Nothing

                        '------------------------------
                        '   Need to wrap these in a try catch as the methods do not exist for MS Interfaces!
                        '------------------------------
                        Try
                            ' Events follow the same rule as properties, using the add_ and
                            ' remove_ accessors.
                            miAdd = tThis.GetMethod("add_" & mmX.Name, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)

                        Catch
                        End Try

                        If Not miAdd Is Nothing Then
                            If miAdd.IsPublic Or _
                                       miAdd.IsFamily Or _
                                       miAdd.IsFamilyOrAssembly _
                                       Then
                                Return True
                            End If
                        End If

                        Try
                            miRemove = tThis.GetMethod("remove_" & mmX.Name, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                        Catch
                        End Try
                        If Not miRemove Is Nothing Then
                            If miRemove.IsPublic Or _
                                      miRemove.IsFamily Or _
                                      miRemove.IsFamilyOrAssembly _
                                      Then
                                Return True
                            End If
                        End If

                        Return False

                End Select

                ' Fields, constructors, nested types and other member kinds pass unchanged, as do
                ' methods that passed the access check.
                Return True
            End Function

        End Class

#End Region

        ''' <summary>
        ''' Fixed integer indexes 0 to 3 for class, method, property and event entries.
        ''' </summary>
        Private Enum EMemberImageIndex As Integer
            emiClass = 0
            emiMethod = 1
            emiProperty = 2
            emiEvent = 3
        End Enum

    End Class

End Class
