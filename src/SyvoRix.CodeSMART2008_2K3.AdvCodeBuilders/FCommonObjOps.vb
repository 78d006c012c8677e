' Shows a modal dialog that collects options for generating Equals, GetHashCode, C# equality
' operators and ICloneable.Clone members, then inserts the generated source into the type at the
' editor's insertion point. Init must run first: it stores the automation objects, builds the
' shared naming-standards object, restores the last-used choices from per-user settings and
' rejects unsuitable target types. GenerateCode then shows the dialog and waits for it to close.
' If the user confirms, it saves the choices and passes the checked options to one of two nested
' generator classes, one for C# and one for Visual Basic. The generators build text by string
' concatenation from the target type's non-constant fields and read names through the shared
' m_oStdNames. The text is inserted before the end of the type body inside one undo context, and
' focus and hover handlers keep a hint label in step with the control under the caret or pointer.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Timers
Imports EnvDTE
Imports DAO
Imports SolvaRen
Imports AxCsNamingStandardsNet2K3
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards

Friend Class FCommonObjOps

#Region "Class data"

    ''' <summary>
    ''' Registry subkey used both when Init reads the saved choices and when SaveControlsStatus
    ''' writes them, so the key names used in those two methods must stay identical for settings to
    ''' round-trip.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CommonObjectOperations"
    Private Const S_CONSTR_DESER As String = "Deserialization constructor"
    ''' <summary>
    ''' Each generated member has an XML-doc variant and a plain-comment variant of its heading
    ''' text, and the generators choose between them with IIf on the GenerateXmlComments flag.
    ''' </summary>
    Private Const S_EQUALS_XML As String = "Overrides System.Object's virtual 'Equals' method"

    Private Const S_EQUALS_STD As String = "Override System.Object's virtual 'Equals' method"
    ''' <summary>
    ''' Heading placed above the line through which the object-typed Equals of a value type hands
    ''' off to the strongly-typed overload.
    ''' </summary>
    Private Const S_EQUALS_STD_CODE As String = "Call our strongly-typed version of 'Equals'"
    Private Const S_EQUALS_XML_STRONG As String = _
        "Strongly-typed version of Equals which should compare every field of the class"
    ''' <summary>
    ''' Emitted in place of per-field comparisons only when enumerating the fields throws; the word
    ''' replthis is a placeholder that GetEqualsCodeForAllFields replaces with the naming-standard
    ''' name of the strongly-typed variable.
    ''' </summary>
    Private Const S_EQUALS_TODO_CSHARP As String = "TODO: Here you should compare each field " & _
        "according to the field type, like this:" & vbCrLf & _
        "      - for reference type fields: " & _
        "if ( !Object.Equals(this.[FieldNameHere], replthis.[FieldNameHere])) return false;" & vbCrLf & _
        "      - for value type fields:     " & _
        "if ( !this.[FieldNameHere].Equals(replthis.[FieldNameHere])) return false;"
    Private Const S_EQUALS_TODO_VB As String = "TODO: Here you should compare each field " & _
        "according to the field type, like this:" & vbCrLf & _
        "      for reference type fields: " & _
        "If Not Object.Equals(Me.[FieldNameHere], replthis.[FieldNameHere]) Then Return False" & vbCrLf & _
        "      for value type fields:     " & _
        "If Not Me.[FieldNameHere].Equals(replthis.[FieldNameHere]) Then Return False"
    ''' <summary>
    ''' Emitted only when the base-first option reaches the generator, that is, when the checkbox is
    ''' both checked and enabled for a reference type.
    ''' </summary>
    Private Const S_EQUALS_BASE As String = _
        "If the base type compares its fields and returns false, then the objects can't be equal" & vbCrLf & _
        "This should not rely on Object.Equals (otherwise, equality will be signaled in case of objects identity only)."
    ''' <summary>
    ''' The generators substitute the actual parameter name for the word "other" with
    ''' String.Replace; for example, with the standard name obj the emitted comment reads "if the
    ''' obj object is null".
    ''' </summary>
    Private Const S_EQUALS_NULL_CSHARP As String = _
        "Since this instance isn't null, if the other object is null then they're not equal"
    ''' <summary>
    ''' Used only inside the generated C# == operator, before the check that returns true when both
    ''' operands are null.
    ''' </summary>
    Private Const S_EQUALS_BOTH_NULL_CSHARP As String = _
        "If both instances are null, consider them equal"
    Private Const S_EQUALS_NULL_VB As String = _
        "Since this instance isn't nothing, if the other object is null then they're not equal"
    Private Const S_EQUALS_DIFFTYPES As String = _
        "If the objects are of different types then they can't be equal"
    Private Const S_EQUALS_PARTICULAR As String = _
        "From now on we will look for issues particular to this type"
    Private Const S_EQUALS_AREEQUALS As String = _
        "The objects are equal (no other information to compare)"
    ''' <summary>
    ''' Prefixes the fallback return in the generated GetHashCode, which is base.GetHashCode() for
    ''' reference types and 0 for value types.
    ''' </summary>
    Private Const S_EQUALS_DEFAULT As String = _
        "TODO: The following is just a suggestion and should be changed if necessary"

    Private Const S_HASHING_XML As String = "Overrides System.Object's GetHashCode method"
    Private Const S_HASHING_STD As String = "Override System.Object's GetHashCode method"
    ''' <summary>
    ''' Heading for the generated GetHashCode body; it sits above the suggested XOR-of-fields code
    ''' built by GetHashingCodeSuggested.
    ''' </summary>
    Private Const S_HASHING_TODO As String = "TODO: Provide here an algorithm to compute " & _
        "the hash value for the object" & vbCrLf & _
        "Please note that equal objects should have the same hash value"

    ''' <summary>
    ''' Clone headings come in pairs selected by bShallow: when shallow is not chosen the deep
    ''' wording is used, even when no deep-cloning code is generated.
    ''' </summary>
    Private Const S_CLONE_XML_SUMMARY As String = "Inherited from the ICloneable interface"
    Private Const S_CLONE_XML_REMARKS_DEEP As String = "Supports deep cloning"
    Private Const S_CLONE_XML_REMARKS_SHALLOW As String = "Supports only shallow cloning"
    Private Const S_CLONE_STD_DEEP As String = "Inherited from the ICloneable interface, supports deep cloning"
    Private Const S_CLONE_STD_SHALLOW As String = "Inherited from the ICloneable interface, supports only shallow cloning"

    ''' <summary>
    ''' Heading above the single return MemberwiseClone line emitted for shallow cloning.
    ''' </summary>
    Private Const S_CLONE_CODE As String = "Pass it on to System.Object's MemberwiseClone"

    ''' <summary>
    ''' These five headings label the generated deep-clone steps in their required order: serialize,
    ''' rewind the stream, deserialize, close the stream, return the copy.
    ''' </summary>
    Private Const S_DEEPCLONE_SERIALIZE As String = "Serialize the object into the memory stream"
    Private Const S_DEEPCLONE_MOVEPOINTER As String = _
        "Move the stream pointer to the beginning of the memory stream"
    Private Const S_DEEPCLONE_DESERIALIZE As String = _
        "Get the serialized object from the memory stream"
    Private Const S_DEEPCLONE_RELEASE As String = "Release the memory stream"
    Private Const S_DEEPCLONE_RETURN As String = "Return the deeply cloned object"

    ''' <summary>
    ''' Operator headings are used only by the C# generator; the Visual Basic generator never emits
    ''' operator overloads.
    ''' </summary>
    Private Const S_OPS_EQUALITY_XML As String = "Overrides the equality (==) operator"
    Private Const S_OPS_INEQUALITY_XML As String = "Overrides the inequality (!=) operator"
    Private Const S_OPS_EQUALITY_STD As String = "Override the equality (==) operator"
    Private Const S_OPS_INEQUALITY_STD As String = "Override the inequality (!=) operator"
    ''' <summary>
    ''' Emitted after the generated null checks, at the point where the first operand is known to be
    ''' non-null and can safely receive a call to Equals.
    ''' </summary>
    Private Const S_OPS_RETEQUALS As String = _
        "Now we know the first object isn't null, so call its 'Equals' method"
    Private Const S_OPS_RETINEQUALS As String = _
        "Simply negate the equality (==) operator"
    Private Const S_OPS_NULL As String = _
        "If one object is null, then the objects can't be equal"

    ''' <summary>
    ''' Automation root used for the active document, the undo context, form position storage and
    ''' the naming-standards objects.
    ''' </summary>
    Private m_dteMain As DTE
    Private m_addinMain As AddIn
    ''' <summary>
    ''' Per-user settings store; Init reads the dialog choices from it, SaveControlsStatus writes
    ''' them back and FormRestore persists the window position through it.
    ''' </summary>
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Private m_oAppSettings_HKLM As SolvaRen.CAppSettings
    Private m_oFormRestore As FormRestore
    ''' <summary>
    ''' Shared fields, so each Init call overwrites them for every instance; they are passed on to
    ''' CNameBuilder and to the standards manager dialog.
    ''' </summary>
    Private Shared m_DBPers As Database
    Private Shared m_DBTeam As Database
    Private Shared m_Workspace As Workspace
    ''' <summary>
    ''' Text document of the active editor window; GenerateCode uses its selection to move the caret
    ''' to the inserted code.
    ''' </summary>
    Private m_TextDoc As TextDocument
    ''' <summary>
    ''' Target type found at the insertion point; assigned only when Init succeeds, and every
    ''' generation step reads it.
    ''' </summary>
    Private m_CodeType As CodeType
    ''' <summary>
    ''' Set True only by the Insert button; it starts False, so closing the window any other way
    ''' makes GenerateCode stop without inserting.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Counter passed in by the caller; when it is greater than zero, the Insert button shows a
    ''' warning before proceeding.
    ''' </summary>
    Private m_iTimes As Integer
    Private m_eLanguageType As ELanguageType
    ''' <summary>
    ''' Created together with the form and used for the help system, which Init initializes before
    ''' the Help button can be pressed.
    ''' </summary>
    Private m_oSupp As SolvaRen.CSuppGlobal = New SolvaRen.CSuppGlobalClass
    ''' <summary>
    ''' True when the target type derives directly from Object; it keeps the base-first Equals
    ''' option disabled, since the emitted base call would then go to Object.Equals.
    ''' </summary>
    Private m_bBaseTypeIsObject As Boolean
    ''' <summary>
    ''' Shared naming-standards builder; the nested generator classes read it directly, so it must
    ''' have been created by Init before any GetCode call.
    ''' </summary>
    Private Shared m_oStdNames As CNameBuilder

#End Region

#Region "Initialization and code generation methods"

    ''' <summary>
    ''' Only builds the designer controls; all state the dialog depends on is supplied later through
    ''' Init.
    ''' </summary>
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Returns True only when an insertion point is found and its type is neither an enum nor a
    ''' module; when CheckInsertionPoint fails nothing is assigned and the function keeps its
    ''' default False. On success it also fixes the value/reference radio choice from the actual
    ''' type kind and restores the saved window position.
    ''' </summary>
    Public Function Init(ByVal DteObject As DTE, _
                         ByVal AddinObject As AddIn, _
                         ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
                         ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, _
                         ByVal oDBPers As Database, _
                         ByVal oDBTeam As Database, _
                         ByVal oWorkspace As Workspace, _
                         ByVal iTimes As Integer) As Boolean

        Dim oCodeNamespace As CodeNamespace
        Dim oCodeType As CodeType
        Dim eRetVal As vsCMElement

        m_iTimes = iTimes

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_DBPers = oDBPers
        m_DBTeam = oDBTeam
        m_Workspace = oWorkspace
        ' A new builder replaces the shared one on every Init, initialized with the same
        ' automation, settings and database objects as this form.
        m_oStdNames = New CNameBuilder
        m_oStdNames.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, oDBPers, oDBTeam, oWorkspace)

        m_oSupp.InitHtmlHelp()

        ' Each read falls back to 1 when nothing is stored, so a first run starts with every
        ' option checked; with Option Strict Off the stored number converts implicitly to Boolean,
        ' any nonzero value giving True.
        With m_oAppSettings_HKCU

            ckbOverrideEquals.Checked = .GetSetting(S_REG_KEY, "Override Equals method", 1)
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

        ' On success the type at the caret is taken from oCodeType; the remaining arguments are
        ' flags whose meaning lies in CheckInsertionPoint.
        If Globals_Local.CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, _
                               oCodeNamespace, True, True, False) Then
            ' Enums and modules are refused with a message box, and the False result tells the
            ' caller not to go on to GenerateCode.
            eRetVal = oCodeType.Kind
            ' If it's an enum or a module, refuse the insertion
            If eRetVal = vsCMElement.vsCMElementEnum OrElse _
               eRetVal = vsCMElement.vsCMElementModule Then
                MsgBox("Cannot insert the requested code here. " & _
                       "Not a valid insertion location.", MsgBoxStyle.OkOnly + _
                       MsgBoxStyle.Exclamation, "CodeSMART")
                Init = False
                Exit Function
            End If
            ' The real type kind overrides the restored radio choice: a class forces reference
            ' semantics and a struct forces value semantics; for any other kind the saved choice
            ' is kept.
            If eRetVal = vsCMElement.vsCMElementClass Then
                rdbValueType.Checked = False
                rdbRefType.Checked = True
            ElseIf eRetVal = vsCMElement.vsCMElementStruct Then
                rdbValueType.Checked = True
                rdbRefType.Checked = False
            End If
            m_CodeType = oCodeType
            ' The position helper is created only on success, so OnClosing must cope with it being
            ' Nothing after a failed Init.
            m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
            m_oFormRestore.GetPosition(Me)
            Init = True
        End If

    End Function

    ''' <summary>
    ''' Shows the dialog and, only if Insert was pressed, saves the choices, generates the text for
    ''' the requested language and inserts it into the target type. Every document edit, including
    ''' interface or attribute additions made by the generators, happens inside one undo context, so
    ''' a single undo removes all of it.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)

        Dim ep As EditPoint
        Dim epInsert As EditPoint
        Dim sCode As String
        Dim oCodeBaseClass As CodeElement

        sCode = ""

        m_eLanguageType = eeLanguageType

        ' Sets the Insert button's initial state before the dialog appears, since the saved
        ' settings may have both main options unchecked.
        UpdateInsert()

        chkAddDeep.Enabled = rdbDeep.Checked

        ' The region checkbox caption shows the directive spelling of the current language: Visual
        ' Basic uses #Region / #End Region, C# uses #region / #endregion.
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code " & _
                         "between #Region / #End Region"
            Case ELanguageType.eltCSharp
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code " & _
                         "between #region / #endregion"
        End Select

        ' Works out whether the first listed base is Object. With no bases the flag is True; with
        ' a first base named Bar it is False, which enables base-first for reference types. Any
        ' exception while reading the bases leaves the flag False. Code-model collections are
        ' 1-based, which is why Item(1) is the first base.
        oCodeBaseClass = Nothing
        Try
            If m_CodeType.Bases.Count > 0 Then
                oCodeBaseClass = m_CodeType.Bases.Item(1)
                m_bBaseTypeIsObject = (oCodeBaseClass Is Nothing OrElse oCodeBaseClass.Name = "Object")
            Else
                m_bBaseTypeIsObject = True
            End If
        Catch
            m_bBaseTypeIsObject = False
        Finally
            oCodeBaseClass = Nothing
        End Try

        ' Must run after the language and base-type flags are set, because UpdateControls reads
        ' both to decide which dependent options are enabled.
        UpdateControls()

        ' --- select this control when the dialog opens
        ckbOverrideEquals.Focus()

        ' --- Show
        ShowDialog()

        ' Cancelling or closing the window returns here without saving any settings or touching
        ' the document.
        If m_bOK = False Then Exit Sub

        SaveControlsStatus()

        ' Opened before the generators run, because the C# GetCode can itself add ICloneable and
        ' the Serializable attribute to the type; the Finally block below closes the context on
        ' every path.
        m_dteMain.UndoContext.Open("Implement common object operations for: " & m_CodeType.Name, False)

        ' Base-first is passed as Enabled And Checked, so a box that is checked but disabled has
        ' no effect. Operators depend on the Equals option, and the Equals flag doubles as the
        ' GetHashCode flag, so a hash override is always generated together with Equals.
        Select Case m_eLanguageType
            Case ELanguageType.eltVBasic

                ' --- generate code
                With New CGenerateVBCode(m_CodeType, _
                                         ckbOverrideEquals.Checked, _
                                         rdbValueType.Checked, rdbRefType.Checked, _
                                         ckbBaseFirst.Enabled And ckbBaseFirst.Checked, _
                                         ckbOverrideEquals.Checked And ckbOverloadOps.Checked, _
                                         ckbOverrideEquals.Checked, _
                                         ckbClone.Checked, _
                                         rdbShallow.Checked, rdbDeep.Checked, _
                                         chkAddDeep.Checked)
                    ' GetCode fills the field list on each call, and Shutdown then releases it;
                    ' the generator object is discarded once the With block ends.
                    sCode = .GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                                     chkGenerateComments.Checked)
                    .Shutdown()
                End With

            ' The C# generator also receives the class name and the indent string from
            ' GetCSIndent, which it uses when wrapping the code in a region.
            Case ELanguageType.eltCSharp

                ' --- generate code
                With New CGenerateCSCode(m_CodeType, m_CodeType.Name, _
                                         ckbOverrideEquals.Checked, _
                                         rdbValueType.Checked, rdbRefType.Checked, _
                                         ckbBaseFirst.Enabled And ckbBaseFirst.Checked, _
                                         ckbOverrideEquals.Checked And ckbOverloadOps.Checked, _
                                         ckbOverrideEquals.Checked, _
                                         ckbClone.Checked, _
                                         rdbShallow.Checked, rdbDeep.Checked, _
                                         chkAddDeep.Checked, _
                                         Globals_Local.GetCSIndent(m_CodeType, Nothing))
                    sCode = .GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                                     chkGenerateComments.Checked)
                    .Shutdown()
                End With

            ' For other languages the code text stays empty.
            Case ELanguageType.eltOther

                ' --- not supported
                sCode = ""

        End Select

        Try

            Dim iLineOpen As Integer

            Select Case m_eLanguageType
                Case ELanguageType.eltCSharp
                    ep = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
                    ' Remembers the first line of the inserted text; both the formatting range and
                    ' the caret move below start from it.
                    iLineOpen = ep.Line
                    ' A separate edit point is used for the insertion because it advances past the
                    ' inserted text, leaving ep and epInsert around exactly the new code.
                    epInsert = ep.CreateEditPoint
                    epInsert.StartOfLine()
                    epInsert.Insert(sCode)
                ' The Visual Basic generator does not add ICloneable itself, so it is added here
                ' at the start of the body. This happens before the end point is read, so the
                ' one-line shift it causes is already included in iLineOpen.
                Case ELanguageType.eltVBasic
                    ' Add the ICloneable interface if needed
                    If (ckbClone.Checked And (rdbShallow.Checked Or rdbDeep.Checked)) AndAlso _
                        Not Globals_Local.TypeHasInterface(m_CodeType, "ICloneable", True, True) Then
                        ep = m_CodeType.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint
                        ep.StartOfLine()
                        ep.Insert("Implements System.ICloneable" & Environment.NewLine)
                    End If
                    ' Insert the code
                    ep = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
                    iLineOpen = ep.Line
                    epInsert = ep.CreateEditPoint
                    epInsert.StartOfLine()
                    epInsert.Insert(sCode)
                Case ELanguageType.eltOther
                    ' --- do nothing
            End Select

            ' Format new code
            ep.MoveToLineAndOffset(iLineOpen, 1)
            ' ep is moved back to the first inserted line, so SmartFormat re-indents only the span
            ' between it and epInsert, that is, only the new code.
            ep.SmartFormat(epInsert)

            ' ---- then move cursor
            Dim oTextSelection As TextSelection
            ' Puts the caret at the start of the inserted block and scrolls it into view.
            oTextSelection = m_TextDoc.Selection
            oTextSelection.MoveToLineAndOffset(iLineOpen, 1)
            oTextSelection.ActivePoint.TryToShow()

        Catch ex As Exception
            ' Insertion errors are reported but not rethrown; the undo context is still closed in
            ' Finally, so any partial edit stays undoable as one step.
            Utils.ExceptionMessage("Exception while inserting the generated code.", ex)
        Finally
            m_dteMain.UndoContext.Close()
        End Try

    End Sub

    ''' <summary>
    ''' The warning only informs and does not block: insertion proceeds whatever the counter is.
    ''' Setting m_bOK before closing ends ShowDialog with a confirmed result for GenerateCode.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsert.Click
        Dim oSuppGlobal As SolvaRen.CSuppGlobal

        oSuppGlobal = New SolvaRen.CSuppGlobal

        If m_iTimes > 0 Then
            oSuppGlobal.ShowWarning("This feature is available two times " & _
                "per session in the evaluation version.")
        End If

        m_bOK = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the flag explicitly, so GenerateCode returns right after ShowDialog without saving or
    ''' inserting.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        m_bOK = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies the dependencies between the Equals options. The type radios need Equals checked.
    ''' Base-first also needs a reference type whose base is not Object. Operators need a reference
    ''' type in C#. For example, a C# class deriving from Bar with Equals checked gets both
    ''' base-first and operators enabled, while Visual Basic never enables operators.
    ''' </summary>
    Private Sub UpdateControls()

        Dim bActive As Boolean

        bActive = ckbOverrideEquals.Checked

        rdbRefType.Enabled = bActive
        rdbValueType.Enabled = bActive
        ckbBaseFirst.Enabled = bActive And rdbRefType.Checked And _
                               Not m_bBaseTypeIsObject
        ckbOverloadOps.Enabled = bActive And rdbRefType.Checked And _
                                 m_eLanguageType = ELanguageType.eltCSharp

    End Sub

    ''' <summary>
    ''' Checking or unchecking Equals changes both the dependent options and whether Insert may be
    ''' pressed.
    ''' </summary>
    Private Sub ckbOverrideEquals_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbOverrideEquals.CheckedChanged
        UpdateControls()
        UpdateInsert()
    End Sub

    ''' <summary>
    ''' Applies the same rule as UpdateControls without reading the Equals checkbox; the radio
    ''' buttons are enabled only while Equals is checked. Switching radios usually raises
    ''' CheckedChanged on both buttons, which is why both handlers hold the same logic.
    ''' </summary>
    Private Sub rdbValueType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbValueType.CheckedChanged
        ckbBaseFirst.Enabled = rdbRefType.Checked And Not m_bBaseTypeIsObject
        ckbOverloadOps.Enabled = rdbRefType.Checked And _
                                 m_eLanguageType = ELanguageType.eltCSharp
    End Sub

    Private Sub rdbRefType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbRefType.CheckedChanged
        ckbBaseFirst.Enabled = rdbRefType.Checked And Not m_bBaseTypeIsObject
        ckbOverloadOps.Enabled = rdbRefType.Checked And _
                                 m_eLanguageType = ELanguageType.eltCSharp
    End Sub

    ''' <summary>
    ''' Runs each time the form is activated and re-derives enablement from the current check
    ''' states, including the cloning options that UpdateControls does not handle.
    ''' </summary>
    Private Sub FCommonObjOps_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        If ckbOverrideEquals.Checked Then
            ckbOverloadOps.Enabled = rdbRefType.Checked And _
                                     m_eLanguageType = ELanguageType.eltCSharp
        Else
            ckbOverloadOps.Enabled = False
        End If
        rdbShallow.Enabled = ckbClone.Checked
        rdbDeep.Enabled = ckbClone.Checked
        If ckbClone.Checked Then
            chkAddDeep.Enabled = rdbDeep.Enabled And rdbDeep.Checked
        Else
            chkAddDeep.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The clone-style radios depend on the Clone checkbox, and the deep-code option needs both an
    ''' enabled and a checked Deep radio.
    ''' </summary>
    Private Sub ckbClone_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbClone.CheckedChanged
        rdbShallow.Enabled = ckbClone.Checked
        rdbDeep.Enabled = ckbClone.Checked
        chkAddDeep.Enabled = rdbDeep.Enabled And rdbDeep.Checked
        UpdateInsert()
    End Sub

    ''' <summary>
    ''' Allows Insert only when at least one generating option, Equals or Clone, is checked; callers
    ''' use it like a Sub and ignore the return value.
    ''' </summary>
    Private Function UpdateInsert() As Boolean
        cmdInsert.Enabled = ckbOverrideEquals.Checked Or _
                            ckbClone.Checked
    End Function

    ''' <summary>
    ''' Opens a topic from the help system initialized in Init; any failure is reported in a message
    ''' instead of being thrown.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_CommonObjOps.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    Private Sub rdbDeep_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbDeep.CheckedChanged
        chkAddDeep.Enabled = rdbDeep.Checked
    End Sub

    ''' <summary>
    ''' Writes each option as 1 or 0 under S_REG_KEY using the same key names that Init reads; it is
    ''' called only after the user confirms, so cancelled changes are never stored.
    ''' </summary>
    Private Sub SaveControlsStatus()

        Dim sSection, sKey As String
        Dim vValue As Object

        With m_oAppSettings_HKCU

            ' --- save
            sSection = S_REG_KEY
            sKey = "Override Equals method"
            ' IIf returns Object, so the value is stored as the number 1 or 0; Init later converts
            ' it back to Boolean.
            vValue = IIf(ckbOverrideEquals.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

            sSection = S_REG_KEY
            sKey = "Value type"
            vValue = IIf(rdbValueType.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

            sSection = S_REG_KEY
            sKey = "Reference type"
            vValue = IIf(rdbRefType.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

            sSection = S_REG_KEY
            sKey = "Base Equals method first"
            vValue = IIf(ckbBaseFirst.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

            sSection = S_REG_KEY
            sKey = "Overload operators"
            vValue = IIf(ckbOverloadOps.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

            sSection = S_REG_KEY
            sKey = "Clone method"
            vValue = IIf(ckbClone.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

            sSection = S_REG_KEY
            sKey = "Shallow copy"
            vValue = IIf(rdbShallow.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

            sSection = S_REG_KEY
            sKey = "Deep copy"
            vValue = IIf(rdbDeep.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

            sSection = S_REG_KEY
            sKey = "Provide deep cloning code"
            vValue = IIf(chkAddDeep.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

            sSection = S_REG_KEY
            ' The comments option is written under two key spellings with the same value, matching
            ' the two reads in Init.
            sKey = "GenerateXMLComments"
            vValue = IIf(chkGenerateComments.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

            sSection = S_REG_KEY
            sKey = "EncloseInRegion"
            vValue = IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

            sSection = S_REG_KEY
            sKey = "GenerateXmlComments"
            vValue = IIf(chkGenerateComments.Checked, 1, 0)
            .SaveSetting(sSection, sKey, vValue)

        End With

    End Sub

    ''' <summary>
    ''' On Error Resume Next keeps the form loading if hint setup fails. The hint strings must be
    ''' filled before any Enter or MouseMove handler can read them, and clearing with -1, -1 makes
    ''' the default prompt appear after the timer delay.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        On Error Resume Next

        MyBase.OnLoad(e)

        SetHintVariables()

        ' --- Clear top panel caption
        ClearDescription(-1, -1)

    End Sub


    ''' <summary>
    ''' Stops the hint timer first so Elapsed cannot fire against a closing form, then saves the
    ''' window position. Each step is wrapped separately, so a failure, such as a Nothing position
    ''' helper after a failed Init, does not stop the window from closing.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)

        If oTmrDelayedHint IsNot Nothing Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try
            oTmrDelayedHint = Nothing
        End If

        Try
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        m_oFormRestore = Nothing

        ' --- invoke inherited
        Try
            MyBase.OnClosing(e)
        Catch
        End Try

    End Sub

#End Region

#Region "Naming standards methods"

    ''' <summary>
    ''' Returns the argument name given by the naming standards, or Name unchanged when no builder
    ''' exists or the builder returns only blanks; for example, a blank result for "obj" leaves
    ''' "obj". It is Shared so it can run without a form instance.
    ''' </summary>
    Private Shared Function GetStdParamName(ByVal Name As String, _
                                            ByVal TypeName As String, _
                                            ByVal iLang As EFileType) As String

        Dim sParValue As String = ""
        Dim sVal As String = Name

        If m_oStdNames IsNot Nothing Then
            ' --- argument name
            sParValue = m_oStdNames.GetStdArgumentName(Name, TypeName, iLang)
        End If

        ' --- default, or convert
        If sParValue.Trim.Length > 0 Then sVal = sParValue

        GetStdParamName = sVal

    End Function

    ''' <summary>
    ''' Same fallback rule as GetStdParamName, but asks for a variable name and passes 0 as the
    ''' builder's third argument.
    ''' </summary>
    Private Shared Function GetStdVariableName(ByVal Name As String, _
                                               ByVal TypeName As String, _
                                               ByVal iLang As EFileType) As String

        Dim sParValue As String = ""
        Dim sVal As String = Name

        If m_oStdNames IsNot Nothing Then
            ' --- variable name
            sParValue = m_oStdNames.GetStdVariableName(Name, TypeName, 0, iLang)
        End If

        ' --- default, or convert
        If sParValue.Trim.Length > 0 Then sVal = sParValue

        GetStdVariableName = sVal

    End Function

#End Region

#Region "Large hint"

    ''' <summary>
    ''' Focus handlers set the hint immediately with no delay, so keyboard navigation shows the text
    ''' at once, unlike mouse hovering.
    ''' </summary>
    Private Sub ckbOverrideEquals_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbOverrideEquals.Enter
        lblHint.Text = sHintckbOverrideEquals
    End Sub

    ''' <summary>
    ''' One handler serves both type radio buttons because they share one hint.
    ''' </summary>
    Private Sub rdbObjectType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbRefType.Enter, rdbValueType.Enter
        lblHint.Text = sHintrdbObjectType
    End Sub

    Private Sub ckbBaseFirst_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbBaseFirst.Enter
        lblHint.Text = sHintckbBaseFirst
    End Sub

    Private Sub ckbOverloadOps_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbOverloadOps.Enter
        lblHint.Text = sHintckbOverloadOps
    End Sub

    Private Sub ckbClone_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckbClone.Enter
        lblHint.Text = sHintckbClone
    End Sub

    Private Sub rdbCloningType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdbShallow.Enter, rdbDeep.Enter
        lblHint.Text = sHintrdbCloningType
    End Sub

    Private Sub chkAddDeep_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAddDeep.Enter
        lblHint.Text = sHintchkAddDeep
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdHelp_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdCancel_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private Sub cmdInsert_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub

    ''' <summary>
    ''' Opens the naming-standards manager with the same automation, settings and database objects
    ''' given to Init; errors are shown in a message instead of propagating.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStandards.Click
        Try
            Dim oManager As StandardsManager = New StandardsManager(m_dteMain, m_addinMain, _
                                                                    m_oAppSettings_HKCU, m_oAppSettings_HKLM, _
                                                                    m_DBPers, m_DBTeam, m_Workspace)
            oManager.ShowManager()
            oManager = Nothing
        Catch ex As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    ''' <summary>
    ''' Fills the hint strings that the Enter and MouseMove handlers display; OnLoad calls it before
    ''' the user can interact with the form.
    ''' </summary>
    Private Sub SetHintVariables()

        sHintckbOverrideEquals = "Check this option if you want to provide your own " & _
            "implementation for the 'Equals' and 'GetHashCode' methods."

        sHintrdbObjectType = "Use these options to specify whether the active object " & _
            "is a value type or a reference type."

        sHintckbBaseFirst = "Check this option to make sure that the implementation of " & _
            "the 'Equals' method starts with a call to the base type's Equals (other than Object.Equals)."

        sHintckbOverloadOps = "Check this option if you want to provide overloaded methods " & _
            "for the C# '==' and '!=' operators."

        sHintckbClone = "Check this option if you want to provide a custom cloning mechanism " & _
            "for the active type."

        sHintrdbCloningType = "Use these options to specify the cloning style: " & _
            "shallow (use of System.Object's MemberwiseClone method) or deep " & _
            "(creation of a new independent object)."

        sHintchkAddDeep = "Check this option if you want CodeSMART to provide code " & _
            "for deep cloning (based on a serialization algorithm)."

        sHintchkGenerateComments = "Check this option if you want to also have XML " & _
            "descriptive comments generated by CodeSMART."

        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the " & _
                    "generated code in a region."

        sHintcmdHelp = "Click to open this subsystem's online documentation."

        sHintcmdCancel = "Click to cancel changes and close this dialog."

        sHintcmdInsert = "Click to close this dialog and insert the generated code " & _
                         "into the active document window."

        sHintbtnStandards = "Click to review the current naming standards used " & _
                            "when generating the code."

    End Sub

    ''' <summary>
    ''' Hover handlers go through SetDelayedHint, so the text changes only after the pointer has
    ''' stayed on a different control for the timer interval.
    ''' </summary>
    Private Sub ckbOverrideEquals_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckbOverrideEquals.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintckbOverrideEquals)

    End Sub

    Private Sub rdbObjectType_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles rdbRefType.MouseMove, rdbValueType.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintrdbObjectType)

    End Sub

    Private Sub ckbBaseFirst_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckbBaseFirst.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintckbBaseFirst)

    End Sub

    Private Sub ckbOverloadOps_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckbOverloadOps.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintckbOverloadOps)

    End Sub

    Private Sub ckbClone_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ckbClone.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintckbClone)

    End Sub

    Private Sub rdbCloningType_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles rdbShallow.MouseMove, rdbDeep.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintrdbCloningType)

    End Sub

    Private Sub chkAddDeep_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkAddDeep.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintchkAddDeep)

    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintchkGenerateComments)

    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintchkEncloseTheInsertedTextInARegion)

    End Sub

    Private Sub cmdHelp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintcmdHelp)

    End Sub

    Private Sub cmdCancel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintcmdCancel)

    End Sub

    Private Sub cmdInsert_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintcmdInsert)

    End Sub

    Private Sub btnStandards_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove

        SetDelayedHint(eventArgs.X, eventArgs.Y, sHintbtnStandards)

    End Sub

    ''' <summary>
    ''' An empty hint makes the timer show the default prompt; passing -1, -1 bypasses the
    ''' unchanged-position check in ShowDescription.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, _
                                 ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    ' --- Show the hint after a delay
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' The hint most recently scheduled; comparing against it stops repeated mouse moves over the
    ''' same control from restarting the timer.
    ''' </summary>
    Private sDelayedHint As String
    Private sHintckbOverrideEquals As String
    Private sHintrdbObjectType As String
    Private sHintckbBaseFirst As String
    Private sHintckbOverloadOps As String
    Private sHintckbClone As String
    Private sHintrdbCloningType As String
    Private sHintchkAddDeep As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintcmdHelp As String
    Private sHintcmdCancel As String
    Private sHintcmdInsert As String
    Private sHintbtnStandards As String


    ''' <summary>
    ''' Schedules a hint. Nothing happens when the pointer has not moved or the text equals the one
    ''' already pending; otherwise the text is stored and the 500 ms countdown restarts. For
    ''' example, moving from the Clone box to the Deep radio within half a second shows only the
    ''' Deep hint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, _
                               ByVal Y As Integer, _
                               Optional ByVal sHint As String = "")


        If Not ShowDescription(X, Y) Then Exit Sub

        If Not sHint = sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' Setting SynchronizingObject to the form makes Elapsed run on the UI thread, so
                ' the handler may write lblHint directly.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop followed by Start resets the countdown, so the delay is measured from the last
            ' change of hint.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' Stops the timer so each scheduled hint is shown once, then displays it, or the default
    ''' prompt when the scheduled text is empty; errors are ignored.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, _
                                        ByVal e As ElapsedEventArgs) _
                                        Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a " & _
                            "quick explanation here."
        End If

    End Sub

    ''' <summary>
    ''' Filters out repeated pointer positions. The pair -1, -1 always returns True. A position
    ''' equal to the last one returns the default False; any other position is recorded and returns
    ''' True. The static pair starts at 0, 0, so a first move at 0, 0 is ignored. Positions are
    ''' compared without regard to which control reported them.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, _
                                     Optional ByVal Y As Integer = -1) _
                                                  As Boolean
        Static iM, [iN] As Integer

        ' --- special cases
        If X = -1 And Y = -1 Then
            ShowDescription = True
            Exit Function
        End If

        If iM = X And [iN] = Y Then
            Exit Function
        Else
            iM = X : [iN] = Y
            ShowDescription = True
        End If

    End Function

    ''' <summary>
    ''' Moving over the form background schedules the default prompt, clearing the last control's
    ''' hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        ClearDescription(eventArgs.X, eventArgs.Y)

    End Sub

#End Region

    ''' <summary>
    ''' Builds the C# text for the chosen members from option flags fixed at construction. GetCode
    ''' must be called before Shutdown, because it fills the field list that the Equals and hash
    ''' builders read; it can also edit the type itself by adding ICloneable and the Serializable
    ''' attribute through the code model.
    ''' </summary>
    Private Class CGenerateCSCode

        Private mm_Codetype As CodeType
        Private m_sClassName As String = ""

        ''' <summary>
        ''' When neither bValueType nor bRefType is set, the Equals section contains only its
        ''' heading comment; bDeep is stored, but shallow versus deep is decided by bShallow alone.
        ''' </summary>
        Private bOverrideEquals As Boolean, _
                bValueType As Boolean, _
                bRefType As Boolean, _
                bBaseFirst As Boolean, _
                bOverrideOps As Boolean, _
                bOverrideHash As Boolean, _
                bClone As Boolean, _
                bShallow As Boolean, _
                bDeep As Boolean, bProvide As Boolean
        ''' <summary>
        ''' Indent string passed to ApplyRegion so the region directives line up with the members.
        ''' </summary>
        Private sCSIndent As String = ""

        ''' <summary>
        ''' Names of the type's fields in member order, as a 1-based Collection;
        ''' GetVarNamesCollection rebuilds it on every GetCode call.
        ''' </summary>
        Private mm_colVarNames As Microsoft.VisualBasic.Collection

        Public Sub New( _
            ByVal ctCodeType As CodeType, ByVal ClassName As String, _
            ByVal OverrideEquals As Boolean, _
            ByVal ValueType As Boolean, ByVal RefType As Boolean, _
            ByVal BaseFirst As Boolean, ByVal OverrideOps As Boolean, _
            ByVal OverrideHash As Boolean, ByVal Cloone As Boolean, _
            ByVal Shallow As Boolean, ByVal Deep As Boolean, _
            ByVal Provide As Boolean, ByVal CSIndent As String)

            mm_Codetype = ctCodeType
            m_sClassName = ClassName
            bOverrideEquals = OverrideEquals
            bValueType = ValueType
            bRefType = RefType
            bBaseFirst = BaseFirst
            bOverrideOps = OverrideOps
            bOverrideHash = OverrideHash
            bClone = Cloone
            bShallow = Shallow
            bDeep = Deep
            bProvide = Provide
            sCSIndent = CSIndent

        End Sub

        Public Sub Shutdown()

            mm_colVarNames = Nothing

        End Sub

        ''' <summary>
        ''' Joins the sections in a fixed order: Equals, operators, GetHashCode, Clone. Any disabled
        ''' section adds an empty string. The region wraps only this text, while ICloneable is added
        ''' to the type declaration through the code model rather than in the returned string.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                                ByVal GenerateXmlComments As Boolean) As String

            ' --- var init
            GetVarNamesCollection()

            GetCode = GetEqualsCode(GenerateXmlComments) + _
                      GetOverloadOpsCode(GenerateXmlComments) + _
                      GetHashingCode(GenerateXmlComments) + _
                      GetCloneCode(GenerateXmlComments)

            If EncloseInRegion Then
                GetCode = Globals_Local.ApplyRegion(GetCode, "Common object operations", _
                                                    ELanguageType.eltCSharp, sCSIndent)
            End If

            ' Add the ICloneable interface if needed
            If bClone AndAlso Not Globals_Local.TypeHasInterface(mm_Codetype, "ICloneable", True, True) Then
                ' Keyed only on bClone, so the interface is added for both shallow and deep
                ' cloning when the type does not already list it.
                Globals_Local.AddInterfaceCS(mm_Codetype, "ICloneable", True, True)
            End If

            GetCode = GetCode + Environment.NewLine

        End Function

        ''' <summary>
        ''' Uses the names the naming standards give for "obj" and "other". A value type gets an
        ''' override of Equals(object) that checks the type and delegates to a strongly-typed
        ''' Equals(T). A reference type gets one override with optional base call, null check, exact
        ''' type check and field checks. For class Point and name obj it emits if (this.GetType() !=
        ''' obj.GetType()) return false;
        ''' </summary>
        Private Function GetEqualsCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sVarOther As String = ""
            Dim sVarOtherStrong As String = ""

            ' Calls the shared builder directly instead of the fallback wrappers, so this needs
            ' Init to have created m_oStdNames.
            sVarOther = m_oStdNames.GetStdVariableName("obj", "System.Object", 0, EFileType.EFile_CSharp)
            sVarOtherStrong = m_oStdNames.GetStdVariableName("other", m_sClassName, 0, EFileType.EFile_CSharp)

            Dim sEquals As String

            GetEqualsCode = ""

            If bOverrideEquals Then
                sEquals = ""
                sEquals = sEquals + Environment.NewLine & _
                          IIf(GenerateXmlComments, Utils.GetXmlComment(S_EQUALS_XML, "", False), _
                                                   Utils.GetStdComment(S_EQUALS_STD, False))
                ' Value types are checked with is and unboxed by the cast in the delegating call,
                ' so the strongly-typed overload compares the fields directly without any further
                ' cast.
                If bValueType Then
                    sEquals = sEquals + "public override bool Equals(object " & _
                    sVarOther & ")" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    "if ( !(" & sVarOther & " is " & _
                    m_sClassName & ") ) return false;" & Environment.NewLine & _
                    Environment.NewLine & _
                    Utils.GetStdComment(S_EQUALS_STD_CODE, False) & _
                    "return this.Equals((" & m_sClassName & ") " & _
                    sVarOther & ");" & Environment.NewLine & _
                    "}" & Environment.NewLine & _
                    Environment.NewLine & _
                    IIf(GenerateXmlComments, Utils.GetXmlComment(S_EQUALS_XML_STRONG, "", False), _
                                             Utils.GetStdComment(S_EQUALS_XML_STRONG, False)) & _
                    "public bool Equals(" & m_sClassName & " " & _
                        sVarOtherStrong & ")" & Environment.NewLine & _
                    "{" & Environment.NewLine & Environment.NewLine & _
                        GetEqualsCodeForAllFields(sVarOtherStrong, sVarOther, True) & _
                    "return true;" & Environment.NewLine & _
                    "}" & Environment.NewLine
                ElseIf bRefType Then
                    ' The optional base.Equals call is placed before the null and type checks, so
                    ' a false result from the base type short-circuits everything after it.
                    sEquals = sEquals + "public override bool Equals(object " & _
                        sVarOther & ")" & Environment.NewLine & _
                        "{" & Environment.NewLine & _
                        IIf(bBaseFirst, Utils.GetStdComment(S_EQUALS_BASE, False) & _
                            "if (!base.Equals(" & sVarOther & ")) return false;" & _
                            Environment.NewLine & Environment.NewLine, "") & _
                        Utils.GetStdComment(S_EQUALS_NULL_CSHARP.Replace("other", sVarOther), False) & _
                        "if (" & sVarOther & " == null) return false;" & _
                        Environment.NewLine & Environment.NewLine & _
                        Utils.GetStdComment(S_EQUALS_DIFFTYPES, False) & _
                        "if (this.GetType() != " & _
                        sVarOther & ".GetType()) return false;" & _
                        Environment.NewLine & Environment.NewLine & _
                        GetEqualsCodeForAllFields(sVarOtherStrong, sVarOther, False) & _
                        "return true;" & Environment.NewLine & _
                        "}" & Environment.NewLine
                End If
                GetEqualsCode = sEquals
            End If

        End Function

        Private Function GetEqualsCodeForAllFields( _
                                              ByVal sVarOtherStrong As String, _
                                              ByVal sVarOther As String, _
                                              ByVal bValueType As Boolean) _
                                                           As String

            Dim sRetVal As String = ""
            Dim sField As String = ""
            Dim i, mx As Integer

            Try
                sRetVal = ""
                mx = mm_colVarNames.Count
                If mx > 0 Then
                    For i = 1 To mx
                        ' Collection indexes run from 1 to Count, which is why the loop starts at
                        ' 1.
                        sField = mm_colVarNames.Item(i)
                        sRetVal = sRetVal + GetEqualsCodeForAField(sField, _
                                            sVarOtherStrong) + Environment.NewLine
                    Next i
                    If bValueType Then
                        sRetVal = Utils.GetStdComment(S_EQUALS_PARTICULAR, False) & Environment.NewLine & sRetVal
                    Else
                        sRetVal = Utils.GetStdComment(S_EQUALS_PARTICULAR, False) & Environment.NewLine & _
                            (m_sClassName & " " & sVarOtherStrong & _
                                " = (" & m_sClassName & ") " & sVarOther) & _
                                ";" & Environment.NewLine & Environment.NewLine & sRetVal
                    End If
                Else
                    sRetVal = Utils.GetStdComment(S_EQUALS_AREEQUALS, False) & Environment.NewLine
                End If
            Catch
                sRetVal = Utils.GetStdComment(S_EQUALS_TODO_CSHARP, False).Replace _
                          ("replthis", sVarOtherStrong)
            End Try

            GetEqualsCodeForAllFields = sRetVal

        End Function

        ''' <summary>
        ''' Fills the template below by replacing both placeholders; for field x and variable other,
        ''' the value-type branch becomes if (!this.x.Equals(other.x)) return false;
        ''' </summary>
        Private Function GetEqualsCodeForAField(ByVal sVarName As String, _
                                                ByVal sVarOtherStrong As String) As String

            ' Generic code to be generated:
            '// Test {FieldName}
            'if (((object) {FieldName}) != null && {FieldName}.GetType().IsValueType)
            '{
            'if (!this.{FieldName}.Equals({OtherObject}.{FieldName})) return false;
            '}
            'else
            '{
            'if (!object.Equals(this.{FieldName}, {OtherObject}.{FieldName})) return false;
            '}

            Dim sRetVal As String

            ' The generated test decides at run time: casting to object lets the null check
            ' compile for any field type, and value-typed fields compare with Equals while others
            ' use static object.Equals, which accepts nulls.
            sRetVal = _
            "// Test {FieldName}" & Environment.NewLine & _
            "if (((object) {FieldName}) != null && {FieldName}.GetType().IsValueType)" & Environment.NewLine & _
            "{" & Environment.NewLine & _
            "if (!this.{FieldName}.Equals({OtherObject}.{FieldName})) return false;" & Environment.NewLine & _
            "}" & Environment.NewLine & _
            "else" & Environment.NewLine & _
            "{" & Environment.NewLine & _
            "if (!object.Equals(this.{FieldName}, {OtherObject}.{FieldName})) return false;" & Environment.NewLine & _
            "}" & Environment.NewLine
            sRetVal = sRetVal.Replace("{FieldName}", sVarName)
            sRetVal = sRetVal.Replace("{OtherObject}", sVarOtherStrong)

            GetEqualsCodeForAField = sRetVal

        End Function

        ''' <summary>
        ''' Emitted only when reference semantics and operators are both selected. The generated ==
        ''' casts operands to object before comparing with null, so the check uses reference
        ''' equality instead of calling the operator being defined, which would recurse. != simply
        ''' negates ==.
        ''' </summary>
        Private Function GetOverloadOpsCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sObj2 As String = ""
            Dim sObj1 As String = ""

            GetOverloadOpsCode = ""

            If bRefType And bOverrideOps Then
                sObj1 = m_oStdNames.GetStdArgumentName("obj1", m_sClassName, EFileType.EFile_CSharp)
                sObj2 = m_oStdNames.GetStdArgumentName("obj2", m_sClassName, EFileType.EFile_CSharp)
                GetOverloadOpsCode = Environment.NewLine & _
                                     IIf(GenerateXmlComments, Utils.GetXmlComment( _
                                                       S_OPS_EQUALITY_XML, "", False), _
                                                       Utils.GetStdComment( _
                                                       S_OPS_EQUALITY_STD, False)) & _
                                     "public static bool operator == (" & _
                                     m_sClassName & " " & sObj1 & ", " & _
                                     m_sClassName & " " & sObj2 & ")" & Environment.NewLine & _
                                     "{" & Environment.NewLine & _
                                     Utils.GetStdComment(S_EQUALS_BOTH_NULL_CSHARP, False) & _
                                     "if (((object) " & sObj1 & " == null) && ((object) " & _
                                         sObj2 & " == null)) return true;" & Environment.NewLine & _
                                     Environment.NewLine & _
                                     Utils.GetStdComment(S_EQUALS_NULL_CSHARP.Replace( _
                                                   "other", sObj1), False) & _
                                     "if ((object) " & sObj1 & " == null) return false;" & _
                                         Environment.NewLine & _
                                     Environment.NewLine & _
                                     Utils.GetStdComment(S_OPS_RETEQUALS, False) & _
                                     "return " & sObj1 & _
                                         ".Equals(" & sObj2 & ");" & Environment.NewLine & _
                                     "}" & Environment.NewLine & _
                                     Environment.NewLine & _
                                     IIf(GenerateXmlComments, Utils.GetXmlComment( _
                                                       S_OPS_INEQUALITY_XML, "", False), _
                                                       Utils.GetStdComment( _
                                                       S_OPS_INEQUALITY_STD, False)) & _
                                     "public static bool operator != (" & _
                                     m_sClassName & " " & sObj1 & ", " & _
                                     m_sClassName & " " & sObj2 & ")" & Environment.NewLine & _
                                     "{" & Environment.NewLine & _
                                     Utils.GetStdComment(S_OPS_RETINEQUALS, False) & _
                                     "return !(" & sObj1 & " == " & sObj2 & ");" & _
                                     Environment.NewLine & _
                                     "}" & Environment.NewLine
            End If

        End Function

        ''' <summary>
        ''' bOverrideHash carries the Equals checkbox, so the GetHashCode override accompanies every
        ''' Equals override.
        ''' </summary>
        Private Function GetHashingCode(ByVal GenerateXmlComments As Boolean) As String

            GetHashingCode = ""

            If bOverrideHash Then
                GetHashingCode = Environment.NewLine & _
                                 IIf(GenerateXmlComments, Utils.GetXmlComment(S_HASHING_XML, "", False), _
                                                          Utils.GetStdComment(S_HASHING_STD, False)) & _
                                 "public override int GetHashCode()" & Environment.NewLine & _
                                 "{" & Environment.NewLine & _
                                 Utils.GetStdComment(S_HASHING_TODO, False) & Environment.NewLine & _
                                 GetHashingCodeSuggested() & Environment.NewLine & _
                                 "}" & Environment.NewLine
            End If

        End Function

        ''' <summary>
        ''' Suggests XOR-ing all field hash codes inside a generated try block, whose catch falls
        ''' back to the default return; for fields a and b it yields return a.GetHashCode() ^
        ''' b.GetHashCode(); With no fields, or when listing them throws, only the default is
        ''' emitted: base.GetHashCode() for reference types and 0 for value types.
        ''' </summary>
        Private Function GetHashingCodeSuggested() As String

            Dim sRetVal As String = ""
            Dim sCode As String
            Dim sField As String = ""
            Dim sDefault As String
            Dim i, mx As Integer

            sCode = ""
            sDefault = ""
            If bRefType Then
                sDefault = Utils.GetStdComment(S_EQUALS_DEFAULT, False) & _
                           "return base.GetHashCode();"
            Else
                sDefault = Utils.GetStdComment(S_EQUALS_DEFAULT, False) & _
                           "return 0;"
            End If

            Try
                sCode = ""
                mx = mm_colVarNames.Count
                If mx > 0 Then
                    For i = 1 To mx
                        sField = mm_colVarNames.Item(i)
                        If sCode.Length = 0 Then
                            sCode = sCode & sField & ".GetHashCode()"
                        Else
                            sCode = sCode & " ^ " & sField & ".GetHashCode()"
                        End If
                    Next i
                    sCode = "try" & Environment.NewLine & _
                            "{" & Environment.NewLine & _
                            "return " & sCode & ";" & Environment.NewLine & _
                            "}" & Environment.NewLine & _
                            "catch" & Environment.NewLine & _
                            "{" & Environment.NewLine & _
                            sDefault & Environment.NewLine & _
                            "}"
                End If
            Catch
                sCode = ""
            End Try

            If sCode.Length = 0 Then
                sCode = sDefault
            End If

            sRetVal = sCode + Environment.NewLine
            GetHashingCodeSuggested = sRetVal

        End Function

        ''' <summary>
        ''' Emits an explicit ICloneable.Clone implementation. Shallow returns MemberwiseClone;
        ''' otherwise the body comes from GetDeepCloneCode, which returns nothing when deep-cloning
        ''' code was not requested, leaving only a blank line between the braces.
        ''' </summary>
        Private Function GetCloneCode(ByVal GenerateXmlComments As Boolean) As String

            GetCloneCode = ""

            If bClone Then

                GetCloneCode = Environment.NewLine & _
                               IIf(GenerateXmlComments, Utils.GetXmlComment( _
                                                   S_CLONE_XML_SUMMARY, _
                                                   IIf(bShallow, S_CLONE_XML_REMARKS_SHALLOW, _
                                                                 S_CLONE_XML_REMARKS_DEEP), False), _
                                                   Utils.GetStdComment( _
                                                   IIf(bShallow, S_CLONE_STD_SHALLOW, _
                                                                 S_CLONE_STD_DEEP), False)) & _
                                     "object ICloneable.Clone()" & Environment.NewLine & _
                                     "{" & Environment.NewLine
                If bShallow Then
                    GetCloneCode = GetCloneCode + Utils.GetStdComment(S_CLONE_CODE, False) & _
                                                  "return MemberwiseClone();" & _
                                                  Environment.NewLine
                Else
                    GetCloneCode = GetCloneCode + GetDeepCloneCode(bProvide, GenerateXmlComments) & _
                                                  Environment.NewLine
                End If
                GetCloneCode = GetCloneCode + "}" & Environment.NewLine
            End If

        End Function

        ''' <summary>
        ''' Names the stream, formatter and result variables through the naming standards. When
        ''' ProvideCode is set, it makes sure the type carries [Serializable] and emits a
        ''' BinaryFormatter round trip with StreamingContextStates.Clone. The Seek back to 0 is
        ''' needed because Serialize leaves the stream position at the end, where Deserialize would
        ''' find no data.
        ''' </summary>
        Private Function GetDeepCloneCode(ByVal ProvideCode As Boolean, _
                                          ByVal GenerateXmlComments As Boolean) As String

            Dim sMemoryStreamVar As String = ""
            Dim sFormatterVar As String = ""
            Dim sItemCloneVar As String = ""

            sMemoryStreamVar = m_oStdNames.GetStdVariableName("buffer", "System.IO.MemoryStream", 0, EFileType.EFile_CSharp)
            sFormatterVar = m_oStdNames.GetStdVariableName("serializer", "System.Runtime.Serialization" & _
                                    ".Formatters.Binary.BinaryFormatter", 0, EFileType.EFile_CSharp)
            sItemCloneVar = m_oStdNames.GetStdVariableName("itemClone", "System.Object", 0, EFileType.EFile_CSharp)

            If ProvideCode Then
                ' BinaryFormatter rejects types not marked serializable, so the attribute is added
                ' to the type declaration through the code model when it is absent.
                If Not Globals_Local.TypeHasAttribute(mm_Codetype, "Serializable") Then _
                Globals_Local.AddAttributeCS(mm_Codetype, "Serializable")
                GetDeepCloneCode = "System.IO.MemoryStream " & sMemoryStreamVar & _
                                       " = new System.IO.MemoryStream();" & Environment.NewLine & _
                                   "System.Runtime.Serialization.Formatters.Binary" & _
                                   ".BinaryFormatter " & sFormatterVar & " = " & _
                                       Environment.NewLine & _
                                   "    new System.Runtime.Serialization" & _
                                        ".Formatters.Binary.BinaryFormatter(" & _
                                          Environment.NewLine & _
                                   "        null, " & Environment.NewLine & _
                                   "        new System.Runtime.Serialization" & _
                                             ".StreamingContext(" & _
                                                Environment.NewLine & _
                                   "            System.Runtime.Serialization" & _
                                        ".StreamingContextStates.Clone));" & _
                                        Environment.NewLine & _
                                   "object " & sItemCloneVar & ";" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   Utils.GetStdComment(S_DEEPCLONE_SERIALIZE, False) & sFormatterVar & _
                                       ".Serialize(" & sMemoryStreamVar & ", this);" & _
                                       Environment.NewLine & Environment.NewLine & _
                                   Utils.GetStdComment(S_DEEPCLONE_MOVEPOINTER, False) & sMemoryStreamVar & _
                                       ".Seek(0, System.IO.SeekOrigin.Begin);" & _
                                       Environment.NewLine & Environment.NewLine & _
                                   Utils.GetStdComment(S_DEEPCLONE_DESERIALIZE, False) & sItemCloneVar & _
                                       " = " & sFormatterVar & ".Deserialize(" & _
                                       sMemoryStreamVar & ");" & Environment.NewLine & _
                                       Environment.NewLine & _
                                   Utils.GetStdComment(S_DEEPCLONE_RELEASE, False) & sMemoryStreamVar & _
                                       ".Close();" & Environment.NewLine & Environment.NewLine & _
                                   Utils.GetStdComment(S_DEEPCLONE_RETURN, False) & "return " & sItemCloneVar & ";"
            End If

        End Function

        ''' <summary>
        ''' Rebuilds the field list from the type's members, keeping every variable that is not a
        ''' constant, shared ones included, in member order; properties, methods and nested types
        ''' are skipped. An exception while reading a field's type is swallowed and the field is
        ''' still added.
        ''' </summary>
        Private Sub GetVarNamesCollection()

            mm_colVarNames = New Microsoft.VisualBasic.Collection()

            Dim i, mx As Integer
            Dim bIsInterfaceField As Boolean
            Dim iCodeType As CodeType
            Dim oElement As CodeElement
            Dim ocodevariable As CodeVariable

            mx = mm_Codetype.Members.Count
            ' A type with no members leaves an empty collection rather than Nothing, so the
            ' callers' Count checks still work.
            If mx = 0 Then Exit Sub

            For i = 1 To mx
                oElement = mm_Codetype.Members.Item(i)
                If oElement.Kind = vsCMElement.vsCMElementVariable Then
                    ocodevariable = oElement
                    If Not ocodevariable.IsConstant Then
                        bIsInterfaceField = False
                        Try
                            iCodeType = ocodevariable.Type.CodeType
                            If iCodeType.Name.Length > 2 Then
                                If iCodeType.Name.StartsWith("I") Then
                                    If iCodeType.Name.Substring(1, 1) = iCodeType.Name.Substring(1, 1).ToUpper Then
                                    End If
                                End If
                            End If
                        Catch
                            bIsInterfaceField = False
                        End Try
                        If Not bIsInterfaceField Then
                            mm_colVarNames.Add(ocodevariable.Name, Nothing, Nothing, Nothing)
                        End If
                    End If
                End If
            Next i

        End Sub

    End Class

    ''' <summary>
    ''' Builds the Visual Basic text for the chosen members. It differs from the C# generator in
    ''' taking the class name from the code type, using no indent, emitting no operator overloads
    ''' and leaving the Implements ICloneable line to GenerateCode; otherwise it follows the same
    ''' flag rules and must run GetCode before Shutdown.
    ''' </summary>
    Private Class CGenerateVBCode

        Private mm_CodeType As CodeType
        Private m_sClassName As String = ""

        Private bOverrideEquals As Boolean, _
                bValueType As Boolean, _
                bRefType As Boolean, _
                bBaseFirst As Boolean, _
                bOverrideOps As Boolean, _
                bOverrideHash As Boolean, _
                bClone As Boolean, _
                bShallow As Boolean, _
                bDeep As Boolean, bProvide As Boolean

        Private mm_colVarNames As Microsoft.VisualBasic.Collection

        Public Sub New( _
            ByVal oCodeType As CodeType, _
            ByVal OverrideEquals As Boolean, _
            ByVal ValueType As Boolean, ByVal RefType As Boolean, _
            ByVal BaseFirst As Boolean, ByVal OverrideOps As Boolean, _
            ByVal OverrideHash As Boolean, ByVal Cloone As Boolean, _
            ByVal Shallow As Boolean, ByVal Deep As Boolean, _
            ByVal Provide As Boolean)

            mm_CodeType = oCodeType
            m_sClassName = mm_CodeType.Name
            bOverrideEquals = OverrideEquals
            bValueType = ValueType
            bRefType = RefType
            bBaseFirst = BaseFirst
            bOverrideOps = OverrideOps
            bOverrideHash = OverrideHash
            bClone = Cloone
            bShallow = Shallow
            bDeep = Deep
            bProvide = Provide

        End Sub

        Public Sub Shutdown()

            mm_colVarNames = Nothing

        End Sub

        ''' <summary>
        ''' Sections are joined as Equals, GetHashCode, Clone, then optionally wrapped in a region
        ''' with an empty indent; a trailing newline is added either way.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                                ByVal GenerateXmlComments As Boolean) As String

            ' --- var init
            GetVarNamesCollection()

            GetCode = GetEqualsCode(GenerateXmlComments) + _
                      GetHashingCode(GenerateXmlComments) + _
                      GetCloneCode(GenerateXmlComments)
            If EncloseInRegion Then
                GetCode = Globals_Local.ApplyRegion(GetCode, "Common object operations", _
                                                    ELanguageType.eltVBasic, "")
            End If

            GetCode = GetCode + Environment.NewLine

        End Function

        ''' <summary>
        ''' Mirrors the C# builder with Visual Basic syntax, using "Other" as the base name for the
        ''' typed variable. A value type gets an Overloads Overrides Equals(Object) that checks with
        ''' TypeOf and delegates through DirectCast; a reference type gets one override with
        ''' optional MyBase.Equals, Is Nothing and exact GetType checks.
        ''' </summary>
        Private Function GetEqualsCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sVarOther As String = ""
            Dim sVarOtherStrong As String = ""
            Dim sEquals As String

            sVarOther = m_oStdNames.GetStdVariableName("obj", "System.Object", 0, EFileType.EFile_Basic)
            sVarOtherStrong = m_oStdNames.GetStdVariableName("Other", m_sClassName, 0, EFileType.EFile_Basic)

            GetEqualsCode = ""

            If bOverrideEquals Then
                sEquals = ""
                sEquals = sEquals & Environment.NewLine & _
                          IIf(GenerateXmlComments, Utils.GetXmlComment(S_EQUALS_XML, "", True), _
                                                   Utils.GetStdComment(S_EQUALS_STD, True))
                If bValueType Then
                    sEquals = sEquals & _
                    "Public Overloads Overrides Function Equals " & _
                        "(ByVal " & sVarOther & " as Object) as Boolean" & Environment.NewLine & _
                        Environment.NewLine & _
                    "If Not (TypeOf " & sVarOther & " Is " & _
                    m_sClassName & ") Then Return False" & Environment.NewLine & _
                    Environment.NewLine & _
                    Utils.GetStdComment(S_EQUALS_STD_CODE, True) & _
                    "Return Me.Equals(DirectCast(" & sVarOther & ", " & _
                    m_sClassName & "))" & Environment.NewLine & _
                    Environment.NewLine & _
                    "End Function" & Environment.NewLine & _
                    Environment.NewLine & _
                    IIf(GenerateXmlComments, Utils.GetXmlComment(S_EQUALS_XML_STRONG, "", True), _
                                             Utils.GetStdComment(S_EQUALS_XML_STRONG, True)) & _
                    "Public Overloads Function Equals" & _
                        "(ByVal " & sVarOtherStrong & " as " & _
                    m_sClassName & ") as Boolean" & Environment.NewLine & _
                    Environment.NewLine & _
                        GetEqualsCodeForAllFields(sVarOtherStrong, sVarOther, True) & _
                    "Return True" & Environment.NewLine & _
                    Environment.NewLine & _
                    "End Function" & Environment.NewLine
                ElseIf bRefType Then
                    ' The type check compares the two Type objects with Is; they are the same
                    ' object exactly when both instances have the same run-time type.
                    sEquals = sEquals & _
                        "Public Overloads Overrides Function Equals " & _
                           "(ByVal " & sVarOther & " as Object) as Boolean" & Environment.NewLine & _
                           Environment.NewLine & _
                           IIf(bBaseFirst, Utils.GetStdComment(S_EQUALS_BASE, True) & _
                               "If Not MyBase.Equals(" & sVarOther & _
                               ") Then Return False" & Environment.NewLine & _
                               Environment.NewLine, "") & _
                           Utils.GetStdComment(S_EQUALS_NULL_VB.Replace("other", sVarOther), True) & _
                           "If " & sVarOther & " Is Nothing Then Return False" & _
                           Environment.NewLine & Environment.NewLine & _
                           Utils.GetStdComment(S_EQUALS_DIFFTYPES, True) & _
                           "If Not (" & sVarOther & ".GetType() is Me.GetType()" & _
                           ") Then Return False" & Environment.NewLine & _
                           Environment.NewLine & _
                           GetEqualsCodeForAllFields(sVarOtherStrong, sVarOther, False) & _
                           "Return True" & Environment.NewLine & _
                           Environment.NewLine & _
                           "End Function" & Environment.NewLine
                End If
                GetEqualsCode = sEquals
            End If

        End Function

        Private Function GetEqualsCodeForAllFields(ByVal sVarOtherStrong As String, _
                                                   ByVal sVarOther As String, _
                                                   ByVal bIsValueType As Boolean) _
                                                            As String

            Dim sRetVal As String = ""
            Dim sField As String = ""
            Dim i, mx As Integer

            Try
                sRetVal = ""
                mx = mm_colVarNames.Count
                If mx > 0 Then
                    For i = 1 To mx
                        sField = mm_colVarNames.Item(i)
                        sRetVal = sRetVal + GetEqualsCodeForAField(sField, _
                                            sVarOtherStrong) + Environment.NewLine
                    Next i
                    If bIsValueType Then
                        sRetVal = Utils.GetStdComment(S_EQUALS_PARTICULAR, True) & Environment.NewLine & sRetVal
                    Else
                        sRetVal = Utils.GetStdComment(S_EQUALS_PARTICULAR, True) & Environment.NewLine & _
                                  "Dim " & sVarOtherStrong & " As " & m_sClassName & _
                                      " = DirectCast(" & sVarOther & ", " & m_sClassName & ")" & _
                                      Environment.NewLine & _
                                      Environment.NewLine & sRetVal
                    End If
                Else
                    sRetVal = Utils.GetStdComment(S_EQUALS_AREEQUALS, True) & Environment.NewLine
                End If
            Catch
                sRetVal = Utils.GetStdComment(S_EQUALS_TODO_VB, True).Replace("replthis", sVarOtherStrong)
            End Try

            GetEqualsCodeForAllFields = sRetVal

        End Function

        ''' <summary>
        ''' For field Count and variable Other, the value-type branch becomes If Not
        ''' (Me.Count.Equals(Other.Count)) Then Return False; CObj allows the Nothing test for any
        ''' field type, and AndAlso keeps GetType from being called on Nothing.
        ''' </summary>
        Private Function GetEqualsCodeForAField(ByVal sVarName As String, _
                                                ByVal sVarOtherStrong As String) As String

            ' Generic code to be generated:
            ' ' Test {FieldName}
            ' If Not (CObj({FieldName}) Is Nothing) AndAlso {FieldName}.GetType().IsValueType Then
            ' If Not (Me.{FieldName}.Equals({OtherObject}.{FieldName})) Then Return False
            ' Else
            ' If Not (Object.Equals(Me.{FieldName}, {OtherObject}.{FieldName})) Then Return False
            ' End If

            Dim sRetVal As String

            sRetVal = _
            "' Test {FieldName}" & Environment.NewLine & _
            "If Not (CObj({FieldName}) Is Nothing) AndAlso {FieldName}.GetType().IsValueType Then" & Environment.NewLine & _
            "If Not (Me.{FieldName}.Equals({OtherObject}.{FieldName})) Then Return False" & Environment.NewLine & _
            "Else" & Environment.NewLine & _
            "If Not (Object.Equals(Me.{FieldName}, {OtherObject}.{FieldName})) Then Return False" & Environment.NewLine & _
            "End If" & Environment.NewLine
            sRetVal = sRetVal.Replace("{FieldName}", sVarName)
            sRetVal = sRetVal.Replace("{OtherObject}", sVarOtherStrong)

            GetEqualsCodeForAField = sRetVal

        End Function

        Private Function GetHashingCode(ByVal GenerateXmlComments As Boolean) As String

            GetHashingCode = ""

            If bOverrideHash Then
                GetHashingCode = Environment.NewLine & _
                                 IIf(GenerateXmlComments, Utils.GetXmlComment(S_HASHING_XML, "", True), _
                                                          Utils.GetStdComment(S_HASHING_STD, True)) & _
                                 "Public Overrides Function GetHashCode() as Integer" & Environment.NewLine & _
                                 Environment.NewLine & _
                                 Utils.GetStdComment(S_HASHING_TODO, True) & Environment.NewLine & _
                                 GetHashingCodeSuggested() & Environment.NewLine & _
                                 Environment.NewLine & _
                                     "End Function" & Environment.NewLine
            End If

        End Function

        ''' <summary>
        ''' Same rule as the C# version using Xor and a Try/Catch block; fields A and B give Return
        ''' A.GetHashCode() Xor B.GetHashCode(), while no fields or an exception give
        ''' MyBase.GetHashCode() for reference types and 0 for value types.
        ''' </summary>
        Private Function GetHashingCodeSuggested() As String

            Dim sRetVal As String = ""
            Dim sCode As String
            Dim sField As String = ""
            Dim sDefault As String
            Dim i, mx As Integer

            sCode = ""
            sDefault = ""
            If bRefType Then
                sDefault = Utils.GetStdComment(S_EQUALS_DEFAULT, True) & _
                           "Return MyBase.GetHashCode()"
            Else
                sDefault = Utils.GetStdComment(S_EQUALS_DEFAULT, True) & _
                           "Return 0"
            End If

            Try
                sCode = ""
                mx = mm_colVarNames.Count
                If mx > 0 Then
                    For i = 1 To mx
                        sField = mm_colVarNames.Item(i)
                        If sCode.Length = 0 Then
                            sCode = sCode & sField & ".GetHashCode()"
                        Else
                            sCode = sCode & " Xor " & sField & ".GetHashCode()"
                        End If
                    Next i
                    sCode = "Try" & Environment.NewLine & _
                            "Return " & sCode & Environment.NewLine & _
                            "Catch" & Environment.NewLine & _
                            sDefault & Environment.NewLine & _
                            "End Try"
                End If
            Catch
                sCode = ""
            End Try

            If sCode.Length = 0 Then
                sCode = sDefault
            End If

            sRetVal = sCode + Environment.NewLine
            GetHashingCodeSuggested = sRetVal

        End Function

        ''' <summary>
        ''' Unlike the C# explicit implementation, this emits a Public Clone function bound to
        ''' ICloneable.Clone with an Implements clause, which requires the Implements line that
        ''' GenerateCode adds to the type.
        ''' </summary>
        Private Function GetCloneCode(ByVal GenerateXmlComments As Boolean) As String

            GetCloneCode = ""

            If bClone Then

                GetCloneCode = GetCloneCode & Environment.NewLine & _
                               IIf(GenerateXmlComments, Utils.GetXmlComment( _
                                                   S_CLONE_XML_SUMMARY, _
                                                   IIf(bShallow, S_CLONE_XML_REMARKS_SHALLOW, _
                                                                 S_CLONE_XML_REMARKS_DEEP), True), _
                                                   Utils.GetStdComment( _
                                                   IIf(bShallow, S_CLONE_STD_SHALLOW, _
                                                                 S_CLONE_STD_DEEP), True)) & _
                                     "Public Function Clone() as Object Implements ICloneable.Clone" & Environment.NewLine & _
                                     Environment.NewLine
                If bShallow Then
                    GetCloneCode = GetCloneCode + Utils.GetStdComment(S_CLONE_CODE, True) & _
                                                  "Return MemberwiseClone()" & _
                                                  Environment.NewLine
                Else
                    GetCloneCode = GetCloneCode + GetDeepCloneCode(bProvide, GenerateXmlComments) & _
                                                  Environment.NewLine
                End If
                GetCloneCode = GetCloneCode + Environment.NewLine & "End Function" & Environment.NewLine
            End If

        End Function

        ''' <summary>
        ''' Same serialization round trip as the C# version, written with Dim ... As New
        ''' declarations and line continuations, and using AddAttributeVB to mark the type
        ''' Serializable when needed.
        ''' </summary>
        Private Function GetDeepCloneCode(ByVal ProvideCode As Boolean, _
                                          ByVal GenerateXmlComments As Boolean) As String

            Dim sMemoryStreamVar As String = ""
            Dim sFormatterVar As String = ""
            Dim sItemCloneVar As String = ""

            sMemoryStreamVar = m_oStdNames.GetStdVariableName("Buffer", "System.IO.MemoryStream", 0, EFileType.EFile_Basic)
            sFormatterVar = m_oStdNames.GetStdVariableName("Serializer", "System.Runtime.Serialization" & _
                                               ".Formatters.Binary.BinaryFormatter", 0, EFileType.EFile_Basic)
            sItemCloneVar = m_oStdNames.GetStdVariableName("ItemClone", "System.Object", 0, EFileType.EFile_Basic)

            If ProvideCode Then
                If Not Globals_Local.TypeHasAttribute(mm_CodeType, "Serializable") Then _
                Globals_Local.AddAttributeVB(mm_CodeType, "Serializable")
                GetDeepCloneCode = "Dim " & sMemoryStreamVar & _
                                       " As New System.IO.MemoryStream()" & Environment.NewLine & _
                                   "Dim " & sFormatterVar & _
                                        " As New System.Runtime.Serialization.Formatters.Binary" & _
                                           ".BinaryFormatter( _" & Environment.NewLine & _
                                   "    Nothing, _" & Environment.NewLine & _
                                   "    New System.Runtime.Serialization.StreamingContext( _" & _
                                            Environment.NewLine & _
                                   "        System.Runtime.Serialization" & _
                                             ".StreamingContextStates.Clone))" & Environment.NewLine & _
                                   "Dim " & sItemCloneVar & " As Object" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   Utils.GetStdComment(S_DEEPCLONE_SERIALIZE, True) & sFormatterVar & _
                                       ".Serialize(" & sMemoryStreamVar & ", Me)" & _
                                       Environment.NewLine & Environment.NewLine & _
                                   Utils.GetStdComment(S_DEEPCLONE_MOVEPOINTER, True) & sMemoryStreamVar & _
                                       ".Seek(0, System.IO.SeekOrigin.Begin)" & _
                                       Environment.NewLine & Environment.NewLine & _
                                   Utils.GetStdComment(S_DEEPCLONE_DESERIALIZE, True) & sItemCloneVar & _
                                       " = " & sFormatterVar & ".Deserialize(" & _
                                       sMemoryStreamVar & ")" & Environment.NewLine & _
                                       Environment.NewLine & _
                                   Utils.GetStdComment(S_DEEPCLONE_RELEASE, True) & sMemoryStreamVar & _
                                       ".Close()" & Environment.NewLine & Environment.NewLine & _
                                   Utils.GetStdComment(S_DEEPCLONE_RETURN, True) & "Return " & sItemCloneVar
            End If

        End Function

        ''' <summary>
        ''' Same field selection as the C# generator: every non-constant variable member, in member
        ''' order, into a fresh 1-based Collection, with exceptions while reading a field's type
        ''' swallowed.
        ''' </summary>
        Private Sub GetVarNamesCollection()

            mm_colVarNames = New Microsoft.VisualBasic.Collection()

            Dim i, mx As Integer
            Dim bIsInterfaceField As Boolean
            Dim iCodeType As CodeType
            Dim oElement As CodeElement
            Dim ocodevariable As CodeVariable

            mx = mm_CodeType.Members.Count
            If mx = 0 Then Exit Sub

            For i = 1 To mx
                oElement = mm_CodeType.Members.Item(i)
                If oElement.Kind = vsCMElement.vsCMElementVariable Then
                    ocodevariable = oElement
                    If Not ocodevariable.IsConstant Then
                        bIsInterfaceField = False
                        Try
                            iCodeType = ocodevariable.Type.CodeType
                            If iCodeType.Name.Length > 2 Then
                                If iCodeType.Name.StartsWith("I") Then
                                    If iCodeType.Name.Substring(1, 1) = iCodeType.Name.Substring(1, 1).ToUpper Then
                                    End If
                                End If
                            End If
                        Catch
                            bIsInterfaceField = False
                        End Try
                        If Not bIsInterfaceField Then
                            mm_colVarNames.Add(ocodevariable.Name, Nothing, Nothing, Nothing)
                        End If
                    End If
                End If
            Next i

        End Sub

    End Class

End Class
