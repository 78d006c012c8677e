Option Strict Off
Option Explicit On
Imports System.Collections
Imports DAO
Imports EnvDTE
Imports EnvDTE80
Imports DraraRen
Imports AxCsFormatterNet10

Imports SyvoRix.CodeSMART10.Globals

''' <summary>
''' GetOptions is the only public entry point; the other members are helpers and nested types for
''' one sort run, and GetOptions' Finally block clears the per-run fields m_OpenDocs, m_SortSettings
''' and m_oPI.
''' </summary>
Public Class CSortProcedures

#Region " Declarations "

''' <summary>
''' Used as the NewOrderList comparer when SignatureIsCaseSensitive is set, so keys such as
''' "_00_08_Load_" and "_00_08_load_" are distinct entries; otherwise CaseInsensitiveComparer treats
''' them as equal and Step1 appends a counter to the second one.
''' </summary>
Private Class CaseSensitiveComparer
    Implements System.Collections.IComparer
    Public Overridable Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Comparer.Default compares strings with the current culture and takes case into account,
        ' which is what separates this class from CaseInsensitiveComparer.
        Compare = System.Collections.Comparer.Default.Compare(x, y)
    End Function
End Class

''' <summary>
''' One movable unit of the final text: a member's line range, its full text in Body, the sort Key
''' and a SecondKey holding its original start line. Step1 builds and fills it, Step3 rewrites Key
''' with a region prefix, Step4 splices region marker lines into Body, and Step6 concatenates the
''' Bodies in NewOrderList order. The parameterless constructor serves empty regions, whose Body and
''' Key are set directly.
''' </summary>
Private Class CItem

#Region "Declarations"

    Private m_Body As String = ""
    Private m_CE As EnvDTE.CodeElement
    Private m_Key As String = ""
    ''' <summary>
    ''' Decides which spelling table (Visual Basic or C#) every label lookup in this class uses.
    ''' </summary>
    Private m_LanguageType As Globals.ELanguageType
    Private m_LineEnd As Integer
    Private m_LineStart As Integer
    Private m_Name As String = ""
    ''' <summary>
    ''' Holds a two-digit order key from the scopes table (or "z"), not the access keyword itself,
    ''' once GetSortFields has run.
    ''' </summary>
    Private m_Scope As String = ""
    ''' <summary>
    ''' Zero-padded original start line set by Step1; Step3 substitutes it for Key when members
    ''' inside regions must keep their original order.
    ''' </summary>
    Private m_SecondKey As String = ""
    Private m_Signature As String = ""
    ''' <summary>
    ''' A copy of the caller's structure; the SortedList tables inside it are the same objects the
    ''' caller holds.
    ''' </summary>
    Private m_SortSettings As stSortSettings
    ''' <summary>
    ''' Holds a two-digit order key from the types table, or an empty string when the label is not
    ''' found for Visual Basic.
    ''' </summary>
    Private m_Type As String = ""

#End Region

#Region "Constructors"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only records positions and settings; Key and Body stay empty until GetSortFields runs, so
    ''' callers must call it before reading them.
    ''' </summary>
    Public Sub New(ByVal ceX As CodeElement, _
                    ByVal iStart As Integer, _
                    ByVal iEnd As Integer, _
                    ByVal SortSettings As stSortSettings, _
                    ByVal LanguageType As Globals.ELanguageType)
        m_CE = ceX

        m_LineStart = iStart
        m_LineEnd = iEnd
        m_SortSettings = SortSettings
        m_LanguageType = LanguageType

        m_Name = ""
        m_Signature = ""
        m_Type = ""
        ' A literal placeholder; every element kind handled in GetSortFields replaces it with an
        ' order key (or an empty string for the "other" kind).
        m_Scope = "public"
        m_Key = ""
        m_SecondKey = ""
        m_Body = ""
    End Sub

#End Region

#Region "Methods (Public)"

    ''' <summary>
    ''' Fills name, signature, type key and scope key according to the element kind, then derives
    ''' Key from them and Body from the line range. The type label passed to GetTypeKey is spelled
    ''' to match the language's row in the ordering table, e.g. "API Declaration" for Visual Basic
    ''' and "API declaration" for C#.
    ''' </summary>
    Public Sub GetSortFields()
        ' Picks between the capitalised Visual Basic labels and the lower-case C# labels used by
        ' the IIf calls below.
        Dim VBus As Boolean = m_LanguageType = ELanguageType.eltVBasic

        ' The element name is the default; operators replace it with their unique signature
        ' prototype below.
        m_Name = m_CE.Name

        Try
            Select Case m_CE.Kind
                Case vsCMElement.vsCMElementFunction
                    With CType(m_CE, CodeFunction)
                        If m_LanguageType = ELanguageType.eltVBasic Then
                            If .FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                                ' Operators share a name pattern, so the unique signature
                                ' prototype becomes the name and the signature part is a single
                                ' space, keeping each operator's key distinct.
                                m_Name = .Prototype(vsCMPrototype.vsCMPrototypeUniqueSignature).ToString
                                m_Signature = " "
                            Else
                                ' Regular functions get a signature key built from the
                                ' parameter-type prototype and the return-type prototype, so
                                ' overloads with the same name still get separate keys.
                                m_Signature = GetSignatureKey(.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).ToString, _
                                                              .Prototype(vsCMPrototype.vsCMPrototypeType).ToString)
                            End If

                            ' The kind test is ordered operator, constructor, declared API, plain
                            ' method; the first matching kind decides the type label.
                            If .FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                                m_Type = GetTypeKey("Operator")
                                m_Signature = " "
                            ElseIf .FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                                m_Type = GetTypeKey("Constructor")
                            ElseIf Utils.IsVBAPIDeclaration(CType(m_CE, CodeFunction)) Then
                                m_Type = GetTypeKey("API Declaration")
                            Else
                                m_Type = GetTypeKey("Method")
                            End If
                        ElseIf m_LanguageType = ELanguageType.eltCSharp Then
                            ' Same logic as the Visual Basic branch, with C# spellings so the
                            ' label matches the C# ordering table.
                            If .FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                                m_Name = .Prototype(vsCMPrototype.vsCMPrototypeUniqueSignature).ToString
                                m_Signature = " "
                            Else
                                m_Signature = GetSignatureKey(.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).ToString, _
                                                              .Prototype(vsCMPrototype.vsCMPrototypeType).ToString)
                            End If

                            If .FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                                m_Type = GetTypeKey("constructor")
                            ElseIf .FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                                m_Type = GetTypeKey("operator")
                            ElseIf Utils.IsCSAPIDeclaration(CType(m_CE, CodeFunction)) Then
                                m_Type = GetTypeKey("API declaration")
                            Else
                                m_Type = GetTypeKey("method")
                            End If
                        End If
                        ' Scope is set for functions in every language, even when neither language
                        ' branch above ran and signature and type stay empty.
                        m_Scope = GetScopeKey(.Access)
                    End With
                Case vsCMElement.vsCMElementProperty
                    With CType(m_CE, CodeProperty)
                        ' Properties are keyed like functions, so indexed properties with
                        ' different parameter types get different signatures.
                        m_Signature = GetSignatureKey(.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).ToString, .Prototype(vsCMPrototype.vsCMPrototypeType).ToString)
                        m_Type = GetTypeKey(IIf(VBus, "Property", "property"))
                        m_Scope = GetScopeKey(.Access)
                    End With
                Case vsCMElement.vsCMElementClass
                    With CType(m_CE, CodeClass)
                        m_Signature = ""
                        m_Type = GetTypeKey(IIf(VBus, "Class", "class"))
                        m_Scope = GetScopeKey(.Access)
                    End With
                Case vsCMElement.vsCMElementDelegate
                    With CType(m_CE, CodeDelegate)
                        m_Signature = ""
                        m_Type = GetTypeKey(IIf(VBus, "Delegate", "delegate"))
                        m_Scope = GetScopeKey(.Access)
                    End With
                Case vsCMElement.vsCMElementInterface
                    With CType(m_CE, CodeInterface)
                        m_Signature = ""
                        m_Type = GetTypeKey(IIf(VBus, "Interface", "interface"))
                        m_Scope = GetScopeKey(.Access)
                    End With
                Case vsCMElement.vsCMElementEnum
                    With CType(m_CE, CodeEnum)
                        m_Signature = ""
                        m_Type = GetTypeKey(IIf(VBus, "Enum", "enum"))
                        m_Scope = GetScopeKey(.Access)
                    End With
                Case vsCMElement.vsCMElementStruct
                    With CType(m_CE, CodeStruct)
                        m_Signature = ""
                        m_Type = GetTypeKey(IIf(VBus, "Structure", "struct"))
                        m_Scope = GetScopeKey(.Access)
                    End With
                ' Both event kinds are given the public scope key regardless of their declared
                ' access.
                Case vsCMElement.vsCMElementEventsDeclaration, vsCMElement.vsCMElementEvent
                    m_Signature = ""
                    m_Type = GetTypeKey(IIf(VBus, "Event", "event"))
                    m_Scope = GetScopeKey(vsCMAccess.vsCMAccessPublic)
                Case vsCMElement.vsCMElementVariable
                    With CType(m_CE, CodeVariable)
                        m_Signature = ""
                        m_Scope = GetScopeKey(.Access)
                        ' Constants and variables are separate entries in the ordering table, so
                        ' they can be placed apart.
                        If .IsConstant Then
                            m_Type = GetTypeKey(IIf(VBus, "Constant", "constant"))
                        Else
                            m_Type = GetTypeKey(IIf(VBus, "Variable", "variable"))
                        End If
                    End With
                ' Declare statements are always labelled "API Declaration", the Visual Basic
                ' spelling, because this element kind is matched here without a language check.
                Case vsCMElement.vsCMElementDeclareDecl
                    With CType(m_CE, CodeFunction)
                        m_Signature = GetSignatureKey(.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).ToString, .Prototype(vsCMPrototype.vsCMPrototypeType).ToString)
                        m_Type = GetTypeKey("API Declaration")
                        m_Scope = GetScopeKey(.Access)
                    End With
                ' Unknown kinds contribute empty scope, type and signature parts, leaving only the
                ' name to distinguish the key.
                Case vsCMElement.vsCMElementOther
                    m_Signature = ""
                    m_Type = ""
                    m_Scope = ""
            End Select
        Catch
        End Try

        ' Runs even after a failure swallowed above, so Key and Body are still built from whatever
        ' fields had been set by then.
        m_Key = GetKey()
        m_Body = GetBody()
    End Sub

#End Region

#Region "Methods (Private)"

    Private Function GetBody() As String
        Dim upd As String = ""
        Dim epX As EditPoint = m_CE.StartPoint.CreateEditPoint
        epX.MoveToLineAndOffset(m_LineStart, 1)
        epX.StartOfLine()
        upd = epX.GetLines(m_LineStart, m_LineEnd + 1)
        Return upd
    End Function

    ''' <summary>
    ''' Walks the SortOrder letters and appends the matching part each time, each prefixed with "_".
    ''' With SortOrder "STN", scope key "04", type key "08", name "Load" and signature "integer_",
    ''' the key is "_04_08_Load_integer_". Letters other than S, T and N are ignored.
    ''' </summary>
    Private Function GetKey() As String
        Dim sOrder As String
        Dim iItem As Integer
        Dim bNotYetStated As Boolean = True

        GetKey = ""

        ' With no letters at all the key is just name and signature, e.g. "Load_integer_", without
        ' the leading underscore the other path produces.
        If m_SortSettings.SortOrder.Length = 0 Then
            ' We force this fixed pattern
            GetKey = m_Name & "_" & m_Signature
        Else
            ' Letters are read one at a time, so the string's order is the priority order of the
            ' key parts.
            For iItem = 0 To m_SortSettings.SortOrder.Length - 1
                sOrder = m_SortSettings.SortOrder.Substring(iItem, 1)
                Select Case sOrder
                    Case S_SIGNATURE 'SIGNATURE
                        GetKey = GetKey & "_" & m_Name & "_" & m_Signature
                        bNotYetStated = False
                    Case S_SCOPE ' SCOPE
                        GetKey = GetKey & "_" & m_Scope
                    Case S_TYPE ' TYPE
                        GetKey = GetKey & "_" & m_Type
                End Select
            Next

            ' Name and signature are always part of the key; if the order string lacked "N", e.g.
            ' "TS", the result is "_08_04" followed by "_Load_integer_".
            If bNotYetStated Then
                ' We force this fixed ending
                GetKey = GetKey & "_" & m_Name & "_" & m_Signature
            End If
        End If
    End Function

    ''' <summary>
    ''' Turns an access level into a language-spelled label, then asks the scopes table which order
    ''' key holds that label; for the default table "Private" maps to "04".
    ''' </summary>
    Private Function GetScopeKey(ByVal vsScope As vsCMAccess) As String
        Dim n As String = ""
        Dim sK As String = ""
        Dim VBus As Boolean = m_LanguageType = ELanguageType.eltVBasic

        GetScopeKey = ""

        Try
            Select Case vsScope
                Case vsCMAccess.vsCMAccessPublic
                    sK = IIf(VBus, "Public", "public")
                Case vsCMAccess.vsCMAccessProtected
                    sK = IIf(VBus, "Protected", "protected")
                Case vsCMAccess.vsCMAccessProject
                    sK = IIf(VBus, "Friend", "internal")
                Case vsCMAccess.vsCMAccessProjectOrProtected
                    sK = IIf(VBus, "Protected Friend", "protected internal")
                Case vsCMAccess.vsCMAccessPrivate
                    sK = IIf(VBus, "Private", "private")
                Case Else
                    ' Unknown access levels use "z", which the scopes table stores under key "z",
                    ' so such members sort after every numbered scope.
                    sK = "z"
            End Select

            If m_LanguageType = ELanguageType.eltVBasic Then
                ' IndexOfValue finds the label's position and GetKey returns the two-digit order
                ' key stored there; a label not in the table gives index -1, GetKey throws, and
                ' the Catch turns that into "z".
                n = CStr(m_SortSettings.VBSettings.ScopesSList.GetKey(m_SortSettings.VBSettings.ScopesSList.IndexOfValue(sK)))
            ElseIf m_LanguageType = ELanguageType.eltCSharp Then
                n = CStr(m_SortSettings.CSSettings.ScopesSList.GetKey(m_SortSettings.CSSettings.ScopesSList.IndexOfValue(sK)))
            End If

            ' When the language is neither Visual Basic nor C#, n is still empty here and the
            ' method returns an empty string.
            n = n.Trim
        Catch ex As Exception
            n = "z"
        End Try

        GetScopeKey = n
    End Function

    ''' <summary>
    ''' Builds "paramtypes_returntype". For a parameter prototype "Load(Integer, String)" the last
    ''' character is dropped, the text after "(" is kept and ", " becomes "_", giving
    ''' "Integer_String". A prototype without "(" fails the split index and yields an empty first
    ''' part.
    ''' </summary>
    Private Function GetSignatureKey(ByVal SignaturePrototype As String, _
                                         ByVal ReturnTypePrototype As String) As String
        Dim sPart1 As String = ""
        Dim sPart2 As String = ""

        GetSignatureKey = ""

        Try
            sPart1 = SignaturePrototype.Trim
            sPart1 = Left(sPart1, sPart1.Length - 1)

            ' An empty parameter list, as in "Run()", leaves an empty first part, so the key
            ' becomes "_" plus the return type part.
            sPart1 = sPart1.Split("("c)(1)
            sPart1 = Replace(sPart1, ", ", "_")
            sPart1 = sPart1.Trim
        Catch ex As Exception
            sPart1 = ""
        End Try

        Try
            sPart2 = ReturnTypePrototype.Trim
            ' The return type is taken as the third space-separated word of the type prototype; a
            ' prototype with fewer than three words throws and the part becomes empty.
            sPart2 = sPart2.Split(" "c)(2)
            sPart2 = sPart2.Trim
        Catch ex As Exception
            sPart2 = ""
        End Try

        GetSignatureKey = sPart1 & "_" & sPart2

        ' Lower-casing makes "Integer" and "integer" produce the same key when case is not
        ' significant.
        If m_SortSettings.SignatureIsCaseSensitive = False Then
            GetSignatureKey = GetSignatureKey.ToLower
        End If

        m_SortSettings.SignatureIsAscending = True
    End Function

    ''' <summary>
    ''' Looks a type label up in the language's types table and returns its two-digit order key,
    ''' e.g. "Method" is stored under "08" in the default table.
    ''' </summary>
    Private Function GetTypeKey(ByVal sType As String) As String
        Dim i As Integer

        If m_LanguageType = ELanguageType.eltVBasic Then
            i = m_SortSettings.VBSettings.TypesSList.IndexOfValue(sType)
            ' For Visual Basic a label missing from the table falls through to the empty result at
            ' the end.
            If i >= 0 Then
                ' If the type name exists in the list, proceed. Else return as empty
                GetTypeKey = CStr(m_SortSettings.VBSettings.TypesSList.GetKey(i))
                Exit Function
            End If
        ElseIf m_LanguageType = ELanguageType.eltCSharp Then
            ' The C# lookup has no index check, so it depends on the label being present in the C#
            ' table.
            GetTypeKey = CStr(m_SortSettings.CSSettings.TypesSList.GetKey(m_SortSettings.CSSettings.TypesSList.IndexOfValue(sType)))
            Exit Function
        End If

        GetTypeKey = ""
    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' Step4 rewrites this to wrap region marker lines around the member text.
    ''' </summary>
    Public Property Body() As String
        Get
            Body = m_Body
        End Get
        Set(ByVal Value As String)
            m_Body = Value
        End Set
    End Property

    ''' <summary>
    ''' Step3 rewrites this with a region prefix and Step1 may append a counter when the key already
    ''' exists.
    ''' </summary>
    Public Property Key() As String
        Get
            Key = m_Key
        End Get
        Set(ByVal Value As String)
            m_Key = Value
        End Set
    End Property

    Public ReadOnly Property LineEnd() As Integer
        Get
            LineEnd = m_LineEnd
        End Get
    End Property

    Public ReadOnly Property LineStart() As Integer
        Get
            LineStart = m_LineStart
        End Get
    End Property

    Public Property SecondKey() As String
        Get
            SecondKey = m_SecondKey
        End Get
        Set(ByVal Value As String)
            m_SecondKey = Value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Builds hierarchical region keys out of fixed-width segments, "000" by default, one segment per
''' nesting level. Step2 uses it to number regions in order of appearance, e.g. "001", "002", and
''' nested "001001"; Step3 uses EmptyKey and MaxKey to pad keys to a common length.
''' </summary>
Private Class CRegionKeys

    Private m_Key As String = ""
    Private m_KeyLength As Integer
    ''' <summary>
    ''' Decides whether members outside any region sort before the regions (true) or after them
    ''' (false), through MaxKey.
    ''' </summary>
    Private m_RegionsAtEnd As Boolean
    Private m_SubKey As String = ""
    Private m_SubKeyLength As Integer

#Region "Constructors"

    Public Sub New(ByVal RegionsAtEnd As Boolean)
        m_RegionsAtEnd = RegionsAtEnd
        ' The key starts as one zero segment, so the first Inc produces "001".
        m_SubKey = "000"
        m_Key = m_SubKey
        SetLengths()
    End Sub

    Public Sub New(ByVal RegionsAtEnd As Boolean, ByVal sSubKey As String)
        m_RegionsAtEnd = RegionsAtEnd
        m_SubKey = sSubKey
        m_Key = m_SubKey
        SetLengths()
    End Sub

#End Region

#Region "Methods (Public)"

    ''' <summary>
    ''' Descends one level by appending a zero segment: "001" becomes "001000".
    ''' </summary>
    Public Sub Add()
        m_Key &= m_SubKey
        SetLengths()
    End Sub

    ''' <summary>
    ''' Climbs one level by dropping the last segment: "001001" becomes "001".
    ''' </summary>
    Public Sub Delete()
        m_Key = Left(m_Key, m_KeyLength - m_SubKeyLength)
        SetLengths()
    End Sub

    ''' <summary>
    ''' Returns n zero segments, e.g. "000000" for two levels; n below 1 still yields one segment.
    ''' </summary>
    Public Function EmptyKey(Optional ByVal n As Integer = 1) As String
        Dim i As Integer
        Dim sKey As String = ""

        If n < 1 Then
            EmptyKey = m_SubKey
        Else
            For i = 1 To n
                sKey &= m_SubKey
            Next
            EmptyKey = sKey
        End If
    End Function

    ''' <summary>
    ''' Increments the last segment numerically and zero-pads it back to the segment width: "001002"
    ''' becomes "001003", and "000" becomes "001".
    ''' </summary>
    Public Sub Inc()
        Dim sI As String = ""

        sI = Right(m_Key, m_SubKeyLength)
        Me.Delete()
        Dim i As Integer = CInt(Val(sI))
        i = i + 1
        ' Padding with m_SubKey and cutting to the segment width keeps every segment the same
        ' length, so string order matches numeric order.
        sI = Right(m_SubKey & i.ToString, m_SubKeyLength)
        Me.Add(sI)
    End Sub

    ''' <summary>
    ''' Produces the prefix for members outside regions. With RegionsAtEnd it is all zeros, e.g.
    ''' "000", which sorts before region keys like "001"; otherwise it is all nines, e.g. "999",
    ''' which sorts after them.
    ''' </summary>
    Public Function MaxKey(Optional ByVal n As Integer = 1) As String
        Dim i As Integer
        Dim sKey As String = ""
        Dim sNines As String = ""

        If m_RegionsAtEnd Then
            If n < 1 Then
                MaxKey = m_SubKey
                Exit Function
            Else
                For i = 1 To n
                    sKey &= m_SubKey
                Next
            End If
        Else
            For i = 1 To m_SubKeyLength
                sNines &= "9"
            Next

            If n < 1 Then
                MaxKey = sNines
                Exit Function
            Else
                For i = 1 To n
                    sKey &= sNines
                Next
            End If
        End If

        MaxKey = sKey
    End Function

#End Region

#Region "Methods (Private)"

    ''' <summary>
    ''' Appends a whole segment string; Inc uses it to put back the incremented segment after Delete
    ''' removed the old one.
    ''' </summary>
    Private Sub Add(ByVal s As String)
        m_Key &= s
        SetLengths()
    End Sub

    ''' <summary>
    ''' Must run after every change to m_Key or m_SubKey, because Delete, Inc and Step2's level
    ''' count read the cached lengths.
    ''' </summary>
    Private Sub SetLengths()
        m_SubKeyLength = m_SubKey.Length
        m_KeyLength = m_Key.Length
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Setting Key does not refresh KeyLength; only the methods above call SetLengths.
    ''' </summary>
    Public Property Key() As String
        Get
            Key = m_Key
        End Get
        Set(ByVal Value As String)
            m_Key = Value
        End Set
    End Property

    Public ReadOnly Property KeyLength() As Integer
        Get
            KeyLength = m_KeyLength
        End Get
    End Property

    Public ReadOnly Property SubKeyLength() As Integer
        Get
            SubKeyLength = m_SubKeyLength
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Reads the sort options stored under the "SortProcedures" settings key through CAppSettings and
''' turns them into an stSortSettings value. The type and scope ordering tables map a two-digit
''' order key to a language-spelled label, and the label spellings here must match the ones CItem
''' passes to its lookups.
''' </summary>
Private Class CSortSettings

#Region "Declarations"

    Private Const __CS As Integer = 1
    Private Const __VB As Integer = 0
    Private Const CS_NoOfTYPES As Integer = 13
    ''' <summary>
    ''' Both languages use 13 type labels; index 12 is filled through VB_NoOfTYPES in the
    ''' constructor.
    ''' </summary>
    Private Const MAX_NofTYPES As Integer = 13
    ''' <summary>
    ''' Number of access levels stored per language in the scopes table.
    ''' </summary>
    Private Const NofSCOPES As Integer = 5
    ''' <summary>
    ''' References S_SORTPROC_REGKEY, giving the C# options their own subkey beneath the shared one.
    ''' </summary>
    Private Const S_CS_SORTER_REGKEY As String = S_SORTPROC_REGKEY & "\CSharpSortOptions"
    Private Const S_SORTPROC_REGKEY As String = "SortProcedures"
    Private Const S_VB_SORTER_REGKEY As String = S_SORTPROC_REGKEY & "\VBasicSortOptions"
    Private Const VB_NoOfTYPES As Integer = 12

    ''' <summary>
    ''' First index is the language (0 Visual Basic, 1 C#), second is the default position of each
    ''' access label.
    ''' </summary>
    Private ImplicitScopesList(1, NofSCOPES - 1) As String
    ''' <summary>
    ''' First index is the language, second is the default position of each member-kind label; that
    ''' position plus one is the default stored order.
    ''' </summary>
    Private ImplicitTypesList(1, MAX_NofTYPES - 1) As String

    ''' <summary>
    ''' Row of the implicit tables for the current language; GetTypesOrder and GetScopesOrder index
    ''' the tables with it.
    ''' </summary>
    Private LNG As Integer
    Private mm_LanguageType As Globals.ELanguageType
    Private mm_oAppSettings_HKCU As CAppSettings

#End Region

#Region "Constructors"

    Public Sub New(ByVal AppSettings_HKCU As CAppSettings, _
                   ByVal LanguageType As Globals.ELanguageType)
        mm_oAppSettings_HKCU = AppSettings_HKCU
        mm_LanguageType = LanguageType

        If mm_LanguageType = ELanguageType.eltVBasic Then
            LNG = __VB
        ElseIf mm_LanguageType = ELanguageType.eltCSharp Then
            LNG = __CS
        Else
            ' -1 is not a valid row of either table, so building the ordering tables for any other
            ' language fails instead of producing a list.
            LNG = -1 'TO FORCE NOT A PROPER ERROR
        End If

        ImplicitTypesList(__VB, 0) = "Constant"
        ImplicitTypesList(__VB, 1) = "Variable"
        ImplicitTypesList(__VB, 2) = "API Declaration"
        ImplicitTypesList(__VB, 3) = "Event"
        ImplicitTypesList(__VB, 4) = "Delegate"
        ImplicitTypesList(__VB, 5) = "Enum"
        ImplicitTypesList(__VB, 6) = "Structure"
        ImplicitTypesList(__VB, 7) = "Constructor"
        ImplicitTypesList(__VB, 8) = "Method"
        ImplicitTypesList(__VB, 9) = "Operator"
        ImplicitTypesList(__VB, 10) = "Property"
        ImplicitTypesList(__VB, 11) = "Class"
        ' VB_NoOfTYPES is 12, so this fills the thirteenth and last slot of the row.
        ImplicitTypesList(__VB, VB_NoOfTYPES) = "Interface"

        ImplicitTypesList(__CS, 0) = "constant"
        ImplicitTypesList(__CS, 1) = "variable"
        ImplicitTypesList(__CS, 2) = "API declaration"
        ImplicitTypesList(__CS, 3) = "event"
        ImplicitTypesList(__CS, 4) = "delegate"
        ImplicitTypesList(__CS, 5) = "enum"
        ImplicitTypesList(__CS, 6) = "struct"
        ImplicitTypesList(__CS, 7) = "constructor"
        ImplicitTypesList(__CS, 8) = "method"
        ImplicitTypesList(__CS, 9) = "operator"
        ImplicitTypesList(__CS, 10) = "property"
        ImplicitTypesList(__CS, 11) = "class"
        ImplicitTypesList(__CS, VB_NoOfTYPES) = "interface"

        ImplicitScopesList(__VB, 0) = "Public"
        ImplicitScopesList(__VB, 1) = "Protected"
        ImplicitScopesList(__VB, 2) = "Friend"
        ImplicitScopesList(__VB, 3) = "Protected Friend"
        ImplicitScopesList(__VB, 4) = "Private"

        ImplicitScopesList(__CS, 0) = "public"
        ImplicitScopesList(__CS, 1) = "protected"
        ImplicitScopesList(__CS, 2) = "internal"
        ImplicitScopesList(__CS, 3) = "protected internal"
        ImplicitScopesList(__CS, 4) = "private"
    End Sub

#End Region

#Region "Methods (Private)"

    ''' <summary>
    ''' Both values default to 1, so regions go after the other members and are sorted inside unless
    ''' the user changed the settings.
    ''' </summary>
    Private Sub GetRegionInfos(ByRef AreRegionsAtEnd As Boolean, _
                               ByRef ToSortInsideRegions As Boolean)
        AreRegionsAtEnd = mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "RegionsAtEnd", 1)
        ToSortInsideRegions = mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "SortInsideRegions", 1)
    End Sub

    ''' <summary>
    ''' Builds the scopes table: for each access label the stored order (default its own position)
    ''' becomes a two-digit key via MakeKey, e.g. stored order 5 for "Private" gives key "04".
    ''' </summary>
    Private Function GetScopesOrder() As Collections.SortedList
        Dim nScopeOrder As Integer
        Dim sC As String = ""
        Dim i As Integer

        If LNG = __VB Then
            sC = S_VB_SORTER_REGKEY
        Else
            sC = S_CS_SORTER_REGKEY
        End If

        GetScopesOrder = New Collections.SortedList

        For i = 1 To NofSCOPES
            nScopeOrder = mm_oAppSettings_HKCU.GetSetting(sC, "Scope_" & i, i)
            ' SortedList.Add throws when two labels have the same stored order, because the keys
            ' must be unique.
            GetScopesOrder.Add(MakeKey(nScopeOrder - 1), ImplicitScopesList(LNG, i - 1))
        Next

        ' The "z" entry catches access levels GetScopeKey cannot name; "z" sorts after every
        ' numeric key.
        GetScopesOrder.Add("z", "z")
    End Function

    Private Sub GetSignatureCriteria(ByRef IsSignatureAscending As Boolean, _
                                     ByRef IsSignatureCaseSensitive As Boolean)
        With mm_oAppSettings_HKCU
            ' Descending is stored as 0 or 1 and CaseSensitive as 1 for true; the defaults give
            ' ascending and case-sensitive.
            IsSignatureAscending = (CInt(.GetSetting(S_SORTPROC_REGKEY, "Descending", 0)) = 0)
            IsSignatureCaseSensitive = (CInt(.GetSetting(S_SORTPROC_REGKEY, "CaseSensitive", 1)) = 1)
        End With
    End Sub

    Private Function GetSortOrder() As String
        ' Default "STN" means scope first, then member kind, then name and signature.
        GetSortOrder = mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "SortOrder", "STN")
    End Function

    Private Function GetSortScope() As ScopeCombo
        GetSortScope = mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, _
                                                       "LastSortingScope", _
                                                       ScopeCombo.Scope0_CurrentMember)
    End Function

    ''' <summary>
    ''' Same scheme as GetScopesOrder for the member-kind labels; both languages read MAX_NofTYPES
    ''' entries from their own settings subkey.
    ''' </summary>
    Private Function GetTypesOrder() As Collections.SortedList
        Dim nTypeOrder As Integer
        Dim sC As String = ""
        Dim cloop As Integer
        Dim n As Integer

        If LNG = __VB Then
            n = MAX_NofTYPES
            sC = S_VB_SORTER_REGKEY
        Else
            n = MAX_NofTYPES
            sC = S_CS_SORTER_REGKEY
        End If

        GetTypesOrder = New Collections.SortedList

        For cloop = 1 To n
            nTypeOrder = mm_oAppSettings_HKCU.GetSetting(sC, "Type_" & cloop, cloop)
            ' With default settings Type_9 is 9 and "Method" gets key "08".
            GetTypesOrder.Add(MakeKey(nTypeOrder - 1), ImplicitTypesList(LNG, cloop - 1))
        Next

        GetTypesOrder.Add("z", "z")
    End Function

    ''' <summary>
    ''' Pads a zero-based order to two characters, e.g. "4" becomes "04" and "12" stays "12", so the
    ''' string keys sort in numeric order.
    ''' </summary>
    Private Function MakeKey(ByVal sOrder As String) As String
        MakeKey = Right("0" & sOrder, 2)
    End Function

#End Region

#Region "Methods (Public)"

    ''' <summary>
    ''' Fills only the table pair for the language given to the constructor; the other pair keeps
    ''' its default value, which is why GetOptions builds both when a project can contain either
    ''' language.
    ''' </summary>
    Public Function GetSortSettings() As stSortSettings
        Dim SSettings As New stSortSettings

        With SSettings
            .SortScope = GetSortScope()
            .SortOrder = GetSortOrder()
            GetSignatureCriteria(.SignatureIsAscending, .SignatureIsCaseSensitive)

            If mm_LanguageType = ELanguageType.eltVBasic Then
                .VBSettings.TypesSList = GetTypesOrder()
                .VBSettings.ScopesSList = GetScopesOrder()
            ElseIf mm_LanguageType = ELanguageType.eltCSharp Then
                .CSSettings.TypesSList = GetTypesOrder()
                .CSSettings.ScopesSList = GetScopesOrder()
            End If

            GetRegionInfos(.RegionsAtEnd, .SortInsideRegions)
        End With

        GetSortSettings = SSettings
    End Function

#End Region

End Class

''' <summary>
''' Records whether the last region marker seen was an opening or a closing one; Step2 uses it to
''' tell a nested #Region from a following sibling.
''' </summary>
Private Enum eeRegion
    Region_Begin
    Region_End
End Enum

''' <summary>
''' A #If ... #End If block found in Step0; Key is the start line as text, and StartLine includes
''' comment lines directly above the #If.
''' </summary>
Private Structure stDirective
    Public Key As String
    Public StartLine As Integer
    Public EndLine As Integer
    Public Body As String
End Structure

''' <summary>
''' An inclusive range of lines to delete in Step5; members and region markers share this form in
''' OldOrderList.
''' </summary>
Private Structure stItemToDelete
    Public StartLine As Integer
    Public EndLine As Integer
End Structure

''' <summary>
''' TypesSList and ScopesSList map two-digit order keys to labels, plus a final "z" entry.
''' </summary>
Private Structure stLanguageSettings
    Public TypesSList As Collections.SortedList
    Public ScopesSList As Collections.SortedList
End Structure


''' <summary>
''' A region found in Step2: its key from CRegionKeys, its name text, the comment and blank lines
''' above its #Region and #End Region lines, and the trailing comment of the #End Region line. Step4
''' rebuilds the marker text from these fields.
''' </summary>
Private Structure stRegion
    Public Key As String
    Public Name As String
    Public StartLine As Integer
    Public LinesBeforeStartLine As Integer
    Public TextBeforeStartLine As String
    Public CommentsAfter As String
    Public EndLine As Integer
    Public LinesBeforeEndLine As Integer
    Public TextBeforeEndLine As String
    Public HasCodeElements As Boolean
End Structure

''' <summary>
''' Pushed when a #Region line is met and popped at the matching #End Region, so nested regions
''' close in reverse order.
''' </summary>
Private Structure stRegionStack
    Public Key As String
    Public Name As String
    Public Line As Integer
    Public LinesBefore As Integer
End Structure

''' <summary>
''' All options for one run; VBSettings and CSSettings hold the ordering tables per language and
''' GetOptions fills both for project and solution scopes.
''' </summary>
Private Structure stSortSettings
    Public SignatureIsAscending As Boolean
    Public SignatureIsCaseSensitive As Boolean
    Public SortOrder As String
    Public SortScope As ScopeCombo

    Public RegionsAtEnd As Boolean
    Public SortInsideRegions As Boolean
    Public VBSettings As stLanguageSettings
    Public CSSettings As stLanguageSettings
End Structure

Private Const S_APP_NAME As String = "CodeSMART"
Private Const S_CS_ENDIF As String = "#endif"
Private Const S_CS_ENDREG As String = "#endregion"
Private Const S_CS_IF As String = "#if"
Private Const S_CS_REGION As String = "#region"
''' <summary>
''' The three letters recognised in SortOrder: S for scope, T for member kind, N for name and
''' signature.
''' </summary>
Private Const S_SCOPE As String = "S"
Private Const S_SIGNATURE As String = "N"
Private Const S_TYPE As String = "T"
''' <summary>
''' Directive markers are compared case-sensitively against the start of trimmed lines, so only
''' these exact spellings are recognised.
''' </summary>
Private Const S_VB_ENDIF As String = "#End If"
Private Const S_VB_ENDREG As String = "#End Region"
Private Const S_VB_IF As String = "#If"
Private Const S_VB_REGION As String = "#Region"
Private m_addinMain As EnvDTE.AddIn
''' <summary>
''' Chooses whether the engine passed to the constructor is stored as m_PrivDBEngine or m_DBEngine,
''' and which of the two GetOptions passes to CFormatter.Init.
''' </summary>
Private m_bUsePrivateDBEngine As Boolean
Private m_DBEngine As DBEngine
Private m_dteMain As DTE2
Private m_gDbTeam As Database
Private m_LanguageType As ELanguageType
''' <summary>
''' Collects modified items opened without a visible window during project and solution runs;
''' GetOptions shows them at the end.
''' </summary>
Private m_OpenDocs As COpenDocuments
Private m_oSuppUtil As CSuppGlobal = New CSuppGlobal
Private m_oWorkspace As Workspace
Private m_owPane As COutputPane
Private m_PrivDBEngine As PrivDBEngine
Private m_oCodeEngine As CCodeEngine
Private m_SortSettings As stSortSettings
Private oAppSettings_HKCU As CAppSettings
Private oAppSettings_HKLM As CAppSettings
''' <summary>
''' Used by SortProjectItem to skip excepted items; created anew in GetOptions and cleared in its
''' Finally block.
''' </summary>
Private m_oPI As CProjectItem

''' <summary>
''' Progress counters: ProgressTotal comes from CountProject or CountSolution, and SortProjectItems
''' increments ProgressCurrent for each item it processes.
''' </summary>
Private ProgressCurrent As Integer = 0
Private ProgressTotal As Integer = 0

''' <summary>
''' Set by SortProjectItem when a stop is requested; the project and item loops check it after each
''' step and return early.
''' </summary>
Private m_bOperationStopped As Boolean

''' <summary>
''' Top line of the first sortable top-level element, set by SortDocument; elements and regions
''' starting above it are left in place. It keeps its last value between calls and starts at 0.
''' </summary>
Private m_iFirstLine As Integer = 0

#End Region

#Region "Constructors"

''' <summary>
''' Only stores the host objects; no sort settings are read until GetOptions runs.
''' </summary>
Public Sub New(ByVal DteObject As DTE2, _
               ByVal AddinObject As AddIn, _
               ByVal AppSettingsObject_HKCU As CAppSettings, _
               ByVal AppSettingsObject_HKLM As CAppSettings, _
               ByVal gWorkspace As Workspace, _
               ByVal gDbTeam As Database, _
               ByVal gDBEngine As Object, _
               ByVal oCodeEngine As CCodeEngine)

    m_dteMain = DteObject
    m_addinMain = AddinObject
    oAppSettings_HKCU = AppSettingsObject_HKCU
    oAppSettings_HKLM = AppSettingsObject_HKLM

    m_oWorkspace = gWorkspace
    m_gDbTeam = gDbTeam

    If m_bUsePrivateDBEngine Then
        ' With Option Strict Off the engine object is converted to the chosen field's type at run
        ' time.
        m_PrivDBEngine = gDBEngine
    Else
        m_DBEngine = gDBEngine
    End If

    m_oCodeEngine = oCodeEngine
End Sub

#End Region

#Region "Methods (Public)"

''' <summary>
''' Runs one sort according to the stored "LastSortingScope". Language-specific settings are loaded
''' only after the target document or project is known, and every scope first opens an undo context
''' and does nothing if that fails. The Finally block closes the undo context and resets per-run
''' state even when a scope exits early.
''' </summary>
Public Sub GetOptions()

    Dim oCEFormatter As CFormatter

    m_oPI = New CProjectItem
    oCEFormatter = New CFormatter

    If m_bUsePrivateDBEngine Then
        oCEFormatter.Init(m_dteMain, m_addinMain, oAppSettings_HKCU, oAppSettings_HKLM, m_oWorkspace, m_gDbTeam, m_PrivDBEngine)
    Else
        oCEFormatter.Init(m_dteMain, m_addinMain, oAppSettings_HKCU, oAppSettings_HKLM, m_oWorkspace, m_gDbTeam, m_DBEngine)
    End If


    ' Sorting is only offered when the formatter's SortProcedures property returns true; otherwise
    ' the method ends without side effects.
    If oCEFormatter.SortProcedures Then
        Dim oTD As EnvDTE.TextDocument = Nothing
        Dim newCE As EnvDTE.CodeElement = Nothing
        Dim oGS As CSortSettings
        Dim oSU As CSuppGlobal

        Dim bInUndoContext As Boolean = False

        oCEFormatter = Nothing

        ' Only the scope is needed to choose a branch; each branch then replaces the whole
        ' structure via GetSortSettings, which reads the same stored scope.
        m_SortSettings.SortScope = CInt(oAppSettings_HKCU.GetSetting("SortProcedures", "LastSortingScope", ScopeCombo.Scope0_CurrentMember))
        m_OpenDocs = New COpenDocuments
        m_dteMain.StatusBar.Clear()

        m_owPane = New COutputPane
        m_owPane.Init(m_dteMain)

        Try
            m_bOperationStopped = False

            Select Case m_SortSettings.SortScope
                Case ScopeCombo.Scope0_CurrentMember
                    oSU = New CSuppGlobal
                    Try
                        ' The element returned by oSU.CEFP for the active document limits the sort
                        ' to that element and its nested types; any failure leaves it Nothing and
                        ' the branch does nothing.
                        newCE = oSU.CEFP(m_dteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthClasses)
                    Catch
                        newCE = Nothing
                    End Try
                    oSU = Nothing

                    If Not newCE Is Nothing Then
                        Try
                            oTD = CType(m_dteMain.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
                        Catch
                            oTD = Nothing
                        End Try

                        If Not oTD Is Nothing Then

                            ' Language comes from the active document, defaulting to "other", and
                            ' the settings for just that language are loaded.
                            m_LanguageType = Utils.GetActiveDocumentLanguageType(m_dteMain, ELanguageType.eltOther)
                            oGS = New CSortSettings(oAppSettings_HKCU, m_LanguageType)
                            m_SortSettings = oGS.GetSortSettings
                            oGS = Nothing

                            Try
                                m_dteMain.UndoContext.Open("Sort procedures ('" & newCE.Name & "' class)", False)
                                bInUndoContext = True
                            Catch ex As Exception
                                Utils.ExceptionMessage("A problem was detected when opening a new Undo context." & _
                                                       vbNewLine & _
                                                       "Due to the large amount of potential changes in code, " & _
                                                       "the sort procedures operation will not be executed in " & _
                                                       "the absence of a valid Undo context.", ex)
                            End Try

                            ' SmartFormat is requested and modifiability is tested for the top
                            ' element only; nested types reached by recursion skip both.
                            If bInUndoContext Then
                                SortCodeEL(newCE, oTD, True, True)
                            End If

                        End If
                    End If


                Case ScopeCombo.Scope1_CurrentDocument
                    Try
                        oTD = CType(m_dteMain.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
                    Catch
                        oTD = Nothing
                    End Try

                    If Not oTD Is Nothing Then
                        m_LanguageType = Utils.GetActiveDocumentLanguageType(m_dteMain, ELanguageType.eltOther)
                        oGS = New CSortSettings(oAppSettings_HKCU, m_LanguageType)
                        m_SortSettings = oGS.GetSortSettings
                        oGS = Nothing

                        Try
                            m_dteMain.UndoContext.Open("Sort procedures (entire document)", False)
                            bInUndoContext = True
                        Catch ex As Exception
                            Utils.ExceptionMessage("A problem was detected when opening a new Undo context." & _
                                                   vbNewLine & _
                                                   "Due to the large amount of potential changes in code, " & _
                                                   "the sort procedures operation will not be executed in " & _
                                                   "the absence of a valid Undo context.", ex)
                        End Try

                        If bInUndoContext Then
                            ' True suppresses the output pane line that SortDocument would
                            ' otherwise write.
                            SortDocument(oTD, True)
                        End If

                    End If


                Case ScopeCombo.Scope3_CurrentProject, ScopeCombo.Scope6_CurrentSolFolder
                    Dim sBlockingProject As String

                    If m_SortSettings.SortScope = ScopeCombo.Scope6_CurrentSolFolder Then
                        sBlockingProject = "solution folder"
                    Else
                        sBlockingProject = "project"
                    End If

                    Try
                        ' The second argument is true here and for the solution scope, unlike the
                        ' single-document scopes.
                        m_dteMain.UndoContext.Open("Sort procedures (entire " & sBlockingProject & ")", True)
                        bInUndoContext = True
                    Catch ex As Exception
                        Utils.ExceptionMessage("A problem was detected when opening a new Undo context." & _
                                               vbNewLine & _
                                               "Due to the large amount of potential changes in code, " & _
                                               "the sort procedures operation will not be executed in " & _
                                               "the absence of a valid Undo context.", ex)
                    End Try

                    If bInUndoContext Then

                        m_owPane.AddTitle("Sorting procedures in scope: current " & sBlockingProject, True)

                        Dim p As EnvDTE.Project


                        ' Without an active document the first selected project in Solution
                        ' Explorer is used; otherwise the project owning the active document.
                        If m_dteMain.ActiveDocument Is Nothing Then
                            p = CType(CType(m_dteMain.ActiveSolutionProjects, System.Array).GetValue(0), EnvDTE.Project)
                        Else
                            oTD = CType(m_dteMain.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
                            p = oTD.Parent.ProjectItem.ContainingProject
                        End If

                        ' For the solution-folder scope the project must be a solution folder
                        ' itself, or its parent must be one; if neither cast succeeds p becomes
                        ' Nothing and nothing is sorted.
                        If (m_SortSettings.SortScope = ScopeCombo.Scope6_CurrentSolFolder) Then
                            Dim oFolderParent As SolutionFolder = Nothing
                            Try
                                oFolderParent = CType(p.Object, SolutionFolder)
                            Catch
                            End Try
                            If IsNothing(oFolderParent) Then
                                Try
                                    oFolderParent = CType(p.ParentProjectItem.ContainingProject.Object, SolutionFolder)
                                    If Not IsNothing(oFolderParent) Then p = p.ParentProjectItem.ContainingProject
                                Catch
                                End Try
                            End If
                            If IsNothing(oFolderParent) Then
                                p = Nothing
                            End If
                        End If


                        ' Exiting here still runs the Finally block, so the undo context opened
                        ' above is closed.
                        If p Is Nothing Then Exit Sub

                        ' The total is counted before sorting so the status bar can show progress
                        ' as ProgressCurrent/ProgressTotal.
                        ProgressTotal = CountProject(p)

                        Try
                            m_LanguageType = GetLanguageType(p.CodeModel.Language)
                        Catch
                        End Try

                        ' A project can hold both languages, so the Visual Basic tables are loaded
                        ' first, saved, and copied back after the C# load replaces the structure;
                        ' the result carries both table pairs.
                        oGS = New CSortSettings(oAppSettings_HKCU, ELanguageType.eltVBasic)
                        m_SortSettings = oGS.GetSortSettings
                        oGS = Nothing

                        Dim vbLangSettings As stLanguageSettings = m_SortSettings.VBSettings
                        oGS = New CSortSettings(oAppSettings_HKCU, ELanguageType.eltCSharp)
                        m_SortSettings = oGS.GetSortSettings
                        oGS = Nothing
                        m_SortSettings.VBSettings = vbLangSettings


                        SortProject(p)

                        m_owPane.AddTitle("Done", True)
                        m_owPane.AddSpace(True)
                    End If

                Case ScopeCombo.Scope4_EntireSolution
                    m_owPane.AddTitle("Sorting procedures in scope: entire solution", True)

                    Try
                        m_dteMain.UndoContext.Open("Sort procedures (entire solution)", True)
                        bInUndoContext = True
                    Catch ex As Exception
                        Utils.ExceptionMessage("A problem was detected when opening a new Undo context." & _
                                               vbNewLine & _
                                               "Due to the large amount of potential changes in code, " & _
                                               "the sort procedures operation will not be executed in " & _
                                               "the absence of a valid Undo context.", ex)
                    End Try

                    If bInUndoContext Then
                        ' Counts items across every project for the progress bar before any
                        ' document is changed.
                        ProgressTotal = CountSolution()

                        oGS = New CSortSettings(oAppSettings_HKCU, ELanguageType.eltVBasic)
                        m_SortSettings = oGS.GetSortSettings
                        oGS = Nothing

                        Dim vbSolSettings As stLanguageSettings = m_SortSettings.VBSettings
                        oGS = New CSortSettings(oAppSettings_HKCU, ELanguageType.eltCSharp)
                        m_SortSettings = oGS.GetSortSettings
                        oGS = Nothing
                        m_SortSettings.VBSettings = vbSolSettings

                        SortSolution()
                        m_owPane.AddTitle("Done", True)
                        m_owPane.AddSpace(True)
                    End If

            End Select

            m_dteMain.StatusBar.Clear()
            m_dteMain.StatusBar.Progress(False)
            ' Modified items that were opened without a visible window during the run are handed
            ' over here.
            m_OpenDocs.Show("")

            Exit Sub

        Catch ex As Exception
            Utils.ExceptionMessage("Exception in Sort Procedures.", ex)
            Exit Sub
        Finally
            ' The undo context may already be closed or may never have opened; closing only when
            ' open avoids touching a context this method does not own.
            If m_dteMain.UndoContext.IsOpen Then
                m_dteMain.UndoContext.Close()
            End If

            m_OpenDocs = Nothing
            m_SortSettings = Nothing
            m_oPI = Nothing

            m_dteMain.StatusBar.Clear()
            m_dteMain.StatusBar.Progress(False)
        End Try
    End If

End Sub

#End Region

#Region "Methods (Private)"

''' <summary>
''' True when the element has a name and a real position, and its kind fits the level being sorted.
''' Member level (IsCodeElMember) accepts functions, properties, variables, events, declares and
''' nested types; top level accepts code types, namespaces and modules. Any exception while reading
''' the name or position means false.
''' </summary>
Private Function CanSortCodeElement(ByVal ceX As CodeElement, _
                                    ByVal IsCodeElMember As Boolean) As Boolean
    Dim bExists As Boolean = False

    Try
        If ceX.FullName.Length > 0 Then
            bExists = ceX.StartPoint.Line > 0
        End If
    Catch
    End Try

    If bExists Then

        If IsCodeElMember Then
            CanSortCodeElement = ceX.Kind = vsCMElement.vsCMElementFunction OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementClass OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementVariable OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementProperty OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementEventsDeclaration OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementInterface OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementEnum OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementStruct OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementDelegate OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementEvent OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementDeclareDecl
        Else
            CanSortCodeElement = ceX.IsCodeType OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementNamespace OrElse _
                                 ceX.Kind = vsCMElement.vsCMElementModule
        End If
    Else
        CanSortCodeElement = False
    End If
End Function

''' <summary>
''' Every branch counts the project's items the same way; a Nothing project counts as 0.
''' </summary>
Private Function CountProject(ByVal prjX As Project) As Integer
    If prjX Is Nothing Then
        CountProject = 0
    ElseIf prjX.Kind.Equals("{E24C65DC-7377-472b-9ABA-BC803B73C61A}") Then
        CountProject = CountProjectItems(prjX.ProjectItems)
    ElseIf prjX.Kind.Equals("{66A26720-8FB5-11D2-AA7E-00C04F688DDE}") Then
        CountProject = CountProjectItems(prjX.ProjectItems)
    Else
        CountProject = CountProjectItems(prjX.ProjectItems)
    End If
End Function

''' <summary>
''' Counts items the way SortProjectItems visits them: each regular item adds 1 plus its children,
''' while a sub-project adds only its own count, so ProgressTotal matches the increments of
''' ProgressCurrent.
''' </summary>
Private Function CountProjectItems(ByVal piXs As ProjectItems) As Integer
    Dim nCount As Integer = 0
    Dim iLoop As Integer
    Dim piX As ProjectItem
    Dim pisX As ProjectItems

    CountProjectItems = 0

    If piXs Is Nothing = False Then
        For iLoop = 1 To piXs.Count
            Try
                piX = piXs.Item(iLoop)
            Catch
                piX = Nothing
            End Try

            If piX Is Nothing = False Then

                If Not piX.SubProject Is Nothing Then
                    Try
                        nCount = nCount + CountProject(piX.SubProject)
                    Catch ex As Exception
                    End Try
                Else
                    ' Children are only counted when the item reports this collection as its
                    ' parent, the same condition SortProjectItems uses before descending.
                    If piX.Collection Is piXs Then
                        pisX = Nothing
                        pisX = piX.ProjectItems
                        If pisX Is Nothing = False Then
                            If pisX.Count > 0 Then
                                nCount = nCount + CountProjectItems(pisX)
                            End If
                        End If
                    End If

                    nCount = nCount + 1
                End If
            End If
        Next

        CountProjectItems = nCount
    End If
End Function

''' <summary>
''' Sums CountProject over all top-level projects; nested projects are reached through their
''' parent's items.
''' </summary>
Private Function CountSolution() As Integer
    Dim nCount As Integer = 0
    Dim prjX As EnvDTE.Project
    Dim prjsX As EnvDTE.Projects = m_dteMain.Solution.Projects

    For Each prjX In prjsX
        nCount = nCount + CountProject(prjX)
    Next
    CountSolution = nCount
End Function

Private Sub CSGetFirstLine(ByRef epX As EditPoint)
    Dim upd As String = ""
    Dim bComStart As Boolean = False
    Dim bCycle As Boolean

    bCycle = True

    Do While bCycle
        With epX
            If .Line = 1 Then
                bCycle = False
            Else
                .LineUp()
                upd = .GetLines(.Line, .Line + 1)

                If bComStart = False Then
                    ' It is not allowed to end a
                    ' comment block in the line where it is inaugurated
                    If InStr(upd, "*/", CompareMethod.Text) > 0 AndAlso Not IsCommentLine(upd, m_LanguageType) Then bComStart = True
                End If

                If bComStart = False Then
                    ' A line that is neither comment, blank nor #line ends the walk; LineDown puts
                    ' the point back on the last line that belonged to the leading block.
                    If (IsCommentLine(upd, m_LanguageType)) Or (upd.Trim.Length = 0) Or IsDiezLine(upd) Then
                    Else
                        .LineDown()
                        bCycle = False
                    End If
                Else
                    If InStr(upd, "/*", CompareMethod.Text) > 0 AndAlso Not IsCommentLine(upd, m_LanguageType) Then
                        ' It is not allowed to start and
                        ' end a comment block in the same line
                        bComStart = False
                    End If
                End If
            End If
        End With
    Loop
End Sub

''' <summary>
''' The end point is taken as is; Step1 moves it to the end of the line and, for Visual Basic
''' variables, past continued lines.
''' </summary>
Private Function Get_EndPoint(ByVal ce As EnvDTE.CodeElement, _
                              ByVal elt As Globals.ELanguageType) As EnvDTE.EditPoint
    Return ce.EndPoint.CreateEditPoint
End Function

''' <summary>
''' Starting at the attributes part keeps attributes together with the member they decorate;
''' elements that do not expose that part fall back to their plain start point.
''' </summary>
Private Function Get_StartPoint(ByVal ce As EnvDTE.CodeElement, _
                                ByVal elt As Globals.ELanguageType) As EnvDTE.EditPoint
    Dim epX As EnvDTE.EditPoint = Nothing

    Try
        epX = ce.GetStartPoint(vsCMPart.vsCMPartAttributes).CreateEditPoint
    Catch
    End Try

    If epX Is Nothing Then
        epX = ce.StartPoint.CreateEditPoint
    End If

    Get_StartPoint = epX
End Function

''' <summary>
''' Maps the code-model language identifier to the language enum; the two identifiers listed are the
''' ones the code treats as Visual Basic and C#, anything else is "other". GetProjectItemLanguage
''' returns the same identifiers for web site items.
''' </summary>
Private Function GetLanguageType(ByVal LanguageName As String) As ELanguageType
    Select Case LanguageName
        Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
            GetLanguageType = ELanguageType.eltVBasic
        Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
            GetLanguageType = ELanguageType.eltCSharp
        Case Else
            GetLanguageType = ELanguageType.eltOther
    End Select
End Function

''' <summary>
''' Only whole-line comments count: a Visual Basic line starting with "'" or "REM " (any case), a C#
''' line starting with "//". C# block comments are handled in CSGetFirstLine, and other languages
''' always give false.
''' </summary>
Private Function IsCommentLine(ByVal s As String, _
                               ByVal eltLanguageType As ELanguageType) As Boolean
    IsCommentLine = False

    Select Case eltLanguageType
        Case ELanguageType.eltVBasic
            If Left(s.Trim, 1).Equals("'") Or Left(s.Trim.ToUpper, 4).Equals("REM ") Then
                IsCommentLine = True
            End If

        Case ELanguageType.eltCSharp
            If Left(s.Trim, 2).Equals("//") Then
                IsCommentLine = True
            End If

        Case ELanguageType.eltOther
            ' IT SHOULD NOT BE ALLOWED TO RUN THAT OPERATION FOR ANY OTHER KIND OF CODE

    End Select
End Function

''' <summary>
''' Matches C# #line directives, which CSGetFirstLine walks over like comments; lines shorter than
''' five characters are never directives.
''' </summary>
Private Function IsDiezLine(ByVal sLine As String) As Boolean
    Dim n As String = ""
    ' This checks whether this line is a #line
    ' or #line default
    ' or #line hidden
    IsDiezLine = False

    n = sLine.Trim
    If n.Length >= 5 Then
        If n.Substring(0, 5).Equals("#line") Then IsDiezLine = True
    End If
End Function

''' <summary>
''' True when Line lies strictly between the start and end line of any recorded #If block, so the
''' #If and #End If lines themselves are not inside. An entry that is Nothing becomes an all-zero
''' structure, which never matches.
''' </summary>
Private Function IsLineInsideDirective(ByVal Line As Integer, _
                                       ByVal DirectiveList As Collections.SortedList) As Boolean
    Dim LoopVar As Integer
    Dim oStDirective As stDirective
    Dim obj As Object

    IsLineInsideDirective = False

    For LoopVar = 0 To DirectiveList.Count - 1
        obj = DirectiveList(DirectiveList.GetKey(LoopVar))

        If obj Is Nothing Then
            oStDirective = Nothing
        Else
            oStDirective = CType(obj, stDirective)
        End If

        With oStDirective
            If .StartLine < Line And Line < .EndLine Then
                IsLineInsideDirective = True
                Exit For
            End If
        End With
    Next
End Function

''' <summary>
''' Returns n newline sequences; n of 0 or less gives an empty string.
''' </summary>
Private Function NewLines(ByVal n As Integer) As String
    Dim cloop As Integer
    Dim s As String = ""

    For cloop = 1 To n
        s &= Environment.NewLine
    Next

    NewLines = s
End Function

''' <summary>
''' Sorts the members of one class, module or interface and then recurses into each member, so
''' nested types are sorted after their container. Any other element kind, or one with no members,
''' returns at once. When requested, it first checks that the document can be edited and finally
''' smart-formats the whole type.
''' </summary>
Private Sub SortCodeEL(ByVal CodeEl As CodeElement, _
                       ByVal TextDoc As TextDocument, _
                       Optional ByVal ToDoSmartFormat As Boolean = False, _
                       Optional ByVal TestDocModifiable As Boolean = False)

    If CodeEl Is Nothing Then Exit Sub
    If TextDoc Is Nothing Then Exit Sub

    Try
        ' If the check reports the document cannot be modified a message box is shown and nothing
        ' changes; an exception from the check also abandons the sort.
        If TestDocModifiable AndAlso Not Utility.IdeSupport.InsureDocumentIsModifiable(CType(TextDoc.DTE, DTE2), TextDoc.Parent) Then
            MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, S_APP_NAME)
            Exit Sub
        End If
    Catch ex As Exception
        Exit Sub
    End Try


    Dim RegionList As SortedList 'List of regions in a module/class.
    Dim OldOrderList As SortedList 'List of code elements whose order should be changed (in order of old position).
    Dim Directives As SortedList
    Dim NewOrderList As SortedList 'List of code elements in new order AFTER ALL operations have been performed.


    Dim LevelsOfRegions As Integer  'Will contain the number of nested regions.
    Dim myCIC As System.Collections.CaseInsensitiveComparer
    Dim myCSC As CaseSensitiveComparer
    Dim Members As EnvDTE.CodeElements


    Try
        Select Case CodeEl.Kind
            ' THE FUNCTION IS ALSO CALLED FOR ANY INNERNESTED ITEM SO WE HAVE TO CHECK HERE
            Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                ' Modules are read through CodeClass just like classes.
                Members = CType(CodeEl, CodeClass).Members
                If Members.Count = 0 Then
                    ' Nothing to sort
                    Exit Sub
                End If
            Case vsCMElement.vsCMElementInterface
                Members = CType(CodeEl, CodeInterface).Members
                If Members.Count = 0 Then
                    ' Nothing to sort
                    Exit Sub
                End If
            Case Else
                Exit Sub
        End Select
    Catch
        Exit Sub
    End Try

    Try
        'Create a case-insensitive comparer by default.
        myCIC = New System.Collections.CaseInsensitiveComparer()
        myCSC = New CaseSensitiveComparer()

        'Construct the list of code elements sorted properly.
        If m_SortSettings.SignatureIsCaseSensitive Then
            NewOrderList = New SortedList(myCSC)
        Else
            NewOrderList = New SortedList(myCIC)
        End If

        OldOrderList = New SortedList
        RegionList = New SortedList

        Directives = New SortedList

        ' Directives must be collected first, because Step1 and Step2 skip anything inside an #If
        ' block.
        SortCodeEL_Step0_BuildDirectiveList(Nothing, CodeEl, Directives)

        SortCodeEL_Step1_BuildCodeElList(Members, True, Directives, NewOrderList, OldOrderList)
        ' If no member qualified, the text is left as is, but nested types are still visited
        ' below.
        If OldOrderList.Count > 0 Then
            LevelsOfRegions = SortCodeEL_Step2_BuildRegionList(Nothing, CodeEl, RegionList, NewOrderList, OldOrderList, Directives)
            SortCodeEL_Step3_ModifyCodeElKeys(RegionList, NewOrderList, LevelsOfRegions)
            SortCodeEL_Step4_AddRegionsToCodeEls(RegionList, NewOrderList)

            ' Deleting relies on the line numbers recorded before any edit, so Step5 must run
            ' after Steps 2 to 4 have read all region text.
            SortCodeEL_Step5_DeleteCodeElsInOldOrder(TextDoc, OldOrderList)
            SortCodeEL_Step6_AddCodeElsInNewOrder(Nothing, CodeEl, NewOrderList, OldOrderList)
        End If

        NewOrderList = Nothing
        OldOrderList = Nothing
        RegionList = Nothing
        Directives = Nothing
        myCSC = Nothing
        myCIC = Nothing

        Try
            ' WE GO DOWN AFTER SORTING FOR THE NEW MODIFIED ELEMENTS

            Select Case CodeEl.Kind
                Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                    ' Members is read again because Steps 5 and 6 replaced the text the earlier
                    ' collection was built from.
                    Members = CType(CodeEl, CodeClass).Members
                    If Members.Count = 0 Then
                        ' Nothing to sort
                        Exit Sub
                    End If
                Case vsCMElement.vsCMElementInterface
                    Members = CType(CodeEl, CodeInterface).Members
                    If Members.Count = 0 Then
                        ' Nothing to sort
                        Exit Sub
                    End If
                Case Else
                    Exit Sub
            End Select
        Catch
            Exit Sub
        End Try

        Dim ce As EnvDTE.CodeElement
        ' Each member passes through SortCodeEL again, where only classes, modules and interfaces
        ' go further; nested types are sorted without SmartFormat and without the modifiability
        ' check.
        For Each ce In Members
            SortCodeEL(ce, TextDoc)
        Next


        If ToDoSmartFormat Then
            Dim ct As CodeType = CType(CodeEl, CodeType)
            Dim ep1 As EditPoint
            Dim ep2 As EditPoint

            ' Formatting starts at the first attribute when there is one, so attributes above the
            ' type are re-indented along with it.
            If ct.Attributes.Count > 0 Then
                ep1 = ct.Attributes.Item(1).StartPoint.CreateEditPoint
            Else
                ep1 = ct.StartPoint.CreateEditPoint
            End If

            ep2 = CodeEl.EndPoint.CreateEditPoint
            ep1.SmartFormat(ep2)
        End If

    Catch ex As Exception
        Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", ex)
    Finally
        NewOrderList = Nothing
        OldOrderList = Nothing
        RegionList = Nothing
        Directives = Nothing
        myCSC = Nothing
        myCIC = Nothing
    End Try
End Sub

''' <summary>
''' Records every #If ... #End If block between the first and last inner line of the element, or of
''' the whole document when CodeEl is Nothing. Each entry spans from the first line of the comments
''' above the #If to the first #End If found after it; IsLineInsideDirective later uses these spans.
''' </summary>
Private Sub SortCodeEL_Step0_BuildDirectiveList(ByVal tdX As TextDocument, _
                                              ByVal CodeEl As CodeElement, _
                                              ByRef DirectiveList As SortedList)
    Dim oDirective As stDirective

    Dim sBegString As String = ""
    Dim sTerString As String = ""

    Dim epStartPoint As EditPoint
    Dim epStartInner As EditPoint
    Dim epEndInner As EditPoint

    Dim FirstInner As Integer
    Dim LastInner As Integer

    Dim s As String = ""

    If Me.m_LanguageType = ELanguageType.eltVBasic Then
        sBegString = S_VB_IF
        sTerString = S_VB_ENDIF
    ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
        sBegString = S_CS_IF
        sTerString = S_CS_ENDIF
    End If

    If CodeEl Is Nothing = False Then
        epStartPoint = CodeEl.StartPoint.CreateEditPoint
        ' For an element the scan excludes its own opening and closing lines; for a document it
        ' covers every line.
        FirstInner = epStartPoint.Line + 1

        epStartPoint = CodeEl.EndPoint.CreateEditPoint
        LastInner = epStartPoint.Line - 1
    Else
        epStartPoint = tdX.StartPoint.CreateEditPoint
        FirstInner = epStartPoint.Line

        epStartPoint = tdX.EndPoint.CreateEditPoint
        LastInner = epStartPoint.Line
    End If

    ' Elements with no lines between their first and last line have nothing to scan.
    If FirstInner >= LastInner Then Exit Sub

    epStartPoint.MoveToLineAndOffset(FirstInner, 1)

    Do While epStartPoint.Line <= LastInner
        s = epStartPoint.GetLines(epStartPoint.Line, epStartPoint.Line + 1)
        s = s.Trim

        Try
            ' Lines shorter than the marker make Substring throw, which the Catch below turns into
            ' "no match".
            If s.Substring(0, sBegString.Length).Equals(sBegString) Then

                If CodeEl Is Nothing = False Then
                    epStartInner = CodeEl.StartPoint.CreateEditPoint
                Else
                    epStartInner = tdX.StartPoint.CreateEditPoint
                End If

                ' A second edit point scans ahead for the end marker, leaving epStartPoint on the
                ' #If line for the outer loop.
                epStartInner.MoveToLineAndOffset(epStartPoint.Line, 1)
                If Me.m_LanguageType = ELanguageType.eltVBasic Then
                    VBGetFirstLine(epStartInner)
                ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
                    CSGetFirstLine(epStartInner)
                End If

                oDirective.StartLine = epStartInner.Line
                epStartInner.LineDown()

                Do While epStartInner.Line <= LastInner
                    s = epStartInner.GetLines(epStartInner.Line, epStartInner.Line + 1)
                    s = s.Trim

                    Try
                        If s.Substring(0, sTerString.Length).Equals(sTerString) Then
                            oDirective.EndLine = epStartInner.Line
                            epEndInner = epStartPoint.CreateEditPoint
                            epEndInner.MoveToLineAndOffset(oDirective.StartLine, 1)
                            oDirective.Body = epEndInner.GetLines(oDirective.StartLine, oDirective.EndLine)
                            oDirective.Key = oDirective.StartLine.ToString
                            ' Keyed by start line text; the block is recorded only once a closing
                            ' marker is found before LastInner.
                            DirectiveList.Add(oDirective.Key, oDirective)
                            Exit Do
                        End If
                    Catch ex As Exception
                    End Try

                    If epStartInner.Line = LastInner Then Exit Do

                    epStartInner.LineDown()
                Loop

            End If
        Catch ex As Exception
        End Try

        epStartPoint.LineDown()
        If epStartPoint.Line = LastInner Then Exit Do
    Loop
End Sub

''' <summary>
''' Creates a CItem for each element that may be sorted at this level, is not inside an #If block
''' and starts at or below m_iFirstLine. Each item's range runs from the top of its leading comments
''' to the end of its last line. OldOrderList receives the range keyed by start line, NewOrderList
''' the item keyed by its sort key.
''' </summary>
Private Sub SortCodeEL_Step1_BuildCodeElList(ByVal ceXs As CodeElements, _
                                             ByVal SortACodeEl As Boolean, _
                                             ByVal DirectiveList As SortedList, _
                                             ByRef NewOrderList As SortedList, _
                                             ByRef OldOrderList As SortedList)
    Dim epStart As EditPoint = Nothing
    Dim epEnd As EditPoint = Nothing
    Dim nextOffset As Integer = 0
    Try
        Dim ce As CodeElement
        For Each ce In ceXs

            If CanSortCodeElement(ce, SortACodeEl) Then 'We can only sort these elements.

                Try
                    epStart = Get_StartPoint(ce, Me.m_LanguageType)
                    epStart.StartOfLine()
                Catch ex As Exception
                    Utils.ExceptionMessage("Exception caught by the Sort Procedures tool (A).", ex)
                End Try

                ' Elements inside #If blocks are not collected, so they are neither deleted nor
                ' reinserted and stay where they are.
                If IsLineInsideDirective(epStart.Line, DirectiveList) = False Then

                    ' Moving the start up over leading comments makes those comments travel with
                    ' the element.
                    If Me.m_LanguageType = ELanguageType.eltVBasic Then
                        VBGetFirstLine(epStart)
                    ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
                        CSGetFirstLine(epStart)
                    End If

                    ' Elements that start above the first top-level element's leading block are
                    ' left untouched.
                    If epStart.Line >= m_iFirstLine Then
                        epStart.StartOfLine()

                        Try
                            epEnd = Get_EndPoint(ce, Me.m_LanguageType)
                            epEnd.EndOfLine()
                        Catch ex As Exception
                            Utils.ExceptionMessage("Exception caught by the Sort Procedures tool (B).", ex)
                        End Try

                        ' Visual Basic field declarations may continue over several lines with "
                        ' _", so the end is moved to the last continued line.
                        If Me.m_LanguageType = ELanguageType.eltVBasic And ce.Kind = vsCMElement.vsCMElementVariable Then VBGetEndLine(epEnd)

                        Dim cit As CItem = New CItem(ce, epStart.Line, epEnd.Line, Me.m_SortSettings, Me.m_LanguageType)
                        Dim bOK As Boolean
                        Dim k As stItemToDelete

                        cit.GetSortFields()
                        k.StartLine = cit.LineStart
                        k.EndLine = cit.LineEnd

                        bOK = True
                        Try
                            ' If another element already starts on the same line, Add throws, and
                            ' this one is kept out of both lists so the shared lines are moved
                            ' only once.
                            OldOrderList.Add(k.StartLine, k)
                            cit.SecondKey = Right("0000000" & k.StartLine.ToString, 7)
                        Catch ex As Exception
                            bOK = False
                        End Try

                        If bOK Then
                            Try
                                NewOrderList.Add(cit.Key, cit)
                            Catch ex As ArgumentException
                                cit.Key = cit.Key & nextOffset
                                ' A duplicate key, e.g. two members that differ only in case under
                                ' the case-insensitive comparer, gets the count of elements
                                ' collected before it appended, such as "_00_08_Load_integer_3".
                                NewOrderList.Add(cit.Key, cit)
                            End Try
                        End If
                        nextOffset = nextOffset + 1
                        cit = Nothing
                    End If
                End If
            End If
        Next
    Catch ex As Exception
        Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", ex)
    End Try
End Sub

''' <summary>
''' Scans the gaps between collected items for region markers, skipping any inside #If blocks. Each
''' marker line plus the comments above it becomes a deletion range, and each matched #Region/#End
''' Region pair becomes an stRegion in RegionList with a hierarchical key. The marker ranges are
''' added to OldOrderList so Step5 deletes them. Returns the deepest nesting level, at least 1.
''' </summary>
Private Function SortCodeEL_Step2_BuildRegionList(ByVal tdX As TextDocument, _
                                                  ByVal CodeEl As CodeElement, _
                                                  ByRef RegionList As SortedList, _
                                                  ByVal NewOrderList As SortedList, _
                                                  ByRef OldOrderList As SortedList, _
                                                  ByVal DirectiveList As SortedList) As Integer
    ' Each pass builds its own key sequence, so region keys start at "001" for every element
    ' sorted.
    Dim RegionKeys As CRegionKeys = New CRegionKeys(m_SortSettings.RegionsAtEnd)
    Dim Level As Integer = 1
    Dim nZ As eeRegion = eeRegion.Region_End
    Dim cloop As Integer
    Dim RegionStack As New Stack
    Dim REg As stRegion
    Dim REgStack As stRegionStack
    Dim tmpList As New SortedList
    Dim ToDeleteList As New SortedList
    Dim ItemToDelete As stItemToDelete
    Dim StartInnerLine As Integer
    Dim EndInnerLine As Integer
    Dim epFirstRegion As EditPoint
    Dim epSecondRegion As EditPoint
    Dim epRegionEnd As EditPoint
    Dim epRegionText As EditPoint
    Dim s As String = ""
    Dim sBegString As String = ""
    Dim nBegLen As Integer = 0
    Dim sTerString As String = ""
    Dim nTerLen As Integer = 0

    If Me.m_LanguageType = ELanguageType.eltVBasic Then
        sBegString = S_VB_REGION
        nBegLen = S_VB_REGION.Length

        sTerString = S_VB_ENDREG
        nTerLen = S_VB_ENDREG.Length
    ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
        sBegString = S_CS_REGION
        nBegLen = S_CS_REGION.Length

        sTerString = S_CS_ENDREG
        nTerLen = S_CS_ENDREG.Length
    End If


    For cloop = -1 To OldOrderList.Count - 1
        If cloop = -1 Then
            If CodeEl Is Nothing = False Then
                epFirstRegion = CodeEl.StartPoint.CreateEditPoint
                StartInnerLine = epFirstRegion.Line + 1
            Else
                epFirstRegion = tdX.StartPoint.CreateEditPoint
                StartInnerLine = epFirstRegion.Line
            End If

            With CType(OldOrderList.GetByIndex(cloop + 1), stItemToDelete)
                EndInnerLine = .StartLine - 1
            End With

        ElseIf cloop = OldOrderList.Count - 1 Then
            With CType(OldOrderList.GetByIndex(cloop), stItemToDelete)
                StartInnerLine = .EndLine + 1
            End With

            If CodeEl Is Nothing = False Then
                epFirstRegion = CodeEl.EndPoint.CreateEditPoint
            Else
                epFirstRegion = tdX.EndPoint.CreateEditPoint
            End If
            EndInnerLine = epFirstRegion.Line - 1
        Else
            With CType(OldOrderList.GetByIndex(cloop), stItemToDelete)
                StartInnerLine = .EndLine + 1
            End With

            With CType(OldOrderList.GetByIndex(cloop + 1), stItemToDelete)
                EndInnerLine = .StartLine - 1
            End With
        End If

        ' Adjacent items leave an empty gap with nothing to scan.
        If StartInnerLine <= EndInnerLine Then

            If CodeEl Is Nothing = False Then
                epFirstRegion = CodeEl.StartPoint.CreateEditPoint
            Else
                epFirstRegion = tdX.StartPoint.CreateEditPoint
            End If

            epFirstRegion.MoveToLineAndOffset(StartInnerLine, 1)

            Do While epFirstRegion.Line <= EndInnerLine
                s = epFirstRegion.GetLines(epFirstRegion.Line, epFirstRegion.Line + 1)
                s = s.Trim

                Try

                    'If the line starts a region
                    If s.Substring(0, nBegLen).Equals(sBegString) Then

                        If CodeEl Is Nothing = False Then
                            epSecondRegion = CodeEl.StartPoint.CreateEditPoint
                        Else
                            epSecondRegion = tdX.StartPoint.CreateEditPoint
                        End If
                        epSecondRegion.MoveToLineAndOffset(epFirstRegion.Line, 1)

                        ' Region markers inside an #If block are left alone; GoTo BACK just
                        ' advances to the next line.
                        If IsLineInsideDirective(epSecondRegion.Line, DirectiveList) Then
                            GoTo BACK
                        End If

                        If Me.m_LanguageType = ELanguageType.eltVBasic Then
                            VBGetFirstLine(epSecondRegion)
                        ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
                            CSGetFirstLine(epSecondRegion)
                        End If


                        ' The deletion range runs from the top of the comments above the marker
                        ' down to the marker line.
                        ItemToDelete.StartLine = epSecondRegion.Line
                        ItemToDelete.EndLine = epFirstRegion.Line
                        ToDeleteList.Add(ItemToDelete.StartLine, ItemToDelete)

                        ' A #Region right after another #Region is nested, so a key level is
                        ' added; after a closing marker it is a sibling and only the last segment
                        ' is incremented. Example: #Region A gives "001", a nested #Region B gives
                        ' "001001", and the next top-level region after both close gives "002".
                        If nZ = eeRegion.Region_Begin Then
                            RegionKeys.Add()

                            ' KeyLength divided by SubKeyLength is the current depth, e.g. 6/3 =
                            ' 2, and Level keeps the maximum seen.
                            If CInt(RegionKeys.KeyLength / RegionKeys.SubKeyLength) > Level Then
                                Level = Level + 1
                            End If
                        Else
                            nZ = eeRegion.Region_Begin
                        End If

                        RegionKeys.Inc()
                        ' The name is the rest of the trimmed line, so a Visual Basic name keeps
                        ' its quotes, e.g. `" Declarations "`.
                        REgStack.Name = s.Substring(nBegLen, s.Length - nBegLen).Trim
                        REgStack.Key = RegionKeys.Key
                        REgStack.Line = epFirstRegion.Line

                        ' The number of comment or blank lines directly above the #Region line.
                        REgStack.LinesBefore = ItemToDelete.EndLine - ItemToDelete.StartLine

                        RegionStack.Push(REgStack)

                    ElseIf s.Substring(0, nTerLen).Equals(sTerString) Then
                        ' Closing markers get the same treatment: a deletion range including their
                        ' leading comments, then the matching open entry is popped.
                        If CodeEl Is Nothing = False Then
                            epRegionEnd = CodeEl.StartPoint.CreateEditPoint
                        Else
                            epRegionEnd = tdX.StartPoint.CreateEditPoint
                        End If

                        epRegionEnd.MoveToLineAndOffset(epFirstRegion.Line, 1)

                        If IsLineInsideDirective(epRegionEnd.Line, DirectiveList) Then
                            GoTo BACK
                        End If

                        If Me.m_LanguageType = ELanguageType.eltVBasic Then
                            VBGetFirstLine(epRegionEnd)
                        ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
                            CSGetFirstLine(epRegionEnd)
                        End If

                        ItemToDelete.StartLine = epRegionEnd.Line
                        ItemToDelete.EndLine = epFirstRegion.Line

                        ToDeleteList.Add(ItemToDelete.StartLine, ItemToDelete)

                        ' Closing right after an opening keeps the level; two closings in a row
                        ' climb one level in the key.
                        If nZ = eeRegion.Region_Begin Then
                            nZ = eeRegion.Region_End
                        Else
                            RegionKeys.Delete()
                        End If

                        REgStack = RegionStack.Pop

                        If CodeEl Is Nothing = False Then
                            epRegionText = CodeEl.StartPoint.CreateEditPoint
                        Else
                            epRegionText = tdX.StartPoint.CreateEditPoint
                        End If

                        REg.Name = REgStack.Name
                        REg.StartLine = REgStack.Line

                        REg.LinesBeforeStartLine = REgStack.LinesBefore
                        Dim fromLine1 As Integer = REgStack.Line - REgStack.LinesBefore
                        Dim charsLen1 As Integer = REgStack.LinesBefore
                        epRegionText.MoveToLineAndOffset(fromLine1, 1)
                        epRegionText.StartOfLine()

                        Try
                            If charsLen1 > 0 Then
                                REg.TextBeforeStartLine = epRegionText.GetLines(fromLine1, fromLine1 + charsLen1)
                            Else
                                REg.TextBeforeStartLine = ""
                            End If
                        Catch ex As Exception
                            REg.TextBeforeStartLine = ""
                        End Try

                        REg.EndLine = epFirstRegion.Line
                        REg.LinesBeforeEndLine = ItemToDelete.EndLine - ItemToDelete.StartLine
                        ' Any trailing comment on the #End Region line is kept so it can be
                        ' written back after the rebuilt marker.
                        REg.CommentsAfter = ObtainComments(tdX, epFirstRegion)

                        Dim fromLine2 As Integer = ItemToDelete.StartLine
                        Dim charsLen2 As Integer = ItemToDelete.EndLine - ItemToDelete.StartLine
                        epRegionText.MoveToLineAndOffset(fromLine2, 1)
                        epRegionText.StartOfLine()

                        Try
                            If charsLen2 > 0 Then
                                REg.TextBeforeEndLine = epRegionText.GetLines(fromLine2, fromLine2 + charsLen2)
                            Else
                                REg.TextBeforeEndLine = ""
                            End If
                        Catch ex As Exception
                            REg.TextBeforeEndLine = ""
                        End Try

                        REg.HasCodeElements = False
                        REg.Key = REgStack.Key

                        ' Keyed by the #Region line, so regions are listed in document order.
                        tmpList.Add(REg.StartLine, REg)
                    End If
                Catch ex As Exception
                End Try
BACK:
                epFirstRegion.LineDown()
            Loop

        End If
    Next

    For cloop = 0 To tmpList.Count - 1
        REg = CType(tmpList.GetByIndex(cloop), stRegion)

        ' A region opening above m_iFirstLine stays in the text: it is not rebuilt, and its
        ' closing marker's deletion entry, keyed by that marker's first line, is removed.
        If REg.StartLine > m_iFirstLine Then RegionList.Add(REg.StartLine, REg) Else ToDeleteList.Remove(REg.EndLine - REg.LinesBeforeEndLine)
    Next

    For cloop = 0 To ToDeleteList.Count - 1
        With CType(ToDeleteList.GetByIndex(cloop), stItemToDelete)
            ' Opening-marker entries above m_iFirstLine are left out for the same reason; the rest
            ' join OldOrderList so Step5 deletes them with the members.
            If .StartLine > m_iFirstLine Then OldOrderList.Add(.StartLine, CType(ToDeleteList.GetByIndex(cloop), stItemToDelete))
        End With
    Next

    Return (Level)
End Function

''' <summary>
''' Returns the text from the first comment symbol on the edit point's line to its end, e.g. "' end
''' of helpers" from "#End Region ' end of helpers"; a line without the symbol yields an empty
''' string.
''' </summary>
Private Function ObtainComments(ByVal tdX As TextDocument, _
                                ByVal epX As EditPoint) As String
    Dim sComSym As String = ""
    Dim s As String = ""
    Dim sR As String = ""

    Try
        Dim nStartLine As Integer = epX.Line
        s = epX.GetLines(nStartLine, nStartLine + 1)

        If m_LanguageType = ELanguageType.eltVBasic Then
            sComSym = "'"
        ElseIf m_LanguageType = ELanguageType.eltCSharp Then
            sComSym = "//"
        End If

        sR = s.Substring(s.IndexOf(sComSym))
    Catch ex As Exception
    End Try

    ObtainComments = sR
End Function

''' <summary>
''' Gives every item a prefix of Levels segments: the padded key of the region that holds it or,
''' outside regions, the MaxKey value. Sorting then groups each region's members and places the
''' regions before or after the other members.
''' </summary>
Private Sub SortCodeEL_Step3_ModifyCodeElKeys(ByVal RegionList As SortedList, _
                         ByRef NewOrderList As SortedList, _
                         ByVal Levels As Integer) 'Changes the keys of the code elements if they are in regions.
    'This will ensure that the code elements in each region will keep their current order but will properly be placed in
    'each of their region.
    Dim newNewOrder As SortedList
    Dim p, LoopVar As Integer
    Dim Region As stRegion = Nothing
    Dim s As String
    Dim s1 As String
    Dim FoundCE As Boolean
    Dim ThisNewOrder As CItem

    s = ""
    s1 = ""

    Region.Key = ""

    ' The rebuilt list uses the same comparer as NewOrderList, so the copy keeps its order.
    If m_SortSettings.SignatureIsCaseSensitive Then
        newNewOrder = New SortedList(New CaseSensitiveComparer())
    Else
        newNewOrder = New SortedList(New CaseInsensitiveComparer())
    End If


    For LoopVar = 0 To NewOrderList.Count - 1
        ThisNewOrder = CType(NewOrderList.GetByIndex(LoopVar), CItem)
        newNewOrder.Add(ThisNewOrder.Key, ThisNewOrder)
    Next

    ' Clear keeps NewOrderList's comparer, so items re-added below are ordered with the same case
    ' rule.
    NewOrderList.Clear()

    ' Example with two levels and RegionsAtEnd: s is "000000" and s1 is "000000"; without
    ' RegionsAtEnd s1 is "999999".
    With New CRegionKeys(m_SortSettings.RegionsAtEnd)
        s = .EmptyKey(Levels)
        s1 = .MaxKey(Levels)
    End With

    For LoopVar = 0 To newNewOrder.Count - 1
        ThisNewOrder = CType(newNewOrder.GetByIndex(LoopVar), CItem)
        FoundCE = False

        'Check to see in what region they should be in.
        For p = RegionList.Count - 1 To 0 Step -1
            ' RegionList is ordered by start line, so scanning it backwards finds the
            ' latest-starting region that contains the item, i.e. the innermost one.
            Region = CType(RegionList.GetByIndex(p), stRegion)

            If (ThisNewOrder.LineStart > Region.StartLine And ThisNewOrder.LineEnd < Region.EndLine) Then
                FoundCE = True
                Exit For
            End If
        Next

        If FoundCE = True Then
            ' When sorting inside regions is off, the original line number replaces the key, so
            ' members keep their order within the region.
            If m_SortSettings.SortInsideRegions = False Then ThisNewOrder.Key = ThisNewOrder.SecondKey
            Dim sPart1 As String = ""


            ' The region key is padded with zeros to the full prefix width: region "001" with two
            ' levels gives "001000", nested region "001001" stays as is.
            sPart1 = Left(Region.Key & s, s.Length)

            ThisNewOrder.Key = sPart1 & ThisNewOrder.Key
        Else 'It does not belong to a region.
            ' Items outside regions get the MaxKey prefix, e.g. "000000_00_08_Load_integer_".
            ThisNewOrder.Key = s1 & ThisNewOrder.Key
        End If

        NewOrderList.Add(ThisNewOrder.Key, ThisNewOrder)
    Next
End Sub

''' <summary>
''' Rebuilds the region marker text around the members: for each region the first item whose key
''' starts with the region key gets the #Region line and the comments above it prepended, and the
''' last such item gets the closing text appended. A region with no items becomes its own item with
''' both markers.
''' </summary>
Private Sub SortCodeEL_Step4_AddRegionsToCodeEls(ByVal RegionList As SortedList, _
                         ByRef NewOrderList As SortedList)
    Dim Region As stRegion
    Dim ThisNewOrder As CItem
    Dim p, LoopVar, nLunghezza As Integer
    Dim s1, s2 As String
    s1 = ""
    s2 = ""

    If Me.m_LanguageType = ELanguageType.eltVBasic Then
        s1 = S_VB_REGION
        s2 = S_VB_ENDREG
    ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
        s1 = S_CS_REGION
        s2 = S_CS_ENDREG
    End If

    Try
        ' Regions are handled from last to first start line, so an inner region's #Region line is
        ' prepended before its outer one's, and the outer marker ends up above when they share a
        ' first item.
        For p = RegionList.Count - 1 To 0 Step -1
            Region = CType(RegionList.GetByIndex(p), stRegion)
            nLunghezza = Region.Key.Length

            'Add regions to each code element in it.
            For LoopVar = 0 To NewOrderList.Count - 1
                ThisNewOrder = CType(NewOrderList.GetByIndex(LoopVar), CItem)

                If ThisNewOrder.Key.Length >= nLunghezza Then 'This key should be in this region.
                    ' Prefix matching also includes items of nested regions, e.g. key "001001..."
                    ' belongs to region "001".
                    If (Region.Key.ToLower.Equals(ThisNewOrder.Key.Substring(0, nLunghezza).ToLower)) Then
                        NewOrderList.Remove(ThisNewOrder.Key)
                        If Region.LinesBeforeStartLine > 0 Then
                            ' The saved comment lines above #Region are written back above the
                            ' rebuilt marker line.
                            ThisNewOrder.Body = Region.TextBeforeStartLine & Environment.NewLine & _
                                                    s1 & " " & Region.Name & Environment.NewLine & _
                                                    ThisNewOrder.Body
                        Else
                            ThisNewOrder.Body = s1 & " " & Region.Name & Environment.NewLine & ThisNewOrder.Body
                        End If
                        NewOrderList.Add(ThisNewOrder.Key, ThisNewOrder)

                        ' Region is a copy, so the flag is written back into RegionList with
                        ' SetByIndex.
                        If Region.HasCodeElements Then
                            Exit For
                        Else
                            Region.HasCodeElements = True
                            RegionList.SetByIndex(p, Region)
                            Exit For
                        End If
                    End If
                End If
            Next

            ' Walking backwards finds the last item in key order, which receives the closing
            ' marker.
            For LoopVar = NewOrderList.Count - 1 To 0 Step -1
                ThisNewOrder = CType(NewOrderList.GetByIndex(LoopVar), CItem)

                If ThisNewOrder.Key.Length >= nLunghezza Then 'This key should be in this region.
                    If (Region.Key.ToLower.Equals(ThisNewOrder.Key.Substring(0, nLunghezza).ToLower)) Then
                        NewOrderList.Remove(ThisNewOrder.Key)

                        If Region.LinesBeforeEndLine > 0 Then
                            ThisNewOrder.Body = ThisNewOrder.Body & Environment.NewLine & _
                                                    Region.TextBeforeEndLine & Environment.NewLine & _
                                                    s2 & Region.CommentsAfter
                        Else
                            ' The #End Region line gets no space before its trailing comment,
                            ' which already starts with the comment symbol.
                            ThisNewOrder.Body = ThisNewOrder.Body & Environment.NewLine & _
                                                    s2 & Region.CommentsAfter
                        End If

                        NewOrderList.Add(ThisNewOrder.Key, ThisNewOrder)

                        If Region.HasCodeElements Then
                            Exit For
                        Else
                            Region.HasCodeElements = True
                            RegionList.SetByIndex(p, Region)
                            Exit For
                        End If
                    End If
                End If
            Next

            'If here, the region is empty.
            If Not Region.HasCodeElements Then
                ' A region without members still keeps its marker text and the comments inside it,
                ' as an item of its own.
                ThisNewOrder = New CItem
                ThisNewOrder.Body = Region.TextBeforeStartLine & Environment.NewLine & _
                                        s1 & " " & Region.Name & Environment.NewLine & _
                                        Region.TextBeforeEndLine & Environment.NewLine & _
                                        s2 & Region.CommentsAfter
                ' The key starts with the region key, so the empty region is placed by that prefix
                ' like the region's members would be.
                ThisNewOrder.Key = Region.Key & "_"
                NewOrderList.Add(ThisNewOrder.Key, ThisNewOrder)
            End If
        Next
    Catch ex As Exception
        Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", ex)
    End Try
End Sub

Private Sub SortCodeEL_Step5_DeleteCodeElsInOldOrder(ByVal tdX As TextDocument, _
                         ByVal OldOrderList As SortedList)
    Dim LoopVar As Integer 'For cycles and so on.
    Dim CurrItem As stItemToDelete
    Dim CodeStartPoint As EditPoint = tdX.CreateEditPoint(Nothing)
    Dim CodeEndPoint As EditPoint = tdX.CreateEditPoint(Nothing)

    Try
        For LoopVar = OldOrderList.Count - 1 To 0 Step -1
            CurrItem = CType(OldOrderList.GetByIndex(LoopVar), stItemToDelete)

            CodeStartPoint.StartOfDocument()
            CodeStartPoint.MoveToLineAndOffset(CurrItem.StartLine, 1)
            CodeStartPoint.StartOfLine()
            CodeEndPoint.StartOfDocument()

            Try
                ' A range ending on the last document line has no following line to move to, so
                ' one newline is appended and the move is retried.
                CodeEndPoint.MoveToLineAndOffset(CurrItem.EndLine + 1, 1)
            Catch
                Dim ep As EditPoint
                ep = CodeStartPoint.CreateEditPoint
                ep.EndOfDocument()
                ep.Insert(Environment.NewLine)
                CodeEndPoint.StartOfDocument()
                CodeEndPoint.MoveToLineAndOffset(CurrItem.EndLine + 1, 1)
            End Try

            CodeEndPoint.StartOfLine()

            ' Deleting from the start of StartLine to the start of the line after EndLine removes
            ' the range including its final line break.
            CodeStartPoint.Delete(CodeEndPoint)
        Next
    Catch ex As Exception
        Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", ex)
    End Try
End Sub

''' <summary>
''' Joins the Bodies in NewOrderList order, each followed by a newline, and inserts the text at the
''' line where the first deleted range began; that range may be a member or a region marker.
''' </summary>
Private Sub SortCodeEL_Step6_AddCodeElsInNewOrder(ByVal tdX As TextDocument, _
                         ByVal CodeEl As CodeElement, _
                         ByVal NewOrderList As SortedList, _
                         ByVal OldOrderList As SortedList)
    Dim cloop As Integer 'For cycles and so on.
    Dim s As String = ""
    Dim stI As CItem
    Dim nStartLine As Integer
    Dim epStart As EditPoint
    Dim epStartInsert As EditPoint

    If CodeEl Is Nothing = False Then
        epStart = Get_StartPoint(CodeEl, Me.m_LanguageType)
        epStartInsert = Get_StartPoint(CodeEl, Me.m_LanguageType)
    Else
        epStart = tdX.StartPoint.CreateEditPoint
        epStartInsert = tdX.StartPoint.CreateEditPoint
    End If

    'We now have to place all of the elements in the new order starting at the point where we deleted them.
    For cloop = 0 To NewOrderList.Count - 1
        stI = CType(NewOrderList.GetByIndex(cloop), CItem)

        s = s & stI.Body & Environment.NewLine
    Next

    ' OldOrderList is keyed by start line, so index 0 is the topmost deleted range.
    With CType(OldOrderList.GetByIndex(0), stItemToDelete)
        nStartLine = .StartLine
    End With

    With epStartInsert
        .StartOfDocument()

        ' If the start line is now past the end of the document, a newline is appended so the move
        ' can succeed.
        Try
            .MoveToLineAndOffset(nStartLine, 1)
        Catch
            Dim ep As EditPoint
            ep = epStart.CreateEditPoint
            ep.EndOfDocument()
            ep.Insert(Environment.NewLine)
            .StartOfDocument()
            .MoveToLineAndOffset(nStartLine, 1)
        End Try

        .StartOfLine()
        .Insert(s)
    End With

    If CodeEl Is Nothing Then
        If Me.m_LanguageType = ELanguageType.eltVBasic Then
            epStart.SmartFormat(epStartInsert)
        End If
    End If

End Sub

''' <summary>
''' True as soon as one element of a sortable kind exists; namespaces count because their members
''' are sorted through SortDocumentItem.
''' </summary>
Private Function HasProperCEToSort(ceXs As CodeElements) As Boolean
    Dim ce As CodeElement

    HasProperCEToSort = False

    For Each ce In ceXs
        Select Case ce.Kind
            Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementFunction, _
                 vsCMElement.vsCMElementVariable, vsCMElement.vsCMElementProperty, _
                 vsCMElement.vsCMElementNamespace, vsCMElement.vsCMElementInterface, _
                 vsCMElement.vsCMElementDelegate, vsCMElement.vsCMElementEnum, _
                 vsCMElement.vsCMElementStruct, vsCMElement.vsCMElementEventsDeclaration, _
                 vsCMElement.vsCMElementDeclareDecl, vsCMElement.vsCMElementEvent

                HasProperCEToSort = True
                Exit For
        End Select
    Next
End Function

''' <summary>
''' Sorts the top-level elements of a whole document and then descends into each namespace, class,
''' module and interface. It checks that the document can be edited and that it contains at least
''' one element of a sortable kind before changing anything.
''' </summary>
Private Sub SortDocument(ByVal tdX As TextDocument, _
                         Optional ByVal NoStatusToPane As Boolean = False)
    Dim RegionList As SortedList 'List of regions in a module/class.
    Dim OldOrderList As SortedList 'List of code elements whose order should be changed (in order of old position).
    Dim Directives As SortedList
    Dim NewOrderList As SortedList 'List of code elements in new order AFTER ALL operations have been performed.

    Dim LevelsOfRegions As Integer  'Will contain the number of nested regions.
    Dim cesX As EnvDTE.CodeElements
    Dim myCIC As System.Collections.CaseInsensitiveComparer
    Dim myCSC As CaseSensitiveComparer

    Dim bCanSort As Boolean = False

    Try
        ' If editing is not possible a message box is shown and the document is skipped; an
        ' exception from the check skips it silently.
        If Not Utility.IdeSupport.InsureDocumentIsModifiable(CType(tdX.DTE, DTE2), tdX.Parent) Then
            MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, S_APP_NAME)
            Exit Sub
        End If

        bCanSort = True

    Catch ex As Exception
        Exit Sub
    End Try

    ' The next operations are done on the document level
    ' not on the individual element level

    If bCanSort Then
        Try
            ' The code model elements come from the project item; documents without one are
            ' skipped.
            cesX = tdX.Parent.ProjectItem.FileCodeModel.CodeElements
        Catch ex As Exception
            Exit Sub
        End Try

        If cesX.Count > 0 Then

            ' We have to check whether there is any code element that can be treated
            If HasProperCEToSort(cesX) Then


            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        Try
            'Create a case-insensitive comparer by default.
            myCIC = New System.Collections.CaseInsensitiveComparer()
            myCSC = New CaseSensitiveComparer()

            'Construct the list of code elements sorted properly.
            If m_SortSettings.SignatureIsCaseSensitive Then
                NewOrderList = New SortedList(myCSC)
            Else
                NewOrderList = New SortedList(myCIC)
            End If

            OldOrderList = New SortedList
            RegionList = New SortedList

            Directives = New SortedList

            ' m_iFirstLine must be set before Step1 and Step2, which leave everything above it in
            ' place, and it stays set for the nested sorts started below.
            m_iFirstLine = GetFirstMinimalLine(cesX)
            SortCodeEL_Step0_BuildDirectiveList(tdX, Nothing, Directives)

            SortCodeEL_Step1_BuildCodeElList(cesX, False, Directives, NewOrderList, OldOrderList)
            If OldOrderList.Count > 0 Then

                LevelsOfRegions = SortCodeEL_Step2_BuildRegionList(tdX, Nothing, RegionList, NewOrderList, OldOrderList, Directives)
                SortCodeEL_Step3_ModifyCodeElKeys(RegionList, NewOrderList, LevelsOfRegions)
                SortCodeEL_Step4_AddRegionsToCodeEls(RegionList, NewOrderList)
                SortCodeEL_Step5_DeleteCodeElsInOldOrder(tdX, OldOrderList)
                SortCodeEL_Step6_AddCodeElsInNewOrder(tdX, Nothing, NewOrderList, OldOrderList)
            End If

            NewOrderList = Nothing
            OldOrderList = Nothing
            RegionList = Nothing
            Directives = Nothing
            myCSC = Nothing
            myCIC = Nothing

            Dim ce As CodeElement

            ' WE GO DOWN AFTER SORTING FOR THE NEW MODIFIED ELEMENTS
            For Each ce In cesX
                ' Only containers are visited again; their own members are sorted by SortCodeEL
                ' through SortDocumentItem.
                If ce.Kind = vsCMElement.vsCMElementNamespace Or _
                   ce.Kind = vsCMElement.vsCMElementClass Or _
                   ce.Kind = vsCMElement.vsCMElementModule Or _
                   ce.Kind = vsCMElement.vsCMElementInterface Then

                    SortDocumentItem(ce, tdX)
                End If
            Next

        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", ex)
        Finally
            NewOrderList = Nothing
            OldOrderList = Nothing
            RegionList = Nothing
            Directives = Nothing
            myCSC = Nothing
            myCIC = Nothing
        End Try

        ' The single-document scope passes true, so only project and solution runs list each
        ' sorted document in the output pane.
        If NoStatusToPane = False Then
            m_owPane.AddLine("Sorted members in document: " & m_oSuppUtil.GetStatusName(tdX.Parent.ProjectItem), True)
        End If
    End If

End Sub

''' <summary>
''' Returns the top line, including leading comments, of the first element that may be sorted at
''' document level; 0 when there is none, the language is neither Visual Basic nor C#, or reading
''' the code model fails.
''' </summary>
Private Function GetFirstMinimalLine(ByVal ceXs As CodeElements) As Integer
    Dim ce As CodeElement
    Dim ep As EditPoint = Nothing
    Dim FirstLine As Integer = 0


    Try
        For Each ce In ceXs
            If CanSortCodeElement(ce, False) Then
                If Me.m_LanguageType = ELanguageType.eltVBasic Then
                    ep = Get_StartPoint(ce, ELanguageType.eltVBasic)
                    VBGetFirstLine(ep)
                    FirstLine = ep.Line
                    GoTo f_FOUND
                ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
                    ep = Get_StartPoint(ce, ELanguageType.eltCSharp)
                    CSGetFirstLine(ep)
                    FirstLine = ep.Line
                    GoTo f_FOUND
                Else
                    FirstLine = 0
                    GoTo f_FOUND
                End If
            End If
        Next
f_FOUND:
        GetFirstMinimalLine = FirstLine
    Catch
        GetFirstMinimalLine = 0
    End Try
End Function

''' <summary>
''' Sends classes, modules and interfaces to SortCodeEL with the modifiability check on, and walks
''' namespaces member by member so types nested in namespaces at any depth are reached. Other kinds
''' are ignored.
''' </summary>
Private Sub SortDocumentItem(ByVal ceX As CodeElement, _
                             ByVal tdX As TextDocument)
    Dim ce As CodeElement

    If ceX Is Nothing Then Exit Sub

    Select Case ceX.Kind
        Case vsCMElement.vsCMElementModule, vsCMElement.vsCMElementClass, _
             vsCMElement.vsCMElementInterface
            SortCodeEL(ceX, tdX, , True)
        Case vsCMElement.vsCMElementNamespace
            With CType(ceX, CodeNamespace)
                Dim ces As System.Collections.IEnumerator

                Try
                    ' A namespace whose members cannot be enumerated is skipped instead of
                    ' stopping the document.
                    ces = .Members.GetEnumerator
                Catch ex As System.Runtime.InteropServices.COMException
                    ces = Nothing
                End Try

                If Not ces Is Nothing Then
                    ces.Reset()

                    While ces.MoveNext
                        ce = CType(ces.Current, CodeElement)
                        SortDocumentItem(ce, tdX)
                    End While
                End If
            End With
    End Select
End Sub

''' <summary>
''' Both listed kinds go straight to their items; for any other kind the project's language is tried
''' first, errors ignored. SortProjectItem sets m_LanguageType per item anyway.
''' </summary>
Private Sub SortProject(ByVal prjX As Project)
    If m_bOperationStopped Then Exit Sub

    If prjX Is Nothing Then Exit Sub

    If prjX.Kind.Equals("{66A26720-8FB5-11D2-AA7E-00C04F688DDE}") Then
        SortProjectItems(prjX.ProjectItems)
    ElseIf prjX.Kind.Equals("{E24C65DC-7377-472b-9ABA-BC803B73C61A}") Then
        SortProjectItems(prjX.ProjectItems)
    Else
        Try
            m_LanguageType = GetLanguageType(prjX.CodeModel.Language)
        Catch
        End Try

        SortProjectItems(prjX.ProjectItems)
    End If
End Sub

'SortProject and SortProjectItems work in a recursive way:
' SortProject calls SortProjectItems that in turn calls
' SortProject that in turn calls SortProjectItems etc.
Private Sub SortProjectItem(ByVal piX As ProjectItem)
    ' Checked before each item so a stop request ends the run between documents, never inside one.
    If Utils.IsOperationStopRequested Then
        m_bOperationStopped = True
        Exit Sub
    End If

    Dim oW As Window = Nothing
    Dim ItemDoc As EnvDTE.Document = Nothing 'Will contain the current document.
    Dim tbeTextDocument As EnvDTE.TextDocument = Nothing 'Will contain the text document.
    Dim oWNewlyOpened As Boolean = False
    Dim ItemDocNewlyOpened As Boolean = False

    Dim sLang As String

    piX.Name.Trim()

    If piX Is Nothing Then Exit Sub

    sLang = GetProjectItemLanguage(piX)
    ' The shared m_LanguageType is set per item, since SortDocument and its helpers read it rather
    ' than taking a parameter.
    m_LanguageType = GetLanguageType(sLang)

    If m_LanguageType = ELanguageType.eltOther Then Exit Sub

    ' Is It OPEN?

    Try
        ItemDoc = piX.Document
    Catch
    End Try


    ' An item already open uses its existing document; otherwise it is opened, and the flags
    ' record what this method opened so it can close it again.
    If Not ItemDoc Is Nothing Then
        tbeTextDocument = CType(ItemDoc.Object("TextDocument"), EnvDTE.TextDocument)

        If tbeTextDocument Is Nothing Then
            Try
                oW = piX.Open("{7651A701-06E5-11D1-8EBD-00A0C90F26EA}") ' Activated by default
                tbeTextDocument = CType(oW.Document.Object("TextDocument"), EnvDTE.TextDocument)
                oWNewlyOpened = oW Is Nothing = False
            Catch
                tbeTextDocument = Nothing
            End Try
        End If

    Else
        Try
            oW = piX.Open("{7651A701-06E5-11D1-8EBD-00A0C90F26EA}")
            ItemDoc = piX.Document
            tbeTextDocument = CType(ItemDoc.Object("TextDocument"), EnvDTE.TextDocument)
            ItemDocNewlyOpened = ItemDoc Is Nothing = False
        Catch
            tbeTextDocument = Nothing
        End Try
    End If

    ' oTextDocument object is loaded here
    If Not tbeTextDocument Is Nothing Then
        Dim ds As New CDTESupport

        ' Only documents with a recognised language that are not in the user's exception list are
        ' sorted.
        If ds.DocumentLanguage(tbeTextDocument.Parent, , True).Length > 0 AndAlso _
          Not m_oPI.IsExceptedProjectItem(piX, oAppSettings_HKCU) Then
            SortDocument(tbeTextDocument)
        End If

        ' Changed documents in windows that are not visible are kept open and collected so they
        ' can be shown at the end; unchanged documents this method opened are closed without
        ' saving.
        If tbeTextDocument.Parent.ProjectItem.IsDirty Then
            If Not oW Is Nothing Then
                If oW.Visible = False Then
                    m_OpenDocs.Add(piX)
                End If
            End If
        Else
            If oWNewlyOpened Then
                oW.Close(vsSaveChanges.vsSaveChangesNo)
            End If

            If ItemDocNewlyOpened Then
                ItemDoc.Close(vsSaveChanges.vsSaveChangesNo)
            End If
        End If
    Else
        If oWNewlyOpened Then
            oW.Close(vsSaveChanges.vsSaveChangesNo)
        End If

        If ItemDocNewlyOpened Then
            ItemDoc.Close(vsSaveChanges.vsSaveChangesNo)
        End If
    End If

End Sub

''' <summary>
''' Visits every item of a collection: sub-projects go through SortProject, other items first have
''' their children sorted, then the item itself is counted for progress and sorted. The stop flag is
''' checked after each step.
''' </summary>
Private Sub SortProjectItems(ByVal piXs As ProjectItems)
    ' Under On Error Resume Next a failing statement is skipped and execution continues with the
    ' next one.
    On Error Resume Next

    If m_bOperationStopped Then Exit Sub

    If piXs Is Nothing Then Exit Sub

    Dim piX As ProjectItem
    Dim pisX As ProjectItems

    For cloop As Integer = 1 To piXs.Count
        ' Resetting first matters: if Item throws, piX stays Nothing and the item is skipped
        ' instead of reusing the previous one.
        piX = Nothing

        piX = piXs.Item(cloop)

        If piX Is Nothing = False Then
            If Not piX.SubProject Is Nothing Then
                SortProject(piX.SubProject)
                If m_bOperationStopped Then Exit Sub
            Else
                ' Children are visited only when the item reports this collection as its parent,
                ' the same rule CountProjectItems uses.
                If piX.Collection Is piXs Then
                    pisX = Nothing
                    pisX = piX.ProjectItems

                    If pisX Is Nothing = False Then
                        If pisX.Count > 0 Then
                            SortProjectItems(pisX)
                        End If

                        If m_bOperationStopped Then Exit Sub
                    End If
                End If

                ProgressCurrent += 1
                Dim ProjectName As String = "?"

                ' If reading the name fails, ProjectName keeps "?" because the failing assignment
                ' is skipped.
                ProjectName = piX.ContainingProject.Name

                ' Shows the current item against the total from CountProject or CountSolution.
                m_dteMain.StatusBar.Progress(True, "Sorting (press <Ctrl+C> to cancel) " & _
                                                   ProjectName & "." & _
                                                   piX.Name, _
                                                   ProgressCurrent, _
                                                   ProgressTotal)
                SortProjectItem(piX)

                If m_bOperationStopped Then Exit Sub
            End If
        End If
    Next
End Sub

''' <summary>
''' Sorts each top-level project in turn and returns as soon as a stop has been requested.
''' </summary>
Private Sub SortSolution()
    Dim prjX As EnvDTE.Project
    Dim prjsX As EnvDTE.Projects = m_dteMain.Solution.Projects

    For Each prjX In prjsX
        SortProject(prjX)
        If m_bOperationStopped Then Exit Sub
    Next
End Sub

''' <summary>
''' Returns the language identifier from the item's code model; errors are skipped, leaving an empty
''' result. Web site items without a code model fall back to the file extension, ".vb" or ".cs", and
''' return the identifiers GetLanguageType maps to Visual Basic and C#.
''' </summary>
Private Function GetProjectItemLanguage(ByVal piX As ProjectItem) As String
    On Error Resume Next

    Dim s As String
    Dim ws As VsWebSite.VSWebProjectItem

    s = piX.FileCodeModel.Language

    ' The fallback applies only when no language was found and the item has no code model at all.
    If Len(s) = 0 And piX.FileCodeModel Is Nothing Then
        ws = CType(piX.Object, VsWebSite.VSWebProjectItem)

        If Not ws Is Nothing Then
            ws = Nothing
            Dim sItemName As String = ""

            sItemName = piX.Name.ToLower

            If sItemName.EndsWith(".vb") Then
                s = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
            ElseIf sItemName.EndsWith(".cs") Then
                s = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
            End If
        End If
    End If

    GetProjectItemLanguage = s
End Function

'Move the end point of a code element past the lines continued with a line-continuation character.
Private Sub VBGetEndLine(ByRef epX As EditPoint)
    Dim bCom As Boolean
    Dim upd As String = ""
    Dim nStartLine As Integer
    nStartLine = epX.Line
    bCom = True

    Do While bCom
        With epX
            upd = .GetLines(.Line, .Line + 1)

            If (IsCommentLine(upd, Me.m_LanguageType)) Or (upd.Trim.Length = 0) Or
                    Right(upd.Trim, 2).Equals(" _") = False Then
                bCom = False
            Else
                .LineDown()
            End If
        End With
    Loop
End Sub
'Move the start point of the code element to the top of the comment above it.
Private Sub VBGetFirstLine(ByRef epX As EditPoint)
    Dim upd As String = ""
    Dim bCom As Boolean

    If epX.Line > 1 Then
        bCom = True

        Do While bCom
            With epX
                If .Line = 1 Then
                    bCom = False
                Else
                    .LineUp()
                    upd = .GetLines(.Line, .Line + 1)

                    If (IsCommentLine(upd, Me.m_LanguageType)) Or (upd.Trim.Length = 0) Then
                    Else
                        .LineDown()
                        bCom = False
                    End If
                End If
            End With
        Loop

        ' Each line above that ends with a continuation belongs to the same statement; the final
        ' LineDown undoes the last step, which landed on a line without " _".
        Do
            If epX.Line = 1 Then Exit Sub
            epX.LineUp()

            With epX
                upd = .GetLines(.Line, epX.Line + 1).Trim
            End With
        Loop While ((upd.Length > 2) AndAlso Right(upd, 2).Equals(" _"))

        epX.LineDown()
    End If
End Sub

#End Region

End Class
