#Region " bc_AddInModuleType "

'@bc_AddInModuleType: Secondary, 209
'@bc_AddInModuleIcon:
#End Region

#Region " Imports "

Imports System.Reflection
Imports System.Reflection.Emit

Imports VsLangProj
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards

#End Region

Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

    Partial Private Class CGenerateCode

        Partial Private Class ReflectionHelper

            ''' <summary>
            ''' Generates the source text of an overriding member, in VB or C#, from the reflection
            ''' data of a base-class method, property or event. GetFullBody gets the MemberInfo from
            ''' the CBaseMember and asks the private helpers for the XML comment, access keyword,
            ''' modifiers, name, parameter list, return type and body. It then concatenates these
            ''' parts in a layout chosen by language and member kind. GetAccessString calls itself
            ''' on accessor methods to derive the visibility of properties and events, and
            ''' GetTheXMLComment reads the mm_bUseXMLComments flag. Several reflection lookups sit
            ''' in empty Try blocks, so GetFullBody returns an empty string when the member info
            ''' cannot be obtained.
            ''' </summary>
            Public Shared Function GetFullBody(ByVal oMember As CBaseMember, ByVal sKey As String, ByVal sParentKey As String, ByVal LangType As ELanguageType) As String

                Dim oMInf As MemberInfo
                Dim sFBody As String = ""
                Dim sFBlock As String = ""

                ' try to get member info
                Try

                    ' An exception from AsMemberInfo is swallowed and oMInf stays Nothing, so the
                    ' whole method returns the empty sFBody.
                    oMInf = oMember.AsMemberInfo()

                Catch

                End Try

                With oMInf

                    If (Not oMInf Is Nothing) Then

                        ' Each part is computed once, before the language branch. Every layout
                        ' below is just these strings concatenated in a different order.
                        Dim sXMLCom As String = GetTheXMLComment(oMInf, LangType)
                        Dim sAcc As String = GetAccessString(oMInf, LangType)
                        Dim sMod As String = GetModifierString(oMember, LangType)
                        Dim sName As String = GetName(oMInf)
                        Dim sParams As String = GetParamsString(oMInf, LangType)
                        ' The trailing space lets sRetType sit directly before sName in the Sub
                        ' and C# layouts. In the VB property layouts it ends up before the newline
                        ' and inside "Set (Value As Integer )".
                        Dim sRetType As String = GetReturnTypeString(oMInf, LangType) & " "
                        Dim sBody As String = GetBodyString(oMInf, LangType)

                        ' Any language value other than eltVBasic takes the brace layout in the
                        ' Else branch.
                        If LangType = ELanguageType.eltVBasic Then

                            ' handle method case
                            Select Case oMInf.MemberType

                                ' Events reach this case too. GetReturnTypeString gives them
                                ' "Sub", so they take the Sub layout with the parameters of their
                                ' add_ accessor.
                                Case MemberTypes.Event, MemberTypes.Method

                                    ' handle subs
                                    If sRetType.Trim.Equals("Sub") Then

                                        ' GetVBType turns a Void return type into "Sub", and that
                                        ' marker is what selects this layout instead of Function.
                                        sFBody = sXMLCom & sAcc & sMod & sRetType & sName & "(" & sParams & ")" & Environment.NewLine & _
                                                 sBody & Environment.NewLine & _
                                                 "End Sub"

                                    Else

                                        ' handle funtions
                                        sFBody = String.Concat(New String() {sXMLCom, sAcc, sMod, "Function ", sName, "(", sParams, ") As ", sRetType, Environment.NewLine, sBody, Environment.NewLine, "End Function"})

                                    End If

                                ' A property that can neither be read nor written matches none of
                                ' the three branches below and leaves sFBody empty.
                                Case MemberTypes.Property

                                    ' insert the body
                                    ' unless there is no op
                                    Dim po As PropertyInfo = oMInf

                                    ' Only the Get block receives sBody. The Set block is emitted
                                    ' empty, with its Value parameter typed as the property type.
                                    If po.CanRead And po.CanWrite Then

                                        ' used for read write properties
                                        sFBody = sXMLCom & sAcc & sMod & "Property " & sName & "(" & sParams & ") As " & sRetType & Environment.NewLine & "Get" & Environment.NewLine & sBody & Environment.NewLine & "End Get" & Environment.NewLine & "Set (Value As " & sRetType & ")" & Environment.NewLine & Environment.NewLine & "End Set" & Environment.NewLine & "End Property"

                                    ElseIf po.CanRead Then

                                        ' used for read only properties
                                        sFBody = sXMLCom & sAcc & sMod & "ReadOnly Property " & sName & "(" & sParams & ") As " & sRetType & Environment.NewLine & "Get" & Environment.NewLine & sBody & Environment.NewLine & "End Get" & Environment.NewLine & "End Property"

                                    ElseIf po.CanWrite Then

                                        ' used for write only properties
                                        sFBody = sXMLCom & sAcc & sMod & "WriteOnly Property " & sName & "(" & sParams & ") As " & sRetType & Environment.NewLine & "Set (Value As " & sRetType & ")" & Environment.NewLine & Environment.NewLine & "End Set" & Environment.NewLine & "End Property"

                                    End If

                            End Select

                        Else

                            ' In the C# layout sRetType already ends with a space, so it separates
                            ' the type from the name without extra text.
                            Select Case oMInf.MemberType

                                Case MemberTypes.Event, MemberTypes.Method

                                    ' handle funtions
                                    sFBody = sXMLCom & sAcc & sMod & sRetType & sName & "(" & sParams & ")" & Environment.NewLine & "{" & Environment.NewLine & sBody & Environment.NewLine & "}"

                                Case MemberTypes.Property

                                    ' insert the body
                                    ' unless there is no op
                                    Dim po As PropertyInfo = oMInf

                                    ' The C# property layout has no parameter list. The get block
                                    ' holds sBody and the set block is empty, and each block is
                                    ' included only when the matching CanRead or CanWrite is True.
                                    sFBody = sXMLCom & sAcc & sMod & sRetType & sName & Environment.NewLine & "{" & Environment.NewLine & _
                                        ((IIf(po.CanRead, "get" & Environment.NewLine & "{" & Environment.NewLine & sBody & Environment.NewLine & "}" & Environment.NewLine, ""))).ToString & _
                                        ((IIf(po.CanWrite, "set" & Environment.NewLine & "{" & Environment.NewLine & "}" & Environment.NewLine, ""))).ToString & _
                                                    "}"

                            End Select

                        End If

                    End If

                End With

                ' Still "" when oMInf is Nothing or its member type is not Event, Method or
                ' Property.
                Return sFBody

            End Function

            ''' <summary>
            ''' Maps a CLR type to the type text used in generated VB declarations. Matching is on
            ''' oType.Name, the short CLR name. A Void type becomes "Sub", which GetFullBody tests
            ''' to pick the Sub layout. Any name not listed goes through TypeName with the
            ''' namespace-qualified FullName.
            ''' </summary>
            Private Shared Function GetVBType(ByVal oType As Type) As String

                Dim strName As String = ""

                ' standard type
                strName = oType.Name.Trim

                Select Case strName

                    ' standard types
                    Case "void", "Void", "System.Void"
                        ' "Sub" is a marker rather than a type: GetFullBody compares the trimmed
                        ' return text against it.
                        strName = "Sub"

                    Case "int"
                        strName = "Integer"

                    Case "object"
                        strName = "Object"

                    Case "bool"
                        strName = "Boolean"

                    Case "byte"
                        strName = "Byte"

                    Case "char"
                        strName = "Char"

                    Case "decimal"
                        strName = "Decimal"

                    Case "double"
                        strName = "Double"

                    Case "long"
                        strName = "Long"

                    Case "short"
                        strName = "Short"

                    Case "string"
                        strName = "String"

                    Case "float"
                        strName = "single"

                    Case "sbyte"
                        ' The signed byte and unsigned types map to System-qualified names rather
                        ' than VB keywords.
                        strName = "System.SByte"

                    Case "ushort"
                        strName = "System.UInt16"

                    Case "uint"
                        strName = "System.UInt32"

                    Case "ulong"
                        strName = "System.UInt64"

                    ' Names not in the list keep their namespace because FullName is used here,
                    ' not Name.
                    Case Else

                        ' other custom types
                        strName = TypeName(oType.FullName)

                End Select

                Return strName

            End Function

            ''' <summary>
            ''' Returns a summary XML comment that names the member's declaring type. It returns ""
            ''' when mm_bUseXMLComments is off or the declaring type cannot be read.
            ''' Utils.GetXmlComment receives a last argument that is True only for VB.
            ''' </summary>
            Private Shared Function GetTheXMLComment(ByVal mmX As MemberInfo, ByVal LangType As ELanguageType) As String

                Dim sRtrn As String = ""
                Dim oT As System.Type

                'check the command status
                If mm_bUseXMLComments Then

                    ' try to get members declaring type

                    Try

                        ' An exception here leaves oT as Nothing, which skips the comment below.
                        oT = mmX.DeclaringType

                    Catch ex As Exception
                    End Try

                    If (Not oT Is Nothing) Then

                        ' Properties get their own wording, and methods and events share the
                        ' method wording.
                        If mmX.MemberType = MemberTypes.Property Then

                            sRtrn = Utils.GetXmlComment("Overrides the corresponding property from the " & oT.FullName & " base type.", "", LangType = ELanguageType.eltVBasic)

                        Else

                            sRtrn = Utils.GetXmlComment("Overrides the corresponding method from the " & oT.FullName & " base type.", "", LangType = ELanguageType.eltVBasic)

                        End If

                    End If

                End If

                Return sRtrn

            End Function

            ''' <summary>
            ''' Returns the access keyword, with a trailing space, for the target language. Methods
            ''' are classified directly from their MethodInfo flags. Properties and events have no
            ''' access flags of their own. For them the method looks up the get_/set_ or
            ''' add_/remove_ accessor on the declaring type and calls itself with that MethodInfo,
            ''' which then takes the Method case.
            ''' </summary>
            Private Shared Function GetAccessString(ByVal mmX As MemberInfo, ByVal LangType As ELanguageType) As String

                Dim mo As MethodInfo
                Dim mom As PropertyInfo
                Dim [me] As EventInfo
                Dim moAddAccess As MethodInfo
                Dim moRemoveAccess As MethodInfo
                Dim sAddAccess As String

                If LangType = ELanguageType.eltVBasic Then

                    Select Case mmX.MemberType

                        Case MemberTypes.Method

                            mo = mmX

                            ' Flags are tested in this order, so a protected-internal method
                            ' (IsFamilyOrAssembly) gets only "Protected ". A private method
                            ' matches no branch and falls through to return sAddAccess, still
                            ' Nothing, which the concatenation in GetFullBody treats as empty.
                            If mo.IsPublic Then
                                Return "Public "
                            ElseIf mo.IsFamily Then
                                Return "Protected "
                            ElseIf mo.IsAssembly Then
                                Return "Friend "
                            ElseIf mo.IsFamilyOrAssembly Then
                                Return "Protected "
                            End If

                        Case MemberTypes.Property

                            mom = mmX

                            Try

                                ' GetMethod finds public and non-public methods here, so only a
                                ' missing getter yields Nothing. Passing Nothing to the
                                ' recursive call throws, which drops to the setter lookup. An
                                ' overloaded accessor such as an indexer getter makes GetMethod
                                ' throw AmbiguousMatchException, with the same result.
                                moAddAccess = mom.DeclaringType.GetMethod("get_" + mom.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                sAddAccess = GetAccessString(moAddAccess, LangType)

                            Catch ex As Exception

                                Try

                                    ' Reached only when the getter path threw. A write-only
                                    ' property takes its access from the setter, and if that also
                                    ' fails the result defaults to "Public ".
                                    moRemoveAccess = mom.DeclaringType.GetMethod("set_" + mom.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                    sAddAccess = GetAccessString(moRemoveAccess, LangType)

                                Catch ex2 As Exception
                                    Return "Public "
                                End Try

                            End Try

                        Case MemberTypes.Event

                            [me] = mmX

                            Try

                                ' Same scheme as for properties, with the add_ accessor first and
                                ' remove_ as the fallback. If both fail the result is "Public ".
                                moAddAccess = [me].DeclaringType.GetMethod("add_" + [me].Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                sAddAccess = GetAccessString(moAddAccess, LangType)

                            Catch ex As Exception

                                Try

                                    moRemoveAccess = [me].DeclaringType.GetMethod("remove_" + [me].Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                    sAddAccess = GetAccessString(moRemoveAccess, LangType)

                                Catch ex2 As Exception
                                    Return "Public "
                                End Try

                            End Try

                    End Select

                Else

                    ' The C# branch mirrors the VB one, with lowercase keywords and internal in
                    ' place of Friend.
                    Select Case mmX.MemberType

                        Case MemberTypes.Method

                            mo = mmX

                            If mo.IsPublic Then
                                Return "public "
                            ElseIf mo.IsFamily Then
                                Return "protected "
                            ElseIf mo.IsAssembly Then
                                Return "internal "
                            ElseIf mo.IsFamilyOrAssembly Then
                                Return "protected "
                            End If

                        Case MemberTypes.Property

                            mom = mmX

                            Try

                                moAddAccess = mom.DeclaringType.GetMethod("get_" + mom.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                sAddAccess = GetAccessString(moAddAccess, LangType)

                            Catch ex As Exception

                                Try

                                    moRemoveAccess = mom.DeclaringType.GetMethod("set_" + mom.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                    sAddAccess = GetAccessString(moRemoveAccess, LangType)

                                Catch ex2 As Exception
                                    Return "public "
                                End Try

                            End Try

                        Case MemberTypes.Event

                            [me] = mmX

                            Try

                                moAddAccess = [me].DeclaringType.GetMethod("add_" + [me].Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                sAddAccess = GetAccessString(moAddAccess, LangType)

                            Catch ex As Exception

                                Try

                                    moRemoveAccess = [me].DeclaringType.GetMethod("remove_" + [me].Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                    sAddAccess = GetAccessString(moRemoveAccess, LangType)

                                Catch ex2 As Exception
                                    Return "public "
                                End Try

                            End Try

                    End Select

                End If

                ' Holds the accessor's keyword for properties and events. For a method it is
                ' reached only when no access flag matched, and then it is Nothing.
                Return sAddAccess

            End Function

            ''' <summary>
            ''' Returns the override and overload keywords that go between the access keyword and
            ''' the member kind. It reads the MemberInfo again from oMember instead of receiving it
            ''' from GetFullBody.
            ''' </summary>
            Private Shared Function GetModifierString(ByVal oMember As CBaseMember, ByVal LangType As ELanguageType) As String

                Dim mmX As MemberInfo = oMember.AsMemberInfo
                Dim mo As MethodInfo
                Dim sMod As String = ""

                If LangType = ELanguageType.eltVBasic Then

                    Select Case mmX.MemberType

                        Case MemberTypes.Method

                            ' A virtual method that is not final gets Overrides. A base method
                            ' declared Overridable has IsVirtual True and IsFinal False, giving
                            ' "Overrides ". A NotOverridable override and a non-virtual method get
                            ' no keyword.
                            mo = mmX

                            ' process overrides
                            If mo.IsVirtual And Not mo.IsFinal Then
                                sMod &= "Overrides "
                            End If

                            ' process overloads
                            If oMember.HasOverloads Then
                                ' Overloads depends on the CBaseMember's own HasOverloads and is
                                ' written only in VB. The C# branch has no equivalent.
                                sMod &= "Overloads "
                            End If

                        ' Events and properties get the keyword unconditionally, without checking
                        ' whether their accessors are virtual.
                        Case MemberTypes.Event, MemberTypes.Property

                            ' in VB.NET all interfaces get overrides
                            sMod &= "Overrides "

                    End Select

                Else

                    Select Case mmX.MemberType

                        Case MemberTypes.Method

                            mo = mmX

                            ' process overrides
                            If mo.IsVirtual And Not mo.IsFinal Then
                                sMod &= "override "
                            End If

                        Case MemberTypes.Event, MemberTypes.Property

                            ' in c# all interfaces get overrides
                            sMod &= "override "

                    End Select

                End If

                Return sMod

            End Function

            ''' <summary>
            ''' Builds a comma-separated parameter list without parentheses. It returns "" when the
            ''' member is neither a method, an event nor a property, when lookup fails, or when
            ''' there are no parameters.
            ''' </summary>
            Private Shared Function GetParamsString(ByVal mmX As MemberInfo, ByVal LangType As ELanguageType) As String

                Dim mo As MethodInfo
                Dim moParamArray As ParameterInfo()
                Dim [me] As EventInfo
                Dim moParam As ParameterInfo
                Dim sRtrn As String = ""
                Dim sParams As String = ""
                Dim sPT As String = ""

                ' Only the lookup of the parameter source is guarded. An exception leaves mo or
                ' moParamArray as Nothing, which gives the empty result.
                Try

                    Select Case mmX.MemberType

                        Case MemberTypes.Method

                            mo = mmX

                        Case MemberTypes.Event

                            [me] = mmX
                            ' An event takes its parameters from the add_ accessor, which
                            ' means the handler delegate. A missing accessor gives Nothing, and
                            ' the list comes out empty.
                            mo = [me].DeclaringType.GetMethod("add_" + [me].Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)

                        Case MemberTypes.Property

                            ' A non-indexed property returns an empty array here, so it yields an
                            ' empty string. mo stays Nothing for properties, so this array is not
                            ' replaced below.
                            moParamArray = CType(mmX, PropertyInfo).GetIndexParameters()

                    End Select

                Catch

                End Try

                ' set the string object
                If Not mo Is Nothing Then

                    ' get the params
                    moParamArray = mo.GetParameters()

                End If

                ' moParamArray now comes from mo.GetParameters for methods and events, or from the
                ' index parameters for properties.
                If Not moParamArray Is Nothing Then

                    ' make sure params were found
                    If moParamArray.GetLength(0) Then

                        ' The enclosing test relies on VB converting the count to Boolean, so zero
                        ' parameters skip the loop and leave the result empty.
                        For Each moParam In moParamArray

                            ' The checks below read an ending [] as an array and an ending & as
                            ' by-reference from this text.
                            sPT = TypeName(moParam.ParameterType.ToString())

                            ' vb.net
                            If LangType = ELanguageType.eltVBasic Then

                                ' Out parameters whose type text lacks & get ByRef here. Those
                                ' with & get it from the & branch below, so ByRef is written only
                                ' once.
                                If moParam.IsOut And Not sPT.EndsWith("&") Then
                                    sParams &= "ByRef "
                                End If

                                ' check array
                                If sPT.EndsWith("[]") Then

                                    ' An array type is written with the parentheses on the name: a
                                    ' type text String[] for parameter values gives values() As
                                    ' String.
                                    sParams &= (moParam.Name & "() As " & sPT.Substring(0, sPT.Length - 2))

                                    ' check declaration by reference
                                ElseIf sPT.EndsWith("&") Then

                                    ' Cutting the last character drops the &, so a type text
                                    ' Int32& becomes ByRef name As Int32.
                                    sParams &= ("ByRef " & moParam.Name & " As " & sPT.Substring(0, sPT.Length - 1))

                                Else

                                    sParams &= (moParam.Name & " As " & sPT)

                                End If

                                ' Every parameter is followed by ", ", and the trailing separator
                                ' is cut after the loop.
                                sParams &= ", "

                                ' c#
                            Else

                                ' is an output param
                                If moParam.IsOut Then

                                    ' out is checked before ref, and in both cases every & is
                                    ' removed so only the element type remains, giving for example
                                    ' out Int32 result.
                                    sParams &= "out "
                                    sPT = sPT.Replace("&", "")

                                    ' mark Ref
                                ElseIf sPT.IndexOf("&") > 0 Then

                                    sParams &= "ref "
                                    ' remove the reference
                                    sPT = sPT.Replace("&", "")

                                End If
                                ' C# puts the type before the name, as in ref Int32 count.
                                sParams &= sPT & " " & moParam.Name & ", "

                            End If

                        Next

                        ' test for comma
                        If sParams.Length > 2 Then
                            ' Removes the final ", ": "a As Integer, b As String, " becomes "a As
                            ' Integer, b As String".
                            sParams = sParams.Substring(0, sParams.Length - 2)
                        End If
                        sRtrn = sParams

                    End If

                End If

                Return sRtrn

            End Function

            ''' <summary>
            ''' Returns the type text that GetFullBody places around the member name. Methods and
            ''' properties go through GetVBType for VB and through TypeName of FullName otherwise.
            ''' Events get the fixed "Sub" or "void". Any other member kind falls out of the Select
            ''' and returns Nothing.
            ''' </summary>
            Private Shared Function GetReturnTypeString(ByVal mmX As MemberInfo, ByVal LangType As ELanguageType) As String

                Select Case mmX.MemberType

                    Case MemberTypes.Method

                        Dim mo As MethodInfo = mmX

                        If LangType = ELanguageType.eltVBasic Then
                            ' For a void method this is "Sub", which sends GetFullBody to the Sub
                            ' layout instead of Function.
                            Return GetVBType(mo.ReturnType)
                        Else
                            Return TypeName(mo.ReturnType.FullName)
                        End If

                    Case MemberTypes.Property

                        Dim mo As PropertyInfo = mmX

                        If LangType = ELanguageType.eltVBasic Then
                            Return GetVBType(mo.PropertyType)
                        Else
                            Return TypeName(mo.PropertyType.FullName)
                        End If

                    Case MemberTypes.Event

                        If LangType = ELanguageType.eltVBasic Then
                            Return "Sub"
                        Else
                            ' C# events are therefore written like a void method with the add_
                            ' accessor's parameters.
                            Return "void"
                        End If

                End Select

            End Function

        End Class

    End Class

End Class
