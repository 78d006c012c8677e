Option Explicit On
Option Strict Off

Imports EnvDTE80
Imports EnvDTE
Imports Microsoft.VisualBasic.FileIO
Imports DraraRen
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility.Utility
Imports SyvoRix.CodeSMART10.Standards.Standards
Imports SyvoRix.CodeSMART10.Globals.Globals

Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

    Partial Private Class CGenerateCode

        Partial Private Class EnvDTEHelper
            ''' <summary>
            ''' Reads the type part of the element's prototype, keeps its first top-level word, and
            ''' maps it to Visual Basic or C# spelling. For example a C# "int" becomes "Integer "
            ''' for Visual Basic.
            ''' </summary>
            Private Shared Function GetReturnTypeString(ByVal ceX As EnvDTE.CodeElement, ByVal LangType As ELanguageType) As String
                Dim rs As String = ""
                rs = ""

                ' Only functions, events declarations and properties are read; any other element
                ' kind leaves rs empty, and the method then returns a single space.
                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementEventsDeclaration
                        rs = CType(ceX, CodeFunction).Prototype(vsCMPrototype.vsCMPrototypeType).Trim
                    Case vsCMElement.vsCMElementProperty
                        rs = CType(ceX, CodeProperty).Prototype(vsCMPrototype.vsCMPrototypeType)
                End Select

                ' Only the first space-separated word outside brackets is kept, so "int x" gives "int".
                If IndexOfTopLevelSpace(rs) > 0 Then
                    rs = rs.Substring(0, IndexOfTopLevelSpace(rs))
                End If

                ' GetVBType turns C# keywords and void into Visual Basic names such as Sub;
                ' GetCSType only rewrites System.Void as void.
                If LangType = ELanguageType.eltVBasic Then
                    rs = GetVBType(rs)
                Else
                    rs = GetCSType(rs)
                End If

                ' The result always ends in exactly one space.
                rs = rs.Trim & " "
                Return rs
            End Function

            ''' <summary>
            ''' Returns the index of the first space that is not inside (), &lt;&gt; or [] brackets,
            ''' or -1 if there is none. For "List(Of T) x" the space at index 7 is at depth 1 and is
            ''' skipped; the one at index 10 is at depth 0, so 10 is returned.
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

            ''' <summary>
            ''' Returns the parameter declarations as written in the source, joined with ", ", for
            ''' example "ByVal a As Integer, ByRef b As String". Properties and other element kinds
            ''' give an empty string.
            ''' </summary>
            Private Shared Function GetParamsString(ByVal ceX As EnvDTE.CodeElement, ByVal LangType As ELanguageType) As String
                Dim rs As String = ""
                rs = ""
                Dim p As Integer, c As Integer
                Dim arrInits, arrTypes, arrNames As String()
                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementEventsDeclaration

                        Dim ccX As CodeFunction = CType(ceX, CodeFunction)
                        'start fill init array
                        rs = ccX.Prototype(vsCMPrototype.vsCMPrototypeParamNames).Trim
                        ' Text up to the first "(" and after the last ")" is dropped, so "Foo(a,
                        ' b)" leaves "a, b". A "(" at index 0 is not cut because p must be greater
                        ' than 0.
                        p = rs.IndexOf("("c)
                        If p > 0 Then
                            rs = rs.Substring(p + 1)
                        End If
                        ' For an empty list such as "Foo()", only ")" remains after the cut, so rs
                        ' becomes empty.
                        If Not rs.Trim.Equals(")") Then
                            p = rs.LastIndexOf(")"c)
                            If p > 0 Then
                                rs = rs.Substring(0, p)
                            End If
                        Else
                            rs = ""
                        End If
                        rs = rs.Trim
                        ' Splitting an empty string yields one blank element, so an empty
                        ' parameter list still gives an array of length one.
                        arrInits = rs.Split(","c)
                        'end fill init array


                        'start fill types and names array
                        rs = ccX.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).Trim
                        p = rs.IndexOf("("c)
                        If p > 0 Then
                            rs = rs.Substring(p + 1)
                        End If
                        If Not rs.Trim.Equals(")") Then
                            p = rs.LastIndexOf(")"c)
                            If p > 0 Then
                                rs = rs.Substring(0, p)
                            End If
                        Else
                            rs = ""
                        End If
                        rs = rs.Trim

                        arrTypes = rs.Split(","c)
                        Dim er As EditPoint, cpx As EnvDTE.CodeParameter

                        Try
                            ' arrNames and arrTypes refer to the same array, so each slot written
                            ' below replaces the type text that was there.
                            arrNames = arrTypes
                            er = ccX.StartPoint.CreateEditPoint()
                            For c = 1 To ccX.Parameters.Count
                                cpx = CType(ccX.Parameters.Item(c), CodeParameter)
                                ' The edit point is moved to the parameter's start, and the text
                                ' up to its end is read, which includes modifiers such as ByVal,
                                ' ref or out.
                                er.MoveToLineAndOffset(cpx.StartPoint.Line, cpx.StartPoint.LineCharOffset)
                                arrNames(c - 1) = er.GetText(cpx.EndPoint)
                            Next
                        Catch ex As Exception
                            ' On any failure, slots already written keep the source text and the
                            ' rest keep the type text from the prototype.
                            arrNames = arrTypes
                        Finally
                            er = Nothing
                        End Try

                        'this name may contain beforefiled modifiers like optional, ref, about which is RenderedType property
                        'end fill types and names

                        rs = ""

                        ' Only parameters with a non-blank name are added; both language branches
                        ' add the same text.
                        If arrInits.GetLength(0) > 0 Then
                            For c = 0 To arrInits.GetLength(0) - 1
                                If arrInits(c).Trim.Length > 0 Then
                                    If LangType = ELanguageType.eltVBasic Then
                                        rs &= arrNames(c) & ", "
                                    Else
                                        rs &= arrNames(c) & ", "
                                    End If
                                End If

                            Next

                        Else
                            rs = ""
                        End If

                        ' This removes the trailing ", " left by the loop.
                        If rs.Length > 2 Then
                            rs = rs.Substring(0, rs.Length - 2)
                        End If

                End Select

                Return rs
            End Function

            ''' <summary>
            ''' Builds the stub body that calls the base member and, for a non-void type, stores and
            ''' returns its result. sRetType is trimmed before use, so a trailing space such as
            ''' GetReturnTypeString adds makes no difference.
            ''' </summary>
            Public Shared Function GetBodyString(ByVal ceX As EnvDTE.CodeElement, ByVal sRetType As String, ByVal LangType As ELanguageType) As String
                Dim sRetVal As String = ""
                Dim sBody As String = ""
                Dim bIsProp As Boolean
                Try
                    ' The cast throws when the element is not a property, and the Catch turns that
                    ' into False.
                    bIsProp = CType(ceX, CodeProperty) IsNot Nothing
                Catch ex As Exception
                    bIsProp = False
                End Try

                ' Only whether sRetVal is empty is read below; the literals themselves never reach
                ' the generated text. The names void, sub and system.void give an empty value, so
                ' no result variable is generated.
                Select Case sRetType.Trim.ToLower
                    Case "void", "sub", "system.void"
                        sRetVal = ""
                    Case "int", "byte", "decimal", "double", "long", "float", "short", "sbyte", "uint", "ushort", _
                        "ulong", "integer", "single", "system.int16", "system.int32", "system.int64", _
                        "system.decimal", "system.byte", "system.double", "system.sbyte", "system.single", _
                        "system.uint16", "system.uint32", "system.uint64"
                        sRetVal = "0"
                    Case "char", "system.char"
                        sRetVal = """""c"
                    Case "string", "system.string"
                        sRetVal = """"""
                    Case "bool", "boolean", "system.boolean"
                        sRetVal = "false"
                    Case Else
                        ' Any type not listed, such as Object, gets a non-empty value and so still
                        ' gets a result variable.
                        sRetVal = " "
                End Select

                Dim sRetVarName As String = ""
                ' This asks the naming standards for a variable name based on "Value" and the
                ' return type.
                sRetVarName = GetStdVariableName("Value", sRetType.Trim, LangType)

                If LangType = ELanguageType.eltVBasic Then
                    If sRetVal.Length > 0 Then
                        sBody = _
                            "Dim " & sRetVarName & " As " & sRetType.Trim _
                            & Environment.NewLine & Environment.NewLine _
                            & S_TODO_VB & Environment.NewLine _
                            & sRetVarName & " = MyBase." & ceX.Name & IIf(Not bIsProp, "(" & GetParamsString_Simple(ceX, LangType) & ")", "").ToString _
                            & Environment.NewLine & Environment.NewLine _
                            & "Return " & sRetVarName
                    Else
                        sBody = S_TODO_VB & Environment.NewLine & "MyBase." & ceX.Name & "(" & GetParamsString_Simple(ceX, LangType) & ")"
                    End If

                Else
                    If sRetVal.Length > 0 Then
                        sBody = _
                            sRetType.Trim & " " & sRetVarName & ";" _
                            & Environment.NewLine & Environment.NewLine _
                            & S_TODO_CS & Environment.NewLine _
                            & sRetVarName & " = base." & ceX.Name & IIf(Not bIsProp, "(" & GetParamsString_Simple(ceX, LangType) & ");", ";").ToString _
                            & Environment.NewLine & Environment.NewLine _
                            & "return " & sRetVarName & ";"
                    Else
                        sBody = S_TODO_CS & Environment.NewLine & "base." & ceX.Name & "(" & GetParamsString_Simple(ceX, LangType) & ");"

                    End If



                End If

                Return sBody

            End Function

            ''' <summary>
            ''' Returns the arguments for calling the base member, as names only, joined with ", ".
            ''' For C# it keeps a ref or out prefix so the call matches the declaration.
            ''' </summary>
            Private Shared Function GetParamsString_Simple(ByVal ceX As EnvDTE.CodeElement, ByVal LangType As ELanguageType) As String
                Dim rs As String = ""
                rs = ""
                Dim p As Integer, c As Integer
                Dim arrInits, arrTypes, arrNames As String()
                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementEventsDeclaration

                        Dim ccX As CodeFunction = CType(ceX, CodeFunction)
                        'start fill init array
                        rs = ccX.Prototype(vsCMPrototype.vsCMPrototypeParamNames).Trim
                        p = rs.IndexOf("("c)
                        If p > 0 Then
                            rs = rs.Substring(p + 1)
                        End If
                        If Not rs.Trim.Equals(")") Then
                            p = rs.LastIndexOf(")"c)
                            If p > 0 Then
                                rs = rs.Substring(0, p)
                            End If
                        Else
                            rs = ""
                        End If
                        rs = rs.Trim
                        arrInits = rs.Split(","c)
                        'end fill init array


                        'start fill types and names array
                        rs = ccX.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).Trim
                        p = rs.IndexOf("("c)
                        If p > 0 Then
                            rs = rs.Substring(p + 1)
                        End If
                        If Not rs.Trim.Equals(")") Then
                            p = rs.LastIndexOf(")"c)
                            If p > 0 Then
                                rs = rs.Substring(0, p)
                            End If
                        Else
                            rs = ""
                        End If
                        rs = rs.Trim

                        arrTypes = rs.Split(","c)

                        Dim er As EditPoint, cpx As EnvDTE.CodeParameter

                        Try
                            ' As in GetParamsString, arrNames and arrTypes share one array; here
                            ' the source text in arrNames is only used to detect ref and out.
                            arrNames = arrTypes
                            er = ccX.StartPoint.CreateEditPoint()
                            For c = 1 To ccX.Parameters.Count
                                cpx = CType(ccX.Parameters.Item(c), CodeParameter)
                                er.MoveToLineAndOffset(cpx.StartPoint.Line, cpx.StartPoint.LineCharOffset)
                                arrNames(c - 1) = er.GetText(cpx.EndPoint)
                            Next
                        Catch ex As Exception
                            arrNames = arrTypes
                        Finally
                            er = Nothing
                        End Try

                        'this name may contain beforefiled modifiers like optional, ref, about which is RenderedType property
                        'end fill types and names

                        rs = ""

                        If arrInits.GetLength(0) > 0 Then
                            For c = 0 To arrInits.GetLength(0) - 1
                                If arrInits(c).Trim.Length > 0 Then
                                    ' Visual Basic call sites do not repeat ByRef, so plain names
                                    ' are used.
                                    If LangType = ELanguageType.eltVBasic Then
                                        rs &= arrInits(c) & ", "
                                    Else
                                        ' The prefix test needs the parameter's source text to
                                        ' begin exactly with "ref " or "out ", as in "ref int b".
                                        If arrNames(c).StartsWith("ref ") Then
                                            rs &= "ref " & arrInits(c) & ", "
                                        ElseIf arrNames(c).StartsWith("out ") Then
                                            rs &= "out " & arrInits(c) & ", "
                                        Else
                                            rs &= arrInits(c) & ", "
                                        End If
                                    End If
                                End If

                            Next
                        Else
                            rs = ""
                        End If

                        If rs.Length > 2 Then
                            rs = rs.Substring(0, rs.Length - 2)
                        End If

                End Select

                Return rs
            End Function


            ''' <summary>
            ''' Returns the name proposed by the standards object m_oStdNames for the given base
            ''' name and type, or Name itself when that object is missing or proposes a blank name.
            ''' </summary>
            Friend Shared Function GetStdVariableName(ByVal Name As String, ByVal TypeName As String, ByVal LangType As ELanguageType) As String
                Dim sVarName As String = Name
                GetStdVariableName = sVarName
                If Not m_oStdNames Is Nothing Then
                    Dim ft As EFileType
                    ' For a language other than Visual Basic or C#, ft keeps the enum's default
                    ' value.
                    If LangType = ELanguageType.eltVBasic Then
                        ft = EFileType.EFile_Basic
                    ElseIf LangType = ELanguageType.eltCSharp Then
                        ft = EFileType.EFile_CSharp
                    End If
                    sVarName = _
                        m_oStdNames.GetStdVariableName(Name, TypeName, 0, ft)
                End If

                ' When the proposal is blank, the function falls through and returns the value
                ' assigned at its start, which is Name.
                If sVarName.Trim.Length > 0 Then
                    Return sVarName
                End If
            End Function

            ''' <summary>
            ''' Only System.Void is rewritten; every other type name is returned trimmed and
            ''' unchanged.
            ''' </summary>
            Private Shared Function GetCSType(ByVal CSharpType As String) As String
                Return CSharpType.Replace("System.Void", "void").Trim
            End Function

            ''' <summary>
            ''' Maps C# keywords and void forms to Visual Basic type names. Names not listed, such
            ''' as System.Int32 or a user type, pass through trimmed and unchanged.
            ''' </summary>
            Private Shared Function GetVBType(ByVal CSharpType As String) As String
                Dim rs As String = ""
                rs = CSharpType.Trim
                Select Case rs
                    Case "void", "Void", "System.Void"
                        rs = "Sub"
                    Case "int"
                        rs = "Integer"
                    Case "object"
                        rs = "Object"
                    Case "bool"
                        rs = "Boolean"
                    Case "byte"
                        rs = "Byte"
                    Case "char"
                        rs = "Char"
                    Case "decimal"
                        rs = "Decimal"
                    Case "double"
                        rs = "Double"
                    Case "long"
                        rs = "Long"
                    Case "short"
                        rs = "Short"
                    Case "string"
                        rs = "String"
                    Case "float"
                        rs = "single"
                    Case "sbyte"
                        rs = "System.SByte"
                    Case "ushort"
                        rs = "System.UInt16"
                    Case "uint"
                        rs = "System.UInt32"
                    Case "ulong"
                        rs = "System.UInt64"
                End Select
                GetVBType = rs
            End Function

            ''' <summary>
            ''' Turns a C# ref or out type and array brackets into Visual Basic form for slot i. For
            ''' type "ref int[]" and name "x", the type becomes " int" and the name becomes "ByRef
            ''' x()".
            ''' </summary>
            Private Shared Sub ModifyIfNecessary(ByRef aNames As String(), ByRef aTypes As String(), ByVal i As Integer)
                Dim p As Integer
                p = aTypes(i).IndexOf("ref ")
                If p >= 0 Then
                    ' Cutting at p + 3 keeps the space after "ref" or "out", so the type keeps a
                    ' leading space.
                    aTypes(i) = aTypes(i).Substring(p + 3)
                    aNames(i) = "ByRef " & aNames(i)
                End If
                p = aTypes(i).IndexOf("out ")
                If p >= 0 Then
                    aTypes(i) = aTypes(i).Substring(p + 3)
                    aNames(i) = "ByRef " & aNames(i)
                End If

                ' Brackets at index 0 are ignored. Otherwise every "[]" is removed from the type
                ' and a single "()" is added to the name.
                p = aTypes(i).IndexOf("[]")
                If p > 0 Then
                    aTypes(i) = aTypes(i).Replace("[]", "")
                    aNames(i) = aNames(i) & "()"
                End If
            End Sub

        End Class

        Partial Private Class ReflectionHelper

            Private Const m_Sep As String = "___"
            ''' <summary>
            ''' Joins the type's full name and the parent key with "___", so System.String under
            ''' parent key "root" gives "System.String___root".
            ''' </summary>
            Public Shared Function GetKey(ByVal tpX As System.Type, ByVal ParentKey As String) As String
                Return tpX.FullName & m_Sep & ParentKey
            End Function

            ''' <summary>
            ''' Decides whether a member can be overridden, from the virtual, static and final flags
            ''' of the method or accessor.
            ''' </summary>
            Public Shared Function CanBeOverriden(ByVal mmX As System.Reflection.MemberInfo) As Boolean
                Dim rs As Boolean = False

                Select Case mmX.MemberType
                    Case System.Reflection.MemberTypes.Method
                        With CType(mmX, System.Reflection.MethodInfo)
                            ' A method counts only if it is virtual, not static and not final; a
                            ' NotOverridable Overrides method is virtual but final, so it gives
                            ' False.
                            rs = .IsVirtual And Not .IsStatic And Not .IsFinal
                        End With

                    Case System.Reflection.MemberTypes.Property
                        With CType(mmX, System.Reflection.PropertyInfo)
                            ' A property that can be neither read nor written gives False without
                            ' any lookup.
                            If .CanRead Or .CanWrite Then
                                Dim gt As System.Reflection.MethodInfo = Nothing
                                Dim st As System.Reflection.MethodInfo = Nothing

                                Try
                                    ' GetMethod finds public and non-public methods here, and it
                                    ' throws AmbiguousMatchException when the name is overloaded.
                                    ' Any exception here is swallowed and treated as no getter.
                                    gt = .DeclaringType.GetMethod("get_" & .Name, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                                Catch ex As Exception
                                End Try

                                If Not gt Is Nothing Then
                                    ' The getter decides on its own. The setter is checked only
                                    ' when no getter is found.
                                    rs = gt.IsVirtual And Not gt.IsStatic And Not gt.IsFinal
                                Else
                                    Try
                                        st = .DeclaringType.GetMethod("set_" & .Name, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                                    Catch ex As Exception
                                    End Try
                                    If Not st Is Nothing Then
                                        rs = st.IsVirtual And Not st.IsStatic And Not st.IsFinal
                                    Else
                                        rs = False
                                    End If
                                End If
                            Else
                                rs = False
                            End If

                        End With

                    ' As with properties, the accessors are found by name on the declaring type. A
                    ' lookup that throws is treated as not found, and an event with neither
                    ' accessor gives False.
                    Case System.Reflection.MemberTypes.Event
                        With CType(mmX, System.Reflection.EventInfo)
                            Dim ad As System.Reflection.MethodInfo = Nothing
                            Dim rm As System.Reflection.MethodInfo = Nothing

                            Try
                                ' Events are judged by the add accessor. The remove accessor is
                                ' checked only when no add accessor is found.
                                ad = .DeclaringType.GetMethod("add_" & .Name, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                            Catch ex As Exception
                            End Try


                            If Not ad Is Nothing Then
                                rs = ad.IsVirtual And Not ad.IsStatic And Not ad.IsFinal
                            Else
                                Try
                                    rm = .DeclaringType.GetMethod("remove_" & .Name, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                                Catch ex As Exception
                                End Try
                                If Not rm Is Nothing Then
                                    rs = rm.IsVirtual And Not rm.IsStatic And Not rm.IsFinal
                                Else
                                    rs = False
                                End If
                            End If
                        End With

                    ' Every other member kind, such as fields, constructors and nested types,
                    ' gives True, so this function alone does not exclude them.
                    Case Else
                        rs = True

                End Select
                Return rs
            End Function

        End Class

    End Class

End Class
