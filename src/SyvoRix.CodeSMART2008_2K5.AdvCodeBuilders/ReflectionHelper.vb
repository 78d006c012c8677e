' Reflection utilities that classify, key and label the members of a base type. GetBaseMembers
' collects a type's own events, methods and properties into a Hashtable of CBaseMember objects
' keyed by their Key. CanBeOverriden and HasOverloads answer yes/no questions about one member by
' reading the flags of its method or of its accessor methods. The GetKey overloads build composite
' strings joined by the three-underscore separator, GetControlLetter maps a type or member kind to
' a one-letter code, and the GetText overloads build display text. All members are Shared and hold
' no state beyond the separator constant, though HasOverloads reads the outer mm_LangType.
Imports Microsoft.VisualBasic
Imports System.Collections
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Drawing.Text
Imports CyvaTor

Imports SyvoRix.CodeSMART2008_2K5.IDEInfo
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility

Partial Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

    Partial Private Class CGenerateCode

        Partial Private Class ReflectionHelper

            ''' <summary>
            ''' Joins the parts of every key built by both GetKey overloads, so changing it changes
            ''' every key.
            ''' </summary>
            Private Const m_Sep As String = "___"
            ''' <summary>
            ''' Key for a type is its full name, the separator and the parent key; e.g.
            ''' System.String with parent key "P" gives "System.String___P".
            ''' </summary>
            Public Shared Function GetKey(ByVal tpX As Type, ByVal ParentKey As String) As String
                Return tpX.FullName & m_Sep & ParentKey
            End Function

            ''' <summary>
            ''' A member counts as overridable only when its method, or for properties and events
            ''' the first accessor found, is virtual, not static and not final, so a sealed override
            ''' (virtual and final) counts as not overridable.
            ''' </summary>
            Public Shared Function CanBeOverriden(ByVal mmX As System.Reflection.MemberInfo) As Boolean
                Dim bRet As Boolean = False

                ' Any member kind other than method, property or event falls to Case Else and is
                ' reported as overridable.
                Select Case mmX.MemberType
                    Case MemberTypes.Method
                        Dim oM As MethodInfo
                        oM = CType(mmX, MethodInfo)
                        Return oM.IsVirtual And Not oM.IsStatic And Not oM.IsFinal

                    Case MemberTypes.Property
                        Dim pM As PropertyInfo
                        pM = CType(mmX, PropertyInfo)
                        ' A property with neither accessor has nothing to inspect.
                        If pM.CanRead = False And pM.CanWrite = False Then
                            Return False
                        End If

                        Dim oM As MethodInfo = Nothing
                        Dim om_set As MethodInfo = Nothing
                        ' GetMethod finds public and non-public methods here and throws
                        ' AmbiguousMatchException when several methods share the name; an
                        ' ambiguous accessor leaves oM as Nothing.
                        Try
                            oM = pM.DeclaringType.GetMethod("get_" & pM.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                            'Nothing
                        End Try

                        ' A found getter decides alone; the setter is consulted only when no
                        ' getter could be found, as for a write-only property.
                        If Not oM Is Nothing Then
                            Return oM.IsVirtual And Not oM.IsStatic And Not oM.IsFinal
                        End If

                        Try
                            om_set = pM.DeclaringType.GetMethod("set_" & pM.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                            'Nothing
                        End Try

                        ' If neither accessor is found, the Select falls through and bRet's False
                        ' is returned.
                        If Not om_set Is Nothing Then
                            Return om_set.IsVirtual And Not om_set.IsStatic And Not om_set.IsFinal
                        End If

                    Case MemberTypes.Event
                        Dim eM As EventInfo
                        Dim emAdd As MethodInfo = Nothing
                        Dim emRemove As MethodInfo = Nothing
                        eM = CType(mmX, EventInfo)

                        Try
                            emAdd = eM.DeclaringType.GetMethod("add_" & eM.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                            'Nothing
                        End Try

                        ' Same order as for properties: add decides when found, remove is the
                        ' fallback, and False is returned when neither is found.
                        If Not emAdd Is Nothing Then
                            Return emAdd.IsVirtual And Not emAdd.IsStatic And Not emAdd.IsFinal
                        End If


                        Try
                            emRemove = eM.DeclaringType.GetMethod("remove_" & eM.Name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                        Catch
                            'Nothing
                        End Try

                        If Not emRemove Is Nothing Then
                            Return emRemove.IsVirtual And Not emRemove.IsStatic And Not emRemove.IsFinal
                        End If

                    Case Else

                        Return True

                End Select

                Return bRet
            End Function

            ''' <summary>
            ''' Reports True when tpBase declares another method with the same name as oMember; only
            ''' runs when mm_LangType is Visual Basic, and for any other language or a member that
            ''' is not a MethodInfo it returns False.
            ''' </summary>
            Public Shared Function HasOverloads(ByVal oMember As System.Reflection.MemberInfo, ByVal tpBase As Type) As Boolean
                Dim bRet As Boolean = False
                Dim oM As MethodInfo

                Try
                    ' Exit Function returns the function's default False here, not bRet.
                    If mm_LangType <> ELanguageType.eltVBasic Then
                        Exit Function
                    End If

                    ' A property or event fails this cast with InvalidCastException, which the
                    ' Catch turns into a False result.
                    oM = CType(oMember, MethodInfo)
                    If oM Is Nothing Then
                        Exit Function
                    End If
                Catch
                    Exit Function
                End Try

                Dim bMAtt As BindingFlags
                Dim fmInfos As System.Reflection.MemberInfo()
                bMAtt = BindingFlags.DeclaredOnly Or _
                        BindingFlags.Instance Or _
                        BindingFlags.Static Or _
                        BindingFlags.Public Or _
                        BindingFlags.NonPublic

                ' With a Nothing filter FindMembers returns every event, method and property
                ' tpBase itself declares, static or instance, of any visibility; inherited members
                ' are not included because of DeclaredOnly.
                fmInfos = tpBase.FindMembers(MemberTypes.Event Or _
                                             MemberTypes.Method Or _
                                             MemberTypes.Property, _
                                             bMAtt, _
                                             Nothing, _
                                             tpBase)
                If fmInfos.GetLength(0) > 0 Then
                    Dim iZ As Integer
                    Dim mI As System.Reflection.MemberInfo
                    Dim oM2 As MethodInfo

                    For iZ = 0 To fmInfos.GetLength(0) - 1
                        mI = fmInfos(iZ)

                        Try
                            ' Same-named properties or events fail the MethodInfo cast and are
                            ' skipped by the Catch, so only methods count as overloads.
                            If mI.Name = oMember.Name Then
                                oM2 = CType(mI, MethodInfo)
                                ' oMember's own entry has the same handle and is passed over; e.g.
                                ' if tpBase declares Foo(Integer) and Foo(String), asking about
                                ' Foo(Integer) reaches Foo(String) and returns True.
                                If oM2.MethodHandle.GetHashCode <> oM.MethodHandle.GetHashCode Then
                                    bRet = True
                                    Exit For
                                End If
                            End If
                        Catch
                            'nothing
                        End Try
                    Next
                End If

                Return bRet
            End Function

            ''' <summary>
            ''' One CBaseMember per declared event, method or property that passes MemberInfoFilter,
            ''' each initialised with tpBase and sBaseKey; when nothing is found the result is
            ''' Nothing rather than an empty table, so callers must check for Nothing.
            ''' </summary>
            Public Shared Function GetBaseMembers(ByVal tpBase As Type, ByVal sBaseKey As String, ByVal bParentIsInterface As Boolean) As Hashtable
                Dim bMAtt As BindingFlags
                Dim fmInfos As System.Reflection.MemberInfo()
                bMAtt = BindingFlags.DeclaredOnly Or _
                        BindingFlags.Instance Or _
                        BindingFlags.Static Or _
                        BindingFlags.Public Or _
                        BindingFlags.NonPublic

                fmInfos = tpBase.FindMembers(MemberTypes.Event Or _
                                             MemberTypes.Method Or _
                                             MemberTypes.Property, _
                                             bMAtt, _
                                             New MemberFilter(AddressOf MemberInfoFilter), _
                                             tpBase)
                ' A missing array and an empty one both give Nothing.
                If fmInfos Is Nothing Then
                    Return Nothing
                End If
                If fmInfos.GetLength(0) = 0 Then
                    Return Nothing
                End If

                Dim Member As CBaseMember
                Dim MemberInfo As System.Reflection.MemberInfo
                Dim bmDic As Hashtable
                Dim iZ As Integer


                bmDic = New Hashtable
                For iZ = 0 To fmInfos.GetLength(0) - 1
                    MemberInfo = fmInfos(iZ)
                    Member = New CBaseMember
                    Member.InitInfo(MemberInfo, tpBase, sBaseKey)

                    ' Hashtable.Add throws on a duplicate key; the Catch drops the later member,
                    ' so the first member with a given Key is kept.
                    Try
                        bmDic.Add(Member.Key, Member)
                    Catch
                        'nothing
                    End Try
                Next


                Return bmDic
            End Function

            Public Shared Function GetControlLetter(ByVal tpX As Type) As String
                Dim tpT As Type
                tpT = tpX

                ' Order matters: enums are also value types, so IsEnum must be tested before
                ' IsValueType or an enum would get "c"; e.g. System.DayOfWeek is neither class nor
                ' interface, is an enum, and gets "d".
                If tpT.IsClass = True Then
                    Return "a"
                ElseIf tpT.IsInterface = True Then
                    Return "b"
                ElseIf tpT.IsEnum = True Then
                    Return "d"
                ElseIf tpT.IsValueType = True Then
                    Return "c"
                Else
                    Return "k"
                End If
            End Function

            ''' <summary>
            ''' The member letters never overlap the letters returned for types.
            ''' </summary>
            Public Shared Function GetControlLetter(ByVal mmX As System.Reflection.MemberInfo) As String
                Select Case mmX.MemberType
                    Case MemberTypes.Method
                        Return "m"

                    Case MemberTypes.Property
                        Return "n"

                    Case MemberTypes.Event
                        Return "o"

                    Case Else
                        Return "z"

                End Select
            End Function

            ''' <summary>
            ''' Methods use their parameter types from GetParamTypes as the middle part, so
            ''' overloads get different keys; properties and events repeat their name, and other
            ''' kinds leave it empty, giving two adjacent separators.
            ''' </summary>
            Public Shared Function GetKey(ByVal mmX As System.Reflection.MemberInfo, ByVal ParentKey As String) As String
                Dim sPars As String = ""
                Select Case mmX.MemberType
                    Case MemberTypes.Method
                        Dim mtdX As MethodInfo
                        mtdX = CType(mmX, MethodInfo)
                        sPars = GetParamTypes(mtdX)

                    Case MemberTypes.Property
                        sPars = mmX.Name

                    Case MemberTypes.Event
                        sPars = mmX.Name

                End Select

                ' E.g. a property Text declared on Control with parent key "P" gives GetName's
                ' text followed by "___Text___Control___P"; DeclaringType.Name has no namespace,
                ' so same-named types in different namespaces share this part.
                sPars = GetName(mmX) & m_Sep & sPars & m_Sep & mmX.DeclaringType.Name & m_Sep & ParentKey

                Return sPars

            End Function

            Public Shared Function GetText(ByVal tpX As Type, Optional ByVal UseFullName As Boolean = False) As String

                If UseFullName Then
                    Return TypeName(tpX.FullName)
                End If
                ' Without UseFullName the short name without namespace is returned, e.g. "String"
                ' for System.String.
                Return tpX.Name

            End Function

            ''' <summary>
            ''' Methods show their parameter types in parentheses, while properties and events
            ''' always get an empty "()" whatever their parameters; other kinds show the bare name.
            ''' </summary>
            Public Shared Function GetText(ByVal mmX As System.Reflection.MemberInfo) As String

                Dim sText As String = ""
                sText = GetName(mmX)
                Select Case mmX.MemberType
                    Case MemberTypes.Method
                        Return sText & "(" & GetParamTypes(CType(mmX, MethodInfo)) & ")"

                    Case MemberTypes.Property
                        Return sText & "()"

                    Case MemberTypes.Event
                        Return sText & "()"

                    Case Else
                        Return sText

                End Select

            End Function

        End Class

    End Class

End Class
