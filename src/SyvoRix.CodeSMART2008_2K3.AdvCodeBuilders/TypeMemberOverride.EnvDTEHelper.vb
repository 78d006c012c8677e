' Generates source text for members that override or shadow members of a base class or interface,
' reading everything from the EnvDTE code model. GetBaseMembers walks a base type, keeps its
' functions, properties and events declarations, and wraps each in a CBaseMember stored under its
' Key. CanBeOverriden and HasOverloads decide whether a member can be overridden and whether
' same-named base members have other signatures; GetFullBody reads the matching flags from the
' CBaseMember when it picks modifier keywords. GetFullBody asks the private helpers for the XML
' comment, access, modifier, return type, parameter list and body, then joins them into VB or C#
' text. GetKey and GetText build string identifiers joined with the m_Sep separator, and most
' code-model calls sit in Try blocks that fall back to empty text or False when the model throws.
Imports EnvDTE
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K3.Globals

Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

    Partial Private Class CGenerateCode


        ' Functions relying on DTE
        Partial Private Class EnvDTEHelper

            ''' <summary>
            ''' Separator placed between the three parts of a key built by GetKey.
            ''' </summary>
            Private Const m_Sep As String = "___"


            ''' <summary>
            ''' Builds the member text from pieces in a fixed order: XML comment, access, modifier,
            ''' return type, name, parameter list, body. Only function, events-declaration and
            ''' property kinds produce text; for any other kind sMember stays empty and an empty
            ''' string is returned. The access, modifier and return-type pieces each already end in
            ''' a space, so they are concatenated without separators.
            ''' </summary>
            Public Shared Function GetFullBody(ByVal oMember As CGenerateCode.CBaseMember, ByVal sKey As String, ByVal sParentKey As String, ByVal LangType As ELanguageType) As String
                ' This function returns a string that contains:
                '       - the full member code (xml comments + signature + full body)
                ' that will be inserted in the selected class 

                Dim sMember As String = ""

                ' This is the function/property to be inserted
                Dim bgnCodeElement As CodeElement

                Dim stXmlComment As String = ""
                Dim stAccess As String = ""         ' Access type'public'
                Dim stModifier As String = ""       ' Modifierstatic, shared, new etc
                Dim stReturnTypeAndName As String = ""
                Dim stName As String = ""
                Dim stParams As String = ""         ' parameters 'a as integer' 'a as integer, b as string'
                Dim stBody As String = ""           ' body of methodoperation




                ' Set info

                bgnCodeElement = oMember.AsCodeElement

                ' Get XMLComment
                stXmlComment = GetTheXMLComment(bgnCodeElement, LangType)

                ' Public etc
                stAccess = GetAccessString(bgnCodeElement, mm_LangType)

                ' Modifiers
                stModifier = GetModifierString(sParentKey, sKey, oMember.CanBeOverriden, oMember.HasOverloads, mm_LangType)

                '       - the function/property return type 
                ' Get return type
                stReturnTypeAndName = GetReturnTypeString(bgnCodeElement, mm_LangType)

                ' Parameter text uses each parameter's source text where the editor can supply it,
                ' and is empty for a member with no parameters.
                stParams = GetParamsString(bgnCodeElement, mm_LangType)

                ' Computed once before the language split, so the VB and C# layouts share the same
                ' body text; it goes inside Get for properties and inside the procedure for
                ' functions.
                stBody = GetBodyString(bgnCodeElement, stReturnTypeAndName, mm_LangType)

                ' name
                stName = bgnCodeElement.Name

                ' Now set the member body
                If LangType = ELanguageType.eltVBasic Then
                    ' Let's serve the output to the member
                    Select Case bgnCodeElement.Kind

                        ' Events declarations are laid out exactly like functions.
                        Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementEventsDeclaration

                            ' GetReturnTypeString always appends a space, so Trim is needed before
                            ' the comparison. A result of "Sub" is placed directly before the
                            ' name; any other result moves to an As clause after the parameters
                            ' and the member becomes a Function.
                            If stReturnTypeAndName.Trim.Equals("Sub") Then
                                ' This is a sub
                                sMember = stXmlComment & stAccess & stModifier & stReturnTypeAndName & stName & "(" & stParams & ")" & Environment.NewLine & _
                                    stBody & Environment.NewLine & _
                                    "End Sub"
                            Else
                                ' Return type & name
                                sMember = stXmlComment & stAccess & stModifier & "Function " & stName & "(" & stParams & ") As " & stReturnTypeAndName & Environment.NewLine & _
                                    stBody & Environment.NewLine & _
                                    "End Function"
                            End If

                        Case vsCMElement.vsCMElementProperty

                            Dim bCanBeReadOnly As Boolean
                            Dim bCanBeWriteOnly As Boolean
                            ' Getter and Setter are read in separate Try blocks, so a failure on
                            ' one accessor clears only its own flag and the other is still tested.
                            With DirectCast(bgnCodeElement, CodeProperty)
                                ' Get the info concerning the property (read only, write only or read-write
                                Try
                                    ' read allowed
                                    bCanBeReadOnly = Not (.Getter Is Nothing)
                                Catch ex As Exception
                                    bCanBeReadOnly = False
                                End Try
                                Try
                                    ' write allowed
                                    bCanBeWriteOnly = Not (.Setter Is Nothing)
                                Catch ex As Exception
                                    bCanBeWriteOnly = False
                                End Try
                            End With

                            ' With both accessors, the Get block holds the generated body and the
                            ' Set block, which takes Value of the property type, is left empty.
                            ' Only a getter gives ReadOnly and only a setter gives WriteOnly. With
                            ' neither, no branch matches and sMember stays empty.
                            If bCanBeReadOnly And bCanBeWriteOnly Then
                                ' This is a read-write property
                                sMember = stXmlComment & stAccess & stModifier & "Property " & stName & "() As " & stReturnTypeAndName & Environment.NewLine & _
                                    "Get" & Environment.NewLine & _
                                    stBody & Environment.NewLine & _
                                    "End Get" & Environment.NewLine & _
                                    "Set (Value As " & stReturnTypeAndName & ")" & Environment.NewLine & Environment.NewLine & _
                                    "End Set" & Environment.NewLine & _
                                    "End Property"

                            ElseIf bCanBeReadOnly Then
                                ' This is a read-only property
                                sMember = stXmlComment & stAccess & stModifier & "ReadOnly Property " & stName & "() As " & stReturnTypeAndName & Environment.NewLine & _
                                    "Get" & Environment.NewLine & _
                                    stBody & Environment.NewLine & _
                                    "End Get" & Environment.NewLine & _
                                    "End Property"

                            ElseIf bCanBeWriteOnly Then
                                ' This is a write-only property
                                sMember = stXmlComment & stAccess & stModifier & "WriteOnly Property " & stName & "() As " & stReturnTypeAndName & Environment.NewLine & _
                                    "Set (Value As " & stReturnTypeAndName & ")" & Environment.NewLine & Environment.NewLine & _
                                    "End Set" & Environment.NewLine & _
                                    "End Property"
                            End If

                    End Select

                Else

                    ' C# layout: the return-type text already ends in a space, so it joins
                    ' directly to the name, and the body goes inside braces on their own lines.
                    Select Case bgnCodeElement.Kind
                        Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementEventsDeclaration

                            sMember = stXmlComment & stAccess & stModifier & stReturnTypeAndName & stName & "(" & stParams & ")" & Environment.NewLine & _
                                "{" & Environment.NewLine & _
                                stBody & Environment.NewLine & _
                                "}"
                        Case vsCMElement.vsCMElementProperty

                            ' Get the info concerning the property (read only, write only or read-write
                            Dim bCanGet As Boolean
                            Dim bCanSet As Boolean

                            ' Same accessor probe as the VB branch: an exception on either
                            ' accessor is read as that accessor being absent.
                            With DirectCast(bgnCodeElement, CodeProperty)
                                ' Get the info concerning the property (read, write or read-write
                                Try
                                    ' read allowed
                                    bCanGet = Not (.Getter Is Nothing)
                                Catch ex As Exception
                                    bCanGet = False
                                End Try
                                Try
                                    ' write allowed
                                    bCanSet = Not (.Setter Is Nothing)
                                Catch ex As Exception
                                    bCanSet = False
                                End Try
                            End With

                            ' IIf evaluates both string arguments and keeps the chosen one. A
                            ' getter adds a get block holding the body, a setter adds an empty set
                            ' block, and with neither accessor the result is the header followed
                            ' by an empty pair of braces. C# properties get no parameter list.
                            sMember = stXmlComment & stAccess & stModifier & stReturnTypeAndName & stName & Environment.NewLine & _
                                "{" & Environment.NewLine & _
                                IIf(bCanGet, "get" & Environment.NewLine & _
                                "{" & Environment.NewLine & _
                                stBody & Environment.NewLine & _
                                "}" & Environment.NewLine, "").ToString & _
                                IIf(bCanSet, "set" & Environment.NewLine & _
                                "{" & Environment.NewLine & _
                                "}" & Environment.NewLine, "").ToString & _
                                "}"
                    End Select
                End If


                GetFullBody = sMember
            End Function

            ''' <summary>
            ''' Key layout: the project name and an underscore when one is found, the element's
            ''' FullName, m_Sep, GetText of the element, m_Sep, then ParentKey. Example: project P,
            ''' full name N.C.Foo, a GetText result T and parent key K give "P_N.C.Foo___T___K".
            ''' Nesting ParentKey at the end lets the same member under different parents get
            ''' distinct keys.
            ''' </summary>
            Public Shared Function GetKey(ByVal ceX As CodeElement, ByVal ParentKey As String) As String
                ' Return a key member name & its parent
                Dim sMemberKey As String = ""           ' '._ClassToStructureInterface._Test_
                Dim sProjectName As String = ""

                GetKey = ""

                ' Check the object is a contained member or if it is simply the class
                sProjectName = ""
                sMemberKey = ""
                Try
                    ' If ProjectItem or ContainingProject throws or is Nothing, the exception is
                    ' swallowed and sProjectName stays empty. The key then starts with FullName
                    ' alone.
                    sProjectName = ceX.ProjectItem.ContainingProject.Name
                Catch ex As Exception

                End Try
                If sProjectName.Length = 0 Then
                    ' This is a class & we are handling its statements
                    sMemberKey = ceX.FullName
                Else
                    ' This is a class/interface/module etc, & we are handling its statements
                    sMemberKey = ceX.ProjectItem.ContainingProject.Name & "_" & ceX.FullName
                End If

                ' GetText is called with UseFullName False, so classes and interfaces contribute
                ' their short Name here.
                sMemberKey = sMemberKey & m_Sep & GetText(ceX) & m_Sep & ParentKey
                GetKey = sMemberKey

            End Function


            ''' <summary>
            ''' Returns identifying text for an element. Classes and interfaces give Name, or
            ''' FullName when UseFullName is True. Functions and properties give their prototype
            ''' with parameter types, so overloads with the same name produce different text. Any
            ''' other kind gives Name.
            ''' </summary>
            Overloads Shared Function GetText(ByVal ceX As CodeElement, Optional ByVal UseFullName As Boolean = False) As String
                Dim sText As String = ""
                Dim sProto As String = ""

                GetText = ""
                sText = ""
                sProto = ""

                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementClass
                        If UseFullName = True Then
                            sText = ceX.FullName
                        Else
                            sText = ceX.Name
                        End If
                    Case vsCMElement.vsCMElementInterface
                        If UseFullName = True Then
                            sText = ceX.FullName
                        Else
                            sText = ceX.Name
                        End If

                    Case vsCMElement.vsCMElementFunction
                        Try
                            ' If the prototype call throws or yields empty text, the plain Name is
                            ' used, so functions and properties never return an empty string when
                            ' the element has a name.
                            sText = DirectCast(ceX, CodeFunction).get_Prototype(vsCMPrototype.vsCMPrototypeParamTypes)
                        Catch ex As Exception

                        End Try
                        If sText.Length = 0 Then
                            sText = ceX.Name
                        End If

                    Case vsCMElement.vsCMElementProperty
                        Try
                            sText = DirectCast(ceX, CodeProperty).get_Prototype(vsCMPrototype.vsCMPrototypeParamTypes)
                        Catch ex As Exception

                        End Try
                        If sText.Length = 0 Then
                            sText = ceX.Name
                        End If

                    Case Else
                        sText = ceX.Name
                End Select

                GetText = sText
            End Function

            ''' <summary>
            ''' Maps each listed code element kind to one letter: a through j in the order of the
            ''' Case list, and z for vsCMElementOther. Any kind not listed, such as a namespace,
            ''' returns an empty string.
            ''' </summary>
            Public Shared Function GetControlLetter(ByVal ceX As CodeElement) As String
                Dim sRet As String = ""

                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementClass
                        sRet = "a"
                    Case vsCMElement.vsCMElementInterface
                        sRet = "b"
                    Case vsCMElement.vsCMElementStruct
                        sRet = "c"
                    Case vsCMElement.vsCMElementEnum
                        sRet = "d"
                    Case vsCMElement.vsCMElementFunction
                        sRet = "e"
                    Case vsCMElement.vsCMElementProperty
                        sRet = "f"
                    Case vsCMElement.vsCMElementEventsDeclaration
                        sRet = "g"
                    Case vsCMElement.vsCMElementEvent
                        sRet = "h"
                    Case vsCMElement.vsCMElementDelegate
                        sRet = "i"
                    Case vsCMElement.vsCMElementVariable
                        sRet = "j"
                    Case vsCMElement.vsCMElementOther
                        sRet = "z"
                End Select

                GetControlLetter = sRet
            End Function

            ' Purpose Returns the CodeElements for the functions/property gets/property sets
            Public Shared Function GetBaseMembers(ByVal ceBase As CodeElement, ByVal sBaseKey As String, ByVal bParentIsInterface As Boolean) As Hashtable

                ' Returns Nothing when ceBase is Nothing or when reading its Members throws.
                ' Otherwise it returns a Hashtable of CBaseMember objects keyed by
                ' CBaseMember.Key, holding only functions, properties and events declarations.
                Dim cesMembers As CodeElements = Nothing
                Dim elMember As CodeElement

                With ceBase
                    If ceBase Is Nothing Then Return Nothing

                    ' First get the object members
                    Try
                        ' Only class and interface bases have their Members read here.
                        If .Kind = vsCMElement.vsCMElementClass Then
                            cesMembers = DirectCast(ceBase, CodeClass).Members
                        ElseIf .Kind = vsCMElement.vsCMElementInterface Then
                            cesMembers = DirectCast(ceBase, CodeInterface).Members
                        End If
                    Catch ex As Exception
                        Return Nothing
                    End Try

                    Dim htMembers As Hashtable = New Hashtable
                    Dim bMemberCanBeOverriden As Boolean = False

                    ' Now fill in the hashtable
                    For iCount As Integer = 1 To cesMembers.Count
                        ' EnvDTE CodeElements.Item is 1-based, hence the loop from 1 to Count.
                        elMember = cesMembers.Item(iCount)

                        ' We need only the sub/function declarations
                        Select Case elMember.Kind
                            ' The empty Case lets these three kinds fall through to be added;
                            ' every other kind, such as variables or nested types, is skipped.
                            Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementProperty, vsCMElement.vsCMElementEventsDeclaration

                            Case Else
                                ' Means the statement can't be overriden!
                                Continue For
                        End Select

                        If bParentIsInterface = False Then bMemberCanBeOverriden = CanBeOverriden(elMember)

                        Dim cbmToAdd As CBaseMember = New CBaseMember
                        ' The member's Key is read only after InitInfo has run with the element,
                        ' its base and the base key.
                        cbmToAdd.InitInfo(elMember, ceBase, sBaseKey)

                        ' Hashtable.Add throws ArgumentException on a duplicate key, so two
                        ' members yielding the same Key would end the whole call with an
                        ' exception.
                        htMembers.Add(cbmToAdd.Key, cbmToAdd)
                    Next

                    Return htMembers
                End With

            End Function
            ''' <summary>
            ''' A function is checked directly; a property is judged by its Getter, or by its Setter
            ''' when no getter could be read. The result is True only when that accessor reports
            ''' CanOverride, is not Shared, and has Public, Protected or Protected Friend access.
            ''' Friend and Private access, any other element kind, and any exception from the code
            ''' model all give False.
            ''' </summary>
            Public Shared Function CanBeOverriden(ByVal ceX As CodeElement) As Boolean
                ' Purpose Returns whether member can be overriden

                Dim bRes As Boolean = False
                Dim cfF As CodeFunction = Nothing
                Dim cpP As CodeProperty

                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementFunction
                        cfF = CType(ceX, CodeFunction)

                    Case vsCMElement.vsCMElementProperty
                        cpP = CType(ceX, CodeProperty)
                        Try
                            ' Finally runs whether or not Getter threw, so a property whose getter
                            ' can't be read still reaches the Setter check.
                            cfF = cpP.Getter
                        Catch ex As Exception
                        Finally
                            If cfF Is Nothing Then
                                Try
                                    cfF = cpP.Setter
                                Catch ex As Exception

                                End Try
                            End If
                        End Try
                End Select

                If Not cfF Is Nothing Then
                    ' Get access & check if is overridable! (not shared!)
                    Try
                        ' If function is overridable, not shared and its access modifiers are "Public" or "Protected" or "Protected Friend".
                        If cfF.CanOverride AndAlso (cfF.IsShared = False) AndAlso ((cfF.Access = vsCMAccess.vsCMAccessPublic) Or (cfF.Access = vsCMAccess.vsCMAccessProtected) Or (cfF.Access = vsCMAccess.vsCMAccessProjectOrProtected)) Then
                            bRes = True
                        End If
                    Catch ex As Exception

                    End Try
                End If

                Return bRes
            End Function
            ''' <summary>
            ''' VB only: compares the member's unique-signature prototype with the prototype of
            ''' every same-named member of ceBase, and returns True at the first mismatch. A
            ''' same-named member with an identical signature, such as the member itself when it
            ''' belongs to ceBase, does not count. For properties on either side, the Getter
            ''' supplies the prototype, or the Setter when there is no getter. Other languages
            ''' return False at once.
            ''' </summary>
            Public Shared Function HasOverloads(ByVal ceX As CodeElement, ByVal ceBase As CodeElement) As Boolean
                ' Purpose  Returns whether member has overloads from base class
                Dim sProto As String
                Dim sProto2 As String
                Dim bRes As Boolean = False

                sProto = ""
                sProto2 = ""
                bRes = False

                ' If default behavior is override then override operator is optional and it is for this reason
                ' that we return always false.
                If mm_LangType <> ELanguageType.eltVBasic Then Return bRes

                Dim cfF As CodeFunction = Nothing

                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementFunction
                        cfF = CType(ceX, CodeFunction)
                    Case vsCMElement.vsCMElementProperty
                        Dim cpP As CodeProperty = CType(ceX, CodeProperty)
                        Try
                            cfF = cpP.Getter
                        Catch ex As Exception
                        Finally
                            If cfF Is Nothing Then
                                Try
                                    cfF = cpP.Setter
                                Catch ex As Exception

                                End Try
                            End If
                        End Try
                End Select

                If Not cfF Is Nothing Then
                    ' The unique-signature prototype includes parameter types, so members sharing
                    ' a name but taking different parameters compare unequal.
                    sProto = cfF.get_Prototype(vsCMPrototype.vsCMPrototypeUniqueSignature)

                    ' Check base for same member name but with a different signature
                    Dim cesMembers As CodeElements
                    Dim elMember As CodeElement

                    ' Bases other than classes and interfaces are not searched, which gives False.
                    If ceBase.Kind = vsCMElement.vsCMElementClass Then
                        cesMembers = DirectCast(ceBase, CodeClass).Members
                    ElseIf ceBase.Kind = vsCMElement.vsCMElementInterface Then
                        cesMembers = DirectCast(ceBase, CodeInterface).Members
                    Else
                        Return bRes
                    End If

                    For Each elMember In cesMembers

                        If ceX.Name = elMember.Name Then
                            ' Same member name check for different signature
                            ' Sometimes it throws & this is bad ...
                            Try
                                If elMember.Kind = vsCMElement.vsCMElementProperty Then
                                    Dim cpB As CodeProperty = DirectCast(elMember, CodeProperty)
                                    Dim cfB As CodeFunction = Nothing
                                    Try
                                        cfB = cpB.Getter
                                    Catch exG As Exception
                                    End Try
                                    If cfB Is Nothing Then cfB = cpB.Setter
                                    ' If the base prototype can't be read, the Catch leaves
                                    ' sProto2 empty. An empty sProto2 differs from sProto, so that
                                    ' member counts as an overload.
                                    sProto2 = cfB.get_Prototype(vsCMPrototype.vsCMPrototypeUniqueSignature)
                                Else
                                    sProto2 = DirectCast(elMember, CodeFunction).get_Prototype(vsCMPrototype.vsCMPrototypeUniqueSignature)
                                End If
                            Catch ex As Exception
                                sProto2 = ""
                            End Try
                            If sProto2.Equals(sProto) = False Then
                                ' Member has overloads - done
                                bRes = True
                                Return bRes
                            End If
                        End If
                    Next
                End If

                Return bRes
            End Function
#Region "Parse code element for code pieces"
            ''' <summary>
            ''' Produces text only when mm_bUseXMLComments is True and the element's collection has
            ''' a parent element. The parent's Name goes into the summary sentence, worded for a
            ''' property or for a method. The third argument to Utils.GetXmlComment is True for VB.
            ''' In every other case an empty string is returned, and GetFullBody then adds nothing
            ''' before the access keyword.
            ''' </summary>
            Private Shared Function GetTheXMLComment(ByVal ceX As CodeElement, ByVal LangType As ELanguageType) As String
                ' Purpose Returns the XMLComment for the ovrerrider. They differ in case of property/method

                Dim cp As CodeElement = Nothing
                Dim sRes As String = ""

                If mm_bUseXMLComments = True Then
                    ' Get its base class if possible
                    Try
                        ' For a type member, Collection.Parent is the containing type. A failed
                        ' lookup or cast leaves cp as Nothing, and then no comment is produced.
                        cp = CType(ceX.Collection.Parent, CodeElement)
                    Catch ex As Exception

                    End Try

                    If cp Is Nothing = False Then
                        ' This has its parent
                        If ceX.Kind = vsCMElement.vsCMElementProperty Then
                            ' This is property
                            sRes = Utils.GetXmlComment("Overrides the corresponding property from the " & cp.Name & " base type.", "", (LangType = ELanguageType.eltVBasic))

                        Else
                            ' This is method
                            sRes = Utils.GetXmlComment("Overrides the corresponding method from the " & cp.Name & " base type.", "", (LangType = ELanguageType.eltVBasic))
                        End If
                    End If
                End If

                GetTheXMLComment = sRes
            End Function

            ''' <summary>
            ''' Access is read only for function and property elements. For VB and C#, Public,
            ''' Protected, Friend or internal, and Protected Friend map to keywords that end in a
            ''' space. Private and any unmapped value give an empty string, so the generated member
            ''' is written with no access keyword.
            ''' </summary>
            Private Shared Function GetAccessString(ByVal ceX As CodeElement, ByVal LangType As ELanguageType) As String
                ' Purpose Returns the access & always appends a trailing space!

                Dim sRet As String = ""
                Dim vsaAccess As vsCMAccess

                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementFunction
                        vsaAccess = DirectCast(ceX, CodeFunction).Access
                    Case vsCMElement.vsCMElementProperty
                        vsaAccess = DirectCast(ceX, CodeProperty).Access
                End Select

                Select Case LangType
                    Case ELanguageType.eltVBasic
                        Select Case vsaAccess
                            Case vsCMAccess.vsCMAccessPublic
                                sRet = "Public "
                            Case vsCMAccess.vsCMAccessProtected
                                sRet = "Protected " 'cmAccessProtected
                            Case vsCMAccess.vsCMAccessProject
                                sRet = "Friend " 'cmAccessProject
                            Case vsCMAccess.vsCMAccessProjectOrProtected
                                sRet = "Protected Friend "
                            Case vsCMAccess.vsCMAccessPrivate 'cmAccessPrivate
                        End Select

                    Case ELanguageType.eltCSharp
                        Select Case vsaAccess
                            Case vsCMAccess.vsCMAccessPublic 'cmAccessPublic
                                sRet = "public "
                            Case vsCMAccess.vsCMAccessProtected 'cmAccessProtected
                                sRet = "protected "
                            Case vsCMAccess.vsCMAccessProject 'cmAccessProject
                                sRet = "internal "
                            Case vsCMAccess.vsCMAccessProjectOrProtected
                                sRet = "protected internal "

                        End Select
                End Select

                GetAccessString = sRet
            End Function

            ''' <summary>
            ''' VB: an overridable member gets "Overrides ", with "Overloads " added when the base
            ''' has same-named members with other signatures. A member that can't be overridden gets
            ''' "Shadows ". C#: "override " or "new ". Any other language gets an empty string. Each
            ''' keyword carries a trailing space so the pieces concatenate directly in GetFullBody.
            ''' </summary>
            Private Shared Function GetModifierString(ByVal BaseKey As String, ByVal MemberKey As String, ByVal bCanBeOverriden As Boolean, ByVal bHasOverloads As Boolean, ByVal LangType As ELanguageType) As String
                ' Purpose Returns the modifier :For VB (override for overridable member and overload for overloads)
                ' - C#    (override for overridable member)
                Dim sRet As String = ""
                ' Set
                sRet = ""

                Select Case LangType
                    Case ELanguageType.eltVBasic
                        ' Must decide if a "Overrides"/"Overloads" keywords are to be used.
                        If bCanBeOverriden = True Then
                            sRet = "Overrides "
                            ' Also check for overloads / need to add a 'overloads' keyword
                            If bHasOverloads = True Then sRet = sRet & "Overloads "
                        Else
                            sRet = "Shadows "
                        End If

                    Case ELanguageType.eltCSharp
                        If bCanBeOverriden = True Then
                            sRet = "override "
                        Else
                            sRet = "new "
                        End If
                End Select

                GetModifierString = sRet
            End Function

            ''' <summary>
            ''' Takes the type part of the prototype and keeps only the text before its first space.
            ''' It converts that with GetVBType or GetCSType, then trims and appends exactly one
            ''' space. Example: a type prototype "String Foo" is cut to "String", converted, and
            ''' returned with one trailing space. Kinds other than function, events declaration and
            ''' property start from an empty string.
            ''' </summary>
            Private Shared Function GetReturnTypeString(ByVal ceX As CodeElement, ByVal LangType As ELanguageType) As String
                ' Purpose Returns the full return type part with trailing whitespace

                Dim sRet As String = ""
                ' Set
                sRet = ""

                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementEventsDeclaration
                        sRet = DirectCast(ceX, CodeFunction).get_Prototype(vsCMPrototype.vsCMPrototypeType).Trim
                    Case vsCMElement.vsCMElementProperty
                        sRet = DirectCast(ceX, CodeProperty).get_Prototype(vsCMPrototype.vsCMPrototypeType)
                End Select

                ' Cut at the first space in the string
                If sRet.IndexOf(" "c) > 0 Then sRet = sRet.Substring(0, sRet.IndexOf(" "c))

                If LangType = ELanguageType.eltVBasic Then
                    sRet = GetVBType(sRet)
                Else
                    sRet = GetCSType(sRet)
                End If
                sRet = sRet.Trim & " "

                GetReturnTypeString = sRet
            End Function

            ''' <summary>
            ''' Works in three passes over a function's prototype. It gets the parameter names, then
            ''' the parameter types, then the exact source text of each parameter from the editor.
            ''' The names decide which entries are emitted and the source text supplies what is
            ''' written. If reading source text fails, the type-only entries are used instead. The
            ''' result is the comma-separated list without its surrounding parentheses.
            ''' </summary>
            Private Shared Function GetParamsString(ByVal ceX As CodeElement, ByVal LangType As ELanguageType) As String
                ' Purpose GetParamsString of the prototype
                ' Example from "(a as integer, b as integer) as string" to "a as integer, b as integer"
                Dim cfF As CodeFunction
                Dim sRet As String = ""
                ' Set
                sRet = ""

                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementEventsDeclaration

                        ' This new code is VERY IMPORTANT and addresses the problem where a user selects Module1 (VB.NET) 
                        ' defines an additional utility Module2 and requests from Module1 selection to unveil members of Module2.
                        ' When the code is not applied then the parameters type defined in module 2 (ie <HowTo>...</HowTo>) get 
                        ' tossed as <HowTo>...< and causes GetNoCommentLines function to fail later on (in 
                        ' SeekAndLogAllFunctionsAndPropertiesInCurrentClass sub : Code indentation error in document ....

                        cfF = DirectCast(ceX, CodeFunction)


                        Dim nParN As Integer
                        Dim nParX As Integer
                        Dim vPar() As String
                        Dim vPar1() As String
                        Dim vPar2() As String

                        ' Find out method params
                        sRet = cfF.get_Prototype(vsCMPrototype.vsCMPrototypeParamNames).Trim
                        ' Strips everything up to the first "(" and from the last ")". Example:
                        ' "Foo(a, b)" has "(" at index 3, leaving "a, b)", and ")" at index 4,
                        ' leaving "a, b", which splits into "a" and " b". For "Foo()", the text
                        ' left after the "(" is just ")", so sRet becomes empty.
                        nParN = sRet.IndexOf("("c)
                        If nParN > 0 Then sRet = sRet.Substring(nParN + 1)
                        If sRet.Trim.Equals(")") = False Then
                            nParN = sRet.LastIndexOf(")"c)
                            If nParN > 0 Then sRet = sRet.Substring(0, nParN)
                        Else
                            sRet = ""
                        End If
                        ' Now split on ","
                        sRet = sRet.Trim
                        ' Splitting an empty string still yields one empty element. The length
                        ' check in the join loop below skips it, so a parameterless member
                        ' produces an empty list.
                        vPar = sRet.Split(","c)

                        ' Find out the params types
                        sRet = cfF.get_Prototype(vsCMPrototype.vsCMPrototypeParamTypes).Trim
                        ' Same stripping as for the names, applied to the prototype that lists
                        ' parameter types. These entries become the fallback text when the source
                        ' can't be read.
                        nParN = sRet.IndexOf("("c)
                        If nParN > 0 Then sRet = sRet.Substring(nParN + 1)
                        If sRet.Trim.Equals(")") = False Then
                            nParN = sRet.LastIndexOf(")"c)
                            If nParN > 0 Then sRet = sRet.Substring(0, nParN)
                        Else
                            sRet = ""
                        End If
                        ' Now split on ","
                        sRet = sRet.Trim
                        vPar1 = sRet.Split(","c)

                        Dim oEP As EditPoint
                        Try
                            Dim sBufferX As String
                            Dim oParam As CodeParameter
                            ' vPar2 refers to the same array as vPar1, so the source text written
                            ' below replaces the type-only entries in place. The Catch reassigns
                            ' it to that same array, and any entries already replaced keep their
                            ' source text.
                            vPar2 = vPar1
                            oEP = cfF.StartPoint.CreateEditPoint()
                            For nParX = 1 To cfF.Parameters.Count
                                ' Get information for the attribute param
                                oParam = DirectCast(cfF.Parameters.Item(nParX), CodeParameter)
                                ' The edit point moves to each parameter's start, and GetText
                                ' reads up to its end point. This captures the parameter exactly
                                ' as written, including modifiers and default values.
                                oEP.MoveToLineAndOffset(oParam.StartPoint.Line, oParam.StartPoint.LineCharOffset)
                                sBufferX = oEP.GetText(oParam.EndPoint)
                                vPar2(nParX - 1) = sBufferX
                            Next
                        Catch ex As Exception
                            vPar2 = vPar1
                        Finally
                            oEP = Nothing
                        End Try


                        sRet = ""
                        ' Each parameter whose name is non-blank is appended with ", ". The final
                        ' two characters are then removed, so "a As Integer, " becomes "a As
                        ' Integer". The VB and C# branches append identical text.
                        If vPar.GetLength(0) > 0 Then
                            For nParX = 0 To vPar.GetLength(0) - 1
                                If vPar(nParX).Trim.Length > 0 Then
                                    If LangType = ELanguageType.eltVBasic Then
                                        sRet = sRet & vPar2(nParX) & ", "
                                    Else
                                        sRet = sRet & vPar2(nParX) & ", "
                                    End If
                                End If
                            Next
                        Else
                            sRet = ""
                        End If
                        ' The removal only runs when more than two characters were built, so an
                        ' empty result stays empty.
                        If sRet.Length > 2 Then sRet = sRet.Substring(0, sRet.Length - 2)
                End Select

                GetParamsString = sRet
            End Function

#End Region

        End Class
    End Class
End Class
