' Reflection helpers that turn a base type's declared events, methods and properties into data and
' source text for generating overrides. GetBaseMembers collects the members into a Hashtable of
' CBaseMember items keyed by GetKey, and GetControlLetter and GetText give per-type and per-member
' letters and display strings. GetFullBody builds one overriding member by joining pieces from
' GetTheXMLComment, GetAccessString, GetModifierString, GetName, GetParamsString,
' GetReturnTypeString and GetBodyString, in Visual Basic or C# syntax. Several helpers read shared
' fields of the enclosing classes: mm_LangType gates HasOverloads, mm_bUseXMLComments gates the
' XML comment, and m_Sep joins key parts.
Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports VsWebSite

Imports System.ComponentModel
Imports System.Reflection

Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility
Imports AxCsNamingStandardsNet.AxtIop


Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

#Region "Class CGenerateCode"

    Private Partial Class CGenerateCode

#Region "Class ReflectionHelper"

        Private Partial Class ReflectionHelper


            ''' <summary>
            ''' Reports True when tpBase declares another method with the same name as oMember.
            ''' Example: if tpBase declares Foo() and Foo(Integer), asking about Foo() finds
            ''' Foo(Integer) with a different handle and returns True. With a single Foo, the only
            ''' name match is the method itself, so the result is False.
            ''' </summary>
            Public Shared Function HasOverloads(ByVal oMember As MemberInfo, _
                                                ByVal tpBase As Type) As Boolean
                Dim bResult As Boolean = False
                Dim oTemp As MethodInfo
                Try
                    ' Only Visual Basic needs the Overloads keyword, so for any other language in
                    ' mm_LangType the check is skipped and False is returned.
                    If Not (mm_LangType = ELanguageType.eltVBasic) Then
                        Return False
                    End If

                    ' A PropertyInfo, EventInfo or ConstructorInfo cannot be cast to MethodInfo,
                    ' so the cast throws and the Catch returns False; only real methods reach the
                    ' search.
                    oTemp = CType(oMember, MethodInfo)

                    If (oTemp Is Nothing) Then
                        Return False
                    End If
                Catch
                    Return False
                End Try

                ' DeclaredOnly limits the search to members declared on tpBase itself, including
                ' static and non-public ones; inherited overloads are not counted.
                Dim oFlags As BindingFlags
                oFlags = ( _
                            BindingFlags.DeclaredOnly Or _
                            BindingFlags.Instance Or _
                            BindingFlags.Static Or _
                            BindingFlags.Public Or _
                            BindingFlags.NonPublic)

                Dim oMemTypes As MemberTypes
                oMemTypes = (MemberTypes.Event Or MemberTypes.Method Or MemberTypes.Property)

                Dim oMembers() As MemberInfo
                ' A Nothing filter makes FindMembers return every event, method and property that
                ' matches the flags, with no further filtering.
                oMembers = tpBase.FindMembers(oMemTypes, oFlags, Nothing, tpBase)

                If (oMembers.GetLength(0) > 0) Then

                    Dim oCandidate As MemberInfo
                    For index As Integer = 0 To (oMembers.GetLength(0) - 1)
                        oCandidate = oMembers(index)

                        Try
                            ' Names are compared case-sensitively, so in a base type written in
                            ' C#, Foo and foo are not treated as overloads of each other.
                            If (oCandidate.Name = oMember.Name) Then
                                ' Different method handles mean a different method with the same
                                ' name. A property or event with that name fails the cast, and the
                                ' empty Catch skips it.
                                If (CType(oCandidate, MethodInfo).MethodHandle.GetHashCode() <> oTemp.MethodHandle.GetHashCode()) Then
                                    Return True
                                End If
                            End If

                        Catch
                        End Try

                    Next

                    ' Every same-name candidate turned out to be oMember itself.
                    Return False
                End If

                Return bResult

            End Function

            ''' <summary>
            ''' Returns Nothing rather than an empty table when no member passes MemberInfoFilter,
            ''' so callers must test for Nothing before use. Each item is keyed by its own Key, and
            ''' sBaseKey is passed on so that keys from different base types stay distinct.
            ''' </summary>
            Public Shared Function GetBaseMembers(ByVal tpBase As Type, _
                                                  ByVal sBaseKey As String, _
                                                  ByVal bParentIsInterface As Boolean) As Hashtable

                Dim oFlags As BindingFlags
                oFlags = ( _
                            BindingFlags.DeclaredOnly Or _
                            BindingFlags.Instance Or _
                            BindingFlags.Static Or _
                            BindingFlags.Public Or _
                            BindingFlags.NonPublic)

                Dim oMemTypes As MemberTypes
                oMemTypes = (MemberTypes.Event Or MemberTypes.Method Or MemberTypes.Property)

                Dim oMembers() As MemberInfo
                ' MemberInfoFilter receives tpBase as its filter criteria and decides which of the
                ' declared members are kept.
                oMembers = tpBase.FindMembers(oMemTypes, oFlags, AddressOf MemberInfoFilter, tpBase)

                If oMembers Is Nothing Then
                    Return Nothing
                End If

                If (oMembers.GetLength(0) = 0) Then
                    Return Nothing
                End If

                Dim oItems As Hashtable
                oItems = New Hashtable


                Dim oMember As MemberInfo
                Dim oItem As CBaseMember
                For index As Integer = 0 To (oMembers.GetLength(0) - 1)
                    oMember = oMembers(index)

                    ' InitInfo must run before Key is read, because it records the member, the
                    ' base type and the parent key from which the key is built.
                    oItem = New CBaseMember
                    oItem.InitInfo(oMember, tpBase, sBaseKey)

                    ' Hashtable.Add throws on a duplicate key; the empty Catch keeps the first
                    ' item with that key and drops later ones.
                    Try
                        oItems.Add(oItem.Key, oItem)

                    Catch
                    End Try

                Next

                Return oItems

            End Function

            ''' <summary>
            ''' Maps a type's kind to a single letter.
            ''' </summary>
            Public Shared Function GetControlLetter(ByVal tpX As Type) As String

                With tpX

                    If .IsClass Then : Return "a"
                    ElseIf .IsInterface Then : Return "b"
                    ' IsEnum is tested before IsValueType because an enum is also a value type; in
                    ' the other order every enum would get "c".
                    ElseIf .IsEnum Then : Return "d"
                    ElseIf .IsValueType Then : Return "c"
                    Else
                        ' Reached by types that are none of class, interface, enum or value type.
                        Return "k"
                    End If

                End With

            End Function

            ''' <summary>
            ''' Maps a member's kind to a single letter, with "z" for any kind other than method,
            ''' property or event.
            ''' </summary>
            Public Shared Function GetControlLetter(ByVal mmX As MemberInfo) As String

                Select Case (mmX.MemberType)
                    Case (MemberTypes.Method) : Return "m"
                    Case (MemberTypes.Property) : Return "n"
                    Case (MemberTypes.Event) : Return "o"
                    Case Else
                        Return "z"

                End Select

            End Function

            ''' <summary>
            ''' Builds the composite key used by GetBaseMembers: the name from GetName, a
            ''' kind-specific part, the declaring type's name and ParentKey, joined by m_Sep.
            ''' </summary>
            Public Shared Function GetKey(ByVal mmX As MemberInfo, _
                                          ByVal ParentKey As String) As String

                Dim sItemKey As String = ""

                Select Case (mmX.MemberType)
                    ' For methods the middle part is the parameter type list, so overloads with
                    ' the same name still get distinct keys.
                    Case (MemberTypes.Method) : sItemKey = GetParamTypes(CType(mmX, MethodInfo))
                    ' Properties and events cannot overload by name here, so their own name fills
                    ' the middle part. Other member kinds leave it empty.
                    Case (MemberTypes.Property) : sItemKey = mmX.Name

                    Case (MemberTypes.Event) : sItemKey = mmX.Name

                End Select

                ' Including ParentKey keeps equal members reached through different base keys from
                ' colliding in the same table.
                sItemKey = GetName(mmX) & m_Sep & sItemKey & m_Sep & mmX.DeclaringType.Name & m_Sep & ParentKey

                Return sItemKey

            End Function

            ''' <summary>
            ''' UseFullName passes the namespace-qualified name through TypeName; otherwise the
            ''' plain Type.Name is returned.
            ''' </summary>
            Public Shared Function GetText(ByVal tpX As Type, Optional ByVal UseFullName As Boolean = False) As String

                If UseFullName Then
                    Return TypeName(tpX.FullName)
                Else
                    Return tpX.Name
                End If
            End Function

            ''' <summary>
            ''' Builds the display text for a member. Methods show their parameter types in
            ''' parentheses, while properties and events always get an empty "()" pair, even indexed
            ''' properties.
            ''' </summary>
            Shared Function GetText(ByVal mmX As MemberInfo) As String

                Dim sItemText As String = ""
                sItemText = GetName(mmX)

                Select Case (mmX.MemberType)
                    Case (MemberTypes.Method) : Return sItemText & "(" & GetParamTypes(CType(mmX, MethodInfo)) & ")"
                    Case (MemberTypes.Property) : Return sItemText & "()"

                    Case (MemberTypes.Event) : Return sItemText & "()"
                    Case Else
                        Return sItemText

                End Select

            End Function

            ''' <summary>
            ''' Generates the full source text of an overriding member in Visual Basic or C#. It
            ''' returns "" when the CBaseMember gives no MemberInfo, and also for member kinds or
            ''' property shapes that no branch covers.
            ''' </summary>
            Shared Function GetFullBody(ByVal oMember As CBaseMember, _
                                        ByVal sKey As String, _
                                        ByVal sParentKey As String, _
                                        ByVal LangType As ELanguageType) As String

                Dim sCode As String = ""
                Dim rmX As MemberInfo = Nothing

                ' Reading AsMemberInfo may throw; the failure leaves rmX as Nothing, and the next
                ' check returns "".
                Try
                    rmX = oMember.AsMemberInfo
                Catch
                End Try

                If rmX Is Nothing Then
                    Return ""
                End If

                ' Each piece is computed once up front. An empty piece, such as the XML comment
                ' when XML comments are off, simply drops out of the joined text.
                Dim sXmlComment As String = GetTheXMLComment(rmX, LangType)
                Dim sAccess As String = GetAccessString(rmX, LangType)
                Dim sModifier As String = GetModifierString(oMember, LangType)
                Dim sName As String = GetName(rmX)
                Dim sParams As String = GetParamsString(rmX, LangType)
                ' Names and keywords are joined with no separator, so the space after the return
                ' type keeps "Sub Foo" or "void Foo" from running together.
                Dim sReturnType As String = GetReturnTypeString(rmX, LangType) & " "  '// MUST have trailing space
                Dim sBody As String = GetBodyString(rmX, LangType)

                If (LangType = ELanguageType.eltVBasic) Then
                    Select Case (rmX.MemberType)
                        Case MemberTypes.Method, MemberTypes.Event
                            ' GetVBType turns a void return into "Sub", and GetReturnTypeString
                            ' gives events "Sub", so this test picks the Sub form for both.
                            ' Example: a Public virtual void method Foo with no overloads yields
                            ' "Public Overrides Sub Foo(...)", then the body and "End Sub".
                            If (sReturnType.Trim().Equals("Sub")) Then
                                sCode = _
                                        sXmlComment & _
                                        sAccess & sModifier & _
                                        sReturnType & sName & "(" & sParams & ")" & System.Environment.NewLine & _
                                        sBody & System.Environment.NewLine & _
                                        "End Sub"
                            Else
                                ' Any other return type becomes a Function whose type follows " As
                                ' ".
                                sCode = _
                                sXmlComment & _
                                        sAccess & sModifier & _
                                        "Function " & sName & "(" & sParams & ")" & " As " & sReturnType & System.Environment.NewLine & _
                                        sBody & System.Environment.NewLine & _
                                        "End Function"

                            End If

                        ' A property's Visual Basic shape depends on which accessors exist; a
                        ' property with neither accessor matches no branch and gives "".
                        Case (MemberTypes.Property)

                            Dim oPropInfo As PropertyInfo
                            oPropInfo = CType(rmX, PropertyInfo)

                            ' A read-write property gets the body in Get and an empty Set whose
                            ' Value parameter has the property's type.
                            If (oPropInfo.CanRead And oPropInfo.CanWrite) Then
                                sCode = _
                                         sXmlComment & _
                                         sAccess & sModifier & _
                                         "Property " & sName & "(" & sParams & ") As " & sReturnType & System.Environment.NewLine & _
                                         "Get" & System.Environment.NewLine & _
                                         sBody & System.Environment.NewLine & _
                                         "End Get" & System.Environment.NewLine & _
                                         "Set (Value As " & sReturnType & ")" & System.Environment.NewLine & System.Environment.NewLine & _
                                         "End Set" & System.Environment.NewLine & _
                                         "End Property"

                            ElseIf (oPropInfo.CanRead) Then

                                ' Only a getter exists, so the ReadOnly keyword is required and no
                                ' Set block is written.
                                sCode = _
                                         sXmlComment & _
                                         sAccess & sModifier & _
                                         "ReadOnly Property " & sName & "(" & sParams & ") As " & sReturnType & System.Environment.NewLine & _
                                         "Get" & System.Environment.NewLine & _
                                         sBody & System.Environment.NewLine & _
                                         "End Get" & System.Environment.NewLine & _
                                         "End Property"

                            ElseIf (oPropInfo.CanWrite) Then

                                ' Only a setter exists, so WriteOnly is written and the Set block
                                ' is left empty, without the generated body.
                                sCode = _
                                         sXmlComment & _
                                         sAccess & sModifier & _
                                         "WriteOnly Property " & sName & "(" & sParams & ") As " & sReturnType & System.Environment.NewLine & _
                                         "Set (Value As " & sReturnType & ")" & System.Environment.NewLine & System.Environment.NewLine & _
                                         "End Set" & System.Environment.NewLine & _
                                         "End Property"

                            End If

                    End Select

                Else
                    ' Any language other than Visual Basic takes the C# syntax below.
                    Select Case (rmX.MemberType)
                        Case MemberTypes.Method, MemberTypes.Event

                            ' For C# the return type (void for events) comes first, and the body
                            ' is placed in braces.
                            sCode = _
                               sXmlComment & _
                               sAccess & sModifier & _
                               sReturnType & sName & "(" & sParams & ")" & System.Environment.NewLine & _
                               "{" & System.Environment.NewLine & _
                               sBody & System.Environment.NewLine & _
                               "}"


                        Case (MemberTypes.Property)

                            Dim oPropInfo As PropertyInfo
                            oPropInfo = CType(rmX, PropertyInfo)

                            ' The C# property has no parameter list. IIf evaluates both arguments,
                            ' but both are plain strings, so each accessor block is added or left
                            ' out depending on CanRead and CanWrite. The get block holds the body
                            ' and the set block is empty.
                            sCode = _
                                sXmlComment & _
                                sAccess & sModifier & _
                                sReturnType & sName & System.Environment.NewLine & _
                                "{" & System.Environment.NewLine & _
                                         IIf(oPropInfo.CanRead, "get" & System.Environment.NewLine & _
                                        "{" & System.Environment.NewLine & _
                                        sBody & System.Environment.NewLine & _
                                        "}" & System.Environment.NewLine, "").ToString() & _
                                         IIf(oPropInfo.CanWrite, "set" & System.Environment.NewLine & _
                                                "{" & System.Environment.NewLine & "}" & System.Environment.NewLine, "").ToString & "}"

                    End Select

                End If

                Return sCode

            End Function

            ''' <summary>
            ''' Converts a reflection type to the type text that GetFullBody and GetReturnTypeString
            ''' write for Visual Basic.
            ''' </summary>
            Private Shared Function GetVBType(ByVal oType As Type) As String

                Dim sReturnType As String = ""

                ' Type.Name has no namespace, so the cases below match only on the bare name.
                sReturnType = oType.Name().Trim

                Select Case (sReturnType)
                    ' The value "Sub" is the marker GetFullBody tests to choose a Sub instead of a
                    ' Function.
                    Case "void", "Void", "System.Void" : sReturnType = "Sub"
                    Case ("int") : sReturnType = "Integer"
                    Case ("object") : sReturnType = "Object"
                    Case ("bool") : sReturnType = "Boolean"
                    Case ("byte") : sReturnType = "Byte"
                    Case ("char") : sReturnType = "Char"
                    Case ("decimal") : sReturnType = "Decimal"
                    Case ("double") : sReturnType = "Double"
                    Case ("long") : sReturnType = "Long"
                    Case ("short") : sReturnType = "Short"
                    Case ("string") : sReturnType = "String"
                    Case ("float") : sReturnType = "single"
                    Case ("sbyte") : sReturnType = "System.SByte"
                    Case ("ushort") : sReturnType = "System.UInt16"
                    Case ("uint") : sReturnType = "System.UInt32"
                    Case ("ulong") : sReturnType = "System.UInt64"
                    ' Every name not listed falls back to TypeName applied to the full name.
                    Case Else : sReturnType = TypeName(oType.FullName)

                End Select

                Return sReturnType

            End Function

            ''' <summary>
            ''' Returns an XML doc comment naming the declaring type, or "" when XML comments are
            ''' off or the declaring type cannot be read.
            ''' </summary>
            Private Shared Function GetTheXMLComment(ByVal mmX As MemberInfo, _
                                                     ByVal LangType As ELanguageType) As String

                Dim sComment As String = ""

                If mm_bUseXMLComments Then
                    Dim tpBase As Type = Nothing

                    Try
                        tpBase = mmX.DeclaringType()
                    Catch
                    End Try

                    If tpBase Is Nothing Then Return ""

                    ' Properties and other members differ only in the wording of the summary; the
                    ' last argument asks for Visual Basic comment syntax when the language is
                    ' Visual Basic.
                    If (mmX.MemberType = MemberTypes.Property) Then ' <---- get/set for properties
                        sComment = Globals.Utils.GetXmlComment("Overrides the corresponding property from the " & tpBase.FullName() & " base type.", "", LangType = ELanguageType.eltVBasic)
                    Else
                        sComment = Globals.Utils.GetXmlComment("Overrides the corresponding method from the " & tpBase.FullName() & " base type.", "", LangType = ELanguageType.eltVBasic)
                    End If
                End If

                Return sComment

            End Function

            ''' <summary>
            ''' Returns the access keyword with a trailing space. Properties and events take the
            ''' access of an accessor method, found by name and checked through the Method branch of
            ''' a recursive call.
            ''' </summary>
            Private Shared Function GetAccessString(ByVal mmX As MemberInfo, _
                                                    ByVal LangType As ELanguageType) As String

                If (LangType = ELanguageType.eltVBasic) Then
                    Select Case (mmX.MemberType)
                        Case (MemberTypes.Method)
                            Dim oTemp As MethodInfo
                            oTemp = CType(mmX, MethodInfo)

                            ' IsFamilyOrAssembly is tested last and also gives just "Protected ".
                            ' A private method, or one that matches none of these tests, falls
                            ' through to the "" at the end.
                            If oTemp.IsPublic Then
                                Return "Public "
                            ElseIf oTemp.IsFamily Then
                                Return "Protected "
                            ElseIf oTemp.IsAssembly Then
                                Return "Friend "
                            ElseIf oTemp.IsFamilyOrAssembly Then
                                Return "Protected "
                            End If

                        Case (MemberTypes.Property)
                            Dim oTemp As PropertyInfo
                            oTemp = CType(mmX, PropertyInfo)

                            Try
                                ' GetMethod finds public and non-public methods here. When the
                                ' getter is not found, the recursive call fails on Nothing and the
                                ' Catch falls through to the setter, then to "Public ".
                                Return GetAccessString(oTemp.DeclaringType.GetMethod("get_" & oTemp.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic), LangType)

                            Catch
                            End Try

                            ' Reached only when the getter lookup threw, for example when
                            ' GetMethod finds more than one get_ method of that name and raises an
                            ' ambiguity error. A getter that is found but private returns "" and
                            ' never reaches here.
                            Try
                                Return GetAccessString(oTemp.DeclaringType.GetMethod("set_" & oTemp.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic), LangType)

                            Catch
                            End Try

                            ' Neither accessor gave a result, so the member is treated as public.
                            Return "Public "

                        ' Events take their access from the add accessor first and the remove
                        ' accessor second, in the same way as properties.
                        Case (MemberTypes.Event)
                            Dim oTemp As EventInfo
                            oTemp = CType(mmX, EventInfo)

                            Try
                                Return GetAccessString(oTemp.DeclaringType.GetMethod("add_" & oTemp.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic), LangType)

                            Catch
                            End Try

                            Try
                                Return GetAccessString(oTemp.DeclaringType.GetMethod("remove_" & oTemp.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic), LangType)

                            Catch
                            End Try

                            Return "Public "

                    End Select

                Else

                    ' Same rules in C# keywords, with internal for assembly access.
                    Select Case (mmX.MemberType)
                        Case (MemberTypes.Method)
                            Dim oTemp As MethodInfo
                            oTemp = CType(mmX, MethodInfo)

                            If oTemp.IsPublic Then
                                Return "public "
                            ElseIf oTemp.IsFamily Then
                                Return "protected "
                            ElseIf oTemp.IsAssembly Then
                                Return "internal "
                            ElseIf oTemp.IsFamilyOrAssembly Then
                                Return "protected "
                            End If

                        ' Same getter-then-setter lookup as the Visual Basic branch, with "public
                        ' " as the default.
                        Case (MemberTypes.Property)
                            Dim oTemp As PropertyInfo
                            oTemp = CType(mmX, PropertyInfo)

                            Try
                                Return GetAccessString(oTemp.DeclaringType.GetMethod("get_" & oTemp.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic), LangType)

                            Catch
                            End Try

                            Try
                                Return GetAccessString(oTemp.DeclaringType.GetMethod("set_" & oTemp.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic), LangType)

                            Catch
                            End Try

                            Return "public "

                        ' Same add-then-remove lookup as the Visual Basic branch.
                        Case (MemberTypes.Event)
                            Dim oTemp As EventInfo
                            oTemp = CType(mmX, EventInfo)

                            Try
                                Return GetAccessString(oTemp.DeclaringType.GetMethod("add_" & oTemp.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic), LangType)

                            Catch
                            End Try

                            Try
                                Return GetAccessString(oTemp.DeclaringType.GetMethod("remove_" & oTemp.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic), LangType)

                            Catch
                            End Try

                            Return "public "

                    End Select

                End If

                ' Reached by methods whose access matched none of the tests above, and by member
                ' kinds other than method, property or event.
                Return ""

            End Function

            ''' <summary>
            ''' Builds the override keywords with a trailing space, for example "Overrides Overloads
            ''' " for a virtual Visual Basic method that has overloads.
            ''' </summary>
            Private Shared Function GetModifierString(ByVal oMember As CBaseMember, _
                                                      ByVal LangType As ELanguageType) As String

                ' AsMemberInfo is read without a Try here; GetFullBody only calls this after it
                ' has checked that AsMemberInfo gives a member.
                Dim mmX As MemberInfo = oMember.AsMemberInfo
                Dim sModifier As String = ""
                Dim oTemp As MethodInfo

                If (LangType = ELanguageType.eltVBasic) Then
                    Select Case (mmX.MemberType)
                        Case (MemberTypes.Method)
                            oTemp = CType(mmX, MethodInfo)
                            ' Virtual but not final means the method can still be overridden. A
                            ' non-virtual or sealed method gets no Overrides, so the generated
                            ' code only hides it.
                            If ((oTemp.IsVirtual) And Not (oTemp.IsFinal)) Then
                                sModifier = sModifier & "Overrides " '<-------- note space
                            End If

                            ' Visual Basic needs Overloads when the base type declares same-name
                            ' methods, and C# has no such keyword, so only this branch checks.
                            If oMember.HasOverloads() Then
                                sModifier = sModifier & "Overloads " '<---- note space
                            End If

                        ' Properties and events are given Overrides without checking whether they
                        ' are virtual.
                        Case MemberTypes.Property, MemberTypes.Event
                            sModifier = sModifier & "Overrides " '<---- note space

                    End Select

                Else

                    Select Case (mmX.MemberType)
                        Case (MemberTypes.Method)
                            oTemp = CType(mmX, MethodInfo)
                            ' C# uses the same virtual-and-not-final test to decide on override.
                            If oTemp.IsVirtual And Not oTemp.IsFinal Then
                                sModifier = sModifier & "override " '<------- note space
                            End If

                        Case MemberTypes.Property, MemberTypes.Event
                            sModifier = sModifier & "override " '<---- note space

                    End Select

                End If

                Return sModifier

            End Function

            ''' <summary>
            ''' Builds the parameter list text, without parentheses, in the syntax of LangType;
            ''' parameters are separated by ", ".
            ''' </summary>
            Private Shared Function GetParamsString(ByVal mmX As MemberInfo, _
                                                    ByVal LangType As ELanguageType) As String

                Dim oMX As MethodInfo = Nothing
                Dim oEX As EventInfo
                Dim sResults As String = ""
                Dim sType As String = ""

                Try
                    Select Case (mmX.MemberType)
                        Case (MemberTypes.Method)
                            oMX = CType(mmX, MethodInfo)

                        Case (MemberTypes.Event)
                            oEX = CType(mmX, EventInfo)
                            ' An event's parameters are those of its add accessor, which takes the
                            ' handler delegate. When GetMethod finds no accessor,
                            ' oMX stays Nothing and no parameters are written.
                            oMX = oEX.DeclaringType().GetMethod("add_" & oEX.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)

                    End Select

                Catch
                End Try

                ' Unresolved events produce an empty list; a property gives its index parameters.
                If oMX Is Nothing AndAlso mmX.MemberType <> MemberTypes.Property Then Return ""

                Dim oParams As ParameterInfo()
                ' A property reaches here with oMX still Nothing and uses its index parameters, so
                ' an ordinary property gives an empty list.
                If oMX Is Nothing Then oParams = CType(mmX, PropertyInfo).GetIndexParameters() Else oParams = oMX.GetParameters()
                If (oParams.GetLength(0) = 0) Then Return ""

                For Each oPR As Reflection.ParameterInfo In oParams
                    ' A by-reference parameter's type text ends in "&", which the branches below
                    ' use to spot ref and out parameters.
                    sType = TypeName(oPR.ParameterType.ToString())

                    If LangType = ELanguageType.eltVBasic Then
                        ' An out parameter is normally also by-reference, so its type ends in "&"
                        ' and gets ByRef from the branch below; this test stops ByRef from being
                        ' written twice.
                        If oPR.IsOut AndAlso Not sType.EndsWith("&") Then
                            sResults = sResults & "ByRef "
                        End If

                        ' Example: a String array parameter named args whose type text is
                        ' "System.String[]" becomes "args() As System.String", with the array
                        ' brackets moved onto the name.
                        If sType.EndsWith("[]") Then
                            sResults = sResults & oPR.Name & "() As " & sType.Substring(0, sType.Length - 2)
                        ElseIf sType.EndsWith("&") Then
                            ' Example: type text "System.Int32&" for a parameter named n becomes
                            ' "ByRef n As System.Int32".
                            sResults = sResults & "ByRef " & oPR.Name & " As " & sType.Substring(0, sType.Length - 1)

                        Else
                            sResults = sResults & oPR.Name & " As " & sType
                        End If

                        sResults = sResults & ", "

                    Else
                        ' out is checked first, so an out parameter is never also marked ref. In
                        ' both cases the "&" is removed from the type text.
                        If oPR.IsOut Then
                            sResults = sResults & "out "
                            sType = sType.Replace("&", "")

                        ElseIf (sType.IndexOf("&") > 0) Then
                            sResults = sResults & "ref "
                            sType = sType.Replace("&", "")

                        End If
                        ' C# writes the type before the name, for example "ref System.Int32 n".
                        sResults = sResults & sType & " " & oPR.Name & ", "

                    End If

                Next

                ' Each parameter added a trailing ", ", so the last two characters are removed.
                ' Example: "a As X, b As Y, " becomes "a As X, b As Y".
                If sResults.Length > 2 Then
                    sResults = sResults.Substring(0, sResults.Length - 2)
                End If

                Return sResults

            End Function

            ''' <summary>
            ''' Returns the return or property type text. Events give "Sub" or "void" because their
            ''' generated member is written in the method form.
            ''' </summary>
            Private Shared Function GetReturnTypeString(ByVal mmX As MemberInfo, _
                                                        ByVal LangType As ELanguageType) As String

                Select Case (mmX.MemberType)
                    Case (MemberTypes.Method)
                        ' Visual Basic goes through GetVBType so that a void return becomes the
                        ' "Sub" marker; C# uses TypeName on the full name.
                        If LangType = ELanguageType.eltVBasic Then
                            Return GetVBType(CType(mmX, MethodInfo).ReturnType())
                        Else
                            Return TypeName(CType(mmX, MethodInfo).ReturnType.FullName)
                        End If

                    Case (MemberTypes.Property)
                        If LangType = ELanguageType.eltVBasic Then
                            Return GetVBType(CType(mmX, PropertyInfo).PropertyType())
                        Else
                            Return TypeName(CType(mmX, PropertyInfo).PropertyType.FullName)
                        End If

                    Case (MemberTypes.Event)
                        If LangType = ELanguageType.eltVBasic Then
                            Return "Sub"
                        Else
                            Return "void"
                        End If

                    Case Else
                        Return ""

                End Select

            End Function

        End Class

#End Region

    End Class
#End Region

End Class
