' Builds C# source text for a strongly typed collection wrapper in one of two shapes, chosen by
' m_bCollectionBased: a list-backed form whose members take an index or a value, and a
' dictionary-backed form whose members take an object key. RegularMethods emits the public Add,
' Contains, CopyTo, IndexOf, Insert and Remove members. OverridenMethods emits empty override
' stubs for the hooks enabled by m_AddValidation and the individual m_On flags. EnumeratorMethod
' and EnumeratorClass emit a GetEnumerator method and the enumerator class it returns. Each
' generator concatenates its text, puts an XML summary from GetXMLComment in front when
' m_GenerateXMLComments is set, and returns the string to its caller without storing it anywhere.
Imports SyvoRix.CodeSMART2008_2K5.Globals

Partial Friend Class StronglyTypedCollection
    Inherits Form

    Partial Private Class CGenerateCSCode

        '** On<Action> flags.

#Region " Generation Code "

        '*** Generate the regular methods ***
        Private Function RegularMethods() As String
            ' sParam1 and sParam2 are reused as bare parameter names for each member in turn. Each
            ' Cs string holds one complete member, so a member that is not generated stays empty
            ' and drops out of the final concatenation. The output order is Add, Contains, CopyTo,
            ' IndexOf, Insert, Remove.
            Dim sParam1 As String = ""
            Dim sParam2 As String = ""
            Dim CsAdd As String = ""
            Dim CsContains As String = ""
            Dim CsCopyTo As String = ""
            Dim CsIndexOf As String = ""
            Dim CsInsert As String = ""
            Dim CsRemove As String = ""

            '*********************************************************************
            '** Add<ListName>Element
            '*********************************************************************
            '** Generate the XML comments.
            If m_bCollectionBased Then

                ' The summary is assigned with = rather than appended, so it becomes the start of
                ' the member's text. The signature and body are then appended after it with &=.
                If (m_GenerateXMLComments) Then
                    CsAdd = GetXMLComment("Adds a '" & m_BaseName & "' item with the specified value to the '" & m_CollectionName & "' collection.")
                End If
                sParam1 = "value"
                ' For example, with m_BaseName "Widget" and m_ListName "Items", this emits "public
                ' int Add(Widget value)" with a body of "return Items.Add(value);". The int
                ' produced by the underlying Add is passed straight back to the caller of the
                ' generated code.
                CsAdd &= "public int Add(" & NewParameter(sParam1, m_BaseName) & ")" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    return " & m_ListName & ".Add(" & sParam1 & ");" & Environment.NewLine & _
                "}" & Environment.NewLine & Environment.NewLine
            Else

                '** Generate the XML comments.
                If (m_GenerateXMLComments) Then
                    CsAdd = GetXMLComment("Adds a '" & m_BaseName & "' item with the specified value to the '" & m_CollectionName & "' collection.")
                End If
                ' In the dictionary form the key is declared as object and the value as
                ' m_BaseName. With the same example names this gives "public void Add(object key,
                ' Widget value)". Nothing is returned, so the generated method is void.
                sParam1 = "key"
                sParam2 = "value"
                CsAdd &= "public void Add(" & NewParameter(sParam1, "object") & ", " & NewParameter(sParam2, m_BaseName) & ")" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    " & m_ListName & ".Add(" & sParam1 & ", " & sParam2 & ");" & Environment.NewLine & _
                "}" & Environment.NewLine & Environment.NewLine
            End If

            '*********************************************************************
            '** Contains<ListName>Element
            '*********************************************************************
            If m_bCollectionBased Then

                '** Generate the XML comments.
                If (m_GenerateXMLComments) Then
                    CsContains = GetXMLComment("Gets a value indicating whether the '" & m_CollectionName & "' contains the specified value.")
                End If
                ' In the list form, membership is tested against a value of the element type,
                ' giving "public bool Contains(Widget value)".
                sParam1 = "value"
                CsContains &= "public bool Contains(" & NewParameter(sParam1, m_BaseName) & ")" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    return " & m_ListName & ".Contains(" & sParam1 & ");" & Environment.NewLine & _
                "}" & Environment.NewLine & Environment.NewLine
            Else

                '** Generate the XML comments.
                If (m_GenerateXMLComments) Then
                    CsContains = GetXMLComment("Gets a value indicating whether the '" & m_CollectionName & "' contains the specified value.")
                End If
                ' In the dictionary form, the test is made on a key typed as object, giving
                ' "public bool Contains(object key)". The call is forwarded to the underlying
                ' store's Contains with that key.
                sParam1 = "key"
                CsContains &= "public bool Contains(" & NewParameter(sParam1, "object") & ")" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    return " & m_ListName & ".Contains(" & sParam1 & ");" & Environment.NewLine & _
                "}" & Environment.NewLine & Environment.NewLine
            End If

            '*********************************************************************
            '** CopyTo
            '*********************************************************************
            '** Generate the XML comments.
            If (m_GenerateXMLComments) Then
                ' The summary is split across two lines with Environment.NewLine inside the text.
                ' How those lines are laid out in the final comment block is left to
                ' Utils.GetXmlComment.
                CsCopyTo = GetXMLComment("Copies the '" & m_CollectionName & "' values to a one-dimensional System.Array" & Environment.NewLine & "instance starting at the specified array index.")
            End If
            ' CopyTo is generated in both forms, so it has no branch. Only the target expression
            ' changes: m_ListName itself, or m_ListName followed by ".Values". For example:
            ' "Items.CopyTo(destArray, index);" or "Items.Values.CopyTo(destArray, index);".
            sParam1 = "destArray"
            sParam2 = "index"
            ' CopyTo is emitted in both forms. The destination is typed as an m_BaseName array and
            ' is passed straight through to the list's CopyTo, or to the dictionary's Values.
            CsCopyTo &= "public void CopyTo(" & NewParameter(sParam1, m_BaseName & "[]") & ", " & NewParameter(sParam2, "int") & ")" & Environment.NewLine & _
            "{" & Environment.NewLine & _
            "    " & m_ListName & IIf(m_bCollectionBased, "", ".Values").ToString() & ".CopyTo(" & sParam1 & ", " & sParam2 & ");" & Environment.NewLine & _
            "}" & Environment.NewLine & Environment.NewLine

            '*********************************************************************
            '** IndexOf<ListName>Element
            '*********************************************************************
            If m_bCollectionBased Then

                '** Generate the XML comments.
                If (m_GenerateXMLComments) Then
                    ' IndexOf, Insert and the list-style Remove exist only in the list form. In
                    ' the dictionary form CsIndexOf and CsInsert are never assigned, remain empty,
                    ' and contribute nothing to the returned text.
                    CsIndexOf = GetXMLComment("Returns the index of a '" & m_BaseName & "' object in the collection.")
                End If
                sParam1 = "value"
                CsIndexOf &= "public int IndexOf(" & NewParameter(sParam1, m_BaseName) & ")" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    return " & m_ListName & ".IndexOf(" & sParam1 & ");" & Environment.NewLine & _
                "}" & Environment.NewLine & Environment.NewLine
            End If

            '*********************************************************************
            '** Insert<ListName>Element
            '*********************************************************************
            If m_bCollectionBased Then

                '** Generate the XML comments.
                If (m_GenerateXMLComments) Then
                    CsInsert = GetXMLComment("Inserts an existing '" & m_BaseName & "' into the collection at the specified index.")
                End If
                ' The parameters are emitted in the order index then value, and the forwarded call
                ' keeps that order. This gives "public void Insert(int index, Widget value)".
                sParam1 = "index"
                sParam2 = "value"
                CsInsert &= "public void Insert(" & NewParameter(sParam1, "int") & ", " & NewParameter(sParam2, m_BaseName) & ")" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    " & m_ListName & ".Insert(" & sParam1 & ", " & sParam2 & ");" & Environment.NewLine & _
                "}" & Environment.NewLine & Environment.NewLine
            End If

            '*********************************************************************
            '** Remove<ListName>Element
            '*********************************************************************
            If m_bCollectionBased Then

                '** Generate the XML comments.
                If (m_GenerateXMLComments) Then
                    CsRemove = GetXMLComment("Removes a specific item from the '" & m_CollectionName & "'.")
                End If
                ' In the list form, Remove takes the element itself and forwards it to the
                ' underlying list.
                sParam1 = "value"
                CsRemove &= "public void Remove(" & NewParameter(sParam1, m_BaseName) & ")" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    " & m_ListName & ".Remove(" & sParam1 & ");" & Environment.NewLine & _
                "}" & Environment.NewLine & Environment.NewLine
            Else

                '** Generate the XML comments.
                If (m_GenerateXMLComments) Then
                    CsRemove = GetXMLComment("Removes a specific item from the '" & m_CollectionName & "'.")
                End If
                ' In the dictionary form, Remove takes an object key, so entries are removed by
                ' key rather than by value.
                sParam1 = "key"
                CsRemove &= "public void Remove(" & NewParameter(sParam1, "object") & ")" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    " & m_ListName & ".Remove(" & sParam1 & ");" & Environment.NewLine & _
                "}" & Environment.NewLine & Environment.NewLine
            End If

            '********************************************************************
            ' *** Assemble and publish the code.
            '********************************************************************
            Return CsAdd & CsContains & CsCopyTo & CsIndexOf & CsInsert & CsRemove

        End Function

        '*** Generate the 'On<Action>' overriden methods ***
        Private Function OverridenMethods() As String
            ' Every override below sits inside the m_AddValidation check. When that flag is False,
            ' the function returns an empty string even if individual m_On flags are set. Each
            ' enabled hook adds one member, in the order OnSet, OnInsert, OnClear, OnRemove,
            ' OnValidate, OnGet. A disabled hook leaves its string empty.
            Dim sParam1 As String = ""
            Dim sParam2 As String = ""
            Dim sParam3 As String = ""
            Dim sCSC As String = ""
            Dim sOnSet As String = ""
            Dim sOnInsert As String = ""
            Dim sOnClear As String = ""
            Dim sOnRemove As String = ""
            Dim sOnValidate As String = ""
            Dim sOnGet As String = ""

            '*** Add validation code for the collection of only one is True.
            If (m_AddValidation) Then

                '*********************************************************************
                '** OnSet
                '*********************************************************************
                If (m_OnSet) Then

                    '** Generate the XML comments.
                    If (m_GenerateXMLComments) Then
                        ' The summary text here is emitted verbatim as the generated member's
                        ' documentation. It is followed on the next line by the second sentence,
                        ' joined with Environment.NewLine.
                        sOnSet = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                        "before setting an item in the collection.")
                    End If
                    ' The first parameter depends on the form: "int index" for the list form and
                    ' "object key" for the dictionary form. The same selection is repeated in
                    ' OnInsert and OnRemove, so any change to it must be made in all three places.
                    If (m_bCollectionBased) Then
                        sParam1 = "index"
                        ' From here sParam1 holds the full declaration, for example "int index",
                        ' not the bare name. It is concatenated directly below and must not go
                        ' through NewParameter again.
                        sParam1 = NewParameter(sParam1, "int")
                    Else

                        sParam1 = "key"
                        ' sParam1 now holds "object key", a complete declaration, and is
                        ' concatenated as is by the signature below.
                        sParam1 = NewParameter(sParam1, "object")
                    End If
                    sParam2 = "oldValue"
                    sParam3 = "newValue"
                    ' For the list form this yields "protected override void OnSet(int index,
                    ' object oldValue, object newValue)". The body contains only comment lines, so
                    ' the generated override has no effect until the user edits it.
                    sOnSet &= "protected override void OnSet(" & sParam1 & ", " & NewParameter(sParam2, "object") & _
                    ", " & NewParameter(sParam3, "object") & ")" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    "    // TODO : Add code here to handle an existing value within" & Environment.NewLine & _
                    "    // the collection be replaced with a new value." & Environment.NewLine & _
                    "}" & Environment.NewLine & Environment.NewLine
                End If

                '*********************************************************************
                '** OnInsert
                '*********************************************************************
                If (m_OnInsert) Then

                    '** Generate the XML comments.
                    If (m_GenerateXMLComments) Then
                        sOnInsert = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                        "before inserting an item in the collection.")
                    End If
                    ' This uses the same index-or-key choice as OnSet. The value parameter that
                    ' follows is always typed as object in both forms.
                    If (m_bCollectionBased) Then
                        sParam1 = "index"
                        sParam1 = NewParameter(sParam1, "int")
                    Else
                        sParam1 = "key"
                        sParam1 = NewParameter(sParam1, "object")
                    End If
                    sParam2 = "value"
                    sOnInsert &= "protected override void OnInsert(" & sParam1 & ", " & NewParameter(sParam2, "object") & ")" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    "    // TODO : Add code here to handle inserting a new item into the collection." & Environment.NewLine & _
                    "}" & Environment.NewLine & Environment.NewLine
                End If

                '*********************************************************************
                '** OnClear
                '*********************************************************************
                If (m_OnClear) Then

                    '** Generate the XML comments.
                    If (m_GenerateXMLComments) Then
                        sOnClear = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                        "before clearing the collection's contents.")
                    End If
                    ' OnClear takes no parameters, so it is emitted identically in both the list
                    ' and dictionary forms.
                    sOnClear &= "protected override void OnClear()" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    "    // TODO : Add code here to handle clearing the collection contents." & Environment.NewLine & _
                    "}" & Environment.NewLine & Environment.NewLine
                End If

                '*********************************************************************
                '** OnRemove
                '*********************************************************************
                If (m_OnRemove) Then

                    '** Generate the XML comments.
                    If (m_GenerateXMLComments) Then
                        sOnRemove = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                        "before removing an item from the collection.")
                    End If
                    ' This applies the same index-or-key choice for OnRemove's first parameter.
                    If (m_bCollectionBased) Then
                        sParam1 = "index"
                        sParam1 = NewParameter(sParam1, "int")
                    Else
                        sParam1 = "key"
                        sParam1 = NewParameter(sParam1, "object")
                    End If
                    sParam2 = GetStdParamName("Value", "System.Object")
                    sParam2 = "value"
                    ' For example, the dictionary form yields "protected override void
                    ' OnRemove(object key, object value)" with a comment-only body.
                    sOnRemove &= "protected override void OnRemove(" & sParam1 & ", " & NewParameter(sParam2, "object") & ")" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    "    // TODO : Add code here to handle removing an item from the collection." & Environment.NewLine & _
                    "}" & Environment.NewLine & Environment.NewLine
                End If

                '*********************************************************************
                '** OnValidate
                '*********************************************************************
                If (m_OnValidate) Then

                    '** Generate the XML comments.
                    If (m_GenerateXMLComments) Then
                        sOnValidate = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                        "when validating an item.")
                    End If
                    ' OnValidate is the one hook whose parameter count differs between forms. The
                    ' list form declares a single object value. The dictionary form declares an
                    ' object key followed by an object value.
                    If (m_bCollectionBased) Then
                        sParam1 = "value"
                        sOnValidate &= "protected override void OnValidate(" & NewParameter(sParam1, "object") & ")" & Environment.NewLine & _
                        "{" & Environment.NewLine & _
                        "    // TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                        "    // that are accepted into the collection or perform other validations." & Environment.NewLine & _
                        "}" & Environment.NewLine & Environment.NewLine
                    Else
                        sParam1 = "key"
                        sParam2 = "value"
                        sOnValidate &= "protected override void OnValidate(" & NewParameter(sParam1, "object") & ", " & NewParameter(sParam2, "object") & ")" & Environment.NewLine & _
                        "{" & Environment.NewLine & _
                        "    // TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                        "    // that are accepted into the collection or perform other validations." & Environment.NewLine & _
                        "}" & Environment.NewLine & Environment.NewLine
                    End If
                End If

                '*********************************************************************
                '** OnGet
                '*********************************************************************
                If (m_OnGet AndAlso Not m_bCollectionBased) Then

                    '** Generate the XML comments.
                    If (m_GenerateXMLComments) Then
                        ' The enclosing check skips OnGet in the list form even when m_OnGet is
                        ' True. The hook is therefore generated only for dictionary-based
                        ' collections.
                        sOnGet = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                        "before retrieving the specified collection item.")
                    End If
                    ' The generated body returns currentValue unchanged. Until it is edited, the
                    ' emitted OnGet passes every stored value through untouched.
                    sParam1 = "key"
                    sParam2 = "currentValue"
                    sOnGet &= "protected override object OnGet(" & NewParameter(sParam1, "object") & ", " & NewParameter(sParam2, "object") & ")" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    "    // TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                    "    // that are accepted into the collection or perform other validations." & Environment.NewLine & _
                    "    return " & sParam2 & ";" & Environment.NewLine & _
                    "}" & Environment.NewLine & Environment.NewLine
                End If

            End If

            '********************************************************************
            ' *** Assemble and publish the code.
            '********************************************************************
            Return (sOnSet & sOnInsert & sOnClear & sOnRemove & sOnValidate & sOnGet)

        End Function

        ''' <summary>
        ''' Emits a GetEnumerator marked "new", which returns m_EnumeratorClassName built from
        ''' "this". It must agree with EnumClass_Constructor, whose generated constructor takes the
        ''' collection type m_CollectionName. This member ends with one line break, unlike the
        ''' regular methods, which end with two.
        ''' </summary>
        Private Function EnumeratorMethod() As String
            Dim sCommData As String = ""


            '*********************************************************************
            '** GetEnumerator
            '*********************************************************************
            If (m_GenerateXMLComments) Then
                sCommData = GetXMLComment("Returns an enumerator that can be used to iterate through" & Environment.NewLine & _
                "the '" & m_CollectionName & "' collection.")
            End If
            ' For example, with m_EnumeratorClassName "WidgetEnumerator" this emits "public new
            ' WidgetEnumerator GetEnumerator()" returning "new WidgetEnumerator(this)".
            sCommData &= "public new " & m_EnumeratorClassName & " GetEnumerator()" & Environment.NewLine & _
            "{" & Environment.NewLine & _
            "    return new " & m_EnumeratorClassName & "(this);" & Environment.NewLine & _
            "}" & Environment.NewLine

            '********************************************************************
            ' *** Assemble and publish the code.
            '********************************************************************
            Return sCommData

        End Function

        ''' <summary>
        ''' Assembles the whole enumerator class. It declares a private wrapped enumerator field and
        ''' then concatenates the member generators below, passing each of them the same field name.
        ''' The dictionary form also implements IDictionaryEnumerator and adds the Key, Value and
        ''' Entry members.
        ''' </summary>
        Private Function EnumeratorClass() As String
            ' sUCName holds the class's XML summary when comments are enabled and stays empty
            ' otherwise. It is placed directly in front of the access modifier.
            Dim sUCName As String = ""
            Dim sModifier As String = ""
            Dim sBase As String = ""
            Dim sCSC As String


            '*********************************************************************
            '** **** Enumerator class handling ****
            '*********************************************************************

            '*********************************************************************
            '** Xml comments
            '*********************************************************************
            If (m_GenerateXMLComments) Then
                sUCName = GetXMLComment("A strongly typed enumerator for '" & m_CollectionName & "'.")
            End If

            '*********************************************************************
            '** Accessibility of the class
            '*********************************************************************
            If (m_GenerateEnumAsNested) Then
                ' A nested enumerator is always emitted as public. A top-level enumerator reuses
                ' m_CollectionModifier, so it carries the same access keyword as the collection
                ' class.
                sModifier = "public"
            Else
                sModifier = m_CollectionModifier
            End If

            '*********************************************************************
            '** Enumerator class declaration and support code
            '*********************************************************************
            If m_bCollectionBased Then
                ' In the list form the field is typed as IEnumerator. The members follow in the
                ' order constructor, Current, MoveNext, Reset, each separated by a blank line.
                ' Because the field name in sBase is passed to every helper, the declaration and
                ' every generated use of the field refer to the same name.
                sBase = "baseEnumerator"
                sCSC = sUCName & sModifier & " class " & m_EnumeratorClassName & " : System.Collections.IEnumerator" & _
                Environment.NewLine & "{" & Environment.NewLine & Environment.NewLine & "    private System.Collections.IEnumerator " & sBase & ";" & _
                Environment.NewLine & Environment.NewLine & _
                EnumClass_Constructor(sBase) & Environment.NewLine & _
                EnumClass_Current(sBase) & Environment.NewLine & _
                EnumClass_MoveNext(sBase) & Environment.NewLine & _
                EnumClass_Reset(sBase) & Environment.NewLine & _
                "}" & Environment.NewLine
            Else
                sBase = "baseEnumerator"
                ' The dictionary form types the field as IDictionaryEnumerator so that the
                ' generated Key, Value and Entry members can read those properties from it. Those
                ' three members are inserted between the constructor and Current.
                sCSC = sUCName & sModifier & " class " & m_EnumeratorClassName & " : System.Collections.IDictionaryEnumerator, System.Collections.IEnumerator" & _
                Environment.NewLine & "{" & Environment.NewLine & Environment.NewLine & "    private System.Collections.IDictionaryEnumerator " & sBase & ";" & _
                Environment.NewLine & Environment.NewLine & _
                EnumClass_Constructor(sBase) & Environment.NewLine & _
                EnumClass_Key(sBase) & Environment.NewLine & _
                EnumClass_Value(sBase) & Environment.NewLine & _
                EnumClass_Entry(sBase) & Environment.NewLine & _
                EnumClass_Current(sBase) & Environment.NewLine & _
                EnumClass_MoveNext(sBase) & Environment.NewLine & _
                EnumClass_Reset(sBase) & Environment.NewLine & _
                "}" & Environment.NewLine
            End If

            Return sCSC
        End Function

        ''' <summary>
        ''' The generated constructor takes the collection as "mappings" and stores an enumerator
        ''' obtained from it. The explicit cast to IEnumerable or IDictionary is needed: without it,
        ''' the call would bind to the generated public "new GetEnumerator", which constructs
        ''' another enumerator and would recurse. In the dictionary form, IDictionary.GetEnumerator
        ''' returns an IDictionaryEnumerator, which matches the field's declared type.
        ''' </summary>
        Private Function EnumClass_Constructor(ByVal sBase As String) As String
            Dim sCommData As String = ""
            Dim sParam1 As String = ""

            '*********************************************************************
            '** Declaration
            '*********************************************************************
            If (m_GenerateXMLComments) Then
                sCommData = GetXMLComment("The enumerator constructor.")
            End If
            sParam1 = "mappings"
            If m_bCollectionBased Then
                ' For example, with m_CollectionName "WidgetCollection" this gives "public
                ' WidgetEnumerator(WidgetCollection mappings) : base()", with a body of
                ' "this.baseEnumerator = ((System.Collections.IEnumerable)
                ' mappings).GetEnumerator();".
                sCommData &= "public " & m_EnumeratorClassName & "(" & NewParameter(sParam1, m_CollectionName) & ") : base()" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    this." & sBase & " = ((System.Collections.IEnumerable) " & sParam1 & ").GetEnumerator();" & Environment.NewLine & _
                "}" & Environment.NewLine
            Else
                sCommData &= "public " & m_EnumeratorClassName & "(" & NewParameter(sParam1, m_CollectionName) & ") : base()" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    this." & sBase & " = ((System.Collections.IDictionary) " & sParam1 & ").GetEnumerator();" & Environment.NewLine & _
                "}" & Environment.NewLine
            End If

            Return sCommData
        End Function

        ''' <summary>
        ''' Emits two Current properties that read the same wrapped enumerator. The public one casts
        ''' the result to m_BaseName, for example "return ((Widget)(baseEnumerator.Current));". The
        ''' explicit IEnumerator.Current returns the raw object, so non-generic callers still
        ''' satisfy the interface.
        ''' </summary>
        Private Function EnumClass_Current(ByVal sBase As String) As String
            Dim sCSC As String = ""

            '*********************************************************************
            '** Current
            '*********************************************************************
            If (m_GenerateXMLComments) Then
                sCSC &= GetXMLComment("Gets the current element from the collection.")
            End If
            sCSC &= "public " & m_BaseName & " Current{" & Environment.NewLine & _
            "    get" & Environment.NewLine & _
            "    {" & Environment.NewLine & _
            "        return ((" & m_BaseName & ")(" & sBase & ".Current));" & Environment.NewLine & _
            "    }" & Environment.NewLine & _
            "}" & Environment.NewLine & Environment.NewLine & _
            "object System.Collections.IEnumerator.Current{" & Environment.NewLine & _
            "    get" & Environment.NewLine & _
            "    {" & Environment.NewLine & _
            "        return " & sBase & ".Current;" & Environment.NewLine & _
            "    }" & Environment.NewLine & _
            "}" & Environment.NewLine

            Return sCSC
        End Function

        ''' <summary>
        ''' MoveNext is emitted twice: as a public member and as an explicit IEnumerator
        ''' implementation. Both forward to the wrapped enumerator, so either path advances the same
        ''' underlying position.
        ''' </summary>
        Private Function EnumClass_MoveNext(ByVal sBase As String) As String
            Dim sCSC As String = ""

            '*********************************************************************
            '** MoveNext
            '*********************************************************************
            If (m_GenerateXMLComments) Then
                sCSC &= GetXMLComment("Advances the enumerator to the next element of the collection")
            End If
            sCSC &= "public bool MoveNext(){" & Environment.NewLine & _
            "    return " & sBase & ".MoveNext();" & Environment.NewLine & _
            "}" & Environment.NewLine & Environment.NewLine & _
            "bool System.Collections.IEnumerator.MoveNext(){" & Environment.NewLine & _
            "    return " & sBase & ".MoveNext();" & Environment.NewLine & _
            "}" & Environment.NewLine

            Return sCSC
        End Function

        ''' <summary>
        ''' Reset follows the same pattern as MoveNext. The public method and the explicit interface
        ''' method both call Reset on the one wrapped enumerator.
        ''' </summary>
        Private Function EnumClass_Reset(ByVal sBase As String) As String
            Dim sCSC As String = ""

            '*********************************************************************
            '** Reset
            '*********************************************************************
            If (m_GenerateXMLComments) Then
                sCSC &= GetXMLComment("Sets the enumerator to the first element in the collection")
            End If
            sCSC &= "public void Reset(){" & Environment.NewLine & _
            "    " & sBase & ".Reset();" & Environment.NewLine & _
            "}" & Environment.NewLine & Environment.NewLine & _
            "void System.Collections.IEnumerator.Reset(){" & Environment.NewLine & _
            "    " & sBase & ".Reset();" & Environment.NewLine & _
            "}" & Environment.NewLine

            Return sCSC
        End Function

        ''' <summary>
        ''' Key, Value and Entry each generate text only in the dictionary form and return an empty
        ''' string otherwise, so calling them for a list collection adds nothing. Each is emitted
        ''' only as an explicit IDictionaryEnumerator member, with no public typed accessor.
        ''' </summary>
        Private Function EnumClass_Key(ByVal sBase As String) As String
            Dim sCSC As String = ""

            '*********************************************************************
            '** Key
            '*********************************************************************
            If (Not m_bCollectionBased) Then
                If (m_GenerateXMLComments) Then
                    sCSC &= GetXMLComment("Gets the key of the current dictionary entry.")
                End If
                ' The generated property returns the wrapped enumerator's Key as object, for
                ' example "return baseEnumerator.Key;".
                sCSC &= "object System.Collections.IDictionaryEnumerator.Key{" & Environment.NewLine & _
                "    get" & Environment.NewLine & _
                "    {" & Environment.NewLine & _
                "        return " & sBase & ".Key;" & Environment.NewLine & _
                "    }" & Environment.NewLine & _
                "}" & Environment.NewLine
            End If

            Return sCSC
        End Function

        Private Function EnumClass_Value(ByVal sBase As String) As String
            Dim sCSC As String = ""

            '*********************************************************************
            '** Value
            '*********************************************************************
            If (Not m_bCollectionBased) Then
                If (m_GenerateXMLComments) Then
                    sCSC &= GetXMLComment("Gets the value of the current dictionary entry.")
                End If
                ' This mirrors Key, but reads the wrapped enumerator's Value.
                sCSC &= "object System.Collections.IDictionaryEnumerator.Value{" & Environment.NewLine & _
                "    get" & Environment.NewLine & _
                "    {" & Environment.NewLine & _
                "        return " & sBase & ".Value;" & Environment.NewLine & _
                "    }" & Environment.NewLine & _
                "}" & Environment.NewLine
            End If

            Return sCSC
        End Function

        Private Function EnumClass_Entry(ByVal sBase As String) As String
            Dim sCSC As String = ""

            '*********************************************************************
            '** Entry
            '*********************************************************************
            If (Not m_bCollectionBased) Then
                If (m_GenerateXMLComments) Then
                    sCSC &= GetXMLComment("Gets the DictionaryEntry object containing both the key and the value.")
                End If
                ' Entry returns a DictionaryEntry rather than object, matching the
                ' IDictionaryEnumerator signature, and forwards to the wrapped enumerator's Entry.
                sCSC &= "System.Collections.DictionaryEntry System.Collections.IDictionaryEnumerator.Entry{" & Environment.NewLine & _
                "    get" & Environment.NewLine & _
                "    {" & Environment.NewLine & _
                "        return " & sBase & ".Entry;" & Environment.NewLine & _
                "    }" & Environment.NewLine & _
                "}" & Environment.NewLine
            End If

            Return sCSC
        End Function
#End Region

#Region " Wrappers "

        '*** Fall back on current code if the naming standards fail.     ************
        Private Function GetStdParamName(ByVal Name As String, ByVal TypeName As String) As String
            ' The result starts as the name passed in. When m_oStdNames is set, it is asked for a
            ' C# argument name for this name and type, and that answer replaces the default only
            ' if it is non-blank after trimming. For example, a reply of "   " leaves Name as the
            ' result.
            Dim sName As String = Name

            GetStdParamName = sName

            If m_oStdNames IsNot Nothing Then
                sName = m_oStdNames.GetStdArgumentName(Name, TypeName, CyvaTor.EFileType.EFile_CSharp)
            End If

            If sName.Trim.Length > 0 Then
                GetStdParamName = sName
            End If

        End Function

        '*** Fall back on current code if the naming standards fail.     ************
        Private Function GetStdVariableName(ByVal Name As String, ByVal TypeName As String) As String
            ' This works the same way as GetStdParamName, but asks m_oStdNames for a variable
            ' name. It passes 0 as the third argument and the C# file type as the fourth. A blank
            ' reply again keeps the original Name.
            Dim sName As String = Name

            GetStdVariableName = sName

            If m_oStdNames IsNot Nothing Then
                sName = m_oStdNames.GetStdVariableName(Name, TypeName, 0, CyvaTor.EFileType.EFile_CSharp)
            End If

            If sName.Trim.Length > 0 Then
                GetStdVariableName = sName
            End If

        End Function

        ''' <summary>
        ''' Every XML summary in this class goes through this one wrapper. It calls
        ''' Utils.GetXmlComment with fixed second and third arguments, so a change to the comment
        ''' format made here applies to all generated members.
        ''' </summary>
        Private Function GetXMLComment(ByVal SummaryComment As String) As String

            Return Utils.GetXmlComment(SummaryComment, "", False)

        End Function


        '*** This function generates the parameter declaration statement ***
        Private Function NewParameter(ByVal ParamName As String, ByVal ParamType As String) As String
            ' Joins type and name in C# order with a single space, with no checking. A bare name
            ' must be passed: "index" with "int" gives "int index", but passing an already built
            ' declaration again would give "int int index".
            Return ParamType & " " & ParamName
        End Function

#End Region

    End Class

End Class
