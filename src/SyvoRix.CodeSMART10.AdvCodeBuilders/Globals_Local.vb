' Helpers for code builders that insert generated code into Visual Studio documents through the
' EnvDTE code model. CheckInsertionPoint turns the caret's code element into a text document plus
' a containing type or namespace, and shows S_CANNOT_INSERT_HERE when it rejects the location. The
' remaining helpers take a CodeType such as the one it returns. They wrap code in a VB or C#
' region, read a field's type, add attributes or implemented interfaces, test for existing ones by
' name, and work out an indent or the first body line for new code. No state is kept between
' calls; each helper reads fresh edit points from the code model.
Imports EnvDTE
Imports SyvoRix.CodeSMART10.Globals

Friend Module Globals_Local

    Public Const S_DEMO_TIMED_POPUP As String = _
        "This feature is available two times per session in the evaluation version."
    Public Const S_APP_NAME As String = "CodeSMART"
    Public Const S_MODULE_KEY As String = "AdvancedCodeBuilders\"

    'Used when no active code pane is found
    Public Const S_MUST_OPEN_VBCS_DOC As String = _
      "You must open a Visual Basic or C# document before using this tool."

    Public Const S_MUST_OPEN_CS_DOC As String = _
        "You must open a C# document before using this tool."

    Public Const S_CANNOT_INSERT_HERE As String = _
        "Cannot insert the requested code here. Not a valid insertion location."

    ''' <summary>
    ''' Reports whether code may be inserted at the caret. A namespace fills only OutCodeNamespace
    ''' and any other accepted element only OutCodeType. An accepted location outside any element
    ''' returns True with both left Nothing, so callers must check which one is set. Every rejection
    ''' shows the message box, except a missing text document, which returns False silently.
    ''' </summary>
    Public Function CheckInsertionPoint(ByVal docX As EnvDTE.Document, _
                                         ByRef OutTextDocument As EnvDTE.TextDocument, _
                                         ByRef OutCodeType As EnvDTE.CodeType, _
                                         ByRef OutCodeNamespace As EnvDTE.CodeNamespace, _
                                         Optional ByVal NoInterfaceAccepted As Boolean = False, _
                                         Optional ByVal NoNamespaceLevelAccepted As Boolean = False, _
                                         Optional ByVal AcceptsInsertionOutsideClass As Boolean = False) As Boolean

        Dim bError As Boolean
        Dim cE As EnvDTE.CodeElement
        Dim g As New DraraRen.CSuppGlobal
        Dim d As New DraraRen.CDTESupport

        ' Cleared first so that every False return, including the early one below, leaves no
        ' values from a previous call.
        OutTextDocument = Nothing
        OutCodeType = Nothing
        OutCodeNamespace = Nothing

        Try
            'Note that for C# projects with ASP.NET web sites, this is always Nothing
            OutTextDocument = CType(docX.Object("TextDocument"), EnvDTE.TextDocument)
        Catch
        End Try
        If OutTextDocument Is Nothing Then Return False

        'This is the best-known way to find the current code element
        cE = g.CEFP(docX, Nothing, DraraRen.CEFP_MaxDepth.depthFields)
        ' When no element is found, the result depends only on AcceptsInsertionOutsideClass.
        If cE IsNot Nothing Then
            ' A delegate is not used as a container; its parent is used instead. If the parent
            ' cannot be read, the location is treated as outside any element.
            If cE.Kind = EnvDTE.vsCMElement.vsCMElementDelegate Then
                Try
                    'Handle the situation when the delegate is within a class.
                    cE = CType(cE, CodeDelegate).Parent
                Catch
                    cE = Nothing
                End Try
            End If
            If cE IsNot Nothing Then
                Select Case cE.Kind
                    Case EnvDTE.vsCMElement.vsCMElementNamespace
                        If Not NoNamespaceLevelAccepted Then
                            OutCodeNamespace = CType(cE, EnvDTE.CodeNamespace)
                            bError = False
                            Exit Select
                        End If
                        bError = True
                    Case EnvDTE.vsCMElement.vsCMElementInterface
                        If Not NoInterfaceAccepted Then
                            OutCodeType = CType(cE, EnvDTE.CodeType)
                            bError = False
                            Exit Select
                        End If
                        bError = True
                    ' Classes, structs and other type elements pass this cast; an element whose
                    ' object does not support CodeType makes it throw and is rejected.
                    Case Else
                        Try
                            OutCodeType = CType(cE, EnvDTE.CodeType)
                            bError = False
                        Catch
                            OutCodeType = Nothing
                            bError = True
                        End Try
                End Select
            Else
                bError = Not AcceptsInsertionOutsideClass
            End If
        Else
            bError = Not AcceptsInsertionOutsideClass
        End If
        If bError Then
            MsgBox(S_CANNOT_INSERT_HERE, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, _
                    S_APP_NAME)
        End If
        Return Not bError
    End Function

    ''' <summary>
    ''' Wraps code in a region with a line break before and after. For VB with sCode "x" and name
    ''' "Props" this gives CrLf, #Region "Props", CrLf, x, CrLf, #End Region '(Props), CrLf. C#
    ''' writes the name without quotes after #region. Any other language value returns an empty
    ''' string.
    ''' </summary>
    Public Function ApplyRegion(ByVal sCode As String, ByVal sRegionName As String, _
                                  ByVal eeLanguageType As ELanguageType, _
                                  Optional ByVal sCSIndent As String = "") As String

        Dim sReturn As String

        sReturn = ""
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                sReturn = ControlChars.CrLf & "#Region " & Chr(34) & sRegionName & Chr(34) & _
                        ControlChars.CrLf & sCode & _
                        ControlChars.CrLf & "#End Region '(" & sRegionName & ")" & ControlChars.CrLf
            Case ELanguageType.eltCSharp
                sReturn = ControlChars.CrLf & "#region " & sRegionName & ControlChars.CrLf & _
                        sCode & _
                        ControlChars.CrLf & "#endregion //(" & sRegionName & ")" & ControlChars.CrLf
        End Select
        Return sReturn
    End Function

    '----------------------------------------------------------------------------
    '   GetReturnType
    '----------------------------------------------------------------------------
    Public Function GetReturnType(ByVal cvX As CodeVariable) As String

        Dim sReturn As String = ""
        Try
            sReturn = cvX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeType).ToString.Trim
            ' Only the first space-separated token of the type prototype is kept, extended over
            ' further tokens while its brackets are still open. An empty prototype throws at (0)
            ' and yields "".
            Dim sParts() As String = sReturn.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
            sReturn = sParts(0)
            ' For "Dictionary(Of String, Integer)" the parts are "Dictionary(Of", "String," and
            ' "Integer)". The first has depth 1, so "String," is appended and the depth stays 1.
            ' "Integer)" then brings it to 0, and the loop stops with the full type.
            Dim iPart As Integer = 1
            Do While iPart < sParts.Length AndAlso BracketDepth(sReturn) > 0
                sReturn = sReturn & " " & sParts(iPart)
                iPart += 1
            Loop
            sReturn = sReturn.Trim
        Catch ex As Exception
            sReturn = ""
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Gives the opening minus closing bracket count, treating (), &lt;&gt; and [] alike.
    ''' "List&lt;int" gives 1, and a stray closer gives a negative value that GetReturnType treats
    ''' as closed.
    ''' </summary>
    Private Function BracketDepth(ByVal s As String) As Integer
        Dim iDepth As Integer = 0
        For Each c As Char In s
            If c = "("c OrElse c = "<"c OrElse c = "["c Then iDepth += 1
            If c = ")"c OrElse c = ">"c OrElse c = "]"c Then iDepth -= 1
        Next
        Return iDepth
    End Function

    '----------------------------------------------------------------------------
    '   AddAttributeCS
    '
    '   Purpose:    Adds an attribute in front of a C# code type.
    '----------------------------------------------------------------------------
    Public Sub AddAttributeCS(ByVal ctypeX As CodeType, ByVal AttributeString As String)

        Dim epOld1, epOld2, epNew As EnvDTE.EditPoint
        Dim sLine As String = ""

        ' The declaration's lines are read whole, with the end line exclusive in GetLines, so the
        ' last line is included. They are rewritten as text and replace the old span. epNew starts
        ' one line above, so SmartFormat re-indents the rewritten block together with that line.
        epOld1 = ctypeX.GetStartPoint(vsCMPart.vsCMPartWhole).CreateEditPoint
        epOld2 = ctypeX.GetEndPoint(vsCMPart.vsCMPartWhole).CreateEditPoint
        epNew = epOld1.CreateEditPoint
        epNew.LineUp()
        sLine = epOld1.GetLines(epOld1.Line, epOld2.Line + 1)
        ' With "Serializable", "    public class Foo" becomes "[Serializable] public class Foo".
        sLine = "[" & AttributeString & "] " & sLine.TrimStart
        epOld1.Delete(epOld2)
        epOld1.Insert(sLine)
        epNew.SmartFormat(epOld1)
    End Sub

    '----------------------------------------------------------------------------
    '   AddAttributeVB
    '
    '   Purpose:    Adds an attribute to the first line of a VBCode type.
    '                   VB only (allows multiple attributes on one line of code) 
    '----------------------------------------------------------------------------
    Public Sub AddAttributeVB(ByVal ctypeX As CodeType, ByVal AttributeString As String)

        Dim epOld1, epOld2, epNew As EnvDTE.EditPoint
        Dim sLine As String = ""
        Dim iPos As Integer

        epOld1 = ctypeX.StartPoint.CreateEditPoint
        epOld2 = ctypeX.EndPoint.CreateEditPoint
        epNew = epOld1.CreateEditPoint
        epNew.LineUp()
        sLine = epOld1.GetLines(epOld1.Line, epOld2.Line + 1)

        ' With no attributes, the new one gets its own brackets. Otherwise it is spliced in after
        ' the first "<" in the text. For "<Serializable()> Class Foo", iPos is 1, Left keeps "<",
        ' and the result is "<Attr, Serializable()> Class Foo".
        If ctypeX.Attributes.Count = 0 Then
            sLine = "<" & AttributeString & "> " & sLine.TrimStart
        Else
            iPos = InStr(sLine, "<")
            sLine = Left(sLine, iPos) & AttributeString & ", " _
                    & Right(sLine, sLine.Length - iPos)
        End If
        sLine = sLine.TrimStart()
        epOld1.Delete(epOld2)
        epOld1.Insert(sLine)
        epNew.SmartFormat(epOld1)
    End Sub

    ''' <summary>
    ''' Adds the interface with no check of the type's kind or of interfaces already implemented.
    ''' </summary>
    Public Sub AddInterfaceCS(ByVal clsX As CodeClass, ByVal sInterface As String)
        clsX.AddImplementedInterface(sInterface)
    End Sub

    ''' <summary>
    ''' Adds the interface only when the type's kind matches an enabled flag. By default only a
    ''' class qualifies; any other kind is left unchanged without error.
    ''' </summary>
    Public Sub AddInterfaceCS(ByVal ctypeX As CodeType, ByVal sInterface As String, _
                              Optional ByVal CheckIfTypeIsClass As Boolean = True, _
                              Optional ByVal CheckIfTypeIsStruct As Boolean = False)

        If CheckIfTypeIsClass Then
            If ctypeX.Kind = vsCMElement.vsCMElementClass Then
                CType(ctypeX, CodeClass).AddImplementedInterface(sInterface)
            End If
        End If
        If CheckIfTypeIsStruct Then
            If ctypeX.Kind = vsCMElement.vsCMElementStruct Then
                CType(ctypeX, CodeStruct).AddImplementedInterface(sInterface)
            End If
        End If
    End Sub

    ''' <summary>
    ''' An implemented interface matches when its name occurs anywhere inside sInterface, so
    ''' "System.IDisposable" matches an element named "IDisposable". A kind not enabled by the flags
    ''' returns False.
    ''' </summary>
    Public Function TypeHasInterface(ByVal ctCodeType As CodeType, ByVal sInterface As String, _
                                  Optional ByVal CheckIfTypeIsClass As Boolean = True, _
                                  Optional ByVal CheckIfTypeIsStruct As Boolean = False) As Boolean

        Dim cesBaseList As CodeElements = Nothing
        Dim ceBase As CodeElement
        Dim bHasInterface As Boolean = False

        If CheckIfTypeIsClass And ctCodeType.Kind = vsCMElement.vsCMElementClass Then
            cesBaseList = CType(ctCodeType, CodeClass).ImplementedInterfaces
        End If
        If CheckIfTypeIsStruct And ctCodeType.Kind = vsCMElement.vsCMElementStruct Then
            cesBaseList = CType(ctCodeType, CodeStruct).ImplementedInterfaces
        End If
        If cesBaseList Is Nothing Then Return False
        For Each ceBase In cesBaseList
            If InStr(sInterface, ceBase.Name) > 0 Then bHasInterface = True
        Next

        Return bHasInterface
    End Function

    ''' <summary>
    ''' Uses the same containment rule: "SerializableAttribute" matches an attribute named
    ''' "Serializable".
    ''' </summary>
    Public Function TypeHasAttribute(ByVal ctypeX As CodeType, ByVal sAttribute As String) As Boolean
        Dim ceAttribute As CodeElement
        Dim bHasAttribute As Boolean = False

        For Each ceAttribute In ctypeX.Attributes
            If InStr(sAttribute, ceAttribute.Name) > 0 Then bHasAttribute = True
        Next
        Return bHasAttribute
    End Function

    'CodeType or CodeNamespace must be specified
    Public Function GetCSIndent(ByVal ctypeX As CodeType, _
                                Optional ByVal cnsX As CodeNamespace = Nothing) As String

        Dim epX As EnvDTE.EditPoint
        Dim sLine As String = ""
        Dim sIndent As String = vbTab  'Default
        Dim iLoc As Integer

        ' The indent is a tab plus whatever precedes the closing brace on the last line of the
        ' type, or of the namespace when no type is given. For "    }", the brace is at position
        ' 5, so four spaces are copied after the tab. A brace in column 1, no brace, or no
        ' argument gives a single tab.
        If ctypeX IsNot Nothing Then
            epX = ctypeX.EndPoint.CreateEditPoint
        ElseIf cnsX IsNot Nothing Then
            epX = cnsX.EndPoint.CreateEditPoint
        Else
            Return sIndent
        End If

        epX.StartOfLine()
        sLine = epX.GetLines(epX.Line, epX.Line + 1)
        iLoc = InStr(sLine, "}")
        If iLoc >= 2 Then
            For i As Integer = 0 To iLoc - 2
                sIndent += sLine.Substring(i, 1)
            Next
        End If
        Return sIndent
    End Function

    ''' <summary>
    ''' Returns True only for non-empty text without a space. "MyName" gives True. "My Name" and ""
    ''' give False and show the error box when ShowMessage is set.
    ''' </summary>
    Public Function ControlTextIsValid(ByVal Text As String, _
                                       Optional ByVal ShowMessage As Boolean = True) As Boolean
        Dim sName As String = ""
        Dim bInvalid As Boolean

        sName = Text
        If sName.Length > 0 Then bInvalid = InStr(sName, " ") = 0
        If bInvalid = False And ShowMessage Then
            MsgBox("Invalid name.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, S_APP_NAME)
        End If
        Return bInvalid
    End Function

    'Sets the font of the control to the font set for the dialog font setting in the
    '   display options under Tools...Options
    Public Sub SetControlFont(ByVal ctlX As System.Windows.Forms.Control, _
                               ByVal DteObject As EnvDTE80.DTE2)
        Dim font As System.Drawing.Font
        Dim byCharSet As Byte

        ' Only the character set comes from the IDE's dialog font setting; name, size, style and
        ' unit stay the control's. Any failure is swallowed and the font is left unchanged.
        Try
            'Get the system font characterset
            byCharSet = DteObject.Properties("FontsAndColors", "Dialogs and Tool Windows").Item("FontCharacterSet").Value

            'Get the control's current font
            font = ctlX.Font

            'Set the control's font to the system font, using the system
            '   font characterset
            ctlX.Font = New System.Drawing.Font(font.Name, _
                                     font.Size, font.Style, _
                                     font.Unit, byCharSet)

        Catch
        End Try

    End Sub

    Public Function VBGetFirstBodyLine(ByVal ctX As CodeType) As EnvDTE.EditPoint
        Dim epX As EnvDTE.EditPoint
        Dim iLineIsBlank As Integer
        Dim sLine As String = ""

        epX = ctX.GetEndPoint(vsCMPart.vsCMPartHeader).CreateEditPoint
        epX.LineDown()
        sLine = epX.GetLines(epX.Line, epX.Line + 1).Replace(vbTab, "").Trim
        If sLine.EndsWith(" _") Then epX.LineDown()
        ' Kept so that, without Inherits, the point returns to this line rather than to the first
        ' non-blank one.
        iLineIsBlank = epX.Line
        Do
            sLine = epX.GetLines(epX.Line, epX.Line + 1).Replace(vbTab, "").Trim
            If sLine.Length > 0 Then Exit Do
            epX.LineDown()
        Loop

        ' Only one continuation line of Inherits is skipped, and no other statement such as
        ' Implements is passed over.
        If sLine.StartsWith("Inherits ") Then
            sLine = epX.GetLines(epX.Line, epX.Line + 1).Replace(vbTab, "").Trim
            If sLine.EndsWith(" _") Then epX.LineDown()
            epX.LineDown()
        Else
            epX.MoveToLineAndOffset(iLineIsBlank, 1)
        End If

        Return epX
    End Function

End Module
