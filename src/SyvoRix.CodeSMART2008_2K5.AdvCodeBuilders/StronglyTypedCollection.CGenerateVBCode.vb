' Builds Visual Basic source text for a strongly typed collection class, one member or class per
' function, each returning a string that ends in a newline. All functions read the same shared
' settings. m_bCollectionBased chooses between two shapes: an index-based list (Integer positions,
' an Add that returns the new index, IndexOf and Insert) or a key-based dictionary (Object keys,
' Keys and Values properties and a dictionary enumerator). m_BaseName, m_CollectionName,
' m_ListName and m_EnumeratorClassName are spliced in as type and member names. When
' m_GenerateXMLComments is set, each function puts the text from GetXMLComment in front of the
' code it emits. The fragments refer to each other by name, such as the constructor's call to
' AddRange and the class returned by GetEnumerator, so they match up only when all are built from
' the same settings.
Partial Friend Class StronglyTypedCollection
    Inherits System.Windows.Forms.Form

    Partial Private Class CGenerateVBCode

        ''' <summary>
        ''' Emits a constructor taking an array of m_BaseName items. Its body only calls MyBase.New
        ''' and then AddRange with the same parameter names, so it depends on the AddRange overload
        ''' from AddRange_Array having the matching parameter list for the chosen shape.
        ''' </summary>
        Private Function StdConstructor_Array() As String
            Dim strText As String = ""
            Dim parameterNames As String = ""
            Dim keysName As String = ""

            ' The XML doc text is assigned first and the code is appended with +=, so the comment
            ' lands directly above the declaration. With the flag off, strText stays empty and
            ' only the code is returned.
            If m_GenerateXMLComments Then
                strText = GetXMLComment("Initializes a new instance of '" + m_CollectionName + "' with an array of '" + m_BaseName + "' objects.")
            End If

            parameterNames = "sourceArray"
            ' The list shape takes one array; for example, m_BaseName "Widget" gives "Public Sub
            ' New(ByVal sourceArray() As Widget)".
            If m_bCollectionBased Then
                strText += "Public Sub New(ByVal " + parameterNames + "() As " + m_BaseName + ")" + Environment.NewLine + _
                            "    MyBase.New()" + Environment.NewLine + _
                            "    Me.AddRange(" + parameterNames + ")" + Environment.NewLine + _
                            "End Sub" + Environment.NewLine
            Else
                ' The keyed shape takes parallel arrays of keys and values, passed in the same
                ' order to the two-argument AddRange.
                keysName = "keys"
                strText += "Public Sub New(ByVal " + keysName + "() As Object, " + parameterNames + "() As " + m_BaseName + ")" + Environment.NewLine + _
                            "    MyBase.New()" + Environment.NewLine + _
                            "    Me.AddRange(" + keysName + ", " + parameterNames + ")" + Environment.NewLine + _
                            "End Sub" + Environment.NewLine
            End If

            Return strText
        End Function

        ''' <summary>
        ''' Emits an AddRange overload whose generated body walks the input array with a counter and
        ''' hands each element to the collection's own Add, so whatever the generated Add and its
        ''' hooks do runs once per item.
        ''' </summary>
        Private Function AddRange_Array() As String
            Dim strText As String = ""
            Dim keysName As String = ""
            Dim valuesName As String = ""
            Dim indexName As String = ""

            If m_GenerateXMLComments Then
                strText = GetXMLComment("Copies the elements of an array at the end of this instance of '" + m_CollectionName + "'.")
            End If

            ' counter is the loop variable name used in the emitted code for both shapes.
            indexName = "counter"
            If m_bCollectionBased Then
                valuesName = "values"
                ' The loop bound is values.Length, so an empty array adds nothing. With three
                ' values, Add is called for positions 0, 1 and 2 in that order.
                strText += "Public Overloads Sub AddRange(ByVal " + valuesName + "() As " + m_BaseName + ")" + Environment.NewLine + _
                            "    Dim " + indexName + " As Integer = 0" + Environment.NewLine + _
                            "    Do While (" + indexName + " < " + valuesName + ".Length)" + Environment.NewLine + _
                            "        Me.Add(" + valuesName + "(" + indexName + "))" + Environment.NewLine + _
                            "        " + indexName + " = " + indexName + " + 1" + Environment.NewLine + _
                            "    Loop" + Environment.NewLine + _
                            "End Sub" + Environment.NewLine
            Else
                ' In the keyed form the same counter indexes keys and values, and the loop length
                ' comes only from values. The generated code therefore needs keys to be at least
                ' as long as values, or reading keys(counter) fails at run time; extra keys are
                ' ignored.
                keysName = "keys"
                valuesName = "values"
                strText += "Public Overloads Sub AddRange(ByVal " + keysName + "() As Object, " + valuesName + "() As " + m_BaseName + ")" + Environment.NewLine + _
                            "    Dim " + indexName + " As Integer = 0" + Environment.NewLine + _
                            "    Do While (" + indexName + " < " + valuesName + ".Length)" + Environment.NewLine + _
                            "        Me.Add(" + keysName + "(" + indexName + "), " + valuesName + "(" + indexName + "))" + Environment.NewLine + _
                            "        " + indexName + " = " + indexName + " + 1" + Environment.NewLine + _
                            "    Loop" + Environment.NewLine + _
                            "End Sub" + Environment.NewLine
            End If

            Return strText
        End Function

        ''' <summary>
        ''' Emits the Default Item property, so the generated collection can be indexed directly, as
        ''' in coll(0) or coll(someKey).
        ''' </summary>
        Private Function ParameterfullProperty() As String
            Dim strText As String = ""
            Dim parameterName As String = ""
            Dim parameterType As String = ""
            Dim valueName As String = ""

            If m_GenerateXMLComments Then
                strText = GetXMLComment("Represents the '" + m_BaseName + "' item at the specified index position.")
            End If

            ' The indexer parameter follows the shape: an Integer position for the list form, an
            ' Object key for the keyed form.
            If m_bCollectionBased Then
                parameterName = "index"
                parameterType = "Integer"
            Else
                parameterName = "key"
                parameterType = "Object"
            End If

            valueName = "value"
            ' The getter reads m_ListName with the parameter and casts the result with CType to
            ' m_BaseName. With m_ListName "List" and m_BaseName "Widget", the list form emits
            ' "Return CType(List(index), Widget)". The setter writes the value back through the
            ' same indexer.
            strText += "Default Public Property Item(ByVal " + parameterName + " As " + parameterType + ") As " + m_BaseName + Environment.NewLine + _
                        "    Get" + Environment.NewLine + _
                        "        Return CType(" + m_ListName + "(" + parameterName + "), " + m_BaseName + ")" + Environment.NewLine + _
                        "    End Get" + Environment.NewLine + _
                        "    Set (ByVal " + valueName + " As " + m_BaseName + ")" + Environment.NewLine + _
                        "        " + m_ListName + "(" + parameterName + ") = " + valueName + Environment.NewLine + _
                        "    End Set" + Environment.NewLine + _
                        "End Property" + Environment.NewLine

            Return strText
        End Function

        ''' <summary>
        ''' Keys and Values are produced only for the keyed shape; the list shape gets an empty
        ''' string here.
        ''' </summary>
        Private Function ImplementedProperties() As String
            Dim strText As String = ""
            If Not m_bCollectionBased Then
                Dim keysText As String = ""
                Dim valuesText As String = ""

                ' Each property gets its own XML comment, held in a separate variable, so the
                ' Values comment sits directly above the Values property rather than next to the
                ' Keys comment.
                If m_GenerateXMLComments Then
                    keysText = GetXMLComment("Returns the Keys collection of the '" + m_CollectionName + "' collection class.")
                    valuesText = GetXMLComment("Returns the Values collection of the '" + m_CollectionName + "' collection class.")
                End If

                ' Both properties return ICollection straight from m_ListName.Keys and
                ' m_ListName.Values, and each block ends with a blank line.
                strText = keysText + "Public ReadOnly Property Keys() As System.Collections.ICollection" + Environment.NewLine + _
                            "    Get" + Environment.NewLine + _
                            "        Return " + m_ListName + ".Keys" + Environment.NewLine + _
                            "    End Get" + Environment.NewLine + _
                            "End Property" + Environment.NewLine + Environment.NewLine + _
                            valuesText + "Public ReadOnly Property Values() As System.Collections.ICollection" + Environment.NewLine + _
                            "    Get" + Environment.NewLine + _
                            "        Return " + m_ListName + ".Values" + Environment.NewLine + _
                            "    End Get" + Environment.NewLine + _
                            "End Property" + Environment.NewLine + Environment.NewLine
            Else
                strText = ""
            End If

            Return strText
        End Function

        ''' <summary>
        ''' Builds Add, Contains, CopyTo, IndexOf, Insert and Remove as separate strings and joins
        ''' them in that fixed order. IndexOf and Insert exist only for the list shape, so the keyed
        ''' shape yields four methods.
        ''' </summary>
        Private Function RegularMethods() As String

            Dim strText As String = ""
            Dim parameterName As String = ""
            Dim value1Name As String = ""
            Dim addText As String = ""
            Dim containsText As String = ""
            Dim copyToText As String = ""
            Dim indexOfText As String = ""
            Dim insertText As String = ""
            Dim removeText As String = ""
            Dim spacer As String = ""

            ' The list-shape Add is a Function returning the Integer that m_ListName.Add gives
            ' back, while the keyed Add is a Sub taking a key and a value.
            If m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    addText = GetXMLComment("Adds a '" + m_BaseName + "' item with the specified value to the '" + m_CollectionName + "' collection.")
                End If

                parameterName = "value"
                addText += "Public Function Add(ByVal " + parameterName + " As " + m_BaseName + ") As Integer" + Environment.NewLine + _
                            "    Return " + m_ListName + ".Add(" + parameterName + ")" + Environment.NewLine + _
                            "End Function" + Environment.NewLine + Environment.NewLine
            Else
                If m_GenerateXMLComments Then
                    addText = GetXMLComment("Adds a '" + m_BaseName + "' item with the specified value to the '" + m_CollectionName + "' collection.")
                End If

                parameterName = "key"
                value1Name = "value"
                addText += "Public Sub Add(ByVal " + parameterName + " As Object, " + value1Name + " As " + m_BaseName + ")" + Environment.NewLine + _
                            "    " + m_ListName + ".Add(" + parameterName + ", " + value1Name + ")" + Environment.NewLine + _
                            "End Sub" + Environment.NewLine + Environment.NewLine
            End If

            ' Contains checks for a value in the list shape but for a key in the keyed shape, in
            ' both cases by forwarding to m_ListName.Contains.
            If m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    containsText = GetXMLComment("Gets a value indicating whether the '" + m_CollectionName + "' contains the specified value.")
                End If

                parameterName = "value"
                containsText += "Public Function Contains(ByVal " + parameterName + " As " + m_BaseName + ") As Boolean" + Environment.NewLine + _
                                "    Return " + m_ListName + ".Contains(" + parameterName + ")" + Environment.NewLine + _
                                "End Function" + Environment.NewLine + Environment.NewLine
            Else
                If m_GenerateXMLComments Then
                    containsText = GetXMLComment("Gets a value indicating whether the '" + m_CollectionName + "' contains the specified value.")
                End If

                parameterName = "key"
                containsText += "Public Function Contains(ByVal " + parameterName + " As Object) As Boolean" + Environment.NewLine + _
                                "    Return " + m_ListName + ".Contains(" + parameterName + ")" + Environment.NewLine + _
                                "End Function" + Environment.NewLine + Environment.NewLine
            End If

            ' CopyTo is declared Public Overloads in the keyed shape and plain Public in the list
            ' shape; the modifier is held in spacer and prepended to the Sub declaration.
            spacer = ""
            If m_bCollectionBased Then
                spacer = "Public"
            Else
                spacer = "Public Overloads"
            End If

            ' The description passed for CopyTo contains an Environment.NewLine, splitting the
            ' summary text over two lines.
            If m_GenerateXMLComments Then
                copyToText = GetXMLComment("Copies the '" + m_CollectionName + "' values to a one-dimensional System.Array" + Environment.NewLine + "instance starting at the specified array index.")
            End If

            parameterName = "destArray"
            value1Name = "index"
            ' IIf returns Object, hence ToString(). In the keyed shape it inserts ".Values", so
            ' the emitted call copies only the stored values, for example
            ' "List.Values.CopyTo(destArray, index)", while the list shape copies from m_ListName
            ' directly.
            copyToText += spacer + " Sub CopyTo(ByVal " + parameterName + "() As " + m_BaseName + ", " + value1Name + " As Integer)" + Environment.NewLine + _
                            "    " + m_ListName + IIf(m_bCollectionBased, "", ".Values").ToString() + ".CopyTo(" + parameterName + ", " + value1Name + ")" + Environment.NewLine + _
                            "End Sub" + Environment.NewLine + Environment.NewLine

            ' IndexOf is position-based and has no keyed counterpart, so indexOfText stays empty
            ' for the keyed shape.
            If m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    indexOfText = GetXMLComment("Returns the index of a '" + m_BaseName + "' object in the collection.")
                End If

                parameterName = "value"
                indexOfText += "Public Function IndexOf(ByVal " + parameterName + " As " + m_BaseName + ") As Integer" + Environment.NewLine + _
                                "    Return " + m_ListName + ".IndexOf(" + parameterName + ")" + Environment.NewLine + _
                                "End Function" + Environment.NewLine + Environment.NewLine
            End If

            ' Insert is likewise list-only; the generated Insert takes the position first and the
            ' value second and forwards both unchanged.
            If m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    insertText = GetXMLComment("Inserts an existing '" + m_BaseName + "' into the collection at the specified index.")
                End If

                parameterName = "index"
                value1Name = "value"
                insertText += "Public Sub Insert(ByVal " + parameterName + " As Integer, " + value1Name + " As " + m_BaseName + ")" + Environment.NewLine + _
                            "    " + m_ListName + ".Insert(" + parameterName + ", " + value1Name + ")" + Environment.NewLine + _
                            "End Sub" + Environment.NewLine + Environment.NewLine
            End If

            ' Remove takes the item itself in the list shape and the key in the keyed shape.
            If m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    removeText = GetXMLComment("Removes a specific item from the '" + m_CollectionName + "'.")
                End If

                parameterName = "value"
                removeText += "Public Sub Remove(ByVal " + parameterName + " As " + m_BaseName + ")" + Environment.NewLine + _
                            "    " + m_ListName + ".Remove(" + parameterName + ")" + Environment.NewLine + _
                            "End Sub" + Environment.NewLine + Environment.NewLine
            Else
                If m_GenerateXMLComments Then
                    removeText = GetXMLComment("Removes a specific item from the '" + m_CollectionName + "'.")
                End If

                parameterName = "key"
                removeText += "Public Sub Remove(ByVal " + parameterName + " As Object)" + Environment.NewLine + _
                            "    " + m_ListName + ".Remove(" + parameterName + ")" + Environment.NewLine + _
                            "End Sub" + Environment.NewLine + Environment.NewLine
            End If

            ' Empty fragments add nothing, so the same join works for both shapes without further
            ' checks.
            strText = addText + containsText + copyToText + indexOfText + insertText + removeText

            Return (strText)
        End Function

        ''' <summary>
        ''' Emits stub overrides of the collection hooks. Each stub is gated first by
        ''' m_AddValidation and then by its own flag, so with m_AddValidation off the function
        ''' returns an empty string whatever the hook flags say.
        ''' </summary>
        Private Function OverridenMethods() As String
            Dim strText As String = ""
            Dim parameterName As String = ""
            Dim oldValueName As String = ""
            Dim newValueName As String = ""
            Dim currentValueName As String = ""
            Dim onSetText As String = ""
            Dim onInsertText As String = ""
            Dim onClearText As String = ""
            Dim onRemoveText As String = ""
            Dim onValidate As String = ""
            Dim onGet As String = ""
            If m_AddValidation Then
                If m_OnSet Then
                    If m_GenerateXMLComments Then
                        onSetText = GetXMLComment("TODO: Describe what custom processing this method does" + Environment.NewLine + "before setting an item in the collection.")
                    End If

                    ' parameterName is reused across the hook blocks and carries the type as well
                    ' as the name, so each block resets it before appending " As Integer" or " As
                    ' Object". The list form gives "ByVal index As Integer", the keyed form "ByVal
                    ' key As Object".
                    If m_bCollectionBased Then
                        parameterName = "index"
                        parameterName += " As Integer"
                    Else
                        parameterName = "key"
                        parameterName += " As Object"
                    End If

                    oldValueName = "oldValue"
                    newValueName = "newValue"
                    onSetText += "Protected Overrides Sub OnSet(ByVal " + parameterName + ", ByVal " + oldValueName + " As Object, ByVal " + newValueName + " As Object)" + Environment.NewLine + _
                                "    ' TODO : Add code here to handle an existing value within" + Environment.NewLine + _
                                "    ' the collection be replaced with a new value." + Environment.NewLine + _
                                "End Sub" + Environment.NewLine + Environment.NewLine
                End If

                If m_OnInsert Then
                    If m_GenerateXMLComments Then
                        onInsertText = GetXMLComment("TODO: Describe what custom processing this method does" + Environment.NewLine + "before inserting an item in the collection.")
                    End If

                    If m_bCollectionBased Then
                        parameterName = "index"
                        parameterName += " As Integer"
                    Else
                        parameterName = "key"
                        parameterName += " As Object"
                    End If

                    ' oldValueName is reused here for the single inserted value, giving "ByVal
                    ' value As Object".
                    oldValueName = "value"
                    onInsertText += "Protected Overrides Sub OnInsert(ByVal " + parameterName + ", ByVal " + oldValueName + " As Object)" + Environment.NewLine + _
                                    "    ' TODO : Add code here to handle inserting a new item into the collection." + Environment.NewLine + _
                                    "End Sub" + Environment.NewLine + Environment.NewLine

                End If
                ' OnClear has no parameters, so it needs no shape-specific signature.
                If m_OnClear Then
                    If m_GenerateXMLComments Then
                        onClearText = GetXMLComment("TODO: Describe what custom processing this method does" + Environment.NewLine + "before clearing the collection's contents.")
                    End If

                    onClearText += "Protected Overrides Sub OnClear()" + Environment.NewLine + _
                                    "    ' TODO : Add code here to handle clearing the collection contents." + Environment.NewLine + _
                                    "End Sub" + Environment.NewLine + Environment.NewLine

                End If
                ' OnRemove uses the same position-or-key first parameter as OnSet and OnInsert.
                If m_OnRemove Then
                    If m_GenerateXMLComments Then
                        onRemoveText = GetXMLComment("TODO: Describe what custom processing this method does" + Environment.NewLine + "before removing an item from the collection.")
                    End If

                    If m_bCollectionBased Then
                        parameterName = "index"
                        parameterName += " As Integer"
                    Else
                        parameterName = "key"
                        parameterName += " As Object"
                    End If

                    oldValueName = "value"
                    onRemoveText += "Protected Overrides Sub OnRemove(ByVal " + parameterName + ", ByVal " + oldValueName + " As Object)" + Environment.NewLine + _
                                    "    ' TODO : Add code here to handle removing an item from the collection." + Environment.NewLine + _
                                    "End Sub" + Environment.NewLine + Environment.NewLine
                End If

                If m_OnValidate Then
                    If m_GenerateXMLComments Then
                        onValidate = GetXMLComment("TODO: Describe what custom processing this method does" + Environment.NewLine + "when validating an item.")
                    End If

                    ' OnValidate's signature differs by shape: one value argument in the list
                    ' form, a key and a value in the keyed form.
                    If m_bCollectionBased Then
                        parameterName = "value"
                        onValidate += "Protected Overrides Sub OnValidate(ByVal " + parameterName + " As Object)" + Environment.NewLine + _
                                        "    ' TODO : You can add code here to impose restrictions on the type of objects." + Environment.NewLine + _
                                        "    ' that are accepted into the collection or perform other validations." + Environment.NewLine + _
                                        "End Sub" + Environment.NewLine + Environment.NewLine
                    Else
                        parameterName = "key"
                        oldValueName = "value"
                        onValidate += "Protected Overrides Sub OnValidate(ByVal " + parameterName + " As Object, " + oldValueName + " As Object)" + Environment.NewLine + _
                                        "    ' TODO : You can add code here to impose restrictions on the type of objects." + Environment.NewLine + _
                                        "    ' that are accepted into the collection or perform other validations." + Environment.NewLine + _
                                        "End Sub" + Environment.NewLine + Environment.NewLine
                    End If
                End If

                ' OnGet is emitted only for the keyed shape; with m_OnGet set for the list shape,
                ' nothing is produced.
                If m_OnGet Then
                    If Not m_bCollectionBased Then
                        If m_GenerateXMLComments Then
                            onGet = GetXMLComment("TODO: Describe what custom processing this method does" + Environment.NewLine + "before retrieving the specified collection item.")
                        End If

                        parameterName = "key"
                        currentValueName = "currentValue"
                        ' The generated OnGet returns currentValue unchanged, so until it is
                        ' edited, lookups return the same items they would without the override.
                        onGet += "Protected Overrides Function OnGet(ByVal " + parameterName + " As Object, " + currentValueName + " As Object) As Object" + Environment.NewLine + _
                                        "    ' TODO : You can add code here to impose restrictions on the type of objects." + Environment.NewLine + _
                                        "    ' that are accepted into the collection or perform other validations." + Environment.NewLine + _
                                        "    Return " + currentValueName + Environment.NewLine + _
                                        "End Function" + Environment.NewLine + Environment.NewLine
                    End If
                End If
            End If
            ' Hooks are joined in a fixed order: OnSet, OnInsert, OnClear, OnRemove, OnValidate,
            ' OnGet. Unselected hooks contribute empty strings.
            strText = onSetText + onInsertText + onClearText + onRemoveText + onValidate + onGet

            Return (strText)
        End Function

        ''' <summary>
        ''' Emits GetEnumerator with Shadows, so it hides the inherited member of the same name and
        ''' returns the typed enumerator class. That class is built by passing the collection itself
        ''' (Me) to its constructor.
        ''' </summary>
        Private Function EnumeratorMethod() As String
            Dim strText As String = ""
            If m_GenerateXMLComments Then
                strText = GetXMLComment("Returns an enumerator that can be used to iterate through" + Environment.NewLine + "the '" + m_CollectionName + "' collection.")
            End If

            strText += "Public Shadows Function GetEnumerator() As " + m_EnumeratorClassName + Environment.NewLine + _
                        "    Return New " + m_EnumeratorClassName + "(Me)" + Environment.NewLine + _
                        "End Function" + Environment.NewLine


            Return strText
        End Function

        ''' <summary>
        ''' Emits the enumerator class whose name GetEnumerator returns. Its members come from the
        ''' EnumClass_ helpers, each given the same field name so all of them work on the one
        ''' private wrapped enumerator.
        ''' </summary>
        Private Function EnumeratorClass() As String
            Dim strText As String = ""
            Dim enumName As String = ""
            Dim spacer As String = ""

            If m_GenerateXMLComments Then
                strText = GetXMLComment("A strongly typed enumerator for '" + m_CollectionName + "'.")
            End If

            ' A nested enumerator is declared Public; a standalone one takes m_CollectionModifier,
            ' so it is as visible as the collection whose GetEnumerator returns it.
            If m_GenerateEnumAsNested Then
                spacer = "Public"
            Else
                spacer = m_CollectionModifier
            End If

            ' The list shape implements IEnumerator only and wraps an IEnumerator field, with the
            ' constructor, Current, MoveNext and Reset separated by blank lines.
            If m_bCollectionBased Then
                enumName = "baseEnumerator"
                strText += spacer + " Class " + m_EnumeratorClassName + Environment.NewLine + _
                    "    Implements System.Collections.IEnumerator" + Environment.NewLine + Environment.NewLine + _
    "    Private " + enumName + " As System.Collections.IEnumerator" + Environment.NewLine + Environment.NewLine + _
    EnumClass_Constructor(enumName) + Environment.NewLine + _
    EnumClass_Current(enumName) + Environment.NewLine + _
    EnumClass_MoveNext(enumName) + Environment.NewLine + _
    EnumClass_Reset(enumName) + Environment.NewLine + _
    "End Class" + Environment.NewLine

            Else

                ' The keyed shape implements both IDictionaryEnumerator and IEnumerator and wraps
                ' an IDictionaryEnumerator. It adds Key, Value and Entry ahead of the shared
                ' Current, MoveNext and Reset members.
                enumName = "baseEnumerator"
                strText += spacer + " Class " + m_EnumeratorClassName + Environment.NewLine + _
                        "    Implements System.Collections.IDictionaryEnumerator" + Environment.NewLine + _
  "    Implements System.Collections.IEnumerator" + Environment.NewLine + Environment.NewLine + _
  "    Private " + enumName + " As System.Collections.IDictionaryEnumerator" + Environment.NewLine + Environment.NewLine + _
    EnumClass_Constructor(enumName) + Environment.NewLine + _
    EnumClass_Key(enumName) + Environment.NewLine + _
    EnumClass_Value(enumName) + Environment.NewLine + _
    EnumClass_Entry(enumName) + Environment.NewLine + _
    EnumClass_Current(enumName) + Environment.NewLine + _
    EnumClass_MoveNext(enumName) + Environment.NewLine + _
    EnumClass_Reset(enumName) + Environment.NewLine + _
    "End Class" + Environment.NewLine
            End If

            Return strText
        End Function

    End Class

End Class
