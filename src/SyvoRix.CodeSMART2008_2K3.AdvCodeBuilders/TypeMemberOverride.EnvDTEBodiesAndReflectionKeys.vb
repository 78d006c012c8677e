' Generates the default body text for an overriding member, and builds the reflection keys, sort
' letters and display text used to list overridable base members. On the code-model side,
' GetBodyString writes a VB or C# body that calls the base member through MyBase or base. It takes
' the argument list from GetParamsString_Simple and the result variable's name from
' GetStdVariableName, which reads the shared m_oStdNames. On the reflection side, GetBaseMembers
' wraps each declared method, property and event of a base type in a CBaseMember and stores it in
' a Hashtable under that member's key. Both GetKey overloads join their parts with m_Sep and end
' with a caller-supplied parent key, so keys can be chained.
Imports EnvDTE
Imports VB = Microsoft.VisualBasic
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports System.Reflection
Imports MemberInfo = System.Reflection.MemberInfo
Imports SolvaRen


Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form


    Partial Private Class CGenerateCode


        Partial Private Class EnvDTEHelper

#Region " Outher Functions                                    "

            Public Shared Function GetBodyString(ByVal ceX As CodeElement, ByVal sRetType As String, ByVal LangType As ELanguageType) As String
                Dim sDefaultVal As String
                Dim sBody As String
                Dim bIsProperty As Boolean

                sDefaultVal = ""
                sBody = ""
                Try
                    ' A CodePropertyElement is accessed as a value, so it must not get parentheses
                    ' or arguments. The Try/Catch falls back to treating the element as a method.
                    bIsProperty = Not TryCast(ceX, CodeProperty) Is Nothing
                Catch
                    bIsProperty = False
                End Try

                ' Matching is case-insensitive after trimming, so "Void", "Sub" and "System.Void"
                ' all select the no-return shape. Type names not listed here, such as "Object" or
                ' a generic type, take Case Else.
                Select Case sRetType.Trim.ToLower()
                    Case "void", "sub", "system.void"
                        sDefaultVal = ""
                    Case "int", "byte", "decimal", "double", "long", "float", "short", "sbyte", "uint", "ushort", "ulong", "integer", "single", "system.int16", "system.int32", "system.int64", "system.decimal", "system.byte", "system.double", "system.sbyte", "system.single", "system.uint16", "system.uint32", "system.uint64"
                        sDefaultVal = "0"
                    Case "char", "system.char"
                        sDefaultVal = """""c"
                    Case "string", "system.string"
                        sDefaultVal = """"""
                    Case "bool", "boolean", "system.boolean"
                        sDefaultVal = "false"
                    Case Else
                        ' Only the length of sDefaultVal is used below. Empty means no return value;
                        ' anything else, even this single space, makes the body declare,
                        ' assign and return a value variable.
                        sDefaultVal = " " 'not void, so we return something...
                End Select

                Dim sValueName As String = ""
                ' Falls back to the plain name "Value" when no naming service is available or it
                ' returns a blank name.
                sValueName = GetStdVariableName("Value", sRetType.Trim(), LangType)
                If LangType = ELanguageType.eltVBasic Then
                    If sDefaultVal.Length > 0 Then
                        Dim aBufs() As String


                        aBufs = New String() {"Dim " + sValueName + " As " + sRetType.Trim() + _
                            System.Environment.NewLine + _
                            System.Environment.NewLine + S_TODO_VB + System.Environment.NewLine + sValueName, _
                            " = MyBase." + ceX.Name + VB.IIf(Not bIsProperty, "(" + GetParamsString_Simple(ceX, LangType) + ")", "").ToString(), _
                            System.Environment.NewLine, _
                            System.Environment.NewLine, _
                            "Return ", _
                            sValueName}

                        sBody = String.Concat(aBufs)
                    Else
                        Dim aBufs() As String
                        aBufs = New String() {S_TODO_VB + System.Environment.NewLine + _
                                              "MyBase." + ceX.Name + "(", _
                                                   GetParamsString_Simple(ceX, LangType), _
                                              ")"}
                        sBody = String.Concat(aBufs)
                    End If
                Else
                    If sDefaultVal.Length > 0 Then
                        Dim aBufs() As String
                        aBufs = New String() {sRetType.Trim() + " " + sValueName + ";" + System.Environment.NewLine + _
                                                  System.Environment.NewLine + S_TODO_CS + System.Environment.NewLine + sValueName, _
                                                   " = base." + ceX.Name + VB.IIf(Not bIsProperty, "(" + GetParamsString_Simple(ceX, LangType) + ");", ";").ToString() + _
                                                   System.Environment.NewLine, _
                                                   System.Environment.NewLine, _
                                                   "return " + sValueName + ";"}
                        sBody = String.Concat(aBufs)
                    Else
                        Dim aBufs() As String
                        aBufs = New String() {S_TODO_CS + System.Environment.NewLine + _
                                              "base." + ceX.Name + "(", _
                                                   GetParamsString_Simple(ceX, LangType), _
                                              ");"}
                        sBody = String.Concat(aBufs)
                    End If

                End If


                GetBodyString = sBody

            End Function

            ''' <summary>
            ''' Returns the comma-separated argument names to pass to the base call. For C#, each
            ''' name is prefixed with ref or out when needed. Only function and event-declaration
            ''' elements are parsed; any other element kind gives an empty string. Names come from
            ''' the parameter-name prototype, and modifiers come from the source text of each
            ''' parameter.
            ''' </summary>
            Private Shared Function GetParamsString_Simple(ByVal ceX As CodeElement, ByVal LangType As ELanguageType) As String


                Dim sVBDef As String
                sVBDef = ""

                Dim sArray1() As String
                Dim sArray2() As String
                Dim arr2() As String

                Dim ii As Integer

                Dim ep1 As EditPoint
                Dim p1 As CodeParameter


                sVBDef = ""
                Select Case ceX.Kind
                    Case EnvDTE.vsCMElement.vsCMElementFunction, EnvDTE.vsCMElement.vsCMElementEventsDeclaration
                        Dim cfX As CodeFunction

                        cfX = CType(ceX, CodeFunction)
                        ' The name prototype looks like "Foo(a, b)". The steps below cut
                        ' everything up to the first "(" and from the last ")", leaving "a, b".
                        sVBDef = cfX.Prototype(vsCMPrototype.vsCMPrototypeParamNames)


                        sVBDef = sVBDef.Trim()
                        Dim ii1 As Integer

                        ii1 = sVBDef.IndexOf("("c)
                        ' The test is "> 0", so a "(" at index 0, or no "(" at all, leaves the
                        ' text uncut.
                        If ii1 > 0 Then
                            sVBDef = sVBDef.Substring(ii1 + 1)
                        End If
                        ' A parameterless prototype leaves just ")" after the first cut, and this
                        ' branch turns it into an empty list.
                        If Not sVBDef.Trim().Equals(")") Then
                            ii1 = sVBDef.LastIndexOf(")"c)
                            If ii1 > 0 Then
                                sVBDef = sVBDef.Substring(0, ii1)
                            End If
                        Else
                            sVBDef = ""
                        End If
                        sVBDef = sVBDef.Trim()

                        ' An empty string still splits into one empty entry. That entry is skipped
                        ' later by the length check. Entries are not trimmed, so any spaces from
                        ' the prototype are kept.
                        sArray1 = sVBDef.Split(","c)


                        ' The type prototype is parsed the same way, giving one type entry per
                        ' parameter. These entries are only a fallback for the source text read
                        ' below.
                        sVBDef = cfX.Prototype(vsCMPrototype.vsCMPrototypeParamTypes)
                        sVBDef = sVBDef.Trim()

                        ii1 = sVBDef.IndexOf("("c)
                        If ii1 > 0 Then
                            sVBDef = sVBDef.Substring(ii1 + 1)
                        End If

                        If Not sVBDef.Trim().Equals(")") Then
                            ii1 = sVBDef.LastIndexOf(")"c)
                            If ii1 > 0 Then
                                sVBDef = sVBDef.Substring(0, ii1)
                            End If
                        Else
                            sVBDef = ""
                        End If

                        sVBDef = sVBDef.Trim()
                        sArray2 = sVBDef.Split(","c)

                        Try
                            ' Assigning an array copies only the reference, so arr2 and sArray2
                            ' are the same array. If an exception stops the loop partway, entries
                            ' already overwritten stay overwritten even after the Catch.
                            arr2 = sArray2

                            ' An edit point positioned at each parameter reads that parameter's
                            ' full source text, for example "ref int x". The prototype alone does
                            ' not reliably show ref or out.
                            ep1 = cfX.StartPoint.CreateEditPoint()

                            ' The Parameters collection is 1-based, while arr2 is 0-based, hence
                            ' ii - 1. If there are more parameters than split entries, the index
                            ' goes out of range and the Catch keeps what was read so far.
                            For ii = 1 To cfX.Parameters.Count
                                p1 = cfX.Parameters.Item(ii)
                                ep1.MoveToLineAndOffset(p1.StartPoint.Line, p1.StartPoint.LineCharOffset)
                                arr2(ii - 1) = ep1.GetText(p1.EndPoint)
                            Next
                        Catch ex As Exception
                            arr2 = sArray2
                        Finally
                            ep1 = Nothing
                        End Try

                        sVBDef = ""
                        If sArray1.GetLength(0) > 0 Then

                            For ii = 0 To sArray1.GetLength(0) - 1
                                If sArray1(ii).Trim().Length > 0 Then

                                    ' VB passes ByRef arguments without marking them at the call
                                    ' site, so the names are appended unchanged.
                                    If (LangType = ELanguageType.eltVBasic) Then
                                        sVBDef = sVBDef + sArray1(ii) + ", "
                                    Else
                                        ' arr2 is read at the same index as sArray1, so both
                                        ' lists must hold one entry per parameter in the same
                                        ' order. Only a leading "ref " or "out " is carried into
                                        ' the C# call.
                                        If arr2(ii).StartsWith("ref ") Then
                                            sVBDef = sVBDef + "ref " + sArray1(ii) + ", "
                                        ElseIf arr2(ii).StartsWith("out ") Then
                                            sVBDef = sVBDef + "out " + sArray1(ii) + ", "
                                        Else
                                            sVBDef = sVBDef + sArray1(ii) + ", "
                                        End If
                                    End If

                                End If
                            Next

                        Else
                            sVBDef = ""
                        End If

                        ' Removes the trailing ", ". For example, "a, ref b, " becomes "a, ref b".
                        ' An empty result stays empty.
                        If sVBDef.Length > 2 Then
                            sVBDef = sVBDef.Substring(0, sVBDef.Length - 2)
                        End If
                End Select

                GetParamsString_Simple = sVBDef

            End Function


            ''' <summary>
            ''' Asks the shared naming service for a standard variable name for the given type and
            ''' language. The return value is preset to Name, so it is kept when the service is
            ''' absent or returns only whitespace.
            ''' </summary>
            Friend Shared Function GetStdVariableName(ByVal Name As String, ByVal TypeName As String, ByVal LangType As ELanguageType) As String

                Dim sRet As String
                Dim eFTP As SolvaRen.EFileType

                sRet = Name
                GetStdVariableName = sRet


                If Not m_oStdNames Is Nothing Then
                    ' Maps the language enum onto the file-type enum that the naming service
                    ' expects.
                    If (LangType = ELanguageType.eltVBasic) Then
                        eFTP = EFileType.EFile_Basic
                    ElseIf (LangType = ELanguageType.eltCSharp) Then
                        eFTP = EFileType.EFile_CSharp
                    End If

                    sRet = m_oStdNames.GetStdVariableName(Name, TypeName, 0, eFTP)
                End If

                If sRet.Trim().Length > 0 Then
                    GetStdVariableName = sRet
                End If

            End Function

            ''' <summary>
            ''' Replaces every occurrence of "System.Void" with the C# keyword "void" and trims the
            ''' result. Any other text passes through unchanged.
            ''' </summary>
            Private Shared Function GetCSType(ByVal CSharpType As String) As String

                Dim sRet As String

                sRet = ""
                sRet = CSharpType.Replace("System.Void", "void").Trim()
                GetCSType = sRet


            End Function

            ''' <summary>
            ''' Maps a C# keyword type to its VB spelling. The match is case-sensitive, apart from
            ''' the three listed spellings of void. Unmatched text, such as "List&lt;int&gt;" or
            ''' "System.String", is returned trimmed but otherwise unchanged. Types without a plain
            ''' VB keyword in this table map to their System names.
            ''' </summary>
            Private Shared Function GetVBType(ByVal CSharpType As String) As String
                Dim sRet As String

                sRet = ""

                sRet = CSharpType.Trim()

                Select Case sRet
                    Case "void", "Void", "System.Void"
                        sRet = "Sub"
                    Case "int"
                        sRet = "Integer"
                    Case "object"
                        sRet = "Object"
                    Case "bool"
                        sRet = "Boolean"
                    Case "byte"
                        sRet = "Byte"
                    Case "char"
                        sRet = "Char"
                    Case "decimal"
                        sRet = "Decimal"
                    Case "double"
                        sRet = "Double"
                    Case "long"
                        sRet = "Long"
                    Case "short"
                        sRet = "Short"
                    Case "string"
                        sRet = "String"
                    Case "float"
                        sRet = "single"
                    Case "sbyte"
                        sRet = "System.SByte"
                    Case "ushort"
                        sRet = "System.UInt16"
                    Case "uint"
                        sRet = "System.UInt32"
                    Case "ulong"
                        sRet = "System.UInt64"

                End Select

                GetVBType = sRet


            End Function


            ''' <summary>
            ''' Rewrites one C# parameter, at index i, into VB form. A ref or out modifier is
            ''' removed from the type and becomes "ByRef " before the name, and "[]" moves from the
            ''' type to the name as "()". For example, type "ref int[]" with name "x" ends as type "
            ''' int" and name "ByRef x()". The Substring keeps the space after the keyword.
            ''' </summary>
            Private Shared Sub ModifyIfNecessary(ByRef aNames() As String, ByRef aTypes() As String, ByVal i As Integer)
                Dim j As Integer
                j = aTypes(i).IndexOf("ref ")
                If j >= 0 Then
                    aTypes(i) = aTypes(i).Substring(j + 3)
                    aNames(i) = "ByRef " + aNames(i)
                End If
                j = aTypes(i).IndexOf("out ")
                If j >= 0 Then
                    aTypes(i) = aTypes(i).Substring(j + 3)
                    aNames(i) = "ByRef " + aNames(i)
                End If
                j = aTypes(i).IndexOf("[]")
                ' The test is "> 0", so a type that begins with "[]" is left as it is.
                If j > 0 Then
                    aTypes(i) = aTypes(i).Replace("[]", "")
                    aNames(i) = aNames(i) + "()"
                End If

            End Sub


#End Region 'outher related code

        End Class


        Partial Private Class ReflectionHelper
            ''' <summary>
            ''' Separator placed between the parts of every key built in this class.
            ''' </summary>
            Private Const m_Sep As String = "___"
            ''' <summary>
            ''' A type's key is its full name, then the separator, then the parent key. For example,
            ''' "System.Windows.Forms.Control___P" for the parent key "P".
            ''' </summary>
            Public Shared Function GetKey(ByVal tpX As System.Type, ByVal ParentKey As String) As String
                Dim sRet As String


                sRet = tpX.FullName + m_Sep + ParentKey


                GetKey = sRet
            End Function

            ''' <summary>
            ''' Methods qualify when they are virtual, instance and not final. Properties and events
            ''' are judged by their first accessor found.
            ''' </summary>
            Public Shared Function CanBeOverriden(ByVal mmX As MemberInfo) As Boolean
                Dim bRet As Boolean
                bRet = False
                Select Case mmX.MemberType
                    Case System.Reflection.MemberTypes.Method
                        Dim miX As MethodInfo

                        miX = mmX
                        ' IsFinal excludes members that are already sealed overrides, and also
                        ' non-virtual interface implementations, which are virtual but final.
                        Return miX.IsVirtual And Not miX.IsStatic And Not miX.IsFinal
                    Case System.Reflection.MemberTypes.Property
                        Dim piX As PropertyInfo
                        piX = mmX

                        If Not (piX.CanRead Or piX.CanWrite) Then
                            Return False
                        End If


                        Dim miGet As MethodInfo
                        Dim miSet As MethodInfo

                        miGet = Nothing
                        miSet = Nothing


                        Try
                            ' GetMethod finds public and non-public methods here and throws
                            ' AmbiguousMatchException when several share the name, as
                            ' overloaded indexers do. The Catch treats that as not found. The
                            ' getter decides when it is found; the setter is used only when no
                            ' getter is.
                            miGet = piX.DeclaringType.GetMethod("get_" + piX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                            miGet = Nothing

                        End Try


                        If Not miGet Is Nothing Then
                            ' BindingFlags.Static is included so that a static accessor is still
                            ' found. The IsStatic check then rejects it.
                            Return miGet.IsVirtual And Not miGet.IsStatic And Not miGet.IsFinal
                        End If


                        Try
                            miSet = piX.DeclaringType.GetMethod("set_" + piX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                            miSet = Nothing
                        End Try

                        If Not miSet Is Nothing Then
                            Return miSet.IsVirtual And Not miSet.IsStatic And Not miSet.IsFinal
                        End If

                        Return False

                    Case System.Reflection.MemberTypes.Event
                        Dim eiX As EventInfo
                        eiX = mmX

                        Dim miAdd As MethodInfo
                        Dim miRemove As MethodInfo


                        Try
                            ' Events follow the same rule as properties. The add accessor decides
                            ' if it is found, otherwise the remove accessor, and a lookup failure
                            ' counts as not found.
                            miAdd = eiX.DeclaringType.GetMethod("add_" + eiX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                            miAdd = Nothing

                        End Try


                        If Not miAdd Is Nothing Then
                            Return miAdd.IsVirtual And Not miAdd.IsStatic And Not miAdd.IsFinal
                        End If



                        Try
                            miRemove = eiX.DeclaringType.GetMethod("remove_" + eiX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                            miRemove = Nothing
                        End Try

                        If Not miRemove Is Nothing Then
                            Return miRemove.IsVirtual And Not miRemove.IsStatic And Not miRemove.IsFinal
                        End If

                        Return False

                    ' Any other member type, including constructors and fields, is reported as
                    ' True.
                    Case Else  'fields, delegates

                        Return True

                End Select

            End Function


            ''' <summary>
            ''' Returns True when the base type declares another method with the same name but a
            ''' different handle, for example Foo() alongside Foo(Integer). The check runs only when
            ''' the shared language is VB. Overloads declared further up the hierarchy are not seen
            ''' because of DeclaredOnly.
            ''' </summary>
            Public Shared Function HasOverloads(ByVal oMember As MemberInfo, ByVal tpBase As Type) As Boolean
                Dim mminfoX() As MemberInfo
                Dim bFK As BindingFlags
                Dim bRet As Boolean
                Dim ii As Integer

                Dim miT As MethodInfo
                Dim miS As MethodInfo
                Dim mmS As MemberInfo

                bRet = False
                Try
                    If mm_LangType <> ELanguageType.eltVBasic Then
                        Return bRet
                    End If
                    ' This conversion throws for property and event members, and the Catch then
                    ' returns False, so only methods are checked.
                    miT = oMember
                    If (miT Is Nothing) Then
                        Return bRet
                    End If
                    'currently will work only for VB
                Catch
                    Return bRet
                End Try

                bFK = BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
                mminfoX = tpBase.FindMembers(MemberTypes.Method Or _
                                             MemberTypes.Property Or _
                                             MemberTypes.Event, bFK, Nothing, tpBase)

                If mminfoX.GetLength(0) > 0 Then
                    For ii = 0 To mminfoX.GetLength(0) - 1
                        mmS = mminfoX(ii)

                        Try
                            If mmS.Name = oMember.Name Then
                                ' Same-named properties or events fail this conversion. The empty
                                ' Catch skips them. When oMember itself is declared on tpBase, its
                                ' own hash matches and it is not counted.
                                miS = mmS
                                If miS.MethodHandle.GetHashCode() <> miT.MethodHandle.GetHashCode() Then
                                    bRet = True
                                    Exit For
                                End If
                            End If
                        Catch
                        End Try

                    Next

                End If
                HasOverloads = bRet

            End Function

            ''' <summary>
            ''' Lists the members that tpBase declares itself and that pass MemberInfoFilter. Each
            ''' one is wrapped in a CBaseMember initialised with the type and sBaseKey. When nothing
            ''' is found the result is Nothing, not an empty table, so callers must test for
            ''' Nothing.
            ''' </summary>
            Public Shared Function GetBaseMembers(ByVal tpBase As System.Type, ByVal sBaseKey As String, ByVal bParentIsInterface As Boolean) As System.Collections.Hashtable
                Dim bFK As BindingFlags
                Dim mminfoX() As MemberInfo
                bFK = BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

                mminfoX = tpBase.FindMembers(MemberTypes.Method Or _
                                             MemberTypes.Property Or _
                                             MemberTypes.Event, bFK, AddressOf MemberInfoFilter, tpBase)


                Dim mmX As MemberInfo
                Dim mmY As CBaseMember
                Dim hsRet As Hashtable
                Dim ii As Integer

                If mminfoX Is Nothing Then
                    Return Nothing
                End If

                If mminfoX.GetLength(0) = 0 Then
                    Return Nothing
                End If

                hsRet = New Hashtable()
                For ii = 0 To mminfoX.GetLength(0) - 1
                    mmX = mminfoX(ii)

                    mmY = New CBaseMember()
                    mmY.InitInfo(mmX, tpBase, sBaseKey)
                    Try
                        ' Hashtable.Add throws on a duplicate key, so the first member with a
                        ' given key is kept and later ones are dropped.
                        hsRet.Add(mmY.Key, mmY)
                    Catch ex As Exception
                        'already found key - do not add
                    End Try
                Next

                GetBaseMembers = hsRet

            End Function

            Public Shared Function GetControlLetter(ByVal tpX As System.Type) As String
                Dim tpY As Type

                tpY = tpX

                ' The letters act as sort prefixes: classes, then interfaces, then value
                ' types, then the rest. An enum is also a value type, so it is checked first.
                If tpY.IsClass Then
                    Return "a"
                End If


                If tpY.IsInterface Then
                    Return "b"
                End If

                If tpY.IsEnum Then
                    Return "d"
                End If

                If tpY.IsValueType Then
                    Return "c"
                End If

                Return "k"
            End Function

            ''' <summary>
            ''' The member letters m, n and o sort after every type letter from the other overload,
            ''' and other member kinds get "z" so they sort last.
            ''' </summary>
            Public Shared Function GetControlLetter(ByVal mmX As MemberInfo) As String
                Select Case mmX.MemberType
                    Case System.Reflection.MemberTypes.Method
                        Return "m"

                    Case System.Reflection.MemberTypes.Property
                        Return "n"

                    Case System.Reflection.MemberTypes.Event
                        Return "o"

                    Case Else
                        Return "z"
                End Select
            End Function

            ''' <summary>
            ''' A member's key is GetName, separator, a middle part, separator, the declaring type's
            ''' short name, separator, the parent key. Methods use their parameter types as the
            ''' middle part, so overloads get distinct keys. For a property Text on Control with
            ''' parent key P, the key is "&lt;name&gt;___Text___Control___P".
            ''' </summary>
            Public Shared Function GetKey(ByVal mmX As MemberInfo, ByVal ParentKey As String) As String
                Dim sRet As String
                sRet = ""
                Dim miX As MethodInfo
                Select Case mmX.MemberType
                    Case System.Reflection.MemberTypes.Method
                        miX = mmX
                        sRet = GetParamTypes(miX)


                    Case System.Reflection.MemberTypes.Property
                        sRet = mmX.Name

                    Case System.Reflection.MemberTypes.Event
                        sRet = mmX.Name

                End Select

                ' Member kinds other than method, property and event leave the middle part empty,
                ' which gives two separators in a row.
                sRet = GetName(mmX) + m_Sep + sRet + m_Sep + mmX.DeclaringType.Name + m_Sep + ParentKey

                GetKey = sRet

            End Function


            ''' <summary>
            ''' Without UseFullName, the short type name without its namespace is returned.
            ''' </summary>
            Public Shared Function GetText(ByVal tpX As System.Type, Optional ByVal UseFullName As Boolean = False) As String

                If UseFullName Then
                    Return TypeName(tpX.FullName)
                Else
                    Return tpX.Name()
                End If

            End Function

            ''' <summary>
            ''' Display text for a member: methods show their parameter types in parentheses, while
            ''' properties and events show empty parentheses. Any other member kind falls through
            ''' the Select without a Return, so the function returns Nothing.
            ''' </summary>
            Public Shared Function GetText(ByVal mmX As MemberInfo) As String
                Dim sRetType As String
                Dim sRet As String

                sRet = ""
                sRet = GetName(mmX)
                Select Case mmX.MemberType
                    Case System.Reflection.MemberTypes.Method
                        sRetType = "("
                        sRetType = sRetType + GetParamTypes(mmX)
                        sRetType = sRetType + ")"
                        Return sRet + sRetType

                    Case System.Reflection.MemberTypes.Property
                        Return sRet + "()"

                    Case System.Reflection.MemberTypes.Event
                        Return sRet + "()"

                End Select

            End Function

        End Class  'reflectionhelper

    End Class

End Class
