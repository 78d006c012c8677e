' Provides a modal dialog that lists public interfaces from the core library and from the assembly
' references of the project returned by IdeSupport.FirstProject, then writes stub implementations
' of the chosen interface into the code type at the editor's insertion point, in Visual Basic or
' C#. Init checks the insertion point and stores the host objects; GenerateCode then shows the
' dialog, where cmdOK_Click resolves the selected combo item back to a Type in m_Type and sets
' m_bOK, and afterwards generates code inside a single undo context. The language-specific
' generators walk the interface's members with a nested reflection helper class that returns each
' member as MemberData text, insert the accumulated text at the end of the type body and then
' recurse into the base interfaces. Checkbox states are read from user settings before the dialog
' opens and saved back when it closes, and a timer-driven label shows a hint for the control under
' the mouse or with focus.
Imports System.Threading
Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms
Imports EnvDTE

Imports SolvaRen
Imports AxCsSyntaxSupportNet
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Globals.Utils
Imports SyvoRix.Utility
Imports MemberInfo = System.Reflection.MemberInfo
Imports Utils = SyvoRix.CodeSMART2008_2K3.Globals.Utils
Friend Class ImplementInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Text generated for one interface member. FullBody is the complete declaration that gets
    ''' inserted into the document, and Signature is the member name followed by its parenthesised
    ''' parameter list (or, for C# indexers, the bracketed index list).
    ''' </summary>
    Private Structure MemberData
        Dim FullBody As String
        Dim Signature As String
        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this Boolean overload
        ''' exists. Passing True sets both strings to "" so that callers can read Length or append
        ''' to them without checking for Nothing first.
        ''' </summary>
        Public Sub New(ByVal InitStrings As Boolean)
            If InitStrings Then
                FullBody = ""
                Signature = ""
            End If
        End Sub
    End Structure

    ''' <summary>
    ''' One combo box entry for a public interface. It keeps the assembly file path and the full
    ''' type name so that cmdOK_Click can load the same assembly again and resolve the Type from the
    ''' user's choice.
    ''' </summary>
    Private Class MyComboItem
        Public sAsm As String = ""
        Public sFullName As String = ""
        Public sName As String = ""
        Public bShowNsp As Boolean
        Public Sub New(ByVal Asm As String, ByVal Name As String, ByVal FullName As String, ByVal ShowNsp As Boolean)
            sAsm = Asm
            sFullName = FullName
            sName = Name
            bShowNsp = ShowNsp
        End Sub
        ''' <summary>
        ''' The combo box displays this text. For Name "IDisposable", FullName "System.IDisposable"
        ''' and bShowNsp True, the substring length is 18 - 11 - 1 = 6, which gives "IDisposable
        ''' (System)". A type with no namespace has FullName equal to Name, so the length test fails
        ''' and only the name is shown.
        ''' </summary>
        Public Overrides Function ToString() As String
            If bShowNsp AndAlso sFullName.Length > sName.Length Then
                Return sName & " (" & sFullName.Substring(0, sFullName.Length - sName.Length - 1) & ")"
            Else
                Return sName
            End If
        End Function
    End Class

    ''' <summary>
    ''' Turns reflection data for one interface member into Visual Basic source text: a declaration
    ''' line, an Implements clause on a continuation line, and a stub body. Every returned
    ''' MemberData carries both the full text and a short signature.
    ''' </summary>
    Private Class CVBMembersReflection
        Public Event MethodAdded(ByVal sMethodSig As String)
        Public Event PropertyAdded(ByVal sPropSig As String)
        Public Event EventAdded(ByVal sEventSig As String)
        ''' <summary>
        ''' Builds "Modifiers Function|Sub PrefixName(params) As T _", then on the next line the
        ''' Implements clause, then the default-return stub and the End line. sImplements already
        ''' holds the complete clause, for example "Implements NS.IFoo.Bar". sInterfaceName is the
        ''' name prefix, which is "IFoo_" or "". For a non-overloaded Function Bar(ByVal x As
        ''' Integer) As String with prefix "IFoo_", the declaration becomes "Public Function
        ''' IFoo_Bar(ByVal x As Integer) As String".
        ''' </summary>
        Public Function GetMethodBody(ByVal miX As System.Reflection.MethodInfo, ByVal sImplements As String, ByVal sInterfaceName As String) As MemberData
            Dim sConstructorSkeleton As String = ""
            Dim sMethodBase As String = ""
            Dim sMethodVBBase As String = ""
            Dim sReturn As String = "", sTypeName As String = ""
            Dim sEnd As String = ""
            Dim sInherits As String = ""
            Dim sVBType As String = ""
            Dim retVal As New MemberData(True)

            sMethodBase = GetMethodBody_Modifiers(miX)

            ' A Void return type produces a Sub with no As clause. Any other return type produces
            ' a Function, and its As clause is built with the array marks placed after the type,
            ' for example " As Integer()".
            If miX.ReturnType.Name <> "Void" Then
                sMethodVBBase = "Function "
                sVBType = GetTypeDescription(miX.ReturnType, True)
            Else
                sMethodVBBase = "Sub "
                sVBType = ""
            End If

            If miX.MemberType = MemberTypes.Constructor Then
                sTypeName = "New"
            Else
                sTypeName = miX.Name
            End If
            Dim sInterface_noUnderscore As String = ""
            sInterface_noUnderscore = miX.DeclaringType.Name

            ' sInherits receives the formatted parameter list. A start index of 0 means every
            ' parameter is emitted under its own name.
            sInherits = GetParameters(miX.GetParameters(), 0, False)
            sReturn = vbCrLf & GetDefaultReturnSequence(miX.ReturnType, "'" & MakeToDoComment(miX.Name, sInterface_noUnderscore), True, sVBType) & vbCrLf
            sEnd = "End " & sMethodVBBase
            ' For example, "Bar(ByVal x As Integer)". The name prefix is not included here.
            retVal.Signature = sTypeName & "(" & sInherits & ")"

            ' The trailing " _" followed by CR LF and an eight-space indent puts the Implements
            ' clause on a continuation line, which the VB compiler needs when the clause sits on a
            ' separate line.
            retVal.FullBody = sConstructorSkeleton & sMethodBase & sMethodVBBase & sInterfaceName & sTypeName & "(" & sInherits & ")" & sVBType & " _" & vbCr & vbLf & "        " & sImplements & sReturn & sEnd & vbCr & vbLf
            Return retVal
        End Function

        ''' <summary>
        ''' Builds a VB property declaration. The Default, ReadOnly or WriteOnly keyword is chosen
        ''' from the default-member list and from which accessors exist, and only the Get and Set
        ''' blocks for accessors that were actually found are emitted.
        ''' </summary>
        Public Function GetPropertyBody(ByVal piX As PropertyInfo, ByVal sImplements As String, ByVal sInterfaceName As String) As MemberData
            Dim sDefault As String = ""
            Dim dm() As MemberInfo
            Dim i As Integer
            Dim index As Integer
            Dim sEnd As String, sModifier As String
            Dim sGetBody As String = ""
            Dim sTypeName As String = ""
            Dim sSetBody As String = ""
            Dim miGet As MethodInfo, miSet As MethodInfo
            Dim indexInfo() As ParameterInfo
            Dim sParameters As String = ""
            Dim retVal As New MemberData(True)

            'find out if property is Default
            dm = piX.ReflectedType.GetDefaultMembers()
            ' GetDefaultMembers returns the members named by the type's DefaultMemberAttribute. A
            ' match against this PropertyInfo makes the property Default, which is how VB declares
            ' an indexer such as Item.
            If Not dm Is Nothing Then
                For i = 0 To dm.Length - 1
                    If dm(i).Equals(piX) Then
                        sDefault = "Default "
                        Exit For
                    End If
                Next i
            End If

            ' For an indexed property such as Item(ByVal i As Integer) As String, the index list
            ' becomes the property's own parameter list, and index records how many index
            ' parameters there are. The setter reflects as (i, value), so GetParameters starting
            ' at 1 emits only "ByVal Value As String". For a non-indexed property, reflection
            ' returns an empty array, which gives "" and 0.
            indexInfo = piX.GetIndexParameters()
            If Not indexInfo Is Nothing Then
                sParameters = GetParameters(indexInfo)
                index = indexInfo.Length
            End If
            Dim sInterface_noUnderscore As String = ""
            sInterface_noUnderscore = piX.DeclaringType.Name
            sTypeName = GetTypeDescription(piX.PropertyType, True)

            sGetBody = ""
            If piX.CanRead Then
                ' Passing True also returns a non-public accessor, so a Get block is still
                ' generated when the getter is not public.
                miGet = piX.GetGetMethod(True)
                If Not miGet Is Nothing Then
                    sGetBody = vbTab & "Get" & vbCr & vbLf _
                    & GetDefaultReturnSequence(piX.PropertyType, "'" & MakeToDoComment(piX.Name & ".Get", sInterface_noUnderscore), True, sTypeName) _
                    & vbCr & vbLf _
                    & vbTab & "End Get" & vbCr & vbLf
                End If
            End If

            sSetBody = ""
            If piX.CanWrite Then
                miSet = piX.GetSetMethod(True)
                If Not miSet Is Nothing Then
                    sSetBody = vbTab & "Set("
                    ' The index parameters are already declared on the property itself, so only
                    ' the trailing value parameter is emitted here, and it is always named Value
                    ' unless its name is bracketed as a keyword.
                    sSetBody = sSetBody & GetParameters(miSet.GetParameters(), index, True)
                    sSetBody = sSetBody & ")" & vbCr & vbLf & "'" & MakeToDoComment(piX.Name & ".Set", sInterface_noUnderscore) & vbCr & vbLf & vbTab & "End Set" & vbCr & vbLf
                End If
            End If
            ' When both blocks exist, no modifier is added. When only Get exists, the property is
            ' ReadOnly, and when only Set exists it is WriteOnly. If neither accessor was found,
            ' the IIf takes its false branch and yields "WriteOnly ".
            If sGetBody.Length > 0 And sSetBody.Length > 0 Then
                sModifier = ""
            Else
                sModifier = IIf(sGetBody.Length > 0, "ReadOnly ", "WriteOnly ")
            End If
            sEnd = "End Property"
            retVal.Signature = piX.Name & "(" & sParameters & ")"
            ' The property type comes from GetTypeDescription with array marks placed after the
            ' type, so an array property reads "As String()" rather than "() As String".
            retVal.FullBody = sDefault & sModifier & "Property " & sInterfaceName & piX.Name & "(" & sParameters & ") " & sTypeName & " _" & vbCr & vbLf _
                & "        " & sImplements & vbCr & vbLf _
                & sGetBody & sSetBody _
                & sEnd & vbCr & vbLf
            Return retVal
        End Function

        ''' <summary>
        ''' VB event declarations repeat the handler delegate's parameters, so they are read from
        ''' that delegate's Invoke method. For an EventHandler event named Changed with prefix
        ''' "IFoo_", the result is "Public Event IFoo_Changed(ByVal sender As Object, ByVal e As
        ''' System.EventArgs)" followed by the Implements clause. Without a handler type or an
        ''' Invoke method, the parameter list stays empty.
        ''' </summary>
        Public Function GetEventBody(ByVal EventInfo As EventInfo, ByVal sImplements As String, ByVal sInterfaceName As String) As MemberData
            Dim EventHandlerType As System.Type
            Dim EventSig As String = ""
            Dim mb As MethodInfo
            Dim retVal As New MemberData(True)

            EventSig = "Public Event "
            Dim sParams As String = ""
            EventHandlerType = EventInfo.EventHandlerType
            If Not EventHandlerType Is Nothing Then
                mb = EventHandlerType.GetMethod("Invoke")
                If Not mb Is Nothing Then
                    sParams = GetParameters(mb.GetParameters())
                End If
            End If
            EventSig = EventSig & sInterfaceName & EventInfo.Name
            EventSig = EventSig & "(" & sParams & ") _" & vbCr & vbLf
            EventSig = EventSig & "        " & sImplements

            retVal.Signature = EventInfo.Name & "(" & sParams & ")"
            retVal.FullBody = EventSig & vbCr & vbLf
            Return retVal
        End Function

        ''' <summary>
        ''' Picks one modifier keyword through a series of checks. A later check that matches
        ''' replaces the earlier text instead of appending to it, so the result is a single keyword
        ''' group. A Nothing argument returns "".
        ''' </summary>
        Private Function GetMethodBody_Modifiers(ByVal MethodBase As MethodInfo) As String
            Dim sMods As String = ""
            Dim cps As Reflection.MethodAttributes

            If MethodBase Is Nothing Then Return sMods

            ' Accessibility ladder: the first flag that is true among public, private, family and
            ' assembly decides the keyword.
            If MethodBase.IsPublic Then
                sMods = "Public "
            Else
                If MethodBase.IsPrivate Then
                    sMods = "Private "
                Else
                    If MethodBase.IsFamily Then
                        sMods = "Protected "
                    Else
                        If MethodBase.IsAssembly Then
                            sMods = "Friend "
                        Else
                            If MethodBase.IsFamilyAndAssembly Then
                                sMods = "Protected Friend "
                            End If
                        End If
                    End If
                End If
            End If

            ' A static method gets "Shared " in place of its accessibility keyword.
            If MethodBase.IsStatic Then
                sMods = "Shared "
            End If

            cps = MethodBase.Attributes
            ' When a method is Final but neither Virtual nor NewSlot, all attribute bits are
            ' cleared, so neither the CantOverride check nor the virtual checks below fire for it.
            If (cps And MethodAttributes.Final) <> 0 And (cps And MethodAttributes.Virtual) = 0 And (cps And MethodAttributes.NewSlot) = 0 Then
                cps = 0
            End If
            ' The masked value is converted to Boolean, so any nonzero result counts as true.
            If cps And MethodAttributes.Final Then
                sMods = "CantOverride "
            End If

            ' Members declared on an interface skip the override and virtual keywords. That is the
            ' usual path here, so a plain interface method keeps "Public ".
            If (cps And MethodAttributes.Virtual) <> 0 And Not MethodBase.DeclaringType Is Nothing And Not MethodBase.DeclaringType.IsInterface Then
                Select Case cps And MethodAttributes.Abstract And MethodAttributes.VtableLayoutMask
                    Case MethodAttributes.ReuseSlot
                        sMods = "Overrides "
                    Case MethodAttributes.NewSlot
                        sMods = "Overridable "
                    Case MethodAttributes.Abstract
                        sMods = "MustOverride Overrides "
                    Case (MethodAttributes.Abstract Or MethodAttributes.NewSlot)
                        sMods = "MustOverride "
                End Select
            End If
            '*** Overloads and Hides by Sig are always specified in Visual Basic (but never specified in C#).
            Try
                MethodBase.ReflectedType.GetMethod(MethodBase.Name)
            Catch ex As Exception
                sMods = "Overloads "
            End Try

            Return sMods
        End Function

        ''' <summary>
        ''' Joins parameter declarations with ", ", skipping positions below iStartIndex. The
        ''' separator is added only after the first emitted item: with a start index of 1 and two
        ''' parameters, only the second is emitted and there is no leading comma. An empty array
        ''' returns "".
        ''' </summary>
        Private Function GetParameters(ByVal ParamInfo() As ParameterInfo, Optional ByVal iStartIndex As Integer = 0, Optional ByVal IsVBProperty As Boolean = False) As String
            Dim sParams As String = ""
            Dim I As Integer

            For I = 0 To ParamInfo.Length - 1
                If I >= iStartIndex Then
                    If I > iStartIndex Then sParams = sParams & ", "
                    sParams = sParams & GetParameters_ParameterDeclaration(ParamInfo(I), IsVBProperty)
                End If
            Next

            Return sParams
        End Function

        ''' <summary>
        ''' Produces "[Optional ]ByVal|ByRef name As Type[ = default]". ByRef is detected from the
        ''' by-reference parameter type, whose trailing "&amp;" GetTypeDescription strips before the
        ''' type name is written.
        ''' </summary>
        Private Function GetParameters_ParameterDeclaration(ByVal ParamInfo As ParameterInfo, Optional ByVal IsVBProperty As Boolean = False) As String
            Dim sVBDecl As String = ""
            Dim tyParam As System.Type

            tyParam = ParamInfo.ParameterType

            If ParamInfo.IsOptional Then sVBDecl = sVBDecl & "Optional "

            If tyParam.IsByRef Then
                sVBDecl = sVBDecl & "ByRef "
            Else
                sVBDecl = sVBDecl & "ByVal "
            End If

            ' A parameter whose name is in the keyword list is written in square brackets, for
            ' example "[property]". Otherwise, a property setter's parameter is always renamed to
            ' Value.
            If IsNameAKeyword(ParamInfo.Name) Then
                sVBDecl = sVBDecl & "[" & ParamInfo.Name & "]"
            Else
                If Not IsVBProperty Then
                    sVBDecl = sVBDecl & ParamInfo.Name
                Else
                    sVBDecl = sVBDecl & "Value"
                End If
            End If

            ' Array marks go after the name, as in "ByVal names() As String", because
            ' PostfixArrayMarks is False here.
            sVBDecl = sVBDecl & GetTypeDescription(tyParam, False)

            If ParamInfo.IsOptional Then
                ' String defaults are quoted, so a default of abc becomes = "abc".
                If tyParam Is GetType(String) AndAlso Not (ParamInfo.DefaultValue Is Nothing) Then
                    sVBDecl = sVBDecl & " = " & Chr(34) & ParamInfo.DefaultValue.ToString & Chr(34)
                Else
                    ' Other defaults use ToString, so 5 becomes "= 5" and True becomes "= True". A
                    ' reflection Missing value, which means no recorded default, and a null
                    ' default are both written as "= Nothing".
                    If Not ParamInfo.DefaultValue Is Nothing Then
                        Dim sDefault As String = ""

                        sDefault = ParamInfo.DefaultValue.ToString
                        If sDefault.Equals("System.Reflection.Missing") Then
                            sDefault = "Nothing"
                        End If

                        sVBDecl = sVBDecl & " = " & sDefault
                    Else
                        sVBDecl = sVBDecl & " = Nothing"
                    End If
                End If
            End If

            Return sVBDecl
        End Function

        ''' <summary>
        ''' Padding the name with spaces and searching case-insensitively in the space-separated
        ''' list makes the test match whole words only. "Property" becomes " Property ", which is
        ''' found, while "prop" becomes " prop ", which is not.
        ''' </summary>
        Private Function IsNameAKeyword(ByVal Name As String) As Boolean
            Dim bRes As Boolean = False

            '*** This list needs to be complete, but not ALL the keywords are required to be included
            '    - only those that could commonly be used as parameter names.
            Dim sKeyWords As String = " assembly property function sub"
            Name = " " & Trim(Name) & " "

            bRes = InStr(1, sKeyWords, Name, vbTextCompare) > 0
            Return bRes
        End Function

        ''' <summary>
        ''' Maps a CLR type to VB type text with a leading " As ". Array, pointer and by-reference
        ''' suffixes are stripped from the short name first. Int32[] yields " As Integer()" when
        ''' PostfixArrayMarks is True and "() As Integer" when it is False, and String&amp; yields "
        ''' As String". Types without a VB keyword fall back to FullName, for example " As
        ''' System.Collections.IList".
        ''' </summary>
        Private Function GetTypeDescription(ByVal ty As System.Type, Optional ByVal PostfixArrayMarks As Boolean = False) As String
            Dim sType As String = ""
            Dim bIsArray As Boolean = False

            sType = ty.Name

            '*** Normalize differences
            If sType.EndsWith("[]") Then
                sType = sType.Substring(0, sType.Length - 2)
                bIsArray = True
            End If

            If sType.EndsWith("*") Then
                sType = sType.Substring(0, sType.Length - 1)
            End If

            If sType.EndsWith("&") Then
                sType = sType.Substring(0, sType.Length - 1)
            End If

            Select Case sType
                Case "DateTime"
                    sType = "Date"
                Case "Int16"
                    sType = "Short"
                Case "Int32"
                    sType = "Integer"
                Case "Int64"
                    sType = "Long"
                Case "Void"
                    sType = ""
                ' These CLR names already match the VB keywords, so the short name is kept
                ' unchanged.
                Case "Boolean", "Byte", "Char", "Decimal", "Double", "Object", "Single", "String"
                Case Else
                    ' FullName carries the same suffixes as Name, so it is normalised again and
                    ' the array flag can be set here as well.
                    sType = ty.FullName

                    '*** Normalize differences
                    If sType.EndsWith("&") Then
                        sType = sType.Substring(0, sType.Length - 1)
                    End If

                    If sType.EndsWith("[]") Then
                        sType = sType.Substring(0, sType.Length - 2)
                        bIsArray = True
                    End If

                    If sType.EndsWith("*") Then
                        sType = sType.Substring(0, sType.Length - 1)
                    End If
            End Select

            If Not bIsArray Then
                sType = " As " & sType
            Else
                If PostfixArrayMarks Then
                    sType = " As " & sType & "()"
                Else
                    sType = "() As " & sType
                End If
            End If

            Return sType
        End Function
    End Class

    Private Class CCSMembersReflection
        Public Event PropertyAdded(ByVal sPropSig As String)
        Public Event MethodAdded(ByVal sMethodSig As String)
        Public Event EventAdded(ByVal sEventSig As String)
        Public Function GetMethodBody(ByVal miX As MethodInfo, ByVal sInterfaceName As String) As MemberData
            Dim sParameters As String = ""
            Dim sReturnType As String = ""
            Dim sCode As String = ""
            Dim retVal As New MemberData(True)

            sReturnType = GetTypeDescription(miX.ReturnType, True)
            sParameters = GetParameters(miX.GetParameters())
            sCode = vbCr & vbLf & "{" & vbCr & vbLf & GetDefaultReturnSequence(miX.ReturnType, "//" & MakeToDoComment(miX.Name, sInterfaceName), False, sReturnType) & vbCr & vbLf & "}"
            retVal.Signature = miX.Name & "(" & sParameters & ")"
            retVal.FullBody = GetMethodBody_Modifiers(miX) & sReturnType & " " & miX.Name & "(" & sParameters & ")" & sCode & vbCr & vbLf
            Return retVal
        End Function

        Public Function GetPropertyBody(ByVal piX As PropertyInfo, ByVal sInterfaceName As String) As MemberData
            Dim sDefault As String = ""
            Dim dm() As MemberInfo
            Dim i As Integer
            Dim sIndexParameters As String = ""
            Dim sTypeName As String = ""
            Dim sGet As String = ""
            Dim sSet As String = ""
            Dim sProperty As String = ""
            Dim miGet As MethodInfo, miSet As MethodInfo
            Dim indexInfo() As ParameterInfo
            Dim retVal As New MemberData(True)

            'find out if property is Default
            dm = piX.ReflectedType.GetDefaultMembers()
            If Not dm Is Nothing Then
                For i = 0 To dm.Length - 1
                    If dm(i).Equals(piX) Then
                        sDefault = "Default "
                        Exit For
                    End If
                Next i
            End If

            indexInfo = piX.GetIndexParameters()
            ' A property with index parameters is declared as a C# indexer, so its member name
            ' becomes "this" and the index list goes in square brackets, for example "this[int
            ' index]".
            If indexInfo.GetLength(0) > 0 Then
                sIndexParameters = "[" & GetParameters(indexInfo) & "]"
                sProperty = "this"
            Else
                sProperty = piX.Name
            End If

            sGet = ""
            If piX.CanRead Then
                miGet = piX.GetGetMethod(True)
                If Not miGet Is Nothing Then
                    ' An empty return-type argument makes GetDefaultReturnSequence declare
                    ' retValue with its own C# keyword or the type's FullName.
                    sGet = vbTab & "get" & vbCr & vbLf & vbTab & "{" & vbCr & vbLf & GetDefaultReturnSequence(piX.PropertyType, "//" & MakeToDoComment(piX.Name & ".get", sInterfaceName), False, "") & vbCr & vbLf & vbTab & "}" & vbCr & vbLf
                End If
            End If

            sSet = ""
            If piX.CanWrite Then
                miSet = piX.GetSetMethod(True)
                If Not miSet Is Nothing Then
                    sSet = vbTab & "set" & vbCr & vbLf & vbTab & "{" & vbCr & vbLf _
                        & "//" & MakeToDoComment(piX.Name & ".set", sInterfaceName) & vbCr & vbLf _
                        & vbTab & "}" & vbCr & vbLf
                End If
            End If

            ' The C# GetTypeDescription always appends "[]" for arrays, so this flag does not
            ' change the result.
            sTypeName = GetTypeDescription(piX.PropertyType, False)
            retVal.Signature = sProperty & sIndexParameters
            Dim getInfo As MethodInfo
            Try
                ' Modifiers come from the public getter, or from the public setter when there is
                ' no public getter. If neither exists or both lookups throw, getInfo is Nothing
                ' and the modifier text is empty.
                getInfo = piX.GetGetMethod()
                If getInfo Is Nothing Then getInfo = piX.GetSetMethod()
            Catch ex As Exception
                Try
                    getInfo = piX.GetSetMethod()
                Catch ex2 As Exception
                    getInfo = Nothing
                End Try
            End Try
            retVal.FullBody = GetMethodBody_Modifiers(getInfo) & sTypeName & " " _
                & sProperty & sIndexParameters & vbCr & vbLf & "{" & vbCr & vbLf _
                & sGet & sSet & "}" & vbCr & vbLf
            Return retVal
        End Function

        ''' <summary>
        ''' For an EventHandler event named Changed, the result is "public event System.EventHandler
        ''' Changed;". The delegate type is written as its full name because it is not one of the
        ''' keyword cases.
        ''' </summary>
        Public Function GetEventBody(ByVal eiX As EventInfo) As MemberData
            Dim sEvent As String
            Dim retVal As New MemberData(True)

            sEvent = GetTypeDescription(eiX.EventHandlerType, True)
            retVal.Signature = eiX.Name
            retVal.FullBody = "public event " & sEvent & " " & eiX.Name & ";" & vbCr & vbLf
            Return retVal
        End Function

        ''' <summary>
        ''' Same ladder as the VB helper, with C# keywords. The one difference is that the overload
        ''' case appends "new " instead of replacing the text, so an interface with two Add
        ''' overloads yields "public new ".
        ''' </summary>
        Private Function GetMethodBody_Modifiers(ByVal miX As MethodInfo) As String
            Dim sMods As String = ""
            Dim cps As Reflection.MethodAttributes

            If miX Is Nothing Then Return sMods

            If miX.IsPublic Then
                sMods = "public "
            Else
                If miX.IsPrivate Then
                    sMods = "private "
                Else
                    If miX.IsFamily Then
                        sMods = "protected "
                    Else
                        If miX.IsAssembly Then
                            sMods = "internal "
                        Else
                            If miX.IsFamilyAndAssembly Then
                                sMods = "protected internal "
                            End If
                        End If
                    End If
                End If
            End If

            If miX.IsStatic Then
                sMods = "static "
            End If

            cps = miX.Attributes
            ' A Final method that is neither Virtual nor NewSlot has all its attribute bits
            ' cleared, so neither of the following checks applies to it.
            If (cps And MethodAttributes.Final) <> 0 And (cps And MethodAttributes.Virtual) = 0 And (cps And MethodAttributes.NewSlot) = 0 Then
                cps = 0
            End If
            If cps And MethodAttributes.Final Then
                sMods = "CantOverride "
            End If

            ' Interface-declared members skip this block, so an interface method keeps just its
            ' access keyword.
            If (cps And MethodAttributes.Virtual) <> 0 And Not miX.DeclaringType Is Nothing And Not miX.DeclaringType.IsInterface Then
                Select Case cps And MethodAttributes.Abstract And MethodAttributes.VtableLayoutMask
                    Case MethodAttributes.ReuseSlot
                        sMods = "override "
                    Case MethodAttributes.NewSlot
                        sMods = "virtual "
                    Case MethodAttributes.Abstract
                        sMods = "abstract override "
                    Case (MethodAttributes.Abstract Or MethodAttributes.NewSlot)
                        sMods = "abstract "
                End Select
            End If
            Try
                ' GetMethod by name alone throws AmbiguousMatchException when several methods
                ' share the name. That case adds "new ".
                miX.ReflectedType.GetMethod(miX.Name)
            Catch ex As Exception
                sMods = sMods & "new "
            End Try

            Return sMods
        End Function

        ''' <summary>
        ''' Joins every parameter declaration with ", ". An empty array gives "".
        ''' </summary>
        Private Function GetParameters(ByVal ParamInfo() As ParameterInfo) As String
            Dim sParams As String = ""
            Dim I As Integer

            For I = 0 To ParamInfo.Length - 1
                If I > 0 Then sParams = sParams & ", "
                sParams = sParams & GetParameters_ParameterDeclaration(ParamInfo(I))
            Next

            Return sParams
        End Function

        Private Function GetParameters_ParameterDeclaration(ByVal ParamInfo As ParameterInfo) As String
            Dim sDecl As String = ""
            Dim tyParam As System.Type

            tyParam = ParamInfo.ParameterType

            ' Reflection reports both ref and out parameters as by-reference; IsOut tells them apart.
            If tyParam.IsByRef Then sDecl = sDecl & IIf(ParamInfo.IsOut, "out ", "ref ")
            ' Examples: "int count", "ref int count", "out string s" and "string[] names". Array
            ' marks always follow the type in C#.
            sDecl = sDecl & GetTypeDescription(tyParam, False) & " " & ParamInfo.Name

            Return sDecl
        End Function

        ''' <summary>
        ''' Maps a CLR type to its C# name. Int32 becomes int, Boolean becomes bool, Single becomes
        ''' float, and Void, String, Byte, Char, Decimal, Double and Object are lowercased. DateTime
        ''' keeps its name, and any other type uses FullName. A stripped array suffix is added back
        ''' as "[]".
        ''' </summary>
        Private Function GetTypeDescription(ByVal ty As System.Type, Optional ByVal PostfixArrayMarks As Boolean = False) As String
            Dim sType As String = ""
            Dim bIsArray As Boolean = False

            sType = ty.Name

            '*** Normalize differences
            If sType.EndsWith("[]") Then
                sType = sType.Substring(0, sType.Length - 2)
                bIsArray = True
            End If

            If sType.EndsWith("*") Then
                sType = sType.Substring(0, sType.Length - 1)
            End If

            If sType.EndsWith("&") Then
                sType = sType.Substring(0, sType.Length - 1)
            End If

            Select Case sType
                Case "DateTime"
                    sType = "DateTime"
                Case "Int16"
                    sType = "short"
                Case "Int32"
                    sType = "int"
                Case "Int64"
                    sType = "long"
                Case "Void", "String", "Byte", "Char", "Decimal", "Double", "Object"
                    sType = LCase(sType)
                Case "Boolean"
                    sType = "bool"
                Case "Single"
                    sType = "float"
                Case Else
                    sType = ty.FullName

                    '*** Normalize differences
                    If sType.EndsWith("&") Then
                        sType = sType.Substring(0, sType.Length - 1)
                    End If

                    If sType.EndsWith("[]") Then
                        sType = sType.Substring(0, sType.Length - 2)
                        bIsArray = True
                    End If

                    If sType.EndsWith("*") Then
                        sType = sType.Substring(0, sType.Length - 1)
                    End If
            End Select

            If bIsArray Then
                sType = sType & "[]"
            End If

            Return sType
        End Function
    End Class

    ''' <summary>
    ''' Pairs a parameter's name with its type's full name. GetParamData fills these from
    ''' ParameterInfo values.
    ''' </summary>
    Private Structure ParamData
        Dim ParamName As String
        Dim ParamType As String
    End Structure

    'Class variables
#Region " Local Variables and Enums "

    ''' <summary>
    ''' Host objects that Init stores. m_dteMain is used for the active document, the undo context,
    ''' the status bar and command execution.
    ''' </summary>
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Private m_oAppSettings_HKLM As SolvaRen.CAppSettings
    ''' <summary>
    ''' These database handles are Shared, so each Init call replaces them for every instance. They
    ''' are only passed on to the standards manager.
    ''' </summary>
    Private Shared m_DBPers As DAO.Database
    Private Shared m_DBTeam As DAO.Database
    Private Shared m_Workspace As DAO.Workspace

    Private m_oFormRestore As FormRestore
    Private m_oSmartCombo As SmartComboBox
    Private oIdeSbr As IdeStatusBar
    ''' <summary>
    ''' The chosen interface. GenerateCode_GetSelectedType clears it, and cmdOK_Click sets it after
    ''' loading the assembly.
    ''' </summary>
    Private m_Type As Type
    Private m_TextDoc As TextDocument
    ''' <summary>
    ''' The class or structure that receives the generated code. Init sets it from the insertion
    ''' point.
    ''' </summary>
    Private m_CodeType As CodeType
    ''' <summary>
    ''' True only after cmdOK_Click has loaded the chosen type. GenerateCode stops when it is still
    ''' False after the dialog closes.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' When greater than zero, OK shows a warning before continuing.
    ''' </summary>
    Private m_iTimes As Integer
    Private m_eLanguageType As Globals.ELanguageType
    Private m_oSupp As New SolvaRen.CSuppGlobal
    ''' <summary>
    ''' While True, chkShowParentNamespace_CheckedChanged does not reload the combo. It is raised
    ''' around programmatic changes to that checkbox so that the list is not loaded twice.
    ''' </summary>
    Private m_bCheckboxEventFlag_DontLoadInterfaces As Boolean

    Private Const S_ADDING_IMPLEMENTOR As String = "Adding implementor member: "
    Private Const S_PLEASE_REPLACE_THIS_CODE As String = "Make sure you replace the following initialization with the appropriate code"
    ''' <summary>
    ''' Settings key for the three dialog checkboxes. PrependInterfaceName is read from a different
    ''' key, "CodeBuilders\ImplementInterface".
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\ImplementInterface"

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region " Init() "

    ''' <summary>
    ''' Stores the host objects and validates the insertion point. Returns True only when
    ''' CheckInsertionPoint succeeds and the code type there is neither an enum nor a module. Every
    ''' other path leaves the function without a Return and gives False. GenerateCode depends on the
    ''' m_CodeType set here, so it must only follow a True result.
    ''' </summary>
    Public Function Init(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, ByVal oDBPers As DAO.Database, ByVal oDBTeam As DAO.Database, ByVal oWorkspace As DAO.Workspace, ByVal iTimes As Integer) As Boolean

        m_iTimes = iTimes

        'Save .NET Globals
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM

        m_DBPers = oDBPers
        m_DBTeam = oDBTeam
        m_Workspace = oWorkspace

        m_oSupp.InitHtmlHelp()

        Dim oCodeNamespace As CodeNamespace
        Dim oCodeType As CodeType

        ' The code relies on this call to supply the code type at the insertion point through
        ' oCodeType, and it uses that type's Kind right after.
        If Globals_Local.CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, oCodeNamespace, True, True, False) Then
            Select Case oCodeType.Kind
                Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementModule
                    MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Function
            End Select

            m_CodeType = oCodeType
            m_bCheckboxEventFlag_DontLoadInterfaces = False

            ' The dialog position is restored here and saved again in OnClosing.
            m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, DteObject)
            m_oFormRestore.GetPosition(Me)

            m_oSmartCombo = New SmartComboBox(cmbInterfaces, False, True, Nothing, "SmartComboBox", 10)

            Return True
        End If
    End Function

#End Region

    ''' <summary>
    ''' Runs the whole command. It labels the region checkbox for the language, shows the dialog,
    ''' stops if the user cancelled, if the document cannot be modified or if no type was resolved,
    ''' and then generates code. The Finally block closes the undo context even when generation
    ''' throws, so all inserted text can be undone as one step.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As Globals.ELanguageType)
        m_eLanguageType = eeLanguageType

        Select Case eeLanguageType
            Case Globals.ELanguageType.eltVBasic
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case Globals.ELanguageType.eltCSharp
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
        End Select

        m_bOK = False
        GenerateCode_GetSelectedType()
        If Not m_bOK Then Exit Sub
        ' The target document must be writable before the undo context opens or any text is
        ' inserted.
        If Not IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_CodeType.ProjectItem.Document) Then Exit Sub
        If m_Type Is Nothing Then Exit Sub
        Dim sInterfaceName As String = ""
        Dim bPrependInterfaceName As Boolean

        Try
            m_dteMain.UndoContext.Open("Implement interface: " & m_Type.Name)

            sInterfaceName = ""

            ' PrependInterfaceName defaults to True. With it on, IFoo.Bar is implemented in VB as
            ' IFoo_Bar. Only the VB generator puts this prefix into member names.
            bPrependInterfaceName = m_oAppSettings_HKCU.GetSetting("CodeBuilders\ImplementInterface", "PrependInterfaceName", True)
            sInterfaceName = IIf(bPrependInterfaceName, m_Type.Name & "_", "")

            Select Case m_eLanguageType
                Case Globals.ELanguageType.eltVBasic
                    Try
                        GenerateCode_ImplIntfVB(m_Type, m_CodeType, sInterfaceName, chkEncloseTheInsertedTextInARegion.Checked, True)
                    Catch exVB As Exception
                        Utils.ExceptionMessage("Exception while implementing interface.", exVB)
                    End Try

                Case Globals.ELanguageType.eltCSharp
                    Try
                        GenerateCode_ImplIntfCS(m_Type, m_CodeType, sInterfaceName, chkEncloseTheInsertedTextInARegion.Checked, True)
                    Catch exCS As Exception
                        Utils.ExceptionMessage("Exception while implementing interface.", exCS)
                    End Try

                Case Else
                    MsgBox("This language is not supported.", MsgBoxStyle.Exclamation, "CodeSMART")
            End Select
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while implementing interface.", ex)
        Finally
            m_dteMain.UndoContext.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Restores the checkbox states from settings, fills the combo, and shows the dialog modally.
    ''' It returns m_Type, although GenerateCode reads m_Type and m_bOK directly instead of the
    ''' return value.
    ''' </summary>
    Private Function GenerateCode_GetSelectedType() As Type

        m_Type = Nothing

        Dim AppSettings_HKCU As SolvaRen.CAppSettings = m_oAppSettings_HKCU

        ' The flag is raised so that setting Checked does not trigger a reload through
        ' CheckedChanged, because LoadInterfaces runs right after anyway.
        m_bCheckboxEventFlag_DontLoadInterfaces = True
        ' The stored value is 1 or 0, written by OnClosing. It converts to Boolean, so any nonzero
        ' value checks the box, and the default of 1 means checked.
        chkShowParentNamespace.Checked = AppSettings_HKCU.GetSetting(S_REG_KEY, "ShowParentNamespace", 1)
        m_bCheckboxEventFlag_DontLoadInterfaces = False

        chkEncloseTheInsertedTextInARegion.Checked = AppSettings_HKCU.GetSetting(S_REG_KEY, "EncloseInRegion", 1)
        chkGenerateComments.Checked = AppSettings_HKCU.GetSetting(S_REG_KEY, "GenerateXmlComments", 1)

        AppSettings_HKCU = Nothing

        LoadInterfaces()
        ' Called directly so the hint text and the full-text selection apply before the user
        ' focuses the combo.
        cmbInterfaces_Enter(Nothing, New System.EventArgs)
        Me.ShowDialog()
        Application.DoEvents()

        Return m_Type

    End Function

    ''' <summary>
    ''' Fills the combo in two passes over the core library and the project's file-based assembly
    ''' references. The first pass counts every type to size the progress bar, and the second adds
    ''' the public interfaces while advancing the bar once per type. The combo is cleared first so
    ''' that a reload does not duplicate entries. Without a project, the list stays empty and OK
    ''' stays disabled.
    ''' </summary>
    Private Sub LoadInterfaces()
        Dim asmX As Assembly
        Dim lTotalItemCount As Integer = 0
        Dim oRef As VSLangProj.Reference
        Dim prj1 As EnvDTE.Project
        Dim prjVS As VSLangProj.VSProject = Nothing

        Cursor = Cursors.WaitCursor

        lTotalItemCount = 0
        cmbInterfaces.Items.Clear()
        cmbInterfaces.Text = ""
        prj1 = IdeSupport.FirstProject(m_dteMain)

        If Not prj1 Is Nothing Then
            prjVS = prj1.Object

            asmX = LoadInterfaces_MscorlibAssembly()

            ' All types are counted, not just interfaces, because LoadInterfaces_ForThisReference
            ' advances the progress bar once for every type it examines.
            lTotalItemCount = lTotalItemCount + LoadInterfaces_TypeCount(asmX.Location)
            For Each oRef In prjVS.References
                ' Only references of the assembly kind are considered. Other reference kinds are
                ' skipped in both passes.
                If oRef.Type = VSLangProj.prjReferenceType.prjReferenceTypeAssembly Then
                    lTotalItemCount = lTotalItemCount + LoadInterfaces_TypeCount(oRef.Path)
                End If
            Next

            oIdeSbr = New IdeStatusBar
            oIdeSbr.Init(m_dteMain, lTotalItemCount, "Loading interfaces...")

            'Process mscorlib.dll assembly with default project reference
            LoadInterfaces_ForThisReference(asmX.Location)

            For Each oRef In prjVS.References
                If oRef.Type = VSLangProj.prjReferenceType.prjReferenceTypeAssembly Then
                    LoadInterfaces_ForThisReference(oRef.Path)
                End If
            Next

            oIdeSbr.Clear()
        End If

        If cmbInterfaces.Items.Count > 0 Then cmbInterfaces.SelectedIndex = 0
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Integer is defined in the core library, so the assembly of a boxed Integer's type is that
    ''' library.
    ''' </summary>
    Private Function LoadInterfaces_MscorlibAssembly() As System.Reflection.Assembly
        Dim x As New Integer()
        Return System.Reflection.Assembly.GetAssembly(x.GetType())
    End Function

    ''' <summary>
    ''' Returns 0 for an empty path, a missing file or any load failure, so a bad reference only
    ''' lowers the progress total.
    ''' </summary>
    Private Function LoadInterfaces_TypeCount(ByVal sFileName As String) As Integer
        Dim asmX As Assembly

        Try
            If sFileName.Length = 0 Then Return 0
            If Not System.IO.File.Exists(sFileName) Then Return 0
            asmX = Assembly.LoadFrom(sFileName)
            Dim arTypes As System.Type() = asmX.GetTypes
            Return arTypes.GetLength(0)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Adds each public top-level interface in the assembly file as a combo item. Nested interfaces
    ''' report IsPublic as False and are not listed. A failing GetTypes call is swallowed and ends
    ''' the method with no items added.
    ''' </summary>
    Private Sub LoadInterfaces_ForThisReference(ByVal sFileName As String)
        Dim asmX As Assembly
        Dim arTypes() As System.Type
        Dim ty As System.Type
        Dim sName As String = ""
        Dim sFullName As String = ""

        Try
            If sFileName.Length = 0 Then
                Exit Sub
            End If

            Try
                If Not System.IO.File.Exists(sFileName) Then
                    Exit Sub
                End If
            Catch exIOEx As Exception
                Exit Sub
            End Try

            asmX = Assembly.LoadFrom(sFileName)

            Try
                arTypes = asmX.GetTypes()
            Catch ex As Exception
            End Try
            If arTypes Is Nothing Then Exit Sub

            For Each ty In arTypes
                If ty.IsInterface And ty.IsPublic Then
                    ' Each item captures the current Show-namespace setting when it is created, so
                    ' changing the checkbox requires the reload done in CheckedChanged.
                    Dim myCT As New MyComboItem(sFileName, ty.Name, ty.FullName, Me.chkShowParentNamespace.Checked)
                    Me.cmbInterfaces.Items.Add(myCT)
                End If
                oIdeSbr.IncrementOnly(1)
            Next

        Catch bix As BadImageFormatException
            MsgBox("The '" & bix.FileName & "' assembly file has an invalid format.", MsgBoxStyle.Exclamation, "CodeSMART")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while loading interfaces.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' The Static flag makes the first-activation work run once per form instance. That work
    ''' selects the first interface and highlights the combo text. Errors are ignored.
    ''' </summary>
    Private Sub Form_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Static bAlreadyActivated As Boolean

        On Error Resume Next

        If bAlreadyActivated Then Exit Sub
        Me.Refresh()
        If cmbInterfaces.Items.Count > 0 Then cmbInterfaces.SelectedIndex = 0
        bAlreadyActivated = True
        cmbInterfaces_Enter(Nothing, New EventArgs)

    End Sub

    ''' <summary>
    ''' Resolves the combo text to an item with a prefix search, loads the item's assembly again
    ''' from its stored path, and looks the type up by full name. If two items share the same
    ''' display text, the first one wins. The Finally block always closes the dialog, so any failure
    ''' leaves m_bOK False and GenerateCode stops.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim coUtils As New CSuppGlobal
        Dim asmX As Assembly
        Dim nZero As Integer
        Dim mi As MyComboItem = Nothing

        If m_iTimes > 0 Then
            ' The warning is only a message, and the command continues afterwards.
            coUtils.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        Try
            nZero = cmbInterfaces.FindString(cmbInterfaces.Text.Trim)

            If nZero > -1 Then mi = cmbInterfaces.Items(nZero)

            If Not mi Is Nothing Then
                Try
                    asmX = Assembly.LoadFrom(mi.sAsm)
                    ' GetType returns Nothing when the name is not found. m_bOK is still set, and
                    ' GenerateCode then stops on the Nothing type.
                    m_Type = asmX.GetType(mi.sFullName)
                    m_bOK = True
                Catch ex As Exception
                    Utils.ExceptionMessage("Exception while loading assembly or loading type from assembly.", ex)
                End Try
            End If


        Catch ex As Exception
            Utils.ExceptionMessage("Exception while implementing the chosen interface.", ex)
        Finally
            Me.Close()
            Application.DoEvents()
        End Try
    End Sub

    Private Sub cmbInterfaces_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbInterfaces.SelectedIndexChanged
        UpdateInsertButton()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_Interface.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    'Generates the VB.NET code needed to implement the given interface for the given type (class or structure)
    Private Sub GenerateCode_ImplIntfVB(ByVal tpX As System.Type, ByVal clsX As CodeType, ByVal sInterfaceName As String, ByVal bEncloseInRegion As Boolean, Optional ByVal bFirstCall As Boolean = False)
        ' Generates the VB implementation of one interface. If the class does not yet implement
        ' it, the Implements line goes at the top of the body and all member stubs, optionally
        ' wrapped in a region, go at the end. The method then recurses into every base interface
        ' with bFirstCall False. Base interfaces reached more than once go through the same
        ' TypeHasInterface check again.
        Dim bAbort As Boolean = False
        Dim xmm As CVBMembersReflection
        Dim memX As MemberInfo
        Dim MembBodyX As MemberData

        Dim sMemberBody As String = ""
        Dim bEncloseAllInRegion As Boolean = False
        Dim sAllMembers As String = ""
        Dim me2 As MethodInfo

        Dim pis1() As PropertyInfo
        Dim mbs1() As MemberInfo
        Dim eis1() As EventInfo
        Dim epStart As EditPoint, nCntr1 As Integer
        Dim sImplements As String = ""

        ' Base types that are not interfaces are ignored, which also ends the recursion for them.
        If Not tpX.IsInterface Then Exit Sub

        If Globals_Local.TypeHasInterface(clsX, tpX.Name, True, True) = False Then
            epStart = clsX.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            epStart.StartOfLine()
            ' The Implements statement is placed on its own line at the start of the type body.
            epStart.Insert("Implements " & tpX.FullName & vbCr & vbLf)
            sImplements = ""
            ' Each member appends its own name, giving for example "Implements NS.IFoo.Bar".
            sImplements = "Implements " & tpX.FullName & "."

            If bEncloseInRegion Then
                sAllMembers = sAllMembers & vbCr & vbLf & "#Region " & Chr(34) & tpX.Name & " Interface Implementation" & Chr(34) & vbCr & vbLf
                bEncloseAllInRegion = True
            End If

            pis1 = Nothing
            pis1 = tpX.GetProperties()
            eis1 = Nothing
            eis1 = tpX.GetEvents()
            mbs1 = Nothing
            ' GetMembers also returns property accessors and event add/remove methods as plain
            ' methods. The property and event arrays are kept so that those accessors can be
            ' filtered out below instead of being emitted as standalone methods such as get_Count.
            mbs1 = tpX.GetMembers()

            xmm = New CVBMembersReflection

            For nCntr1 = 0 To mbs1.Length - 1
                sMemberBody = ""
                memX = mbs1(nCntr1)
                ' The status bar shows which member is being generated.
                m_dteMain.StatusBar.Text = S_ADDING_IMPLEMENTOR & memX.Name

                Select Case memX.MemberType

                    Case MemberTypes.Event
                        Dim eix As EventInfo = memX
                        MembBodyX = xmm.GetEventBody(eix, sImplements & eix.Name, sInterfaceName)
                        sMemberBody = vbCr & vbLf & IIf(chkGenerateComments.Checked, GetXmlComment("Event inherited from the " & tpX.Name & " interface", "", True), "") & MembBodyX.FullBody

                    Case MemberTypes.Method
                        me2 = memX
                        If Not (MethodIsProperty(me2, pis1) Or MethodIsEvent(me2, eis1)) Then
                            MembBodyX = xmm.GetMethodBody(me2, sImplements & me2.Name, sInterfaceName)
                            sMemberBody = vbCr & vbLf & IIf(chkGenerateComments.Checked, GetXmlComment("Method inherited from the " & tpX.Name & " interface", "", True), "") & MembBodyX.FullBody
                        End If

                    Case MemberTypes.Property
                        Dim mi As PropertyInfo = memX
                        MembBodyX = xmm.GetPropertyBody(mi, sImplements & mi.Name, sInterfaceName)
                        sMemberBody = vbCr & vbLf & IIf(chkGenerateComments.Checked, GetXmlComment("Property inherited from the " & tpX.Name & " interface", "", True), "") & MembBodyX.FullBody

                End Select

                ' Accessor methods that were filtered out, and any other member kind, leave
                ' sMemberBody empty and add nothing.
                If sMemberBody.Length > 0 Then sAllMembers = sAllMembers & sMemberBody
            Next nCntr1

            If bEncloseAllInRegion Then sAllMembers = sAllMembers & vbCr & vbLf & "#End Region" & vbCr & vbLf
            sAllMembers = sAllMembers & vbCr & vbLf

            'Insert new code
            epStart = clsX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            epStart.StartOfLine()
            epStart.Insert(sAllMembers)
        Else
            ' Only the interface the user picked reports a duplicate and aborts. For a base
            ' interface reached during recursion, an existing implementation is skipped silently,
            ' but that interface's own bases are still visited.
            If bFirstCall Then
                MsgBox("'" & tpX.Name & "' interface already implemented, cannot implement twice.", MsgBoxStyle.Exclamation, "CodeSMART")
                bAbort = True
            End If
        End If

        If Not bAbort Then
            Dim ty() As System.Type
            Dim nCntr As Integer

            ty = tpX.GetInterfaces()
            If Not ty Is Nothing Then
                If ty.Length > 0 Then
                    For nCntr = 0 To ty.Length - 1
                        ' The prefix is recomputed for each base interface, so its members take
                        ' that interface's own name. For example, ICollection.CopyTo becomes
                        ' ICollection_CopyTo.
                        Me.GenerateCode_ImplIntfVB(ty(nCntr), clsX, IIf(CType(m_oAppSettings_HKCU.GetSetting("CodeBuilders\ImplementInterface", "PrependInterfaceName", True), Boolean), ty(nCntr).Name & "_", ""), bEncloseInRegion)
                    Next nCntr
                End If
            End If

            If bFirstCall Then
                Try
                    ' The whole document is formatted once, at the outermost call. An exception
                    ' from formatting is swallowed so that the inserted code stays in place.
                    m_dteMain.ExecuteCommand("Edit.FormatDocument")
                Catch
                End Try
            End If
        End If

        m_dteMain.StatusBar.Clear()
        xmm = Nothing
    End Sub

    'Generates the C# code needed to implement the given interface for the given type (class or structure)
    Private Sub GenerateCode_ImplIntfCS(ByVal tpX As System.Type, ByVal clsX As CodeType, ByVal sInterfaceName As String, ByVal bEncloseInRegion As Boolean, Optional ByVal bFirstCall As Boolean = False)
        ' Generates the C# implementation of one interface and recurses into its bases in the same
        ' way as the VB version. The interface is added to the type's base list through
        ' AddInterfaceCS, the members are inserted next to the body's end point, and the whole
        ' document is reformatted with SmartFormat at the outermost call.
        Dim bAbort As Boolean = False
        Dim xmm As CCSMembersReflection
        Dim memX As MemberInfo
        Dim MembBodyX As MemberData

        Dim sMemberBody As String = ""
        Dim bEncloseAllInRegion As Boolean = False
        Dim sAllMembers As String = ""
        Dim me2 As MethodInfo

        Dim pis1() As PropertyInfo
        Dim mbs1() As MemberInfo
        Dim eis1() As EventInfo
        Dim epStart As EditPoint, nCntr1 As Integer

        Dim cms1 As CodeElements

        If Not tpX.IsInterface Then Exit Sub

        If Globals_Local.TypeHasInterface(clsX, tpX.Name, True, True) = False Then
            Globals_Local.AddInterfaceCS(clsX, tpX.Name, True, True)

            If bEncloseInRegion Then
                sAllMembers = sAllMembers & vbCr & vbLf & "#region " & Chr(34) & tpX.Name & " Interface Implementation" & Chr(34) & vbCr & vbLf
                bEncloseAllInRegion = True
            End If

            pis1 = Nothing
            pis1 = tpX.GetProperties()
            eis1 = Nothing
            eis1 = tpX.GetEvents()
            mbs1 = Nothing
            mbs1 = tpX.GetMembers()

            xmm = New CCSMembersReflection

            For nCntr1 = 0 To mbs1.Length - 1
                memX = mbs1(nCntr1)
                sMemberBody = ""
                m_dteMain.StatusBar.Text = S_ADDING_IMPLEMENTOR & memX.Name

                Select Case memX.MemberType

                    Case MemberTypes.Event
                        Dim eix As EventInfo = memX
                        MembBodyX = xmm.GetEventBody(eix)
                        sMemberBody = vbCr & vbLf & IIf(chkGenerateComments.Checked, GetXmlComment("Event inherited from the " & tpX.Name & " interface", "", False), "") & MembBodyX.FullBody

                    Case MemberTypes.Method
                        me2 = memX
                        ' The same accessor filtering as in the VB path. Only methods that are not
                        ' property or event accessors become standalone C# methods.
                        If Not (MethodIsProperty(me2, pis1) Or MethodIsEvent(me2, eis1)) Then
                            MembBodyX = xmm.GetMethodBody(me2, tpX.Name)
                            sMemberBody = vbCr & vbLf & IIf(chkGenerateComments.Checked, GetXmlComment("Method inherited from the " & tpX.Name & " interface", "", False), "") & MembBodyX.FullBody
                        End If

                    Case MemberTypes.Property
                        Dim mi As PropertyInfo = memX
                        MembBodyX = xmm.GetPropertyBody(mi, tpX.Name)
                        sMemberBody = vbCr & vbLf & IIf(chkGenerateComments.Checked, GetXmlComment("Property inherited from the " & tpX.Name & " interface", "", False), "") & MembBodyX.FullBody

                End Select

                If sMemberBody.Length > 0 Then sAllMembers = sAllMembers & sMemberBody
            Next nCntr1

            If bEncloseAllInRegion Then sAllMembers = sAllMembers & vbCr & vbLf & "#endregion" & vbCr & vbLf
            sAllMembers = sAllMembers & vbCr & vbLf

            epStart = clsX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            ' Steps back one character from the body's end point before inserting, whereas the VB
            ' path moves to the start of that line.
            epStart.CharLeft(1)
            epStart.Insert(sAllMembers)
            cms1 = clsX.Members
        Else
            If bFirstCall Then
                MsgBox("'" & tpX.Name & "' interface already implemented, cannot implement twice.", MsgBoxStyle.Exclamation, "CodeSMART")
                bAbort = True
            End If
        End If

        If Not bAbort Then
            Dim ty() As System.Type
            Dim nCntr As Integer

            ty = tpX.GetInterfaces()
            If Not ty Is Nothing Then
                If ty.Length > 0 Then
                    For nCntr = 0 To ty.Length - 1
                        Me.GenerateCode_ImplIntfCS(ty(nCntr), clsX, IIf(CType(m_oAppSettings_HKCU.GetSetting("CodeBuilders\ImplementInterface", "PrependInterfaceName", True), Boolean), ty(nCntr).Name & "_", ""), bEncloseInRegion)
                    Next nCntr
                End If
            End If
            If bFirstCall Then
                ' epStart is assigned only in the branch that inserted code. On the first call
                ' that branch is always taken unless the method aborted, so epStart is set
                ' whenever this line runs.
                epStart.StartOfDocument()
                epStart.SmartFormat(epStart.Parent.EndPoint)
            End If
        End If

        m_dteMain.StatusBar.Clear()
        xmm = Nothing
    End Sub

    ''' <summary>
    ''' Returns True when the method is the getter or setter of one of the given properties. It
    ''' compares with Is, meaning reference identity. When no list is passed, all properties of the
    ''' declaring type, public or not and static or not, are searched. A method with no declaring
    ''' type returns False.
    ''' </summary>
    Private Function MethodIsProperty(ByVal methodInfo As MethodInfo, ByVal properties As PropertyInfo()) As Boolean
        Dim xType As System.Type = Nothing
        Dim i As Integer, p As PropertyInfo, pis() As PropertyInfo = Nothing, miGet As MethodInfo, miSet As MethodInfo

        If properties Is Nothing Then
            If methodInfo.DeclaringType Is Nothing Then Return False
            xType = methodInfo.DeclaringType
            pis = xType.GetProperties(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static)
        Else
            pis = properties
        End If

        For i = 0 To pis.Length - 1
            p = pis(i)
            miGet = p.GetGetMethod(True)
            miSet = p.GetSetMethod(True)
            If miGet Is methodInfo Or miSet Is methodInfo Then Return True
        Next i
        Return False
    End Function

    ''' <summary>
    ''' Same test as MethodIsProperty, for an event's add and remove accessors. The declaring type's
    ''' events are searched when no list is supplied.
    ''' </summary>
    Private Function MethodIsEvent(ByVal methodInfo As MethodInfo, ByVal events As EventInfo()) As Boolean
        Dim eis() As EventInfo, ei As EventInfo, xType As System.Type

        If events Is Nothing Then
            If methodInfo.DeclaringType Is Nothing Then Return False
            xType = methodInfo.DeclaringType
            eis = Nothing
            eis = xType.GetEvents(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static)
        Else
            eis = events
        End If

        Dim i As Integer
        For i = 0 To eis.Length - 1
            ei = eis(i)
            If ei.GetAddMethod(True) Is methodInfo Or ei.GetRemoveMethod(True) Is methodInfo Or ei.GetRemoveMethod(True) Is methodInfo Then Return True
        Next i
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the list so that each item's display text follows the new checkbox state. It is
    ''' skipped while the flag marks a programmatic change.
    ''' </summary>
    Private Sub chkShowParentNamespace_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowParentNamespace.CheckedChanged

        Try
            If m_bCheckboxEventFlag_DontLoadInterfaces Then Exit Sub
            LoadInterfaces()
            If cmbInterfaces.Items.Count > 0 Then cmbInterfaces.SelectedIndex = 0
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by generic procedure handler while loading interfaces.", ex)
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.m_bOK = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selecting the whole text means that typing replaces the current choice instead of appending
    ''' to it.
    ''' </summary>
    Private Sub cmbInterfaces_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbInterfaces.Enter
        lblHint.Text = sHintcmbInterfaces
        With cmbInterfaces
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Shared Function MakeToDoComment(ByVal sMethodName As String, ByVal sInterfaceName As String) As String
        Return " TODO: Add " & sInterfaceName & "." & sMethodName & " implementation here"
    End Function

    ''' <summary>
    ''' Stops the hint timer, saves the window position, and saves the three checkbox states as 1 or
    ''' 0 under S_REG_KEY. Each step has its own Try so that one failure does not stop the form from
    ''' closing.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)

        If Not oTmrDelayedHint Is Nothing Then
            Try
                oTmrDelayedHint.Stop()
            Catch ex As Exception
            End Try
            oTmrDelayedHint = Nothing
        End If

        m_oSmartCombo = Nothing

        Try
            m_oFormRestore.SavePosition(Me)
        Catch ex As Exception
        End Try
        m_oFormRestore = Nothing

        If Not m_oAppSettings_HKCU Is Nothing Then
            Dim AppSettings As SolvaRen.CAppSettings = m_oAppSettings_HKCU
            Try
                AppSettings.SaveSetting(S_REG_KEY, "ShowParentNamespace", IIf(Me.chkShowParentNamespace.Checked, 1, 0))
                AppSettings.SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(Me.chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
                AppSettings.SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(Me.chkGenerateComments.Checked, 1, 0))
            Catch ex As Exception
            End Try
            AppSettings = Nothing
        End If

        Try
            MyBase.OnClosing(e)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub cmbInterfaces_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbInterfaces.TextChanged
        UpdateInsertButton()
    End Sub

    ''' <summary>
    ''' OK is enabled only when the trimmed text exactly matches an item's display text, ignoring
    ''' case. With namespaces shown, "IDisposable (System)" matches, but "IDisposable" alone does
    ''' not.
    ''' </summary>
    Private Sub UpdateInsertButton()
        On Error Resume Next
        Dim iIx As Integer = -1
        Dim sTxt As String = ""

        sTxt = cmbInterfaces.Text.Trim()
        If sTxt.Length > 0 Then iIx = cmbInterfaces.FindStringExact(sTxt)
        cmdOK.Enabled = (iIx > -1)
    End Sub

    Private Shared Function GetDefaultReturnSequence(ByVal tX As System.Type, ByVal sToDoComment As String, ByVal bVB As Boolean, Optional ByVal sReturnType As String = "") As String
        Dim retVal As String = ""
        Dim sTypeCast As String = ""
        Dim sDefaultValue As String = ""

        If Not tX.Name.Equals("Void") Then
            ' GetTypeCode groups types by their primitive kind. Types without a primitive code,
            ' such as classes and interfaces, fall under TypeCode.Object.
            Select Case System.Type.GetTypeCode(tX)
                Case TypeCode.Boolean
                    sTypeCast = IIf(bVB, "Boolean", "bool")
                    sDefaultValue = IIf(bVB, "False", "false")
                Case TypeCode.Byte
                    sTypeCast = IIf(bVB, "Byte", "byte")
                    sDefaultValue = "0"
                Case TypeCode.Decimal
                    sTypeCast = IIf(bVB, "Decimal", "decimal")
                    sDefaultValue = "0"
                Case TypeCode.Double
                    sTypeCast = IIf(bVB, "Double", "double")
                    sDefaultValue = "0"
                Case TypeCode.Int16
                    sTypeCast = IIf(bVB, "Short", "short")
                    sDefaultValue = "0"
                Case TypeCode.Int32
                    sTypeCast = IIf(bVB, "Integer", "int")
                    sDefaultValue = "0"
                Case TypeCode.Int64
                    sTypeCast = IIf(bVB, "Long", "long")
                    sDefaultValue = "0"
                Case TypeCode.SByte
                    sTypeCast = IIf(bVB, "", "sbyte")
                    sDefaultValue = "0"
                Case TypeCode.Single
                    sTypeCast = IIf(bVB, "Single", "float")
                    sDefaultValue = "0"
                Case TypeCode.UInt16
                    sTypeCast = IIf(bVB, "", "ushort")
                    sDefaultValue = "0"
                Case TypeCode.UInt32
                    sTypeCast = IIf(bVB, "", "uint")
                    sDefaultValue = "0"
                Case TypeCode.UInt64
                    sTypeCast = IIf(bVB, "", "ulong")
                    sDefaultValue = "0"
                Case TypeCode.Char
                    sTypeCast = IIf(bVB, "Char", "char")
                    sDefaultValue = IIf(bVB, "ChrW(0)", "'\x0000'")
                Case TypeCode.String
                    sTypeCast = IIf(bVB, "String", "string")
                    sDefaultValue = Chr(34) & Chr(34)
                Case TypeCode.DateTime
                    sTypeCast = IIf(bVB, "Date", "DateTime")
                    sDefaultValue = "System.DateTime.Now"
                Case TypeCode.DBNull
                Case TypeCode.Empty
                Case TypeCode.Object
                    sTypeCast = tX.FullName
                    ' Other objects are declared by full name. System.Object is the exception and
                    ' uses the language keyword. The default value is Nothing in VB and null in
                    ' C#.
                    If sTypeCast.Equals("System.Object") Then
                        sTypeCast = IIf(bVB, "Object", "object")
                    End If
                    sDefaultValue = IIf(bVB, "Nothing", "null")
            End Select
        End If

        If sTypeCast.Length > 0 Then
            If bVB Then
                ' In VB, a caller-supplied " As T" wins over the keyword found here. Otherwise the
                ' keyword gets its own " As " prefix.
                If sReturnType.Length > 0 Then sTypeCast = sReturnType Else sTypeCast = " As " & sTypeCast
                retVal = "Dim retValue" & sTypeCast & vbCr & vbLf & vbCr & vbLf & sToDoComment & vbCr & vbLf & _
                  "' " & S_PLEASE_REPLACE_THIS_CODE & vbCr & vbLf & "retValue = " & sDefaultValue & vbCr & vbLf & vbCr & vbLf & _
                  "Return retValue" & vbCr & vbLf
            Else
                ' In C#, a caller-supplied type text replaces the keyword. Property getters pass
                ' "", so they keep the keyword or the full name.
                If sReturnType.Length > 0 Then sTypeCast = sReturnType
                retVal = sTypeCast & " retValue;" & vbCr & vbLf & vbCr & vbLf & sToDoComment & vbCr & vbLf & _
                  "// " & S_PLEASE_REPLACE_THIS_CODE & vbCr & vbLf & "retValue = " & sDefaultValue & ";" & vbCr & vbLf & vbCr & vbLf & _
                  "return retValue;" & vbCr & vbLf
            End If
        Else
            retVal = sToDoComment
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Copies each parameter's name and the full name of its type into a ParamData entry.
    ''' </summary>
    Private Shared Function GetParamData(ByVal ParamInfo() As ParameterInfo) As ParamData()
        Dim pd() As ParamData
        Dim I As Integer
        Dim sTemp As String = ""

        ReDim pd(ParamInfo.Length)

        For I = 0 To ParamInfo.Length - 1
            pd(I).ParamName = ParamInfo(I).Name
            pd(I).ParamType = ParamInfo(I).ParameterType.FullName
        Next

        Return pd
    End Function

#Region " Status Bar 'Hint' Support "

    Private Sub chkShowParentNamespace_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowParentNamespace.Enter
        lblHint.Text = sHintchkShowParentNamespace
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdCancel_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private Sub cmdHelp_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdOK_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Enter
        lblHint.Text = sHintcmdOK
    End Sub

    ''' <summary>
    ''' Sets the combo font and loads the hint texts. Errors are ignored. ClearDescription with
    ''' -1,-1 passes ShowDescription without recording a mouse position.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next

        MyBase.OnLoad(e)

        Globals_Local.SetControlFont(cmbInterfaces, m_dteMain)

        'Load the variables that will be displayed while the user navigates with the mouse over the form controls
        SetHintVariables()

        ClearDescription(-1, -1)

    End Sub

#End Region

    ''' <summary>
    ''' Opens the standards manager with the stored host objects and the shared database handles.
    ''' Any exception is reported instead of being passed on.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStandards.Click
        Try
            Dim Manager As New Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_DBPers, m_DBTeam, m_Workspace)
            Manager.ShowManager()
            Manager = Nothing
        Catch ex As Exception
            ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

#Region " New Status Bar 'Hint' Support "

    'New code for displaying more info in the status bar - delayed support

    'Variables with the text to be displayed in the status bar 
    Dim sDelayedHint As String
    ''' <summary>
    ''' Hint texts for each control, filled by SetHintVariables during OnLoad. The Enter and
    ''' MouseMove handlers read them.
    ''' </summary>
    Dim sHintcmbInterfaces As String
    Dim sHintchkShowParentNamespace As String
    Dim sHintchkGenerateComments As String
    Dim sHintchkEncloseTheInsertedTextInARegion As String
    Dim sHintcmdCancel As String
    Dim sHintcmdHelp As String
    Dim sHintcmdOK As String
    Dim sHintbtnStandards As String

    ''' <summary>
    ''' Because SynchronizingObject is set to the form, Elapsed is raised on the UI thread, which
    ''' allows it to update lblHint directly.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer

    ''' <summary>
    ''' Must run before any hint is shown. Until it runs, these strings are Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        'Load the variables that will be displayed while the user navigates with the mouse over the form controls

        sHintcmbInterfaces = "Select the interface to implement."
        sHintchkShowParentNamespace = "Check to make sure that all available interfaces are displayed in the corresponding combo box with fully qualified names."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdOK = "Click to close this dialog and insert the generated code into the active document window."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."
    End Sub


    Private Sub cmbInterfaces_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmbInterfaces.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintcmbInterfaces)
    End Sub

    Private Sub chkShowParentNamespace_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkShowParentNamespace.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintchkShowParentNamespace)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintcmdCancel)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintcmdHelp)
    End Sub

    Private Sub cmdOK_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdOK.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintcmdOK)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintbtnStandards)
    End Sub


    ''' <summary>
    ''' Passing an empty hint queues the default prompt text.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        'When no value for sHint is provided, description will be cleared
        SetDelayedHint(X, Y, "")
    End Sub

    '.Setting a hint for the status bar, also delays it for 500 miliseconds
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        'If sHint is empty, then remove the hint

        If Not ShowDescription(X, Y) Then
            Exit Sub
        End If

        'The interval will only be restarted if the new value is different from the current one
        If sHint = sDelayedHint Then Exit Sub

        sDelayedHint = sHint

        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New Timers.Timer
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()

    End Sub

    'When the interval lapses, either show or hide
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Stopping inside the handler makes the timer fire only once per request.
        oTmrDelayedHint.Stop()

        ' An empty hint brings back the generic prompt instead of leaving the label blank.
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub


    'Returns true if the QuickHint is to be displayed, false when it is not supposed to be displayed on the corresponding event
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static m_nMouseX As Integer
        Static m_nMouseY As Integer

        If X = -1 And Y = -1 Then
            Return True

            'This section is used to avoid a bug where the description stays blank forever when using the mouse move event method:
            'When a new label is the control passing the mouse cursor by (even if just passing by), the main form
            '  label tries to be cleared, which in most cases happens to be just after and right before the user moves mouse over
            '  some set of labels that show a description for the currently selected control. By avoiding clearing
            '  the description right after showing it for the same control, then the behavior is maintained and switching
            '  from one option to the other allows immediately seeing the hint for each, without needing to wait for the status
            '  bar to be cleared.
        ElseIf X = m_nMouseX And Y = m_nMouseY Then
            Return False

        Else
            m_nMouseX = X
            m_nMouseY = Y
            Return True
        End If

    End Function

    ''' <summary>
    ''' Moving over an empty area of the form queues the default prompt text.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(eventArgs.X, eventArgs.Y)
    End Sub

#End Region

End Class
