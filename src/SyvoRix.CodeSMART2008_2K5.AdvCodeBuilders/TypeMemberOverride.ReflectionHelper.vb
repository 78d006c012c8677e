' Builds the source text of an override stub for a base-type member found by reflection, in VB or
' C# syntax depending on LangType. GetFullBody is the entry point: it gets the MemberInfo from the
' CBaseMember, asks the private helpers for each piece (XML comment, access keyword, modifiers,
' name, parameter list, return type and body), then joins them in a layout chosen by language and
' member kind. GetAccessString finds the access of a property or event by calling itself on the
' matching accessor method. GetVBType converts return types for VB only. The only outside state
' read is the mm_bUseXMLComments flag checked in GetTheXMLComment.
Imports System.Reflection
Imports EnvDTE
Imports VSLangProj
Imports SyvoRix.CodeSMART2008_2K5.Globals


Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

#Region " Inner Helper Classes and Types "
    Partial Private Class CGenerateCode
        Partial Private Class ReflectionHelper

            ''' <summary>
            ''' Returns the whole stub as one string with Environment.NewLine between lines. It
            ''' returns "" when the member gives no MemberInfo, when the member is not a method,
            ''' event or property (neither Select has a Case Else), or when a VB property is neither
            ''' readable nor writable. Example: a public virtual, non-sealed method Refresh
            ''' returning void with no overloads and no parameters comes out in VB as "Public
            ''' Overrides Sub Refresh()", a newline, the body, a newline, then "End Sub".
            ''' </summary>
            Public Shared Function GetFullBody(ByVal oMember As CBaseMember, ByVal sKey As String, ByVal sParentKey As String, ByVal LangType As Globals.ELanguageType) As String

                Dim strBody, strBodyDef, strXMLComments, strName, strModifier, strAccess, strParams, strReturnType As String
                strXMLComments = ""
                strBodyDef = ""
                Dim mmI As MemberInfo = Nothing
                ' Any exception from AsMemberInfo is swallowed and treated the same as Nothing, so
                ' a member without reflection data produces an empty stub instead of an error.
                Try
                    mmI = oMember.AsMemberInfo
                Catch
                End Try
                If mmI Is Nothing Then Return strBodyDef
                strXMLComments = GetTheXMLComment(mmI, LangType)
                strAccess = GetAccessString(mmI, LangType)
                ' The modifier helper gets the CBaseMember rather than the MemberInfo because it
                ' also needs HasOverloads.
                strModifier = GetModifierString(oMember, LangType)
                strName = GetName(mmI)
                strParams = GetParamsString(mmI, LangType)
                ' The trailing space lets the return type sit directly before the name in the Sub
                ' layout and in every C# layout, for example "void " followed by "Refresh".
                strReturnType = GetReturnTypeString(mmI, LangType) & " "
                strBody = GetBodyString(mmI, LangType)

                If LangType = ELanguageType.eltVBasic Then

                    ' Constructors, fields, nested types and other member kinds match no Case
                    ' here, so strBodyDef stays "".
                    Select Case mmI.MemberType
                        Case MemberTypes.Method, MemberTypes.Event
                            ' Trim removes the space added above before the comparison. Void
                            ' methods (GetVBType gives "Sub") and all events (GetReturnTypeString
                            ' gives "Sub") take this layout; every other method becomes "Function
                            ' Name(params) As Type".
                            If (strReturnType.Trim.Equals("Sub")) Then
                                strBodyDef = _
                                     strXMLComments & _
                                     strAccess & _
                                     strModifier & _
                                     strReturnType & _
                                     strName & "(" & strParams & ")" & _
                                     Environment.NewLine & _
                                     strBody & _
                                     Environment.NewLine & _
                                     "End Sub"
                            Else
                                strBodyDef = _
                                    strXMLComments & _
                                    strAccess & _
                                    strModifier & _
                                    "Function " & _
                                    strName & "(" & strParams & ")" & " As " & _
                                    strReturnType & _
                                    Environment.NewLine & _
                                    strBody & _
                                    Environment.NewLine & _
                                    "End Function"
                            End If
                        Case MemberTypes.Property
                            ' The cast cannot fail because MemberType was just checked as
                            ' Property. Because the parameter list holds the property's index
                            ' parameters, a non-indexed property is written with empty
                            ' parentheses, such as "Property Count() As ...".
                            Dim oProperty As PropertyInfo = DirectCast(mmI, PropertyInfo)
                            If oProperty.CanRead And oProperty.CanWrite Then
                                ' Only the getter receives the generated body; the setter is left
                                ' empty between two line breaks.
                                strBodyDef = _
                                    strXMLComments & _
                                    strAccess & _
                                    strModifier & _
                                    "Property " & strName & "(" & strParams & ") As " & strReturnType & Environment.NewLine & _
                                    "Get" & Environment.NewLine & _
                                    strBody & Environment.NewLine & _
                                    "End Get" & Environment.NewLine & _
                                    "Set (Value As " & strReturnType & ")" & Environment.NewLine & Environment.NewLine & _
                                    "End Set" & Environment.NewLine & _
                                    "End Property"
                            ElseIf oProperty.CanRead Then
                                ' A read-only property gets only the Get block, which carries the
                                ' generated body.
                                strBodyDef = _
                                    strXMLComments & _
                                    strAccess & _
                                    strModifier & _
                                    "ReadOnly Property " & strName & "(" & strParams & ") As " & strReturnType & Environment.NewLine & _
                                    "Get" & Environment.NewLine & _
                                    strBody & Environment.NewLine & _
                                    "End Get" & Environment.NewLine & _
                                    "End Property"
                            ElseIf oProperty.CanWrite Then
                                ' A write-only property gets only an empty Set block, and strBody
                                ' is not used.
                                strBodyDef = _
                                    strXMLComments & _
                                    strAccess & _
                                    strModifier & _
                                    "WriteOnly Property " & strName & "(" & strParams & ") As " & strReturnType & Environment.NewLine & _
                                    "Set (Value As " & strReturnType & ")" & Environment.NewLine & Environment.NewLine & _
                                    "End Set" & Environment.NewLine & _
                                    "End Property"
                            End If
                    End Select
                Else
                    ' In C#, an event takes the method layout: GetReturnTypeString gives "void"
                    ' and GetParamsString gives the add accessor's parameter, so the stub looks
                    ' like a method taking the delegate.
                    Select Case mmI.MemberType
                        Case MemberTypes.Method, MemberTypes.Event
                            strBodyDef = _
                                     strXMLComments & _
                                     strAccess & _
                                     strModifier & _
                                     strReturnType & _
                                     strName & "(" & strParams & ")" & _
                                     Environment.NewLine & _
                                     "{" & _
                                     Environment.NewLine & _
                                     strBody & _
                                     Environment.NewLine & _
                                     "}"
                        Case MemberTypes.Property
                            Dim oProperty As PropertyInfo = DirectCast(mmI, PropertyInfo)
                            ' C# property stubs leave out the parameter list. A get block holding
                            ' the body is added only when CanRead, and an empty set block only
                            ' when CanWrite. IIf returns Object, so each result is turned into a
                            ' String with ToString before it is joined.
                            strBodyDef = _
                                    strXMLComments & _
                                    strAccess & _
                                    strModifier & _
                                    strReturnType & strName & Environment.NewLine & _
                                    "{" & Environment.NewLine & _
                                    IIf(oProperty.CanRead, _
                                                "get" & Environment.NewLine & _
                                                "{" & Environment.NewLine & _
                                                strBody & Environment.NewLine & _
                                                "}" & Environment.NewLine, _
                                                "").ToString() & _
                                    IIf(oProperty.CanWrite, _
                                                "set" & Environment.NewLine & _
                                                "{" & Environment.NewLine & _
                                                "}" & Environment.NewLine, _
                                                "").ToString() & _
                                    "}"
                    End Select
                End If

                ' Holds "" for every case the branches above did not build.
                Return strBodyDef
            End Function

            'Description:
            '   Return a VB data type for a system type.
            '   Note: I leave most unknown types alone (won't work anyway!)
            'Input:
            '   oType - the type to convert
            'Output:
            '   String - the coverted type
            Private Shared Function GetVBType(ByVal oType As System.Type) As String
                ' The switch is on Type.Name, the simple name without namespace, trimmed. The
                ' "Void" spelling becomes "Sub", which GetFullBody checks to choose the Sub
                ' layout; names that match no Case are taken from the full type name.
                Dim sType As String = ""

                sType = oType.Name.Trim()

                Select Case sType
                    Case "void", "Void", "System.Void"
                        sType = "Sub"
                    Case "int"
                        sType = "Integer"
                    Case "object"
                        sType = "Object"
                    Case "bool"
                        sType = "Boolean"
                    Case "byte"
                        sType = "Byte"
                    Case "char"
                        sType = "Char"
                    Case "decimal"
                        sType = "Decimal"
                    Case "double"
                        sType = "Double"
                    Case "long"
                        sType = "Long"
                    Case "short"
                        sType = "Short"
                    Case "string"
                        sType = "String"
                    Case "float"
                        sType = "single"
                    Case "sbyte"
                        sType = "System.SByte"
                    Case "ushort"
                        sType = "System.UInt16"
                    Case "uint"
                        sType = "System.UInt32"
                    Case "ulong"
                        sType = "System.UInt64"
                    Case Else
                        'it must be an object from the FX: get the tyoe name
                        sType = TypeName(oType.FullName)
                End Select

                Return sType
            End Function

            ''' <summary>
            ''' Returns "" when XML comments are turned off or the declaring type cannot be read.
            ''' Otherwise it returns a summary naming the declaring type's full name, in VB or C#
            ''' form according to the last argument.
            ''' </summary>
            Private Shared Function GetTheXMLComment(ByVal mmX As MemberInfo, ByVal LangType As Globals.ELanguageType) As String
                GetTheXMLComment = ""
                ' mm_bUseXMLComments is shared state read on every call, so switching it changes
                ' all later stubs.
                If mm_bUseXMLComments = False Then Exit Function
                Dim tyCurr As Type = Nothing
                Try
                    tyCurr = mmX.DeclaringType
                Catch
                End Try
                If tyCurr Is Nothing Then Exit Function

                ' Properties get the "property" wording; methods and events both get the "method"
                ' wording.
                If mmX.MemberType = MemberTypes.Property Then
                    GetTheXMLComment = Globals.Utils.GetXmlComment( _
                                        "Overrides the corresponding property from the " & tyCurr.FullName & " base type.", _
                                        "", LangType = Globals.ELanguageType.eltVBasic)
                Else
                    GetTheXMLComment = Globals.Utils.GetXmlComment( _
                                        "Overrides the corresponding method from the " & tyCurr.FullName & " base type.", _
                                        "", LangType = Globals.ELanguageType.eltVBasic)
                End If
            End Function

            ''' <summary>
            ''' Returns the access keyword with a trailing space so it can be joined straight to the
            ''' modifiers. For methods the visibility flags are tested in order; a private method,
            ''' or one whose access matches none of the four tests, falls through and gets "". A
            ''' family-or-assembly method maps to Protected only, without Friend.
            ''' </summary>
            Private Shared Function GetAccessString(ByVal mmX As MemberInfo, ByVal LangType As Globals.ELanguageType) As String
                Dim oEventInfo As EventInfo
                Dim oMethodInfo As MethodInfo = Nothing
                If LangType = ELanguageType.eltVBasic Then
                    Select Case mmX.MemberType
                        Case MemberTypes.Method
                            Dim oMethodInfo_ As MethodInfo = DirectCast(mmX, MethodInfo)
                            With oMethodInfo_
                                If .IsPublic Then
                                    Return "Public "
                                ElseIf .IsFamily Then
                                    Return "Protected "
                                ElseIf .IsAssembly Then
                                    Return "Friend "
                                ElseIf .IsFamilyOrAssembly Then
                                    Return "Protected "
                                End If
                            End With
                        ' Property access comes from its accessor method through a recursive call,
                        ' which ends in the Method case.
                        Case MemberTypes.Property
                            Dim oPropertyInfo As PropertyInfo = DirectCast(mmX, PropertyInfo)
                            Dim sAccess As String
                            Try
                                ' The lookup covers public and non-public accessors, so a
                                ' missing getter yields Nothing and the recursive call throws
                                ' on it. The Catch then tries the setter, and if that fails too
                                ' the stub falls back to Public. An accessor name with several
                                ' overloads, as with indexed properties, also lands here through
                                ' AmbiguousMatchException.
                                oMethodInfo = oPropertyInfo.DeclaringType.GetMethod("get_" & oPropertyInfo.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                sAccess = GetAccessString(oMethodInfo, LangType)
                            Catch
                                Try
                                    oMethodInfo = oPropertyInfo.DeclaringType.GetMethod("set_" & oPropertyInfo.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                    sAccess = GetAccessString(oMethodInfo, LangType)
                                Catch
                                    Return "Public "
                                End Try
                            End Try
                            ' Only an exception moves on to the setter. A getter that is found but
                            ' private returns "" from the recursive call, and that "" is returned
                            ' here without trying the setter.
                            Return sAccess
                        Case MemberTypes.Event
                            Dim sAccess As String
                            ' Works like the property case above, using the add accessor first and
                            ' then the remove accessor, and falling back to Public. For example,
                            ' an event whose add accessor is protected gets "Protected ".
                            oEventInfo = DirectCast(mmX, EventInfo)
                            Try
                                oMethodInfo = oEventInfo.DeclaringType.GetMethod("add_" & oEventInfo.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                sAccess = GetAccessString(oMethodInfo, LangType)
                            Catch
                                Try
                                    oMethodInfo = oEventInfo.DeclaringType.GetMethod("remove_" & oEventInfo.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                    sAccess = GetAccessString(oMethodInfo, LangType)
                                Catch
                                    Return "Public "
                                End Try
                            End Try
                            Return sAccess
                    End Select
                Else
                    ' Mirrors the VB branch with C# keywords: lowercase, and "internal" for
                    ' assembly access.
                    Select Case mmX.MemberType
                        Case MemberTypes.Method
                            Dim oMethodInfo_ As MethodInfo = DirectCast(mmX, MethodInfo)
                            With oMethodInfo_
                                If .IsPublic Then
                                    Return "public "
                                ElseIf .IsFamily Then
                                    Return "protected "
                                ElseIf .IsAssembly Then
                                    Return "internal "
                                ElseIf .IsFamilyOrAssembly Then
                                    Return "protected "
                                End If
                            End With
                        Case MemberTypes.Property
                            Dim oPropertyInfo As PropertyInfo = DirectCast(mmX, PropertyInfo)
                            Dim sAccess As String
                            Try
                                oMethodInfo = oPropertyInfo.DeclaringType.GetMethod("get_" & oPropertyInfo.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                sAccess = GetAccessString(oMethodInfo, LangType)
                            Catch
                                Try
                                    oMethodInfo = oPropertyInfo.DeclaringType.GetMethod("set_" & oPropertyInfo.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                    sAccess = GetAccessString(oMethodInfo, LangType)
                                Catch
                                    Return "public "
                                End Try
                            End Try
                            Return sAccess
                        Case MemberTypes.Event
                            Dim sAccess As String
                            oEventInfo = DirectCast(mmX, EventInfo)
                            Try
                                oMethodInfo = oEventInfo.DeclaringType.GetMethod("add_" & oEventInfo.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                sAccess = GetAccessString(oMethodInfo, LangType)
                            Catch
                                Try
                                    oMethodInfo = oEventInfo.DeclaringType.GetMethod("remove_" & oEventInfo.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                                    sAccess = GetAccessString(oMethodInfo, LangType)
                                Catch
                                    Return "public "
                                End Try
                            End Try
                            Return sAccess
                    End Select
                End If

                ' Reached for methods with none of the tested access flags and for member kinds
                ' with no Case, giving an access-less stub.
                Return ""
            End Function

            'Description:
            '   Return the modifier string based on the member's attributes.
            'Returns:
            '   modifier or empty string
            Private Shared Function GetModifierString(ByVal oMember As CBaseMember, ByVal LangType As Globals.ELanguageType) As String
                ' For methods, Overrides is added only when the method is virtual and not final,
                ' and VB then adds Overloads when the member has overloads. For example, a
                ' virtual, non-sealed method with overloads gives "Overrides Overloads ".
                ' Properties and events get Overrides/override without any check.
                Dim mmI As MemberInfo = oMember.AsMemberInfo
                Dim sTemp As String = ""
                If LangType = ELanguageType.eltVBasic Then
                    Select Case mmI.MemberType
                        Case MemberTypes.Method
                            Dim oMethodInfo As MethodInfo = DirectCast(mmI, MethodInfo)
                            With oMethodInfo
                                If .IsVirtual And Not .IsFinal Then 'assume overridable
                                    sTemp &= "Overrides "
                                End If
                                If oMember.HasOverloads Then
                                    sTemp &= "Overloads "
                                End If
                            End With
                        Case MemberTypes.Event, MemberTypes.Property
                            sTemp &= "Overrides "
                    End Select
                Else
                    ' C# has no overloads keyword, so HasOverloads is not checked in this branch.
                    Select Case mmI.MemberType
                        Case MemberTypes.Method
                            Dim oMethodInfo As MethodInfo = DirectCast(mmI, MethodInfo)
                            With oMethodInfo
                                If .IsVirtual And Not .IsFinal Then 'assume virtual
                                    sTemp &= "override "
                                End If
                            End With
                        Case MemberTypes.Event, MemberTypes.Property
                            sTemp &= "override "
                    End Select
                End If
                Return sTemp
            End Function

            'Description:
            '   Return a string of parameters for the passed memberinfo.
            '   Note: the next two works only with classes that override a virtual member:
            '       There's no need to specify again the input parameters.
            'Input:
            '   mmX - the parent MemberInfo to be processed
            'Output:
            '   String - the parameters string
            Private Shared Function GetParamsString(ByVal mmX As MemberInfo, ByVal LangType As Globals.ELanguageType) As String
                Dim oMethodInfo As MethodInfo = Nothing
                Dim oParams() As ParameterInfo
                Dim oParm As ParameterInfo
                Dim sParams As String = ""
                Dim sParamType As String = ""
                Dim sReturn As String = ""

                ' A failed add accessor lookup, such as an AmbiguousMatchException, is swallowed
                ' and leaves oMethodInfo as Nothing.
                Try
                    Select Case mmX.MemberType
                        Case MemberTypes.Method
                            oMethodInfo = DirectCast(mmX, MethodInfo)
                        Case MemberTypes.Event
                            Dim oEventInfo As EventInfo = DirectCast(mmX, EventInfo)
                            ' An event's parameter list comes from its add accessor, so an
                            ' event stub gets the single delegate parameter that accessor takes.
                            ' A property gives its index parameters.
                            oMethodInfo = oEventInfo.DeclaringType.GetMethod("add_" & oEventInfo.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Case Else
                    End Select
                Catch


                End Try

                ' Only properties go on without a method. An event whose add accessor was not
                ' found returns "" here.
                If oMethodInfo Is Nothing AndAlso mmX.MemberType <> MemberTypes.Property Then Return ""

                ' A property with no index parameters gives an empty array, so the check below
                ' returns "".
                If oMethodInfo Is Nothing Then oParams = DirectCast(mmX, PropertyInfo).GetIndexParameters() Else oParams = oMethodInfo.GetParameters()

                If oParams.GetLength(0) = 0 Then Return ""

                ' Each parameter ends with ", ", and the trailing separator is cut off after the
                ' loop. By-ref types have type text ending in "&" and arrays end in "[]"; both
                ' endings are stripped from the text that is written.
                For Each oParm In oParams
                    sParamType = TypeName(oParm.ParameterType.ToString())
                    If LangType = ELanguageType.eltVBasic Then
                        ' An out parameter whose type text lacks "&" gets ByRef here. One whose
                        ' text ends in "&" gets ByRef only once, from the branch below.
                        If oParm.IsOut AndAlso Not sParamType.EndsWith("&") Then
                            sParams &= "ByRef "
                        End If
                        If sParamType.EndsWith("[]") Then
                            sParams &= oParm.Name & "() As " & sParamType.Substring(0, sParamType.Length - 2)
                        ElseIf sParamType.EndsWith("&") Then
                            ' Example: a parameter named count whose type text is "Foo&" becomes
                            ' "ByRef count As Foo".
                            sParams &= "ByRef " & oParm.Name & " As " & sParamType.Substring(0, sParamType.Length - 1) ' get rid of "&" from type name.
                        Else
                            sParams &= oParm.Name & " As " & sParamType
                        End If
                        sParams &= ", "
                    Else
                        ' In C# the type comes before the name. Out parameters get "out " and
                        ' every "&" removed. Other types whose text has "&" after the first
                        ' character get "ref ", so "Foo&" for x becomes "ref Foo x".
                        If oParm.IsOut Then
                            sParams &= "out "
                            sParamType = sParamType.Replace("&", "")
                        ElseIf sParamType.IndexOf("&") > 0 Then
                            sParams &= "ref "
                            sParamType = sParamType.Replace("&", "") ' get rid of "&" from type name.
                        End If
                        sParams &= sParamType + " " + oParm.Name + ", "
                    End If
                Next

                'get rid of the extra comma
                If sParams.Length > 2 Then
                    ' Example: "a As A, b As B, " becomes "a As A, b As B". With one or more
                    ' parameters, the length is always above 2.
                    sParams = sParams.Substring(0, sParams.Length - 2)
                End If

                Return sParams
            End Function

            'Description:
            '   For a given member, return its return type as known by the CG wizard.
            'Input:
            '   mmX - the input memberinfo
            'Output:
            '   String - the return type as a string.
            Private Shared Function GetReturnTypeString(ByVal mmX As MemberInfo, ByVal LangType As Globals.ELanguageType) As String
                ' VB converts method return types and property types through GetVBType, while C#
                ' uses the full type name. Events always give Sub or void, which GetFullBody
                ' relies on to pick the Sub layout. Any other member kind returns "".
                Dim sType As String = ""

                Select Case mmX.MemberType
                    Case MemberTypes.Method
                        With DirectCast(mmX, MethodInfo)
                            If LangType = ELanguageType.eltVBasic Then
                                sType = GetVBType(.ReturnType)
                            Else
                                sType = TypeName(.ReturnType.FullName)
                            End If
                        End With
                    Case MemberTypes.Property
                        With DirectCast(mmX, PropertyInfo)
                            If LangType = ELanguageType.eltVBasic Then
                                sType = GetVBType(.PropertyType)
                            Else
                                sType = TypeName(.PropertyType.FullName)
                            End If
                        End With
                    Case MemberTypes.Event
                        If LangType = ELanguageType.eltVBasic Then
                            sType = "Sub"
                        Else
                            sType = "void"
                        End If
                End Select

                Return sType
            End Function

        End Class 'ReflectionHelper
    End Class


#End Region

End Class
