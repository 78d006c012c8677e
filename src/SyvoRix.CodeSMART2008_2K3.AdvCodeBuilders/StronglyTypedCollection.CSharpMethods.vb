' Builds C# source text for a strongly typed collection class and its enumerator, choosing between
' a positional list form and a keyed dictionary form through m_bCollectionBased. Each generator
' reads the shared option flags and names of the enclosing class and returns a string, adding
' GetXMLComment output before a member only when m_GenerateXMLComments is set. The public wrapper
' methods forward to the member named by m_ListName, and the protected hook stubs are produced
' only when validation is requested. The GetEnumerator method and the enumerator class must agree
' on m_EnumeratorClassName and on the collection type m_CollectionName. Parameter names pass
' through GetStdParamName, so naming standards apply whenever a standards object is present.
#Region "Imports"

Imports AxCsAdvCodeBuildersNet2K3
Imports AxCsNamingStandardsNet2K3
Imports AxCsSyntaxSupportNet2K3

Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards

#End Region

Partial Friend Class StronglyTypedCollection
    Inherits System.Windows.Forms.Form

#Region "Class CGenerateCSCode"
    Private Partial Class CGenerateCSCode

#Region "Members"

#Region "Standards Objects"

#End Region 'Standards Objects

#End Region 'Members

#Region "Methods"

        ''' <summary>
        ''' Returns the public member text joined in the order Add, Contains, CopyTo, IndexOf,
        ''' Insert, Remove, each followed by a blank line. In list mode all six are produced. In
        ''' dictionary mode IndexOf and Insert stay empty strings, so only four appear, and Add,
        ''' Contains and Remove take an object key instead of working by element.
        ''' </summary>
        Private Function RegularMethods() As String

            Dim sReturn As String

            ' sParams and sParams2 are scratch holders for standardised parameter names. Each
            ' section reassigns whichever ones it reads before using them, so a name from an
            ' earlier member never leaks into a later one.
            Dim sParams As String = ""
            ' One string per generated member. Members not produced in the current mode keep this
            ' empty initial value, so the final concatenation leaves them out without any extra
            ' checks.
            Dim sAdd As String = ""
            Dim sContains As String = ""
            Dim sCopyTo As String = ""
            Dim sIndexOf As String = ""
            Dim sInsert As String = ""
            Dim sRemove As String = ""

            ' Holds the XML doc comment for the member being built. It is only written when
            ' m_GenerateXMLComments is true, so with the flag off it stays empty for every
            ' section. With the flag on, every section sets its own text before use, so no text
            ' carries over from one member to the next.
            Dim sMethodXMLComment As String = ""
            Dim sParams2 As String = ""

            ' ---------------------------------------------------------------------
            ' Add
            ' ---------------------------------------------------------------------
            If m_bCollectionBased Then

                ' The comment text embeds both the element type name and the collection name, so
                ' renaming either option changes the generated documentation as well as the code.
                If m_GenerateXMLComments Then
                    sMethodXMLComment = GetXMLComment("Adds a '" & _
                                                                        m_BaseName & _
                                                                        "' item with the specified value to the '" & _
                                                                        m_CollectionName & _
                                                                        "' collection.")
                End If

                ' In list form the value parameter is declared with the element type m_BaseName.
                ' "Value" is only the default name and may be replaced by the standards object.
                sParams = GetStdParamName("Value", m_BaseName)

                ' Trace with m_ListName "List" and no standards object (the name stays "Value"):
                ' the text is "public int Add(" + NewParameter("Value", m_BaseName) + ")", then a
                ' body "return List.Add(Value);". The generated Add therefore returns whatever int
                ' the underlying Add returns.
                sAdd = sMethodXMLComment & "" & _
                            "public int Add(" & _
                                        NewParameter(sParams, m_BaseName) & _
                                        ")" & System.Environment.NewLine & _
                            "{" & System.Environment.NewLine & _
                            "    return " & m_ListName & ".Add(" & sParams & ");" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine & System.Environment.NewLine

            Else

                If m_GenerateXMLComments Then
                    sMethodXMLComment = GetXMLComment("Adds a '" & _
                                                                        m_BaseName & _
                                                                        "' item with the specified value to the '" & _
                                                                        m_CollectionName & _
                                                                        "' collection.")
                End If

                ' In dictionary form the name lookup receives the framework type name
                ' System.Object, while the emitted signature uses the C# alias object. The two
                ' spellings are passed separately to the lookup and to NewParameter.
                sParams = GetStdParamName("Key", "System.Object")
                sParams2 = GetStdParamName("Value", m_BaseName)

                ' The keyed Add returns void and forwards the key and the value in that order.
                ' With default names the body reads "List.Add(Key, Value);".
                sAdd = sMethodXMLComment & "" & _
                            "public void Add(" & _
                                        NewParameter(sParams, "object") & _
                                        ", " & _
                                        NewParameter(sParams2, m_BaseName) & _
                                        ")" & System.Environment.NewLine & _
                            "{" & System.Environment.NewLine & _
                            "    " & m_ListName & ".Add(" & sParams & ", " & sParams2 & ");" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine & System.Environment.NewLine

            End If


            ' ---------------------------------------------------------------------
            ' Contains
            ' ---------------------------------------------------------------------
            If m_bCollectionBased Then

                If m_GenerateXMLComments Then
                    sMethodXMLComment = GetXMLComment("Gets a value indicating whether the '" & _
                                                                       m_CollectionName & "' contains the specified value.")
                End If

                ' List Contains tests membership by element value, and its signature is typed with
                ' the element type.
                sParams = GetStdParamName("Value", m_BaseName)

                sContains = sMethodXMLComment & "" & _
                            "public bool Contains(" & _
                                        NewParameter(sParams, m_BaseName) & _
                                        ")" & System.Environment.NewLine & _
                            "{" & System.Environment.NewLine & _
                                "    return " & m_ListName & ".Contains(" & _
                                        sParams & ");" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine & System.Environment.NewLine

            Else

                If m_GenerateXMLComments Then
                    sMethodXMLComment = GetXMLComment("Gets a value indicating whether the '" & _
                                                                       m_CollectionName & "' contains the specified value.")
                End If

                ' Dictionary Contains declares only the key parameter and forwards it, so the
                ' generated method checks for a key rather than for a value.
                sParams = GetStdParamName("Key", "System.Object")

                sContains = sMethodXMLComment & "" & _
                            "public bool Contains(" & _
                                        NewParameter(sParams, "object") & _
                                        ")" & System.Environment.NewLine & _
                            "{" & System.Environment.NewLine & _
                                "    return " & m_ListName & ".Contains(" & _
                                        sParams & ");" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine & System.Environment.NewLine

            End If

            ' ---------------------------------------------------------------------
            ' CopyTo
            ' ---------------------------------------------------------------------
            If m_GenerateXMLComments Then
                ' CopyTo is shared by both forms, so its comment and signature are built outside
                ' any mode check.
                sMethodXMLComment = GetXMLComment("Copies the '" & _
                                                                    m_CollectionName & _
                                                                    "' values to a one-dimensional System.Array" & _
                                                                    System.Environment.NewLine & _
                                                                    "instance starting at the specified array index.")
            End If
            ' The array name is looked up with the element type name but declared below as
            ' m_BaseName[], and the index is declared as int after a lookup with System.Int32.
            sParams = GetStdParamName("Array", m_BaseName)
            sParams2 = GetStdParamName("Index", "System.Int32")

            ' IIf picks the copy source: the list itself in list mode, or its Values collection in
            ' dictionary mode, so a dictionary copies only values, never keys. IIf returns Object,
            ' which is why ToString is called before concatenation. With default names the
            ' dictionary body reads "List.Values.CopyTo(Array, Index);".
            sCopyTo = sMethodXMLComment & "" & _
                       "public void CopyTo(" & _
                                    NewParameter(sParams, m_BaseName & "[]") & _
                                    ", " & _
                                    NewParameter(sParams2, "int") & _
                                    ")" & System.Environment.NewLine & _
                       "{" & System.Environment.NewLine & _
                       "    " & m_ListName & IIf(m_bCollectionBased, "", ".Values").ToString() & ".CopyTo(" & sParams & _
                                    ", " & _
                                    sParams2 & ");" & System.Environment.NewLine & _
                       "}" & System.Environment.NewLine & System.Environment.NewLine

            ' ---------------------------------------------------------------------
            ' IndexOf
            ' ---------------------------------------------------------------------
            If m_bCollectionBased Then

                ' IndexOf is generated only in list mode. In dictionary mode sIndexOf keeps its
                ' empty initial value.
                If m_GenerateXMLComments Then
                    sMethodXMLComment = GetXMLComment("Returns the index of a '" & _
                                                       m_BaseName & "' object in the collection.")
                End If

                sParams = GetStdParamName("Value", m_BaseName)

                ' The generated IndexOf forwards the element to the underlying IndexOf and returns
                ' its int result directly.
                sIndexOf = sMethodXMLComment & "" & _
                            "public int IndexOf(" & _
                                        NewParameter(sParams, m_BaseName) & _
                                        ")" & System.Environment.NewLine & _
                            "{" & System.Environment.NewLine & _
                                "    return " & m_ListName & ".IndexOf(" & sParams & ");" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine & System.Environment.NewLine

            End If

            ' ---------------------------------------------------------------------
            ' Insert
            ' ---------------------------------------------------------------------
            If m_bCollectionBased Then

                ' Insert exists only in list mode, like IndexOf, so sInsert stays empty for the
                ' keyed form.
                If m_GenerateXMLComments Then
                    sMethodXMLComment = GetXMLComment("Inserts an existing '" & _
                                                              m_BaseName & "' into the collection at the specified index.")
                End If

                ' Insert takes the position first and the element second, and the body passes them
                ' to the underlying Insert in the same order.
                sParams = GetStdParamName("Index", "System.Int32")
                sParams2 = GetStdParamName("Value", m_BaseName)

                sInsert = sMethodXMLComment & "" & _
                            "public void Insert(" & _
                                        NewParameter(sParams, "int") & _
                                        ", " & NewParameter(sParams2, m_BaseName) & _
                                        ")" & System.Environment.NewLine & _
                            "{" & System.Environment.NewLine & _
                            "    " & m_ListName & ".Insert(" & sParams & _
                                    ", " & sParams2 & ");" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine & System.Environment.NewLine

            End If

            ' ---------------------------------------------------------------------
            ' Remove
            ' ---------------------------------------------------------------------
            If m_bCollectionBased Then

                If m_GenerateXMLComments Then
                    sMethodXMLComment = GetXMLComment("Removes a specific item from the '" & _
                                                            m_CollectionName & "'.")
                End If

                ' List Remove deletes by element value. The keyed branch below removes by key and
                ' reuses the same XML text.
                sParams = GetStdParamName("Value", m_BaseName)

                sRemove = sMethodXMLComment & "" & _
                            "public void Remove(" & _
                                        NewParameter(sParams, m_BaseName) & _
                                        ")" & System.Environment.NewLine & _
                            "{" & System.Environment.NewLine & _
                            "    " & m_ListName & ".Remove(" & sParams & ");" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine & System.Environment.NewLine
            Else

                If m_GenerateXMLComments Then
                    sMethodXMLComment = GetXMLComment("Removes a specific item from the '" & _
                                                            m_CollectionName & "'.")
                End If

                ' Keyed Remove declares a single object key and forwards it unchanged to the
                ' underlying Remove.
                sParams = GetStdParamName("Key", "System.Object")

                sRemove = sMethodXMLComment & "" & _
                            "public void Remove(" & _
                                        NewParameter(sParams, "object") & _
                                        ")" & System.Environment.NewLine & _
                            "{" & System.Environment.NewLine & _
                            "    " & m_ListName & ".Remove(" & sParams & ");" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine & System.Environment.NewLine

            End If

            ' ---------------------------------------------------------------------
            ' Converts all the literals to the return value.
            ' ---------------------------------------------------------------------
            sReturn = sAdd & sContains & sCopyTo & sIndexOf & sInsert & sRemove

            ' ---------------------------------------------------------------------
            ' Return the value.
            ' ---------------------------------------------------------------------
            RegularMethods = sReturn

        End Function

        Private Function OverridenMethods() As String

            Dim sReturn As String

            ' sParams is used in two ways. For OnSet, OnInsert and OnRemove it ends up holding the
            ' finished NewParameter declaration. For OnValidate and OnGet it holds only the bare
            ' name and is wrapped inline. Using it the wrong way would wrap a declaration twice or
            ' leave a name unwrapped.
            Dim sParams As String = ""
            Dim sParams2 As String = ""
            Dim sParams3 As String = ""
            Dim sParams4 As String = ""

            ' Each hook string stays empty unless its flag is set, so the concatenation at the end
            ' silently drops hooks that were not requested.
            Dim sOnSet As String = ""
            Dim sOnClear As String = ""
            Dim sOnInsert As String = ""
            Dim sOnRemove As String = ""
            Dim sOnValidate As String = ""
            Dim sOnGet As String = ""

            ' Written only under m_GenerateXMLComments. Every hook that is generated assigns its
            ' own text first, so no stale comment from an earlier hook is attached to a later one.
            Dim sMethodXMLComment As String = ""

            ' ---------------------------------------------------------------------
            ' Checks to see if the "protected" methods should be generated
            ' ---------------------------------------------------------------------
            If m_AddValidation Then

                ' ---------------------------------------------------------------------
                ' OnSet
                ' ---------------------------------------------------------------------
                If m_OnSet Then

                    If m_GenerateXMLComments Then
                        sMethodXMLComment = GetXMLComment("TODO: Describe what custom processing this method does" & _
                                                           System.Environment.NewLine & _
                                                           "before setting an item in the collection.")
                    End If

                    ' The first OnSet parameter is the position in list mode and the key in
                    ' dictionary mode. NewParameter is applied right here, so the signature below
                    ' concatenates sParams as it is.
                    If m_bCollectionBased Then

                        sParams = GetStdParamName("Index", "System.Int32")
                        sParams = NewParameter(sParams, "int")

                    Else
                        sParams = GetStdParamName("Key", "System.Object")
                        sParams = NewParameter(sParams, "object")

                    End If

                    ' The old and new values are declared as object whatever m_BaseName is,
                    ' because an override must match the signature of the method it overrides.
                    sParams2 = GetStdParamName("OldValue", "System.Object")
                    sParams3 = GetStdParamName("NewValue", "System.Object")

                    ' With default names in list mode the signature reads "protected override void
                    ' OnSet(" + NewParameter("Index","int") + ", " +
                    ' NewParameter("OldValue","object") + ", " + NewParameter("NewValue","object")
                    ' + ")". The body contains only comments, so the hook does nothing until it is
                    ' edited.
                    sOnSet = sMethodXMLComment & "" & _
                                "protected override void OnSet(" & _
                                        sParams & _
                                        ", " & _
                                        NewParameter(sParams2, "object") & _
                                        ", " & NewParameter(sParams3, "object") & _
                                        ")" & System.Environment.NewLine & _
                                "{" & System.Environment.NewLine & _
                                "    " & "// TODO : Add code here to handle an existing value within" & System.Environment.NewLine & _
                                "    " & "// the collection be replaced with a new value." & System.Environment.NewLine & _
                                "}" & System.Environment.NewLine & System.Environment.NewLine

                End If

                ' ---------------------------------------------------------------------
                ' OnInsert
                ' ---------------------------------------------------------------------
                If m_OnInsert Then

                    If m_GenerateXMLComments Then
                        sMethodXMLComment = GetXMLComment("TODO: Describe what custom processing this method does" & _
                                                           System.Environment.NewLine & _
                                                           "before inserting an item in the collection.")
                    End If

                    ' The same position-or-key choice as OnSet. Because sParams is overwritten
                    ' with a fresh declaration here, the value left by OnSet does not matter.
                    If m_bCollectionBased Then

                        sParams = GetStdParamName("Index", "System.Int32")
                        sParams = NewParameter(sParams, "int")

                    Else

                        sParams = GetStdParamName("Key", "System.Object")
                        sParams = NewParameter(sParams, "object")

                    End If

                    sParams2 = GetStdParamName("Value", "System.Object")

                    sOnInsert = sMethodXMLComment & "" & _
                                "protected override void OnInsert(" & _
                                        sParams & _
                                        ", " & NewParameter(sParams2, "object") & _
                                        ")" & System.Environment.NewLine & _
                                "{" & System.Environment.NewLine & _
                                "    " & "// TODO : Add code here to handle inserting a new item into the collection." & System.Environment.NewLine & _
                                "}" & System.Environment.NewLine & System.Environment.NewLine

                End If

                ' ---------------------------------------------------------------------
                ' OnClear
                ' ---------------------------------------------------------------------
                If m_OnClear Then

                    If m_GenerateXMLComments Then
                        sMethodXMLComment = GetXMLComment("TODO: Describe what custom processing this method does" & _
                                                           System.Environment.NewLine & _
                                                           "before clearing the collection's contents.")
                    End If

                    ' OnClear takes no parameters, so it needs no name lookup and comes out
                    ' identical in both modes.
                    sOnClear = sMethodXMLComment & "" & _
                                "protected override void OnClear()" & System.Environment.NewLine & _
                                "{" & System.Environment.NewLine & _
                                "    " & "// TODO : Add code here to handle clearing the collection contents." & System.Environment.NewLine & _
                                "}" & System.Environment.NewLine & System.Environment.NewLine

                End If

                ' ---------------------------------------------------------------------
                ' OnRemove
                ' ---------------------------------------------------------------------
                If m_OnRemove Then

                    If m_GenerateXMLComments Then
                        sMethodXMLComment = GetXMLComment("TODO: Describe what custom processing this method does" & _
                                                           System.Environment.NewLine & _
                                                           "before removing an item from the collection.")
                    End If

                    ' The same position-or-key choice as OnSet and OnInsert, again wrapped with
                    ' NewParameter at once, so the signature below uses sParams directly.
                    If m_bCollectionBased Then
                        sParams = GetStdParamName("Index", "System.Int32")
                        sParams = NewParameter(sParams, "int")
                    Else
                        sParams = GetStdParamName("Key", "System.Object")
                        sParams = NewParameter(sParams, "object")
                    End If

                    ' The removed item is passed as an untyped object, after the index or key.
                    sParams2 = GetStdParamName("Value", "System.Object")

                    sOnRemove = sMethodXMLComment & "" & _
                                "protected override void OnRemove(" & _
                                        sParams & _
                                        ", " & NewParameter(sParams2, "object") & _
                                        ")" & System.Environment.NewLine & _
                                "{" & System.Environment.NewLine & _
                                "    " & "// TODO : Add code here to handle removing an item from the collection." & System.Environment.NewLine & _
                                "}" & System.Environment.NewLine & System.Environment.NewLine

                End If

                ' ---------------------------------------------------------------------
                ' OnValidate
                ' ---------------------------------------------------------------------
                If m_OnValidate Then

                    If m_GenerateXMLComments Then
                        sMethodXMLComment = GetXMLComment("TODO: Describe what custom processing this method does" & _
                                                           System.Environment.NewLine & _
                                                           "when validating an item.")
                    End If

                    ' The OnValidate signature differs by mode. The list form validates a single
                    ' value, while the dictionary form receives both key and value, so each branch
                    ' emits its own parameter list.
                    If m_bCollectionBased Then

                        sParams = GetStdParamName("Value", "System.Object")

                        sOnValidate = sMethodXMLComment & "" & _
                                    "protected override void OnValidate(" & _
                                            NewParameter(sParams, "object") & _
                                            ")" & System.Environment.NewLine & _
                                    "{" & System.Environment.NewLine & _
                                    "    " & "// TODO : You can add code here to impose restrictions on the type of objects." & System.Environment.NewLine & _
                                    "    " & "// that are accepted into the collection or perform other validations." & System.Environment.NewLine & _
                                    "}" & System.Environment.NewLine & System.Environment.NewLine

                    Else

                        ' Both names are wrapped inline in the signature below, so here they stay
                        ' bare names, unlike the OnSet, OnInsert and OnRemove branches.
                        sParams = GetStdParamName("Key", "System.Object")
                        sParams2 = GetStdParamName("Value", "System.Object")

                        sOnValidate = sMethodXMLComment & "" & _
                                    "protected override void OnValidate(" & _
                                            NewParameter(sParams, "object") & _
                                            ", " & NewParameter(sParams2, "object") & _
                                            ")" & System.Environment.NewLine & _
                                    "{" & System.Environment.NewLine & _
                                    "    " & "// TODO : You can add code here to impose restrictions on the type of objects." & System.Environment.NewLine & _
                                    "    " & "// that are accepted into the collection or perform other validations." & System.Environment.NewLine & _
                                    "}" & System.Environment.NewLine & System.Environment.NewLine

                    End If

                End If

                ' ---------------------------------------------------------------------
                ' OnGet
                ' ---------------------------------------------------------------------
                If m_OnGet AndAlso Not m_bCollectionBased Then

                    ' Reached only in dictionary mode, because the enclosing condition also
                    ' requires Not m_bCollectionBased. In list mode sOnGet stays empty even when
                    ' m_OnGet is set.
                    If m_GenerateXMLComments Then
                        sMethodXMLComment = GetXMLComment("TODO: Describe what custom processing this method does" & _
                                                           System.Environment.NewLine & _
                                                           "before retrieving the specified collection item.")
                    End If

                    ' Must be the bare key name, not a declaration. It is wrapped by
                    ' NewParameter in the signature.
                    sParams = GetStdParamName("Key", "System.Object")
                    ' The current value name is needed twice: once wrapped in the signature and
                    ' once bare in the return statement.
                    sParams2 = GetStdParamName("CurrentValue", "System.Object")

                    sOnGet = sMethodXMLComment & "" & _
                            "protected override object OnGet(" & _
                                        NewParameter(sParams, "object") & _
                                        ", " & _
                                        NewParameter(sParams2, "object") & _
                                        ")" & System.Environment.NewLine & _
                            "{" & System.Environment.NewLine & _
                            "    " & "// TODO : You can add code here to impose restrictions on the type of objects." & System.Environment.NewLine & _
                            "    " & "// that are accepted into the collection or perform other validations." & System.Environment.NewLine & _
                            "    " & "return " & sParams2 & ";" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine & System.Environment.NewLine

                End If

            End If

            ' ---------------------------------------------------------------------
            ' Converts all the literals to the return value.
            ' ---------------------------------------------------------------------
            sReturn = sOnSet & sOnInsert & sOnClear & sOnRemove & sOnValidate & sOnGet

            ' ---------------------------------------------------------------------
            ' Return the value.
            ' ---------------------------------------------------------------------
            OverridenMethods = sReturn

        End Function

        ''' <summary>
        ''' Returns a GetEnumerator declared with "new", hiding the inherited one so that callers
        ''' receive the strongly typed enumerator. It constructs m_EnumeratorClassName with "this",
        ''' which matches the single m_CollectionName parameter that EnumClass_Constructor declares.
        ''' Unlike the other generators, its text ends with one line break, not two.
        ''' </summary>
        Private Function EnumeratorMethod() As String

            Dim sReturn As String
            Dim sMethodXMLComment As String = ""

            ' ---------------------------------------------------------------------
            ' Enumerator
            ' ---------------------------------------------------------------------
            If m_GenerateXMLComments Then
                ' The collection name is embedded in the XML text, which is split over two lines
                ' with Environment.NewLine before it goes to GetXMLComment.
                sMethodXMLComment = GetXMLComment("Returns an enumerator that can be used to iterate through" & _
                                                     System.Environment.NewLine & _
                                                     "the '" & m_CollectionName & _
                                                        "' collection.")
            End If

            ' sMethodXMLComment doubles as the accumulator: the method text is appended to the
            ' optional XML comment, and that combined string is returned.
            sMethodXMLComment = sMethodXMLComment & "" & _
                                "public new " & _
                                        m_EnumeratorClassName & _
                                        " GetEnumerator()" & System.Environment.NewLine & _
                                "{" & System.Environment.NewLine & _
                                "    return new " & _
                                        m_EnumeratorClassName & _
                                        "(this);" & System.Environment.NewLine & _
                                "}" & System.Environment.NewLine

            ' ---------------------------------------------------------------------
            ' Returns the value.
            ' ---------------------------------------------------------------------
            EnumeratorMethod = sMethodXMLComment

        End Function

        ''' <summary>
        ''' Returns the whole enumerator class text, built around one private field that wraps the
        ''' collection's own enumerator, with every member delegating to that field. sBase carries
        ''' the field's name into each EnumClass_ helper, so the field declaration and all member
        ''' bodies refer to the same identifier.
        ''' </summary>
        Private Function EnumeratorClass() As String

            Dim sClass As String
            Dim sXMLClassComments As String = ""
            Dim sBase As String = ""
            Dim sModifier As String = ""

            ' ---------------------------------------------------------------------
            ' Gets the XML class comments.
            ' ---------------------------------------------------------------------
            If m_GenerateXMLComments Then
                ' The class-level XML comment is placed before the modifier, so it documents the
                ' class declaration line.
                sXMLClassComments = GetXMLComment("A strongly typed enumerator for '" & _
                                                                     m_CollectionName & "'.")
            End If

            ' ---------------------------------------------------------------------
            ' Sets the modifier.
            ' ---------------------------------------------------------------------
            If m_GenerateEnumAsNested Then

                ' A nested enumerator is declared public whatever the collection's modifier is.
                sModifier = "public"

            Else

                ' A standalone enumerator reuses m_CollectionModifier, so the two top-level types
                ' share the same accessibility.
                sModifier = m_CollectionModifier

            End If

            ' ---------------------------------------------------------------------
            ' Builds the method contents
            ' ---------------------------------------------------------------------
            If m_bCollectionBased Then

                ' In list form the field is a plain IEnumerator, and the class implements only
                ' IEnumerator with constructor, Current, MoveNext and Reset in that order.
                sBase = GetStdVariableName("BaseEnumerator", "System.Collections.IEnumerator")

                sClass = sXMLClassComments & "" & _
                            sModifier & " class " & m_EnumeratorClassName & " : System.Collections.IEnumerator" & System.Environment.NewLine & _
                            "{" & System.Environment.NewLine & System.Environment.NewLine & _
                            "    " & "private System.Collections.IEnumerator " & sBase & ";" & System.Environment.NewLine & System.Environment.NewLine & _
                                EnumClass_Constructor(sBase) & System.Environment.NewLine & _
                                EnumClass_Current(sBase) & System.Environment.NewLine & _
                                EnumClass_MoveNext(sBase) & System.Environment.NewLine & _
                                EnumClass_Reset(sBase) & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine

            Else
                'For dictionary-based
                sBase = GetStdVariableName("BaseEnumerator", "System.Collections.IDictionaryEnumerator")

                ' The dictionary form declares both enumerator interfaces and places Key, Value
                ' and Entry between the constructor and Current. The same sBase name is passed to
                ' every helper.
                sClass = sXMLClassComments & "" & _
                            sModifier & " class " & m_EnumeratorClassName & " : System.Collections.IDictionaryEnumerator, System.Collections.IEnumerator" & System.Environment.NewLine & _
                            "{" & System.Environment.NewLine & System.Environment.NewLine & _
                            "    " & "private System.Collections.IDictionaryEnumerator " & sBase & ";" & System.Environment.NewLine & System.Environment.NewLine & _
                                EnumClass_Constructor(sBase) & System.Environment.NewLine & _
                                EnumClass_Key(sBase) & System.Environment.NewLine & _
                                EnumClass_Value(sBase) & System.Environment.NewLine & _
                                EnumClass_Entry(sBase) & System.Environment.NewLine & _
                                EnumClass_Current(sBase) & System.Environment.NewLine & _
                                EnumClass_MoveNext(sBase) & System.Environment.NewLine & _
                                EnumClass_Reset(sBase) & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine

            End If

            ' ---------------------------------------------------------------------
            ' Returns the value.
            ' ---------------------------------------------------------------------
            EnumeratorClass = sClass

        End Function

        ''' <summary>
        ''' Returns the constructor that fills the sBase field from the collection passed in. Its
        ''' parameter type m_CollectionName is what allows the generated GetEnumerator to pass
        ''' "this".
        ''' </summary>
        Private Function EnumClass_Constructor(ByVal sBase As String) As String

            Dim sMethodXMLComment As String = ""
            Dim sParam As String = ""
            Dim sConstructor As String = ""

            ' ---------------------------------------------------------------------
            ' Constructor
            ' ---------------------------------------------------------------------
            If m_GenerateXMLComments Then
                sMethodXMLComment = GetXMLComment("The enumerator constructor.")
            End If

            ' The parameter's default name is Mappings in both modes; only the interface cast in
            ' the body differs.
            sParam = GetStdParamName("Mappings", m_CollectionName)

            If m_bCollectionBased Then

                ' The list form gets the enumerator through the IEnumerable interface, which calls
                ' the interface implementation rather than the public "new" GetEnumerator. Calling
                ' that one would construct another enumerator, which would call it again,
                ' endlessly.
                sConstructor = sMethodXMLComment & "" & _
                                "public " & _
                                            m_EnumeratorClassName & _
                                            "(" & NewParameter(sParam, m_CollectionName) & _
                                            ") : base()" & System.Environment.NewLine & _
                                "{" & System.Environment.NewLine & _
                                "    this." & sBase & " = ((System.Collections.IEnumerable) " & sParam & ").GetEnumerator();" & System.Environment.NewLine & _
                                "}" & System.Environment.NewLine

            Else

                ' The dictionary form goes through IDictionary, whose GetEnumerator yields an
                ' IDictionaryEnumerator, the type this mode declares for the field.
                sConstructor = sMethodXMLComment & "" & _
                                "public " & _
                                            m_EnumeratorClassName & _
                                            "(" & NewParameter(sParam, m_CollectionName) & _
                                            ") : base()" & System.Environment.NewLine & _
                                "{" & System.Environment.NewLine & _
                                "    this." & sBase & " = ((System.Collections.IDictionary) " & sParam & ").GetEnumerator();" & System.Environment.NewLine & _
                                "}" & System.Environment.NewLine

            End If

            ' ---------------------------------------------------------------------
            ' Returns the value.
            ' ---------------------------------------------------------------------
            EnumClass_Constructor = sConstructor

        End Function

        ''' <summary>
        ''' Emits two Current properties. The public one is typed as m_BaseName and casts the
        ''' wrapped enumerator's Current, so foreach over the generated collection sees typed
        ''' elements, and a mismatched element fails with a cast exception. The explicit
        ''' IEnumerator.Current returns the raw object.
        ''' </summary>
        Private Function EnumClass_Current(ByVal sBase As String) As String

            Dim sReturn As String = ""

            ' The XML comment goes only before the public typed property; the explicit interface
            ' property gets none.
            If m_GenerateXMLComments Then
                sReturn = sReturn & GetXMLComment("Gets the current element from the collection.")
            End If

            sReturn = sReturn & "" & _
                "public " & _
                            m_BaseName & _
                            " Current{" & System.Environment.NewLine & _
                        "    get" & System.Environment.NewLine & _
                        "    {" & System.Environment.NewLine & _
                        "        " & "return ((" & _
                                    m_BaseName & _
                                    ")(" & sBase & ".Current));" & System.Environment.NewLine & _
                        "    }" & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine & System.Environment.NewLine & _
                        "object System.Collections.IEnumerator.Current{" & System.Environment.NewLine & _
                        "    get" & System.Environment.NewLine & _
                        "    {" & System.Environment.NewLine & _
                        "        " & "return " & _
                                    sBase & _
                                    ".Current;" & System.Environment.NewLine & _
                        "    }" & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine

            ' ---------------------------------------------------------------------
            ' Returns the value.
            ' ---------------------------------------------------------------------
            EnumClass_Current = sReturn

        End Function

        ''' <summary>
        ''' Emits a public MoveNext and an explicit IEnumerator.MoveNext. Both forward to the same
        ''' wrapped enumerator, so advancing through either one moves the same position.
        ''' </summary>
        Private Function EnumClass_MoveNext(ByVal sBase As String) As String

            Dim sReturn As String = ""

            If m_GenerateXMLComments Then
                sReturn = sReturn & GetXMLComment("Advances the enumerator to the next element of the collection")
            End If

            sReturn = sReturn & "" & _
                        "public bool MoveNext(){" & System.Environment.NewLine & _
                        "    " & "return " & sBase & ".MoveNext();" & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine & System.Environment.NewLine & _
                        "bool System.Collections.IEnumerator.MoveNext(){" & System.Environment.NewLine & _
                        "    " & "return " & sBase & ".MoveNext();" & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine

            ' ---------------------------------------------------------------------
            ' Returns the value.
            ' ---------------------------------------------------------------------
            EnumClass_MoveNext = sReturn

        End Function

        ''' <summary>
        ''' Emits a public Reset and an explicit IEnumerator.Reset. Both forward to the wrapped
        ''' enumerator, so resetting through either one affects the shared position.
        ''' </summary>
        Private Function EnumClass_Reset(ByVal sBase As String) As String

            Dim sReturn As String = ""

            If m_GenerateXMLComments Then
                sReturn = sReturn & GetXMLComment("Sets the enumerator to the first element in the collection")
            End If

            sReturn = sReturn & "" & _
                        "public void Reset(){" & System.Environment.NewLine & _
                        "    " & sBase & ".Reset();" & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine & System.Environment.NewLine & _
                        "void System.Collections.IEnumerator.Reset(){" & System.Environment.NewLine & _
                        "    " & sBase & ".Reset();" & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine

            ' ---------------------------------------------------------------------
            ' Returns the value.
            ' ---------------------------------------------------------------------
            EnumClass_Reset = sReturn

        End Function

        ''' <summary>
        ''' Emits the explicit IDictionaryEnumerator.Key property, which forwards to the wrapped
        ''' enumerator. In list mode it returns an empty string, so calling it there adds nothing to
        ''' the class.
        ''' </summary>
        Private Function EnumClass_Key(ByVal sBase As String) As String

            Dim sReturn As String = ""

            If Not m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sReturn = sReturn & GetXMLComment("Gets the key of the current dictionary entry.")
                End If

                sReturn = sReturn & "" & _
                            "object System.Collections.IDictionaryEnumerator.Key{" & System.Environment.NewLine & _
                            "    get" & System.Environment.NewLine & _
                            "    {" & System.Environment.NewLine & _
                            "        " & "return " & sBase & ".Key;" & System.Environment.NewLine & _
                            "    }" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine
            End If

            ' ---------------------------------------------------------------------
            ' Returns the value.
            ' ---------------------------------------------------------------------
            EnumClass_Key = sReturn

        End Function

        ''' <summary>
        ''' Emits the explicit IDictionaryEnumerator.Value property, which forwards to the wrapped
        ''' enumerator. In list mode it returns an empty string.
        ''' </summary>
        Private Function EnumClass_Value(ByVal sBase As String) As String

            Dim sReturn As String = ""

            If Not m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sReturn = sReturn & GetXMLComment("Gets the value of the current dictionary entry.")
                End If

                sReturn = sReturn & "" & _
                            "object System.Collections.IDictionaryEnumerator.Value{" & System.Environment.NewLine & _
                            "    get" & System.Environment.NewLine & _
                            "    {" & System.Environment.NewLine & _
                            "        " & "return " & sBase & ".Value;" & System.Environment.NewLine & _
                            "    }" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine
            End If

            ' ---------------------------------------------------------------------
            ' Returns the value.
            ' ---------------------------------------------------------------------
            EnumClass_Value = sReturn

        End Function

        ''' <summary>
        ''' Emits the explicit IDictionaryEnumerator.Entry property, which returns the wrapped
        ''' enumerator's DictionaryEntry holding both key and value. In list mode it returns an
        ''' empty string.
        ''' </summary>
        Private Function EnumClass_Entry(ByVal sBase As String) As String

            Dim sReturn As String = ""

            If Not m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sReturn = sReturn & GetXMLComment("Gets the DictionaryEntry object containing both the key and the value.")
                End If

                sReturn = sReturn & "" & _
                            "System.Collections.DictionaryEntry " & _
                                "System.Collections.IDictionaryEnumerator.Entry{" & System.Environment.NewLine & _
                            "    get" & System.Environment.NewLine & _
                            "    {" & System.Environment.NewLine & _
                            "        " & "return " & sBase & ".Entry;" & System.Environment.NewLine & _
                            "    }" & System.Environment.NewLine & _
                            "}" & System.Environment.NewLine
            End If

            ' ---------------------------------------------------------------------
            ' Returns the value.
            ' ---------------------------------------------------------------------
            EnumClass_Entry = sReturn

        End Function

        ''' <summary>
        ''' Returns the parameter name that the naming standards object gives for Name and TypeName
        ''' in C# files. It falls back to Name itself when there is no standards object or when the
        ''' answer is blank after trimming. For example, Name "Index" with m_oStdNames Nothing
        ''' returns "Index", and an answer of "  " also yields "Index".
        ''' </summary>
        Private Function GetStdParamName(ByVal Name As String, ByVal TypeName As String) As String

            ' The fallback is assigned first, so the function returns at least the requested name
            ' when the lookup is skipped or rejected.
            GetStdParamName = Name

            Dim sArgName As String = Name

            ' ---------------------------------------------------------------------
            ' Gets the first Std param name.
            ' ---------------------------------------------------------------------
            If Not m_oStdNames Is Nothing Then

                ' The lookup receives the framework type name, such as System.Int32 or the element
                ' type, together with the C# file type, so the same argument can get different
                ' names for different types.
                sArgName = m_oStdNames.GetStdArgumentName(Name, TypeName, SolvaRen.EFileType.EFile_CSharp)

            End If

            ' A blank answer is rejected, so a generated signature never gets an empty parameter
            ' name.
            If sArgName.Trim.Length > 0 Then

                GetStdParamName = sArgName

            End If

        End Function

#End Region 'Methods

    End Class
#End Region 'Class CGenerateCSCode

End Class
