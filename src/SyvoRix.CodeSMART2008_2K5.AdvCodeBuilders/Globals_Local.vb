' Helpers for code builders in a Visual Studio add-in that work on the open document through the
' EnvDTE code model and edit points. CheckInsertionPoint must run first: it finds the code element
' that CSuppX.CEFP returns for the document and hands back the text document, enclosing type or
' namespace through ByRef arguments. Callers then pass that type to the attribute, interface,
' indent and body-line helpers to inspect or rewrite its text. The module holds only constants;
' the remaining functions wrap code in regions, check names and set control fonts from IDE
' settings.
Option Strict Off
Imports EnvDTE
Imports CyvaTor
Imports SyvoRix.CodeSMART2008_2K5.Globals
Friend Module Globals_Local
    Public Const S_DEMO_TIMED_POPUP As String = _
"This feature is available two times per session in the evaluation version."
    Public Const S_APP_NAME As String = "CodeSMART"
    Public Const S_MODULE_KEY As String = "AdvancedCodeBuilders\"
    Public Const S_MUST_OPEN_VBCS_DOC As String = _
     "You must open a Visual Basic or C# document before using this tool."
    Public Const S_MUST_OPEN_CS_DOC As String = _
     "You must open a C# document before using this tool."
    Public Const S_CANNOT_INSERT_HERE As String = _
    "Cannot insert the requested code here. Not a valid insertion location."
    ''' <summary>
    ''' Returns True when code may be inserted and False otherwise, showing S_CANNOT_INSERT_HERE on
    ''' every refusal except a missing text document. The local result is built inverted (True means
    ''' refuse) and flipped at the end. With AcceptsInsertionOutsideClass set and no element found,
    ''' it returns True with OutCodeType and OutCodeNamespace both Nothing.
    ''' </summary>
    Public Function CheckInsertionPoint( _
    ByVal docX As Document, _
    ByRef OutTextDocument As EnvDTE.TextDocument, _
    ByRef OutCodeType As CodeType, _
    ByRef OutCodeNamespace As CodeNamespace, _
    Optional ByVal NoInterfaceAccepted As Boolean = False, _
    Optional ByVal NoNamespaceLevelAccepted As Boolean = False, _
    Optional ByVal AcceptsInsertionOutsideClass As Boolean = False) As Boolean
        Dim sRv As CodeElement
        Dim CSuppX As CSuppGlobal = New CSuppGlobalClass
        Dim CDTESuppX As CDTESupport = New CDTESupportClass
        OutTextDocument = Nothing
        OutCodeType = Nothing
        OutCodeNamespace = Nothing
        Try
            ' A document with no text view makes this throw; the exception is swallowed so the
            ' check below returns False without a message.
            OutTextDocument = CType(docX.Object("TextDocument"), TextDocument)
        Catch
        End Try
        If OutTextDocument Is Nothing Then
            Return False
        End If


        sRv = CSuppX.CEFP(docX, CType(Nothing, TextPoint), CEFP_MaxDepth.depthFields)

        If Not (sRv Is Nothing) Then
            ' A delegate is not a place to insert members, so its parent element is used instead;
            ' if the parent cannot be read, the case falls to the no-element branch.
            If sRv.Kind = vsCMElement.vsCMElementDelegate Then
                Try
                    sRv = CType(CType(sRv, CodeDelegate).Parent, CodeElement)
                Catch
                    sRv = Nothing
                End Try
            End If
            If Not (sRv Is Nothing) Then
                Select Case sRv.Kind
                    Case vsCMElement.vsCMElementInterface
                        ' Interfaces are accepted unless the caller forbids them; accepting sets
                        ' OutCodeType and leaves OutCodeNamespace Nothing.
                        If NoInterfaceAccepted _
                        = False Then
                            OutCodeType = CType(sRv, CodeType)
                            CheckInsertionPoint = False

                        Else
                            CheckInsertionPoint = True
                        End If

                    Case vsCMElement.vsCMElementNamespace
                        If NoNamespaceLevelAccepted _
                        = False Then
                            OutCodeNamespace = CType(sRv, CodeNamespace)
                            CheckInsertionPoint = False

                        Else
                            CheckInsertionPoint = True
                        End If

                    Case Else
                        ' Any other kind is accepted only if it casts to CodeType; a failing cast,
                        ' such as a member element, makes the call refuse.
                        Try
                            OutCodeType = CType(sRv, CodeType)
                            CheckInsertionPoint = False

                        Catch
                            OutCodeType = Nothing
                            CheckInsertionPoint = True
                        End Try

                End Select
            Else
                CheckInsertionPoint = Not AcceptsInsertionOutsideClass
            End If
        Else
            CheckInsertionPoint = Not AcceptsInsertionOutsideClass

        End If


        If CheckInsertionPoint = True Then

            MsgBox(S_CANNOT_INSERT_HERE, MsgBoxStyle.Exclamation, S_APP_NAME)

        End If
        CheckInsertionPoint = Not CheckInsertionPoint


    End Function

    Public Function ApplyRegion( _
    ByVal sCode As String, _
    ByVal sRegionName As String, _
    ByVal eeLanguageType As ELanguageType, _
    Optional ByVal sCSIndent As String = "") _
    As String

        ' Any language other than Visual Basic or C# yields an empty string. Example: VB, name
        ' "R", code "x" gives CRLF, #Region "R", x, then #End Region '(R), each on its own line.
        ApplyRegion = ""
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                ApplyRegion = vbCrLf & "#Region " & """" & sRegionName & """" & vbCrLf _
                & sCode & vbCrLf & "#End Region '(" & sRegionName & ")" & vbCrLf
            Case ELanguageType.eltCSharp
                ApplyRegion = vbCrLf & "#region " & sRegionName & vbCrLf _
                & sCode & vbCrLf & "#endregion //(" & sRegionName & ")" & vbCrLf
        End Select

    End Function

    ''' <summary>
    ''' Returns the first space-separated token of the variable's type prototype, or "" if reading
    ''' it throws. Collapsing ", " first keeps a C# generic such as "Dictionary&lt;string, int&gt;
    ''' d" in one token, "Dictionary&lt;string,int&gt;".
    ''' </summary>
    Public Function GetReturnType( _
    ByVal cvX As CodeVariable) _
    As String

        Dim sProto As String = ""
        Dim sParts() As String
        Dim sProtoRv As String
        Try
            sProto = cvX.Prototype(vsCMPrototype.vsCMPrototypeType).ToString.Trim
            sProtoRv = ""
            sProtoRv = sProto.Replace(", ", ",")
            sParts = sProtoRv.Split(New Char() {" "c})
            sProto = sParts(0)
            sProto = sProto.Trim

        Catch exX As Exception
            sProto = ""

        End Try
        GetReturnType = sProto

    End Function

    ''' <summary>
    ''' Rewrites the type's text with "[attr] " prepended: whole lines from the type's start line to
    ''' its end line are read, leading whitespace is dropped, the start-to-end span is replaced, and
    ''' SmartFormat then reindents from one line above the type.
    ''' </summary>
    Public Sub AddAttributeCS( _
    ByVal ctypeX As CodeType, _
    ByVal AttributeString As String)

        Dim epTmp As EditPoint
        Dim epRes As EditPoint
        Dim epEnd As EditPoint
        Dim sRv As String = ""

        epRes = ctypeX.GetStartPoint( _
        vsCMPart.vsCMPartWhole).CreateEditPoint

        epEnd = ctypeX.GetEndPoint( _
        vsCMPart.vsCMPartWhole).CreateEditPoint

        epTmp = epRes.CreateEditPoint

        epTmp.LineUp(1)

        sRv = epRes.GetLines(epRes.Line, _
             epEnd.Line + 1)

        sRv = "[" & AttributeString & "] " _
        & sRv.TrimStart

        epRes.Delete(epEnd)

        epRes.Insert(sRv)

        epTmp.SmartFormat(epRes)

    End Sub

    ''' <summary>
    ''' Works like AddAttributeCS but with VB angle brackets. When the type already has attributes,
    ''' the new one goes right after the first "&lt;": "&lt;Serializable()&gt; Class C" plus
    ''' "ComVisible(True)" becomes "&lt;ComVisible(True), Serializable()&gt; Class C".
    ''' </summary>
    Public Sub AddAttributeVB( _
    ByVal ctypeX As CodeType, _
    ByVal AttributeString As String)

        Dim epTmp As EditPoint
        Dim epRes As EditPoint
        Dim epEnd As EditPoint
        Dim sRv As String = ""
        Dim iTmp As Integer


        epRes = ctypeX.StartPoint.CreateEditPoint
        epEnd = ctypeX.EndPoint.CreateEditPoint
        epTmp = epRes.CreateEditPoint
        epTmp.LineUp(1)
        sRv = epRes.GetLines(epRes.Line, _
              epEnd.Line + 1)
        If ctypeX.Attributes.Count = 0 Then
            sRv = "<" & AttributeString & "> " & _
                sRv.TrimStart
        Else
            iTmp = InStr(sRv, "<", _
            CompareMethod.Binary)
            sRv = Left(sRv, iTmp) _
            & AttributeString & ", " & _
            Right(sRv, sRv.Length - iTmp)
        End If

        sRv = sRv.TrimStart

        epRes.Delete(epEnd)

        epRes.Insert(sRv)

        epTmp.SmartFormat(epRes)
    End Sub
    Public Sub AddInterfaceCS( _
    ByVal clsX As CodeClass, _
    ByVal sInterface As String)

        clsX.AddImplementedInterface(sInterface, _
        Reflection.Missing.Value)

    End Sub
    ''' <summary>
    ''' Adds the interface only when the type's kind matches an enabled check, class tested before
    ''' struct; any other kind is left unchanged.
    ''' </summary>
    Public Sub AddInterfaceCS( _
    ByVal ctypeX As CodeType, _
    ByVal sInterface As String, _
    Optional ByVal CheckIfTypeIsClass As Boolean = True, _
    Optional ByVal CheckIfTypeIsStruct As Boolean = False)

        If CheckIfTypeIsClass = True AndAlso _
        ctypeX.Kind = vsCMElement.vsCMElementClass Then
            CType(ctypeX, CodeClass).AddImplementedInterface( _
            sInterface, Reflection.Missing.Value)
        Else
            If CheckIfTypeIsStruct = True AndAlso ctypeX.Kind = vsCMElement.vsCMElementStruct Then
                CType(ctypeX, CodeStruct).AddImplementedInterface( _
                    sInterface, Reflection.Missing.Value)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when any implemented interface's name occurs inside sInterface, so
    ''' "System.IDisposable" matches an element named "IDisposable". Types of a kind not enabled by
    ''' the flags return False.
    ''' </summary>
    Public Function TypeHasInterface( _
    ByVal ctCodeType As CodeType, _
    ByVal sInterface As String, _
    Optional ByVal CheckIfTypeIsClass As Boolean = True, _
    Optional ByVal CheckIfTypeIsStruct As Boolean = False) _
    As Boolean

        Dim ceX As CodeElement
        Dim ciRv As CodeElements = Nothing

        TypeHasInterface = False
        If CheckIfTypeIsClass = True And ctCodeType.Kind = _
        vsCMElement.vsCMElementClass Then
            ciRv = CType(ctCodeType, CodeClass).ImplementedInterfaces
        End If
        If CheckIfTypeIsStruct = True And ctCodeType.Kind = _
        vsCMElement.vsCMElementStruct Then
            ciRv = CType(ctCodeType, CodeStruct).ImplementedInterfaces
        End If

        If ciRv Is Nothing Then
            Return False
        End If
        ' Every element is tested; a later miss does not clear an earlier match.
        For Each ceX In ciRv
            If InStr(sInterface, ceX.Name) > 0 Then
                TypeHasInterface = True
            End If
        Next
        Return TypeHasInterface
    End Function

    ''' <summary>
    ''' Substring test like TypeHasInterface: True when any attribute's name occurs within
    ''' sAttribute.
    ''' </summary>
    Public Function TypeHasAttribute( _
    ByVal ctypeX As CodeType, _
    ByVal sAttribute As String) _
    As Boolean

        Dim ceX As CodeElement
        TypeHasAttribute = False
        For Each ceX In ctypeX.Attributes
            If InStr(sAttribute, ceX.Name) > 0 Then
                TypeHasAttribute = True
            End If
        Next
        Return TypeHasAttribute
    End Function

    ''' <summary>
    ''' Returns a tab plus the text in front of the first "}" on the closing line of the type, or of
    ''' the namespace when no type is given. Example: closing line "    }" gives iPos 5, copies
    ''' columns 0 to 3, and returns a tab plus four spaces. No "}", or "}" in the first column,
    ''' returns just a tab.
    ''' </summary>
    Public Function GetCSIndent( _
    ByVal ctypeX As CodeType, _
    Optional ByVal cnsX As CodeNamespace = Nothing) _
    As String

        Dim epX As EditPoint
        Dim sRv As String = ""
        Dim iPos As Integer
        GetCSIndent = vbTab
        If Not (ctypeX Is Nothing) Then
            epX = ctypeX.EndPoint.CreateEditPoint
        ElseIf Not (cnsX Is Nothing) Then

            epX = cnsX.EndPoint.CreateEditPoint
        Else
            Exit Function

        End If

        epX.StartOfLine()
        sRv = epX.GetLines(epX.Line, epX.Line + 1)
        iPos = InStr(sRv, "}")

        If iPos >= 2 Then
            For idx As Integer = 0 To iPos - _
            2
                GetCSIndent = GetCSIndent & sRv.Substring _
                (idx, 1)
            Next
        End If


    End Function

    Public Function ControlTextIsValid( _
    ByVal Text As String, _
    Optional ByVal ShowMessage As Boolean = True) _
    As Boolean

        ' Starts False, so empty text is invalid; non-empty text is valid only when it holds no
        ' space.
        Dim RvASck As Boolean
        Dim sCompare As String = ""

        sCompare = Text
        If sCompare.Length > 0 Then
            RvASck = InStr(sCompare, " ") = 0

        End If


        If (RvASck = False) And ShowMessage = True Then
            MsgBox("Invalid name.", MsgBoxStyle.Critical, _
            S_APP_NAME)

        End If

        Return RvASck

    End Function

    Public Sub SetControlFont( _
    ByVal ctlX As System.Windows.Forms.Control, _
    ByVal DTEObject As DTE)

        Dim bTmp As Byte
        Dim fntNew As System.Drawing.Font

        ' Keeps the control's font name, size, style and unit and swaps in the character set from
        ' the IDE's "Dialogs and Tool Windows" font setting. Any failure, such as a missing
        ' property or a value outside Byte range, leaves the font as it was.
        Try
            bTmp = CByte(DTEObject.Properties( _
            "FontsAndColors", "Dialogs and Tool Windows"). _
            Item("FontCharacterSet").Value)

            fntNew = ctlX.Font
            ctlX.Font = New System.Drawing.Font( _
            fntNew.Name, fntNew.Size, fntNew.Style, _
            fntNew.Unit, bTmp)

        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Returns an edit point at the first line where a VB type's body code can go. This is the line
    ''' after an "Inherits" statement when that is the first non-blank line, otherwise the first
    ''' line after the header, with blank lines kept.
    ''' </summary>
    Public Function VBGetFirstBodyLine( _
    ByVal ctX As CodeType) As EditPoint
        Dim epTmp As EditPoint
        Dim iLine0 As Integer
        Dim sLine As String = ""


        epTmp = ctX.GetEndPoint( _
        vsCMPart.vsCMPartHeader).CreateEditPoint

        epTmp.LineDown(1)
        sLine = epTmp.GetLines(epTmp.Line, _
                epTmp.Line + 1).Replace(vbTab, "").Trim

        ' A header ending in a line continuation spans one more line, which is skipped too.
        If sLine.EndsWith(" _") Then
            epTmp.LineDown(1)

        End If

        iLine0 = epTmp.Line

        While True
            sLine = epTmp.GetLines(epTmp.Line, _
                    epTmp.Line + 1).Replace(vbTab, "").Trim

            If sLine.Length <> 0 Then

                Exit While
            End If
            epTmp.LineDown(1)
        End While

        ' The same Inherits line is read again so that a trailing continuation moves the point one
        ' extra line before stepping past the statement.
        If sLine.StartsWith("Inherits ") Then
            sLine = epTmp.GetLines(epTmp.Line, _
                    epTmp.Line + 1).Replace(vbTab, "").Trim

            If sLine.EndsWith(" _") Then
                epTmp.LineDown(1)

            End If
            epTmp.LineDown(1)
        Else
            ' Without Inherits, the point goes back to column 1 of the first line after the
            ' header, so skipped blank lines come before the returned point.
            epTmp.MoveToLineAndOffset(iLine0, 1)

        End If
        VBGetFirstBodyLine = epTmp

    End Function

End Module
