' Builds, as plain strings, the source text of a strongly typed collection class and its
' enumerator. The CGenerateVBCode part emits Visual Basic enumerator members, one member per
' method, and names parameters through an optional naming object with a fixed-name fallback. The
' CGenerateCSCode part takes every option in its constructor, derives the enumerator class name
' and whether the target is list-shaped or dictionary-shaped, and GetCode then joins the output of
' its member builders in a fixed order. The list-or-dictionary flag decides, in most builders,
' which of two shapes of code is written, so the generated constructors, AddRange methods and
' indexer agree with one another.
Imports SolvaRen

Partial Friend Class StronglyTypedCollection
    Inherits System.Windows.Forms.Form

    Partial Private Class CGenerateVBCode

        ''' <summary>
        ''' Returns the enumerator's constructor as Visual Basic text, with an XML comment first
        ''' when comments are on. The constructor stores the wrapped enumerator in the member named
        ''' by sBase, and every other EnumClass_ method reads that same member.
        ''' </summary>
        Private Function EnumClass_Constructor(ByVal sBase As String) As String
            Dim sCode As String = ""
            Dim sCollectionVariable As String = ""

            If m_GenerateXMLComments = True Then
                sCode = GetXMLComment("The enumerator constructor.")
            End If

            ' The parameter name comes from the naming object when it gives a non-blank name;
            ' otherwise it is the literal "Mappings".
            sCollectionVariable = GetStdParamName("Mappings", m_CollectionName)
            ' A CollectionBase target is enumerated through IEnumerable. The cast matters because
            ' the strongly typed collection may declare its own GetEnumerator returning the custom
            ' enumerator type.
            If m_bCollectionBased Then
                sCode = sCode & _
                    "Public Sub New(" & sCollectionVariable & " As " & m_CollectionName & ")" & Environment.NewLine & _
                    "    MyBase.New()" & Environment.NewLine & _
                    "    Me." & sBase & " = CType(" & sCollectionVariable & ", System.Collections.IEnumerable).GetEnumerator" & Environment.NewLine & _
                    "End Sub" & Environment.NewLine
            Else
                ' A dictionary target is cast to IDictionary so that GetEnumerator yields an
                ' IDictionaryEnumerator. EnumClass_Key, EnumClass_Value and EnumClass_Entry
                ' forward to its Key, Value and Entry.
                sCode = sCode & _
                    "Public Sub New(" & sCollectionVariable & " As " & m_CollectionName & ")" & Environment.NewLine & _
                    "    MyBase.New()" & Environment.NewLine & _
                    "    Me." & sBase & " = CType(" & sCollectionVariable & ", System.Collections.IDictionary).GetEnumerator" & Environment.NewLine & _
                    "End Sub" & Environment.NewLine
            End If

            Return sCode
        End Function

        ''' <summary>
        ''' Emits two Current properties over the same wrapped enumerator. The public one casts to
        ''' the base type, and an explicit IEnumerator.Current implementation returns the raw
        ''' Object, so typed and untyped callers see the same element.
        ''' </summary>
        Private Function EnumClass_Current(ByVal sBase As String) As String
            Dim sCode As String = ""

            If m_GenerateXMLComments = True Then
                sCode = sCode & GetXMLComment("Gets the current element from the collection.")
            End If

            ' With a base name of "Customer", the public property is declared As Customer and its
            ' getter returns CType(sBase.Current, Customer).
            sCode = sCode & _
                "Public ReadOnly Property Current() As " & m_BaseName & Environment.NewLine & _
                "    Get" & Environment.NewLine & _
                "        Return CType(" & sBase & ".Current, " & m_BaseName & ")" & Environment.NewLine & _
                "    End Get" & Environment.NewLine & _
                "End Property" & Environment.NewLine & Environment.NewLine & _
                "ReadOnly Property IEnumerator_Current() As Object Implements System.Collections.IEnumerator.Current" & Environment.NewLine & _
                "    Get" & Environment.NewLine & _
                "        Return " & sBase & ".Current" & Environment.NewLine & _
                "    End Get" & Environment.NewLine & _
                "End Property" & Environment.NewLine

            Return sCode
        End Function

        ''' <summary>
        ''' Emits a public MoveNext and a separate IEnumerator.MoveNext implementation. Both forward
        ''' to the wrapped enumerator, so calling either one advances the same position.
        ''' </summary>
        Private Function EnumClass_MoveNext(ByVal sBase As String) As String
            Dim sCode As String = ""

            If m_GenerateXMLComments = True Then
                sCode = sCode & GetXMLComment("Advances the enumerator to the next element of the collection")
            End If

            ' Both generated bodies return the wrapped enumerator's result unchanged, so False at
            ' the end of the collection passes straight through.
            sCode = sCode & _
                "Public Function MoveNext() As Boolean" & Environment.NewLine & _
                "    Return " & sBase & ".MoveNext" & Environment.NewLine & _
                "End Function" & Environment.NewLine & Environment.NewLine & _
                "Function IEnumerator_MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext" & Environment.NewLine & _
                "    Return " & sBase & ".MoveNext" & Environment.NewLine & _
                "End Function" & Environment.NewLine

            Return sCode
        End Function

        ''' <summary>
        ''' Emits a public Reset and an IEnumerator.Reset implementation. Both forward to the
        ''' wrapped enumerator, so either one rewinds the shared position.
        ''' </summary>
        Private Function EnumClass_Reset(ByVal sBase As String) As String
            Dim sCode As String = ""

            If m_GenerateXMLComments = True Then
                sCode = sCode & GetXMLComment("Sets the enumerator to the first element in the collection")
            End If

            sCode = sCode & _
                "Public Sub Reset()" & Environment.NewLine & _
                "    " & sBase & ".Reset" & Environment.NewLine & _
                "End Sub" & Environment.NewLine & Environment.NewLine & _
                "Sub IEnumerator_Reset() Implements System.Collections.IEnumerator.Reset" & Environment.NewLine & _
                "    " & sBase & ".Reset" & Environment.NewLine & _
                "End Sub" & Environment.NewLine

            Return sCode
        End Function

        ''' <summary>
        ''' Returns an empty string for CollectionBase targets. Only dictionary-shaped enumerators
        ''' implement IDictionaryEnumerator and need a Key member.
        ''' </summary>
        Private Function EnumClass_Key(ByVal sBase As String) As String
            Dim sCode As String = ""

            ' The same check is repeated in EnumClass_Value and EnumClass_Entry, so for
            ' CollectionBase targets all three contribute nothing.
            If m_bCollectionBased = False Then
                If m_GenerateXMLComments = True Then
                    sCode = sCode & GetXMLComment("Gets the key of the current dictionary entry.")
                End If

                sCode = sCode & "ReadOnly Property Key() As Object Implements System.Collections.IDictionaryEnumerator.Key" & Environment.NewLine & _
                    "    Get" & Environment.NewLine & _
                    "        Return " & sBase & ".Key" & Environment.NewLine & _
                    "    End Get" & Environment.NewLine & _
                    "End Property" & Environment.NewLine

            End If

            Return sCode
        End Function

        ''' <summary>
        ''' Emits the IDictionaryEnumerator.Value implementation for dictionary targets only. It
        ''' forwards to the wrapped enumerator's Value as Object, without a cast to the base type.
        ''' </summary>
        Private Function EnumClass_Value(ByVal sBase As String) As String
            Dim sCode As String = ""

            If m_bCollectionBased = False Then
                If m_GenerateXMLComments = True Then
                    sCode = sCode & GetXMLComment("Gets the value of the current dictionary entry.")
                End If

                sCode = sCode & "ReadOnly Property Value() As Object Implements System.Collections.IDictionaryEnumerator.Value" & Environment.NewLine & _
                    "    Get" & Environment.NewLine & _
                    "        Return " & sBase & ".Value" & Environment.NewLine & _
                    "    End Get" & Environment.NewLine & _
                    "End Property" & Environment.NewLine
            End If

            Return sCode
        End Function

        ''' <summary>
        ''' Emits IDictionaryEnumerator.Entry for dictionary targets only, returning the wrapped
        ''' enumerator's DictionaryEntry with its key and value together.
        ''' </summary>
        Private Function EnumClass_Entry(ByVal sBase As String) As String
            Dim sCode As String = ""
            If m_bCollectionBased = False Then
                If m_GenerateXMLComments = True Then
                    sCode = sCode & GetXMLComment("Gets the DictionaryEntry object containing both the key and the value.")
                End If

                sCode = sCode & "ReadOnly Property Entry() As System.Collections.DictionaryEntry Implements System.Collections.IDictionaryEnumerator.Entry" & Environment.NewLine & _
                    "    Get" & Environment.NewLine & _
                    "        Return " & sBase & ".Entry" & Environment.NewLine & _
                    "    End Get" & Environment.NewLine & _
                    "End Property" & Environment.NewLine
            End If

            Return sCode
        End Function

        ''' <summary>
        ''' Resolves a parameter name in two steps: the caller's Name is the default, and the naming
        ''' object's suggestion replaces it only when it is non-blank. For example, "Value" stays
        ''' "Value" when no naming object is set or when it returns only spaces.
        ''' </summary>
        Private Function GetStdParamName(ByVal Name As String, ByVal TypeName As String) As String
            Dim sResult As String = Name
            GetStdParamName = sResult

            ' Without a naming object, sResult keeps Name and the function returns it unchanged.
            If Not m_oStdNames Is Nothing Then
                sResult = m_oStdNames.GetStdArgumentName(Name, TypeName, EFileType.EFile_Basic)
            End If

            ' Blank or whitespace suggestions are ignored, so the default assigned through the
            ' function name stays in place.
            If sResult.Trim().Length > 0 Then
                GetStdParamName = sResult
            End If
        End Function

        ''' <summary>
        ''' Resolves a local variable name the same way as GetStdParamName. It falls back to Name
        ''' when no naming object is set or the suggestion is blank.
        ''' </summary>
        Private Function GetStdVariableName(ByVal Name As String, ByVal TypeName As String) As String
            Dim sResult As String = Name
            GetStdVariableName = sResult

            If Not m_oStdNames Is Nothing Then
                ' Unlike the argument lookup, this call passes an extra 0 to the naming object's
                ' variable-name method.
                sResult = m_oStdNames.GetStdVariableName(Name, TypeName, 0, EFileType.EFile_Basic)
            End If

            If sResult.Trim().Length > 0 Then
                GetStdVariableName = sResult
            End If
        End Function

        ''' <summary>
        ''' Every XML comment in the generated code goes through this single call, with an empty
        ''' second argument and True as the third.
        ''' </summary>
        Private Function GetXMLComment(ByVal SummaryComment As String) As String
            Return Globals.Utils.GetXmlComment(SummaryComment, "", True)
        End Function
    End Class

    Partial Private Class CGenerateCSCode
        ''' <summary>
        ''' Optional naming object. When it is Nothing, every generated parameter and variable name
        ''' falls back to the fixed default passed in.
        ''' </summary>
        Private m_oStdNames As AxCsNamingStandardsNet2K3.CNameBuilder
        Private m_BaseName As String = ""
        Private m_CollectionName As String = ""
        Private m_CollectionModifier As String = ""
        ''' <summary>
        ''' The exact base-class string is compared in the constructor to set m_bCollectionBased.
        ''' </summary>
        Private m_InheritsBase As String = "System.Collections.CollectionBase"
        ''' <summary>
        ''' When True, the enumerator class is written inside the collection class's braces; when
        ''' False, it is written after the closing brace.
        ''' </summary>
        Private m_GenerateEnumAsNested As Boolean = True
        Private m_AddValidation As Boolean = False
        Private m_OnSet As Boolean = False
        Private m_OnInsert As Boolean = False
        Private m_OnRemove As Boolean = False
        Private m_OnClear As Boolean = False
        Private m_OnValidate As Boolean = False
        Private m_OnGet As Boolean = False
        Private m_GenerateXMLComments As Boolean = True
        Private m_EncloseInRegion As Boolean = True
        Private m_Serializable As Boolean = True
        Private m_ListName As String = ""
        ''' <summary>
        ''' Derived in the constructor from the base name and never passed in.
        ''' </summary>
        Private m_EnumeratorClassName As String = ""
        Private m_CodeInNewFile As Boolean = False
        Private m_NamespaceName As String = ""
        ''' <summary>
        ''' True selects list-shaped output (index-based indexer, single-array AddRange). False
        ''' selects dictionary-shaped output (key-based indexer, paired key and value arrays, Keys
        ''' and Values properties).
        ''' </summary>
        Private m_bCollectionBased As Boolean = True

        ''' <summary>
        ''' Copies every option into fields, then derives the two values that depend on them. All
        ''' builder methods read only these fields, so the options are fixed for the life of the
        ''' instance.
        ''' </summary>
        Public Sub New( _
                ByVal StdNamesObject As AxCsNamingStandardsNet2K3.CNameBuilder, _
                ByVal BaseName As String, ByVal CollectionName As String, _
                ByVal CollectionModifier As String, ByVal InheritsBase As String, ByVal GenerateEnumAsNested As Boolean, _
                ByVal AddValidation As Boolean, ByVal OnSet As Boolean, ByVal OnInsert As Boolean, ByVal OnClear As Boolean, _
                ByVal OnRemove As Boolean, ByVal OnValidate As Boolean, ByVal OnGet As Boolean, _
                ByVal GenerateXMLComments As Boolean, ByVal EncloseInRegion As Boolean, _
                ByVal Serializable As Boolean, ByVal ListName As String, ByVal CodeInNewFile As Boolean, ByVal NamespaceName As String)
            m_oStdNames = StdNamesObject
            m_BaseName = BaseName
            m_CollectionName = CollectionName
            m_CollectionModifier = CollectionModifier
            m_InheritsBase = InheritsBase
            m_GenerateEnumAsNested = GenerateEnumAsNested
            m_AddValidation = AddValidation
            m_OnSet = OnSet
            m_OnInsert = OnInsert
            m_OnClear = OnClear
            m_OnRemove = OnRemove
            m_OnValidate = OnValidate
            m_OnGet = OnGet
            m_GenerateXMLComments = GenerateXMLComments
            m_EncloseInRegion = EncloseInRegion
            m_Serializable = Serializable
            m_ListName = ListName
            m_CodeInNewFile = CodeInNewFile
            m_NamespaceName = NamespaceName

            ' For a base name of "Customer", the enumerator class is named "CustomerEnumerator".
            m_EnumeratorClassName = m_BaseName & "Enumerator"
            ' The right-hand "=" is a comparison, so the field is True only when InheritsBase is
            ' exactly "System.Collections.CollectionBase". Any other base string selects the
            ' dictionary-shaped code.
            m_bCollectionBased = m_InheritsBase = "System.Collections.CollectionBase"
        End Sub

        ''' <summary>
        ''' Produces the complete C# text: optional XML comment and Serializable attribute, the
        ''' class header and body built from the member builders, then optional region wrapping and
        ''' file prologue.
        ''' </summary>
        Public Function GetCode() As String
            Dim sCode = ""

            ' The output always starts with a blank line, so it begins on a fresh line wherever it
            ' is inserted.
            sCode = sCode & Environment.NewLine

            If m_GenerateXMLComments = True Then
                sCode = sCode & GetXMLComment("A collection that stores '" & m_BaseName & "' objects.")
            End If

            If (m_Serializable = True) Then
                sCode = sCode & "[Serializable()]" & Environment.NewLine
            End If

            ' Members appear in this fixed order. Because IIf evaluates both arguments,
            ' EnumeratorClass is called for both layouts, and the text not chosen by
            ' m_GenerateEnumAsNested is discarded. In the nested layout, the class's closing brace
            ' comes after the enumerator; otherwise, it comes before.
            sCode = sCode & m_CollectionModifier & " class " & m_CollectionName & " : " & m_InheritsBase & Environment.NewLine & _
                "{" & Environment.NewLine & _
                Environment.NewLine & _
                StdConstructor_Simple() & Environment.NewLine & _
                StdConstructor_Collection() & Environment.NewLine & _
                AddRange_Collection() & Environment.NewLine & _
                StdConstructor_Array() & Environment.NewLine & _
                AddRange_Array() & Environment.NewLine & _
                ParameterfullProperty() & Environment.NewLine & _
                ImplementedProperties() & _
                RegularMethods() & Environment.NewLine & _
                OverridenMethods() & Environment.NewLine & _
                EnumeratorMethod() & _
                Environment.NewLine & _
                IIf(m_GenerateEnumAsNested = True, _
                        EnumeratorClass() & Environment.NewLine & "}" & Environment.NewLine, _
                        "}" & Environment.NewLine & Environment.NewLine & EnumeratorClass() & Environment.NewLine).ToString

            ' The region label quotes the collection name, so "CustomerCollection" gives
            ' "'CustomerCollection' strongly typed collection class".
            If (m_EncloseInRegion = True) Then
                sCode = Globals_Local.ApplyRegion(sCode, "'" & m_CollectionName & "' strongly typed collection class", Globals.ELanguageType.eltCSharp, "") & Environment.NewLine
            Else
                sCode = sCode & Environment.NewLine
            End If

            ' The using line and namespace are added only for a separate file, and they wrap the
            ' already-regioned text.
            If m_CodeInNewFile = True Then
                ' An empty namespace name skips the namespace block and leaves only the using line
                ' in front of the class.
                If m_NamespaceName.Length > 0 Then
                    sCode = "using System;" & Environment.NewLine & Environment.NewLine & _
                        "namespace " & m_NamespaceName & Environment.NewLine & _
                        "{" & Environment.NewLine & _
                        sCode & Environment.NewLine & _
                        "}"
                Else
                    sCode = "using System;" & Environment.NewLine & Environment.NewLine & sCode
                End If
            End If

            Return sCode
        End Function

        ''' <summary>
        ''' Emits a public parameterless C# constructor with an empty body.
        ''' </summary>
        Private Function StdConstructor_Simple() As String
            Dim sCode As String = ""

            If m_GenerateXMLComments = True Then
                sCode = sCode & GetXMLComment("Initializes a new instance of '" & m_CollectionName & "'.")
            End If

            sCode = sCode & "public " & m_CollectionName & "()" & Environment.NewLine & _
            "{" & Environment.NewLine & _
            "}" & Environment.NewLine

            Return sCode

        End Function

        ''' <summary>
        ''' Emits a copy constructor that calls base() and then the collection overload of AddRange.
        ''' It relies on AddRange_Collection producing a method that takes the same collection type.
        ''' </summary>
        Private Function StdConstructor_Collection() As String
            Dim sCode As String = ""
            Dim sParamName As String = ""

            If m_GenerateXMLComments = True Then
                sCode = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "' based on an already existing instance.")
            End If

            ' The parameter name is resolved with the same name and type as in
            ' AddRange_Collection, so with a given naming object both methods get the same
            ' parameter name.
            sParamName = GetStdParamName("Value", m_CollectionName)

            sCode = sCode & "public " & m_CollectionName & "(" & NewParameter(sParamName, m_CollectionName) & ") : base()" & Environment.NewLine & _
            "{" & Environment.NewLine & _
            "    this.AddRange(" & sParamName & ");" & Environment.NewLine & _
            "}" & Environment.NewLine

            Return sCode

        End Function

        ''' <summary>
        ''' Emits AddRange for another instance of the same collection. The list form copies by
        ''' index, and the dictionary form copies key/value pairs.
        ''' </summary>
        Private Function AddRange_Collection() As String
            Dim sCode As String = ""
            Dim sParamName As String = ""
            Dim sCounterVarName As String = ""
            Dim sLocalKeysVarName As String = ""
            Dim sLocalValuesVarName As String = ""

            If m_GenerateXMLComments = True Then
                sCode = GetXMLComment("Adds the contents of another '" & m_CollectionName & "' at the end of this instance.")
            End If

            sParamName = GetStdParamName("Value", m_CollectionName)
            ' The loop counter is requested as a System.Int32 variable named from "Counter" but is
            ' declared as int in the generated for loop.
            sCounterVarName = GetStdVariableName("Counter", "System.Int32")

            ' The list form reads the source through its indexer from 0 to Count - 1. For Count =
            ' 3, it calls Add three times with indexes 0, 1 and 2.
            If m_bCollectionBased Then
                sCode = sCode & _
                "public void AddRange(" & NewParameter(sParamName, m_CollectionName) & ")" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    for (int " & sCounterVarName & " = 0; " & sCounterVarName & " < " & sParamName & ".Count; " & sCounterVarName & "++)" & Environment.NewLine & _
                "    {" & Environment.NewLine & _
                "        this.Add(" & sParamName & "[" & sCounterVarName & "]);" & Environment.NewLine & _
                "    }" & Environment.NewLine & _
                "}" & Environment.NewLine
            Else
                ' Dictionary sources expose Keys and Values as ICollection, which has no indexer,
                ' so both are first copied into arrays that the loop can index.
                sLocalKeysVarName = GetStdVariableName("LocalKeys", "System.Object")
                sLocalValuesVarName = GetStdVariableName("LocalValues", m_BaseName)

                ' Key i and value i are taken from the same position of the two copied arrays and
                ' passed together to a two-argument Add. The values array is typed to the base
                ' type, and each element is cast again before Add.
                sCode = sCode & _
                "public void AddRange(" & NewParameter(sParamName, m_CollectionName) & ")" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    object[] " & sLocalKeysVarName & " = new object[" & sParamName & ".Count];" & Environment.NewLine & _
                "    " & m_BaseName & "[] " & sLocalValuesVarName & " = new " & m_BaseName & "[" & sParamName & ".Count];" & Environment.NewLine & _
                Environment.NewLine & _
                "    " & sParamName & ".Keys.CopyTo(" & sLocalKeysVarName & ", 0);" & Environment.NewLine & _
                "    " & sParamName & ".Values.CopyTo(" & sLocalValuesVarName & ", 0);" & Environment.NewLine & _
                Environment.NewLine & _
                "    for (int " & sCounterVarName & " = 0; " & sCounterVarName & " < " & sParamName & ".Count; " & sCounterVarName & "++)" & Environment.NewLine & _
                "    {" & Environment.NewLine & _
                "        this.Add(" & sLocalKeysVarName & "[" & sCounterVarName & "], (" & m_BaseName & ") " & sLocalValuesVarName & "[" & sCounterVarName & "]);" & Environment.NewLine & _
                "    }" & Environment.NewLine & _
                "}" & Environment.NewLine
            End If

            Return sCode

        End Function

        ''' <summary>
        ''' Emits a constructor that takes arrays. Lists get one array of the base type;
        ''' dictionaries get a keys array and a values array. Either way, it forwards to the
        ''' matching AddRange overload from AddRange_Array.
        ''' </summary>
        Private Function StdConstructor_Array() As String
            Dim sCode As String = ""
            Dim sParamName As String = ""
            Dim sParamKeys As String = ""

            If m_GenerateXMLComments = True Then
                sCode = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "' with an array of '" & m_BaseName & "' objects.")
            End If

            ' The values parameter is named for the base type, so the naming object may suggest a
            ' different name here than for the collection-typed constructor.
            sParamName = GetStdParamName("Value", m_BaseName)

            If m_bCollectionBased Then
                sCode = sCode & _
                "public " & m_CollectionName & "(" & NewParameter(sParamName, m_BaseName & "[]") & ") : base()" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    this.AddRange(" & sParamName & ");" & Environment.NewLine & _
                "}" & Environment.NewLine
            Else
                ' The keys parameter comes first in the dictionary constructor, matching the
                ' argument order of the generated AddRange call.
                sParamKeys = GetStdParamName("Keys", "System.Object")

                sCode = sCode & _
                "public " & m_CollectionName & "(" & NewParameter(sParamKeys, "object[]") & ", " & NewParameter(sParamName, m_BaseName & "[]") & ") : base()" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    this.AddRange(" & sParamKeys & ", " & sParamName & ");" & Environment.NewLine & _
                "}" & Environment.NewLine
            End If

            Return sCode

        End Function

        ''' <summary>
        ''' Emits AddRange over arrays. The list form adds each element in order, and the dictionary
        ''' form adds pairs taken at the same index from a keys array and a values array.
        ''' </summary>
        Private Function AddRange_Array() As String
            Dim sCode As String = ""
            Dim sParam1Name As String = ""
            Dim sParam2Name As String = ""
            Dim sCounterVarName As String = ""

            If m_GenerateXMLComments = True Then
                sCode = GetXMLComment("Copies the elements of an array at the end of this instance of '" & m_CollectionName & "'.")
            End If

            sCounterVarName = GetStdVariableName("Counter", "System.Int32")

            ' The list loop runs over the array's Length, so an empty array adds nothing.
            If m_bCollectionBased Then
                sParam1Name = GetStdParamName("Value", m_BaseName)

                sCode = sCode & _
                "public void AddRange(" & NewParameter(sParam1Name, m_BaseName & "[]") & ")" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    for (int " & sCounterVarName & " = 0; " & sCounterVarName & " < " & sParam1Name & ".Length; " & sCounterVarName & "++)" & Environment.NewLine & _
                "    {" & Environment.NewLine & _
                "        this.Add(" & sParam1Name & "[" & sCounterVarName & "]);" & Environment.NewLine & _
                "    }" & Environment.NewLine & _
                "}" & Environment.NewLine
            Else
                ' In the dictionary form, the loop is bounded by the values array's Length and
                ' indexes the keys array with the same counter.
                sParam1Name = GetStdVariableName("Keys", "System.Object")
                sParam2Name = GetStdVariableName("Values", m_BaseName)

                sCode = sCode & _
                 "public void AddRange(" & NewParameter(sParam1Name, "object[]") & ", " & NewParameter(sParam2Name, m_BaseName & "[]") & ")" & Environment.NewLine & _
                 "{" & Environment.NewLine & _
                 "    for (int " & sCounterVarName & " = 0; " & sCounterVarName & " < " & sParam2Name & ".Length; " & sCounterVarName & "++)" & Environment.NewLine & _
                 "    {" & Environment.NewLine & _
                 "        this.Add(" & sParam1Name & "[" & sCounterVarName & "], " & sParam2Name & "[" & sCounterVarName & "]);" & Environment.NewLine & _
                 "    }" & Environment.NewLine & _
                 "}" & Environment.NewLine
            End If

            Return sCode

        End Function

        ''' <summary>
        ''' Emits the C# indexer. Lists are indexed by an int position and dictionaries by an object
        ''' key. Both get and set go through the inner store named by m_ListName, and the getter
        ''' casts the result to the base type.
        ''' </summary>
        Private Function ParameterfullProperty() As String
            Dim sCode As String = ""
            Dim sParamIndexName As String = ""
            Dim sParamIndexType As String = ""

            If m_GenerateXMLComments = True Then
                sCode = GetXMLComment("Represents the '" & m_BaseName & "' item at the specified index position.")
            End If

            ' The index parameter's name and C# type are chosen together, so the declaration and
            ' the accesses in get and set use the same name.
            If m_bCollectionBased Then
                sParamIndexName = GetStdParamName("Index", "System.Int32")
                sParamIndexType = NewParameter(sParamIndexName, "int")
            Else
                sParamIndexName = GetStdParamName("Key", "System.Object")
                sParamIndexType = NewParameter(sParamIndexName, "object")
            End If

            ' The setter assigns value to the inner store without a cast. The indexer's declared
            ' type restricts what callers can assign.
            sCode = sCode & "public " & m_BaseName & " this[" & sParamIndexType & "]" & Environment.NewLine & _
                  "{" & Environment.NewLine & _
                  "    get" & Environment.NewLine & _
                  "    {" & Environment.NewLine & _
                  "        return ((" & m_BaseName & ") " & m_ListName & "[" & sParamIndexName & "]);" & Environment.NewLine & _
                  "    }" & Environment.NewLine & _
                  "    set" & Environment.NewLine & _
                  "    {" & Environment.NewLine & _
                  "       " & m_ListName & "[" & sParamIndexName & "] = value;" & Environment.NewLine & _
                  "    }" & Environment.NewLine & _
                  "}" & Environment.NewLine

            Return sCode

        End Function

        ''' <summary>
        ''' Returns Keys and Values properties for dictionary targets only. They pass through the
        ''' inner store's Keys and Values as ICollection.
        ''' </summary>
        Private Function ImplementedProperties() As String
            ' For CollectionBase targets the result stays Nothing. In GetCode, "&" treats Nothing
            ' as an empty string, so no text is added there.
            Dim sCode As String = Nothing
            Dim sXmlCommentKeys As String = ""
            Dim sXmlCommentValues As String = ""

            ' The XML comments are built into separate strings so that each one can be placed
            ' directly before its own property in the combined text.
            If m_bCollectionBased = False Then
                If m_GenerateXMLComments = True Then
                    sXmlCommentKeys = GetXMLComment("Returns the Keys collection of the '" & m_CollectionName & "' collection class.")
                    sXmlCommentValues = GetXMLComment("Returns the Values collection of the '" & m_CollectionName & "' collection class.")
                End If

                ' Each property ends with a blank line. GetCode adds no separator after this
                ' builder, so this spacing is the only gap before the regular methods.
                sCode = sXmlCommentKeys & _
                      "public System.Collections.ICollection Keys" & Environment.NewLine & _
                      "{" & Environment.NewLine & _
                      "    get" & Environment.NewLine & _
                      "    {" & Environment.NewLine & _
                      "        return " & m_ListName & ".Keys;" & Environment.NewLine & _
                      "    }" & Environment.NewLine & _
                      "}" & Environment.NewLine & Environment.NewLine & _
                      sXmlCommentValues & _
                      "public System.Collections.ICollection Values" & Environment.NewLine & _
                      "{" & Environment.NewLine & _
                      "    get" & Environment.NewLine & _
                      "    {" & Environment.NewLine & _
                      "        return " & m_ListName & ".Values;" & Environment.NewLine & _
                      "    }" & Environment.NewLine & _
                      "}" & Environment.NewLine & Environment.NewLine
            End If

            ' Returns Nothing rather than an empty string for list targets; callers that
            ' concatenate with "&" are unaffected.
            Return sCode

        End Function

    End Class

End Class
