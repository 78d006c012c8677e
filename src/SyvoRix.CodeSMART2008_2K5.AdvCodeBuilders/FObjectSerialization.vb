' A modal dialog that lists the non-constant fields of the code type at the editor caret and
' inserts serialization support for the checked fields into that type, as Visual Basic or C#. Init
' must run first: it finds the type, fills the shared m_ReturnType table with field name to type
' text, and fills the checklist. GenerateCode then shows the dialog. If Insert was clicked, it
' builds the text with CGenerateVBCode or CGenerateCSCode, adds the Serializable attribute and the
' ISerializable interface where they are missing, and inserts and formats the text before the end
' of the type body inside one undo context. The remaining handlers keep the Insert button's
' enabled state and a delayed hint label up to date.
Imports EnvDTE
Imports System.Collections

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Globals.Utils
Imports CyvaTor

''' <summary>
''' The form owns both generator classes, the dialog state and the persisted option values; the
''' generators read the checked fields straight from the form's list box and the field types from
''' the shared m_ReturnType table.
''' </summary>
Friend Class FObjectSerialization
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Comment text placed above the generated deserialization constructor, as an XML comment or a
    ''' standard comment depending on the Generate Comments option.
    ''' </summary>
    Const S_DESER_XML As String = "Deserialization constructor"
    Const S_SER_XML As String = "Serialization method. Inherited from the ISerializable interface."

#Region "Class CGenerateVBCode"

    ''' <summary>
    ''' Builds the Visual Basic text for GetObjectData and the deserialization constructor from the
    ''' checked list entries; it reads m_ReturnType, so it is only usable after Init has filled that
    ''' table.
    ''' </summary>
    Private Class CGenerateVBCode

        Private mm_CodeType As CodeType
        Private ckFields As CheckedListBox
        ''' <summary>
        ''' Flags taken from the Serialization and Deserialization check boxes; a False flag makes
        ''' the matching generator return an empty string.
        ''' </summary>
        Private m_SerOk As Boolean, m_DeserOk As Boolean

        Sub New(ByVal ctCodeType As CodeType, _
                ByVal cklb As CheckedListBox, _
                ByVal SerOk As Boolean, _
                ByVal DeserOk As Boolean)

            mm_CodeType = ctCodeType
            ckFields = cklb
            m_SerOk = SerOk
            m_DeserOk = DeserOk
        End Sub

        '
        ' Generates the code
        '
        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                                ByVal GenerateXmlComments As Boolean) As String

            'Ensures the Serializable attribute has been applied in the type.
            If TypeHasAttribute(mm_CodeType, "Serializable") = False Then
                ' Adding the attribute changes the code model of the type while the text is being
                ' built, so it happens inside the undo context opened by GenerateCode and is
                ' undone together with the insertion.
                mm_CodeType.AddAttribute("Serializable", "")
            End If

            ' Serialization text comes first, then deserialization; either part may be empty, so
            ' with both options off the result is just the trailing newline.
            Dim sTemp As String = GetSerializationCode(GenerateXmlComments) & _
                                    GetDeserializationCode(GenerateXmlComments)

            If EncloseInRegion = True Then
                ' The region wraps both members together; the empty last argument means no indent
                ' text is passed for Visual Basic, unlike the C# generator.
                sTemp = ApplyRegion(sTemp, "Object serialization/deserialization", ELanguageType.eltVBasic, "")
            End If

            sTemp &= Environment.NewLine

            Return sTemp
        End Function

        '
        ' Generates the Serialization code
        '
        Private Function GetSerializationCode(ByVal GenerateXmlComments As Boolean) As String
            Dim sCode As String = ""

            ' Nothing is emitted when serialization is off, and GenerateCode then skips adding the
            ' Implements line as well.
            If m_SerOk = False Then Return sCode

            Dim iCount As Integer
            Dim sPars As String = ""
            sPars = ""

            ' One AddValue line per checked entry, using the field name both as the stored key and
            ' as the value expression; for a field named count this produces
            ' info.AddValue("count", count).
            For iCount = 0 To ckFields.CheckedItems.Count - 1
                sPars &= "info.AddValue(""" & ckFields.CheckedItems.Item(iCount).ToString & """, " & ckFields.CheckedItems.Item(iCount).ToString & ")" & Environment.NewLine
            Next

            ' IIf evaluates both arguments, so both comment helpers are called and only the chosen
            ' result is kept; True here and False in the C# generator is the only difference
            ' passed to them.
            sCode = Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, GetXmlComment(S_SER_XML, "", True), GetStdComment(S_SER_XML, True))) & _
                    "Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _" & Environment.NewLine & _
                    "                         ByVal context as System.Runtime.Serialization.StreamingContext) _" & Environment.NewLine & _
                    "       Implements System.Runtime.Serialization.ISerializable.GetObjectData" & Environment.NewLine & _
                    Environment.NewLine & _
                    sPars & Environment.NewLine & _
                    "End Sub" & Environment.NewLine

            Return sCode
        End Function

        '
        ' Generates the deserialization code
        '
        Private Function GetDeserializationCode(ByVal GenerateXmlComments As Boolean) As String
            Dim sCode As String = ""

            ' Only the checked entries matter here; unchecked fields keep their default values in
            ' the generated constructor.
            If m_DeserOk = False Then Return sCode
            Dim sAccessModif As String = ""
            Dim iCount As Integer
            Dim sPars As String = ""
            sPars = ""
            Dim sFieldName As String
            Dim sFieldReturnType As String

            For iCount = 0 To ckFields.CheckedItems.Count - 1

                sFieldName = ""
                sFieldReturnType = ""
                sFieldName = ckFields.CheckedItems.Item(iCount)

                ' The type text was captured from the code model in Init, keyed by field name, so
                ' the list entry text must match the member name exactly.
                sFieldReturnType = m_ReturnType.Item(sFieldName)

                ' For a field count whose type text is Integer this produces count =
                ' CType(Info.GetValue("count", GetType(Integer)), Integer), using the same key
                ' that GetSerializationCode passes to AddValue.
                sPars &= sFieldName & " = CType(Info.GetValue(""" & sFieldName & """, GetType(" & sFieldReturnType & ")), " & sFieldReturnType & ")" & Environment.NewLine
            Next

            ' Classes get a Protected constructor and structures a Public one; any other kind
            ' leaves the modifier empty, although Init already rejects enums and modules.
            If mm_CodeType.Kind = vsCMElement.vsCMElementClass Then
                sAccessModif = "Protected "
            ElseIf mm_CodeType.Kind = vsCMElement.vsCMElementStruct Then
                sAccessModif = "Public "
            End If

            ' The constructor is emitted as Sub New with the SerializationInfo and
            ' StreamingContext parameters, which is the signature the runtime formatters look up
            ' when deserializing.
            sCode = Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, GetXmlComment(S_DESER_XML, "", True), GetStdComment(S_DESER_XML, True))) & _
                    sAccessModif & "Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _" & Environment.NewLine & _
                    "                  ByVal context as System.Runtime.Serialization.StreamingContext)" & Environment.NewLine & _
                    Environment.NewLine & _
                    sPars & Environment.NewLine & _
                    "End Sub" & Environment.NewLine

            Return sCode
        End Function

    End Class

    '
    ' Class CGenerateCSCode. Generates code in C# for the specified CodeType
    '
    Private Class CGenerateCSCode

        Private mm_CodeType As CodeType
        Private ckFields As CheckedListBox
        Private m_SerOk As Boolean, m_DeserOk As Boolean
        ''' <summary>
        ''' Indent text computed by GetCSIndent for the target type and handed to ApplyRegion so the
        ''' region lines line up with the class body.
        ''' </summary>
        Private sCSIndent As String = ""

        Sub New(ByVal ctCodeType As CodeType, _
                ByVal cklb As CheckedListBox, _
                ByVal SerOk As Boolean, _
                ByVal DeserOk As Boolean, _
                ByVal CSIndent As String)

            mm_CodeType = ctCodeType
            ckFields = cklb
            m_SerOk = SerOk
            m_DeserOk = DeserOk
            sCSIndent = CSIndent
        End Sub

        '
        'Progress the code gen through stages
        '
        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                                ByVal GenerateXmlComments As Boolean) As String

            ' Unlike the Visual Basic generator, the text is built before the attribute and
            ' interface are added to the type; the text is not inserted until GenerateCode does so
            ' afterwards.
            Dim sTemp As String = GetSerializationCode(GenerateXmlComments) & _
                                    GetDeserializationCode(GenerateXmlComments)

            If EncloseInRegion = True Then
                sTemp = ApplyRegion(sTemp, "Object serialization/deserialization", ELanguageType.eltCSharp, sCSIndent)
            End If

            'Ensures the Serializable attribute has been applied in the type.
            If TypeHasAttribute(mm_CodeType, "Serializable") = False Then
                ' Applied even when only deserialization is selected, since the formatter needs
                ' the attribute for either direction.
                mm_CodeType.AddAttribute("Serializable", "")
            End If

            'Ensures the ISerializable interface has been implemented in the type.
            If m_SerOk AndAlso TypeHasInterface(mm_CodeType, "ISerializable", True, True) = False Then
                ' Added only when serialization is requested, because the generated GetObjectData
                ' is an explicit interface implementation and needs the interface on the type to
                ' compile.
                AddInterfaceCS(mm_CodeType, "System.Runtime.Serialization.ISerializable", True, True)
            End If

            sTemp &= Environment.NewLine

            Return sTemp
        End Function

        '
        ' Generates the Serialization code
        '
        Private Function GetSerializationCode(ByVal GenerateXmlComments As Boolean) As String
            Dim sCode As String = ""

            If m_SerOk = False Then Return sCode

            Dim iCount As Integer
            Dim sPars As String = ""
            sPars = ""

            For iCount = 0 To ckFields.CheckedItems.Count - 1
                ' Same key-and-value pattern as the Visual Basic version, with a semicolon; for
                ' count this gives info.AddValue("count", count);.
                sPars &= "info.AddValue(""" & ckFields.CheckedItems.Item(iCount).ToString & """, " & ckFields.CheckedItems.Item(iCount).ToString & ");" & Environment.NewLine
            Next

            ' GetObjectData is written as an explicit ISerializable implementation, so it has no
            ' access modifier and is reachable only through the interface.
            sCode = Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, GetXmlComment(S_SER_XML, "", False), GetStdComment(S_SER_XML, False))) & _
                    "void System.Runtime.Serialization.ISerializable.GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    sPars & _
                    "}" & Environment.NewLine

            Return sCode
        End Function

        '
        ' Generates the deserialization code
        '
        Private Function GetDeserializationCode(ByVal GenerateXmlComments As Boolean) As String
            Dim sCode As String = ""

            If m_DeserOk = False Then Return sCode
            Dim sAccessModif As String = ""
            Dim iCount As Integer, sPars As String = ""
            sPars = ""
            Dim sFieldName As String, sFieldReturnType As String

            For iCount = 0 To ckFields.CheckedItems.Count - 1
                sFieldName = ""
                sFieldReturnType = ""
                sFieldName = ckFields.CheckedItems.Item(iCount)

                sFieldReturnType = m_ReturnType.Item(sFieldName)
                ' For a field count of type text int this yields count = (int)
                ' info.GetValue("count", typeof(int));, the cast mirroring the CType in the Visual
                ' Basic version.
                sPars &= sFieldName & " = (" & sFieldReturnType & ") info.GetValue(""" & _
                        sFieldName & """, typeof(" & sFieldReturnType & "));" & Environment.NewLine

            Next

            If mm_CodeType.Kind = vsCMElement.vsCMElementClass Then
                sAccessModif = "protected "
            ElseIf mm_CodeType.Kind = vsCMElement.vsCMElementStruct Then
                sAccessModif = "public "
            End If

            ' The C# constructor takes the type's simple name from the code model, so it matches
            ' the declared class or struct name.
            sCode = Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, GetXmlComment(S_DESER_XML, "", False), GetStdComment(S_DESER_XML, False))) & _
                    sAccessModif & mm_CodeType.Name & "(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    sPars & _
                    "}" & Environment.NewLine

            Return sCode
        End Function
    End Class

#End Region

    ''' <summary>
    ''' Settings subkey under which the four option check boxes are stored in the current-user
    ''' settings object.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\ObjectSerialization"
    Private m_dteMain As DTE
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    Private m_oDBServer As Globals.DbServer
    Private m_Workspace As DAO.Workspace
    Private m_oFormRestore As Globals.FormRestore
    ''' <summary>
    ''' Set by the Insert and Cancel handlers and read by GenerateCode once ShowDialog returns; only
    ''' True leads to code insertion.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Value passed in by the caller; a value above zero makes the Insert handler show a warning
    ''' before closing.
    ''' </summary>
    Private m_iTimes As Integer
    Private m_eLanguageType As ELanguageType
    Private m_oSupp As New CSuppGlobal

    Private m_TextDoc As TextDocument
    Private m_CodeType As CodeType
    ''' <summary>
    ''' Shared so that the nested generator classes can read it; Init replaces it with a new table
    ''' on each call, so it always describes the type chosen by the latest Init.
    ''' </summary>
    Private Shared m_ReturnType As Hashtable

    ''' <summary>
    ''' Timer that delays hint updates; it is created lazily by SetDelayedHint and released in
    ''' OnClosing.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String
    Private sHintcklbFields As String
    Private sHintckbSerialization As String
    Private sHintckbDeserialization As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintcmdHelp As String
    Private sHintcmdCancel As String
    Private sHintcmdInsert As String
    Private sHintllbAllOn As String
    Private sHintllbAllOff As String
    Private sHintbtnStandards As String

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns False when no usable insertion point exists or the caret sits in an enum or module;
    ''' on True, m_CodeType, m_TextDoc, m_ReturnType and the checklist are ready for GenerateCode.
    ''' </summary>
    Public Function Init(ByVal DteObject As DTE, _
                         ByVal AddinObject As AddIn, _
                         ByVal AppSettingsObject_HKCU As CAppSettings, _
                         ByVal AppSettingsObject_HKLM As CAppSettings, _
                         ByVal oDBServer As Globals.DbServer, _
                         ByVal oWorkspace As DAO.Workspace, _
                         ByVal iTimes As Integer) As Boolean
        m_iTimes = iTimes

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer
        m_Workspace = oWorkspace
        Dim ctPossibleClass As CodeType = Nothing
        Dim cnsPossibleNamespace As CodeNamespace = Nothing
        m_oSupp.InitHtmlHelp()

        ' Fills m_TextDoc and the candidate type through ByRef arguments; the True, True, False
        ' flags are passed through to the shared helper as given.
        If CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, ctPossibleClass, cnsPossibleNamespace, True, True, False) = False Then
            Return False
        Else
            ' Enums and modules cannot take instance fields or constructors of this form, so the
            ' user is warned and Init reports failure.
            Select Case ctPossibleClass.Kind
                Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementModule
                    MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                    Return False
            End Select

            m_CodeType = ctPossibleClass

            ' Restores the four option check boxes before the field list is filled; their
            ' CheckedChanged handlers run here against an empty list, so the Insert button state
            ' is recomputed later in GenerateCode.
            LoadControlsStatus()

            m_ReturnType = New Hashtable

            Dim cePossible As CodeElement
            Dim cvVar As CodeVariable
            Dim bIncludeField As Boolean, cePos As CodeElement

            ' Only direct members of the type are examined, and constants are skipped, since a
            ' constant has no per-instance value to store.
            For Each cePossible In m_CodeType.Members

                If TypeOf (cePossible) Is CodeVariable Then
                    cvVar = cePossible
                    If cvVar.IsConstant = False Then
                        'Add to the hash the field name and it's return type.
                        m_ReturnType.Add(cvVar.Name, cvVar.Type.AsString)

                        bIncludeField = True
                        For Each cePos In cvVar.Attributes
                            ' The attribute is compared by full name, so a field marked with the
                            ' NonSerialized attribute is matched whether the source wrote it short
                            ' or qualified.
                            If cePos.FullName = "System.NonSerializedAttribute" Then
                                'Don't show it in the list because we would not want to have it serialized
                                bIncludeField = False
                                Exit For
                            End If
                        Next

                        ' The field is always listed; bIncludeField only decides whether it starts
                        ' checked, so NonSerialized fields appear unchecked.
                        cklbFields.Items.Add(cePossible.Name, bIncludeField)

                    End If
                End If
            Next

            ' With no fields there is nothing to serialize, so the list is replaced by a notice
            ' and every option control is disabled.
            If cklbFields.Items.Count = 0 Then
                cklbFields.Visible = False
                lblTypeHasNoFields.Visible = True
                llbAllOn.Enabled = False
                llbAllOff.Enabled = False

                ckbSerialization.Enabled = False
                ckbDeserialization.Enabled = False
                chkEncloseTheInsertedTextInARegion.Enabled = False
                chkGenerateComments.Enabled = False
            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' Expects Init to have returned True; it shows the dialog and, after Insert, generates,
    ''' inserts and formats the code.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)
        m_eLanguageType = eeLanguageType

        ' Sets the initial Insert state from the field list alone, since the CheckedChanged
        ' handlers that also test the option boxes ran while the list was still empty.
        cmdInsert.Enabled = AtLeastOneChecked()

        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case ELanguageType.eltCSharp
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
        End Select

        ' Blocks until the dialog closes; the Insert and Cancel handlers decide m_bOK before
        ' control returns here.
        Me.ShowDialog()

        If m_bOK = False Then Exit Sub

        ' Option choices are saved only on Insert, so cancelling leaves the previously stored
        ' values in place.
        SaveControlsStatus()

        Try
            ' Everything that follows, including attribute and interface changes made by the
            ' generators, becomes a single undo step named after the type.
            m_dteMain.UndoContext.Open("Implement object serialization/deserialization for: " & m_CodeType.Name, False)

            Dim sCode As String = ""

            Select Case eeLanguageType
                Case ELanguageType.eltVBasic
                    Dim oVB As New FObjectSerialization.CGenerateVBCode(m_CodeType, cklbFields, ckbSerialization.Checked, ckbDeserialization.Checked)
                    sCode = oVB.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked)

                Case ELanguageType.eltCSharp
                    ' The C# indent is computed from the type before any text is inserted.
                    Dim oCS As New FObjectSerialization.CGenerateCSCode(m_CodeType, cklbFields, ckbSerialization.Checked, ckbDeserialization.Checked, GetCSIndent(m_CodeType, Nothing))
                    sCode = oCS.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked)

                Case ELanguageType.eltUnknown
                    'Do nothing
                    sCode = ""
            End Select

            Dim epStart As EditPoint = Nothing
            Dim epEnd As EditPoint = Nothing
            Dim iLine As Integer

            Select Case m_eLanguageType
                Case ELanguageType.eltCSharp
                    ' The body end point of a C# type is at its closing brace; moving to the start
                    ' of that line makes the code land just above the brace.
                    epStart = m_CodeType.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint()
                    iLine = epStart.Line
                    epEnd = epStart.CreateEditPoint
                    epEnd.StartOfLine()
                    epEnd.Insert(sCode)

                Case ELanguageType.eltVBasic

                    If ckbSerialization.Checked AndAlso TypeHasInterface(m_CodeType, "ISerializable", True, True) = False Then
                        ' Visual Basic declares interfaces with an Implements statement at the top
                        ' of the body, so the line is written before the first body line; C# gets
                        ' its interface through the code model in CGenerateCSCode instead.
                        epStart = VBGetFirstBodyLine(m_CodeType)

                        'Have found the insertion point. Will write before it.
                        epStart.StartOfLine()
                        epStart.Insert("Implements System.Runtime.Serialization.ISerializable" & _
                                       Environment.NewLine)
                    End If

                    'Just search again for the End Class statement because when we 
                    'add the fields, the EndPoint of the class changed.
                    epStart = m_CodeType.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint()
                    ' iLine keeps the first line of the inserted block so formatting and caret
                    ' placement can start there after epEnd has moved past the text.
                    iLine = epStart.Line
                    epEnd = epStart.CreateEditPoint
                    epEnd.StartOfLine()
                    epEnd.Insert(sCode)

                Case ELanguageType.eltUnknown
                    'Do nothing
            End Select

            ' With an unknown language no edit points exist, so formatting is skipped.
            If Not ((epStart Is Nothing) Or (epEnd Is Nothing)) Then
                ' SmartFormat runs from the start of the first inserted line to epEnd, which
                ' Insert has left after the new text, so only the inserted block is reformatted.
                epStart.MoveToLineAndOffset(iLine, 1)
                epStart.SmartFormat(epEnd)
            End If

            ' The caret is moved to the start of the inserted code and scrolled into view.
            Dim tsSel As TextSelection = m_TextDoc.Selection
            tsSel.MoveToLineAndOffset(iLine, 1)
            tsSel.ActivePoint.TryToShow()

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while inserting the generated code.", ex)
        Finally
            ' The undo context is closed in Finally so that a failed insertion does not leave it
            ' open.
            m_dteMain.UndoContext.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The local m_oSupp hides the form field of the same name and is used only for the warning.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
        Dim m_oSupp As CSuppGlobal = New CSuppGlobal

        If m_iTimes > 0 Then
            m_oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        Me.Close()
        ' ShowDialog returns only after this handler finishes, so the flag is set before
        ' GenerateCode reads it even though Close is called first.
        m_bOK = True
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        m_bOK = False
    End Sub

    Private Sub cklbFields_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cklbFields.SelectedValueChanged
        UpdateInsert()
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the list updates its check state, so CheckedItems cannot be used here
    ''' and the pending value must be combined with the other items.
    ''' </summary>
    Private Sub cklbFields_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles cklbFields.ItemCheck
        ' ItemCheck fires before the state changes, so the new value of this item is used.
        Dim bChecked As Boolean = (e.NewValue = CheckState.Checked)
        ' Example: with two fields where only item 0 is checked, unchecking item 0 starts bChecked
        ' False, item 1 is unchecked, so Insert becomes disabled.
        For i As Integer = 0 To Me.cklbFields.Items.Count - 1
            If i <> e.Index AndAlso Me.cklbFields.GetItemCheckState(i) = CheckState.Checked Then
                bChecked = True
            End If
        Next
        ' Insert needs at least one of the two options and at least one checked field.
        cmdInsert.Enabled = ((ckbSerialization.Checked Or ckbDeserialization.Checked) And bChecked)
    End Sub

    ''' <summary>
    ''' Returns False for an empty list, since the loop then never runs.
    ''' </summary>
    Private Function AtLeastOneChecked() As Boolean
        ' This function is to determine if at least one switch is checked
        On Error Resume Next

        Dim bDoesExist As Boolean = False
        Dim li As Integer
        With Me.cklbFields
            ' The loop runs from 1 to Count and reads index li - 1, so it covers items 0 to Count
            ' - 1 and returns on the first checked one.
            For li = 1 To .Items.Count
                If .GetItemCheckState(li - 1) = CheckState.Checked Then
                    Return True
                End If
            Next
        End With

        Return bDoesExist
    End Function

    Private Sub ckbDeserialization_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbDeserialization.CheckedChanged
        UpdateInsert()
    End Sub

    Private Sub ckbSerialization_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbSerialization.CheckedChanged
        UpdateInsert()
    End Sub

    ''' <summary>
    ''' Shared by the option check boxes, the All On and All Off links and selection changes; it
    ''' reads the check states already applied, unlike the ItemCheck handler.
    ''' </summary>
    Private Sub UpdateInsert()

        cmdInsert.Enabled = (ckbSerialization.Checked Or ckbDeserialization.Checked) And _
                            AtLeastOneChecked()

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_ObjSerialization.htm")

        Catch ex As System.Exception
            Globals.Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    Private Sub LoadControlsStatus()
        With m_oAppSettings_HKCU
            ' A default of 1 means each option starts checked when nothing has been stored yet;
            ' the stored 1 or 0 is converted to the check box's Boolean.
            ckbSerialization.Checked = .GetSetting(S_REG_KEY, "Serialization", 1)
            ckbDeserialization.Checked = .GetSetting(S_REG_KEY, "Deserialization", 1)

            chkEncloseTheInsertedTextInARegion.Checked = .GetSetting(S_REG_KEY, "EncloseInRegion", 1)
            chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateXmlComments", 1)
        End With
    End Sub

    Private Sub SaveControlsStatus()
        With m_oAppSettings_HKCU
            ' Values are stored as 1 or 0 so LoadControlsStatus can read them back with the same
            ' default.
            .SaveSetting(S_REG_KEY, "Serialization", IIf(ckbSerialization.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Deserialization", IIf(ckbDeserialization.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))
        End With
    End Sub

    ''' <summary>
    ''' Each step has its own Try, so a failure in stopping the timer or saving the position does
    ''' not prevent the base closing logic from running.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not Me.oTmrDelayedHint Is Nothing Then
            Try : Me.oTmrDelayedHint.Stop() : Catch : End Try
            Me.oTmrDelayedHint = Nothing
        End If
        ' m_oFormRestore is created in the Load handler; the position restored there is written
        ' back here.
        Try : m_oFormRestore.SavePosition(Me) : Catch : End Try
        m_oFormRestore = Nothing
        Try : MyBase.OnClosing(e) : Catch : End Try
    End Sub

    Private Sub cklbFields_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cklbFields.Enter
        On Error Resume Next
        lblHint.Text = sHintcklbFields
        ' Gives the list a selected item when it gains focus; with an empty list Items.Item(0)
        ' raises an error, which On Error Resume Next skips.
        If cklbFields.SelectedItems.Count = 0 Then
            cklbFields.SelectedItem = cklbFields.Items.Item(0)
        End If
    End Sub

    Private Sub ckbSerialization_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbSerialization.Enter
        lblHint.Text = sHintckbSerialization
    End Sub

    Private Sub ckbDeserialization_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbDeserialization.Enter
        lblHint.Text = sHintckbDeserialization
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private Sub cmdInsert_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub

    Private Sub llbAllOn_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOn.LinkClicked
        On Error Resume Next

        Dim li As Integer
        With Me.cklbFields
            For li = 0 To .Items.Count - 1
                ' Every SetItemCheckState raises ItemCheck, and UpdateInsert below then recomputes
                ' the Insert state from the final check states.
                .SetItemCheckState(li, CheckState.Checked)
            Next
        End With
        UpdateInsert()
    End Sub

    Private Sub llbAllOn_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbAllOn.Enter
        lblHint.Text = sHintllbAllOn
    End Sub

    Private Sub llbAllOff_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOff.LinkClicked
        On Error Resume Next

        Dim li As Integer
        With Me.cklbFields
            For li = 0 To .Items.Count - 1
                .SetItemCheckState(li, CheckState.Unchecked)
            Next
        End With
        UpdateInsert()
    End Sub

    Private Sub llbAllOff_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbAllOff.Enter
        lblHint.Text = sHintllbAllOff
    End Sub

#Region " ON LOAD "

    ''' <summary>
    ''' Errors during the font and hint setup are ignored so the dialog still opens.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        SetControlFont(cklbFields, m_dteMain)

        SetHintVariables()

        ' Passing -1, -1 makes ShowDescription always accept, so the default hint is scheduled
        ' when the form loads.
        ClearDescription(-1, -1)
    End Sub

#End Region

    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try
            Dim dlg As New Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_Workspace)

            dlg.ShowManager()

            dlg = Nothing
        Catch exc As Exception
            ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", exc)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

#Region " NEW CODE 4/28/2006 "

    ''' <summary>
    ''' Hint texts keyed to each control, used by both the Enter handlers and the mouse-move
    ''' handlers.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintcklbFields = "Use this list to select the active type's fields that you want to be persisted and recollected through serialization mechanisms."
        sHintckbSerialization = "Check this option to allow for the active type's selected fields to be serialized (written)."
        sHintckbDeserialization = "Check this option to allow for the active type's selected fields to be deserialized (read)."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintcmdInsert = "Click to close this dialog and insert the generated code into the active document window."
        sHintllbAllOn = "Click to check all fields in the list."
        sHintllbAllOff = "Click to uncheck all fields in the list."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."
    End Sub

    Private Sub cklbFields_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cklbFields.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcklbFields)
    End Sub

    Private Sub ckbSerialization_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbSerialization.MouseMove
        SetDelayedHint(e.X, e.Y, sHintckbSerialization)
    End Sub

    Private Sub ckbDeserialization_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbDeserialization.MouseMove
        SetDelayedHint(e.X, e.Y, sHintckbDeserialization)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdCancel)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdInsert)
    End Sub

    Private Sub llbAllOn_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbAllOn.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbAllOn)
    End Sub

    Private Sub llbAllOff_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbAllOff.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbAllOff)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' Schedules the default hint text for the given mouse position, used when the pointer is over
    ''' the form background.
    ''' </summary>
    Private Sub ClearDescription( _
                         ByVal X As Integer, _
                         ByVal Y As Integer)

        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Restarts the 500 ms timer only when the hint text differs from the one already pending, so
    ''' repeated moves over the same control do not keep delaying it.
    ''' </summary>
    Private Sub SetDelayedHint( _
                          ByVal X As Integer, _
                          ByVal Y As Integer, _
                          Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")

        ' Gives up when the pointer has not moved since the last call, as decided by
        ' ShowDescription.
        If ShowDescription(X, Y) = False Then Exit Sub

        'If it changed, or has to re-eval after a X | Y change
        If sHint <> sDelayedHint Then
            sDelayedHint = sHint
            ' The timer is created on first use; SynchronizingObject set to the form makes Elapsed
            ' run on the UI thread so it can update lblHint.
            If Me.oTmrDelayedHint Is Nothing Then
                Me.oTmrDelayedHint = New System.Timers.Timer
                Me.oTmrDelayedHint.Interval = 500
                Me.oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop followed by Start resets the countdown, so the hint appears 500 ms after the
            ' last change of text.
            Me.oTmrDelayedHint.Stop()
            Me.oTmrDelayedHint.Start()
        End If

    End Sub

    Private Sub oTmrDelayedHint_Elapsed( _
                ByVal sender As Object, _
                ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' The timer is stopped first so each scheduled hint is shown once rather than every 500
        ' ms.
        Me.oTmrDelayedHint.Stop()

        ' An empty pending hint falls back to the default instruction text.
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub

    ''' <summary>
    ''' Reports whether a hint update should go ahead for this pointer position, remembering the
    ''' last position in static variables shared by all callers.
    ''' </summary>
    Private Function ShowDescription( _
                          Optional ByVal X As Integer = -1, _
                          Optional ByVal Y As Integer = -1) As Boolean

        Static iLastY As Integer
        Static iLastX As Integer
        Dim bShow As Boolean

        ' The pair -1, -1 always passes and does not overwrite the stored position; for example,
        ' (10, 20) passes once, a second (10, 20) is rejected, and (11, 20) passes and becomes the
        ' new stored position.
        If X = -1 And Y = -1 Then
            bShow = True
        ElseIf iLastX = X And iLastY = Y Then
            bShow = False
        Else
            iLastX = X
            iLastY = Y
            bShow = True
        End If

        Return bShow
    End Function

    ''' <summary>
    ''' Restores the saved window position and creates the object that OnClosing uses to store it
    ''' again.
    ''' </summary>
    Private Sub FObjectSerialization_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_oFormRestore = New Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)
        'Restore
        m_oFormRestore.GetPosition(Me)
    End Sub

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moving over the form background resets the hint to the default text once the pointer
        ' actually changes position.
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

End Class
