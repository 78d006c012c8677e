Option Strict Off
Option Explicit On

Imports EnvDTE
Imports CyvaTor
Imports AxCsFormatterNet2K5
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility

''' <summary>
''' Holds the IDE, settings and database handles given to the constructor. Only GetOptions and
''' GetProjectItemLanguage are public, and GetOptions clears the per-run state in its Finally block,
''' so the same instance can run again.
''' </summary>
Public Class CSortProcedures

  '// ****************************************************************************************
  '// Types, Constants, Enums
  '// ****************************************************************************************
  Private Structure stItemToDelete
    ''' <summary>
    ''' An inclusive line range to remove from the document. OldOrderList holds one of these for
    ''' each collected member and for each region directive block, keyed by the integer StartLine.
    ''' </summary>
    Public StartLine, EndLine As Integer
  End Structure

  ''' <summary>
  ''' One open #Region while Step2 scans. It holds the hierarchical key from CRegionKeys, the text
  ''' after the directive, the directive's own line, and how many comment or blank lines sit
  ''' attached above it.
  ''' </summary>
  Private Structure stRegionStack
    Public Key As String
    Public Name As String
    Public Line As Integer
    Public LinesBefore As Integer
  End Structure

  ''' <summary>
  ''' A closed region as Step2 records it: both directive lines, the attached text above each one,
  ''' and the trailing comment on the end line. HasCodeElements is set by Step4 once some member
  ''' carries this region's directives; otherwise a placeholder item is made.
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
  ''' Rank tables for one language. Keys are two-digit ranks such as "00", values are type or scope
  ''' names, and each table also has a "z" entry so unknown names can map to "z".
  ''' </summary>
  Private Structure stLanguageSettings
    Public TypesSList As SortedList
    Public ScopesSList As SortedList
  End Structure

  ''' <summary>
  ''' Settings for one run. SortOrder is a string made of the letters S_SCOPE, S_TYPE and
  ''' S_SIGNATURE, which CItem.GetKey reads from left to right. Only the lists of languages actually
  ''' loaded are filled.
  ''' </summary>
  Private Structure stSortSettings
    Public SignatureIsAscending As Boolean
    Public SignatureIsCaseSensitive As Boolean
    Public SortOrder As String
    Public SortScope As CyvaTor.ScopeCombo
    Public RegionsAtEnd As Boolean
    Public SortInsideRegions As Boolean
    Public VBSettings As stLanguageSettings
    Public CSSettings As stLanguageSettings
  End Structure

  ''' <summary>
  ''' A conditional block found by Step0. StartLine includes any comment lines attached above the
  ''' opening directive, and Key is that start line written as text.
  ''' </summary>
  Private Structure stDirective
    Public Key As String
    Public StartLine As Integer
    Public EndLine As Integer
    Public Body As String
  End Structure

  ''' <summary>
  ''' Step2 uses this to remember whether the last region directive opened or closed a region. That
  ''' decides whether the next #Region nests one level deeper or becomes a sibling at the current
  ''' depth.
  ''' </summary>
  Private Enum eeRegion
    Region_Begin = 0
    Region_End = 1
  End Enum

  Private Class CaseSensitiveComparer
    Implements IComparer

    ''' <summary>
    ''' Comparer.Default compares strings by the current culture with case, so keys such as "_foo"
    ''' and "_Foo" stay distinct in a SortedList instead of colliding.
    ''' </summary>
    Public Overridable Function [Compare](ByVal x As Object, ByVal y As Object) As Int32 Implements IComparer.Compare
      Return System.Collections.Comparer.Default.Compare(x, y)
    End Function

  End Class

#Region "CItem"
  ''' <summary>
  ''' One sortable member: its inclusive line range, the text of those lines, a sort key built from
  ''' name, signature, scope and type in SortOrder sequence, and a SecondKey that preserves the
  ''' original line order.
  ''' </summary>
  Private Class CItem

    Private m_CE As EnvDTE.CodeElement
    Private m_LineStart As Integer
    Private m_LineEnd As Integer
    ''' <summary>
    ''' A copy of the run settings. GetScopeKey and GetTypeKey look names up in its rank tables by
    ''' value to get the two-digit rank keys.
    ''' </summary>
    Private m_SortSettings As stSortSettings
    Private m_LanguageType As SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType

    Private m_Name As String = ""
    Private m_Scope As String = ""
    Private m_Type As String = ""
    Private m_Signature As String = ""
    Private m_Key As String = ""
    Private m_SecondKey As String = ""
    Private m_Body As String = ""

    ''' <summary>
    ''' Leaves every field at its default. Step4 uses this to build placeholder items for empty
    ''' regions, which only ever get Body and Key assigned.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal ceX As CodeElement, ByVal iStart As Integer, ByVal iEnd As Integer, ByVal SortSettings As stSortSettings, ByVal LanguageType As SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType)
      m_CE = ceX
      m_LineStart = iStart
      m_LineEnd = iEnd
      m_SortSettings = SortSettings
      m_LanguageType = LanguageType
      m_Name = ""
      m_Signature = ""
      m_Type = ""
      ' A member whose field reading throws before any case assigns m_Scope keeps this lowercase
      ' default inside its key.
      m_Scope = "public"
      m_Key = ""
      m_SecondKey = ""
      m_Body = ""
    End Sub

    ''' <summary>
    ''' Reads kind-specific data from the code element and turns type and scope into rank keys, then
    ''' builds m_Key and m_Body. Step1 calls this right after construction and before reading Key or
    ''' Body.
    ''' </summary>
    Public Sub GetSortFields()
      Dim IsViz As Boolean = (m_LanguageType = Globals.ELanguageType.eltVBasic)

      m_Name = m_CE.Name
      ' Code model exceptions are swallowed here, so GetKey and GetBody below still run with
      ' whatever fields were already set.
      Try
        Select Case m_CE.Kind '// enumeration

          Case vsCMElement.vsCMElementFunction
            Dim F As CodeFunction = m_CE
            If m_LanguageType = Globals.ELanguageType.eltVBasic Then
              ' Operators all share one name, so the unique-signature prototype replaces the name
              ' and the signature is forced to a single blank. This keeps overloaded operators
              ' apart in the key.
              If F.FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                m_Name = F.Prototype(vsCMPrototype.vsCMPrototypeUniqueSignature).ToString
                m_Signature = " "
              Else
                ' For ordinary methods the signature key combines the parameter types and the
                ' return type, so overloads with the same name get different keys.
                m_Signature = GetSignatureKey(F.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).ToString, F.Prototype(vsCMPrototype.vsCMPrototypeType).ToString)
              End If
              If F.FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                m_Type = GetTypeKey("Operator")
                m_Signature = " "
              ElseIf F.FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                m_Type = GetTypeKey("Constructor")
              ElseIf Globals.Utils.IsVBAPIDeclaration(F) Then
                m_Type = GetTypeKey("API Declaration")
              Else
                m_Type = GetTypeKey("Method")
              End If
            ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
              If F.FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                m_Name = F.Prototype(vsCMPrototype.vsCMPrototypeUniqueSignature).ToString
                m_Signature = " "
              Else
                m_Signature = GetSignatureKey(F.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).ToString, F.Prototype(vsCMPrototype.vsCMPrototypeType).ToString)
              End If
              If F.FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                m_Type = GetTypeKey("constructor")
              ElseIf F.FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                m_Type = GetTypeKey("operator")
              ElseIf Globals.Utils.IsCSAPIDeclaration(F) Then
                m_Type = GetTypeKey("API declaration")
              Else
                m_Type = GetTypeKey("method")
              End If
            End If
            ' Every branch above ends with the member's access level turned into a scope rank key.
            m_Scope = GetScopeKey(F.Access)

          Case vsCMElement.vsCMElementProperty
            Dim P As CodeProperty = m_CE
            m_Signature = GetSignatureKey(P.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).ToString, P.Prototype(vsCMPrototype.vsCMPrototypeType).ToString)
            ' The name strings passed here must match ImplicitTypesList exactly (capitalised for
            ' VB, lowercase for C#), because GetTypeKey finds the rank by value.
            m_Type = GetTypeKey(IIf(IsViz, "Property", "property"))
            m_Scope = GetScopeKey(P.Access)

          Case vsCMElement.vsCMElementClass
            Dim C As CodeClass = m_CE
            m_Signature = ""
            m_Type = GetTypeKey(IIf(IsViz, "Class", "class"))
            m_Scope = GetScopeKey(C.Access)

          Case vsCMElement.vsCMElementDelegate
            Dim D As CodeDelegate = m_CE
            m_Signature = ""
            m_Type = GetTypeKey(IIf(IsViz, "Delegate", "delegate"))
            m_Scope = GetScopeKey(D.Access)

          Case vsCMElement.vsCMElementInterface
            Dim I As CodeInterface = m_CE
            m_Signature = ""
            m_Type = GetTypeKey(IIf(IsViz, "Interface", "interface"))
            m_Scope = GetScopeKey(I.Access)

          Case vsCMElement.vsCMElementEnum
            Dim E As CodeEnum = m_CE
            m_Signature = ""
            m_Type = GetTypeKey(IIf(IsViz, "Enum", "enum"))
            m_Scope = GetScopeKey(E.Access)

          Case vsCMElement.vsCMElementStruct
            Dim S As CodeStruct = m_CE
            m_Signature = ""
            m_Type = GetTypeKey(IIf(IsViz, "Structure", "struct"))
            m_Scope = GetScopeKey(S.Access)

          ' No access level is read for events, so they always rank as public.
          Case vsCMElement.vsCMElementEventsDeclaration, vsCMElement.vsCMElementEvent
            m_Signature = ""
            m_Type = GetTypeKey(IIf(IsViz, "Event", "event"))
            m_Scope = GetScopeKey(vsCMAccess.vsCMAccessPublic)

          Case vsCMElement.vsCMElementVariable
            Dim V As CodeVariable = m_CE
            m_Signature = ""
            m_Scope = GetScopeKey(V.Access)
            ' Constants and fields share one element kind and are told apart by IsConstant, each
            ' taking its own type rank.
            If V.IsConstant Then
              m_Type = GetTypeKey(IIf(IsViz, "Constant", "constant"))
            Else
              m_Type = GetTypeKey(IIf(IsViz, "Variable", "variable"))
            End If

          ' Declare statements reported under their own kind are ranked as "API Declaration", with
          ' a signature key like any other method.
          Case vsCMElement.vsCMElementDeclareDecl
            Dim FAPI As CodeFunction = m_CE
            m_Signature = GetSignatureKey(FAPI.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).ToString, FAPI.Prototype(vsCMPrototype.vsCMPrototypeType).ToString)
            m_Type = GetTypeKey("API Declaration")
            m_Scope = GetScopeKey(FAPI.Access)

          Case Else
            m_Signature = ""
            m_Type = ""
            m_Scope = ""

        End Select
      Catch ex As Exception

      End Try

      ' The key is built after the Try block, so members whose fields partly failed still get a
      ' key and still take part in the sort.
      m_Key = GetKey()
      m_Body = GetBody()

    End Sub

    Private Function GetBody() As String
      Dim ep As EditPoint
      Dim sBody As String = ""
      ep = m_CE.StartPoint.CreateEditPoint()
      ep.MoveToLineAndOffset(m_LineStart, 1)
      ep.StartOfLine()
      sBody = ep.GetLines(m_LineStart, m_LineEnd + 1)
      Return sBody
    End Function

    Private Function GetKey() As String
      '// *************************************************************
      '// Order:
      '// Name
      '// Signature
      '// (Scope) 
      '// Type
      '// *************************************************************
      Dim b As Boolean = True
      Dim sKey As String = ""
      ' An empty SortOrder gives name and signature only. For example, Foo with signature
      ' "integer_string" gives "Foo_integer_string".
      If m_SortSettings.SortOrder.Length = 0 Then
        sKey = m_Name & "_" & m_Signature
        Return sKey
      End If

      Dim i As Integer
      Dim s As String
      ' Each letter appends one part. With the default "STN", scope rank "00", type rank "08",
      ' name Foo and signature "integer_" give "_00_08_Foo_integer_". Letters other than S, T and
      ' N are ignored.
      For i = 0 To m_SortSettings.SortOrder.Length - 1
        s = m_SortSettings.SortOrder.Substring(i, 1)
        Select Case s
          Case S_SIGNATURE
            sKey &= "_" & m_Name & "_" & m_Signature
            b = False
          Case S_SCOPE
            sKey &= "_" & m_Scope
          Case S_TYPE
            sKey &= "_" & m_Type
        End Select
      Next
      ' If SortOrder has no "N", name and signature are still appended at the end, so members with
      ' equal scope and type stay distinct and ordered by name.
      If b Then
        sKey &= "_" & m_Name & "_" & m_Signature
      End If

      Return sKey
    End Function

    ''' <summary>
    ''' Turns a code model access value into its rank key from the current language's ScopesSList,
    ''' or "z" when the value cannot be ranked.
    ''' </summary>
    Private Function GetScopeKey(ByVal vsScope As EnvDTE.vsCMAccess) As String
      Dim sRet As String = ""
      Dim s As String = ""
      Dim LNG As Boolean = (m_LanguageType = Globals.ELanguageType.eltVBasic)

      Try
        Select Case vsScope
          Case vsCMAccess.vsCMAccessPublic
            s = IIf(LNG, "Public", "public")
          Case vsCMAccess.vsCMAccessProtected
            s = IIf(LNG, "Protected", "protected")
          Case vsCMAccess.vsCMAccessProject
            s = IIf(LNG, "Friend", "internal")
          Case vsCMAccess.vsCMAccessProjectOrProtected
            s = IIf(LNG, "Protected Friend", "protected internal")
          Case vsCMAccess.vsCMAccessPrivate
            s = IIf(LNG, "Private", "private")
          Case Else
            ' Unknown access values become "z". Both scope tables carry "z" as key and value, so
            ' the lookup below returns "z" for them.
            s = "z"
        End Select

        If m_LanguageType = Globals.ELanguageType.eltVBasic Then
          ' This is a reverse lookup: the index of the scope name among the values gives the rank
          ' key. With default settings "Private" is the fifth scope and maps to "04".
          sRet = m_SortSettings.VBSettings.ScopesSList.GetKey(m_SortSettings.VBSettings.ScopesSList.IndexOfValue(s))
        ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
          sRet = m_SortSettings.CSSettings.ScopesSList.GetKey(m_SortSettings.CSSettings.ScopesSList.IndexOfValue(s))
        End If
        sRet = sRet.Trim()

      Catch ex As Exception
        ' A name missing from the table makes IndexOfValue return -1 and GetKey throw, which lands
        ' here and ranks the member as "z".
        sRet = "z"
      End Try

      Return sRet
    End Function

    ''' <summary>
    ''' Reduces two prototype strings to a key part. For a parameter prototype such as "Foo(Integer,
    ''' String)", dropping the last character and taking the text after "(" gives "Integer_String".
    ''' The third space-separated word of the return-type prototype is then appended after an
    ''' underscore.
    ''' </summary>
    Private Function GetSignatureKey(ByVal SignaturePrototype As String, ByVal ReturnTypePrototype As String) As String
      '// *************************************************************
      '// Concat a signature string with a method/property prototype.
      '// *************************************************************
      Dim sSig As String = ""
      Dim sRetType As String = ""
      Dim sRet As String = ""
      Dim sResult As String()
      Dim sStringToSplit As String

      Dim sList As String()
      Dim sListToSplit As String

      Try
        sSig = SignaturePrototype.Trim
        ' Removes the closing parenthesis. A prototype without "(" leaves sResult with one
        ' element, so sResult(1) throws and the parameter part becomes empty.
        sSig = Left(sSig, sSig.Length - 1)
        sStringToSplit = ""
        sStringToSplit = sSig
        sResult = sStringToSplit.Split("("c)
        sSig = sResult(1)
        sSig = Replace(sSig, ", ", "_")
        sSig = sSig.Trim
      Catch x As Exception
        sSig = ""
      End Try

      Try
        sRetType = ReturnTypePrototype.Trim

        sListToSplit = ""
        sListToSplit = sRetType
        sList = sListToSplit.Split(" "c)
        ' The return type is taken as the third space-separated word. A prototype with fewer than
        ' three words throws and leaves the return-type part empty.
        sRetType = sList(2)
        sRetType = sRetType.Trim
      Catch x As Exception
        sRetType = ""
      End Try

      '// Signature
      '// Return Type
      sRet = sSig & "_" & sRetType

      ' When signatures are not case sensitive the whole part is lowercased, e.g.
      ' "Integer_String_Boolean" becomes "integer_string_boolean".
      If Not (m_SortSettings.SignatureIsCaseSensitive) Then
        sRet = sRet.ToLower()
      End If

      m_SortSettings.SignatureIsAscending = True

      Return sRet
    End Function

    ''' <summary>
    ''' Returns the two-digit rank of a type name. With default settings "Method" is the ninth type
    ''' and returns "08". For VB a name not in the table returns an empty rank.
    ''' </summary>
    Private Function GetTypeKey(ByVal sType As String) As String
      '// *************************************************************
      '// Return an index into the type order list
      '// *************************************************************

      If m_LanguageType = Globals.ELanguageType.eltVBasic Then
        Dim Idx As Integer = m_SortSettings.VBSettings.TypesSList.IndexOfValue(sType)
        If Idx >= 0 Then
          Return m_SortSettings.VBSettings.TypesSList.GetKey(Idx)
        End If

      ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
        Return m_SortSettings.CSSettings.TypesSList.GetKey(m_SortSettings.CSSettings.TypesSList.IndexOfValue(sType))

      End If
      Return ""

    End Function

    Public Property Body() As String
      Get
        Return m_Body
      End Get
      Set(ByVal Value As String)
        m_Body = Value
      End Set
    End Property

    Public Property Key() As String
      Get
        Return m_Key
      End Get
      Set(ByVal Value As String)
        m_Key = Value
      End Set
    End Property

    Public ReadOnly Property LineEnd() As Integer
      Get
        Return m_LineEnd
      End Get
    End Property

    Public ReadOnly Property LineStart() As Integer
      Get
        Return m_LineStart
      End Get
    End Property

    Public Property SecondKey() As String
      Get
        Return m_SecondKey
      End Get
      Set(ByVal Value As String)
        m_SecondKey = Value
      End Set
    End Property

  End Class
#End Region

  Private Class CRegionKeys
    '// -------------------------------------------------------------------------------------
    '// Class "CRegionKeys"
    '// 
    '// Calculate region keys of an any size. The size of a subkey is '3' byte.
    '// Each line has a key equivalent of a subkey 
    '// (an old behavior when regions didn't process).
    '// One region has normal key length of the subkey x2. 
    '// E.g.: empty region key equals '000000', but a normal line key is '000'.
    '// 
    '// Calculate region keys considering necessity of regions at the end of
    '// sorting lists or at the top of them.
    '// -------------------------------------------------------------------------------------
    Private m_Key, m_SubKey As String
    ''' <summary>
    ''' The cached lengths are refreshed by SetLengths after each change to m_Key. Delete and Inc
    ''' rely on them, so every mutator has to call it.
    ''' </summary>
    Private m_KeyLength, m_SubKeyLength As Integer
    Private m_RegionsAtEnd As Boolean

    ''' <summary>
    ''' Starts at depth one with key "000". The first Inc turns it into "001", so region keys start
    ''' at "001".
    ''' </summary>
    Public Sub New(ByVal RegionsAtEnd As Boolean)
      MyBase.New()
      m_Key = ""
      m_SubKey = ""
      m_RegionsAtEnd = RegionsAtEnd
      m_SubKey = "000"
      m_Key = m_SubKey
      Me.SetLengths()
    End Sub

    Public Sub New(ByVal RegionsAtEnd As Boolean, ByVal sSubKey As String)
      MyBase.New()
      m_Key = ""
      m_SubKey = ""
      m_RegionsAtEnd = RegionsAtEnd
      m_SubKey = sSubKey
      m_Key = m_SubKey
      Me.SetLengths()
    End Sub

    ''' <summary>
    ''' Goes one level deeper by appending a subkey. For example, "001" becomes "001000", and the
    ''' next Inc makes it "001001".
    ''' </summary>
    Public Sub Add()
      m_Key &= m_SubKey
      Me.SetLengths()
    End Sub

    Public Sub Delete()
      ' Drops the last subkey to go back one level. For example, "001002" becomes "001".
      m_Key = Left(m_Key, m_KeyLength - m_SubKeyLength)
      Me.SetLengths()
    End Sub

    ''' <summary>
    ''' Returns n copies of the subkey; n = 2 gives "000000". An n below 1 still returns one subkey.
    ''' Step3 uses the length of the result as the width of every region prefix.
    ''' </summary>
    Public Function EmptyKey(Optional ByVal n As Integer = 1) As String
      Dim sKey As String = ""
      Dim i As Integer

      If n < 1 Then
        Return m_SubKey
      End If

      For i = 1 To n
        sKey &= m_SubKey
      Next

      Return sKey
    End Function

    Public Sub Inc()
      Dim iInt As Integer
      Dim sKey As String = ""

      ' Increments the last subkey as a number and pads it back to subkey width. "001009" becomes
      ' "001010" because Right("000" & "10", 3) is "010". After "999" the counter wraps to "000".
      sKey = Right(m_Key, m_SubKeyLength)
      Me.Delete()
      iInt = Val(sKey)
      iInt = iInt + 1
      sKey = Right(m_SubKey & iInt.ToString, m_SubKeyLength)
      Me.Add(sKey)
    End Sub

    ''' <summary>
    ''' Gives the prefix for members outside every region. With RegionsAtEnd it is repeated subkeys.
    ''' Otherwise it is n blocks of nines, e.g. n = 2 gives "999999", which sorts after every region
    ''' prefix so unregioned members follow the regions.
    ''' </summary>
    Public Function MaxKey(Optional ByVal n As Integer = 1) As String
      '// Returns a maximal position key in the appropriate
      '// (beginning or ending) place.
      Dim sKey As String = ""
      Dim i As Integer
      Dim s As String = ""

      If m_RegionsAtEnd Then
        If n < 1 Then
          Return m_SubKey
        End If

        For i = 1 To n
          sKey &= m_SubKey
        Next
      Else
        For i = 1 To m_SubKeyLength
          s &= "9"
        Next

        If n < 1 Then
          Return s
        End If

        For i = 1 To n
          sKey &= s
        Next
      End If

      Return sKey
    End Function

    ''' <summary>
    ''' The private overload appends an already formatted subkey, so Inc can put back the
    ''' incremented value.
    ''' </summary>
    Private Sub Add(ByVal s As String)
      m_Key &= s
      Me.SetLengths()
    End Sub

    Private Sub SetLengths()
      m_SubKeyLength = m_SubKey.Length
      m_KeyLength = m_Key.Length
    End Sub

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

  End Class

  Private Class CSortSettings

    '// -------------------------------------------------------------------------------------
    '// class "CSortSettings"
    '// 
    '// reads options settings from the Windows registry
    '// -------------------------------------------------------------------------------------

    Private Const S_SORTPROC_REGKEY As String = "SortProcedures"
    Private Const S_VB_SORTER_REGKEY As String = "SortProcedures\VBasicSortOptions"
    Private Const S_CS_SORTER_REGKEY As String = "SortProcedures\CSharpSortOptions"

    ''' <summary>
    ''' The counts set how many Type_i and Scope_i registry values are read. The arrays below are
    ''' sized for thirteen types and five scopes per language.
    ''' </summary>
    Private Const CS_NoOfTYPES As Integer = 13
    Private Const VB_NoOfTYPES As Integer = 12
    Private Const NofSCOPES As Integer = 5

    Private Const MAX_NofTYPES As Integer = 13

    Private Const __VB As Integer = 0
    Private Const __CS As Integer = 1

    ''' <summary>
    ''' Row 0 is VB and row 1 is C#. A column index i - 1 pairs with the registry entry Type_i or
    ''' Scope_i, whose value is the rank that name gets.
    ''' </summary>
    Private ImplicitTypesList(1, 12) As String  '//A list of the implicit types. 1st dim: VB, CS ; 2nd dim: types
    Private ImplicitScopesList(1, 4) As String  '//A list of the implicit scopes. 1st dim: VB, CS ; 2nd dim: scopes
    Private LNG As Integer
    Private mm_LanguageType As SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType
    Private mm_oAppSettings_HKCU As CAppSettings

    ''' <summary>
    ''' Stores the settings source and picks the array row for the language. Languages other than VB
    ''' and C# set LNG to -1.
    ''' </summary>
    Public Sub New(ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal LanguageType As SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType)
      MyBase.New()
      Me.mm_oAppSettings_HKCU = AppSettings_HKCU
      mm_LanguageType = LanguageType

      If mm_LanguageType = Globals.ELanguageType.eltVBasic Then
        LNG = __VB
      ElseIf mm_LanguageType = Globals.ELanguageType.eltCSharp Then
        LNG = __CS
      Else
        LNG = -1
      End If

      ' These strings must equal the ones CItem.GetSortFields passes to GetTypeKey, because ranks
      ' are found by matching these values.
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


    ''' <summary>
    ''' Only the lists for the constructor's language are filled; the other language's lists stay
    ''' Nothing. GetOptions therefore merges two calls when a project may mix both languages.
    ''' </summary>
    Public Function GetSortSettings() As stSortSettings
      Dim sSortSettings As stSortSettings
      sSortSettings.SortScope = GetSortScope()
      sSortSettings.SortOrder = GetSortOrder()
      GetSignatureCriteria(sSortSettings.SignatureIsAscending, sSortSettings.SignatureIsCaseSensitive)

      '// Get orders of scopes and types for the current language.
      '// For VB.NET and C#.
      If mm_LanguageType = Globals.ELanguageType.eltVBasic Then
        sSortSettings.VBSettings.TypesSList = GetTypesOrder()
        sSortSettings.VBSettings.ScopesSList = GetScopesOrder()

      ElseIf mm_LanguageType = Globals.ELanguageType.eltCSharp Then
        sSortSettings.CSSettings.TypesSList = GetTypesOrder()
        sSortSettings.CSSettings.ScopesSList = GetScopesOrder()

      End If

      '// Read the "Region Info" section of the window "Sort Procedures".
      '// OptionPage "Sorting options & sorting order".
      GetRegionInfos(sSortSettings.RegionsAtEnd, sSortSettings.SortInsideRegions)

      Return sSortSettings
    End Function

    Private Sub GetRegionInfos(ByRef AreRegionsAtEnd As Boolean, ByRef ToSortInsideRegions As Boolean)
      ' The default 1 converts to True under Option Strict Off, so both region options are on
      ' unless the registry stores zero.
      AreRegionsAtEnd = mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "RegionsAtEnd", 1)
      ToSortInsideRegions = mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "SortInsideRegions", 1)
    End Sub

    Private Function GetScopesOrder() As SortedList
      Dim i As Integer
      Dim j As Integer
      Dim sReg As String = ""
      Dim ScopesSList As New SortedList

      If LNG = __VB Then
        sReg = S_VB_SORTER_REGKEY
      Else
        sReg = S_CS_SORTER_REGKEY
      End If

      ' Scope_i holds the rank of the i-th scope. With defaults Scope_3 is 3, which gives key "02"
      ' for "Friend". Two scopes stored with the same rank make Add throw on the duplicate key.
      For i = 1 To NofSCOPES
        j = CInt(mm_oAppSettings_HKCU.GetSetting(sReg, "Scope_" & i, i))
        ScopesSList.Add(MakeKey(j - 1), ImplicitScopesList(LNG, i - 1))
      Next
      ' The "z" entry lets GetScopeKey map unknown access values to "z" through the same reverse
      ' lookup.
      ScopesSList.Add("z", "z") '// *** default

      Return ScopesSList
    End Function

    Private Sub GetSignatureCriteria(ByRef IsSignatureAscending As Boolean, ByRef IsSignatureCaseSensitive As Boolean)
      '// *************************************************************
      '// "Descending": 0 - ascending signature order
      '// "CaseSensitive": 1 - case sensitive signature order
      '// *************************************************************
      IsSignatureAscending = CInt(mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "Descending", 0)) = 0
      IsSignatureCaseSensitive = CInt(mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "CaseSensitive", 1)) = 1
    End Sub

    Private Function GetSortOrder() As String
      ' The default "STN" orders keys by scope rank, then type rank, then name and signature.
      Return mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "SortOrder", "STN")
    End Function

    Private Function GetSortScope() As CyvaTor.ScopeCombo
      ' The scope kept from the last run; GetOptions reads the same setting directly before any
      ' language is known.
      Return mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "LastSortingScope", CyvaTor.ScopeCombo.eCurrentElement)
    End Function

    Private Function GetTypesOrder() As SortedList
      '// *************************************************************
      '// This function controls the valid types shown on the
      '// 'Sort Options' dlg box obtained from the reg in each of the 
      '// languages shown in the combobox.  If you want to omit a
      '// type, simply edit the count below.
      '//  
      '// Adds a key to each type so that they can be sorted by the 
      '// sort list.
      '// *************************************************************
      Dim iMax As Integer
      Dim i As Integer
      Dim iIdx As Integer
      Dim sReg As String = ""
      Dim TypesSList As New SortedList

      If LNG = __VB Then
        iMax = MAX_NofTYPES
        sReg = S_VB_SORTER_REGKEY
      Else
        iMax = CS_NoOfTYPES
        sReg = S_CS_SORTER_REGKEY
      End If

      ' Type_i is the rank of the i-th type name. With defaults Type_9 is 9, so "Method" gets key
      ' "08". The rank becomes the key and the name the value.
      For i = 1 To iMax
        iIdx = CInt(mm_oAppSettings_HKCU.GetSetting(sReg, "Type_" & i, i))
        TypesSList.Add(MakeKey(iIdx - 1), ImplicitTypesList(LNG, i - 1))
      Next
      TypesSList.Add("z", "z") '// *** default
      Return TypesSList
    End Function

    ''' <summary>
    ''' Pads a rank to two digits so string order matches numeric order: "2" gives "02" and "10"
    ''' gives "10". A rank of 100 or more would lose its leading digit.
    ''' </summary>
    Private Function MakeKey(ByVal sOrder As String) As String
      '// This function takes the number which was set in the combobox
      '// indicating the type order and adds a '0' to the front so that
      '// it has two digits.  Keys starting at 0.
      Return Right("0" & sOrder, 2)
    End Function

  End Class

  '// ****************************************************************************************
  '// Constants
  '// ****************************************************************************************
  Private Const S_APP_NAME As String = "CodeSMART"
  '// Sort order criteria
  Private Const S_SCOPE As String = "S"
  ''' <summary>
  ''' These letters are what SortOrder is made of and what CItem.GetKey matches one character at a
  ''' time.
  ''' </summary>
  Private Const S_SIGNATURE As String = "N"
  Private Const S_TYPE As String = "T"
  '// *************************************************************
  '// Constant strings for the Condition Compilation Directives
  '// *************************************************************
  '// VB.NET
  Private Const S_VB_IF As String = "#If"
  Private Const S_VB_ENDIF As String = "#End If"
  Private Const S_VB_REGION As String = "#Region"
  Private Const S_VB_ENDREG As String = "#End Region"
  '// C#
  Private Const S_CS_IF As String = "#if"
  Private Const S_CS_ENDIF As String = "#endif"
  Private Const S_CS_REGION As String = "#region"
  Private Const S_CS_ENDREG As String = "#endregion"
#Region " Variable declarations"

  '// *************************************************************
  '// Types, Enums, Constants, and Variables
  '// *************************************************************
  Private m_LanguageType As SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType
  ''' <summary>
  ''' Filled by CSortSettings per run and copied into each CItem. GetOptions resets it to defaults
  ''' when it finishes.
  ''' </summary>
  Private m_SortSettings As stSortSettings
  Private m_bUsePrivateDBEngine As Boolean
  Private m_dteMain As EnvDTE.DTE
  Private m_oWorkspace As DAO.Workspace
  Private m_gDbTeam As DAO.Database
  Private m_DBEngine As DAO.DBEngine
  Private m_PrivDBEngine As DAO.PrivDBEngine

  Private m_addinMain As EnvDTE.AddIn
  Private m_OpenDocs As COpenDocuments
  Private m_oSuppUtil As New CSuppGlobal
  Private m_owPane As COutputPane
  Private m_oCodeEngine As CCodeEngine
  Private oAppSettings_HKCU As CAppSettings
  Private oAppSettings_HKLM As CAppSettings
  Private m_oPI As CProjectItem
  ''' <summary>
  ''' ProgressTotal comes from CountProject before a project sort. ProgressCurrent goes up once per
  ''' item in SortProjectItems for the status bar progress.
  ''' </summary>
  Private ProgressCurrent As Integer = 0
  Private ProgressTotal As Integer = 0
  ''' <summary>
  ''' Set when Globals.Utils.IsOperationStopRequested reports a stop. SortProject, SortProjectItems
  ''' and SortSolution check it to unwind without touching further items.
  ''' </summary>
  Private m_bOperationStopped As Boolean
  ''' <summary>
  ''' The logical first line of the first sortable top-level element, set only by SortDocument.
  ''' Step1 skips members that start above it and Step2 keeps only regions below it. Before any
  ''' document sort it stays 0, so nothing is skipped.
  ''' </summary>
  Private m_iFirstLine As Integer = 0

#End Region

#Region " Class constructors"
  '// *************************************************************
  '// Class constructor
  '// *************************************************************
  Public Sub New(ByVal DteObject As EnvDTE.DTE, _
    ByVal AddinObject As EnvDTE.AddIn, _
    ByVal AppSettingsObject_HKCU As CAppSettings, _
    ByVal AppSettingsObject_HKLM As CAppSettings, _
    ByVal gWorkspace As DAO.Workspace, _
    ByVal gDbTeam As DAO.Database, _
    ByVal gDBEngine As Object, _
    ByVal oCodeEngine As CCodeEngine)

    Me.m_dteMain = DteObject
    Me.m_addinMain = AddinObject
    Me.oAppSettings_HKCU = AppSettingsObject_HKCU
    Me.oAppSettings_HKLM = AppSettingsObject_HKLM
    Me.m_oWorkspace = gWorkspace
    Me.m_gDbTeam = gDbTeam
    ' m_bUsePrivateDBEngine decides which engine field receives gDBEngine. GetOptions reads the
    ' same flag to pass the matching field to CFormatter.Init.
    If m_bUsePrivateDBEngine Then
      Me.m_PrivDBEngine = gDBEngine
    Else
      Me.m_DBEngine = gDBEngine
    End If
    Me.m_oCodeEngine = oCodeEngine

  End Sub
#End Region

  ''' <summary>
  ''' Entry point. It runs the options step through CFormatter, reads the stored scope and then
  ''' sorts the current type, the active document or a whole project inside one undo context. The
  ''' Finally block closes that context.
  ''' </summary>
  Public Sub GetOptions()
    Dim bInUndoContext As Boolean
    Dim op As CFormatter
    Dim sortsettings As CSortSettings

    Me.m_oPI = New CProjectItem

    Dim ceFirst As CodeElement
    Dim tdX As TextDocument

    op = New CFormatter
    If m_bUsePrivateDBEngine Then
      op.Init(m_dteMain, m_addinMain, oAppSettings_HKCU, oAppSettings_HKLM, _
        m_oWorkspace, m_gDbTeam, m_PrivDBEngine)
    Else
      op.Init(m_dteMain, m_addinMain, oAppSettings_HKCU, oAppSettings_HKLM, _
        m_oWorkspace, m_gDbTeam, m_DBEngine)
    End If

    '// the FALSE result means the user cancelled the dialog, so EXIT.
    If op.SortProcedures = False Then Exit Sub
    op = Nothing

    ' Only the scope is known at this point. The other settings are loaded per language further
    ' down, once the active document or project language is known.
    Me.m_SortSettings.SortScope = oAppSettings_HKCU.GetSetting("SortProcedures", "LastSortingScope", CyvaTor.ScopeCombo.eCurrentElement)  ' // Dialog

    m_OpenDocs = New COpenDocuments
    m_dteMain.StatusBar.Clear()
    m_owPane = New COutputPane
    m_owPane.Init(m_dteMain)

    Try

      '// initialize cancel flag
      m_bOperationStopped = False

      ' eCurrentElement sorts the type returned by CEFP for the active document and its nested
      ' types. eCurrentDoc sorts the active document, and the project and solution-folder scopes
      ' walk every item.
      Select Case Me.m_SortSettings.SortScope
        Case ScopeCombo.eCurrentElement
          Dim oSuppUtil As CSuppGlobal = New CSuppGlobal
          Try
            ceFirst = oSuppUtil.CEFP(m_dteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthClasses)
          Catch
            ceFirst = Nothing
          End Try
          oSuppUtil = Nothing

          If ceFirst IsNot Nothing Then
            Try
              tdX = m_dteMain.ActiveDocument.Object("TextDocument")
            Catch
              tdX = Nothing
            End Try
            If tdX IsNot Nothing Then
              ' The language must be set before CSortSettings is built, because only that
              ' language's rank lists are loaded.
              m_LanguageType = Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltVBasic Or Globals.ELanguageType.eltCSharp)
              '// get sort settings
              sortsettings = New CSortSettings(oAppSettings_HKCU, Me.m_LanguageType)
              Me.m_SortSettings = sortsettings.GetSortSettings()
              sortsettings = Nothing

              Try
                ' The sort only runs when the undo context opens, so the whole reorder can be
                ' undone in one step. A failure shows a message and leaves the code unchanged.
                Me.m_dteMain.UndoContext.Open("Sort procedures ('" & ceFirst.Name & "' class)", False)
                bInUndoContext = True
              Catch ex As Exception
                Globals.Utils.ExceptionMessage("A problem was detected when opening a new Undo context." & vbCrLf & "Due to the large amount of potential changes in code, the sort procedures operation will not be executed in the absence of a valid Undo context.", ex)
              End Try

              If bInUndoContext = True Then
                ' A single-type sort asks SortCodeEL for both the modifiable check and smart
                ' formatting of the type afterwards.
                SortCodeEL(ceFirst, tdX, True, True)
              End If
            End If
          End If

        Case ScopeCombo.eCurrentDoc
          Try
            tdX = Me.m_dteMain.ActiveDocument.Object("TextDocument")
          Catch
            tdX = Nothing
          End Try
          If tdX IsNot Nothing Then
            m_LanguageType = Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltVBasic Or Globals.ELanguageType.eltCSharp)
            '// get sort settings
            sortsettings = New CSortSettings(oAppSettings_HKCU, Me.m_LanguageType)
            Me.m_SortSettings = sortsettings.GetSortSettings()
            sortsettings = Nothing

            Try
              Me.m_dteMain.UndoContext.Open("Sort procedures (entire document)", False)
              bInUndoContext = True
            Catch ex As Exception
              Globals.Utils.ExceptionMessage("A problem was detected when opening a new Undo context." & vbCrLf & "Due to the large amount of potential changes in code, the sort procedures operation will not be executed in the absence of a valid Undo context.", ex)
            End Try

            If bInUndoContext = True Then
              ' SortDocument does its own modifiable check before reordering anything.
              SortDocument(tdX, True)
            End If
          End If

        Case ScopeCombo.eCurrentProject, ScopeCombo.eCurrentSolutionFolder
          Dim prjCurr As Project
          Dim sScope As String

          ' The scope text is used in the undo context name and in the output pane title.
          If m_SortSettings.SortScope = ScopeCombo.eCurrentSolutionFolder Then
            sScope = "solution folder"
          Else
            sScope = "project"
          End If

          Try
            Me.m_dteMain.UndoContext.Open("Sort procedures (entire " & sScope & ")", True)
            bInUndoContext = True
          Catch ex As Exception
            Globals.Utils.ExceptionMessage("A problem was detected when opening a new Undo context." & vbCrLf & "Due to the large amount of potential changes in code, the sort procedures operation will not be executed in the absence of a valid Undo context.", ex)
          End Try

          If bInUndoContext Then
            m_owPane.AddTitle("Sorting procedures in scope: current " & sScope, False)
            ' Without an active document the first of the IDE's active solution projects is used;
            ' otherwise the project that contains the active document.
            If Me.m_dteMain.ActiveDocument Is Nothing Then
              prjCurr = CType(m_dteMain.ActiveSolutionProjects, Array).GetValue(0)
            Else
              tdX = m_dteMain.ActiveDocument.Object("TextDocument")
              prjCurr = tdX.Parent.ProjectItem.ContainingProject
            End If
            ' If the project object is not a SolutionFolder, its parent project is tried instead.
            ' If neither is one, prjCurr becomes Nothing and the run ends, and Finally still
            ' closes the undo context.
            If m_SortSettings.SortScope = ScopeCombo.eCurrentSolutionFolder Then
              Dim SF As EnvDTE80.SolutionFolder = Nothing
              Try
                SF = prjCurr.Object
              Catch
              End Try
              If SF Is Nothing Then
                Try
                  SF = prjCurr.ParentProjectItem.ContainingProject.Object
                  If SF IsNot Nothing Then prjCurr = prjCurr.ParentProjectItem.ContainingProject
                Catch
                End Try
              End If
              If SF Is Nothing Then
                prjCurr = Nothing
              End If
            End If
            If prjCurr Is Nothing Then Exit Sub

            ' The item count is taken before sorting so the status bar can show progress as a
            ' fraction of all items.
            Me.ProgressTotal = CountProject(prjCurr)
            Try
              m_LanguageType = GetLanguageType(prjCurr.CodeModel.Language)
            Catch
            End Try

            '//
            '// save language-specific sort settings before
            '// the following objects get reinitialized
            '//
            sortsettings = New CSortSettings(oAppSettings_HKCU, Globals.ELanguageType.eltVBasic)
            Me.m_SortSettings = sortsettings.GetSortSettings()
            sortsettings = Nothing
            '// save vb settings in order to retain these settings
            Dim VBSortSettings As stLanguageSettings = Me.m_SortSettings.VBSettings
            sortsettings = New CSortSettings(oAppSettings_HKCU, Globals.ELanguageType.eltCSharp)
            Me.m_SortSettings = sortsettings.GetSortSettings()
            sortsettings = Nothing
            '// restore vb settings
            Me.m_SortSettings.VBSettings = VBSortSettings

            Call Me.SortProject(prjCurr)
            m_owPane.AddTitle("Done", False)
            m_owPane.AddSpace(False)
          End If

        Case ScopeCombo.eWholeSolution
          Dim oS As CSuppGlobal = New CSuppGlobal
          ' The whole-solution scope only shows this warning and sorts nothing.
          oS.ShowWarning("Sort procedures at the 'entire solution' scope is not available in the evaluation version. Please choose a smaller scope.")

      End Select
      m_dteMain.StatusBar.Clear()
      m_dteMain.StatusBar.Progress(False, "", 0, 0)

      ' Lists the documents that SortProjectItem left modified but not visible, so they are not
      ' silently changed.
      Me.m_OpenDocs.Show("")

    Catch ex As Exception
      Globals.Utils.ExceptionMessage("Exception in Sort Procedures.", ex)

    Finally
      ' Runs on every path, including early exits and exceptions, so the undo context never stays
      ' open.
      If m_dteMain.UndoContext.IsOpen Then
        m_dteMain.UndoContext.Close()
      End If
      m_OpenDocs = Nothing
      ' Assigning Nothing to the structure resets every setting, so the next run starts from
      ' defaults.
      m_SortSettings = Nothing
      m_oPI = Nothing
      m_dteMain.StatusBar.Clear()
      m_dteMain.StatusBar.Progress(False, "", 0, 0)   '// start/stop progress

    End Try
  End Sub

  ''' <summary>
  ''' Decides whether an element may be moved. Members are filtered by kind, while top-level
  ''' elements must be types, namespaces or modules. Only elements with a readable start line above
  ''' zero qualify.
  ''' </summary>
  Private Function CanSortCodeElement(ByVal ceX As CodeElement, ByVal IsCodeElMember As Boolean) As Boolean
    '// *************************************************************
    '// checks if a code element can be sorted
    '// *************************************************************
    Dim bHasStartLine As Boolean = False
    Dim bRes As Boolean = False

    Try
      ' An element with an empty FullName, or whose start point throws, counts as unsortable
      ' because its text range cannot be located.
      If ceX.FullName.Length > 0 Then
        bHasStartLine = (ceX.StartPoint.Line > 0)
      End If
    Catch
    End Try

    If bHasStartLine Then
      If IsCodeElMember Then
        '//
        '// Code element members are to be sorted
        '//
        Select Case ceX.Kind '// enumeration
          Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementClass, _
            vsCMElement.vsCMElementVariable, vsCMElement.vsCMElementProperty, _
            vsCMElement.vsCMElementEventsDeclaration, vsCMElement.vsCMElementInterface, _
            vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementStruct, _
            vsCMElement.vsCMElementDelegate, vsCMElement.vsCMElementEvent, _
            vsCMElement.vsCMElementDeclareDecl
            bRes = True   '// Can sort
          Case Else
            bRes = False  '// Can't sort
        End Select
      Else
        '//
        '// Code element is a namespace or a code type ONLY
        '//
        If ceX.IsCodeType OrElse ceX.Kind = vsCMElement.vsCMElementNamespace OrElse ceX.Kind = vsCMElement.vsCMElementModule Then
          bRes = True
        Else
          '// constants, subroutine, functions, properties, etc
          bRes = False
        End If
      End If
    Else
      Return False
    End If
    Return bRes
  End Function

  ''' <summary>
  ''' All three project kinds are counted the same way. The result becomes ProgressTotal for the
  ''' status bar.
  ''' </summary>
  Private Function CountProject(ByVal prjX As Project) As Integer
    Dim C As Integer
    If prjX IsNot Nothing Then
      If prjX.Kind.Equals("{E24C65DC-7377-472b-9ABA-BC803B73C61A}") Then        '// 1) Web site project
        C = C + CountProjectItems(prjX.ProjectItems)
      ElseIf prjX.Kind.Equals("{66A26720-8FB5-11D2-AA7E-00C04F688DDE}") Then   '// 2) Solution items
        C = C + CountProjectItems(prjX.ProjectItems)
      Else                                                              '// 3) Any other project
        C = C + CountProjectItems(prjX.ProjectItems)
      End If
    End If
    Return C
  End Function

  ''' <summary>
  ''' Counts items the way SortProjectItems visits them: subprojects through CountProject, folders
  ''' through their children, and one for each item itself. Items that throw when fetched are
  ''' skipped.
  ''' </summary>
  Private Function CountProjectItems(ByVal piXs As ProjectItems) As Integer
    Dim C As Integer = 0
    Dim i As Integer

    If piXs Is Nothing Then Return 0

    For i = 1 To piXs.Count
      Dim piX As ProjectItem
      piX = Nothing
      Try
        piX = piXs.Item(i)
      Catch
        piX = Nothing
      End Try

      If piX IsNot Nothing Then
        If piX.SubProject IsNot Nothing Then
          Try
            C = C + CountProject(piX.SubProject)
          Catch

          End Try
        Else

          ' // Folders beneath the root folder are project items and in addition are collections.
          If piX.Collection Is piXs Then
            Dim isF As ProjectItems = Nothing
            isF = piX.ProjectItems
            If (isF IsNot Nothing) Then
              If isF.Count > 0 Then
                C = C + CountProjectItems(isF)
              End If
            End If
          End If

          ' Each non-subproject item, folder or file, adds one, matching the single progress step
          ' SortProjectItems takes for it.
          C = C + 1
        End If
      End If

    Next
    Return C
  End Function

  ''' <summary>
  ''' Adds up CountProject over every project in the solution.
  ''' </summary>
  Private Function CountSolution() As Integer
    Dim prjX As Project
    Dim C As Integer = 0
    Dim colPrj As EnvDTE.Projects = m_dteMain.Solution.Projects
    For Each prjX In colPrj
      C = C + CountProject(prjX)
    Next
    Return C
  End Function

  Private Sub CSGetFirstLine(ByRef epX As EditPoint)
    '// *************************************************************
    '// Get the first, logical line from
    '// a code element.  This includes the
    '// scanning for comment characters.
    '// The line number can be obtained from
    '// the edit point on return.
    '// *************************************************************

    Dim sBuf As String = ""
    Dim bInComment As Boolean = False

    Dim b As Boolean = True
    While b

      With epX
        If .Line = 1 Then
          b = False
          Exit While
        End If

        .LineUp()
        sBuf = .GetLines(.Line, .Line + 1)

        '// test for */
        If (Not (bInComment) AndAlso (InStr(sBuf, "*/", CompareMethod.Text) > 0) AndAlso Not IsCommentLine(sBuf, m_LanguageType)) Then
          bInComment = True
        End If
        If Not (bInComment) Then
          '// test for a plain comment or a #line directive
          If IsCommentLine(sBuf, m_LanguageType) Or sBuf.Trim().Length = 0 Or IsDiezLine(sBuf) Then
            Continue While
          Else
            '// got a real line...done.
            .LineDown()
            b = False
          End If
        Else
          If InStr(sBuf, "/*", CompareMethod.Text) > 0 AndAlso Not IsCommentLine(sBuf, m_LanguageType) Then
            bInComment = False
          End If
        End If
      End With

    End While

  End Sub

  Private Function Get_EndPoint(ByVal ce As CodeElement, ByVal elt As Globals.ELanguageType) As EditPoint
    ' Returns the element's own end point. Step1 moves it to the end of the line and, for VB
    ' fields, past continuation lines.
    Return ce.EndPoint.CreateEditPoint()
  End Function

  Private Function Get_StartPoint(ByVal ce As CodeElement, ByVal elt As Globals.ELanguageType) As EditPoint
    '// *************************************************************
    '// The StartPoint is not always the correct point to use
    '// when processing sort.  We need to use the real start
    '// point of the member, including its attributes.
    '// *************************************************************
    Dim ep As EditPoint = Nothing
    Try
      ' Asking for the attributes part can throw for some elements, so the plain start point is
      ' the fallback. Either way the result is a new edit point the caller may move.
      ep = ce.GetStartPoint(vsCMPart.vsCMPartAttributes).CreateEditPoint
    Catch
    End Try
    If (ep Is Nothing) Then
      ep = ce.StartPoint.CreateEditPoint()
    End If
    Return ep
  End Function

  Private Function GetLanguageType(ByVal LanguageName As String) As Globals.ELanguageType
    Dim elt As SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType

    ' These two strings are what the code model reports for VB and C# and what
    ' GetProjectItemLanguage returns from file extensions. Anything else, including no value,
    ' gives eltOther, and SortProjectItem then skips the item.
    Select Case LanguageName
      Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
        elt = Globals.ELanguageType.eltVBasic
      Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
        elt = Globals.ELanguageType.eltCSharp
      Case Else
        elt = Globals.ELanguageType.eltOther
    End Select

    Return elt
  End Function

  Private Function IsCommentLine(ByVal s As String, ByVal eltLanguageType As Globals.ELanguageType) As Boolean
    Dim bReturn As Boolean = False

    ' For VB, a trimmed line starting with an apostrophe or with "REM " in any case is a comment;
    ' for C#, one starting with "//". For other languages no line counts.
    Select Case eltLanguageType
      Case Globals.ELanguageType.eltCSharp
        If Left(s.Trim, 2).Equals("//") Then
          bReturn = True
        End If
      Case Globals.ELanguageType.eltVBasic
        If Left(s.Trim, 1).Equals("'") Or _
          Left(s.Trim.ToUpper, 4).Equals("REM ") Then
          bReturn = True
        End If
      Case Globals.ELanguageType.eltOther
    End Select

    Return bReturn

  End Function

  Private Function IsDiezLine(ByVal sLine As String) As Boolean
    '// *************************************************************
    '// Parser finds a special commentary for #line compiler directive.
    '// Used in CSGetFirstLine().
    '// *************************************************************

    Dim bRes As Boolean = False
    Dim sStr As String = ""

    sStr = sLine.Trim
    ' Matches "#line" at the start of the trimmed line, case-sensitively. Lines shorter than five
    ' characters never match.
    If sStr.Length >= 5 AndAlso sStr.Substring(0, 5).Equals("#line") Then
      bRes = True
    End If
    Return bRes
  End Function

  Private Function IsLineInsideDirective(ByVal Line As Integer, ByVal DirectiveList As SortedList) As Boolean
    '// *************************************************************
    '// Checks if a line in DirectiveList.
    '// *************************************************************
    Dim bRes As Boolean = False
    Dim i As Integer
    Dim d As stDirective

    For i = 0 To DirectiveList.Count - 1
      d = DirectiveList(DirectiveList.GetKey(i))
      If d.StartLine < Line And Line < d.EndLine Then
        bRes = True
        Exit For
      End If
    Next

    Return bRes
  End Function

  Private Function NewLines(ByVal n As Integer) As String
    '// *************************************************************
    '// Concatenate n count of new lines.
    '// *************************************************************
    Dim sNew As String = ""
    Dim i As Integer

    ' Appends one CR LF per count, so n = 3 gives three line breaks and n below 1 gives none.
    For i = 1 To n
      sNew &= vbCrLf
    Next

    Return sNew
  End Function

#Region "Sort a code element"

  '// ****************************************************************************************
  '// SortCodeEL() sorts CodeElement objects.
  '// It applies code element's methods and the internal sub-algorithms
  '// for computing their positions in a sorted list.
  '// Also, the function builds corresponding region codes:
  '// ' #Region "a name region"
  '// code elements...
  '// ' #End Region
  '//
  '// During the sort of an entire project or solution, this function CAN'T be applied 
  '// to all CodeElements of a project or solution due to a bug in the Codemodel implementation.
  '// To work around it, we apply the function to all the TextDocuments of a project/solution
  '// and to all the CodeElements in a document that can contain other CodeElements 
  '// (classes, for example).
  '//
  '// Modules are unique as code types in VB.Net and the only code type other than
  '// namespaces that can occur at the document level.  They are similar to classes
  '// in that they may contain elements.
  '//
  Private Sub SortCodeEL(ByVal CodeEl As CodeElement, _
  ByVal TextDoc As TextDocument, _
  Optional ByVal ToDoSmartFormat As Boolean = False, Optional ByVal TestDocModifiable As Boolean = False)
    ' Sorts the members of one class, module or interface in place, then calls itself for each
    ' member so nested types are sorted too. Only the outermost call does the modifiable check and
    ' smart formatting.
    Dim ceChild As CodeElement
    Dim cecChildElementS As CodeElements
    Dim iMaxLevels As Integer
    Dim NewOrder, OldOrder As SortedList
    ' Which comparer orders NewOrder depends on SignatureIsCaseSensitive.
    Dim vsCsc As New CaseSensitiveComparer
    Dim vsCic As New CaseInsensitiveComparer
    Dim DirectiveListDummy As New SortedList

    If CodeEl Is Nothing Then
      Exit Sub
    End If

    If TextDoc Is Nothing Then
      Exit Sub
    End If

    '// =============================================================
    '// Is the TextDocument modifiable?
    '// =============================================================
    Try
      If TestDocModifiable = True Then
        ' When the document cannot be made modifiable, the message is shown and nothing is
        ' changed. An exception from the check also ends the sort.
        If IdeSupport.InsureDocumentIsModifiable(TextDoc.DTE, TextDoc.Parent) = False Then
          MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, S_APP_NAME)
          Exit Sub
        End If
      End If
    Catch
      Exit Sub
    End Try

    Try  '//a touch everything below in case project is "busy".

      ' Only classes, modules and interfaces have members sorted here. Namespaces, structures and
      ' every other kind return at once, and so do types with no members.
      Select Case CodeEl.Kind '// Namespaces are excluded.
        Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
          '// sort members of the named code block
          Dim cc As CodeClass = CodeEl
          cecChildElementS = cc.Members
          If cecChildElementS.Count <= 0 Then
            Exit Sub
          End If
        Case vsCMElement.vsCMElementInterface
          Dim ci As CodeInterface = CodeEl
          cecChildElementS = ci.Members
          If cecChildElementS.Count <= 0 Then
            Exit Sub
          End If
        Case Else
          Exit Sub
      End Select
    Catch
      Exit Sub
    End Try

    Try

      ' The case-insensitive comparer is replaced when signatures are case sensitive. Keys that
      ' differ only in case then become separate entries instead of colliding.
      NewOrder = New SortedList(vsCic)
      If Me.m_SortSettings.SignatureIsCaseSensitive = True Then
        NewOrder = New SortedList(vsCsc)
      End If
      OldOrder = New SortedList
      Dim colDirectives As New SortedList()

      '// Build Directive List
      Call SortCodeEL_Step0_BuildDirectiveList(Nothing, CodeEl, colDirectives)

      '// =============================================================
      '// build code element list
      '// =============================================================
      Call SortCodeEL_Step1_BuildCodeElList(cecChildElementS, _
        True, colDirectives, NewOrder, OldOrder)

      ' Step1 and Step2 compare against m_iFirstLine, which this method never sets. With no member
      ' collected nothing is deleted or inserted, but nested types are still visited below.
      If OldOrder.Count > 0 Then

        '// =============================================================
        '// build region list
        '// =============================================================
        iMaxLevels = Me.SortCodeEL_Step2_BuildRegionList(Nothing, CodeEl, DirectiveListDummy, _
          NewOrder, OldOrder, colDirectives)

        '// =============================================================
        '// modify keys in new order list
        '// =============================================================
        Call SortCodeEL_Step3_ModifyCodeElKeys(DirectiveListDummy, NewOrder, iMaxLevels)

        '// =============================================================
        '// add regions to code elements
        '// =============================================================
        Call SortCodeEL_Step4_AddRegionsToCodeEls(DirectiveListDummy, NewOrder)

        '// =============================================================
        '// delete code elements from document (old order)
        '// =============================================================
        Call SortCodeEL_Step5_DeleteCodeElsInOldOrder(TextDoc, OldOrder)

        '// =============================================================
        '// add code elements at edit point (new order)
        '// =============================================================
        Call SortCodeEL_Step6_AddCodeElsInNewOrder(Nothing, CodeEl, NewOrder, OldOrder)

      End If

      '// =============================================================
      '// restart each member return
      '// =============================================================
      NewOrder = Nothing
      OldOrder = Nothing
      DirectiveListDummy = Nothing
      colDirectives = Nothing
      vsCic = Nothing
      vsCsc = Nothing
      ' Members are read again after the rewrite because the code model now reflects the new text
      ' positions. The old collection would point at ranges that have moved.
      Try
        Select Case CodeEl.Kind '// Namespaces are excluded.
          Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
            Dim c As CodeClass = CodeEl
            cecChildElementS = c.Members
            If cecChildElementS.Count <= 0 Then
              Exit Sub
            End If
          Case vsCMElement.vsCMElementInterface
            Dim i As CodeInterface = CodeEl
            cecChildElementS = i.Members
            If cecChildElementS.Count <= 0 Then
              Exit Sub
            End If
          Case Else
            Exit Sub
        End Select
      Catch
        Exit Sub
      End Try

      ' Each member is passed to SortCodeEL, which returns at once for anything that is not a
      ' class, module or interface, so only nested types are sorted.
      For Each ceChild In cecChildElementS
        SortCodeEL(ceChild, TextDoc, False, False) '//Recursion if contained type.
      Next

      If ToDoSmartFormat Then
        Dim ct As CodeType = CodeEl
        Dim ep As EditPoint
        Dim epStart As EditPoint
        ' Formatting starts at the first attribute when there is one, so attribute lines are
        ' reindented along with the type body.
        If ct.Attributes.Count > 0 Then
          epStart = ct.Attributes.Item(1).StartPoint.CreateEditPoint()
        Else
          epStart = ct.StartPoint.CreateEditPoint()
        End If
        ep = CodeEl.EndPoint.CreateEditPoint
        epStart.SmartFormat(ep)
      End If

    Catch ex As Exception
      Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", ex)

    Finally
      NewOrder = Nothing
      OldOrder = Nothing
      DirectiveListDummy = Nothing
      vsCic = Nothing
      vsCsc = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' Lists every conditional block inside an element's body, or inside a whole document when CodeEl
  ''' is Nothing. Step1 then leaves members within a block in place, and Step2 ignores region lines
  ''' within one.
  ''' </summary>
  Private Sub SortCodeEL_Step0_BuildDirectiveList(ByVal tdX As TextDocument, ByVal CodeEl As CodeElement, ByRef DirectiveList As SortedList)
    Dim sDirectiveBeginnig, sDirectiveEnd As String
    Dim d As stDirective
    Dim epFirstLine, epNew As EditPoint, iEndLine As Integer
    Dim sTemp As String = ""
    Dim iStartLine As Integer

    sDirectiveBeginnig = ""
    sDirectiveEnd = ""
    sTemp = ""

    If m_LanguageType = Globals.ELanguageType.eltVBasic Then
      '//VB
      sDirectiveBeginnig = S_VB_IF
      sDirectiveEnd = S_VB_ENDIF
    ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
      '//CS
      sDirectiveBeginnig = S_CS_IF
      sDirectiveEnd = S_CS_ENDIF
    End If

    If CodeEl IsNot Nothing Then
      With CodeEl
        epFirstLine = .StartPoint.CreateEditPoint
        ' For an element only the lines between its opening and closing lines are scanned; for a
        ' document every line is scanned.
        iStartLine = epFirstLine.Line + 1
        epFirstLine = .EndPoint.CreateEditPoint
        iEndLine = epFirstLine.Line - 1
      End With
    Else
      With tdX
        epFirstLine = .StartPoint.CreateEditPoint
        iStartLine = epFirstLine.Line
        epFirstLine = .EndPoint.CreateEditPoint
        iEndLine = epFirstLine.Line
      End With
    End If

    ' An element whose opening and closing lines are adjacent or the same has no interior, so no
    ' blocks are listed.
    If iStartLine >= iEndLine Then
      Exit Sub
    End If

    epFirstLine.MoveToLineAndOffset(iStartLine, 1)
    While epFirstLine.Line <= iEndLine
      sTemp = epFirstLine.GetLines(epFirstLine.Line, epFirstLine.Line + 1)
      sTemp = sTemp.Trim()
      Try
        ' A trimmed line shorter than the directive makes Substring throw. The catch then treats
        ' it as an ordinary line.
        If sTemp.Substring(0, sDirectiveBeginnig.Length).Equals(sDirectiveBeginnig) Then
          '// get the first line of directive if he's commented
          If CodeEl IsNot Nothing Then
            epNew = CodeEl.StartPoint.CreateEditPoint
          Else
            epNew = tdX.StartPoint.CreateEditPoint
          End If
          ' The block start is pulled up over attached comment lines, so the stored range and Body
          ' include them.
          epNew.MoveToLineAndOffset(epFirstLine.Line, 1)
          If m_LanguageType = Globals.ELanguageType.eltVBasic Then
            VBGetFirstLine(epNew)
          ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
            CSGetFirstLine(epNew)
          End If

          d.StartLine = epNew.Line
          epNew.LineDown(1)
          '// now get the end of this Directive
          While epNew.Line <= iEndLine
            sTemp = epNew.GetLines(epNew.Line, epNew.Line + 1)
            sTemp = sTemp.Trim()
            Try
              If sTemp.Substring(0, sDirectiveEnd.Length).Equals(sDirectiveEnd) Then
                d.EndLine = epNew.Line
                Dim epBody As EditPoint = epFirstLine.CreateEditPoint()
                epBody.MoveToLineAndOffset(d.StartLine, 1)
                d.Body = epBody.GetLines(d.StartLine, d.EndLine)
                d.Key = d.StartLine.ToString
                '// add the real directive to the list
                DirectiveList.Add(d.Key, d)
                Exit While '//===>
              End If
            Catch
            End Try
            ' The inner scan stops at the last interior line even without a closing directive, and
            ' in that case no entry is added.
            If epNew.Line = iEndLine Then
              Exit While '//===>
            End If
            epNew.LineDown()
          End While

        End If
      Catch ex As Exception
      End Try
      epFirstLine.LineDown()
      If epFirstLine.Line = iEndLine Then
        Exit While
      End If
    End While
  End Sub

  ''' <summary>
  ''' Builds the two lists every later step uses. OldOrderList maps each member's integer start line
  ''' to its line range, and NewOrderList maps each member's sort key to its CItem. SortACodeEl
  ''' selects member-level or top-level filtering in CanSortCodeElement.
  ''' </summary>
  Private Sub SortCodeEL_Step1_BuildCodeElList(ByVal ceXs As CodeElements, ByVal SortACodeEl As Boolean, ByVal DirectiveList As SortedList, ByRef NewOrderList As SortedList, ByRef OldOrderList As SortedList)
    '// ******************************************************************************************
    '// Adds codeelements to a new OrderList and an OldOrderList.
    '// ******************************************************************************************

    Dim ceX As CodeElement

    Dim iExtraLinesIgnored As Integer
    Dim cpsI As EditPoint = Nothing
    Dim cpeI As EditPoint = Nothing
    Dim SortItem As CItem
    Dim itemToDelete As stItemToDelete
    Dim bFlag As Boolean

    Try
      iExtraLinesIgnored = 0

      '// now collect the code elements from the top of the
      '// file in C# [except using statements] and from the
      '// top of the namespace in VB.
      For Each ceX In ceXs
        If Me.CanSortCodeElement(ceX, SortACodeEl) = False Then
          Continue For
        End If
        Try
          cpsI = Me.Get_StartPoint(ceX, m_LanguageType)
          cpsI.StartOfLine()
        Catch ex As Exception
          Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool (A).", ex)
        End Try

        ' A member inside a conditional block is neither deleted nor moved, so it stays together
        ' with its directives.
        If IsLineInsideDirective(cpsI.Line, DirectiveList) Then
          Continue For
        End If

        ' The start moves up over attached comments (and, for VB, over continued lines above), so
        ' they travel with the member.
        If m_LanguageType = Globals.ELanguageType.eltVBasic Then
          VBGetFirstLine(cpsI)       '// make one-line text
        ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
          CSGetFirstLine(cpsI)
        End If

        ' Members whose logical start lies above m_iFirstLine are left untouched.
        If cpsI.Line >= m_iFirstLine Then
          cpsI.StartOfLine()

          Try
            cpeI = Me.Get_EndPoint(ceX, m_LanguageType)
            cpeI.EndOfLine()
          Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool (B).", ex)
          End Try
          ' A VB field declaration can continue over several lines with " _", so its end is
          ' extended to the last continued line.
          If m_LanguageType = Globals.ELanguageType.eltVBasic And ceX.Kind = vsCMElement.vsCMElementVariable Then
            VBGetEndLine(cpeI)  '// Variable - more than one line
          End If

          SortItem = New CItem(ceX, cpsI.Line, cpeI.Line, Me.m_SortSettings, m_LanguageType)
          SortItem.GetSortFields()

          '//
          '// old order: line no-order
          '//
          itemToDelete.StartLine = SortItem.LineStart
          itemToDelete.EndLine = SortItem.LineEnd
          bFlag = True
          Try
            ' A second member starting on the same line makes Add throw. That member is then left
            ' out of both lists and stays where it is.
            OldOrderList.Add(itemToDelete.StartLine, itemToDelete)
            ' The start line padded to seven digits, e.g. 42 becomes "0000042". Step3 uses it in
            ' place of the sort key when members inside regions keep their original order.
            SortItem.SecondKey = Right("0000000" & itemToDelete.StartLine.ToString, 7)
          Catch ex As Exception
            bFlag = False
            '// Found two elements at the same line.
          End Try
          If bFlag Then
            '//
            '// new order: sort key - no.
            '//
            Try
              ' Equal keys can happen when name and signature match, for example. The counter is
              ' appended to make the key unique, so "_00_08_foo_" becomes "_00_08_foo_3" for the
              ' fourth member examined.
              NewOrderList.Add(SortItem.Key, SortItem)
            Catch ex As ArgumentException
              '// Identical keys (too less signature to differentiate)
              SortItem.Key = SortItem.Key & CStr(iExtraLinesIgnored)
              NewOrderList.Add(SortItem.Key, SortItem)
            End Try
          End If
          '// Increase control variable.
          iExtraLinesIgnored += 1
          SortItem = Nothing
        End If  '//(m_iFirstLine)

      Next
    Catch ex As Exception
      Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Finds region directives in the gaps between collected members and gives each region a
  ''' hierarchical key. It adds the directive line ranges to OldOrderList for deletion and returns
  ''' the deepest nesting level, at least 1.
  ''' </summary>
  Private Function SortCodeEL_Step2_BuildRegionList(ByVal tdX As TextDocument, ByVal CodeEl As CodeElement, ByRef RegionList As SortedList, ByVal NewOrderList As SortedList, ByRef OldOrderList As SortedList, ByVal DirectiveList As SortedList) As Integer
    '// *************************************************************
    '// Function returns a maximum number of region levels.
    '// *************************************************************
    Dim I As Integer
    Dim siOne, siTwo As stItemToDelete
    Dim epF, epG As EditPoint

    Dim srs As stRegionStack
    Dim sr As stRegion

    Dim iLastLine, iLevels As Integer
    Dim rek As CSortProcedures.CRegionKeys
    Dim eState As eeRegion

    Dim RegionStack As New Stack
    Dim RegionListFound As New SortedList
    Dim RegionListTemp As New SortedList

    Dim sTemp As String = ""

    Dim iLenBegReg As Integer = 0 '// length of beginning region directive
    Dim sBegReg As String = ""    '// beginning region directive
    Dim iLenEndReg As Integer = 0
    Dim sEndReg As String = ""

    Dim chStarLine As Integer

    iLevels = 1
    rek = New CRegionKeys(m_SortSettings.RegionsAtEnd)
    eState = eeRegion.Region_End

    If m_LanguageType = Globals.ELanguageType.eltVBasic Then
      sBegReg = S_VB_REGION
      iLenBegReg = S_VB_REGION.Length
      sEndReg = S_VB_ENDREG
      iLenEndReg = S_VB_ENDREG.Length
    ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
      sBegReg = S_CS_REGION
      iLenBegReg = S_CS_REGION.Length
      sEndReg = S_CS_ENDREG
      iLenEndReg = S_CS_ENDREG.Length
    End If

    '// Get the region list by looking for the using the start
    '// point and end point of the module or class

    For I = (-1) To (OldOrderList.Count - 1)
      If I = -1 Then
        If Not CodeEl Is Nothing Then
          epF = CodeEl.StartPoint.CreateEditPoint()
          chStarLine = epF.Line + 1
        Else
          epF = tdX.StartPoint.CreateEditPoint()
          chStarLine = epF.Line
        End If
        siTwo = New stItemToDelete
        siTwo = OldOrderList(OldOrderList.GetKey(I + 1))
        iLastLine = siTwo.StartLine - 1
      Else
        If I = OldOrderList.Count - 1 Then
          siOne = OldOrderList(OldOrderList.GetKey(I))
          chStarLine = siOne.EndLine + 1
          If Not CodeEl Is Nothing Then
            epF = CodeEl.EndPoint.CreateEditPoint()
          Else
            epF = tdX.EndPoint.CreateEditPoint()
          End If
          iLastLine = epF.Line - 1
        Else
          Dim s As stItemToDelete = New stItemToDelete
          s = OldOrderList(OldOrderList.GetKey(I))
          chStarLine = s.EndLine + 1
          s = OldOrderList(OldOrderList.GetKey(I + 1))
          iLastLine = s.StartLine - 1
        End If
      End If

      ' When the next member starts right after the previous one ends, the gap is empty and
      ' nothing is scanned.
      If chStarLine <= iLastLine Then
        If Not CodeEl Is Nothing Then
          epF = CodeEl.StartPoint.CreateEditPoint()
        Else
          epF = tdX.StartPoint.CreateEditPoint()
        End If
        epF.MoveToLineAndOffset(chStarLine, 1)

        While epF.Line <= iLastLine

          sTemp = epF.GetLines(epF.Line, epF.Line + 1)
          sTemp = sTemp.Trim()

          Try
            ' Directives are recognised only at the start of the trimmed line. A shorter line
            ' makes Substring throw, and the catch moves on to the next line.
            If sTemp.Substring(0, iLenBegReg).Equals(sBegReg) Then   ' //"#Region"
              If Not CodeEl Is Nothing Then
                epG = CodeEl.StartPoint.CreateEditPoint()
              Else
                epG = tdX.StartPoint.CreateEditPoint()
              End If
              epG.MoveToLineAndOffset(epF.Line, 1)
              ' // regions inside directives are skipped
              If Me.IsLineInsideDirective(epG.Line, DirectiveList) Then Exit Try

              ' // if #region is preceded by commented lines
              If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                ' The directive's start is pulled up over attached comment lines, so those lines
                ' are deleted and rewritten together with the directive.
                VBGetFirstLine(epG)       '// make one-line text
              ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
                CSGetFirstLine(epG)
              End If

              Dim r2 As stItemToDelete
              r2.StartLine = epG.Line
              r2.EndLine = epF.Line
              ' The directive's range, attached comments included, is kept so that it joins
              ' OldOrderList further down.
              RegionListTemp.Add(r2.StartLine, r2)

              ' Nesting trace: #Region A gives "001". A nested #Region B calls Add and then Inc,
              ' giving "001001" and raising the level count to 2. Closing B only flips the state,
              ' closing A calls Delete to get back to "001", and a following #Region C then gets
              ' "002".
              If eState = eeRegion.Region_Begin Then
                rek.Add()
                If CInt(rek.KeyLength / rek.SubKeyLength) > iLevels Then
                  iLevels += 1
                End If
              Else
                eState = eeRegion.Region_Begin
              End If
              rek.Inc()
              ' The name is everything after the directive word, quotes included. For a VB line
              ' #Region "Helpers" it is "Helpers" in quotes, which Step4 writes back after the
              ' directive word.
              srs.Name = sTemp.Substring(iLenBegReg, sTemp.Length - iLenBegReg).Trim()
              srs.Key = rek.Key
              srs.Line = epF.Line
              srs.LinesBefore = r2.EndLine - r2.StartLine
              RegionStack.Push(srs)
              '
              '// idea: collect all comments after the
              '// line begining with a "#Region" or
              '// "#End Region" directive
              '
            ElseIf sTemp.Substring(0, iLenEndReg).Equals(sEndReg) Then   ' //"#End Region"
              If Not CodeEl Is Nothing Then
                epG = CodeEl.StartPoint.CreateEditPoint()
              Else
                epG = tdX.StartPoint.CreateEditPoint()
              End If
              epG.MoveToLineAndOffset(epF.Line, 1)
              ' // regions inside directives are skipped
              If Me.IsLineInsideDirective(epG.Line, DirectiveList) Then Exit Try

              ' // if #End Region is preceded by commented lines
              If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                VBGetFirstLine(epG)       '// make one-line text
              ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
                CSGetFirstLine(epG)
              End If

              Dim r2 As stItemToDelete
              r2.StartLine = epG.Line
              r2.EndLine = epF.Line
              RegionListTemp.Add(r2.StartLine, r2)

              If eState = eeRegion.Region_Begin Then
                eState = eeRegion.Region_End
              Else
                rek.Delete()
              End If

              ' An #End Region with no open region makes Pop throw, and the catch then skips the
              ' rest of that line's handling.
              srs = RegionStack.Pop()
              Dim epNew As EditPoint
              If Not CodeEl Is Nothing Then
                epNew = CodeEl.StartPoint.CreateEditPoint()
              Else
                epNew = tdX.StartPoint.CreateEditPoint()
              End If
              '
              sr.Name = srs.Name
              sr.StartLine = srs.Line
              sr.LinesBeforeStartLine = srs.LinesBefore
              '//
              Dim iStartPostion As Integer = srs.Line - srs.LinesBefore
              Dim iStartLine As Integer = srs.LinesBefore
              epNew.MoveToLineAndOffset(iStartPostion, 1)
              epNew.StartOfLine()
              Try
                If iStartLine > 0 Then
                  sr.TextBeforeStartLine = epNew.GetLines(iStartPostion, iStartPostion + iStartLine)
                Else
                  sr.TextBeforeStartLine = ""
                End If
              Catch
                sr.TextBeforeStartLine = ""
              End Try
              sr.EndLine = epF.Line
              sr.LinesBeforeEndLine = r2.EndLine - r2.StartLine
              '//
              sr.CommentsAfter = ObtainCommnets(tdX, epF)
              '//
              iStartPostion = r2.StartLine
              iStartLine = r2.EndLine - r2.StartLine
              epNew.MoveToLineAndOffset(iStartPostion, 1)
              epNew.StartOfLine()
              Try
                If iStartLine > 0 Then
                  sr.TextBeforeEndLine = epNew.GetLines(iStartPostion, iStartPostion + iStartLine)
                Else
                  sr.TextBeforeEndLine = ""
                End If
              Catch
                sr.TextBeforeEndLine = ""
              End Try
              sr.HasCodeElements = False
              sr.Key = srs.Key
              ' Regions are keyed by their start line, so the list runs top to bottom and Step3
              ' can search it from the bottom for the innermost region.
              RegionListFound.Add(sr.StartLine, sr)
            End If
          Catch ex As Exception
          End Try
          epF.LineDown(1)
        End While
      End If
    Next

    '// Keep only the regions below the first sortable line.
    For I = 0 To RegionListFound.Count - 1
      sr = RegionListFound(RegionListFound.GetKey(I))
      ' Regions that begin at or above the first sortable line are not rebuilt. Their
      ' end-directive entry is dropped here so the directive stays in the text.
      If sr.StartLine > m_iFirstLine Then
        RegionList.Add(sr.StartLine, sr)
      Else
        ' The end directive's entry is keyed by its first absorbed line, which is EndLine minus
        ' the lines attached above it.
        RegionListTemp.Remove(sr.EndLine - sr.LinesBeforeEndLine)
      End If
    Next

    '// Region directive lines are deleted together with the code elements.
    For I = 0 To RegionListTemp.Count - 1
      Dim s As stItemToDelete = New stItemToDelete
      s = RegionListTemp(RegionListTemp.GetKey(I))
      ' Directive ranges below the first sortable line join the deletion list, because Step4
      ' rewrites them into member bodies.
      If s.StartLine > m_iFirstLine Then
        OldOrderList.Add(s.StartLine, s)
      End If
    Next

    Return iLevels

  End Function

  ''' <summary>
  ''' Returns the text from the first comment marker to the end of the given line. When the line has
  ''' no marker, IndexOf gives -1, Substring throws and the result stays empty.
  ''' </summary>
  Private Function ObtainCommnets(ByVal tdX As TextDocument, ByVal epX As EditPoint) As String
    '// *************************************************************
    '// Returns the trailing comment of the line at epX.
    '// *************************************************************
    Dim iLine As Integer
    Dim sResult As String = ""
    Dim sTemp As String = ""
    Dim sComment As String = ""
    Dim iPos As Integer
    Try
      iLine = epX.Line
      sTemp = epX.GetLines(iLine, iLine + 1)
      If m_LanguageType = Globals.ELanguageType.eltVBasic Then
        sComment = "'" 'VB
      ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
        sComment = "//" 'CS
      End If
      iPos = sTemp.IndexOf(sComment)
      sResult = sTemp.Substring(iPos)
    Catch
    End Try
    Return sResult
  End Function

  ''' <summary>
  ''' Prefixes every key with a fixed-width region prefix so members group by region before their
  ''' own sort key. It also switches region members to SecondKey when sorting inside regions is off.
  ''' </summary>
  Private Sub SortCodeEL_Step3_ModifyCodeElKeys(ByVal RegionList As SortedList, ByRef NewOrderList As SortedList, ByVal Levels As Integer)
    '// *************************************************************
    '// Modify the keys in the new order list
    '// for those cases where there are region
    '// or condition complier commands involved
    '// in code elements
    '// *************************************************************
    Dim bFlag As Boolean
    Dim I As Integer
    Dim siTemp As CItem
    Dim j As Integer
    Dim rek As CRegionKeys
    Dim srRegion As stRegion
    Dim sKeyNew As String
    Dim sKeyEmpty As String = ""
    Dim sKeyMax As String = ""
    srRegion.Key = ""

    Dim vsDescendingComparer As SortedList
    ' Copying into a list with the chosen comparer orders the items by their current keys before
    ' the prefixes are added.
    If Me.m_SortSettings.SignatureIsCaseSensitive = True Then
      vsDescendingComparer = New SortedList(New CaseSensitiveComparer)
    Else
      vsDescendingComparer = New SortedList(New System.Collections.CaseInsensitiveComparer)
    End If

    For I = 0 To NewOrderList.Count - 1
      siTemp = DirectCast(NewOrderList(NewOrderList.GetKey(I)), CItem)
      vsDescendingComparer.Add(siTemp.Key, siTemp)
    Next
    NewOrderList.Clear()
    rek = New CRegionKeys(m_SortSettings.RegionsAtEnd)
    ' Both prefixes are Levels subkeys wide, so region prefixes and the unregioned prefix always
    ' have the same length.
    sKeyEmpty = rek.EmptyKey(Levels)
    sKeyMax = rek.MaxKey(Levels)

    For I = 0 To vsDescendingComparer.Count - 1
      siTemp = DirectCast(vsDescendingComparer(vsDescendingComparer.GetKey(I)), CItem)
      bFlag = False
      ' The search runs from the last region to the first, so the innermost region containing the
      ' member is found first.
      For j = RegionList.Count - 1 To 0 Step -1
        srRegion = RegionList(RegionList.GetKey(j))
        '//
        '// if it is bounded by the region, push
        '// its key next to the region key
        '//
        If (siTemp.LineStart > srRegion.StartLine) And _
          (siTemp.LineEnd < srRegion.EndLine) Then
          ' Containment is strict: the member must start after the region's start directive and
          ' end before its end directive.
          bFlag = True
          Exit For
        End If
      Next
      If bFlag Then
        If Not (m_SortSettings.SortInsideRegions) Then
          ' With sorting inside regions off, the original line order is kept within each region,
          ' because SecondKey is the padded start line.
          siTemp.Key = siTemp.SecondKey
        End If
        sKeyNew = ""
        ' The region key is padded to the full width. With key "001" and two levels, the prefix is
        ' "001000".
        sKeyNew = Left(srRegion.Key & sKeyEmpty, sKeyEmpty.Length)
        siTemp.Key = sKeyNew & siTemp.Key
      Else
        ' Members outside every region get the prefix from MaxKey, so they sort after or before
        ' every region depending on RegionsAtEnd.
        siTemp.Key = sKeyMax & siTemp.Key
      End If
      ' NewOrderList keeps its own comparer, so the prefixed keys are ordered by region first and
      ' then by the original sort key.
      NewOrderList.Add(siTemp.Key, siTemp)
    Next
  End Sub

  ''' <summary>
  ''' Moves region directives into member bodies. The first member carrying a region's key prefix
  ''' gets the start directive and the text above it, and the last member gets the end directive.
  ''' Regions with no member become placeholder items.
  ''' </summary>
  Private Sub SortCodeEL_Step4_AddRegionsToCodeEls(ByVal RegionList As SortedList, ByRef NewOrderList As SortedList)
    '// *************************************************************
    '// Procedure adds a region to an appropriate element
    '// or adds a small item to a list.
    '// *************************************************************
    Dim I, J As Integer
    Dim siTemp As CItem
    Dim lLenKey As Integer
    Dim srR As stRegion
    Dim sRegion As String = ""
    Dim sEndReg As String = ""

    If m_LanguageType = Globals.ELanguageType.eltVBasic Then
      sRegion = S_VB_REGION
      sEndReg = S_VB_ENDREG
    ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
      sRegion = S_CS_REGION
      sEndReg = S_CS_ENDREG
    End If

    Try
      For I = 0 To RegionList.Count - 1
        srR = RegionList(RegionList.GetKey(I))
        lLenKey = srR.Key.Length

        ' // The region start goes before the first element of the region.
        For J = 0 To NewOrderList.Count - 1
          siTemp = DirectCast(NewOrderList(NewOrderList.GetKey(J)), CItem)
          If siTemp.Key.Length >= lLenKey Then
            ' Keys are compared case-insensitively over the region key's length, so the outer
            ' region "001" also matches members of a nested "001001".
            If srR.Key.ToLower.Equals(siTemp.Key.Substring(0, lLenKey).ToLower) Then

              NewOrderList.Remove(siTemp.Key)
              If srR.LinesBeforeStartLine > 0 Then
                ' The text attached above the original directive is put back in front of the
                ' rebuilt #Region line, followed by the member's own body.
                siTemp.Body = srR.TextBeforeStartLine & _
                  Environment.NewLine & sRegion & " " & srR.Name & _
                  Environment.NewLine & siTemp.Body
              Else
                siTemp.Body = sRegion & " " & srR.Name & Environment.NewLine & _
                  siTemp.Body
              End If
              NewOrderList.Add(siTemp.Key, siTemp)
              If Not (srR.HasCodeElements) Then
                srR.HasCodeElements = True
                ' srR is a copy of the stored structure, so the flag has to be written back into
                ' the list by index.
                RegionList.SetByIndex(I, srR)
              End If
              Exit For
            End If
          End If
        Next

        ' // The region end goes after the last element of the region.
        For J = NewOrderList.Count - 1 To 0 Step -1

          ' Searching from the end of the list finds the last member of the region, which receives
          ' the end directive and the comment that followed it.
          siTemp = DirectCast(NewOrderList(NewOrderList.GetKey(J)), CItem)
          If siTemp.Key.Length >= lLenKey Then
            If srR.Key.ToLower.Equals(siTemp.Key.Substring(0, lLenKey).ToLower) Then

              NewOrderList.Remove(siTemp.Key)
              If srR.LinesBeforeEndLine > 0 Then
                siTemp.Body = siTemp.Body & _
                  Environment.NewLine & srR.TextBeforeEndLine & _
                  Environment.NewLine & sEndReg & srR.CommentsAfter
              Else
                siTemp.Body = siTemp.Body & Environment.NewLine & sEndReg & _
                  srR.CommentsAfter
              End If
              NewOrderList.Add(siTemp.Key, siTemp)
              If Not (srR.HasCodeElements) Then
                srR.HasCodeElements = True
                RegionList.SetByIndex(I, srR)
              End If
              Exit For
            End If
          End If
        Next

        '// if the region is empty, add a small item
        If Not (srR.HasCodeElements) Then
          ' A region with no member is kept as a placeholder item whose body is just the two
          ' directives and their attached text.
          siTemp = New CItem
          siTemp.Body = srR.TextBeforeStartLine & Environment.NewLine & sRegion & _
                " " & srR.Name & Environment.NewLine & srR.TextBeforeEndLine & _
                Environment.NewLine & sEndReg & srR.CommentsAfter
          ' The key begins with the region key, so the placeholder sorts at the region's position
          ' among the other items.
          siTemp.Key = srR.Key & "_"
          NewOrderList.Add(siTemp.Key, siTemp)
        End If
      Next

    Catch ex As Exception
      Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Deletes every range in OldOrderList, members and region directives alike.
  ''' </summary>
  Private Sub SortCodeEL_Step5_DeleteCodeElsInOldOrder(ByVal tdX As TextDocument, ByVal OldOrderList As SortedList)
    '// *************************************************************
    '// Procedure deletes code elements at the position
    '// defined by the edit points in the OldOrderList.
    '// Iterate the list backwards removing code elements
    '// the number of lines it takes up.
    '// *************************************************************
    Dim ep2 As EditPoint = tdX.CreateEditPoint(Nothing)
    Dim ep1 As EditPoint = tdX.CreateEditPoint(Nothing)

    Dim I As Integer
    Dim si As stItemToDelete
    Dim epOne As EditPoint

    Try
      For I = (OldOrderList.Count - 1) To 0 Step -1
        si = OldOrderList(OldOrderList.GetKey(I))
        ep2.StartOfDocument()
        ep2.MoveToLineAndOffset(si.StartLine, 1)
        ep2.StartOfLine()

        ep1.StartOfDocument()
        Try
          ' When the range ends on the last line, line EndLine + 1 does not exist. A line break is
          ' appended at the end of the document and the move is tried again.
          ep1.MoveToLineAndOffset(si.EndLine + 1, 1)
        Catch
          epOne = ep2.CreateEditPoint
          epOne.EndOfDocument()
          epOne.Insert(Environment.NewLine)
          ep1.StartOfDocument()
          ep1.MoveToLineAndOffset(si.EndLine + 1, 1)
        End Try
        ep1.StartOfLine()
        ' Deleting from the start of StartLine to the start of EndLine + 1 removes whole lines,
        ' line breaks included.
        ep2.Delete(ep1)
      Next
    Catch ex As Exception
      Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Concatenates all item bodies in key order and inserts them at the line where the topmost
  ''' deleted range began.
  ''' </summary>
  Private Sub SortCodeEL_Step6_AddCodeElsInNewOrder(ByVal tdX As TextDocument, ByVal CodeEl As CodeElement, ByVal NewOrderList As SortedList, ByVal OldOrderList As SortedList)
    '// *************************************************************
    '// Add from the new order list a full set of code at the
    '// first (assuming last pocedure starts deletion) position in
    '// the old ordered list.
    '// *************************************************************
    Dim j As Integer
    Dim itd As CItem
    Dim sOut As String = ""
    Dim I As Integer
    Dim siResult As stItemToDelete
    Dim a, z1 As EditPoint

    If Not CodeEl Is Nothing Then
      ' Both points start at the element's start, attributes included. z1 stays there while a
      ' moves to the insertion line, so the two can bound a formatting range.
      z1 = Me.Get_StartPoint(CodeEl, m_LanguageType)
      a = Me.Get_StartPoint(CodeEl, m_LanguageType)
    Else
      z1 = tdX.StartPoint.CreateEditPoint
      a = tdX.StartPoint.CreateEditPoint
    End If

    '// fill text buffer with a new sorted content
    For j = 0 To NewOrderList.Count - 1
      ' Every body is followed by CR LF, so each member, region directive or placeholder begins on
      ' a new line.
      itd = CType(NewOrderList(NewOrderList.GetKey(j)), CItem)
      sOut &= itd.Body & vbCrLf
    Next
    siResult = OldOrderList(OldOrderList.GetKey(0))
    I = siResult.StartLine
    With a
      .StartOfDocument()
      Try
        ' If the document has become shorter than the target line, a line break is appended and
        ' the move is tried again.
        .MoveToLineAndOffset(I, 1)
      Catch
        Dim ep As EditPoint = z1.CreateEditPoint
        ep.EndOfDocument()
        ep.Insert(Environment.NewLine)
        .StartOfDocument()
        .MoveToLineAndOffset(I, 1)
      End Try
      .StartOfLine()
      ' After Insert the point sits at the end of the inserted text, which is the far end of the
      ' formatting range below.
      .Insert(sOut)
    End With '//a

    If CodeEl Is Nothing Then
      '// VB.NET only
      If m_LanguageType = Globals.ELanguageType.eltVBasic Then
        ' At document level only VB text is reformatted, from the start of the document to the end
        ' of the inserted block.
        z1.SmartFormat(a)
      End If
    End If

  End Sub

  Private Function HasProperCEToSort(ByVal ceXs As CodeElements) As Boolean
    '// *****************************************************************
    '// Determines if there are code elements of the code model, which 
    '// can be sorted, in the collection.
    '// Used in SortDocument().
    '// *****************************************************************
    Dim ceX As CodeElement
    Dim bRes As Boolean = False
    ' Returns True on the first element of a listed kind, namespaces included, and False for an
    ' empty collection.
    For Each ceX In ceXs
      Select Case ceX.Kind
        Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementFunction, _
          vsCMElement.vsCMElementVariable, vsCMElement.vsCMElementProperty, _
          vsCMElement.vsCMElementNamespace, vsCMElement.vsCMElementInterface, _
          vsCMElement.vsCMElementDelegate, vsCMElement.vsCMElementEnum, _
          vsCMElement.vsCMElementStruct, vsCMElement.vsCMElementEventsDeclaration, _
          vsCMElement.vsCMElementDeclareDecl, vsCMElement.vsCMElementEvent
          bRes = True
          Exit For
      End Select
    Next
    Return bRes
  End Function

#End Region

  ''' <summary>
  ''' Sorts the top-level elements of one document as whole blocks. It then visits each namespace,
  ''' class, module and interface through SortDocumentItem so their members are sorted too. The
  ''' source-control check happens here, before anything changes.
  ''' </summary>
  Private Sub SortDocument(ByVal tdX As TextDocument, Optional ByVal NoStatusToPane As Boolean = False)
    '// *************************************************************
    '// Routine gets code elements from a TextDocument.
    '// Then sorts a corresponding list of code elements by methods of
    '// "Code Model Object Model for Visual Studio .Net"
    '// *************************************************************
    Dim ok As Boolean = False
    Try
      ' A failure or exception from the modifiable check ends the sort with nothing changed.
      If Not IdeSupport.InsureDocumentIsModifiable(tdX.DTE, tdX.Parent) Then
        MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, S_APP_NAME)
        Exit Sub
      End If
      ok = True
    Catch
    End Try
    If ok = False Then
      Exit Sub
    End If

    Dim cecMembers As CodeElements

    Try
      ' A document without a file code model cannot be sorted and is left as is.
      cecMembers = tdX.Parent.ProjectItem.FileCodeModel.CodeElements
    Catch
      Exit Sub
    End Try

    If cecMembers.Count > 0 Then
      If HasProperCEToSort(cecMembers) = True Then
        Dim ceX As CodeElement
        Dim CaseSensive As CaseSensitiveComparer
        Dim CaseInSensive As System.Collections.CaseInsensitiveComparer
        Dim NewOrder, OldOrder As SortedList
        Dim colDirectives As SortedList
        Dim colRegions As SortedList
        Dim iMaxLevels As Integer
        Try
          CaseSensive = New CaseSensitiveComparer
          CaseInSensive = New System.Collections.CaseInsensitiveComparer

          NewOrder = New SortedList(CaseInSensive)
          If m_SortSettings.SignatureIsCaseSensitive = True Then
            NewOrder = New SortedList(CaseSensive)
          End If
          OldOrder = New SortedList
          colDirectives = New SortedList()
          colRegions = New SortedList()

          ' m_iFirstLine is set before the steps, so Step1 and Step2 ignore anything above the
          ' first sortable element. The top-level pass uses member filtering False, which moves
          ' only namespaces, types and modules.
          m_iFirstLine = Me.GetFirstMinimalLine(cecMembers)

          '// Build Directive List
          Call SortCodeEL_Step0_BuildDirectiveList(tdX, Nothing, colDirectives)

          '// =============================================================
          '// build code element list
          '// =============================================================
          Call SortCodeEL_Step1_BuildCodeElList(cecMembers, _
            False, colDirectives, NewOrder, OldOrder)

          '// If there is no item in OldOrder, this indicates
          '// an empty file - no code elements are listed for sorting

          If OldOrder.Count > 0 Then

            '// =============================================================
            '// build region list
            '// =============================================================
            iMaxLevels = SortCodeEL_Step2_BuildRegionList(tdX, Nothing, colRegions, NewOrder, OldOrder, colDirectives)

            '// =============================================================
            '// modify keys in new order list
            '// =============================================================
            Call SortCodeEL_Step3_ModifyCodeElKeys(colRegions, NewOrder, iMaxLevels)

            '// =============================================================
            '// add regions to code elements
            '// =============================================================
            Call SortCodeEL_Step4_AddRegionsToCodeEls(colRegions, NewOrder)

            '// =============================================================
            '// delete code elements from document (old order)
            '// =============================================================
            Call SortCodeEL_Step5_DeleteCodeElsInOldOrder(tdX, OldOrder)

            '// =============================================================
            '// add code elements at edit point (new order)
            '// =============================================================
            Call SortCodeEL_Step6_AddCodeElsInNewOrder(tdX, Nothing, NewOrder, OldOrder)

          End If  '// OldOrder

          NewOrder = Nothing
          OldOrder = Nothing
          colRegions = Nothing
          colDirectives = Nothing
          CaseSensive = Nothing
          CaseInSensive = Nothing
          ' The top-level collection is walked after the rewrite, and each container is sorted
          ' through its own code model element.
          For Each ceX In cecMembers
            If ceX.Kind = vsCMElement.vsCMElementNamespace Or _
              ceX.Kind = vsCMElement.vsCMElementClass Or _
              ceX.Kind = vsCMElement.vsCMElementModule Or _
              ceX.Kind = vsCMElement.vsCMElementInterface Then
              Call SortDocumentItem(ceX, tdX)
            End If
          Next
        Catch ex As Exception
          Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", ex)

        Finally
          NewOrder = Nothing
          OldOrder = Nothing
          colRegions = Nothing
          colDirectives = Nothing
          CaseSensive = Nothing
          CaseInSensive = Nothing
        End Try

        ' Project sorts report each document in the output pane.
        If NoStatusToPane = False Then '//  do we need this for object report
          m_owPane.AddLine("Sorted members in document: " & m_oSuppUtil.GetStatusName(tdX.Parent.ProjectItem), False)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Returns the logical first line of the first sortable element in collection order. It returns 0
  ''' when there is none, when the language is neither VB nor C#, or when the code model throws.
  ''' </summary>
  Private Function GetFirstMinimalLine(ByVal ceXs As CodeElements) As Integer
    '// *************************************************************
    '// Returns the first logical line of the first sortable element.
    '// *************************************************************
    Dim ep As EditPoint = Nothing
    Dim I As Integer = 0
    Dim ceX As CodeElement
    Try
      For Each ceX In ceXs
        If Me.CanSortCodeElement(ceX, False) = False Then
          Continue For '//next
        End If

        If m_LanguageType = Globals.ELanguageType.eltVBasic Then
          ep = Me.Get_StartPoint(ceX, Globals.ELanguageType.eltVBasic)
          VBGetFirstLine(ep)
          I = ep.Line
        ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
          ep = Me.Get_StartPoint(ceX, Globals.ELanguageType.eltCSharp)
          CSGetFirstLine(ep)
          I = ep.Line
        Else
          I = 0
        End If

        ' Only the first sortable element is examined.
        Exit For
      Next
      Return I
    Catch
      Return 0
    End Try
  End Function

  ''' <summary>
  ''' Walks namespaces recursively and hands each class, module or interface to SortCodeEL with the
  ''' modifiable check on. Namespaces themselves are never reordered here.
  ''' </summary>
  Private Sub SortDocumentItem(ByVal ceX As CodeElement, ByVal tdX As TextDocument)
    If ceX Is Nothing Then
      Exit Sub
    End If
    Dim ceChild As CodeElement
    Dim cecChildren As IEnumerator
    Dim ceNs As CodeNamespace

    '// All namespaces beginning from a root namespace must be
    '// enumerated first recursively, before any code elements will be
    '// analyzed in each namespace to sort them.
    Select Case ceX.Kind
      Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
        Call SortCodeEL(ceX, tdX, False, True)
      Case vsCMElement.vsCMElementInterface
        Call SortCodeEL(ceX, tdX, False, True)
      Case vsCMElement.vsCMElementNamespace
        ceNs = ceX
        Try
          ' A COM failure while reading namespace members skips that namespace only.
          cecChildren = ceNs.Members.GetEnumerator
        Catch ex As System.Runtime.InteropServices.COMException
          cecChildren = Nothing
        End Try
        If Not cecChildren Is Nothing Then
          cecChildren.Reset()
          While cecChildren.MoveNext
            ceChild = cecChildren.Current
            SortDocumentItem(ceChild, tdX)
          End While
        End If
    End Select
  End Sub

  ''' <summary>
  ''' Sorts every item of a project unless a stop was requested. Solution-item and web-site projects
  ''' are walked without reading a project language; SortProjectItem sets the language per item
  ''' anyway.
  ''' </summary>
  Private Sub SortProject(ByVal prjX As Project)
    If m_bOperationStopped Then Exit Sub
    '// -----------------------------------------------------------------

    If prjX Is Nothing Then
      Exit Sub
    End If
    If prjX.Kind.Equals("{66A26720-8FB5-11D2-AA7E-00C04F688DDE}") Then        '// 1) Solution items
      Me.SortProjectItems(prjX.ProjectItems)
    ElseIf prjX.Kind.Equals("{E24C65DC-7377-472b-9ABA-BC803B73C61A}") Then   '// 2) Web site project
      Me.SortProjectItems(prjX.ProjectItems)
    Else                                                              '// 3) Any other project
      Try
        m_LanguageType = GetLanguageType(prjX.CodeModel.Language)
      Catch
      End Try
      Me.SortProjectItems(prjX.ProjectItems)
    End If
  End Sub

  ''' <summary>
  ''' Sorts one project item. It opens the document if needed, sorts when the language is VB or C#
  ''' and the item is not excluded, then closes what it opened unless the sort left the document
  ''' modified.
  ''' </summary>
  Private Sub SortProjectItem(ByVal piX As ProjectItem)
    Dim bProjectItemOpen, bNotDocumentProjectItem As Boolean
    Dim sName As String = ""
    Dim cmF As FileCodeModel = Nothing
    Dim sLang As String

    ' A stop request is recorded in m_bOperationStopped, so the calling loops unwind as well.
    If Globals.Utils.IsOperationStopRequested Then
      m_bOperationStopped = True
      Exit Sub
    End If

    Dim dc As EnvDTE.Document = Nothing
    Dim doc As EnvDTE.Window = Nothing
    Dim tdX As TextDocument = Nothing
    bProjectItemOpen = False
    bNotDocumentProjectItem = False
    sName = piX.Name.Trim

    If piX Is Nothing Then Exit Sub  ' bypass project null objects (unsaved projects)
    sLang = GetProjectItemLanguage(piX)
    ' The language is resolved per item, which lets a single project run mix VB and C# documents.
    m_LanguageType = GetLanguageType(sLang)
    If m_LanguageType = Globals.ELanguageType.eltOther Then
      Exit Sub
    End If

    Try
      dc = piX.Document
    Catch
    End Try

    ' When the item already has a document, only a missing text document leads to opening a
    ' window, and bNotDocumentProjectItem records that the window was opened here. Otherwise the
    ' item is opened and bProjectItemOpen records that the document was opened here.
    If Not dc Is Nothing Then
      tdX = dc.Object("TextDocument")
      If (tdX Is Nothing) Then
        Try
          doc = piX.Open("{7651A701-06E5-11D1-8EBD-00A0C90F26EA}")
          tdX = doc.Document.Object("TextDocument")
          bNotDocumentProjectItem = Not doc Is Nothing
        Catch
          tdX = Nothing
        End Try
      End If
    Else
      Try
        doc = piX.Open("{7651A701-06E5-11D1-8EBD-00A0C90F26EA}")
        dc = piX.Document
        tdX = dc.Object("TextDocument")
        bProjectItemOpen = Not dc Is Nothing
      Catch
        tdX = Nothing
      End Try
    End If
    If Not tdX Is Nothing Then
      Dim oDteSupport As CDTESupport = New CDTESupport
      Dim sGetLanguageTypeName As EDocLanguage = EDocLanguage.eLanOther
      ' Sorting needs a recognised document language and the item must not be excluded by
      ' m_oPI.IsExceptedProjectItem.
      If oDteSupport.DocumentLanguage(tdX.Parent, sGetLanguageTypeName, False).Length > 0 Then
        If Not (m_oPI.IsExceptedProjectItem(piX, oAppSettings_HKCU)) Then
          SortDocument(tdX, False)
        End If
      End If
      ' A modified document in a hidden window is recorded in m_OpenDocs for the final list.
      ' Documents left unmodified are closed without saving if this method opened them.
      If tdX.Parent.ProjectItem.IsDirty Then
        If Not doc Is Nothing Then
          If Not doc.Visible Then
            m_OpenDocs.Add(piX)
          End If
        End If
      Else
        If bNotDocumentProjectItem Then
          doc.Close(vsSaveChanges.vsSaveChangesNo)
        End If
        If bProjectItemOpen Then
          dc.Close(vsSaveChanges.vsSaveChangesNo)
        End If
      End If
    Else
      If bNotDocumentProjectItem Then
        doc.Close(vsSaveChanges.vsSaveChangesNo)
      End If
      If bProjectItemOpen Then
        dc.Close(vsSaveChanges.vsSaveChangesNo)
      End If
    End If
  End Sub

  Private Sub SortProjectItems(ByVal piXs As ProjectItems)
    ' With On Error Resume Next any failing statement, for one item or the whole loop, is skipped
    ' and execution carries on.
    On Error Resume Next
    If m_bOperationStopped Then Exit Sub
    '// -----------------------------------------------------------------

    If piXs Is Nothing Then
      Exit Sub
    End If
    Dim I As Integer

    For I = 1 To piXs.Count
      Dim piX As ProjectItem
      piX = Nothing
      piX = piXs.Item(I)
      If piX IsNot Nothing Then
        If piX.SubProject IsNot Nothing Then
          Call SortProject(piX.SubProject)
          If m_bOperationStopped Then
            Exit Sub
          End If
        Else

          ' // Folders beneath the root folder are project items and in addition are collections.
          If piX.Collection Is piXs Then
            ' An item whose Collection is this same collection is treated as a folder, and its
            ' children are sorted before the folder item itself is counted and processed.
            Dim isF As ProjectItems = Nothing
            isF = piX.ProjectItems
            If (isF IsNot Nothing) Then
              If isF.Count > 0 Then
                SortProjectItems(isF)
              End If
              If m_bOperationStopped Then
                Exit Sub
              End If
            End If
          End If

          ' Progress goes up once per item, matching CountProjectItems, so the status bar reaches
          ' ProgressTotal at the end.
          ProgressCurrent += 1
          Dim sProject As String = "?"
          sProject = piX.ContainingProject.Name
          m_dteMain.StatusBar.Progress(True, "Sorting (press <Ctrl+C> to cancel) " & sProject & "." & piX.Name, _
            ProgressCurrent, ProgressTotal)   '// start/stop progress
          Call SortProjectItem(piX)
          If m_bOperationStopped Then
            Exit Sub
          End If
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Sorts every project in the solution in order, stopping as soon as a stop has been recorded.
  ''' </summary>
  Private Sub SortSolution()
    Dim prjX As Project
    Dim colPrj As EnvDTE.Projects = m_dteMain.Solution.Projects
    For Each prjX In colPrj
      Call SortProject(prjX)
      If m_bOperationStopped Then
        Exit Sub
      End If
    Next
  End Sub

  Public Function GetProjectItemLanguage(ByVal piX As ProjectItem) As String
    On Error Resume Next  '// for faulting objects
    ' With On Error Resume Next, a missing FileCodeModel leaves s unset rather than throwing.
    Dim s As String = piX.FileCodeModel.Language  '// the states are provided for safe sake only
    ' When there is no code model but the item is a web project item, the language is taken from
    ' the .vb or .cs extension. Other items return no language, which GetLanguageType turns into
    ' eltOther.
    If Len(s) = 0 And piX.FileCodeModel Is Nothing Then
      Dim oWebPI As VsWebSite.VSWebProjectItem
      oWebPI = piX.Object
      If Not oWebPI Is Nothing Then
        oWebPI = Nothing
        Dim sFName As String = ""
        sFName = piX.Name.ToLower
        If sFName.EndsWith(".vb") Then
          s = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
        ElseIf sFName.EndsWith(".cs") Then
          s = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
        End If
      End If
    End If
    Return s
  End Function


  '// ************************************************************************************
  '// VB.NET:
  '// EditPoint point travelling functions
  '// ************************************************************************************
  Private Sub VBGetEndLine(ByRef epX As EditPoint)
    '// *************************************************************
    '// Find the end of an "_" continuation area.
    '// *************************************************************
    Dim iLine As Integer
    Dim sBuf As String = ""
    Dim b As Boolean = True

    iLine = epX.Line
    While b
      With epX
        sBuf = .GetLines(.Line, .Line + 1)

        '// stop on a comment, an empty line or a line without continuation
        If IsCommentLine(sBuf, m_LanguageType) Or sBuf.Trim.Length = 0 Or Not Right(sBuf.Trim, 2).Equals(" _") Then
          ' Stops on a comment, a blank line or a line that does not end with a space followed by
          ' an underscore.
          b = False
        Else
          .LineDown()
        End If

      End With
    End While
  End Sub

  Private Sub VBGetFirstLine(ByRef epX As EditPoint)
    '// *************************************************************
    '// Get the first, logical line from
    '// a code element.  This includes the
    '// scanning for comment characters.
    '// It also take into account line continuation
    '// characters (VB.NET) "_".
    '// The line number can be obtained from
    '// the edit point on return.
    '// *************************************************************
    Dim sBuf As String = ""

    Dim b As Boolean = True
    ' The first loop absorbs comment and blank lines above the element, the same way
    ' CSGetFirstLine does but without block comments or #line.
    While b

      With epX
        If .Line = 1 Then
          b = False
          Exit While
        End If

        .LineUp()
        sBuf = .GetLines(.Line, .Line + 1)

        '// test for a plain comment
        If IsCommentLine(sBuf, m_LanguageType) Or sBuf.Trim.Length = 0 Then
          Continue While
        Else
          '// got a real line
          .LineDown()
          b = False
        End If
      End With

    End While

    '// now did we actually find a line like that
    '// of this:
    '// Role(x) = AsScope.Action.Name & _
    '// AsScope.Subject.Name & _
    '// AsScope.RoleType.Name

    '// In this loop, the passed epX argument is forced
    '// to point to the beginning of the instruction
    '// as above
    Do
      If epX.Line = 1 Then Exit Sub
      epX.LineUp()
      sBuf = epX.GetLines(epX.Line, epX.Line + 1)
      sBuf = sBuf.Trim
    Loop While (sBuf.Length > 2 AndAlso (Right(sBuf, 2).Equals(" _")))

    ' The loop always stops one line too high, on the first line without continuation, so LineDown
    ' moves back onto the first continued line.
    epX.LineDown()

  End Sub

End Class
