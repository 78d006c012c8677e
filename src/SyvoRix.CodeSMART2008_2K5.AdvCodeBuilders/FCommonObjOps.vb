''' <summary>
''' Builds Equals, GetHashCode, equality operators and ICloneable.Clone members as C# or VB source
''' text and inserts them into the type at the active editor position. Init must run first: it
''' stores the host objects, restores saved option states and locates the target type, which
''' GenerateCode then reads through m_CodeType. GenerateCode shows the dialog modally and, after
''' Insert, saves the options, hands them as flags to a nested generator for the document's
''' language, and inserts and formats the returned text inside one undo unit. The remaining handlers
''' keep control enabled states consistent and show delayed hints in a label.
''' </summary>
Friend Class FCommonObjOps
    Inherits System.Windows.Forms.Form

    ' Module members
    Private Shared m_oStdNames As AxCsNamingStandardsNet2K5.CNameBuilder  ' Object used when naming standards are needed

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The designer constructor only creates the controls; nothing here can generate code until
    ''' Init has supplied the host objects and found the target type.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region " Class constants "

    ' Registry keys
    Const S_REG_KEY As String = "AdvancedCodeBuilders\CommonObjectOperations"

    Const S_CONSTR_DESER As String = "Deserialization constructor"

    ' Strings used to generate XML comments
    Const S_EQUALS_XML As String = "Overrides System.Object's virtual 'Equals' method " & _
                                   "(which is actually an identity test)"
    ''' <summary>
    ''' Each XML/STD pair carries the same idea in two wordings; the generators pick GetXmlComment
    ''' with the first or GetStdComment with the second according to the GenerateXmlComments flag
    ''' passed down from the dialog.
    ''' </summary>
    Const S_EQUALS_STD As String = "Override System.Object's virtual 'Equals' method " & _
                                   "(which is actually an identity test)"
    Const S_EQUALS_STD_CODE As String = "Call our strongly-typed version of 'Equals'"

    Const S_EQUALS_XML_STRONG As String = "Strongly-typed version of Equals which should " & _
                                                                      "compare every field of the class"

    Const S_EQUALS_TODO_CSHARP As String = "TODO: Here you should compare each field according " & _
                                           "to the field type, like this:" & vbNewLine & _
                                           "      - for reference type fields: if ( !Object.Equals(" & _
                                           "this.[FieldNameHere], replthis.[FieldNameHere])) return false;" & _
                                           vbNewLine & _
                                           "      - for value type fields:     if ( !this.[FieldNameHere]" & _
                                           ".Equals(replthis.[FieldNameHere])) return false;"

    ''' <summary>
    ''' Same placeholder scheme as the C# text above, but with VB syntax; the VB generator
    ''' substitutes "replthis" with its strongly typed variable name before emitting it.
    ''' </summary>
    Const S_EQUALS_TODO_VB As String = "TODO: Here you should compare each field according to " & _
                                       "the field type, like this:" & vbNewLine & _
                                       "      for reference type fields: If Not Object.Equals(Me.[" & _
                                       "FieldNameHere], replthis.[FieldNameHere]) Then Return False" & _
                                       vbNewLine & _
                                       "      for value type fields:     If Not Me.[FieldNameHere]" & _
                                       ".Equals(replthis.[FieldNameHere]) Then Return False"

    Const S_EQUALS_BASE As String = "If the base type compares its fields and returns false, " & _
                                    "then the objects can't be equal" & vbNewLine & _
                                    "This should not rely on Object.Equals (otherwise, equality" & _
                                    " will be signaled in case of objects identity only)."
    ''' <summary>
    ''' Callers apply Replace("other", name) to this text, so with "objectToCompareWith" the
    ''' generated comment reads "if the objectToCompareWith object is null"; the operator builders
    ''' pass "item1" the same way. The word "other" occurs once here, so only one spot changes.
    ''' </summary>
    Const S_EQUALS_NULL_CSHARP As String = "Since this instance isn't null, if the other " & _
                                           "object is null then they're not equal"
    ''' <summary>
    ''' Used by both the C# and VB operator builders to label the check that returns True when both
    ''' operands are null.
    ''' </summary>
    Const S_EQUALS_BOTH_NULL_CSHARP As String = "If both instances are null, consider them equal"
    Const S_EQUALS_NULL_VB As String = "Since this instance isn't nothing, if the other " & _
                                           "object is null then they're not equal"
    Const S_EQUALS_DIFFTYPES As String = "If the objects are of different types then they " & _
                                         "can't be equal"
    Const S_EQUALS_PARTICULAR As String = "From now on we will look for issues particular " & _
                                          "to this type"
    Const S_EQUALS_GET_STYPED_VAR As String = "First, get a strongly typed variable pointing " & _
                                              "to the object to compare with..."
    Const S_EQUALS_AREEQUALS As String = "The objects are equal (no other information to compare)"
    ''' <summary>
    ''' Placed in front of the fallback return of the suggested GetHashCode body, both inside the
    ''' generated catch branch and when that fallback is the whole body.
    ''' </summary>
    Const S_EQUALS_DEFAULT As String = "TODO: The following is just a suggestion and should " & _
                                       "be changed if necessary"

    Const S_HASHING_XML As String = "Overrides System.Object's GetHashCode method"
    Const S_HASHING_STD As String = "Override System.Object's GetHashCode method"

    ''' <summary>
    ''' Emitted whole, through GetStdComment, at the top of every generated GetHashCode body, before
    ''' the suggested implementation; the embedded vbNewLine pieces split it across several lines in
    ''' the output.
    ''' </summary>
    Const S_HASHING_TODO As String = "TODO: Provide here an algorithm to compute the hash " & _
                                     "value for the object" & vbNewLine & _
                                     "Please note that equal objects should have the same " & _
                                     "hash value" & vbNewLine & vbNewLine & _
                                     "IMPORTANT: The following template should be modified to " & _
                                     "handle boolean fields and possible" & vbNewLine & _
                                     "null values. Details:" & vbNewLine & _
                                     "1. We cannot XOR directly with a boolean value since 'A " & _
                                     "XOR 1' would yield 0 in general" & vbNewLine & _
                                     "because A is generally nonzero, so we would get the same " & _
                                     "hash for a lot of values, and" & vbNewLine & _
                                     "this is exactly what hashing has to avoid. So we simply " & _
                                     "generate a 10-base 8-digit" & vbNewLine & _
                                     "number (so two orders of magnitude smaller than the max " & _
                                     "Int32) and use that instead" & vbNewLine & _
                                     "when XOR-ing." & vbNewLine & _
                                     "EXAMPLE (VB) (has to be done separately for each bool)" & _
                                     ":" & vbNewLine & _
                                     "    Dim rand As System.Random = New System.Random()" & _
                                     vbNewLine & _
                                     "    Static hashBool1 As Integer = rand.Next(10000000, " & _
                                     "99999999)" & vbNewLine & _
                                     "    Dim hash_bBool1 As Integer = Convert.ToInt32" & _
                                     "(IIf(bBool1, hashBool1, -hashBool1))" & vbNewLine & _
                                     "When Xor-ing, use hashBool1 instead of bBool1.GetHashCode" & _
                                     "()." & vbNewLine & _
                                     "2. NULL objects could be a problem too, so pay attention " & _
                                     "to how you handle them depending" & vbNewLine & _
                                     "on your data object's requirements."


    ''' <summary>
    ''' The REMARKS texts only reach the XML comment form and the STD texts only the plain form; in
    ''' both, bShallow chooses the shallow wording and anything else the deep wording.
    ''' </summary>
    Const S_CLONE_XML_SUMMARY As String = "Inherited from the ICloneable interface"
    Const S_CLONE_XML_REMARKS_DEEP As String = "Supports deep cloning"
    Const S_CLONE_XML_REMARKS_SHALLOW As String = "Supports only shallow cloning"
    Const S_CLONE_STD_DEEP As String = "Inherited from the ICloneable interface, supports deep " & _
                                       "cloning"
    Const S_CLONE_STD_SHALLOW As String = "Inherited from the ICloneable interface, supports " & _
                                          "only shallow cloning"
    Const S_CLONE_CODE As String = "Pass it on to System.Object's MemberwiseClone"
    ''' <summary>
    ''' These five texts label, in order, the steps of the generated serialization-based deep clone:
    ''' serialize into the stream, rewind, deserialize, close the stream, return the copy.
    ''' </summary>
    Const S_DEEPCLONE_SERIALIZE As String = "Serialize the object into the memory stream"
    Const S_DEEPCLONE_MOVEPOINTER As String = "Move the stream pointer to the beginning of " & _
                                              "the memory stream"
    Const S_DEEPCLONE_DESERIALIZE As String = "Get the serialized object from the memory stream"
    Const S_DEEPCLONE_RELEASE As String = "Release the memory stream"
    Const S_DEEPCLONE_RETURN As String = "Return the deeply cloned object"

    ''' <summary>
    ''' The C# generator emits these texts unchanged; the VB generator rewrites "==" to "=" and "!="
    ''' to "&lt;&gt;" so the comment matches the VB operator being declared.
    ''' </summary>
    Const S_OPS_EQUALITY_XML As String = "Overrides the equality (==) operator"
    Const S_OPS_INEQUALITY_XML As String = "Overrides the inequality (!=) operator"
    Const S_OPS_EQUALITY_STD As String = "Override the equality (==) operator"
    Const S_OPS_INEQUALITY_STD As String = "Override the inequality (!=) operator"
    Const S_OPS_RETEQUALS As String = "Now we know the first object isn't null, so call its " & _
                                      "'Equals' method"
    Const S_OPS_RETINEQUALS As String = "Simply negate the equality (==) operator"
    Const S_OPS_NULL As String = "If one object is null, then the objects can't be equal"

#End Region

#Region " Class members "
    
    ' Application properties
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    ''' <summary>
    ''' Per-user settings store: Init reads every option state from it and SaveControlsStatus writes
    ''' them back, both under S_REG_KEY with identical value names, and FormRestore keeps the window
    ''' position in it.
    ''' </summary>
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
    ''' <summary>
    ''' The machine-wide settings store is only forwarded, to the naming builder in Init and to the
    ''' standards manager opened by btnStandards_Click.
    ''' </summary>
    Private m_oAppSettings_HKLM As CyvaTor.CAppSettings
    ''' <summary>
    ''' Created in the Load handler, used by OnClosing to save the window position and then set to
    ''' Nothing there.
    ''' </summary>
    Private m_oFormRestore As SyvoRix.CodeSMART2008_2K5.Globals.FormRestore
    ''' <summary>
    ''' Supplies gDbCode and gDbTeam to the naming builder and is passed whole to the standards
    ''' manager.
    ''' </summary>
    Private m_oDBServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer
    Private m_Workspace As DAO.Workspace
    ' Form data
    Private m_TextDoc As EnvDTE.TextDocument
    ''' <summary>
    ''' The class or structure found by Init; both generators read its members and base list and may
    ''' add attributes or interfaces to it, so GenerateCode relies on Init having returned True.
    ''' </summary>
    Private m_CodeType As EnvDTE.CodeType

    ''' <summary>
    ''' Set True only by the Insert button; GenerateCode returns right after ShowDialog while it is
    ''' False, so closing the window any other way leaves the document untouched.
    ''' </summary>
    Private m_bOK As Boolean            ' Operation result code
    Private m_iTimes As Integer         ' Let us know how many times the helper has been run, due to the fact that 
    ' this is an evaluation version.

    Private m_eLanguageType As SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType   ' Active document lang. 

    ''' <summary>
    ''' Its help viewer is prepared in Init and used by the Help button.
    ''' </summary>
    Private m_oSupp As CyvaTor.CSuppGlobal = New CyvaTor.CSuppGlobal

    Private m_bBaseTypeIsObject As Boolean  ' True if the base type is Object

#End Region

#Region " Class methods "

#Region " Initialization "

    ''' <summary>
    ''' Returns True only when CheckInsertionPoint finds a type at the caret and that type is not an
    ''' enum or module; only then is m_CodeType set. Before that it stores the host objects,
    ''' replaces the shared naming builder and restores every option from the per-user store,
    ''' defaulting each to 1 so a first run starts with all options checked.
    ''' </summary>
    Public Function Init(ByVal DteObject As EnvDTE.DTE, _
                         ByVal AddinObject As EnvDTE.AddIn, _
                         ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, _
                         ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, _
                         ByVal oDBServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer, _
                         ByVal oWorkspace As DAO.Workspace, _
                         ByVal iTimes As Integer) As Boolean


        ' ******************************************************************************
        ' Sets the global class variables - parameters passed by the calling automation
        ' procedure - loads the saved settings and checks the insertion point.
        ' ******************************************************************************

        Dim oType As EnvDTE.CodeType
        Dim oNamespace As EnvDTE.CodeNamespace

        m_iTimes = iTimes
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer
        m_Workspace = oWorkspace

        ' m_oStdNames is Shared, so each Init replaces the builder that GetStdParamName and
        ' GetStdVariableName use for every instance of this form.
        m_oStdNames = New AxCsNamingStandardsNet2K5.CNameBuilder

        m_oStdNames.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer.gDbCode, m_oDBServer.gDbTeam, oWorkspace)

        ' Prepares the help object that cmdHelp_Click later asks to show a topic.
        m_oSupp.InitHtmlHelp()

        With m_oAppSettings_HKCU

            ' Each stored value is converted implicitly to the Boolean Checked property; a missing
            ' value yields the default 1, which becomes True, and a saved 0 becomes False.
            ckbOverrideEquals.Checked = .GetSetting(S_REG_KEY, "Override Equals method", 1)

            ' Both radio values are restored independently here; the element-kind check below
            ' overrides them whenever the target is a class or a structure.
            rdbValueType.Checked = .GetSetting(S_REG_KEY, "Value type", 1)
            rdbRefType.Checked = .GetSetting(S_REG_KEY, "Reference type", 1)

            ckbBaseFirst.Checked = .GetSetting(S_REG_KEY, "Base Equals method first", 1)
            ckbOverloadOps.Checked = .GetSetting(S_REG_KEY, "Overload operators", 1)

            ckbClone.Checked = .GetSetting(S_REG_KEY, "Clone method", 1)

            rdbShallow.Checked = .GetSetting(S_REG_KEY, "Shallow copy", 1)
            rdbDeep.Checked = .GetSetting(S_REG_KEY, "Deep copy", 1)

            chkAddDeep.Checked = .GetSetting(S_REG_KEY, "Provide deep cloning code", 1)

            chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateXMLComments", 1)

            chkEncloseTheInsertedTextInARegion.Checked = .GetSetting(S_REG_KEY, "EncloseInRegion", 1)
            chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateXmlComments", 1)
        End With

        ' Find the insertion point
        If Globals_Local.CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oType, oNamespace, True, True, False) Then
            ' Enums and modules cannot take these members, so the user is told and Init fails; a
            ' class forces the reference-type radio and a structure the value-type radio, while
            ' any other kind keeps the restored radio values.
            Select Case oType.Kind
                Case EnvDTE.vsCMElement.vsCMElementEnum, EnvDTE.vsCMElement.vsCMElementModule
                    MsgBox("Cannot insert the requested code here. Not a valid insertion location.", _
                           MsgBoxStyle.Exclamation, "CodeSMART")
                    Return False
                Case EnvDTE.vsCMElement.vsCMElementClass
                    rdbValueType.Checked = False
                    rdbRefType.Checked = True
                Case EnvDTE.vsCMElement.vsCMElementStruct
                    rdbValueType.Checked = True
                    rdbRefType.Checked = False
            End Select
            ' Stored only on success, so after a False return m_CodeType keeps whatever it held
            ' before and GenerateCode must not be called.
            m_CodeType = oType
            Return True
        Else
            Return False
        End If

    End Function

#End Region

#Region " Processing "

    ' *************************************************************
    '   GenerateCode()  -  The main method of the add-in
    '   Shows the dialog, then generates the requested code and
    '   inserts it into the active document
    ' *************************************************************
    Public Sub GenerateCode(ByVal eeLanguageType As SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType)

        ' Variable initialization
        m_eLanguageType = eeLanguageType
        ' UpdateInsert runs first so the Insert button reflects the restored options, and
        ' chkAddDeep is enabled only while deep cloning is selected.
        UpdateInsert()
        chkAddDeep.Enabled = rdbDeep.Checked

        ' Add language-specific data to the form
        Select Case eeLanguageType

            ' Only the checkbox caption differs per language; the region directives themselves are
            ' produced later by ApplyRegion inside each generator.
            Case SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltVBasic
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"

            Case SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltCSharp
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"

        End Select

        Dim codBase As EnvDTE.CodeElement = Nothing

        Try

            ' Only the first entry of Bases is consulted, using the 1-based index of the
            ' code-model collection.
            If m_CodeType.Bases.Count > 0 Then
                codBase = m_CodeType.Bases.Item(1)

                ' The inner If yields 0 when a base exists and is not named Object, so the flag is
                ' False; a base named "Object" gives 1 and True. Example: a base "Shape" gives
                ' False, allowing the base-first option, while a type with no bases takes the Else
                ' branch and gets True.
                m_bBaseTypeIsObject = (If(Not (codBase Is Nothing) AndAlso codBase.Name <> "Object", 0, 1) <> 0)

            Else
                m_bBaseTypeIsObject = True
            End If

        Catch
            ' If reading the base list throws, the flag falls back to False, which leaves the
            ' base-first checkbox enableable.
            m_bBaseTypeIsObject = False
        Finally

            codBase = Nothing

        End Try

        ' Update controls
        UpdateControls()

        ' Show form and set focus to the main command button
        ckbOverrideEquals.Focus()

        ' Go modal here
        Me.ShowDialog()
        If Not m_bOK Then Exit Sub  ' Get out if the dialog was closed without OK

        ' Save control status
        SaveControlsStatus()

        ' Generate code and apply it to the document
        m_dteMain.UndoContext.Open("Implement common object operations for: " & m_CodeType.Name, False)
        ' Everything between UndoContext.Open and the Close in Finally, including an added
        ' Implements line, added attributes or interfaces and the inserted text, forms a single
        ' undo step; Finally closes the context even when the exception is rethrown.
        Try
            ' Generate code
            Dim strGeneratedCode As String = ""

            Select Case m_eLanguageType

                Case SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltVBasic

                    ' BaseFirst is passed only when its checkbox is both enabled and checked, so a
                    ' checked state restored from settings is ignored for Object-based or value
                    ' types; operators require Equals, and the OverrideHash argument is the Equals
                    ' checkbox itself, so GetHashCode is always generated together with Equals.
                    Dim objGenerateVBCode As New CGenerateVBCode(m_CodeType, _
                                                                    ckbOverrideEquals.Checked, _
                                                                    rdbValueType.Checked, rdbRefType.Checked, _
                                                                    (ckbBaseFirst.Enabled And ckbBaseFirst.Checked), _
                                                                    (ckbOverrideEquals.Checked And ckbOverloadOps.Checked), ckbOverrideEquals.Checked, _
                                                                    ckbClone.Checked, _
                                                                    rdbShallow.Checked, rdbDeep.Checked, _
                                                                    chkAddDeep.Checked)
                    ' GetCode must run before Shutdown, because Shutdown releases the field-name
                    ' list that GetCode builds and reads.
                    strGeneratedCode = objGenerateVBCode.GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                                                                  chkGenerateComments.Checked)
                    objGenerateVBCode.Shutdown()
                    objGenerateVBCode = Nothing

                Case SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltCSharp

                    ' The C# generator additionally receives the class name explicitly and an
                    ' indent string from GetCSIndent, which it passes to ApplyRegion when wrapping
                    ' the code in a region.
                    Dim objGenerateCSCode As New CGenerateCSCode(m_CodeType, m_CodeType.Name, _
                                                                    ckbOverrideEquals.Checked, _
                                                                    rdbValueType.Checked, rdbRefType.Checked, _
                                                                    (ckbBaseFirst.Enabled And ckbBaseFirst.Checked), _
                                                                    (ckbOverrideEquals.Checked And ckbOverloadOps.Checked), ckbOverrideEquals.Checked, _
                                                                    ckbClone.Checked, _
                                                                    rdbShallow.Checked, rdbDeep.Checked, _
                                                                    chkAddDeep.Checked, _
                                                                    Globals_Local.GetCSIndent(m_CodeType, Nothing))
                    strGeneratedCode = objGenerateCSCode.GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                                                                  chkGenerateComments.Checked)
                    objGenerateCSCode.Shutdown()
                    objGenerateCSCode = Nothing

                ' For other languages the text stays empty; the insertion Select below also skips
                ' this case, so openPoint remains Nothing and the formatting step is bypassed.
                Case SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltOther

                    strGeneratedCode = ""

            End Select

            ' Insert the generated code into the document.
            Dim openPoint As EnvDTE.EditPoint = Nothing
            Dim outPoint As EnvDTE.EditPoint = Nothing
            Dim lLine As Integer

            Select Case m_eLanguageType

                Case SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltCSharp

                    ' The edit point is taken at the end of the type body and moved to column 1 of
                    ' that line, so the new members land in front of whatever that line holds;
                    ' lLine is read before inserting and marks the first inserted line for
                    ' formatting and the caret.
                    openPoint = m_CodeType.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint()
                    lLine = openPoint.Line
                    outPoint = openPoint.CreateEditPoint
                    outPoint.StartOfLine()
                    outPoint.Insert(strGeneratedCode)
                    '----------------
                Case SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltVBasic

                    ' The Implements line is added only when cloning with a chosen style is
                    ' requested and TypeHasInterface does not already find ICloneable; it goes at
                    ' column 1 of the body's first line, before the end point is read below. The
                    ' C# path adds the interface inside GetCode instead.
                    If (ckbClone.Checked And (rdbShallow.Checked Or rdbDeep.Checked)) AndAlso Not Globals_Local.TypeHasInterface(m_CodeType, "ICloneable", True, True) Then
                        openPoint = m_CodeType.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint()
                        openPoint.StartOfLine()
                        openPoint.Insert("Implements System.ICloneable" & Environment.NewLine)
                    End If

                    ' The end point is read after the optional Implements insertion, so lLine
                    ' refers to the body's end as it is after that shift.
                    openPoint = m_CodeType.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint()
                    lLine = openPoint.Line
                    outPoint = openPoint.CreateEditPoint
                    outPoint.StartOfLine()
                    outPoint.Insert(strGeneratedCode)
                    '----------------
                Case SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltOther
                    ' do nothing here

            End Select

            ' Format the new code
            If Not (openPoint Is Nothing Or outPoint Is Nothing) Then
                ' openPoint is moved back to column 1 of the first inserted line and SmartFormat
                ' reformats from there to outPoint, giving the generated text, most of which is
                ' built without indentation, the editor's layout.
                openPoint.MoveToLineAndOffset(lLine, 1)
                openPoint.SmartFormat(outPoint)
            End If

            ' place the cursor on the line where the code was inserted
            Dim oSelection As EnvDTE.TextSelection
            ' The caret goes to column 1 of the first inserted line, and the view scrolls so that
            ' line appears centered.
            oSelection = m_TextDoc.Selection
            oSelection.MoveToLineAndOffset(lLine, 1, False)
            oSelection.ActivePoint.TryToShow(EnvDTE.vsPaneShowHow.vsPaneShowCentered)

        Catch
            ' Rethrowing passes any failure to the caller unchanged while the Finally block still
            ' closes the undo context.
            Throw
        Finally
            m_dteMain.UndoContext.Close()
        End Try

    End Sub

#End Region

#Region " Event handlers "

    ' *************************************************************
    '   cmdInsert_Click()  -  Called on "Insert" button click
    ' *************************************************************
    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click

        ' When m_iTimes is above zero a warning is shown first, but the click still proceeds to
        ' accept the dialog.
        Dim suppUtils As CyvaTor.CSuppGlobal = New CyvaTor.CSuppGlobal

        If m_iTimes > 0 Then
            suppUtils.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        ' m_bOK must be set before Close, because GenerateCode, waiting on ShowDialog, checks it
        ' as soon as the dialog returns.
        m_bOK = True
        Me.Close()
    End Sub


    ' *************************************************************
    '   cmdCancel_Click()  -  Called on "Cancel" button click
    ' *************************************************************
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Explicitly clearing the flag makes Cancel behave like closing the window: GenerateCode
        ' returns without generating anything.
        m_bOK = False
        Me.Close()
    End Sub

    ' *************************************************************
    '   UpdateControls()  -  Enable / disable controls
    ' *************************************************************
    Private Sub UpdateControls()

        ' The type radios and operator option depend on Equals being requested; base-first
        ' additionally needs a reference type whose base is not Object, because the generated base
        ' call would otherwise only reach Object's identity test.
        Dim bIsOverrideEquals As Boolean

        bIsOverrideEquals = ckbOverrideEquals.Checked
        rdbRefType.Enabled = bIsOverrideEquals
        rdbValueType.Enabled = bIsOverrideEquals
        ckbBaseFirst.Enabled = bIsOverrideEquals And rdbRefType.Checked And Not m_bBaseTypeIsObject
        ckbOverloadOps.Enabled = bIsOverrideEquals And rdbRefType.Checked

    End Sub


    ' *************************************************************
    '   ckbOverrideEquals_CheckedChanged()  -  Called when the 
    '                                          check box changes
    ' *************************************************************
    Private Sub ckbOverrideEquals_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbOverrideEquals.CheckedChanged

        ' Execute common code
        UpdateControls()
        ' Enable the command button
        UpdateInsert()

    End Sub

    ' *************************************************************
    '   rdbValueType_CheckedChanged()  -  Called when the 
    '                                     check box changes
    ' *************************************************************
    Private Sub rdbValueType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbValueType.CheckedChanged

        ' Execute common code
        ckbBaseFirst.Enabled = rdbRefType.Checked And Not m_bBaseTypeIsObject
        ' The radio handlers follow only the reference-type radio; the Equals condition for
        ' ckbOverloadOps is reapplied by the Activated handler, and GenerateCode also ANDs that
        ' checkbox with ckbOverrideEquals.
        ckbOverloadOps.Enabled = rdbRefType.Checked

    End Sub

    ' *************************************************************
    '   rdbRefType_CheckedChanged()  -  Called when the 
    '                                       check box changes
    ' *************************************************************
    Private Sub rdbRefType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbRefType.CheckedChanged

        ' Execute common code
        ckbBaseFirst.Enabled = rdbRefType.Checked And Not m_bBaseTypeIsObject
        ' Both radios raise CheckedChanged when the selection flips, and each handler computes the
        ' same state from rdbRefType, so the result does not depend on which fires last.
        ckbOverloadOps.Enabled = rdbRefType.Checked

    End Sub

    ' *************************************************************
    '   FCommonObjOps_Activated()  -  Called when the form acquires 
    '                                 focus and becomes active again
    ' *************************************************************
    Private Sub FCommonObjOps_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Re-derives the operator and cloning enabled states every time the form becomes active,
        ' for example on first display or after returning from the standards manager dialog.
        If ckbOverrideEquals.Checked Then
            ckbOverloadOps.Enabled = rdbRefType.Checked
        Else
            ckbOverloadOps.Enabled = False
        End If

        rdbShallow.Enabled = ckbClone.Checked
        rdbDeep.Enabled = ckbClone.Checked
        If ckbClone.Checked Then
            chkAddDeep.Enabled = (rdbDeep.Enabled And rdbDeep.Checked)
        Else
            chkAddDeep.Enabled = False
        End If

    End Sub

    ' *************************************************************
    '   ckbClone_CheckedChanged()  -  Called when the 
    '                                 check box changes
    ' *************************************************************
    Private Sub ckbClone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbClone.CheckedChanged

        ' Enable the command button
        rdbShallow.Enabled = ckbClone.Checked
        ' The style radios follow the clone checkbox, and chkAddDeep needs an enabled and selected
        ' deep radio; UpdateInsert runs because cloning alone is enough to allow Insert.
        rdbDeep.Enabled = ckbClone.Checked
        chkAddDeep.Enabled = (rdbDeep.Enabled And rdbDeep.Checked)
        UpdateInsert()

    End Sub

    ' *************************************************************
    '   UpdateInsert()  -  Enable / disable insert command button
    ' *************************************************************
    Private Function UpdateInsert() As Boolean

        ' Insert is enabled when Equals or cloning is requested; with neither, every generator
        ' section would return an empty string and there would be nothing to insert.
        cmdInsert.Enabled = ckbOverrideEquals.Checked Or (ckbClone.Checked)

    End Function

    ' *************************************************************
    '   cmdHelp_Click()  -  Needless to say what happens when 
    '                       the command button is clicked
    ' *************************************************************
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        ' A failure showing the help topic is reported through ExceptionMessage instead of
        ' propagating out of the click handler.
        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_CommonObjOps.htm")
        Catch xcp As Exception
            SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while looking for help.", xcp)
        End Try

    End Sub

    ''' <summary>
    ''' Follows the deep radio alone; ckbClone_CheckedChanged and the Activated handler additionally
    ''' require the clone checkbox.
    ''' </summary>
    Private Sub rdbDeep_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbDeep.CheckedChanged
        chkAddDeep.Enabled = rdbDeep.Checked
    End Sub

    ' *************************************************************
    '   SaveControlsStatus()  -  Saves checkbox values
    '                            to the registry for future use
    ' *************************************************************
    Private Sub SaveControlsStatus()

        ' Writes 1 or 0 under exactly the value names Init reads, so the next run restores these
        ' states; it runs only after Insert, so a cancelled dialog keeps the previous settings,
        ' and disabled controls still have their checked state saved.
        With m_oAppSettings_HKCU

            .SaveSetting(S_REG_KEY, "Override Equals method", IIf(ckbOverrideEquals.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "Value type", IIf(rdbValueType.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Reference type", IIf(rdbRefType.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "Base Equals method first", IIf(ckbBaseFirst.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Overload operators", IIf(ckbOverloadOps.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "Clone method", IIf(ckbClone.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "Shallow copy", IIf(rdbShallow.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Deep copy", IIf(rdbDeep.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "Provide deep cloning code", IIf(chkAddDeep.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "GenerateXMLComments", IIf(chkGenerateComments.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))

        End With

    End Sub

    ' *************************************************************
    '   OnClosing()  -  Release objects
    ' *************************************************************
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' this seems cleaner here
        If Not (Me.oTmrDelayedHint Is Nothing) Then
            ' The hint timer is stopped and released first so a pending Elapsed event does not
            ' update the label of a closing form; a failure stopping it is ignored.
            Try
                Me.oTmrDelayedHint.Stop()
            Catch
                ' don't care
            End Try
            Me.oTmrDelayedHint = Nothing
        End If

        ' save size and position
        Try
            ' Each closing step has its own Try so a failure, such as m_oFormRestore still being
            ' Nothing, does not stop the steps after it.
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try

        m_oFormRestore = Nothing

        ' Call base class method
        Try
            ' The base call raises the Closing event; any exception from it is swallowed, so
            ' closing continues.
            MyBase.OnClosing(e)
        Catch
        End Try

    End Sub

#End Region

    ' *************************************************************
    '   GetStdParamName()  - Gets a standard argument name
    '   Auxiliary Method     by name
    ' *************************************************************
    Private Shared Function GetStdParamName(ByVal Name As String, ByVal TypeName As String, ByVal iLang As CyvaTor.EFileType) As String
        ' Returns the name received via parameter in a standard format.

        ' Declarations
        Dim strResult As String = ""

        ' The result starts as the given name and is replaced only when the shared builder exists
        ' and returns text that is not blank after trimming; for example, a builder result of "
        ' " keeps the original name.
        GetStdParamName = Name

        If Not m_oStdNames Is Nothing Then
            strResult = m_oStdNames.GetStdArgumentName(Name, TypeName, iLang)
        End If

        If strResult.Trim.Length > 0 Then GetStdParamName = strResult

    End Function

    ' *************************************************************
    '   GetStdVariableName()  - Gets a standard variable name 
    '   Auxiliary Method        by name
    ' *************************************************************
    Private Shared Function GetStdVariableName(ByVal Name As String, ByVal TypeName As String, ByVal iLang As CyvaTor.EFileType) As String
        ' Returns the name received via parameter in a standard format.

        ' Declarations
        Dim strResult As String = ""

        ' Same fallback rule as GetStdParamName, but asks the builder for a variable name and
        ' passes Nothing as its third argument.
        GetStdVariableName = Name

        If Not m_oStdNames Is Nothing Then
            strResult = m_oStdNames.GetStdVariableName(Name, TypeName, Nothing, iLang)
        End If

        If strResult.Trim.Length > 0 Then GetStdVariableName = strResult

    End Function

#End Region

#Region " Hints "

#Region " Delayed Hint "

    ' Hints
    Dim sHintckbOverrideEquals As String
    ''' <summary>
    ''' These hint texts are assigned by SetHintVariables during OnLoad; the Enter handlers show
    ''' them at once and the MouseMove handlers schedule them through SetDelayedHint.
    ''' </summary>
    Dim sHintrdbObjectType As String
    Dim sHintckbBaseFirst As String
    Dim sHintckbOverloadOps As String
    Dim sHintckbClone As String
    Dim sHintrdbCloningType As String
    Dim sHintchkAddDeep As String
    Dim sHintchkGenerateComments As String
    Dim sHintchkEncloseTheInsertedTextInARegion As String
    Dim sHintcmdHelp As String
    Dim sHintcmdCancel As String
    Dim sHintcmdInsert As String
    Dim sHintbtnStandards As String

    ' Delayed hint control
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' The text most recently scheduled; SetDelayedHint compares against it to avoid restarting the
    ''' timer for the same hint, and the Elapsed handler displays it.
    ''' </summary>
    Dim sDelayedHint As String

    ''' <summary>
    ''' Keyboard focus shows a control's hint immediately, bypassing the delay timer used for mouse
    ''' movement.
    ''' </summary>
    Private Sub ckbOverrideEquals_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbOverrideEquals.Enter
        lblHint.Text = sHintckbOverrideEquals
    End Sub

    ''' <summary>
    ''' One handler serves both type radios, so entering either shows the shared type hint.
    ''' </summary>
    Private Sub rdbObjectType_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbValueType.Enter, rdbRefType.Enter
        lblHint.Text = sHintrdbObjectType
    End Sub

    Private Sub ckbBaseFirst_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbBaseFirst.Enter
        lblHint.Text = sHintckbBaseFirst
    End Sub

    Private Sub ckbOverloadOps_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbOverloadOps.Enter
        lblHint.Text = sHintckbOverloadOps
    End Sub

    Private Sub ckbClone_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbClone.Enter
        lblHint.Text = sHintckbClone
    End Sub

    ''' <summary>
    ''' One handler serves both cloning radios, so entering either shows the cloning-style hint.
    ''' </summary>
    Private Sub rdbCloningType_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbShallow.Enter, rdbDeep.Enter
        lblHint.Text = sHintrdbCloningType
    End Sub

    Private Sub chkAddDeep_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAddDeep.Enter
        lblHint.Text = sHintchkAddDeep
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private Sub cmdInsert_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub

    ''' <summary>
    ''' Opens the standards manager with the same host objects this form received; any exception is
    ''' shown through ExceptionMessage and the dialog stays open.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try
            Dim StandardsManager As New SyvoRix.CodeSMART2008_2K5.Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_Workspace)
            StandardsManager.ShowManager()
            StandardsManager = Nothing

        Catch xcp As Exception
            SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", xcp)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

#End Region

#Region " Delayed Hint "

    ''' <summary>
    ''' Must run before any hint handler reads these fields; OnLoad calls it right after the base
    ''' load.
    ''' </summary>
    Private Sub SetHintVariables()

        sHintckbOverrideEquals = "Check this option if you want to provide your own implementation for the 'Equals' and " & _
                                 "'GetHashCode' methods."
        sHintrdbObjectType = "Use these options to specify whether the active object is a value type or a reference type."
        sHintckbBaseFirst = "Check this option to make sure that the implementation of the 'Equals' method starts with a " & _
                            "call to the base type's Equals (other than Object.Equals)."
        sHintckbOverloadOps = "Check this option if you want to provide overloaded methods for the '==' and '!=' operators."
        sHintckbClone = "Check this option if you want to provide a custom cloning mechanism for the active type."
        sHintrdbCloningType = "Use these options to specify the cloning style: shallow (use of System.Object's MemberwiseClone method) " & _
                              "or deep (creation of a new independent object)."
        sHintchkAddDeep = "Check this option if you want CodeSMART to provide code for deep cloning (based on a serialization algorithm)."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintcmdInsert = "Click to close this dialog and insert the generated code into the active document window."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."

    End Sub

    ''' <summary>
    ''' Each MouseMove handler passes the pointer coordinates so ShowDescription can discard events
    ''' where the pointer did not actually move.
    ''' </summary>
    Private Sub ckbOverrideEquals_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbOverrideEquals.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintckbOverrideEquals)
    End Sub

    Private Sub rdbObjectType_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbValueType.MouseMove, rdbRefType.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintrdbObjectType)
    End Sub

    Private Sub ckbBaseFirst_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbBaseFirst.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintckbBaseFirst)
    End Sub

    Private Sub ckbOverloadOps_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbOverloadOps.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintckbOverloadOps)
    End Sub

    Private Sub ckbClone_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbClone.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintckbClone)
    End Sub

    Private Sub rdbCloningType_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbDeep.MouseMove, rdbShallow.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintrdbCloningType)
    End Sub

    Private Sub chkAddDeep_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAddDeep.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintchkAddDeep)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintcmdHelp)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintcmdCancel)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintcmdInsert)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' Omits the hint argument, so the default prompt text is scheduled; the form's own MouseMove
    ''' and OnLoad use it.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' A new text is stored and the timer restarted only when ShowDescription accepts the
    ''' coordinates and the text differs from sDelayedHint. Example: moving from the Clone checkbox
    ''' to the Help button restarts the 500 ms countdown, so only the Help hint appears; moving
    ''' within one control keeps the same text and does not extend the countdown.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")
        ' Sets a delayed hint - this will appear with the specified delay to avoid overwhelming the user
        ' as s/he moves the mouse over a control.

        If ShowDescription(X, Y) Then

            ' Only do something if a different text is specified and
            ' (re)start the delay timer.
            If sHint <> Me.sDelayedHint Then
                Me.sDelayedHint = sHint
                ' The timer is created on first use; setting SynchronizingObject to the form makes
                ' Elapsed run on the form's thread, where lblHint may be updated.
                If Me.oTmrDelayedHint Is Nothing Then
                    Me.oTmrDelayedHint = New System.Timers.Timer
                    Me.oTmrDelayedHint.Interval = 500
                    Me.oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop followed by Start resets the countdown, so the hint appears 500 ms after
                ' the last change of text.
                Me.oTmrDelayedHint.Stop()
                Me.oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The timer stops on each Elapsed, so every scheduled hint is shown once; an empty stored text
    ''' falls back to the default prompt, and On Error Resume Next keeps any error here from
    ''' escaping the event.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' Stop timer here - it will be started again the next time
        '  this control gets MouseMove/Enter event.
        Me.oTmrDelayedHint.Stop()

        ' Set hint
        If Me.sDelayedHint.Length > 0 Then
            Me.lblHint.Text = Me.sDelayedHint
        Else
            Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub

    ''' <summary>
    ''' X_old and Y_old are Static, so they persist across calls and are shared by every control's
    ''' events; coordinates are local to each control, so equal local positions on two controls
    ''' count as no movement. (-1,-1) always returns True without updating them. Example: (10,5)
    ''' gives True, (10,5) again False, (11,5) True; (-1,7) is processed like any point.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' X,Y are used to prevent hints from being shown due to just a
        ' window movement - this happens a lot! We only expect our user to
        ' classify settings by moving the mouse.

        ' Declarations
        Static Y_old As Integer
        Static X_old As Integer
        Dim bRet As Boolean

        ' Return value
        If X = -1 And Y = -1 Then   ' Ignores X and Y
            bRet = True
        ElseIf X_old = X And Y_old = Y Then
            bRet = False
        Else                        ' Processes X and Y
            X_old = X
            Y_old = Y
            bRet = True
        End If

        ShowDescription = bRet


    End Function

#End Region

    ''' <summary>
    ''' The form position helper is created with the per-user settings and immediately restores the
    ''' saved size and position; OnClosing later saves them.
    ''' </summary>
    Private Sub FCommonObjOps_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        m_oFormRestore = New SyvoRix.CodeSMART2008_2K5.Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

    ''' <summary>
    ''' Moving over the form background, outside any option control, schedules the default prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' The base call raises Load, which restores the position; then the hint texts are filled and
    ''' the default prompt is scheduled with (-1,-1) so the movement check is skipped. On Error
    ''' Resume Next lets loading continue after any failure here.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        On Error Resume Next

        MyBase.OnLoad(e)
        SetHintVariables()
        ClearDescription(-1, -1)

    End Sub

#End Region

    '****************************************************************************************************************
    '{ class CGenerateCSCode
    '-----------------  These nested classes encapsulate the insertion logic  ----------------
    Private Class CGenerateCSCode

        ' Module members
        Private mm_Codetype As EnvDTE.CodeType      ' Type in which code is to be inserted
        Private m_sClassName As String = ""
        ''' <summary>
        ''' Set once by the constructor from GenerateCode's arguments; they decide which of the
        ''' Equals, operator, hashing and cloning sections GetCode emits and which form each takes.
        ''' </summary>
        Private bOverrideEquals, bValueType, bRefType, bBaseFirst, bOverrideOps, bOverrideHash As Boolean
        Private bClone, bShallow, bDeep, bProvide As Boolean
        ''' <summary>
        ''' Used only as the indent argument to ApplyRegion when the generated text is wrapped in a
        ''' region.
        ''' </summary>
        Private sCSIndent As String = ""

        ''' <summary>
        ''' Rebuilt by GetVarNamesCollection at the start of each GetCode, read by the
        ''' field-comparison and hashing builders, and released by Shutdown.
        ''' </summary>
        Private mm_colVarNames As Collection        ' Class member variables

        ' Constructor / init
        '-------------------------------
        Public Sub New(ByVal ctCodeType As EnvDTE.CodeType, ByVal ClassName As String, _
                       ByVal OverrideEquals As Boolean, _
                       ByVal ValueType As Boolean, ByVal RefType As Boolean, _
                       ByVal BaseFirst As Boolean, ByVal OverrideOps As Boolean, _
                       ByVal OverrideHash As Boolean, _
                       ByVal Cloone As Boolean, ByVal Shallow As Boolean, ByVal Deep As Boolean, _
                       ByVal Provide As Boolean, _
                       ByVal CSIndent As String)

            mm_Codetype = ctCodeType
            m_sClassName = ClassName

            bOverrideEquals = OverrideEquals
            bValueType = ValueType : bRefType = RefType : bBaseFirst = BaseFirst
            bOverrideOps = OverrideOps : bOverrideHash = OverrideHash

            bClone = Cloone
            bShallow = Shallow : bDeep = Deep
            bProvide = Provide

            sCSIndent = CSIndent

        End Sub

        ' Other methods
        '-------------------------------
        Public Sub Shutdown()

            ' GetCode rebuilds the list on each call, so releasing it here only drops the
            ' reference once the caller is finished.
            mm_colVarNames = Nothing

        End Sub
        '-------------------------------
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String

            ' The field list must exist before the section builders run, as they all read it; the
            ' concatenation order fixes the member order in the output: Equals, operators,
            ' GetHashCode, Clone.
            GetVarNamesCollection()

            GetCode = GetEqualsCode(GenerateXmlComments) & _
                      GetOverloadOpsCode(GenerateXmlComments) & _
                      GetHashingCode(GenerateXmlComments) & _
                      GetCloneCode(GenerateXmlComments)

            If EncloseInRegion Then
                ' The region wraps the whole concatenated text, using the class's indent for the
                ' directives.
                GetCode = Globals_Local.ApplyRegion(GetCode, "Common object operations", SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltCSharp, sCSIndent)
            End If

            ' Unlike the returned text, the ICloneable interface is added straight to the type
            ' declaration through the code model, so this edit falls inside the undo context
            ' GenerateCode opened before calling GetCode.
            If bClone AndAlso Not Globals_Local.TypeHasInterface(mm_Codetype, "ICloneable", True, True) Then
                Globals_Local.AddInterfaceCS(mm_Codetype, "ICloneable", True, True)
            End If

            GetCode &= Environment.NewLine

        End Function
        '-------------------------------
        ' Function only creates code; the caller has to take care of applying code to the document.
        Private Function GetEqualsCode(ByVal GenerateXmlComments As Boolean) As String
            ' The parameter and local names are fixed, and an empty string comes back when Equals
            ' was not requested. The value-type form emits two methods, the reference-type form a
            ' single override.
            Dim sVarOther As String = ""
            Dim sVarOtherStrong As String = ""

            sVarOther = "objectToCompareWith"
            sVarOtherStrong = "stronglytypedToCompareWith"

            If Not bOverrideEquals Then GetEqualsCode = "" : Exit Function

            GetEqualsCode = ""
            GetEqualsCode &= Environment.NewLine & IIf(GenerateXmlComments, _
                                                       SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_EQUALS_XML, "", False), _
                                                       SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_STD, False))
            ' The value-type Equals(object) rejects anything that is not this type with "is", then
            ' casts and calls the strongly typed overload, which holds the field comparisons;
            ' base-first never applies here because GenerateCode passes it only for reference
            ' types.
            If bValueType Then

                GetEqualsCode &= "public override bool Equals(object " & sVarOther & ")" & vbNewLine & _
                                 "{" & vbNewLine & _
                                 "if ( !(" & sVarOther & " is " & m_sClassName & ") ) return false;" & vbNewLine & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_STD_CODE, False) & _
                                 "return this.Equals((" & m_sClassName & ") " & sVarOther & ");" & vbNewLine & _
                                 "}" & vbNewLine & vbNewLine & _
                                 IIf(GenerateXmlComments, _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_EQUALS_XML_STRONG, "", False), _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_XML_STRONG, False)) & _
                                 "public bool Equals(" & m_sClassName & " " & sVarOtherStrong & ")" & vbNewLine & _
                                 "{" & vbNewLine & vbNewLine & _
                                 GetEqualsCodeForAllFields(sVarOtherStrong, sVarOther, True) & _
                                 "return true;" & vbNewLine & _
                                 "}" & vbNewLine

            ElseIf bRefType Then

                ' The checks run in this order: the optional base call, then null, then exact
                ' GetType equality, and only then the field code, whose cast to the class type
                ' therefore cannot meet a foreign type. Exact type equality also means a derived
                ' instance never equals a base instance.
                GetEqualsCode &= "public override bool Equals(object " & sVarOther & ")" & vbNewLine & _
                                 "{" & vbNewLine & _
                                 IIf(bBaseFirst, SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_BASE, False) & _
                                                  "if (!base.Equals(" & sVarOther & ")) return false;" & vbNewLine & vbNewLine, _
                                                  "") & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_NULL_CSHARP.Replace("other", sVarOther), False) & _
                                 "if (" & sVarOther & " == null) return false;" & vbNewLine & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_DIFFTYPES, False) & _
                                 "if (this.GetType() != " & sVarOther & ".GetType()) return false;" & vbNewLine & vbNewLine & _
                                 GetEqualsCodeForAllFields(sVarOtherStrong, sVarOther, False) & _
                                 "return true;" & vbNewLine & _
                                 "}" & vbNewLine

            End If

        End Function

        Private Function GetEqualsCodeForAllFields(ByVal sVarOtherStrong As String, _
                                                   ByVal sVarOther As String, _
                                                   ByVal bValueType As Boolean) As String

            ' For each member variable returns a code fragment comparing it with the corresponding (class name-typed) variable
            ' in an another object. If the class member code is not accessible (for instance, it's only declared and defined in another
            ' module), then the function comes up with a TODO message in comments.

            Dim lIndex1, lCount1 As Integer
            Dim strResult As String = ""
            Dim sVar As String = ""

            Try
                strResult = ""
                lCount1 = mm_colVarNames.Count
                If lCount1 > 0 Then
                    For lIndex1 = 1 To lCount1
                        sVar = mm_colVarNames.Item(lIndex1)
                        strResult &= GetEqualsCodeForAField(sVar, sVarOtherStrong) & vbNewLine
                    Next lIndex1

                    If bValueType Then
                        strResult = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_PARTICULAR, False) & vbNewLine & _
                                    strResult
                    Else
                        strResult = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_PARTICULAR, False) & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_GET_STYPED_VAR, False) & m_sClassName & " " & sVarOtherStrong & _
                                    " = (" & m_sClassName & ") " & sVarOther & ";" & vbNewLine & vbNewLine & _
                                    strResult

                    End If
                Else
                    strResult = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_AREEQUALS, False) & vbNewLine
                End If

            Catch
                strResult = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_TODO_CSHARP, False).Replace("replthis", sVarOtherStrong)
            End Try

            GetEqualsCodeForAllFields = strResult

        End Function

        ''' <summary>
        ''' The generated test decides at run time: a non-null field whose runtime type is a value
        ''' type uses its own Equals, anything else uses object.Equals, which also covers nulls;
        ''' &amp;&amp; stops before GetType on a null. Example: field m_id gives "if
        ''' (!this.m_id.Equals(stronglytypedToCompareWith.m_id)) return false;".
        ''' </summary>
        Private Function GetEqualsCodeForAField(ByVal sVarName As String, _
                                                ByVal sVarOtherStrong As String) As String

            Dim sCurrentCodeSnippet As String = "// Test {FieldName}" & vbNewLine & _
                                                "if (((object) {FieldName}) != null && {FieldName}.GetType().IsValueType)" & vbNewLine & _
                                                "{" & vbNewLine & _
                                                "if (!this.{FieldName}.Equals({OtherObject}.{FieldName})) return false;" & vbNewLine & _
                                                "}" & vbNewLine & _
                                                "else" & vbNewLine & _
                                                "{" & vbNewLine & _
                                                "if (!object.Equals(this.{FieldName}, {OtherObject}.{FieldName})) return false;" & vbNewLine & _
                                                "}" & vbNewLine

            GetEqualsCodeForAField = sCurrentCodeSnippet.Replace("{FieldName}", sVarName).Replace("{OtherObject}", sVarOtherStrong)

        End Function

        ' Function only creates code; the caller has to take care of applying code to the document.
        Private Function GetOverloadOpsCode(ByVal GenerateXmlComments As Boolean) As String
            ' Operators are emitted only for reference types with the option on, as static
            ' members. The null tests cast to object so they do not call the overloaded ==
            ' recursively; two nulls compare equal, a null left operand unequal, and otherwise
            ' item1.Equals(item2) decides, while != negates ==.
            Dim sVar1, sVar2 As String

            sVar1 = "" : sVar2 = ""

            sVar1 = "item1" : sVar2 = "item2"

            GetOverloadOpsCode = ""

            If Not (bRefType And bOverrideOps) Then Exit Function

            ' Tip: never forget that binary operators MUST be static methods in C#

            GetOverloadOpsCode = Environment.NewLine & _
                                 IIf(GenerateXmlComments, _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_OPS_EQUALITY_XML, "", False), _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_OPS_EQUALITY_STD, False)) & _
                                 "public static bool operator == (" & m_sClassName & " " & sVar1 & ", " & m_sClassName & " " & sVar2 & ")" & vbNewLine & _
                                 "{" & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_BOTH_NULL_CSHARP, False) & _
                                 "if (((object) " & sVar1 & " == null) && ((object) " & sVar2 & " == null)) return true;" & vbNewLine & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_NULL_CSHARP.Replace("other", sVar1), False) & _
                                 "if ((object) " & sVar1 & " == null) return false;" & vbNewLine & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_OPS_RETEQUALS, False) & _
                                 "return " & sVar1 & ".Equals(" & sVar2 & ");" & vbNewLine & _
                                 "}" & vbNewLine & vbNewLine & _
                                 IIf(GenerateXmlComments, _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_OPS_INEQUALITY_XML, "", False), _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_OPS_INEQUALITY_STD, False)) & _
                                 "public static bool operator != (" & m_sClassName & " " & sVar1 & ", " & m_sClassName & " " & sVar2 & ")" & vbNewLine & _
                                 "{" & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_OPS_RETINEQUALS, False) & _
                                 "return !(" & sVar1 & " == " & sVar2 & ");" & vbNewLine & _
                                 "}" & vbNewLine

        End Function

        ' Function only creates code; the caller has to take care of applying code to the document.
        Private Function GetHashingCode(ByVal GenerateXmlComments As Boolean) As String

            GetHashingCode = ""

            If Not bOverrideHash Then Exit Function

            GetHashingCode = Environment.NewLine & _
                             IIf(GenerateXmlComments, _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_HASHING_XML, "", False), _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_HASHING_STD, False)) & _
                             "public override int GetHashCode()" & vbNewLine & _
                             "{" & vbNewLine & _
                             SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_HASHING_TODO, False) & vbNewLine & _
                             GetHashingCodeSuggested() & vbNewLine & _
                             "}" & vbNewLine

        End Function

        ''' <summary>
        ''' The fallback returns base.GetHashCode() for reference types and 0 otherwise. With fields
        ''' a and b the result is a try block returning a.GetHashCode() ^ b.GetHashCode() and a
        ''' catch returning the fallback, which covers a null field throwing at run time; with no
        ''' fields, or when building the list throws, the fallback alone is the body.
        ''' </summary>
        Private Function GetHashingCodeSuggested() As String
            Dim lIndex1, lCount1 As Integer
            Dim strResult As String = ""
            Dim sVar As String = ""
            Dim sCodeFinally As String = ""

            GetHashingCodeSuggested = ""

            If bRefType Then
                sCodeFinally = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_DEFAULT, False) & "return base.GetHashCode();"
            Else
                sCodeFinally = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_DEFAULT, False) & "return 0;"
            End If

            Try
                strResult = ""
                lCount1 = mm_colVarNames.Count
                If lCount1 > 0 Then
                    For lIndex1 = 1 To lCount1
                        sVar = mm_colVarNames.Item(lIndex1)
                        If strResult.Length = 0 Then
                            strResult &= sVar & ".GetHashCode()"
                        Else
                            strResult &= " ^ " & sVar & ".GetHashCode()"
                        End If
                    Next lIndex1

                    ' Add exception handling code
                    strResult = "try" & vbNewLine & _
                                "{" & vbNewLine & _
                                "return " & strResult & ";" & vbNewLine & _
                                "}" & vbNewLine & _
                                "catch" & vbNewLine & _
                                "{" & vbNewLine & _
                                sCodeFinally & vbNewLine & _
                                "}"
                End If

            Catch
                strResult = ""
            End Try

            If strResult.Length = 0 Then
                strResult = sCodeFinally
            End If

            GetHashingCodeSuggested = strResult & vbNewLine

        End Function

        ' Function only creates code; the caller has to take care of applying code to the document.
        Private Function GetCloneCode(ByVal GenerateXmlComments As Boolean) As String

            ' Clone is emitted as an explicit ICloneable implementation, reachable only through
            ' the interface. A shallow selection returns MemberwiseClone; any other selection
            ' takes the deep path.
            GetCloneCode = ""

            If Not bClone Then Exit Function

            GetCloneCode = Environment.NewLine & _
                           IIf(GenerateXmlComments, _
                               SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_CLONE_XML_SUMMARY, IIf(bShallow, S_CLONE_XML_REMARKS_SHALLOW, S_CLONE_XML_REMARKS_DEEP), False), _
                               SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(IIf(bShallow, S_CLONE_STD_SHALLOW, S_CLONE_STD_DEEP), False)) & _
                           "object ICloneable.Clone()" & vbNewLine & _
                           "{" & vbNewLine

            If bShallow Then
                GetCloneCode &= SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_CLONE_CODE, False) & _
                                "return MemberwiseClone();" & vbNewLine
            Else
                ' Create appropriate cloning code (the message if needed should be added by this function too)
                GetCloneCode &= GetDeepCloneCode(bProvide, GenerateXmlComments) & vbNewLine
            End If

            GetCloneCode &= "}" & vbNewLine

        End Function

        ''' <summary>
        ''' With ProvideCode the type is first marked Serializable through the code model, because
        ''' BinaryFormatter refuses types without that attribute. The generated code serializes into
        ''' a MemoryStream, seeks back to 0 because Serialize leaves the position at the end,
        ''' deserializes the copy, closes the stream and returns it. Without ProvideCode an empty
        ''' string comes back and the Clone body gets no statements.
        ''' </summary>
        Private Function GetDeepCloneCode(ByVal ProvideCode As Boolean, ByVal GenerateXmlComments As Boolean) As String

            Dim sVarMemoryStream, sVarBinaryFormatter As String ' Names of local variables (could be augmented to something like FindNonDuplicate()
            Dim sVarClone As String

            sVarMemoryStream = "" : sVarBinaryFormatter = "" : sVarClone = ""

            sVarMemoryStream = "memoryStreamBuffer" : sVarBinaryFormatter = "binaryFormatterSerializer" : sVarClone = "itemClone"

            ' Deep cloning code
            If ProvideCode Then

                If Not Globals_Local.TypeHasAttribute(mm_Codetype, "Serializable") Then
                    mm_Codetype.AddAttribute("Serializable", "")
                End If

                GetDeepCloneCode = "System.IO.MemoryStream " & sVarMemoryStream & " = new System.IO.MemoryStream();" & vbNewLine & _
                                    "System.Runtime.Serialization.Formatters.Binary.BinaryFormatter " & sVarBinaryFormatter & " = " & vbNewLine & _
                                    "    new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter(" & vbNewLine & _
                                    "        null, " & vbNewLine & _
                                    "        new System.Runtime.Serialization.StreamingContext(" & vbNewLine & _
                                    "            System.Runtime.Serialization.StreamingContextStates.Clone));" & vbNewLine & _
                                    "object " & sVarClone & ";" & vbNewLine & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_DEEPCLONE_SERIALIZE, False) & _
                                    sVarBinaryFormatter & ".Serialize(" & sVarMemoryStream & ", this);" & vbNewLine & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_DEEPCLONE_MOVEPOINTER, False) & _
                                    sVarMemoryStream & ".Seek(0, System.IO.SeekOrigin.Begin);" & vbNewLine & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_DEEPCLONE_DESERIALIZE, False) & _
                                    sVarClone & " = " & sVarBinaryFormatter & ".Deserialize(" & sVarMemoryStream & ");" & vbNewLine & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_DEEPCLONE_RELEASE, False) & _
                                    sVarMemoryStream & ".Close();" & vbNewLine & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_DEEPCLONE_RETURN, False) & _
                                    "return " & sVarClone & ";"

            Else    ' No code to be generated
                GetDeepCloneCode = ""
            End If

        End Function


        ''' <summary>
        ''' Starts a new collection on each call and walks Members with 1-based indexes, keeping
        ''' only variable elements that are not constants, so methods, properties and constants are
        ''' skipped. Every such field name is added in member order. A type with no members leaves
        ''' the collection empty, and the Equals and hashing builders then emit their no-field
        ''' forms.
        ''' </summary>
        Private Sub GetVarNamesCollection()

            Dim lIndex, lCount As Integer
            Dim objCodeElement As EnvDTE.CodeElement
            Dim objCodeVariable As EnvDTE.CodeVariable
            Dim bIgnore As Boolean

            mm_colVarNames = New Collection
            lCount = mm_Codetype.Members.Count
            If lCount = 0 Then Exit Sub

            For lIndex = 1 To lCount
                objCodeElement = mm_Codetype.Members.Item(lIndex)
                If (objCodeElement.Kind = EnvDTE.vsCMElement.vsCMElementVariable) Then
                    objCodeVariable = objCodeElement
                    If Not objCodeVariable.IsConstant Then

                        bIgnore = False

                        Try
                            Dim objTypeVic As EnvDTE.CodeType = objCodeVariable.Type.CodeType
                            If objTypeVic.Name.Length > 2 AndAlso objTypeVic.Name.StartsWith("I") AndAlso objTypeVic.Name.Substring(1, 1) = objTypeVic.Name.Substring(1, 1).ToUpper Then
                                ' If it's an interface declaration (IInterface), do nothing
                            End If

                        Catch
                            ' objCodeVariable.Type.CodeType will throw and we have to catch this here...
                            bIgnore = False
                        End Try

                        If bIgnore = False Then
                            mm_colVarNames.Add(objCodeVariable.Name)
                        End If

                    End If
                End If
            Next lIndex

        End Sub

    End Class

    '****************************************************************************************************************
    '{ class CGenerateVBCode
    '-----------------  These nested classes encapsulate the insertion logic  ----------------
    Private Class CGenerateVBCode

        ' Module members
        Private mm_CodeType As EnvDTE.CodeType ' Type in which code is to be inserted
        ''' <summary>
        ''' Unlike the C# generator, the class name is taken from the code type inside the
        ''' constructor rather than passed in, and no indent string is kept.
        ''' </summary>
        Private m_sClassName As String = ""
        Private bOverrideEquals, bValueType, bRefType, bBaseFirst, bOverrideOps, bOverrideHash As Boolean
        Private bClone, bShallow, bDeep, bProvide As Boolean

        ''' <summary>
        ''' Filled by GetVarNamesCollection at the start of GetCode and read by the field-comparison
        ''' and hashing builders; Shutdown releases it.
        ''' </summary>
        Private mm_colVarNames As Collection ' Class member variables

        ' Constructor / init
        '-------------------------------
        Public Sub New(ByVal oCodeType As EnvDTE.CodeType, _
                       ByVal OverrideEquals As Boolean, _
                       ByVal ValueType As Boolean, ByVal RefType As Boolean, _
                       ByVal BaseFirst As Boolean, ByVal OverrideOps As Boolean, _
                       ByVal OverrideHash As Boolean, _
                       ByVal Cloone As Boolean, ByVal Shallow As Boolean, ByVal Deep As Boolean, _
                       ByVal Provide As Boolean)

            mm_CodeType = oCodeType
            m_sClassName = mm_CodeType.Name

            bOverrideEquals = OverrideEquals
            bValueType = ValueType : bRefType = RefType : bBaseFirst = BaseFirst
            bOverrideOps = OverrideOps : bOverrideHash = OverrideHash

            bClone = Cloone
            bShallow = Shallow : bDeep = Deep : bProvide = Provide

        End Sub

        ' Other methods
        '-------------------------------
        Public Sub Shutdown()

            mm_colVarNames = Nothing

        End Sub
        '-------------------------------
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String

            ' The field list is built first because every section reads it; the member order
            ' matches the C# generator: Equals, operators, GetHashCode, Clone.
            GetVarNamesCollection()

            ' Generate whatever code is required for the current class.
            GetCode = GetEqualsCode(GenerateXmlComments) & _
                      GetOverloadOpsCode(GenerateXmlComments) & _
                      GetHashingCode(GenerateXmlComments) & _
                      GetCloneCode(GenerateXmlComments)

            If EncloseInRegion Then
                ' The region is applied with an empty indent. This generator never touches the
                ' interface list, because GenerateCode itself inserts the Implements
                ' System.ICloneable line for VB.
                GetCode = Globals_Local.ApplyRegion(GetCode, "Common object operations", SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltVBasic, "")
            End If

            GetCode &= Environment.NewLine

        End Function

        ' Function only creates code; the caller has to take care of applying code to the document.
        Private Function GetEqualsCode(ByVal GenerateXmlComments As Boolean) As String
            Dim sVarOther As String = ""
            Dim sVarOtherStrong As String = ""

            sVarOther = "objectToCompareWith"
            sVarOtherStrong = "stronglytypedToCompareWith"

            If Not bOverrideEquals Then GetEqualsCode = "" : Exit Function

            GetEqualsCode = ""
            GetEqualsCode &= Environment.NewLine & IIf(GenerateXmlComments, _
                                                       SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_EQUALS_XML, "", True), _
                                                       SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_STD, True))
            ' Both Equals methods are declared Overloads because they share the name; the Object
            ' overload rejects other types with TypeOf, then DirectCasts and calls the strongly
            ' typed overload that holds the field comparisons.
            If bValueType Then

                GetEqualsCode &= "Public Overloads Overrides Function Equals (ByVal " & sVarOther & " as Object) as Boolean" & vbNewLine & vbNewLine & _
                                 "If Not (TypeOf " & sVarOther & " Is " & m_sClassName & ") Then Return False" & vbNewLine & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_STD_CODE, True) & _
                                 "Return Me.Equals(DirectCast(" & sVarOther & ", " & m_sClassName & "))" & vbNewLine & vbNewLine & _
                                 "End Function" & vbNewLine & vbNewLine & _
                                 IIf(GenerateXmlComments, _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_EQUALS_XML_STRONG, "", True), _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_XML_STRONG, True)) & _
                                 "Public Overloads Function Equals(ByVal " & sVarOtherStrong & " as " & m_sClassName & ") as Boolean" & vbNewLine & vbNewLine & _
                                 GetEqualsCodeForAllFields(sVarOtherStrong, sVarOther, True) & _
                                 "Return True" & vbNewLine & vbNewLine & _
                                 "End Function" & vbNewLine

            ElseIf bRefType Then

                ' Same order as the C# form: the optional MyBase call, the Nothing test, then the
                ' type test, where "Is" compares the two Type objects by reference, so only an
                ' exact runtime type match continues to the field comparisons and their
                ' DirectCast.
                GetEqualsCode &= "Public Overloads Overrides Function Equals (ByVal " & sVarOther & " as Object) as Boolean" & vbNewLine & vbNewLine & _
                                  IIf(bBaseFirst, SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_BASE, True) & _
                                                  "If Not MyBase.Equals(" & sVarOther & ") Then Return False" & vbNewLine & vbNewLine, _
                                                  "") & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_NULL_VB.Replace("other", sVarOther), True) & _
                                 "If " & sVarOther & " Is Nothing Then Return False" & vbNewLine & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_DIFFTYPES, True) & _
                                 "If Not (" & sVarOther & ".GetType() is Me.GetType()) Then Return False" & vbNewLine & vbNewLine & _
                                 GetEqualsCodeForAllFields(sVarOtherStrong, sVarOther, False) & _
                                 "Return True" & vbNewLine & vbNewLine & _
                                 "End Function" & vbNewLine

            End If

        End Function

        Private Function GetEqualsCodeForAllFields(ByVal sVarOtherStrong As String, _
                                                   ByVal sVarOther As String, _
                                                   ByVal bIsValueType As Boolean) As String

            ' For each member variable returns a code fragment comparing it with the corresponding (class name-typed) variable
            ' in an another object. If the class member code is not accessible (for instance, it's only declared and defined in another
            ' module), then the function comes up with a TODO message in comments.

            Dim lIndex1, lCount1 As Integer
            Dim strResult As String = ""
            Dim sVar As String = ""

            Try
                strResult = ""
                lCount1 = mm_colVarNames.Count
                If lCount1 > 0 Then
                    For lIndex1 = 1 To lCount1
                        sVar = mm_colVarNames.Item(lIndex1)
                        strResult &= GetEqualsCodeForAField(sVar, sVarOtherStrong) & vbNewLine
                    Next lIndex1

                    If bIsValueType Then
                        strResult = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_PARTICULAR, True) & vbNewLine & _
                                    strResult

                    Else
                        strResult = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_PARTICULAR, True) & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_GET_STYPED_VAR, True) & "Dim " & sVarOtherStrong & _
                                    " As " & m_sClassName & " = DirectCast(" & sVarOther & ", " & m_sClassName & ")" & vbNewLine & vbNewLine & _
                                    strResult

                    End If

                Else
                    strResult = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_AREEQUALS, True) & vbNewLine
                End If

            Catch
                strResult = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_TODO_VB, True).Replace("replthis", sVarOtherStrong)
            End Try

            GetEqualsCodeForAllFields = strResult

        End Function

        Private Function GetEqualsCodeForAField(ByVal sVarName As String, ByVal sVarOtherStrong As String) As String
            
            ' AndAlso stops before GetType when the field is Nothing; a non-null value-type field
            ' then uses its own Equals, and every other case goes through Object.Equals, which
            ' handles Nothing on either side.
            Dim sCurrentCodeSnippet As String = "' Test {FieldName}" & vbNewLine & _
                                                "If Not (CObj({FieldName}) Is Nothing) AndAlso {FieldName}.GetType().IsValueType Then" & vbNewLine & _
                                                "If Not (Me.{FieldName}.Equals({OtherObject}.{FieldName})) Then Return False" & vbNewLine & _
                                                "Else" & vbNewLine & _
                                                "If Not (Object.Equals(Me.{FieldName}, {OtherObject}.{FieldName})) Then Return False" & vbNewLine & _
                                                "End If" & vbNewLine

            GetEqualsCodeForAField = sCurrentCodeSnippet.Replace("{FieldName}", sVarName).Replace("{OtherObject}", sVarOtherStrong)

        End Function

        ' Function only creates code; the caller has to take care of applying code to the document.
        Private Function GetOverloadOpsCode(ByVal GenerateXmlComments As Boolean) As String
            ' VB requires = and <> to be declared as a pair, and both come out together as Shared
            ' operators, only for reference types with the option on. The Is Nothing tests do not
            ' call the overloaded =, so neither operator recurses; <> returns the negation of =.
            Dim sVar1, sVar2 As String

            sVar1 = "" : sVar2 = ""

            sVar1 = "item1" : sVar2 = "item2"

            GetOverloadOpsCode = ""

            If Not (bRefType And bOverrideOps) Then Exit Function

            GetOverloadOpsCode = Environment.NewLine & _
                                 IIf(GenerateXmlComments, _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_OPS_EQUALITY_XML.Replace("==", "="), "", True), _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_OPS_EQUALITY_STD.Replace("==", "="), True)) & _
                                 "Public Shared Operator = (" & sVar1 & " As " & m_sClassName & ", " & sVar2 & " As " & m_sClassName & ") As Boolean" & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_BOTH_NULL_CSHARP, True) & _
                                 "If ((" & sVar1 & " Is Nothing) And (" & sVar2 & " Is Nothing)) Then Return True" & vbNewLine & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_NULL_CSHARP.Replace("other", sVar1), True) & _
                                 "If (" & sVar1 & " Is Nothing) Then Return False" & vbNewLine & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_OPS_RETEQUALS, True) & _
                                 "Return " & sVar1 & ".Equals(" & sVar2 & ")" & vbNewLine & _
                                 "End Operator" & vbNewLine & vbNewLine & _
                                 IIf(GenerateXmlComments, _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_OPS_INEQUALITY_XML.Replace("!=", "<>"), "", True), _
                                     SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_OPS_INEQUALITY_STD.Replace("!=", "<>"), True)) & _
                                 "Public Shared Operator <> (" & sVar1 & " As " & m_sClassName & ", " & sVar2 & " As " & m_sClassName & ") As Boolean" & vbNewLine & _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_OPS_RETINEQUALS.Replace("==", "="), True) & _
                                 "Return NOT (" & sVar1 & " = " & sVar2 & ")" & vbNewLine & _
                                 "End Operator" & vbNewLine

        End Function

        ' Function only creates code; the caller has to take care of applying code to the document.
        Private Function GetHashingCode(ByVal GenerateXmlComments As Boolean) As String

            GetHashingCode = ""

            If Not bOverrideHash Then Exit Function

            GetHashingCode = Environment.NewLine & _
                             IIf(GenerateXmlComments, _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_HASHING_XML, "", True), _
                                 SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_HASHING_STD, True)) & _
                             "Public Overrides Function GetHashCode() as Integer" & vbNewLine & vbNewLine & _
                             SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_HASHING_TODO, True) & vbNewLine & _
                             GetHashingCodeSuggested() & vbNewLine & vbNewLine & _
                             "End Function" & vbNewLine

        End Function

        ''' <summary>
        ''' Same scheme as the C# builder with VB syntax: fields a and b give a Try returning
        ''' a.GetHashCode() Xor b.GetHashCode() and a Catch with the fallback, MyBase.GetHashCode()
        ''' for reference types or 0 otherwise; with no fields, or when building the list throws,
        ''' the fallback alone is returned.
        ''' </summary>
        Private Function GetHashingCodeSuggested() As String
            Dim lIndex1, lCount1 As Integer
            Dim strResult As String = ""
            Dim sVar As String = ""
            Dim sCodeFinally As String = ""

            GetHashingCodeSuggested = ""

            If bRefType Then
                sCodeFinally = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_DEFAULT, True) & "Return MyBase.GetHashCode()"
            Else
                sCodeFinally = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_EQUALS_DEFAULT, True) & "Return 0"
            End If

            Try
                strResult = ""
                lCount1 = mm_colVarNames.Count
                If lCount1 > 0 Then
                    For lIndex1 = 1 To lCount1
                        sVar = mm_colVarNames.Item(lIndex1)
                        If strResult.Length = 0 Then
                            strResult &= sVar & ".GetHashCode()"
                        Else
                            strResult &= " Xor " & sVar & ".GetHashCode()"
                        End If
                    Next lIndex1

                    ' Add exception handling code
                    strResult = "Try" & vbNewLine & _
                                "Return " & strResult & vbNewLine & _
                                "Catch" & vbNewLine & _
                                sCodeFinally & vbNewLine & _
                                "End Try"
                End If

            Catch
                strResult = ""
            End Try

            If strResult.Length = 0 Then
                strResult = sCodeFinally
            End If

            GetHashingCodeSuggested = strResult & vbNewLine

        End Function

        ' Function only creates code; the caller has to take care of applying code to the document.
        Private Function GetCloneCode(ByVal GenerateXmlComments As Boolean) As String

            GetCloneCode = ""

            If Not bClone Then Exit Function

            ' Clone is a Public function bound through Implements ICloneable.Clone, which compiles
            ' only because GenerateCode inserts the Implements line when the type lacks the
            ' interface.
            GetCloneCode &= Environment.NewLine & IIf(GenerateXmlComments, _
                                                      SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment(S_CLONE_XML_SUMMARY, IIf(bShallow, S_CLONE_XML_REMARKS_SHALLOW, S_CLONE_XML_REMARKS_DEEP), True), _
                                                      SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(IIf(bShallow, S_CLONE_STD_SHALLOW, S_CLONE_STD_DEEP), True)) & _
                             "Public Function Clone() as Object Implements ICloneable.Clone" & vbNewLine & vbNewLine

            If bShallow Then
                GetCloneCode &= SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_CLONE_CODE, True) & _
                                "Return MemberwiseClone()" & vbNewLine

            Else
                ' Create code
                GetCloneCode &= GetDeepCloneCode(bProvide, GenerateXmlComments) & vbNewLine

            End If

            GetCloneCode &= vbNewLine & "End Function" & vbNewLine

        End Function

        ''' <summary>
        ''' With ProvideCode the type gets the Serializable attribute through the code model if
        ''' missing, and the generated statements serialize Me into a MemoryStream, seek to 0,
        ''' deserialize the copy, close the stream and return it; without ProvideCode an empty
        ''' string is returned.
        ''' </summary>
        Private Function GetDeepCloneCode(ByVal ProvideCode As Boolean, ByVal GenerateXmlComments As Boolean) As String

            Dim sVarMemoryStream, sVarBinaryFormatter As String ' Names of local variables (could be augmented to something like FindNonDuplicate()
            Dim sVarClone As String

            sVarMemoryStream = "" : sVarBinaryFormatter = "" : sVarClone = ""

            sVarMemoryStream = "memoryStreamBuffer" : sVarBinaryFormatter = "binaryFormatterSerializer" : sVarClone = "itemClone"

            ' Deep cloning code
            If ProvideCode Then

                If Not Globals_Local.TypeHasAttribute(mm_CodeType, "Serializable") Then
                    mm_CodeType.AddAttribute("Serializable", "")
                End If

                GetDeepCloneCode = "Dim " & sVarMemoryStream & " As New System.IO.MemoryStream()" & vbNewLine & _
                                    "Dim " & sVarBinaryFormatter & " As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter( _" & vbNewLine & _
                                    "    Nothing, _" & vbNewLine & _
                                    "    New System.Runtime.Serialization.StreamingContext( _" & vbNewLine & _
                                    "        System.Runtime.Serialization.StreamingContextStates.Clone))" & vbNewLine & _
                                    "Dim " & sVarClone & " As Object" & vbNewLine & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_DEEPCLONE_SERIALIZE, True) & _
                                    sVarBinaryFormatter & ".Serialize(" & sVarMemoryStream & ", Me)" & vbNewLine & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_DEEPCLONE_MOVEPOINTER, True) & _
                                    sVarMemoryStream & ".Seek(0, System.IO.SeekOrigin.Begin)" & vbNewLine & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_DEEPCLONE_DESERIALIZE, True) & _
                                    sVarClone & " = " & _
                                    sVarBinaryFormatter & ".Deserialize(" & sVarMemoryStream & ")" & vbNewLine & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_DEEPCLONE_RELEASE, True) & _
                                    sVarMemoryStream & ".Close()" & vbNewLine & vbNewLine & _
                                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStdComment(S_DEEPCLONE_RETURN, True) & _
                                    "Return " & sVarClone

            Else    ' No code to be generated
                GetDeepCloneCode = ""
            End If

        End Function

        ''' <summary>
        ''' Identical field selection to the C# generator: a fresh collection per call, holding
        ''' every non-constant variable member's name in member order, and an empty collection when
        ''' the type has no members.
        ''' </summary>
        Private Sub GetVarNamesCollection()

            Dim lIndex, lCount As Integer
            Dim objCodeElement As EnvDTE.CodeElement
            Dim objCodeVariable As EnvDTE.CodeVariable
            Dim bIgnore As Boolean

            mm_colVarNames = New Collection
            lCount = mm_CodeType.Members.Count
            If lCount = 0 Then Exit Sub

            For lIndex = 1 To lCount
                objCodeElement = mm_CodeType.Members.Item(lIndex)
                If (objCodeElement.Kind = EnvDTE.vsCMElement.vsCMElementVariable) Then
                    objCodeVariable = objCodeElement
                    If Not objCodeVariable.IsConstant Then

                        bIgnore = False

                        Try
                            Dim objTypeVic As EnvDTE.CodeType = objCodeVariable.Type.CodeType
                            If objTypeVic.Name.Length > 2 AndAlso objTypeVic.Name.StartsWith("I") AndAlso objTypeVic.Name.Substring(1, 1) = objTypeVic.Name.Substring(1, 1).ToUpper Then
                                ' If it's an interface declaration (IInterface), do nothing
                            End If

                        Catch
                            ' objCodeVariable.Type.CodeType will throw and we have to catch this here...
                            bIgnore = False
                        End Try

                        If bIgnore = False Then
                            mm_colVarNames.Add(objCodeVariable.Name)
                        End If


                    End If
                End If
            Next lIndex

        End Sub

    End Class
    '-----------------  -----------------------------------------------------  ----------------

End Class
