' Generates override body text for Visual Basic or C# from EnvDTE code model elements.
' GetBodyString picks a layout from the return type: non-void members get a local retVal that
' receives the base member's value and is returned, while void members get a bare base call, each
' after S_TODO_VB or S_TODO_CS. The argument list for that call comes from GetParamsString_Simple,
' which cuts parameter names out of the function's prototype and, for C#, restores ref or out by
' reading each parameter's source text through an EditPoint. The remaining helpers translate type
' names between C# and Visual Basic, rewrite ref, out and array parameters into Visual Basic form,
' and look up a standard variable name through m_oStdNames when it is set.
Imports EnvDTE
Imports System.Environment
Imports CyvaTor
Imports LordeRiaNamingStandardsNet2K5
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Advanced.Utility

Partial Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

    Partial Private Class CGenerateCode

        Partial Private Class EnvDTEHelper


            ''' -----------------------------------------------------------------------------
            ''' <param name="ceX">The code element (Methdod/Property...) to generate the body for.</param>
            ''' <param name="sRetType">The return type of the Methdod/Property...</param>
            ''' <param name="LangType">The programing language.</param>
            ''' <returns>The body including the ReturnStatement.</returns>
            ''' -----------------------------------------------------------------------------
            Public Shared Function GetBodyString(ByVal ceX As EnvDTE.CodeElement, ByVal sRetType As String, ByVal LangType As Globals.ELanguageType) As String
                Dim sDefaultVal As String = ""
                Dim bIsProperty As Boolean
                Dim ProtoType As String = ""

                Try
                    ' Casting a code element of another kind to CodeProperty throws, and the Catch
                    ' treats that as not a property; properties are later called without
                    ' parentheses.
                    bIsProperty = (Not CType(ceX, CodeProperty) Is Nothing)
                Catch
                    bIsProperty = False
                End Try

                ' Matching uses the trimmed, lower-cased text, so "Integer", "System.Int32" and
                ' "int" reach the same branch.
                Select Case sRetType.Trim.ToLower
                    Case "void", "sub" _
                          , "system.void"
                        ' Void types leave the value empty, which selects the bare base-call
                        ' layout below.
                        sDefaultVal = ""

                    Case "int" _
                        , "byte" _
                        , "decimal" _
                        , "double" _
                        , "long" _
                        , "float" _
                        , "short" _
                        , "sbyte" _
                        , "uint" _
                        , "ushort" _
                        , "ulong" _
                        , "integer" _
                        , "single" _
                        , "system.int16" _
                        , "system.int32" _
                        , "system.int64" _
                        , "system.decimal" _
                        , "system.byte" _
                        , "system.double" _
                        , "system.sbyte" _
                        , "system.single" _
                        , "system.uint16" _
                        , "system.uint32" _
                        , "system.uint64"
                        sDefaultVal = "0"

                    Case "char" _
                        , "system.char"
                        sDefaultVal = """""c" 'Char

                    Case "string" _
                        , "system.string"
                        sDefaultVal = """""" 'String

                    Case "bool" _
                        , "boolean" _
                        , "system.boolean"
                        sDefaultVal = "false"

                    Case Else
                        ' A single space, not empty, so any unlisted type such as object or a user
                        ' type also gets the retVal layout; below, only the length of sDefaultVal
                        ' is tested.
                        sDefaultVal = " "
                End Select


                Dim LocalVariableName As String = ""

                LocalVariableName = "retVal"

                ' E.g. for a Visual Basic method Foo returning Integer the lines are "Dim retVal
                ' As Integer", a blank line, S_TODO_VB, "retVal = MyBase.Foo(args)", a blank line
                ' and "Return retVal", where args is GetParamsString_Simple's result; a property
                ' drops "(args)".
                If LangType = ELanguageType.eltVBasic Then
                    If sDefaultVal.Length > 0 Then
                        ' IIf evaluates both of its arguments, so GetParamsString_Simple runs for
                        ' properties too; it returns "" for anything that is not a function.
                        ProtoType = "Dim " & LocalVariableName & " As " & sRetType.Trim & Environment.NewLine & _
                                        Environment.NewLine & _
                                        S_TODO_VB & Environment.NewLine & _
                                        LocalVariableName & " = MyBase." & _
                                        ceX.Name & _
                                        (IIf(bIsProperty = False, "(" & GetParamsString_Simple(ceX, LangType) & ")", "")).ToString & _
                                        Environment.NewLine & _
                                        Environment.NewLine & _
                                        "Return " & LocalVariableName
                    Else
                        ' The void layout always adds parentheses, property or not, and has no
                        ' Return.
                        ProtoType = S_TODO_VB & Environment.NewLine & _
                                        "MyBase." & _
                                        ceX.Name & _
                                        "(" & _
                                        GetParamsString_Simple(ceX, LangType) & _
                                        ")"
                    End If
                Else
                    ' C# mirrors the same steps: for return type int the lines are "int retVal;",
                    ' S_TODO_CS, "retVal = base.Foo(args);" and "return retVal;", and a property
                    ' ends in "base.Foo;".
                    If sDefaultVal.Length > 0 Then
                        ProtoType = sRetType.Trim() & _
                                            " " & _
                                            LocalVariableName & _
                                            ";" & _
                                            Environment.NewLine & _
                                            Environment.NewLine & _
                                            S_TODO_CS & Environment.NewLine & _
                                            LocalVariableName & " = base." & _
                                            ceX.Name & _
                                            (IIf(bIsProperty = False, "(" & GetParamsString_Simple(ceX, LangType) & ");", ";")).ToString & _
                                            Environment.NewLine & _
                                            Environment.NewLine & _
                                            "return " & LocalVariableName & _
                                            ";"
                    Else
                        ProtoType = S_TODO_CS & Environment.NewLine & _
                                        "base." & _
                                        ceX.Name & _
                                        "(" & _
                                        GetParamsString_Simple(ceX, LangType) & _
                                        ");"
                    End If
                End If

                Return ProtoType
            End Function
            ''' -----------------------------------------------------------------------------
            ''' <param name="ceX">The code element (Methdod/Property...) to generate the body for.</param>
            ''' <param name="LangType">The programing language.</param>
            ''' <returns>The parameter string for the Methdod/Property...</returns>
            ''' -----------------------------------------------------------------------------
            Private Shared Function GetParamsString_Simple(ByVal ceX As EnvDTE.CodeElement, ByVal LangType As Globals.ELanguageType) As String
                Dim sX As String = ""
                sX = ""

                ' Only functions get an argument list; properties and other kinds return "".
                If ceX.Kind = EnvDTE.vsCMElement.vsCMElementFunction Then
                    Dim mfX As EnvDTE.CodeFunction

                    'Parse the string by hand to find out which parameter includes "ref"/"out" and which don't
                    mfX = CType(ceX, EnvDTE.CodeFunction)
                    ' The names prototype is cut between the first "(" and the last ")"; e.g.
                    ' "Foo()" leaves just ")", which becomes "". If "(" is missing or first,
                    ' nothing is cut from the front.
                    sX = mfX.Prototype(vsCMPrototype.vsCMPrototypeParamNames).Trim
                    Dim iPos As Integer
                    iPos = sX.IndexOf("("c)
                    If iPos > 0 Then
                        sX = sX.Substring(iPos + 1)
                    End If

                    If sX.Trim.Equals(")") = False Then
                        iPos = sX.LastIndexOf(")"c)
                        If iPos > 0 Then
                            sX = sX.Substring(0, iPos)
                        End If
                    Else
                        sX = ""
                    End If

                    sX = sX.Trim
                    ' Despite its name saTypes holds the parameter names; for an empty list Split
                    ' yields one empty element, which the loop below skips.
                    Dim saTypes As String() = sX.Split(","c)

                    ' The same cutting on the types prototype fills saTypesWithNames, the fallback
                    ' for the ref/out test.
                    sX = mfX.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).Trim
                    iPos = sX.IndexOf("("c)
                    If iPos > 0 Then
                        sX = sX.Substring(iPos + 1)
                    End If

                    If sX.Trim.Equals(")") = False Then
                        iPos = sX.LastIndexOf(")"c)
                        If iPos > 0 Then
                            sX = sX.Substring(0, iPos)
                        End If
                    Else
                        sX = ""
                    End If


                    sX = sX.Trim
                    Dim saTypesWithNames As String() = sX.Split(","c)
                    Dim saParamTexts As String()
                    Dim iParam As Integer


                    Try
                        Dim epStart As EditPoint
                        Dim Param As CodeParameter
                        Dim i As Integer

                        ' saParamTexts is the same array as saTypesWithNames, so entries written
                        ' in the loop replace type strings, and any entry not reached keeps its
                        ' type string.
                        saParamTexts = saTypesWithNames
                        epStart = mfX.StartPoint.CreateEditPoint
                        For i = 1 To mfX.Parameters.Count
                            Param = CType(mfX.Parameters.Item(i), CodeParameter)

                            ' Reads each parameter's own source text from its start to its end
                            ' point, which in C# includes a ref or out modifier; Parameters items
                            ' are 1-based, hence i - 1.
                            epStart.MoveToLineAndOffset(Param.StartPoint.Line, Param.StartPoint.LineCharOffset)
                            saParamTexts(i - 1) = epStart.GetText(Param.EndPoint)
                        Next

                        epStart = Nothing
                    Catch exT As Exception
                        ' On any failure the type strings are used; entries already overwritten
                        ' stay overwritten, as it is the same array.
                        saParamTexts = saTypesWithNames
                    End Try


                    sX = ""
                    If saTypes.GetLength(0) > 0 Then
                        For iParam = 0 To saTypes.GetLength(0) - 1
                            ' Blank entries, as from an empty list, add nothing.
                            If saTypes(iParam).Trim.Length > 0 Then
                                ' Visual Basic passes ByRef arguments without a marker, so names
                                ' are used as they are; C# must repeat ref or out at the call,
                                ' taken from the start of the parameter text, e.g. a parameter
                                ' declared "ref int x" yields "ref x".
                                If LangType = ELanguageType.eltVBasic Then
                                    sX &= saTypes(iParam) & ", "
                                Else
                                    If saParamTexts(iParam).StartsWith("ref ") Then
                                        sX &= "ref " & saTypes(iParam) & ", "
                                    ElseIf saParamTexts(iParam).StartsWith("out ") Then
                                        sX &= "out " & saTypes(iParam) & ", "
                                    Else
                                        sX &= saTypes(iParam) & ", "
                                    End If
                                End If
                            End If
                        Next
                    Else
                        sX = ""
                    End If
                    ' Strips the ", " after the last argument; an empty result is left as is.
                    If sX.Length > 2 Then
                        sX = sX.Substring(0, sX.Length - 2)
                    End If
                End If

                Return sX
            End Function


            ''' -----------------------------------------------------------------------------
            ''' <param name="Name">Name of the element.</param>
            ''' <param name="TypeName">Type of the element.</param>
            ''' <param name="LangType">The programing language</param>
            ''' <returns>A string containing the name for the temp variable</returns>
            ''' -----------------------------------------------------------------------------
            Friend Shared Function GetStdVariableName(ByVal Name As String, ByVal TypeName As String, ByVal LangType As ELanguageType) As String

                Dim Lang As EFileType
                Dim sNameNew As String = Name
                ' Name is the result when no standard-names object is set or the lookup returns
                ' only whitespace.
                Dim sRet As String = sNameNew
                If Not m_oStdNames Is Nothing Then
                    ' Only Visual Basic and C# are mapped; for any other language Lang keeps its
                    ' default value.
                    If LangType = ELanguageType.eltVBasic Then
                        Lang = EFileType.EFile_Basic
                    ElseIf LangType = ELanguageType.eltCSharp Then
                        Lang = EFileType.EFile_CSharp
                    End If

                    ' The skipped argument lets that optional parameter take its default.
                    sNameNew = m_oStdNames.GetStdVariableName(Name, TypeName, , Lang)
                End If
                ' E.g. Name "count" with m_oStdNames Nothing keeps sNameNew as "count", so "count"
                ' is returned.
                If sNameNew.Trim.Length > 0 Then
                    sRet = sNameNew
                End If

                Return sRet
            End Function
            ''' -----------------------------------------------------------------------------
            ''' <summary>
            ''' Replaces common types with CSharp types
            ''' </summary>
            ''' <param name="CSharpType">a C# type name to be replaced if applicable</param>
            ''' <returns>a string containing the replaced C# type name</returns>
            ''' -----------------------------------------------------------------------------
            Private Shared Function GetCSType(ByVal CSharpType As String) As String
                Dim sX As String = ""
                ' Replace acts on every occurrence anywhere in the text, so a qualified void
                ' becomes "void"; other names pass through trimmed.
                sX = CSharpType.Replace("System.Void", "void").Trim

                Return sX
            End Function

            ''' -----------------------------------------------------------------------------
            ''' <summary>
            ''' Replaces common types with VisualBasic types
            ''' </summary>
            ''' <param name="CSharpType">a C# type name to be replaced if applicable</param>
            ''' <returns>a string containing the replaced VB.Net type name</returns>
            ''' -----------------------------------------------------------------------------
            Private Shared Function GetVBType(ByVal CSharpType As String) As String
                Dim sX As String = ""
                sX = CSharpType.Trim
                ' Matching is exact and case-sensitive after trimming, so "Int" or "System.Int32"
                ' come back unchanged; only the three spellings of void and the listed C# keywords
                ' are translated.
                Select Case sX
                    Case "void", "Void", "System.Void"
                        sX = "Sub"

                    Case "int"
                        sX = "Integer"

                    Case "object"
                        sX = "Object"

                    Case "bool"
                        sX = "Boolean"
                    Case "byte"
                        sX = "Byte"
                    Case "char"
                        sX = "Char"
                    Case "decimal"
                        sX = "Decimal"
                    Case "double"
                        sX = "Double"
                    Case "long"
                        sX = "Long"
                    Case "short"
                        sX = "Short"
                    Case "string"
                        sX = "String"
                    Case "float"
                        ' Lower-case "single" is accepted because Visual Basic keywords are
                        ' case-insensitive.
                        sX = "single"
                    Case "sbyte"
                        ' sbyte and the unsigned keywords map to their System type names rather
                        ' than to Visual Basic keywords.
                        sX = "System.SByte"
                    Case "ushort"
                        sX = "System.UInt16"
                    Case "uint"
                        sX = "System.UInt32"
                    Case "ulong"
                        sX = "System.UInt64"
                End Select

                Return sX
            End Function
            ''' -----------------------------------------------------------------------------
            ''' <param name="aNames">Unmodified array of parameter names</param>
            ''' <param name="aTypes">Unmodified array of parameter type</param>
            ''' <param name="i">Index of the current element to be handled</param>
            ''' -----------------------------------------------------------------------------
            Private Shared Sub ModifyIfNecessary(ByRef aNames() As String, ByRef aTypes() As String, ByVal i As Integer)
                Dim iPos As Integer
                ' Rewrites the C# parameter at index i into Visual Basic form in both arrays: a
                ' ref or out modifier becomes a ByRef prefix on the name, and an array suffix
                ' moves from the type to the name.
                iPos = aTypes(i).IndexOf("ref ")
                If iPos >= 0 Then
                    ' Substring(iPos + 3) keeps the space after the modifier, e.g. "ref int"
                    ' becomes " int".
                    aTypes(i) = aTypes(i).Substring(iPos + 3)
                    aNames(i) = "ByRef " & aNames(i)
                End If

                iPos = aTypes(i).IndexOf("out ")
                If iPos >= 0 Then
                    aTypes(i) = aTypes(i).Substring(iPos + 3)
                    aNames(i) = "ByRef " & aNames(i)
                End If

                ' E.g. type "ref int[]" with name "x" ends as type " int" and name "ByRef x()";
                ' because iPos must be above 0, a type text that starts with "[]" is left
                ' unchanged.
                iPos = aTypes(i).IndexOf("[]")
                If iPos > 0 Then
                    aTypes(i) = aTypes(i).Replace("[]", "")
                    aNames(i) = aNames(i) & "()"
                End If
            End Sub
        End Class
    End Class

End Class
