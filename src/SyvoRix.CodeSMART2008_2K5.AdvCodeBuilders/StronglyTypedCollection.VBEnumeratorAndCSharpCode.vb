' Builds source text for a strongly typed collection class, as strings the caller pastes into a
' code file. The VB helpers emit the members of an enumerator class that forwards every call to a
' wrapped enumerator member, whose name arrives as sBase. CGenerateCSCode takes all options once
' in its constructor and derives the enumerator class name and the list-or-dictionary mode from
' them. GetCode then joins the fragments returned by the private builders in a fixed order, and
' may wrap the result in a region and a namespace. Each builder puts an optional XML summary
' first, and m_bCollectionBased chooses between index-based and key-based output.
Imports SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.Utils
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Globals.Utils
Imports VB = Microsoft.VisualBasic

Partial Friend Class StronglyTypedCollection
    Inherits System.Windows.Forms.Form

	Partial Private Class CGenerateVBCode

        ''' <summary>
        ''' Emits the enumerator's constructor. It takes the collection as a parameter named
        ''' "mappings" and stores that collection's own enumerator in the member named by sBase. For
        ''' example, with sBase "baseEnumerator" and collection "WidgetCollection", it yields
        ''' "Me.baseEnumerator = CType(mappings, System.Collections.IEnumerable).GetEnumerator".
        ''' </summary>
        Private Function EnumClass_Constructor(ByVal sBase As String) As String
            Dim sTemp As String
            Dim sOut As String = ""
            Dim sVar As String = ""

            'the whole method (getter) comment is optional, therefore ....
            If (m_GenerateXMLComments) Then
                ' Plain assignment is enough here because sOut is still empty, so the summary
                ' becomes the first text of the fragment, just above the emitted Sub.
                sOut = GetXMLComment("The enumerator constructor.")
            End If

            sVar = "mappings"
            ' In list mode the collection is cast to IEnumerable. Otherwise it is cast to
            ' IDictionary, whose GetEnumerator returns a dictionary enumerator, so the wrapped
            ' member can answer the Key, Value and Entry calls that the other helpers forward to
            ' it.
            If (m_bCollectionBased) Then
                sOut &= "Public Sub New(" & sVar & " As " & m_CollectionName & ")" & Environment.NewLine
                sOut &= "    MyBase.New()" & Environment.NewLine
                sOut &= "    Me." & sBase & " = CType(" & sVar & ", System.Collections.IEnumerable).GetEnumerator" & Environment.NewLine
                sOut &= "End Sub" & Environment.NewLine
            Else
                sOut &= "Public Sub New(" & sVar & " As " & m_CollectionName & ")" & Environment.NewLine
                sOut &= "    MyBase.New()" & Environment.NewLine
                sOut &= "    Me." & sBase & " = CType(" & sVar & ", System.Collections.IDictionary).GetEnumerator" & Environment.NewLine
                sOut &= "End Sub" & Environment.NewLine
            End If

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits two properties over the same wrapped enumerator. The public Current casts the
        ''' inner Current to m_BaseName, and IEnumerator_Current returns it untyped as Object.
        ''' </summary>
        Private Function EnumClass_Current(ByVal sBase As String) As String
            Dim sTemp As String
            Dim sOut As String = ""

            'the whole method (getter) comment is optional, therefore ....
            If (m_GenerateXMLComments) Then
                sOut &= GetXMLComment("Gets the current element from the collection.")
            End If

            sOut &= "Public ReadOnly Property Current() As " & m_BaseName & Environment.NewLine
            sOut &= "    Get" & Environment.NewLine
            sOut &= "        Return CType(" & sBase & ".Current, " & m_BaseName & ")" & Environment.NewLine
            sOut &= "    End Get" & Environment.NewLine
            sOut &= "End Property" & Environment.NewLine
            sOut &= Environment.NewLine
            ' In VB, a member may implement an interface member under a different name through its
            ' Implements clause. That lets the typed Current stay public while the interface still
            ' receives an Object-returning Current.
            sOut &= "ReadOnly Property IEnumerator_Current() As Object Implements System.Collections.IEnumerator.Current" & Environment.NewLine
            sOut &= "    Get" & Environment.NewLine
            sOut &= "        Return " & sBase & ".Current" & Environment.NewLine
            sOut &= "    End Get" & Environment.NewLine
            sOut &= "End Property" & Environment.NewLine

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits a public MoveNext and an interface MoveNext that both call the same wrapped
        ''' enumerator. Calling either one advances the single shared position.
        ''' </summary>
        Private Function EnumClass_MoveNext(ByVal sBase As String) As String
            Dim sTemp As String
            Dim sOut As String = ""

            'the whole method (getter) comment is optional, therefore ....
            If (m_GenerateXMLComments) Then
                sOut &= GetXMLComment("Advances the enumerator to the next element of the collection")
            End If

            sOut &= "Public Function MoveNext() As Boolean" & Environment.NewLine
            sOut &= "    Return " & sBase & ".MoveNext" & Environment.NewLine
            sOut &= "End Function" & Environment.NewLine
            sOut &= Environment.NewLine
            ' The interface version carries the Implements clause, so the class satisfies
            ' IEnumerator while the public MoveNext stays callable directly.
            sOut &= "Function IEnumerator_MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext" & Environment.NewLine
            sOut &= "    Return " & sBase & ".MoveNext" & Environment.NewLine
            sOut &= "End Function" & Environment.NewLine

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits Reset in the same two-member pattern as MoveNext. Both versions forward to the
        ''' wrapped enumerator's Reset, so either one rewinds the shared position.
        ''' </summary>
        Private Function EnumClass_Reset(ByVal sBase As String) As String
            Dim sTemp As String
            Dim sOut As String = ""

            'the whole method (getter) comment is optional, therefore ....
            If (m_GenerateXMLComments) Then
                sOut &= GetXMLComment("Sets the enumerator to the first element in the collection")
            End If

            sOut &= "Public Sub Reset()" & Environment.NewLine
            sOut &= "    " & sBase & ".Reset" & Environment.NewLine
            sOut &= "End Sub" & Environment.NewLine
            sOut &= Environment.NewLine
            sOut &= "Sub IEnumerator_Reset() Implements System.Collections.IEnumerator.Reset" & Environment.NewLine
            sOut &= "    " & sBase & ".Reset" & Environment.NewLine
            sOut &= "End Sub" & Environment.NewLine

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits the Key property that implements IDictionaryEnumerator.Key, but only in dictionary
        ''' mode. In list mode it returns an empty string, so the caller can append the result
        ''' without checking the mode.
        ''' </summary>
        Private Function EnumClass_Key(ByVal sBase As String) As String
            Dim sTemp As String
            Dim sOut As String = ""

            If (Not m_bCollectionBased) Then

                'the whole method (getter) comment is optional, therefore ....
                If (m_GenerateXMLComments) Then
                    sOut &= GetXMLComment("Gets the key of the current dictionary entry.")
                End If

                ' The property has no typed counterpart, because the key is exposed only as Object
                ' through the interface member.
                sOut &= "ReadOnly Property Key() As Object Implements System.Collections.IDictionaryEnumerator.Key" & Environment.NewLine
                sOut &= "    Get" & Environment.NewLine
                sOut &= "        Return " & sBase & ".Key" & Environment.NewLine
                sOut &= "    End Get" & Environment.NewLine
                sOut &= "End Property" & Environment.NewLine

            End If

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits the Value property that implements IDictionaryEnumerator.Value. It follows the
        ''' same rule as EnumClass_Key and returns an empty string in list mode.
        ''' </summary>
        Private Function EnumClass_Value(ByVal sBase As String) As String
            Dim sTemp As String
            Dim sOut As String = ""

            If (Not m_bCollectionBased) Then

                'the whole method (getter) comment is optional, therefore ....
                If (m_GenerateXMLComments) Then
                    sOut &= GetXMLComment("Gets the value of the current dictionary entry.")
                End If

                sOut &= "ReadOnly Property Value() As Object Implements System.Collections.IDictionaryEnumerator.Value" & Environment.NewLine
                sOut &= "    Get" & Environment.NewLine
                sOut &= "        Return " & sBase & ".Value" & Environment.NewLine
                sOut &= "    End Get" & Environment.NewLine
                sOut &= "End Property" & Environment.NewLine

            End If

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits the Entry property, which returns the wrapped enumerator's DictionaryEntry. It is
        ''' produced only in dictionary mode and is empty otherwise.
        ''' </summary>
        Private Function EnumClass_Entry(ByVal sBase As String) As String
            Dim sTemp As String
            Dim sOut As String = ""

            If (Not m_bCollectionBased) Then

                'the whole method (getter) comment is optional, therefore ....
                If (m_GenerateXMLComments) Then
                    sOut &= GetXMLComment("Gets the DictionaryEntry object containing both the key and the value.")
                End If

                sOut &= "ReadOnly Property Entry() As System.Collections.DictionaryEntry Implements System.Collections.IDictionaryEnumerator.Entry" & Environment.NewLine
                sOut &= "    Get" & Environment.NewLine
                sOut &= "        Return " & sBase & ".Entry" & Environment.NewLine
                sOut &= "    End Get" & Environment.NewLine
                sOut &= "End Property" & Environment.NewLine

            End If

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Returns the argument name to use in generated Basic code. It starts from Name and asks
        ''' the naming-standards object for a standard name only when that object exists.
        ''' </summary>
        Private Function GetStdParamName( _
                            ByVal Name As String, _
                            ByVal TypeName As String) As String
            Dim sOut As String = Name

            ' The return value is set to Name before the lookup. If no standards object exists, or
            ' the lookup gives back a blank string, the function still returns the name it was
            ' given.
            GetStdParamName = sOut

            If (Not m_oStdNames Is Nothing) Then
                sOut = m_oStdNames.GetStdArgumentName(Name, TypeName, CyvaTor.EFileType.EFile_Basic)
            End If

            ' Only a result with non-space content replaces Name. For example, a lookup that
            ' returns "   " trims to length 0 and is ignored.
            If (sOut.Trim.Length > 0) Then
                GetStdParamName = sOut
            End If
        End Function

        ''' <summary>
        ''' Does the same job as GetStdParamName but for local variable names. It passes an iLast
        ''' counter that starts at 0 along with the Basic file type.
        ''' </summary>
        Private Function GetStdVariableName( _
                            ByVal Name As String, _
                            ByVal TypeName As String) As String
            Dim sOut As String = Name
            Dim iLast As Short = 0

            GetStdVariableName = sOut

            If (Not m_oStdNames Is Nothing) Then
                sOut = m_oStdNames.GetStdVariableName(Name, TypeName, iLast, CyvaTor.EFileType.EFile_Basic)
            End If

            ' A blank result from the standards object falls back to the supplied Name, as in
            ' GetStdParamName.
            If (sOut.Trim.Length > 0) Then
                GetStdVariableName = sOut
            End If
        End Function

        ''' <summary>
        ''' Every summary comment in this class goes through this single call to the shared utility,
        ''' with an empty second argument and True as the third.
        ''' </summary>
        Private Function GetXMLComment(ByVal SummaryComment As String) As String
            Return SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(SummaryComment, "", True)
        End Function

    End Class

#Region "'Strongly typed collection' C# specific code"

    Partial Private Class CGenerateCSCode

        ''' <summary>
        ''' This object supplies standardised identifier names to the name helpers when it is set.
        ''' </summary>
        Private m_oStdNames As AxCsNamingStandardsNet2K5.CNameBuilder 'a reference to the Standard Names object
        Private m_BaseName As String = "" 'the name of the base object forming the collection
        Private m_CollectionName As String = "" 'the name of the collection
        Private m_CollectionModifier As String = "" 'the collection's modifier
        ''' <summary>
        ''' The constructor compares this string exactly against "System.Collections.CollectionBase"
        ''' to pick the mode. Any other value, including the same name spelled differently, selects
        ''' dictionary-style output.
        ''' </summary>
        Private m_InheritsBase As String = "System.Collections.CollectionBase" 'the collection's base class
        ''' <summary>
        ''' When True, the enumerator class is emitted inside the collection's braces. Otherwise it
        ''' is emitted after them as a separate class.
        ''' </summary>
        Private m_GenerateEnumAsNested As Boolean = True 'states whether to generate the enumerator class as nested or not (if not will be in another file)
        Private m_AddValidation As Boolean = False
        Private m_OnSet As Boolean = False
        Private m_OnInsert As Boolean = False
        Private m_OnRemove As Boolean = False
        Private m_OnClear As Boolean = False
        Private m_OnValidate As Boolean = False
        Private m_OnGet As Boolean = False
        Private m_GenerateXMLComments As Boolean = True
        Private m_EncloseInRegion As Boolean = True
        Private m_Serializable As Boolean = True 'tells whether the collection will be serializabbe or not
        ''' <summary>
        ''' Emitted verbatim as the member through which the generated indexer and the Keys and
        ''' Values properties reach the stored items. For example, the name "List" gives
        ''' "List[index]".
        ''' </summary>
        Private m_ListName As String = "" 'tells which collection will be used as inheritance base (IList for genric collections / IDictionary for dictionaries)
        ''' <summary>
        ''' Derived in the constructor from m_BaseName and never taken as an argument.
        ''' </summary>
        Private m_EnumeratorClassName As String = "" 'holds the name for the enumerator class
        Private m_CodeInNewFile As Boolean = False 'if true will generate only the collection for a new file creation
        Private m_NamespaceName As String = "" 'the namespace name to encompass the classes
        ''' <summary>
        ''' Derived in the constructor from m_InheritsBase. True means index-based list members and
        ''' False means key-based dictionary members.
        ''' </summary>
        Private m_bCollectionBased As Boolean = True 'tells whether to do a collection class (as opposed to an NameObjectList based class)

        ''' <summary>
        ''' Copies every option into its field unchanged. OnClear comes before OnRemove in this
        ''' parameter list, unlike the field order, so callers must pass the flags in this parameter
        ''' order.
        ''' </summary>
        Public Sub New(ByVal StdNamesObject As AxCsNamingStandardsNet2K5.CNameBuilder, _
                        ByVal BaseName As String, _
                        ByVal CollectionName As String, _
                        ByVal CollectionModifier As String, _
                        ByVal InheritsBase As String, _
                        ByVal GenerateEnumAsNested As Boolean, _
                        ByVal AddValidation As Boolean, _
                        ByVal OnSet As Boolean, _
                        ByVal OnInsert As Boolean, _
                        ByVal OnClear As Boolean, _
                        ByVal OnRemove As Boolean, _
                        ByVal OnValidate As Boolean, _
                        ByVal OnGet As Boolean, _
                        ByVal GenerateXMLComments As Boolean, _
                        ByVal EncloseInRegion As Boolean, _
                        ByVal Serializable As Boolean, _
                        ByVal ListName As String, _
                        ByVal CodeInNewFile As Boolean, _
                        ByVal NamespaceName As String)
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

            ' The enumerator is named after the element type, not the collection. For example,
            ' BaseName "Widget" gives "WidgetEnumerator".
            m_EnumeratorClassName = m_BaseName & "Enumerator"
            ' This is a case-sensitive exact string match. For example,
            ' "System.Collections.DictionaryBase" gives False, and every builder then takes its
            ' keyed branch.
            m_bCollectionBased = (m_InheritsBase = "System.Collections.CollectionBase")
        End Sub

        ''' <summary>
        ''' Assembles the complete class text. The output opens with a line break, then the optional
        ''' summary, the optional attribute and the class header. The member fragments follow in a
        ''' fixed order, and the enumerator class comes last.
        ''' </summary>
        Public Function GetCode() As String
            Dim sOut As String = Environment.NewLine

            'generate the XML comment
            If (m_GenerateXMLComments) Then
                sOut &= GetXMLComment("A collection that stores '" & m_BaseName & "' objects.")
            End If
            ' Adds the C# attribute "[Serializable()]" on its own line directly above the class
            ' header.
            If (m_Serializable) Then sOut &= "[Serializable()]" & Environment.NewLine
            ' For example, modifier "public", name "WidgetCollection" and base
            ' "System.Collections.CollectionBase" produce "public class WidgetCollection :
            ' System.Collections.CollectionBase".
            sOut &= m_CollectionModifier & " class " & m_CollectionName & " : " & m_InheritsBase & Environment.NewLine
            sOut &= "{" & Environment.NewLine
            sOut &= Environment.NewLine

            'the standard constructor
            sOut &= StdConstructor_Simple() & Environment.NewLine

            'the standard constructor based on collection
            sOut &= StdConstructor_Collection() & Environment.NewLine

            'the AddRange method for collection(s)
            sOut &= AddRange_Collection() & Environment.NewLine

            'the standard constructor based on array
            sOut &= StdConstructor_Array() & Environment.NewLine

            'the AddRange method for array(s)
            sOut &= AddRange_Array() & Environment.NewLine

            'now add the parameter full property
            sOut &= ParameterfullProperty() & Environment.NewLine

            'now add the IList and IDictionary properties
            sOut &= ImplementedProperties()

            'the regular methods (add, insert, remove, clear, indexOf, etc.)
            sOut &= RegularMethods()

            ' ImplementedProperties and RegularMethods are appended with no separator of their
            ' own. This line break separates them from the overridden methods that follow.
            sOut &= Environment.NewLine

            'the overriden methods
            sOut &= OverridenMethods()

            sOut &= Environment.NewLine

            'the enumerator related method
            sOut &= EnumeratorMethod()

            sOut &= Environment.NewLine
            ' IIf is an ordinary function, so both argument strings are built, and EnumeratorClass
            ' is called once per argument before one result is chosen. When nested, the enumerator
            ' goes before the collection's closing brace. Otherwise the brace closes the
            ' collection first and the enumerator follows as a sibling class.
            sOut &= CStr(IIf(m_GenerateEnumAsNested, EnumeratorClass() & Environment.NewLine & "}" & Environment.NewLine, "}" & Environment.NewLine & Environment.NewLine & EnumeratorClass() & Environment.NewLine))

            'now add the region if applicable
            If (m_EncloseInRegion) Then
                ' The region wraps the whole text, including an enumerator that is not nested.
                ' This happens before any namespace wrapping, so the region ends up inside the
                ' namespace braces.
                sOut = Globals_Local.ApplyRegion(sOut, "'" & m_CollectionName & "' strongly typed collection class", SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltCSharp) & Environment.NewLine
            Else
                sOut &= Environment.NewLine
            End If

            ' Only output meant for a new file gets a "using System;" header. A namespace block is
            ' added only when a namespace name was given. For example, "Shop" yields "using
            ' System;", a blank line, "namespace Shop", "{", the class text and "}".
            If m_CodeInNewFile Then
                If m_NamespaceName.Length > 0 Then
                    sOut = "using System;" & Environment.NewLine & Environment.NewLine & _
                                "namespace " & m_NamespaceName & Environment.NewLine & _
                                "{" & Environment.NewLine & _
                                    sOut & Environment.NewLine & _
                                "}"
                Else
                    sOut = "using System;" & Environment.NewLine & Environment.NewLine & _
                            sOut
                End If
            End If

            'finally return the value
            GetCode = sOut
        End Function

        ''' <summary>
        ''' Emits a public parameterless constructor with an empty body.
        ''' </summary>
        Private Function StdConstructor_Simple() As String
            Dim sTemp As String
            Dim sOut As String = ""

            'step 1 - the whole method (getter) comment is optional, therefore ....
            If (m_GenerateXMLComments) Then
                sOut = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "'.")
            End If

            'step 2 - build the method declaration
            sOut &= "public " & m_CollectionName & "()" & Environment.NewLine
            sOut &= "{" & Environment.NewLine
            sOut &= "}" & Environment.NewLine

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits a copy constructor that calls the base constructor and then
        ''' AddRange(sourceCollection). The generated class therefore needs the collection overload
        ''' of AddRange, which GetCode emits right after this constructor.
        ''' </summary>
        Private Function StdConstructor_Collection() As String
            Dim sTemp As String
            Dim sOut As String = ""
            Dim sVar As String = ""

            'step 1 - the whole method (getter) comment is optional, therefore ....
            If (m_GenerateXMLComments) Then
                sOut = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "' based on an already existing instance.")
            End If

            sVar = "sourceCollection"
            ' The parameter text comes from NewParameter, so its final form follows that helper's
            ' naming rules and not only the literal "sourceCollection".
            sOut &= "public " & m_CollectionName & "(" & NewParameter(sVar, m_CollectionName) & ") : base()" & Environment.NewLine
            sOut &= "{" & Environment.NewLine
            sOut &= "    this.AddRange(" & sVar & ");" & Environment.NewLine
            sOut &= "}" & Environment.NewLine

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits AddRange for another instance of the same collection. List mode copies the items
        ''' by index. Dictionary mode first copies all keys and values into arrays of size Count,
        ''' then adds the i-th key with the i-th value.
        ''' </summary>
        Private Function AddRange_Collection() As String
            Dim sTemp As String
            Dim sOut As String = ""
            Dim sVar As String = ""
            Dim iCount As String = ""
            Dim sKeys As String = ""
            Dim sValues As String = ""

            'step 1 - the whole method (getter) comment is optional, therefore ....
            If (m_GenerateXMLComments) Then
                sOut = GetXMLComment("Adds the contents of another '" & m_CollectionName & "' at the end of this instance.")
            End If

            sVar = "sourceCollection"
            ' Unlike AddRange_Array, which asks the naming standards for its counter name, this
            ' loop counter is always named "counter".
            iCount = "counter"

            If m_bCollectionBased Then

                sOut &= "public void AddRange(" & NewParameter(sVar, m_CollectionName) & ")" & Environment.NewLine
                sOut &= "{" & Environment.NewLine
                ' In list mode the generated loop reads the source through its own indexer,
                ' "sourceCollection[counter]", from 0 up to Count - 1.
                sOut &= "    for (int " & iCount & " = 0; " & iCount & " < " & sVar & ".Count; " & iCount & "++)" & Environment.NewLine
                sOut &= "    {" & Environment.NewLine
                sOut &= "        this.Add(" & sVar & "[" & iCount & "]);" & Environment.NewLine
                sOut &= "    }" & Environment.NewLine
                sOut &= "}" & Environment.NewLine

            Else

                sKeys = "localKeys"
                sValues = "localValues"

                sOut &= "public void AddRange(" & NewParameter(sVar, m_CollectionName) & ")" & Environment.NewLine
                sOut &= "{" & Environment.NewLine
                ' The source is a keyed collection with no index access, so its Keys and Values
                ' are copied into parallel arrays first. The loop below then walks the two arrays
                ' by the same index.
                sOut &= "    object[] " & sKeys & " = new object[" & sVar & ".Count];" & Environment.NewLine
                sOut &= "    " & m_BaseName & "[] " & sValues & " = new " & m_BaseName & "[" & sVar & ".Count];" & Environment.NewLine
                sOut &= Environment.NewLine
                sOut &= "    " & sVar & ".Keys.CopyTo(" & sKeys & ", 0);" & Environment.NewLine
                sOut &= "    " & sVar & ".Values.CopyTo(" & sValues & ", 0);" & Environment.NewLine
                sOut &= Environment.NewLine
                sOut &= "    for (int " & iCount & " = 0; " & iCount & " < " & sVar & ".Count; " & iCount & "++)" & Environment.NewLine
                sOut &= "    {" & Environment.NewLine
                ' Each pair goes through the generated two-argument Add, with the value cast back
                ' to m_BaseName. For example, with base "Widget" this gives
                ' "this.Add(localKeys[counter], (Widget) localValues[counter]);".
                sOut &= "        this.Add(" & sKeys & "[" & iCount & "], (" & m_BaseName & ") " & sValues & "[" & iCount & "]);" & Environment.NewLine
                sOut &= "    }" & Environment.NewLine
                sOut &= "}" & Environment.NewLine
            End If

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits a constructor that fills a new instance from arrays. List mode takes a single
        ''' m_BaseName[] named "sourceArray". Dictionary mode takes a "keys" object array followed
        ''' by that array and forwards both to the two-array AddRange.
        ''' </summary>
        Private Function StdConstructor_Array() As String
            Dim sTemp As String
            Dim sOut As String = ""
            Dim sVar As String = ""
            Dim sKey As String = ""

            'step 1 - the whole method (getter) comment is optional, therefore ....
            If (m_GenerateXMLComments) Then
                sOut = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "' with an array of '" & m_BaseName & "' objects.")
            End If

            sVar = "sourceArray"

            If m_bCollectionBased Then

                sOut &= "public " & m_CollectionName & "(" & NewParameter(sVar, m_BaseName & "[]") & ") : base()" & Environment.NewLine
                sOut &= "{" & Environment.NewLine
                sOut &= "    this.AddRange(" & sVar & ");" & Environment.NewLine
                sOut &= "}" & Environment.NewLine

            Else

                sKey = "keys"
                ' The keys array comes first, matching the parameter order of the two-array
                ' AddRange emitted by AddRange_Array.
                sOut &= "public " & m_CollectionName & "(" & NewParameter(sKey, "object[]") & ", " & NewParameter(sVar, m_BaseName & "[]") & ") : base()" & Environment.NewLine
                sOut &= "{" & Environment.NewLine
                sOut &= "    this.AddRange(" & sKey & ", " & sVar & ");" & Environment.NewLine
                sOut &= "}" & Environment.NewLine

            End If

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits AddRange for arrays. List mode adds each element of "value" in turn. Dictionary
        ''' mode adds keys[i] together with values[i].
        ''' </summary>
        Private Function AddRange_Array() As String
            Dim sTemp As String
            Dim sOut As String = ""
            Dim sVar As String = ""
            Dim iCount As String = ""
            Dim sKeys As String = ""
            Dim sValues As String = ""

            'step 1 - the whole method (getter) comment is optional, therefore ....
            If (m_GenerateXMLComments) Then
                sOut = GetXMLComment("Copies the elements of an array at the end of this instance of '" & m_CollectionName & "'.")
            End If
            ' The loop counter name comes from the naming standards for an Int32 called "Counter".
            ' The same name is used in both branches below.
            iCount = GetStdVariableName("Counter", "System.Int32")

            If m_bCollectionBased Then

                sVar = "value"
                sOut &= "public void AddRange(" & NewParameter(sVar, m_BaseName & "[]") & ")" & Environment.NewLine
                sOut &= "{" & Environment.NewLine
                sOut &= "    for (int " & iCount & " = 0; " & iCount & " < " & sVar & ".Length; " & iCount & "++)" & Environment.NewLine
                sOut &= "    {" & Environment.NewLine
                sOut &= "        this.Add(" & sVar & "[" & iCount & "]);" & Environment.NewLine
                sOut &= "    }" & Environment.NewLine
                sOut &= "}" & Environment.NewLine

            Else

                sKeys = "keys"
                sValues = "values"
                sOut &= "public void AddRange(" & NewParameter(sKeys, "object[]") & ", " & NewParameter(sValues, m_BaseName & "[]") & ")" & Environment.NewLine
                sOut &= "{" & Environment.NewLine
                ' The loop bound is values.Length, and keys is indexed at the same positions. The
                ' generated code therefore expects keys to hold at least as many entries as
                ' values.
                sOut &= "    for (int " & iCount & " = 0; " & iCount & " < " & sValues & ".Length; " & iCount & "++)" & Environment.NewLine
                sOut &= "    {" & Environment.NewLine
                sOut &= "        this.Add(" & sKeys & "[" & iCount & "], " & sValues & "[" & iCount & "]);" & Environment.NewLine
                sOut &= "    }" & Environment.NewLine
                sOut &= "}" & Environment.NewLine

            End If

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits the C# indexer. List mode takes an int index and dictionary mode takes an object
        ''' key. Both accessors go through m_ListName, and the getter casts the stored item to
        ''' m_BaseName.
        ''' </summary>
        Private Function ParameterfullProperty() As String
            Dim sTemp As String
            Dim sOut As String = ""
            Dim sVarName As String = ""
            Dim sParamDecl As String = ""

            'step 1 - the whole method (getter) comment is optional, therefore ....
            If (m_GenerateXMLComments) Then
                sOut = GetXMLComment("Represents the '" & m_BaseName & "' item at the specified index position.")
            End If

            'step 2 - build the parameterfull Property declaration
            'step 2.1 - get the variable to be returned
            If m_bCollectionBased Then
                sVarName = "index"
                sParamDecl = NewParameter(sVarName, "int")
            Else
                sVarName = "key"
                sParamDecl = NewParameter(sVarName, "object")
            End If

            'step 2.2 - set the property in the output code
            sOut &= "public " & m_BaseName & " this[" & sParamDecl & "]" & Environment.NewLine
            sOut &= "{" & Environment.NewLine
            sOut &= "    get" & Environment.NewLine
            sOut &= "    {" & Environment.NewLine
            ' For example, base "Widget" with list name "List" in list mode gives "return
            ' ((Widget) List[index]);".
            sOut &= "        return ((" & m_BaseName & ") " & m_ListName & "[" & sVarName & "]);" & Environment.NewLine
            sOut &= "    }" & Environment.NewLine
            sOut &= "    set" & Environment.NewLine
            sOut &= "    {" & Environment.NewLine
            ' The setter stores the value without a cast. In C#, value in this setter already has
            ' the indexer's type, m_BaseName.
            sOut &= "       " & m_ListName & "[" & sVarName & "] = value;" & Environment.NewLine
            sOut &= "    }" & Environment.NewLine
            sOut &= "}" & Environment.NewLine

            sTemp = sOut

            Return sTemp
        End Function

        ''' <summary>
        ''' Emits the Keys and Values properties in dictionary mode only. Both return m_ListName's
        ''' collections as ICollection. In list mode the result is empty.
        ''' </summary>
        Private Function ImplementedProperties() As String
            Dim sTemp As String
            Dim sOut As String = ""
            Dim sExp As String = ""

            If Not m_bCollectionBased Then

                'step 1 - the whole method (getter) comment is optional, therefore ....
                If (m_GenerateXMLComments) Then
                    sOut = GetXMLComment("Returns the Keys collection of the '" & m_CollectionName & "' collection class.")
                    ' The Values summary is built here, together with the Keys summary, so each
                    ' property gets its own comment. When comments are off, sExp stays empty and
                    ' nothing extra is inserted.
                    sExp = GetXMLComment("Returns the Values collection of the '" & m_CollectionName & "' collection class.")
                End If

                'step 2 - build the method declaration

                sOut &= "public System.Collections.ICollection Keys" & Environment.NewLine
                sOut &= "{" & Environment.NewLine
                sOut &= "    get" & Environment.NewLine
                sOut &= "    {" & Environment.NewLine
                sOut &= "        return " & m_ListName & ".Keys;" & Environment.NewLine
                sOut &= "    }" & Environment.NewLine
                sOut &= "}" & Environment.NewLine
                sOut &= Environment.NewLine

                ' Puts the Values summary between the two properties, directly above the Values
                ' declaration.
                sOut &= sExp
                sOut &= "public System.Collections.ICollection Values" & Environment.NewLine
                sOut &= "{" & Environment.NewLine
                sOut &= "    get" & Environment.NewLine
                sOut &= "    {" & Environment.NewLine
                sOut &= "        return " & m_ListName & ".Values;" & Environment.NewLine
                sOut &= "    }" & Environment.NewLine
                sOut &= "}" & Environment.NewLine
                sOut &= Environment.NewLine

            Else
                ' List mode produces no text, and GetCode appends the empty result without adding
                ' a separator.
                sOut = ""
            End If

            sTemp = sOut

            Return sTemp
        End Function

    End Class

#End Region

End Class
