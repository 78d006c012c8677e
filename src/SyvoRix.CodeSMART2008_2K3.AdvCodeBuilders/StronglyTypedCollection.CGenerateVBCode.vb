Partial Friend Class StronglyTypedCollection
    Inherits System.Windows.Forms.Form


    Partial Private Class CGenerateVBCode


        ''' <summary>
        ''' Returns the source text of one generated constructor that fills the new collection from
        ''' an array, optionally led by the doc comment from GetXMLComment. The emitted body only
        ''' calls Me.AddRange, so it compiles only alongside the AddRange that AddRange_Array emits
        ''' for the same mode. That is one array argument for list-based output, and a keys array
        ''' plus a values array for keyed output.
        ''' </summary>
        Private Function StdConstructor_Array() As String
            Dim strReturn, paramName1, paramName2 As String
            ' Starting from an empty string lets the declaration be appended the same way whether
            ' or not a doc comment was placed in front of it.
            strReturn = ""
            paramName1 = ""
            paramName2 = ""

            ' With XML comments off, strReturn stays empty and the constructor text starts the
            ' result directly.
            If m_GenerateXMLComments Then
                strReturn = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "' with an array of '" & m_BaseName & "' objects.")
            End If

            ' The value-array parameter name is taken once before the branch, since both
            ' constructor forms pass an array of the item type under this name.
            paramName1 = GetStdParamName("Value", m_BaseName)
            If m_bCollectionBased Then
                ' The base constructor runs first. Items are then funnelled through AddRange, so
                ' each one follows the same Add path as a single insertion.
                strReturn = strReturn & "Public Sub New(ByVal " & paramName1 & "() As " & m_BaseName & ")" & Environment.NewLine & _
                                                "    MyBase.New()" & Environment.NewLine & _
                                                "    Me.AddRange(" & paramName1 & ")" & Environment.NewLine & _
                                                "End Sub" & Environment.NewLine
            Else
                ' In keyed mode the keys array is declared As Object() in the emitted code, so
                ' keys of any type are accepted. The "System.Object" argument is the type handed
                ' to the naming helper, matching that declaration.
                paramName2 = GetStdParamName("Keys", "System.Object")

                ' Keys and values are passed to AddRange by position. The keys-versus-values
                ' length rule stated for AddRange applies to this constructor too.
                strReturn = strReturn & "Public Sub New(ByVal " & paramName2 & "() As Object, " & paramName1 & "() As " & m_BaseName & ")" & Environment.NewLine & _
                                                "    MyBase.New()" & Environment.NewLine & _
                                                "    Me.AddRange(" & paramName2 & ", " & paramName1 & ")" & Environment.NewLine & _
                                                "End Sub" & Environment.NewLine
            End If

            ' The text ends with a single newline after End Sub and carries no trailing blank
            ' line, so any spacing between members is left to whatever joins the pieces.
            Return strReturn
        End Function

        ''' <summary>
        ''' Returns the text of the generated AddRange, which walks the array with an Integer
        ''' counter starting at 0 and calls the generated Add once per element. For a three-element
        ''' array, Add runs for indices 0, 1 and 2, and the loop stops when the counter reaches 3.
        ''' Because every element goes through Add, per-item behaviour tied to Add also runs for
        ''' each element.
        ''' </summary>
        Private Function AddRange_Array() As String
            Dim strReturn, paramName1, paramName2, paramNameIndex, paramName3 As String
            strReturn = ""
            paramName1 = ""
            paramName2 = ""
            paramNameIndex = ""
            paramName3 = ""

            If m_GenerateXMLComments Then
                strReturn = GetXMLComment("Copies the elements of an array at the end of this instance of '" & m_CollectionName & "'.")
            End If

            ' One counter name serves both branches. It names a local declared inside the emitted
            ' method and initialised to 0 there.
            paramNameIndex = GetStdVariableName("Counter", "System.Int32")
            If m_bCollectionBased Then
                ' The list-based parameter name comes from GetStdParamName, while the keyed branch
                ' below names its two array parameters with GetStdVariableName. Within each
                ' emitted AddRange, the signature and the loop body use the same names produced
                ' here.
                paramName1 = GetStdParamName("Value", m_BaseName)
                ' An empty array adds nothing. The index that each generated Add returns is
                ' discarded.
                strReturn = strReturn & "Public Overloads Sub AddRange(ByVal " & paramName1 & "() As " & m_BaseName & ")" & Environment.NewLine & _
                                               "    Dim " & paramNameIndex & " As Integer = 0" & Environment.NewLine & _
                                               "    Do While (" & paramNameIndex & " < " & paramName1 & ".Length)" & Environment.NewLine & _
                                               "        Me.Add(" & paramName1 & "(" & paramNameIndex & "))" & Environment.NewLine & _
                                               "        " & paramNameIndex & " = " & paramNameIndex & " + 1" & Environment.NewLine & _
                                               "    Loop" & Environment.NewLine & _
                                               "End Sub" & Environment.NewLine
            Else
                ' The keys array is declared As Object() and the values array as an array of the
                ' item type. Their names appear both in the signature and in the loop body, so the
                ' two uses must stay in step.
                paramName2 = GetStdVariableName("Keys", "System.Object")
                paramName3 = GetStdVariableName("Values", m_BaseName)
                ' The loop is bounded by the values array and reads the key at the same index, so
                ' keys must be at least as long as values. With 3 keys and 2 values, the third key
                ' is ignored. With 2 keys and 3 values, the third pass throws
                ' IndexOutOfRangeException.
                strReturn = strReturn & "Public Overloads Sub AddRange(ByVal " & paramName2 & "() As Object, " & paramName3 & "() As " & m_BaseName & ")" & Environment.NewLine & _
                                               "    Dim " & paramNameIndex & " As Integer = 0" & Environment.NewLine & _
                                               "    Do While (" & paramNameIndex & " < " & paramName3 & ".Length)" & Environment.NewLine & _
                                               "        Me.Add(" & paramName2 & "(" & paramNameIndex & "), " & paramName3 & "(" & paramNameIndex & "))" & Environment.NewLine & _
                                               "        " & paramNameIndex & " = " & paramNameIndex & " + 1" & Environment.NewLine & _
                                               "    Loop" & Environment.NewLine & _
                                               "End Sub" & Environment.NewLine
            End If

            Return strReturn
        End Function

        ''' <summary>
        ''' Returns the text of the generated default Item property. The getter reads the inner
        ''' store named by m_ListName and converts with CType, so an element that is not of the item
        ''' type raises InvalidCastException at that read. Because the property is Default, callers
        ''' can write coll(i) or coll(key) instead of coll.Item(...).
        ''' </summary>
        Private Function ParameterfullProperty() As String
            Dim strReturn, paramName1, paramName2, paramType As String
            strReturn = ""
            paramName1 = ""
            paramName2 = ""
            paramType = ""

            If m_GenerateXMLComments Then
                strReturn = GetXMLComment("Represents the '" & m_BaseName & "' item at the specified index position.")
            End If

            ' The indexer parameter is an Integer position for list-based output and an Object key
            ' for keyed output. The setter writes through the same parameter.
            If m_bCollectionBased Then
                ' Index names are requested with the System.Int32 type and declared As Integer in
                ' the emitted text. Key names are requested with System.Object and declared As
                ' Object, so the naming type and the declared type agree in each branch.
                paramName1 = GetStdParamName("Index", "System.Int32")
                paramType = "Integer"
            Else
                paramName1 = GetStdParamName("Key", "System.Object")
                paramType = "Object"
            End If
            ' The setter's value parameter is typed as the item type, so only items of that type
            ' can be assigned through the indexer at compile time.
            paramName2 = GetStdParamName("Value", m_BaseName)

            ' The getter and the setter both index m_ListName with the same parameter, so the
            ' property reads and writes the same slot or key.
            strReturn = strReturn & "Default Public Property Item(ByVal " & paramName1 & " As " & paramType & ") As " & m_BaseName & Environment.NewLine & _
                                    "    Get" & Environment.NewLine & _
                                    "        Return CType(" & m_ListName & "(" & paramName1 & "), " & m_BaseName & ")" & Environment.NewLine & _
                                    "    End Get" & Environment.NewLine & _
                                    "    Set (ByVal " & paramName2 & " As " & m_BaseName & ")" & Environment.NewLine & _
                                    "        " & m_ListName & "(" & paramName1 & ") = " & paramName2 & Environment.NewLine & _
                                    "    End Set" & Environment.NewLine & _
                                    "End Property" & Environment.NewLine

            ' The property text ends at End Property with no trailing blank line.
            Return strReturn
        End Function

        ''' <summary>
        ''' Returns the text of the Keys and Values read-only properties, which expose the inner
        ''' store's own Keys and Values collections as ICollection. Both are emitted only for keyed
        ''' output, since a list has no keys.
        ''' </summary>
        Private Function ImplementedProperties() As String
            ' For list-based output, no Return runs and the function yields Nothing. An &
            ' concatenation treats Nothing as an empty string, so the result can be appended
            ' either way.
            If Not m_bCollectionBased Then
                ' Each doc comment is held separately so that it can sit directly above its own
                ' property in the joined text.
                Dim strKeys, strValues As String
                strKeys = ""
                strValues = ""

                If m_GenerateXMLComments Then
                    strKeys = GetXMLComment("Returns the Keys collection of the '" & m_CollectionName & "' collection class.")
                    strValues = GetXMLComment("Returns the Values collection of the '" & m_CollectionName & "' collection class.")
                End If

                ' Each property is followed by a blank line, so the pair is already spaced from
                ' whatever text comes next.
                Return strKeys & "Public ReadOnly Property Keys() As System.Collections.ICollection" & Environment.NewLine & _
                                 "    Get" & Environment.NewLine & _
                                 "        Return " & m_ListName & ".Keys" & Environment.NewLine & _
                                 "    End Get" & Environment.NewLine & _
                                 "End Property" & Environment.NewLine & _
                                 Environment.NewLine & _
                                 strValues & "Public ReadOnly Property Values() As System.Collections.ICollection" & Environment.NewLine & _
                                 "    Get" & Environment.NewLine & _
                                 "        Return " & m_ListName & ".Values" & Environment.NewLine & _
                                 "    End Get" & Environment.NewLine & _
                                 "End Property" & Environment.NewLine & _
                                 Environment.NewLine
            End If
        End Function

        ''' <summary>
        ''' Returns the text of the ordinary collection members, built as separate strings and
        ''' joined at the end. Each emitted body forwards straight to the same-named member of the
        ''' store named by m_ListName. Parameters are typed as the item type in list-based output,
        ''' or as Object keys in keyed output. Every member is followed by a blank line.
        ''' </summary>
        Private Function RegularMethods() As String
            Dim strReturn As String
            Dim strAdd, strContains, strCopyTo, strIndexOf, strInsert, strRemove As String
            Dim paramName1, paramName2, paramName3 As String

            strReturn = ""
            strAdd = ""
            strContains = ""
            strCopyTo = ""
            strIndexOf = ""
            strInsert = ""
            strRemove = ""
            paramName1 = ""
            paramName2 = ""
            paramName3 = ""

            ' The Add signature differs by mode: one item for list-based output, and a key plus an
            ' item for keyed output.
            If m_bCollectionBased Then
                If (m_GenerateXMLComments) Then
                    strAdd = GetXMLComment("Adds a '" & m_BaseName & "' item with the specified value to the '" & m_CollectionName & "' collection.")
                End If
                ' The paramName variables are reused across sections. Each section assigns them
                ' before use, so no value carries over between sections.
                paramName1 = GetStdParamName("Value", m_BaseName)
                ' The list-based Add returns the position reported by the inner list's Add. The
                ' keyed Add is a Sub and returns nothing.
                strAdd = strAdd & "Public Function Add(ByVal " & paramName1 & " As " & m_BaseName & ") As Integer" & Environment.NewLine & _
                                  "    Return " & m_ListName & ".Add(" & paramName1 & ")" & Environment.NewLine & _
                                  "End Function" & Environment.NewLine & _
                                  Environment.NewLine
            Else
                ' The doc comment text is identical in both modes. Only the emitted signature
                ' changes.
                If (m_GenerateXMLComments) Then
                    strAdd = GetXMLComment("Adds a '" & m_BaseName & "' item with the specified value to the '" & m_CollectionName & "' collection.")
                End If
                paramName1 = GetStdParamName("Key", "System.Object")
                paramName2 = GetStdParamName("Value", m_BaseName)
                ' The key parameter is declared As Object, so the generated Add accepts any key
                ' type while the value stays typed as the item type.
                strAdd = strAdd & "Public Sub Add(ByVal " & paramName1 & " As Object, " & paramName2 & " As " & m_BaseName & ")" & Environment.NewLine & _
                                  "    " & m_ListName & ".Add(" & paramName1 & ", " & paramName2 & ")" & Environment.NewLine & _
                                  "End Sub" & Environment.NewLine & _
                                  Environment.NewLine
            End If

            ' Contains is emitted in both modes, but what its parameter means and how it is typed
            ' depend on the mode.
            If (m_bCollectionBased) Then
                If (m_GenerateXMLComments) Then
                    strContains = GetXMLComment("Gets a value indicating whether the '" & m_CollectionName & "' contains the specified value.")
                End If
                paramName1 = GetStdParamName("Value", m_BaseName)
                ' The value parameter is typed as the item type, so the generated Contains accepts
                ' only items of that type and passes them straight to the inner store's Contains.
                strContains = strContains & "Public Function Contains(ByVal " & paramName1 & " As " & m_BaseName & ") As Boolean" & Environment.NewLine & _
                                            "    Return " & m_ListName & ".Contains(" & paramName1 & ")" & Environment.NewLine & _
                                            "End Function" & Environment.NewLine & _
                                            Environment.NewLine
            Else
                If (m_GenerateXMLComments) Then
                    strContains = GetXMLComment("Gets a value indicating whether the '" & m_CollectionName & "' contains the specified value.")
                End If
                ' The key is declared As Object, matching the key type used by the generated keyed
                ' Add and Remove.
                paramName1 = GetStdParamName("Key", "System.Object")
                ' In keyed output, Contains tests for a key, not a value.
                strContains = strContains & "Public Function Contains(ByVal " & paramName1 & " As Object) As Boolean" & Environment.NewLine & _
                                            "    Return " & m_ListName & ".Contains(" & paramName1 & ")" & Environment.NewLine & _
                                            "End Function" & Environment.NewLine & _
                                            Environment.NewLine
            End If

            ' These two strings let one CopyTo template serve both modes. strOverload supplies the
            ' modifier words, and strCopySource names the object whose CopyTo is called.
            Dim strOverload, strCopySource As String
            strOverload = ""
            ' List-based output copies from the inner store itself. Keyed output replaces this
            ' with its Values collection, so CopyTo copies values only, never keys. With two
            ' values and an index of 1, the destination array needs a length of at least 3, and
            ' the values land in slots 1 and 2.
            strCopySource = m_ListName
            If m_bCollectionBased Then
                strOverload = "Public"
            Else
                strCopySource = m_ListName & ".Values"
                ' Overloads marks the keyed CopyTo as adding a signature alongside a same-named
                ' base member rather than hiding it. The list-based form is emitted with plain
                ' Public.
                strOverload = "Public Overloads"
            End If

            ' The doc text is passed as two lines joined by a newline, so GetXMLComment receives
            ' multi-line input here.
            If m_GenerateXMLComments Then
                strCopyTo = GetXMLComment("Copies the '" & m_CollectionName & "' values to a one-dimensional System.Array" & Environment.NewLine & _
                                          "instance starting at the specified array index.")
            End If
            ' The array parameter is typed as the item type rather than System.Array, so callers
            ' must pass an array of that element type.
            paramName1 = GetStdParamName("Array", m_BaseName)
            ' The index name is requested with System.Int32 to match the As Integer declaration
            ' written into the signature.
            paramName2 = GetStdParamName("Index", "System.Int32")
            ' strOverload already holds the modifier words, so only " Sub" is appended after it to
            ' form the declaration.
            strCopyTo = strCopyTo & strOverload & " Sub CopyTo(ByVal " & paramName1 & "() As " & m_BaseName & ", " & paramName2 & " As Integer)" & Environment.NewLine & _
                                    "    " & strCopySource & ".CopyTo(" & paramName1 & ", " & paramName2 & ")" & Environment.NewLine & _
                                    "End Sub" & Environment.NewLine & _
                                    Environment.NewLine

            ' IndexOf and Insert are emitted only for list-based output, where a position has
            ' meaning. Keyed output leaves both strings empty.
            If m_bCollectionBased Then
                ' IndexOf forwards the item to the inner store and returns its result unchanged.
                If (m_GenerateXMLComments) Then
                    strIndexOf = GetXMLComment("Returns the index of a '" & m_BaseName & "' object in the collection.")
                End If
                paramName1 = GetStdParamName("Value", m_BaseName)
                strIndexOf = strIndexOf & "Public Function IndexOf(ByVal " & paramName1 & " As " & m_BaseName & ") As Integer" & Environment.NewLine & _
                                          "    Return " & m_ListName & ".IndexOf(" & paramName1 & ")" & Environment.NewLine & _
                                          "End Function" & Environment.NewLine & _
                                          Environment.NewLine
            End If

            ' Insert is list-only, like IndexOf. The index comes first and the item second, the
            ' same order in which they are passed to the inner store's Insert.
            If (m_bCollectionBased) Then
                If (m_GenerateXMLComments) Then
                    strInsert = GetXMLComment("Inserts an existing '" & m_BaseName & "' into the collection at the specified index.")
                End If
                paramName1 = GetStdParamName("Index", "System.Int32")
                paramName2 = GetStdParamName("Value", m_BaseName)
                strInsert = strInsert & "Public Sub Insert(ByVal " & paramName1 & " As Integer, " & paramName2 & " As " & m_BaseName & ")" & Environment.NewLine & _
                                        "    " & m_ListName & ".Insert(" & paramName1 & ", " & paramName2 & ")" & Environment.NewLine & _
                                        "End Sub" & Environment.NewLine & _
                                        Environment.NewLine
            End If

            ' Remove is emitted in both modes, so keyed and list-based collections both get a
            ' removal member even though IndexOf and Insert are list-only.
            If (m_bCollectionBased) Then
                If (m_GenerateXMLComments) Then
                    strRemove = GetXMLComment("Removes a specific item from the '" & m_CollectionName & "'.")
                End If
                paramName1 = GetStdParamName("Value", m_BaseName)
                ' The list-based Remove takes the item itself. The keyed Remove below takes the
                ' key.
                strRemove = strRemove & "Public Sub Remove(ByVal " & paramName1 & " As " & m_BaseName & ")" & Environment.NewLine & _
                                        "    " & m_ListName & ".Remove(" & paramName1 & ")" & Environment.NewLine & _
                                        "End Sub" & Environment.NewLine & _
                                        Environment.NewLine
            Else
                If (m_GenerateXMLComments) Then
                    strRemove = GetXMLComment("Removes a specific item from the '" & m_CollectionName & "'.")
                End If
                ' The keyed Remove takes an Object key, matching the key type of the generated
                ' keyed Add and Contains.
                paramName1 = GetStdParamName("Key", "System.Object")
                strRemove = strRemove & "Public Sub Remove(ByVal " & paramName1 & " As Object)" & Environment.NewLine & _
                                        "    " & m_ListName & ".Remove(" & paramName1 & ")" & Environment.NewLine & _
                                        "End Sub" & Environment.NewLine & _
                                        Environment.NewLine
            End If

            ' The members always appear in this order. Any that do not apply to the chosen mode
            ' are empty strings.
            strReturn = strAdd & strContains & strCopyTo & strIndexOf & strInsert & strRemove
            ' With XML comments on, each section begins with its own doc comment, so doc text and
            ' member text interleave in the joined result.
            Return strReturn
        End Function


        Private Function OverridenMethods() As String
            Dim strReturn As String
            Dim strOnSet, strOnInsert, strOnClear, strOnRemove, strOnValidate, strOnGet As String
            Dim paramName1, paramName2, paramNameCurrent, paramNameNew As String

            strReturn = ""
            strOnSet = ""
            strOnInsert = ""
            strOnClear = ""
            strOnRemove = ""
            strOnValidate = ""
            strOnGet = ""
            paramName1 = ""
            paramName2 = ""
            paramNameCurrent = ""
            paramNameNew = ""

            ' Every hook is gated by this flag. When it is off, the individual On* flags have no
            ' effect and an empty string is returned.
            If m_AddValidation Then
                If m_OnSet Then
                    If m_GenerateXMLComments Then
                        strOnSet = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                 "before setting an item in the collection.")
                    End If
                    ' The first hook parameter is an Integer index for list-based output and an
                    ' Object key for keyed output. The As clause is appended here so the emit line
                    ' can stay the same for both modes.
                    If m_bCollectionBased Then
                        ' Assigning from GetStdParamName first replaces whatever an earlier hook
                        ' left in paramName1. Without that, the " As Integer" or " As Object"
                        ' suffix would build up across hooks.
                        paramName1 = GetStdParamName("Index", "System.Int32")
                        paramName1 = paramName1 & " As Integer"
                    Else
                        paramName1 = GetStdParamName("Key", "System.Object")
                        paramName1 = paramName1 & " As Object"
                    End If
                    ' The old and new value names are requested with System.Object as their type,
                    ' matching the As Object declarations in the emitted signature.
                    paramNameCurrent = GetStdParamName("OldValue", "System.Object")
                    paramNameNew = GetStdParamName("NewValue", "System.Object")
                    ' The Overrides keyword makes the generated code fail to compile unless the
                    ' parameter count, order and Object types match the overridden member, so keep
                    ' index/key, old value, new value in this order.
                    strOnSet = strOnSet & "Protected Overrides Sub OnSet(ByVal " & paramName1 & ", ByVal " & paramNameCurrent & " As Object, ByVal " & paramNameNew & " As Object)" & Environment.NewLine & _
                                          "    ' TODO : Add code here to handle an existing value within" & Environment.NewLine & _
                                          "    ' the collection be replaced with a new value." & Environment.NewLine & _
                                          "End Sub" & Environment.NewLine & _
                                          Environment.NewLine
                End If

                ' OnInsert shares the index-or-key first parameter with OnSet, but after it takes
                ' only the inserted value.
                If (m_OnInsert) Then
                    If m_GenerateXMLComments Then
                        strOnInsert = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                    "before inserting an item in the collection.")
                    End If
                    If m_bCollectionBased Then
                        paramName1 = GetStdParamName("Index", "System.Int32")
                        paramName1 = paramName1 & " As Integer"
                    Else
                        paramName1 = GetStdParamName("Key", "System.Object")
                        paramName1 = paramName1 & " As Object"
                    End If
                    ' paramNameCurrent is reused here for the single inserted value, replacing the
                    ' old-value name that OnSet left in it.
                    paramNameCurrent = GetStdParamName("Value", "System.Object")
                    strOnInsert = strOnInsert & "Protected Overrides Sub OnInsert(ByVal " & paramName1 & ", ByVal " & paramNameCurrent & " As Object)" & Environment.NewLine & _
                                                "    ' TODO : Add code here to handle inserting a new item into the collection." & Environment.NewLine & _
                                                "End Sub" & Environment.NewLine & _
                                                Environment.NewLine
                End If

                ' OnClear takes no parameters, so it needs no mode switch and is emitted the same
                ' way in both modes.
                If (m_OnClear) Then
                    If m_GenerateXMLComments Then
                        strOnClear = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                   "before clearing the collection's contents.")
                    End If
                    strOnClear = strOnClear & "Protected Overrides Sub OnClear()" & Environment.NewLine & _
                                              "    ' TODO : Add code here to handle clearing the collection contents." & Environment.NewLine & _
                                              "End Sub" & Environment.NewLine & _
                                              Environment.NewLine
                End If

                ' OnRemove has the same two-parameter shape as OnInsert: an index or key, then the
                ' value being removed.
                If (m_OnRemove) Then
                    If m_GenerateXMLComments Then
                        strOnRemove = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                    "before removing an item from the collection.")
                    End If
                    If m_bCollectionBased Then
                        paramName1 = GetStdParamName("Index", "System.Int32")
                        paramName1 = paramName1 & " As Integer"
                    Else
                        paramName1 = GetStdParamName("Key", "System.Object")
                        paramName1 = paramName1 & " As Object"
                    End If
                    ' As with OnInsert, the value is declared As Object whatever the item type is.
                    paramNameCurrent = GetStdParamName("Value", "System.Object")
                    strOnRemove = strOnRemove & "Protected Overrides Sub OnRemove(ByVal " & paramName1 & ", ByVal " & paramNameCurrent & " As Object)" & Environment.NewLine & _
                                                "    ' TODO : Add code here to handle removing an item from the collection." & Environment.NewLine & _
                                                "End Sub" & Environment.NewLine & _
                                                Environment.NewLine
                End If

                ' OnValidate's parameter list depends on the mode, so each branch builds the whole
                ' declaration rather than sharing a paramName1 suffix.
                If (m_OnValidate) Then
                    If m_GenerateXMLComments Then
                        strOnValidate = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                      "when validating an item.")
                    End If
                    If m_bCollectionBased Then
                        ' Here paramName1 is only a name. The " As Object" type is written into
                        ' the declaration itself.
                        paramName1 = GetStdParamName("Value", "System.Object")
                        strOnValidate = strOnValidate & "Protected Overrides Sub OnValidate(ByVal " & paramName1 & " As Object)" & Environment.NewLine & _
                                                        "    ' TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                                                        "    ' that are accepted into the collection or perform other validations." & Environment.NewLine & _
                                                        "End Sub" & Environment.NewLine & _
                                                        Environment.NewLine
                    Else
                        ' Both the key and the value are declared As Object.
                        paramName1 = GetStdParamName("Key", "System.Object")
                        paramName2 = GetStdParamName("Value", "System.Object")
                        ' The keyed OnValidate takes key and value, while the list-based one takes
                        ' only the value. The two signatures are not interchangeable.
                        strOnValidate = strOnValidate & "Protected Overrides Sub OnValidate(ByVal " & paramName1 & " As Object, " & paramName2 & " As Object)" & Environment.NewLine & _
                                                        "    ' TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                                                        "    ' that are accepted into the collection or perform other validations." & Environment.NewLine & _
                                                        "End Sub" & Environment.NewLine & _
                                                        Environment.NewLine
                    End If
                End If

                ' OnGet is emitted only for keyed output. In list-based mode, m_OnGet is ignored
                ' even when set.
                If (m_OnGet AndAlso (Not m_bCollectionBased)) Then
                    If m_GenerateXMLComments Then
                        strOnGet = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                 "before retrieving the specified collection item.")
                    End If
                    ' OnGet receives the key and the value currently stored under it.
                    paramName1 = GetStdParamName("Key", "System.Object")
                    paramNameCurrent = GetStdParamName("CurrentValue", "System.Object")
                    ' The emitted OnGet returns its current-value argument unchanged, so as
                    ' generated it hands back exactly the value it was given.
                    strOnGet = strOnGet & "Protected Overrides Function OnGet(ByVal " & paramName1 & " As Object, " & paramNameCurrent & " As Object) As Object" & Environment.NewLine & _
                                        "    ' TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                                        "    ' that are accepted into the collection or perform other validations." & Environment.NewLine & _
                                        "    Return " & paramNameCurrent & Environment.NewLine & _
                                        "End Function" & Environment.NewLine & _
                                        Environment.NewLine

                End If
            End If

            ' The hooks always come out in this fixed order. Any that were not requested
            ' contribute an empty string.
            Return strOnSet & strOnInsert & strOnClear & strOnRemove & strOnValidate & strOnGet
        End Function

        ''' <summary>
        ''' Returns the text of a GetEnumerator that constructs the typed enumerator, passing the
        ''' collection itself as Me. The emitted New call compiles only if the class that
        ''' EnumeratorClass emits under the same m_EnumeratorClassName has a constructor taking the
        ''' collection. Renaming one side without the other breaks the generated code.
        ''' </summary>
        Private Function EnumeratorMethod() As String
            Dim strEnumerator As String
            strEnumerator = ""

            If m_GenerateXMLComments Then
                strEnumerator = GetXMLComment("Returns an enumerator that can be used to iterate through" & Environment.NewLine & _
                                              "the '" & m_CollectionName & "' collection.")
            End If

            ' Shadows is required because this GetEnumerator differs from the inherited one only
            ' in return type, and Visual Basic cannot overload on return type alone. Callers typed
            ' as the collection get the typed enumerator.
            Return strEnumerator & "Public Shadows Function GetEnumerator() As " & m_EnumeratorClassName & Environment.NewLine & _
                                    "    Return New " & m_EnumeratorClassName & "(Me)" & Environment.NewLine & _
                                    "End Function" & Environment.NewLine
        End Function

        ''' <summary>
        ''' Returns the text of the enumerator class. It holds one private field for the wrapped
        ''' enumerator and gets its members from the EnumClass_* helpers. The class implements
        ''' IEnumerator for list-based output, and IDictionaryEnumerator as well for keyed output.
        ''' </summary>
        Private Function EnumeratorClass() As String
            Dim strComment, strBaseEnumeratorName, strModifier As String
            strComment = ""
            strBaseEnumeratorName = ""
            strModifier = ""

            ' The doc comment is placed ahead of the modifier so that it sits directly above the
            ' class declaration.
            If m_GenerateXMLComments Then
                strComment = GetXMLComment("A strongly typed enumerator for '" & m_CollectionName & "'.")
            End If

            ' A nested enumerator is always Public. A top-level one takes the collection's own
            ' modifier, so it is never more visible than the collection it walks.
            If m_GenerateEnumAsNested Then
                strModifier = "Public"
            Else
                ' m_CollectionModifier is copied as is, so whatever access word the collection
                ' uses is reused for the top-level enumerator.
                strModifier = m_CollectionModifier
            End If

            ' The mode chooses both the implemented interfaces and the field type, so list-based
            ' and keyed enumerators differ in shape.
            If m_bCollectionBased Then
                ' The same generated field name is passed to every EnumClass_* helper, so all
                ' emitted members refer to one field.
                strBaseEnumeratorName = GetStdVariableName("BaseEnumerator", "System.Collections.IEnumerator")
                ' Each helper's text is followed by an extra newline, which puts a blank line
                ' between the emitted members. The field declaration is also padded by a blank
                ' line on each side.
                Return strComment & _
                       strModifier & " Class " & m_EnumeratorClassName & Environment.NewLine & _
                       "    Implements System.Collections.IEnumerator" & Environment.NewLine & _
                       Environment.NewLine & _
                       "    Private " & strBaseEnumeratorName & " As System.Collections.IEnumerator" & Environment.NewLine & _
                       Environment.NewLine & _
                       EnumClass_Constructor(strBaseEnumeratorName) & Environment.NewLine & _
                       EnumClass_Current(strBaseEnumeratorName) & Environment.NewLine & _
                       EnumClass_MoveNext(strBaseEnumeratorName) & Environment.NewLine & _
                       EnumClass_Reset(strBaseEnumeratorName) & Environment.NewLine & _
                       "End Class" & Environment.NewLine
            Else
                ' In keyed output, the wrapped enumerator is held as IDictionaryEnumerator so that
                ' the Key, Value and Entry members can pass through to it.
                strBaseEnumeratorName = GetStdVariableName("BaseEnumerator", "System.Collections.IDictionaryEnumerator")
                ' Keyed output adds Key, Value and Entry ahead of Current, MoveNext and Reset. The
                ' list-based class emits only the last three.
                Return strComment & _
                       strModifier & " Class " & m_EnumeratorClassName & Environment.NewLine & _
                       "    Implements System.Collections.IDictionaryEnumerator" & Environment.NewLine & _
                       "    Implements System.Collections.IEnumerator" & Environment.NewLine & _
                       Environment.NewLine & _
                       "    Private " & strBaseEnumeratorName & " As System.Collections.IDictionaryEnumerator" & Environment.NewLine & _
                       Environment.NewLine & _
                       EnumClass_Constructor(strBaseEnumeratorName) & Environment.NewLine & _
                       EnumClass_Key(strBaseEnumeratorName) & Environment.NewLine & _
                       EnumClass_Value(strBaseEnumeratorName) & Environment.NewLine & _
                       EnumClass_Entry(strBaseEnumeratorName) & Environment.NewLine & _
                       EnumClass_Current(strBaseEnumeratorName) & Environment.NewLine & _
                       EnumClass_MoveNext(strBaseEnumeratorName) & Environment.NewLine & _
                       EnumClass_Reset(strBaseEnumeratorName) & Environment.NewLine & _
                       "End Class" & Environment.NewLine
            End If
        End Function

    End Class   'CGenerateVBCode

End Class   'StronglyTypedCollection
