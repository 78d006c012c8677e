#Region "Option Statements"
Option Strict On
Option Explicit On
#End Region

#Region "Imports Statements"
Imports EnvDTE
Imports SolvaRen
Imports SolvaRen.tagCSECLEFP_OPTIONS
Imports SolvaRen.tagCMODS
Imports SolvaRen.tagCSFORCL
Imports SolvaRen.tagCSCL_ACCESS_SPECIFIERS
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports System.Runtime.InteropServices
#End Region

''' <summary>
''' Friend, so these helpers are visible only inside this assembly.
''' </summary>
Friend Module Globals_Local
    'AdvCodeBuilders unique
    Public Const S_DEMO_TIMED_POPUP As String = "This feature is available two times per session in the evaluation version."
    Public Const S_APP_NAME As String = "CodeSMART"
    Public Const S_MODULE_KEY As String = "AdvancedCodeBuilders\"
    Public Const S_MUST_OPEN_VBCS_DOC As String = "You must open a Visual Basic or C# document before using this tool."
    Public Const S_MUST_OPEN_CS_DOC As String = "You must open a C# document before using this tool."
    Public Const S_CANNOT_INSERT_HERE As String = "Cannot insert the requested code here. Not a valid insertion location."

    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   docX                        -> DTE Document
    '   OutTextDocument             -> TextDocument Object if returns True
    '   OutCodeType                 -> Current CodeType found
    '   OutCodeNamespace            -> Current CodeNamespace found
    ' RETURN
    '   A Boolean value indicating if the insertion point is valid
    ' NOTES
    '-------------------------------------------------------------------------
    Public Function CheckInsertionPoint(ByVal docX As EnvDTE.Document, ByRef OutTextDocument As EnvDTE.TextDocument, ByRef OutCodeType As EnvDTE.CodeType, ByRef OutCodeNamespace As EnvDTE.CodeNamespace, Optional ByVal NoInterfaceAccepted As Boolean = False, Optional ByVal NoNamespaceLevelAccepted As Boolean = False, Optional ByVal AcceptsInsertionOutsideClass As Boolean = False) As Boolean
        Dim bInvalid As Boolean
        Dim txtPoint As EnvDTE.TextPoint = Nothing
        Dim eleCur As EnvDTE.CodeElement
        Dim suppG As CSuppGlobal = New CSuppGlobal
        Dim SUPPORT As CDTESupport = New CDTESupport
        Dim ex As System.Exception

        ' Cleared first so that on False OutCodeType and OutCodeNamespace are Nothing;
        ' OutTextDocument may still be set.
        OutTextDocument = Nothing
        OutCodeType = Nothing
        OutCodeNamespace = Nothing

        'Get TextDocument from DTE doc object
        Try
            ' Any failure to get the TextDocument is swallowed and leads to the False return
            ' below.
            OutTextDocument = CType(docX.Object("TextDocument"), EnvDTE.TextDocument)
        Catch ex
        End Try

        'If TextDocument is NULL, return imediatelly...
        If OutTextDocument Is Nothing Then
            Return False
        End If

        'Get current location in class
        With suppG
            eleCur = .CEFP(docX, txtPoint, CEFP_MaxDepth.depthFields)

            If Not (eleCur Is Nothing) Then
                'Check if is deligate
                If eleCur.Kind = vsCMElement.vsCMElementDelegate Then
                    Try
                        ' A delegate is treated as its containing element, so the location is
                        ' checked against the delegate's parent.
                        eleCur = CType(CType(eleCur, EnvDTE.CodeDelegate).Parent, EnvDTE.CodeElement)
                    Catch ex
                        eleCur = Nothing
                    End Try
                End If

                If Not (eleCur Is Nothing) Then
                    Select Case eleCur.Kind
                        Case vsCMElement.vsCMElementInterface
                            If NoInterfaceAccepted = False Then
                                OutCodeType = CType(eleCur, EnvDTE.CodeType)
                                bInvalid = False
                            Else
                                bInvalid = True
                            End If

                        Case vsCMElement.vsCMElementNamespace
                            If NoNamespaceLevelAccepted = False Then
                                OutCodeNamespace = CType(eleCur, EnvDTE.CodeNamespace)
                                bInvalid = False
                            Else
                                bInvalid = True
                            End If
                        Case Else
                            'Add more cases to check against the current element and set the bVarCodeType accordingly:
                            ' Check with Visual Studio Automation vsCMElement EnumNames on how to get more

                            Try
                                ' Any other element is accepted only if it can be cast to
                                ' CodeType; a failed cast marks the location invalid.
                                OutCodeType = CType(eleCur, EnvDTE.CodeType)
                                bInvalid = False
                            Catch
                                OutCodeType = Nothing
                                bInvalid = True
                            End Try
                    End Select
                Else
                    bInvalid = Not AcceptsInsertionOutsideClass
                End If
            Else
                ' Codeelement cannot be receive from awp... lets check a different way
                bInvalid = Not AcceptsInsertionOutsideClass
            End If
        End With

        ' The warning is shown here, so callers only need to stop on False. A missing
        ' TextDocument returns False without any message.
        If bInvalid = True Then
            MsgBox(S_CANNOT_INSERT_HERE, MsgBoxStyle.Exclamation, S_APP_NAME)
        End If

        ' On True, OutCodeType and OutCodeNamespace may both still be Nothing, as when
        ' AcceptsInsertionOutsideClass allowed a spot with no code element; callers must check
        ' them.
        Return Not bInvalid
    End Function


    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   sCode                           -> Code to apply a region
    '   sRegionName                     -> Name of the region to be applied
    '   eeLanguageType                  -> Language where code is added
    '   sCSIndent                       -> Indent for C# code
    ' RETURN
    '   The Region text to be inserted
    ' NOTES
    '-------------------------------------------------------------------------
    Public Function ApplyRegion(ByVal sCode As String, ByVal sRegionName As String, ByVal eeLanguageType As ELanguageType, Optional ByVal sCSIndent As String = "") As String
        Dim sRegionText As String
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic

                'Apply Region to string
                sRegionText = vbCrLf & "#Region """ & sRegionName & """" & vbCrLf
                sRegionText = sRegionText & sCode
                sRegionText = sRegionText & vbCrLf & "#End Region '(" & sRegionName
                sRegionText = sRegionText & ")" & vbCrLf
                Return sRegionText

            Case ELanguageType.eltCSharp

                'Apply Region to string
                sRegionText = vbCrLf & "#region " & sRegionName & vbCrLf
                sRegionText = sRegionText & sCode
                sRegionText = sRegionText & vbCrLf & "#endregion //(" & sRegionName
                sRegionText = sRegionText & ")" & vbCrLf
                Return sRegionText
            Case ELanguageType.eltVBasic
        End Select

        ' vb_net and any other language value get Nothing instead of region text.
        Return Nothing
    End Function

    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   cvX                                 -> Code variable
    ' RETURN
    '   string with the variable code type
    ' NOTES
    '-------------------------------------------------------------------------
    Public Function GetReturnType(ByVal cvX As CodeVariable) As String
        Dim sReturn As String = ""
        Dim values() As String
        Dim s As String
        Dim ex As System.Exception

        Try
            'Get the type
            sReturn = cvX.Type.AsString.Trim
            s = ""
            s = sReturn

            ' Only the text before the first space is kept, so "a b" yields "a"; any failure
            ' yields an empty string.
            values = s.Split(New Char() {" "c})

            sReturn = values(0)

            sReturn = sReturn.Trim
        Catch ex
            sReturn = ""
        End Try

        Return sReturn
    End Function


    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   ctypeX                          -> Code type 
    '   AttributeString                 -> Attribute to be added
    ' RETURN
    ' NOTES
    '-------------------------------------------------------------------------
    Public Sub AddAttributeCS(ByVal ctypeX As CodeType, ByVal AttributeString As String)
        Dim sTypeText As String = ""
        Dim eLinePoint As EditPoint
        Dim elemStartEditPoint As EditPoint
        Dim elemEndEditPoint As EditPoint

        elemStartEditPoint = ctypeX.GetStartPoint(vsCMPart.vsCMPartWhole).CreateEditPoint
        elemEndEditPoint = ctypeX.GetEndPoint(vsCMPart.vsCMPartWhole).CreateEditPoint

        ' eLinePoint starts one line above the type, so SmartFormat reformats from that line
        ' through the reinserted text.
        eLinePoint = elemStartEditPoint.CreateEditPoint

        eLinePoint.LineUp()

        ' The type's whole lines are read before the Delete below, since the new text is
        ' rebuilt from them; TrimStart drops the old indentation and SmartFormat then restores
        ' it.
        sTypeText = elemStartEditPoint.GetLines(elemStartEditPoint.Line, elemEndEditPoint.Line + 1)

        sTypeText = "[" & AttributeString & "] " & sTypeText.TrimStart

        elemStartEditPoint.Delete(elemEndEditPoint)

        elemStartEditPoint.Insert(sTypeText)

        eLinePoint.SmartFormat(elemStartEditPoint)
    End Sub

    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   ctypeX                              -> Code type
    '   AttributeString                     -> Attribute string to be inserted
    ' RETURN
    ' NOTES
    '-------------------------------------------------------------------------
    Public Sub AddAttributeVB(ByVal ctypeX As CodeType, ByVal AttributeString As String)
        Dim sTypeText As String = ""
        Dim eLinePoint As EditPoint
        Dim elemStartEditPoint As EditPoint
        Dim elemEndEditPoint As EditPoint

        elemStartEditPoint = ctypeX.StartPoint.CreateEditPoint
        elemEndEditPoint = ctypeX.EndPoint.CreateEditPoint

        eLinePoint = elemStartEditPoint.CreateEditPoint

        eLinePoint.LineUp()

        sTypeText = elemStartEditPoint.GetLines(elemStartEditPoint.Line, elemEndEditPoint.Line + 1)

        ' With no existing attribute a new bracket pair is written before the type; otherwise
        ' the attribute is merged into the existing list.
        If ctypeX.Attributes.Count = 0 Then
            sTypeText = "<" & AttributeString & "> " & sTypeText.TrimStart
        Else
            Dim iPos As Integer
            iPos = InStr(sTypeText, "<")
            ' Inserts the new attribute right after the first "<" so it joins the existing
            ' list. For example, "<Serializable()> Class A" with "X" becomes "<X,
            ' Serializable()> Class A"; InStr is 1-based, so Left(sTypeText, iPos) keeps the
            ' "<" itself.
            sTypeText = Left(sTypeText, iPos) & AttributeString & ", " & Right(sTypeText, sTypeText.Length - iPos)
        End If

        sTypeText = sTypeText.TrimStart

        elemStartEditPoint.Delete(elemEndEditPoint)

        elemStartEditPoint.Insert(sTypeText)

        eLinePoint.SmartFormat(elemStartEditPoint)

    End Sub

    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   clsX                        -> CodeClass to insert interface
    '   sInterface                  -> String indicating the interface to implement
    ' RETURN
    ' NOTES
    '-------------------------------------------------------------------------
    Public Sub AddInterfaceCS(ByVal clsX As CodeClass, ByVal sInterface As String)
        Dim bContLoop As Boolean
        Dim editPClassInfo As EditPoint
        Dim sText As String = ""
        Dim iFirst As Integer
        Dim ex As System.Exception

        'Do the following in a Try...Catch block
        Try
            'Create edit point that will allow to move trought the class info 
            editPClassInfo = clsX.GetStartPoint(vsCMPart.vsCMPartNavigate).CreateEditPoint

            'Loop untill the first occurence of "{"
            bContLoop = True
            ' Scans down line by line from the class's navigate point until a line contains
            ' "{", since the header may span several lines.
            While bContLoop
                'Get current line of the editpoint
                sText = editPClassInfo.GetLines(editPClassInfo.Line, editPClassInfo.Line + 1)

                'Check it the current line has the "{" character... So the class header ended
                iFirst = InStr(sText, "{")

                If iFirst > 0 Then
                    'It found the "{", so move to that position
                    editPClassInfo.MoveToLineAndOffset(editPClassInfo.Line, iFirst)

                    'If at least one interface is already implemented, add a comma before adding
                    'the new interface...
                    If clsX.ImplementedInterfaces.Count > 0 Then
                        editPClassInfo.Insert(", " & sInterface & " ")
                    Else
                        Dim sFirstBase As String
                        sFirstBase = clsX.Bases.Item(1).Name

                        ' A C# class with no written base still lists System.Object as its
                        ' first base; only then is there no colon yet, so " : " must be
                        ' written.
                        If sFirstBase.ToLower.Equals("object") = True Then
                            editPClassInfo.Insert(" : " & sInterface & " ")
                        Else
                            editPClassInfo.Insert(", " & sInterface & " ")
                        End If
                    End If

                    'Stop loop...
                    bContLoop = False
                Else
                    'Continue looping...
                    editPClassInfo.LineDown()
                End If
            End While

        Catch ex
            ' Errors are reported to the user here and not rethrown, so the caller cannot tell
            ' whether the interface was added.
            Utils.ExceptionMessage("Exception while adding interface.", ex)
        End Try
    End Sub

    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   ctypeX                                  -> CodeType to insert interface
    '   sInterface                              -> String containing the interface to implement
    '   CheckIfTypeIsClass                      -> Optional parameter indicating if we want to check if type is class 
    '   CheckIfTypeIsStruct                     -> Optional parameter indicating if we want to check if type is struct 
    ' RETURN
    ' NOTES
    '-------------------------------------------------------------------------
    Public Sub AddInterfaceCS(ByVal ctypeX As CodeType, ByVal sInterface As String, Optional ByVal CheckIfTypeIsClass As Boolean = True, Optional ByVal CheckIfTypeIsStruct As Boolean = False)
        Dim bContLoop As Boolean
        Dim cElements As CodeElements = Nothing
        Dim eFirstBase As EditPoint
        Dim editPClassInfo As EditPoint
        Dim eName As EditPoint
        Dim iFirst As Integer, colonPos As Integer = Nothing
        Dim sName As String = ""
        Dim sText As String = ""
        Dim sFirstBase As String = ""
        Dim cnt As Integer
        Dim bColonOnCurrentLine As Boolean = False
        Dim ex As System.Exception

        'Do the following in a Try...Catch block
        Try

            If CheckIfTypeIsClass = True And ctypeX.Kind = vsCMElement.vsCMElementClass Then
                cElements = CType(ctypeX, CodeClass).ImplementedInterfaces
            End If

            If CheckIfTypeIsStruct = True And ctypeX.Kind = vsCMElement.vsCMElementStruct Then
                cElements = CType(ctypeX, CodeStruct).ImplementedInterfaces
            End If

            'Create edit point that will allow us to move trought the type info 
            editPClassInfo = ctypeX.GetStartPoint(vsCMPart.vsCMPartWhole).CreateEditPoint
            ' Three edit points are used: editPClassInfo scans, eName remembers the colon
            ' line, and eFirstBase is moved to the "{" for the insertion.
            eFirstBase = ctypeX.GetStartPoint(vsCMPart.vsCMPartWhole).CreateEditPoint
            eName = ctypeX.GetStartPoint(vsCMPart.vsCMPartWhole).CreateEditPoint

            sName = ctypeX.Name

            'Loop untill the first occurence of "{"
            bContLoop = True
            cnt = 0
            While bContLoop
                'Get current line of the editpoint
                sText = editPClassInfo.GetLines(editPClassInfo.Line, editPClassInfo.Line + 1)

                ' Once a colon is found the flag latches, so colonPos and eName keep the line
                ' of that colon while the scan goes on down to the "{" line.
                If bColonOnCurrentLine = False Then
                    colonPos = InStr(sText, ":")

                    eName.MoveToPoint(editPClassInfo)
                End If

                If colonPos > 0 Then
                    bColonOnCurrentLine = True
                End If

                'Check it the current line has the "{" character... So the type header ended
                iFirst = InStr(sText, "{")

                If iFirst > 0 Then
                    'It found the "{", so move to that position
                    eFirstBase.MoveToLineAndOffset(editPClassInfo.Line, iFirst)

                    'If at least one interface is already implemented, add a comma before adding
                    'the new interface...
                    'Note that the parameter CheckIfTypeIsClass has to be true in order
                    'for this to run...
                    If Not (cElements Is Nothing) AndAlso cElements.Count > 0 Then
                        eFirstBase.Insert(", " & sInterface & " ")
                    Else
                        ' A base list already exists when the colon was seen on an earlier
                        ' header line, or on the same line before the "{"; in both cases the
                        ' new interface only needs a leading comma.
                        If eName.Line < editPClassInfo.Line And colonPos > 0 Then
                            cnt = 1
                        ElseIf eName.Line = editPClassInfo.Line And colonPos < iFirst And colonPos > 0 Then
                            cnt = 1
                        End If

                        If cnt > 0 Then
                            eFirstBase.Insert(", " & sInterface & " ")
                        Else
                            Dim sZBase As String
                            sZBase = ctypeX.Bases.Item(1).Name

                            If sZBase.ToLower.Equals("object") = True OrElse (ctypeX.Kind = vsCMElement.vsCMElementStruct AndAlso sZBase.ToLower.Equals("valuetype") = True) Then
                                eFirstBase.Insert(" : " & sInterface & " ")
                            Else
                                eFirstBase.Insert(", " & sInterface & " ")
                            End If
                        End If
                    End If

                    'End loop...
                    bContLoop = False
                Else
                    'Continue looping...
                    editPClassInfo.LineDown()
                End If
            End While

        Catch ex
            Utils.ExceptionMessage("Exception while adding interface.", ex)
        End Try
    End Sub

    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   ctCodeType                              -> CodeType to check if has interface
    '   sInterface                              -> String containing the interface to implement
    '   CheckIfTypeIsClass                      -> Optional parameter indicating if we want to check if type is class 
    '   CheckIfTypeIsStruct                     -> Optional parameter indicating if we want to check if type is struct 
    ' RETURN
    ' NOTES
    '-------------------------------------------------------------------------
    Public Function TypeHasInterface(ByVal ctCodeType As CodeType, ByVal sInterface As String, Optional ByVal CheckIfTypeIsClass As Boolean = True, Optional ByVal CheckIfTypeIsStruct As Boolean = False) As Boolean
        Dim cElem As CodeElement
        Dim bHasInterface As Boolean = False
        Dim cElements As CodeElements = Nothing

        If CheckIfTypeIsClass = True And ctCodeType.Kind = vsCMElement.vsCMElementClass Then
            cElements = CType(ctCodeType, CodeClass).ImplementedInterfaces
        End If

        If CheckIfTypeIsStruct = True And ctCodeType.Kind = vsCMElement.vsCMElementStruct Then
            cElements = CType(ctCodeType, CodeStruct).ImplementedInterfaces
        End If

        ' If no enabled flag matches the type's kind, the result is False without looking at
        ' any interfaces.
        If cElements Is Nothing Then
            Return False
        End If

        For Each cElem In cElements
            ' Matches when the implemented interface's name occurs anywhere inside sInterface,
            ' so "System.IDisposable" finds an element named "IDisposable"; the comparison is
            ' case-sensitive.
            If InStr(sInterface, cElem.Name) > 0 Then
                bHasInterface = True
            End If
        Next

        Return bHasInterface

    End Function
    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   ctypeX                                  -> CodeType to check if has attribute
    '   sAttribute                              -> String containing the attribute to look for
    ' RETURN
    ' NOTES
    '-------------------------------------------------------------------------
    Public Function TypeHasAttribute(ByVal ctypeX As CodeType, ByVal sAttribute As String) As Boolean
        Dim cElem As CodeElement
        Dim bHasAttribute As Boolean = False

        For Each cElem In ctypeX.Attributes
            ' Same containment rule as TypeHasInterface: "Serializable()" matches an attribute
            ' named "Serializable".
            If InStr(sAttribute, cElem.Name) > 0 Then
                bHasAttribute = True
            End If
        Next

        Return bHasAttribute

    End Function

    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   ctypeX                                  -> CodeType to get the indent based on it
    ' RETURN
    '   Returns a string with as many tabs as class is indented 
    ' NOTES
    '-------------------------------------------------------------------------
    Public Function GetCSIndent(ByVal ctypeX As EnvDTE.CodeType, Optional ByVal cnsX As EnvDTE.CodeNamespace = Nothing) As String
        Dim eNewP As EditPoint
        Dim sIndent As String = ""
        Dim sText As String = ""
        Dim i As Integer
        Dim iEnd As Integer

        ' This single tab is also the result when neither a type nor a namespace is given.
        sIndent = vbTab

        If Not (ctypeX Is Nothing) Then
            eNewP = ctypeX.EndPoint.CreateEditPoint
        ElseIf Not (cnsX Is Nothing) Then
            eNewP = cnsX.EndPoint.CreateEditPoint
        Else
            Return sIndent
        End If

        eNewP.StartOfLine()
        sText = eNewP.GetLines(eNewP.Line, eNewP.Line + 1)

        iEnd = InStr(sText, "}")

        ' The result is one tab deeper than the closing brace. For the line "\t\t}" iEnd is 3,
        ' so two tabs are copied after the starting tab, giving three. With "}" in column 1 or
        ' absent, only the single tab is returned.
        If iEnd >= 2 Then
            ' Characters before the brace are copied as they are, so indentation made of
            ' spaces stays spaces.
            For i = 0 To iEnd - 2
                sIndent = sIndent & sText.Substring(i, 1)
            Next
        End If

        Return sIndent
    End Function

    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   Text                        -> String 
    ' RETURN
    '   A Boolean value indicating if control text is valid
    ' NOTES
    '-------------------------------------------------------------------------
    Public Function ControlTextIsValid(ByVal Text As String, Optional ByVal ShowMessage As Boolean = True) As Boolean
        Dim bRes As Boolean
        Dim sText As String = ""

        'Get the form's control text
        sText = Text

        'Validation, if not null or empty string then try to validate it...
        If sText.Length > 0 Then
            ' Only the space character is rejected; any other content is accepted.
            bRes = InStr(sText, " ") = 0
        Else
            'Null string considered always as "Invalid"...
        End If

        If bRes = False And ShowMessage = True Then
            MsgBox("Invalid name.", MsgBoxStyle.Critical, S_APP_NAME)
        End If

        Return bRes
    End Function

    '-------------------------------------------------------------------------
    ' PARAMETERS
    '   ctlX                                -> Control to set font
    '   DTEObject                           -> DTE Object reference to extract values from 
    ' RETURN
    ' NOTES
    '-------------------------------------------------------------------------
    Public Sub SetControlFont(ByVal ctlX As System.Windows.Forms.Control, ByVal DTEObject As EnvDTE.DTE)
        Dim theFont As System.Drawing.Font
        Dim bCharSet As Byte

        ' Any failure, including a value that does not fit in a Byte, leaves the control's
        ' font unchanged.
        Try
            'Get character set value for the current environment font and
            'use it to create the form's font
            bCharSet = CType(DTEObject.Properties("FontsAndColors", "Dialogs and Tool Windows").Item("FontCharacterSet").Value, Byte)

            theFont = ctlX.Font

            ctlX.Font = New System.Drawing.Font(theFont.Name, theFont.Size, theFont.Style, theFont.Unit, bCharSet)

        Catch
        End Try

    End Sub
End Module
