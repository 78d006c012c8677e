' Dialog that gathers the options for a new exception class, builds its Visual Basic or C# source
' and inserts it into the active document through EnvDTE. Init must run first: it stores the
' environment objects in shared fields, creates the shared CNameBuilder and locates the insertion
' target. GenerateCode then fills the modifier list, shows the form modally and, when the user
' confirms, passes the control values to CGenerateVbCode or CGenerateCsCode, which read the shared
' fields directly. Additional fields are kept as 'Name : Type' strings in lstFields and are split
' on the colon wherever they are read.
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports CyvaTor
Imports AxCsNamingStandardsNet2K5
Imports DAO

Partial Friend Class FCustomException

    '-> Message constants
    '--------------------
    Private Const S_CONSTR_TEXTMSG As String = "Constructor for an exception with text message"
    ''' <summary>
    ''' Comment texts for the generated constructors. Std_Constructor and Addit_Constructors pass
    ''' them to Utils.GetXmlComment or Utils.GetStdComment, depending on the GenerateXmlComments
    ''' flag. The ADDITFIELDS and INNEREXC variants describe the extra constructors that are built
    ''' only when additional fields exist.
    ''' </summary>
    Private Const S_CONSTR_TEXTMSG_ADDITFIELDS As String = _
                                    "Constructor for an exception with text message and additional fields"
    Private Const S_CONSTR_TEXTMSG_INNEREXC    As String = _
                                    "Constructor for an exception with text message and inner exception"
    Private Const S_CONSTR_TEXTMSG_INNEREXC_ADDITFIELDS As String = _
                                    "Constructor for an exception with text message, inner exception and " & _
                                    "additional fields"
    'Constant text message constructors
    Private Const S_CONSTR_TEXTMSGCT As String = _
                                    "Constructor for an exception with (constant) text message"
    ''' <summary>
    ''' The CT variants are chosen when bHasConstantMessage is set. Those constructors take no
    ''' message argument and pass the constant text to the base class instead.
    ''' </summary>
    Private Const S_CONSTR_TEXTMSGCT_ADDITFIELDS As String = _
                                    "Constructor for an exception with (constant) text message and " & _
                                    "additional fields"
    Private Const S_CONSTR_TEXTMSGCT_INNEREXC As String = _
                                    "Constructor for an exception with (constant) text message and inner " & _
                                    "exception"
    Private Const S_CONSTR_TEXTMSGCT_INNEREXC_ADDITFIELDS As String = _
                                    "Constructor for an exception with (constant) text message, inner " & _
                                    "exception and additional fields"
    'Serialization method comment
    Private Const S_SERMETHOD As String = _
                                    "Populates the 'Info' SerializationInfo parameter with the data needed " & _
                                    "for serialization"

    ''' <summary>
    ''' Used for the parameterless constructor's comment. S_CONSTR_DESER below labels the
    ''' constructor that receives SerializationInfo and StreamingContext.
    ''' </summary>
    Private Const S_CONSTR_DEFAULT As String = "Parameterless (default) constructor"
    Private Const S_CONSTR_DESER As String = "Deserialization constructor"

    '->Textbox default text
    '----------------------
    Private Const S_TYPE_HERE As String = "MyCustom"
    ''' <summary>
    ''' Initial class name in txtClassName. Load and txtClassName_Enter select only the first
    ''' S_TYPE_HERE.Length characters, which is 8 for "MyCustom", so typing replaces that prefix and
    ''' keeps the "Exception" suffix. Once the text differs from this default, the whole text is
    ''' selected instead.
    ''' </summary>
    Private Const S_TEXTBOX_DEFAULT As String = "MyCustomException"

    '-> Registry keys
    '----------------
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CustomExceptionClass"

    ''' <summary>
    ''' The environment objects are Shared so that the nested generator classes, which hold no
    ''' reference to the form instance, can re-initialise m_oNS with them. Each Init call overwrites
    ''' them.
    ''' </summary>
    Private Shared m_dteMain As EnvDTE.DTE
    Private Shared m_addinMain As EnvDTE.AddIn

    ''' <summary>
    ''' The HKCU object holds the per-user dialog options under S_REG_KEY. Both settings objects are
    ''' also handed to CNameBuilder and StandardsManager.
    ''' </summary>
    Private Shared m_oAppSettings_HKCU As CAppSettings
    Private Shared m_oAppSettings_HKLM As CAppSettings

    ''' <summary>
    ''' Copied from m_oDBServer in Init and passed, with m_Workspace, to every CNameBuilder.Init
    ''' call.
    ''' </summary>
    Private Shared m_DBPers As Database
    Private Shared m_DBTeam As Database
    Private Shared m_Workspace As Workspace

    ''' <summary>
    ''' Kept per instance because btnStandards_Click builds a StandardsManager from it.
    ''' </summary>
    Private m_oDBServer As DbServer
    ''' <summary>
    ''' Created in the Load handler and released in OnClosing after the form position is saved.
    ''' </summary>
    Private m_oFormRestore As FormRestore

    ''' <summary>
    ''' Wraps cmbInherits. It is created and loaded in Init before the form is shown, fed with the
    ''' accepted base type in btnOK_Click, and saved in OnClosing.
    ''' </summary>
    Private m_oSmartCombo As SmartComboBox

    ''' <summary>
    ''' Insertion target found by Globals_Local.CheckInsertionPoint in Init. GenerateCode prefers
    ''' m_CodeType, then m_CodeNamespace, then the caret line of m_TextDoc. m_CodeType stays Nothing
    ''' when the caret is outside a type.
    ''' </summary>
    Private m_TextDoc       As EnvDTE.TextDocument
    Private m_CodeType      As EnvDTE.CodeType
    Private m_CodeNamespace As EnvDTE.CodeNamespace

    ''' <summary>
    ''' Set True only by btnOK_Click, just before Close. GenerateCode reads it after ShowDialog
    ''' returns to decide whether any code is built and inserted.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Stored from Init's iTimes argument. When it is greater than zero, btnOK_Click shows a
    ''' warning before accepting.
    ''' </summary>
    Private m_iTimes As Integer
    ''' <summary>
    ''' Base type remembered from the settings. The Load handler selects it in cmbInherits when it
    ''' adds the two default entries there.
    ''' </summary>
    Private m_Inherits As String = ""
    ''' <summary>
    ''' Set by GenerateCode before the dialog opens. It decides which modifier setting OnClosing
    ''' saves and which language FAddFields is given.
    ''' </summary>
    Private m_eLanguageType As ELanguageType
    ''' <summary>
    ''' Supplies the HTML help used by btnHelp_Click; Init calls InitHtmlHelp on it.
    ''' </summary>
    Private m_oSupp As CSuppGlobal = New CSuppGlobal

    ''' <summary>
    ''' Shared naming-standards builder that both code generators use to name fields and arguments.
    ''' Init creates it, each generator constructor re-initialises it, and GenerateCode sets it to
    ''' Nothing after the code is built. A generator can therefore only be created between Init and
    ''' that point.
    ''' </summary>
    Private Shared m_oNS As CNameBuilder

    'Delayed hint support
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint text waiting for oTmrDelayedHint to fire. SetDelayedHint compares new requests against
    ''' it, so the timer is restarted only when the requested text changes.
    ''' </summary>
    Private sDelayedHint As String
    ''' <summary>
    ''' Per-control hint texts, filled by SetHintVariables during OnLoad. The Enter handlers show
    ''' them in lblHint at once; the MouseMove handlers show them after a delay.
    ''' </summary>
    Private sHinttxtClassName As String
    Private sHintcmbModifiers As String
    Private sHintcmbInherits As String
    Private sHintchkMessage As String
    Private sHinttxtMessage As String
    Private sHintchkFields As String
    Private sHintlstFields As String
    Private sHintcmdAdd As String
    Private sHintcmdRemove As String
    Private sHintbtnRename As String
    Private sHintchkSerialization As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintbtnCancel As String
    Private sHintbtnHelp As String
    Private sHintbtnInsert As String
    Private sHintbtnStandards As String

    ''' <summary>
    ''' Only the designer setup runs here. The dialog is not usable until Init has supplied the
    ''' environment objects and settings.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    '---------------------------------------------------------------------------------------
    ' Public Sub Init
    '       Initializes the controls on the form with the values of the active element
    '       Call this method before displaying the dialog
    '---------------------------------------------------------------------------------------
    '
    Public Function Init(ByVal DteObject As EnvDTE.DTE, _
                ByVal AddinObject As EnvDTE.AddIn, _
                ByVal AppSettingsObject_HKCU As CAppSettings, _
                ByVal AppSettingsObject_HKLM As CAppSettings, _
                ByVal oDBServer As DbServer, _
                ByVal oWorkspace As DAO.Workspace, _
                ByVal iTimes As Integer) As Boolean
        ' Stores every dependency, loads the saved options into the check boxes and checks the
        ' insertion point. It returns True when the point is usable and the target is not an enum
        ' or structure; otherwise it returns False. For example, with the caret inside a Structure
        ' a message box is shown and False is returned before m_CodeType or m_oSmartCombo are set.
        Dim oCodeType As EnvDTE.CodeType = Nothing
        Dim bRet As Boolean

        ' Stored for btnOK_Click, which warns when the value is above zero.
        m_iTimes = iTimes

        ' The shared fields are overwritten here, so both generators work with the objects from
        ' the latest Init.
        m_dteMain = DteObject
        m_addinMain = AddinObject

        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM

        m_oDBServer = oDBServer
        ' m_oDBServer must not be Nothing. Its two databases are copied to shared fields for the
        ' naming-standards calls.
        m_DBPers = m_oDBServer.gDbCode
        m_DBTeam = m_oDBServer.gDbTeam
        m_Workspace = oWorkspace

        m_oSupp.InitHtmlHelp()

        ' A new builder replaces any earlier one, since GenerateCode releases it after each run.
        m_oNS = New CNameBuilder
        m_oNS.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, _
                                                        m_DBPers, m_DBTeam, m_Workspace)

        m_bOK = False

        ' OnClosing stores these flags as 1 or 0, and they are assigned back to Checked here. The
        ' defaults are off for additional fields and on for serialization, regions and XML
        ' comments.
        chkFields.Checked = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Has additional fields", 0)
        chkSerialization.Checked = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Add serialization methods", 1)

        ' Defaults to System.ApplicationException when no base type has been saved.
        m_Inherits = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Inherits", "System.ApplicationException")

        chkEncloseTheInsertedTextInARegion.Checked = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "EncloseInRegion", 1)
        chkGenerateComments.Checked = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "GenerateXmlComments", 1)

        ' m_TextDoc, oCodeType and m_CodeNamespace are passed to this check and used afterwards as the
        ' insertion target. oCodeType is Nothing when the caret is outside any type.
        If Globals_Local.CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, m_CodeNamespace, True, False, True) = True Then

            If Not oCodeType Is Nothing Then
                'Namespace can be empty, so we don't check now for m_oCodeNameSpace (can be nothing)
                Select Case oCodeType.Kind
                    ' Enum and structure targets are rejected with a message, and Init returns
                    ' False before any further setup.
                    Case EnvDTE.vsCMElement.vsCMElementEnum, _
                         EnvDTE.vsCMElement.vsCMElementStruct
                        MsgBox("Cannot insert the requested code here. " & _
                        "Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                        Init = False
                        Exit Function
                End Select

                ' Remembered so GenerateCode inserts at the end of this type's body and FieldsList
                ' can read the type's existing fields.
                m_CodeType = oCodeType

            End If

            'Load SmartCombos settings (the Inherits control)
            m_oSmartCombo = New SmartComboBox(cmbInherits, True, True, m_oAppSettings_HKCU, _
                                "AdvancedCodeBuilders\CustomExceptionClass\Inherits", 40)
            ' Loading here, before the form is shown, fills cmbInherits from the stored history.
            ' The Load handler adds its two defaults only if this left the list empty.
            m_oSmartCombo.Load()

            Init = True

            Exit Function

        End If

        ' Reached only when CheckInsertionPoint fails. Nothing assigns bRet, so False is returned.
        Init = bRet

    End Function

    ''' <summary>
    ''' Fills the language-specific modifier list, shows the dialog modally and, if the user
    ''' confirmed, builds the class text and inserts it. Init must have succeeded first, because the
    ''' generators use m_oNS and the insertion target found there. The controls are still readable
    ''' after ShowDialog returns because a form shown with ShowDialog is hidden, not disposed, when
    ''' it closes.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)

        ' Stored before ShowDialog so OnClosing saves the modifier under the right setting and
        ' FAddFields gets the right language.
        m_eLanguageType = eeLanguageType

        'Part 2 - Add content 

        Select Case m_eLanguageType
            ' OnClosing stores the selected index under CSModifier, so the entry order here must
            ' stay stable for saved indexes to keep meaning the same keyword. CGenerateCsCode
            ' compares the chosen text with "sealed".
            Case ELanguageType.eLTCSharp
                With cmbModifiers.Items
                    .Clear()
                    .Add("private")
                    .Add("internal")
                    .Add("protected")
                    .Add("public")
                    .Add("sealed")
                    cmbModifiers.SelectedIndex = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CSModifier", 3)  '3 = Public
                End With
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"

            ' VB gets its own keywords in the same positions, and its index is saved separately
            ' under VBModifier. CGenerateVbCode compares the chosen text with "NotInheritable".
            Case ELanguageType.eltVBasic
                With cmbModifiers.Items
                    .Clear()
                    .Add("Private")
                    .Add("Friend")
                    .Add("Protected")
                    .Add("Public")
                    .Add("NotInheritable")
                    cmbModifiers.SelectedIndex = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "VBModifier", 3) '3 = Public
                End With
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"

            ' For other languages the modifier list is left as it is, and after confirmation an
            ' empty string is inserted.
            Case ELanguageType.eltOther
        End Select


        Me.ShowDialog()

        ' Cancel or the window's close box leaves m_bOK False, so nothing is generated or
        ' inserted.
        If m_bOK = True Then

            'Generate the requested code
            Dim sCode As String = ""

            Select Case eeLanguageType
                Case ELanguageType.eltVBasic  '===============================================================

                    ' The generator receives lstFields itself and reads its 'Name : Type' entries.
                    ' GetAdditionalFieldsForComment supplies just the names for the class comment.
                    Dim oCode As CGenerateVbCode = New CGenerateVbCode(cmbModifiers.Text, txtClassName.Text, _
                            cmbInherits.Text, chkMessage.Checked, txtMessage.Text, chkFields.Checked, _
                            lstFields, chkSerialization.Checked)
                    sCode = oCode.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked, GetAdditionalFieldsForComment)

                Case ELanguageType.eLTCSharp '===============================================================
                    ' C# needs the indentation of the enclosing type or namespace so the region
                    ' markers added by ApplyRegion line up. The VB generator passes an empty
                    ' indent instead.
                    Dim sCSIndent As String = Globals_Local.GetCSIndent(m_CodeType, m_CodeNamespace)

                    Dim oCode As CGenerateCsCode = New CGenerateCsCode(cmbModifiers.Text, txtClassName.Text, _
                            cmbInherits.Text, chkMessage.Checked, txtMessage.Text, chkFields.Checked, _
                            lstFields, chkSerialization.Checked, sCSIndent)
                    sCode = oCode.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked, GetAdditionalFieldsForComment)

                Case ELanguageType.eltOther '===================================================================
                    sCode = ""

            End Select

            'Release naming standards class
            m_oNS = Nothing

            '-> The code is generated! Insert it into the active document - finally!
            '----------------------------------------------------------------------------------------

            '-> Get an edit point to insert and format the code
            '-------------------------------------------------
            Dim oTP As EnvDTE.EditPoint
            Dim oTS As EnvDTE.TextSelection

            ' Insertion and formatting form one undo step named after the class. The Finally
            ' closes it even when an edit call throws; such errors are caught here and
            ' reported.
            m_dteMain.UndoContext.Open("Insert custom exception class: " & txtClassName.Text, False)

            Try

                ' The code goes at the end of the current type's body, making the exception a
                ' nested class. Without a type it goes at the end of the namespace.
                If Not m_CodeType Is Nothing Then
                    oTP = m_CodeType.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint

                ElseIf Not m_CodeNamespace Is Nothing Then
                    oTP = m_CodeNamespace.EndPoint.CreateEditPoint

                Else
                    ' With no type or namespace, the point moves to the start of the caret's line,
                    ' so the class is inserted before whatever that line holds.
                    oTP = m_TextDoc.Selection.ActivePoint.CreateEditPoint
                    oTP.StartOfLine()

                End If

                'Now, we will insert text. Declare a few more variables first
                '--------------------------------------------------------------
                Dim oEP2 As EnvDTE.EditPoint = oTP.CreateEditPoint
                Dim lLineToStartInsert As Integer

                ' The starting line is kept so the text can be formatted and the caret moved there
                ' after the insert, because oEP2 advances past the text it inserts.
                lLineToStartInsert = oTP.Line

                '-> Emit the inserted text: Just place it either at beginning or end of line
                '------------------------------------------------------------------------------------
                Select Case m_eLanguageType
                    Case ELanguageType.eLTCSharp '-> C#
                        ' Inserting at the start of the line leaves any text already on that line
                        ' after the generated block.
                        oEP2.StartOfLine()
                        oEP2.Insert(sCode)

                    Case ELanguageType.eltVBasic '-> Visual Basic
                        oEP2.StartOfLine()
                        oEP2.Insert(sCode)

                    Case ELanguageType.eltOther
                End Select

                'Smart format; then update undo context
                '--------------------------------------
                oTP.MoveToLineAndOffset(lLineToStartInsert, 1)
                ' oTP is back at column 1 of the first inserted line, and oEP2 sits at the end of
                ' the inserted text, so SmartFormat re-indents exactly the generated block. The
                ' generators emit mostly unindented lines and rely on this step.
                oTP.SmartFormat(oEP2)

                oTS = m_TextDoc.Selection

                ' The caret moves to the first inserted line, which is scrolled into the middle of
                ' the pane.
                oTS.MoveToLineAndOffset(lLineToStartInsert, 1, False)
                oTS.ActivePoint.TryToShow(EnvDTE.vsPaneShowHow.vsPaneShowCentered)

            Catch ex As Exception
                ' EnvDTE errors are reported to the user instead of reaching the caller. Text
                ' already inserted stays inside the open undo step.
                Utils.ExceptionMessage("Exception while inserting the custom exception class.", ex)
            Finally
                If m_dteMain.UndoContext.IsOpen Then
                    m_dteMain.UndoContext.Close()
                End If
            End Try

        End If

    End Sub

    ''' <summary>
    ''' FormRestore is built on the HKCU settings and restores the position here; OnClosing saves it
    ''' again. Load runs after GenerateCode has filled cmbModifiers and after Init has loaded
    ''' cmbInherits.
    ''' </summary>
    Private Sub FCustomException_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)

        With txtClassName
            .Text = S_TEXTBOX_DEFAULT
            .SelectionStart = 0
            .SelectionLength = S_TYPE_HERE.Length
        End With

        ' The two defaults are added only when the stored history left the combo empty. IndexOf
        ' returns -1 when m_Inherits is not one of them, which leaves nothing selected; any
        ' exception is ignored.
        With cmbInherits.Items
            If .Count = 0 Then
                .Add("System.ApplicationException")
                .Add("System.Exception")
                Try
                    cmbInherits.SelectedIndex = .IndexOf(m_Inherits)
                Catch ex As Exception
                End Try
            End If
        End With

        ' CheckIfEmpty brings Remove, Rename and the serialization box in line with the list state
        ' restored from the settings.
        m_bOK = False
        CheckIfEmpty()
    End Sub

    ''' <summary>
    ''' Turning the field list on or off also greys its background, selects the first entry so
    ''' Remove and Rename can act, and ties the serialization option to the list. Order matters
    ''' here: CheckIfEmpty then disables Remove and Rename again if nothing is selected. The last
    ''' line overrides the serialization state that CheckIfEmpty set, enabling it whenever the box
    ''' is checked, even with an empty list.
    ''' </summary>
    Private Sub chkFields_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFields.CheckedChanged
        lstFields.Enabled = chkFields.Checked
        If Not lstFields.Enabled Then
            lstFields.BackColor = System.Drawing.SystemColors.Control
        Else
            lstFields.BackColor = System.Drawing.SystemColors.Window
            If lstFields.Items.Count > 0 Then
                lstFields.SelectedIndex = 0
            End If
        End If
        cmdAdd.Enabled = chkFields.Checked
        btnRename.Enabled = chkFields.Checked
        cmdRemove.Enabled = chkFields.Checked
        CheckIfEmpty()
        chkSerialization.Enabled = chkFields.Checked
    End Sub

    ''' <summary>
    ''' The constant message is editable only while its box is checked; the generators ignore
    ''' txtMessage when chkMessage is clear.
    ''' </summary>
    Private Sub chkMessage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMessage.CheckedChanged
        txtMessage.Enabled = chkMessage.Checked
    End Sub

    ''' <summary>
    ''' Validates the class name and then the base type before accepting. An invalid value gets
    ''' focus and the dialog stays open. An exception thrown by the validation itself is swallowed,
    ''' and the check is then treated as passed.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        Try
            If Not Globals_Local.ControlTextIsValid(txtClassName.Text, True) Then
                txtClassName.Focus()
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            If Not Globals_Local.ControlTextIsValid(cmbInherits.Text, True) Then
                cmbInherits.Focus()
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Dim oSupp As CSuppGlobal = New CSuppGlobal
        ' Shown as a warning only; acceptance continues either way.
        If m_iTimes > 0 Then
            oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        Try
            ' Adds the accepted base type to the combo's history, which OnClosing saves. A failure
            ' here does not block insertion.
            m_oSmartCombo.AddCurrentItem()
        Catch ex As Exception
        End Try

        ' Close raises OnClosing, which saves the options before ShowDialog returns control to
        ' GenerateCode.
        m_bOK = True
        Close()
    End Sub

    ''' <summary>
    ''' m_bOK stays False, so GenerateCode inserts nothing, but OnClosing still saves the current
    ''' options.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bOK = False
        Close()
    End Sub

    ''' <summary>
    ''' Selects the replaceable prefix of the default name, or the whole name otherwise, so typing
    ''' overwrites it.
    ''' </summary>
    Private Sub txtClassName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClassName.Enter
        lblHint.Text = sHinttxtClassName
        With txtClassName
            .SelectionStart = 0
            If .Text.Equals(S_TEXTBOX_DEFAULT) Then
                .SelectionLength = S_TYPE_HERE.Length
            Else
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    ''' <summary>
    ''' Removes the selected entry, if there is one. Afterwards the serialization box stays enabled
    ''' only while the enabled list still has entries.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Try
            If lstFields.SelectedIndex > -1 Then
                lstFields.Items.RemoveAt(lstFields.SelectedIndex)
            End If
        Catch ex As Exception
        End Try
        chkSerialization.Enabled = lstFields.Enabled And lstFields.Items.Count > 0
    End Sub

    ''' <summary>
    ''' Reapplies the enabled state and background of lstFields each time the form is activated.
    ''' </summary>
    Private Sub InsertExceptionClass_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        lstFields.Enabled = chkFields.Checked
        If Not lstFields.Enabled Then
            lstFields.BackColor = System.Drawing.SystemColors.Control
        Else
            lstFields.BackColor = System.Drawing.SystemColors.Window
        End If
    End Sub

    ''' <summary>
    ''' The Insert button is enabled only while both the class name and the base type have non-blank
    ''' text; cmbInherits_TextChanged applies the same rule.
    ''' </summary>
    Private Sub txtClassName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClassName.TextChanged
        btnInsert.Enabled = txtClassName.Text.Trim.Length > 0 And cmbInherits.Text.Trim.Length > 0
    End Sub

    ''' <summary>
    ''' Opens FAddFields with the list from FieldsList. If GetData returns True, the new field is
    ''' appended as 'Name : Type', the format every reader of lstFields splits on the colon. For
    ''' example, name Code and type Integer become "Code : Integer".
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim oAddFields As FAddFields
        Dim sFieldName As String = ""
        Dim sFieldType As String = ""

        Try
            oAddFields = New FAddFields(m_oAppSettings_HKCU, m_dteMain)
            oAddFields.lstFields = FieldsList()
            If oAddFields.GetData(m_eLanguageType, sFieldName, sFieldType) Then
                lstFields.Items.Add(sFieldName & " : " & sFieldType)
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while adding additional fields.", ex)
        Finally
            oAddFields = Nothing
        End Try

        chkSerialization.Enabled = lstFields.Enabled And lstFields.Items.Count > 0
    End Sub

    '---------------------------------------------------------------------------------------
    ' Private Function FieldsList
    '       Returns the non-constant fields of the active type and the fields already added
    '---------------------------------------------------------------------------------------
    '
    Private Function FieldsList() As ListBox
        ' Builds a detached ListBox that is never shown on the form. It holds every entry of
        ' lstFields, followed by each non-constant variable of m_CodeType written as "Name:  "
        ' with an empty type part. cmdAdd_Click and btnRename_Click hand it to FAddFields.
        Dim oElement As EnvDTE.CodeElement
        Dim iPos As Integer
        Dim lstResult As ListBox = New ListBox

        For iPos = 0 To lstFields.Items.Count - 1
            lstResult.Items.Add(lstFields.Items(iPos))
        Next

        ' With no active type only the dialog's own fields are listed.
        If m_CodeType Is Nothing Then
            Return lstResult
        End If

        Dim oVariable As EnvDTE.CodeVariable
        ' Only CodeVariable members are listed; constants are skipped, as are properties, methods
        ' and other member kinds.
        For Each oElement In m_CodeType.Members
            If TypeOf oElement Is EnvDTE.CodeVariable Then
                oVariable = CType(oElement, EnvDTE.CodeVariable)
                If Not oVariable.IsConstant Then
                    lstResult.Items.Add(oElement.Name & ":  ")
                End If
            End If
        Next

        FieldsList = lstResult
    End Function

    Private Sub lstFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.SelectedIndexChanged
        CheckIfEmpty()
    End Sub

    ''' <summary>
    ''' Remove and Rename need an enabled, non-empty list with a selection; serialization needs only
    ''' an enabled, non-empty list. For example, three entries with none selected leave Remove and
    ''' Rename disabled but serialization enabled.
    ''' </summary>
    Private Sub CheckIfEmpty()
        With lstFields
            If Not .Enabled Or .Items.Count = 0 Or .SelectedIndex < 0 Then
                cmdRemove.Enabled = False
                btnRename.Enabled = False
            Else
                cmdRemove.Enabled = True
                btnRename.Enabled = True
            End If
            chkSerialization.Enabled = .Enabled And .Items.Count > 0
        End With
    End Sub

    ''' <summary>
    ''' Edits the selected entry in place. It relies on CheckIfEmpty enabling this button only when
    ''' an entry is selected, because the split below runs outside the Try.
    ''' </summary>
    Private Sub btnRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim aData() As String
        Dim oAddFields As FAddFields
        Dim iIndex As Integer
        Dim sFieldName As String = ""
        Dim sFieldType As String = ""

        ReDim aData(1)
        iIndex = lstFields.SelectedIndex
        ' Entries have the form 'Name : Type', so the split yields the name and the type. Both are
        ' trimmed and passed to FAddFields as starting values.
        aData = CStr(lstFields.Items(iIndex)).Split(":"c)
        sFieldName = aData(0).Trim
        sFieldType = aData(1).Trim

        oAddFields = New FAddFields(m_oAppSettings_HKCU, m_dteMain)
        oAddFields.Text = "Rename Field"
        Try
            oAddFields.lstFields = FieldsList()
            If oAddFields.GetData(m_eLanguageType, sFieldName, sFieldType) Then
                ' The entry keeps its position; only its text is replaced, and only when
                ' FAddFields returns True.
                lstFields.Items(iIndex) = sFieldName & " : " & sFieldType
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while editing additional fields.", ex)
        Finally
            oAddFields = Nothing
        End Try

        chkSerialization.Enabled = lstFields.Enabled And lstFields.Items.Count > 0
    End Sub

    ''' <summary>
    ''' Help errors are reported in a message and leave the dialog open.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_ExceptionClass.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    Private Sub cmbInherits_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInherits.TextChanged
        btnInsert.Enabled = txtClassName.Text.Trim.Length > 0 And cmbInherits.Text.Trim.Length > 0
    End Sub

    ''' <summary>
    ''' Saves the options that Init and GenerateCode read on the next run. Each step is guarded so a
    ''' failure stops neither the other steps nor the close. The modifier index goes under
    ''' VBModifier or CSModifier according to m_eLanguageType, the check boxes as 1 or 0, and the
    ''' base type as text.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not oTmrDelayedHint Is Nothing Then
            Try
                ' Stopping the timer first keeps a pending hint from writing to lblHint while the form
                ' closes.
                oTmrDelayedHint.Stop()
            Catch ex As Exception
            End Try
            oTmrDelayedHint = Nothing
        End If

        If Not m_oAppSettings_HKCU Is Nothing Then
            With m_oAppSettings_HKCU
                Try
                    Select Case m_eLanguageType
                        Case ELanguageType.eltVBasic
                            .SaveSetting(S_REG_KEY, "VBModifier", (cmbModifiers.SelectedIndex))
                        Case ELanguageType.eLTCSharp
                            .SaveSetting(S_REG_KEY, "CSModifier", (cmbModifiers.SelectedIndex))
                    End Select
                    ' IIf maps each Checked value to 1 or 0, the values Init reads back into the
                    ' check boxes.
                    .SaveSetting(S_REG_KEY, "Has additional fields", IIf(chkFields.Checked, 1, 0))
                    .SaveSetting(S_REG_KEY, "Add serialization methods", IIf(chkSerialization.Checked, 1, 0))
                    .SaveSetting(S_REG_KEY, "Inherits", (cmbInherits.Text))
                    .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
                    .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))
                Catch ex As Exception
                End Try
            End With
        End If

        Try
            ' m_oSmartCombo and m_oFormRestore are released after saving. If the form closes
            ' again, these calls fail on Nothing, and the empty Catch blocks let the close go on.
            m_oSmartCombo.Save()
        Catch ex As Exception
        End Try
        m_oSmartCombo = Nothing

        Try
            m_oFormRestore.SavePosition(Me)
        Catch ex As Exception
        End Try
        m_oFormRestore = Nothing

        Try
            ' The base class raises the Closing event here, after all options are saved.
            MyBase.OnClosing(e)
        Catch ex As Exception
        End Try
    End Sub

    '---------------------------------------------------------------------------------------
    ' Private Function GetAdditionalFieldsForComment
    '       Returns the names of the additional fields (Nothing when there are none)
    '---------------------------------------------------------------------------------------
    '
    Private Function GetAdditionalFieldsForComment() As String()
        ' Returns Nothing, not an empty array, when the fields box is clear or the list is empty;
        ' GetCode then leaves the fields section out of the class comment. For entries "Code :
        ' Integer" and "Source : String" it returns {"Code", "Source"}.
        Dim aFields() As String = Nothing

        If chkFields.Checked AndAlso lstFields.Items.Count > 0 Then
            ReDim aFields(lstFields.Items.Count - 1)
            Dim aData(1) As String
            Dim iPos As Integer
            For iPos = 0 To lstFields.Items.Count - 1
                aData = lstFields.Items(iPos).ToString.Split(":"c)
                aFields(iPos) = aData(0).Trim
            Next
        End If

        Return aFields
    End Function

    ''' <summary>
    ''' The Enter handlers show a control's hint as soon as it gets focus; the MouseMove handlers
    ''' below show the same text after a delay.
    ''' </summary>
    Private Sub cmbModifiers_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbModifiers.Enter
        lblHint.Text = sHintcmbModifiers
    End Sub

    Private Sub cmbInherits_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInherits.Enter
        lblHint.Text = sHintcmbInherits
    End Sub

    Private Sub chkMessage_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMessage.Enter
        lblHint.Text = sHintchkMessage
    End Sub

    Private Sub txtMessage_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMessage.Enter
        lblHint.Text = sHinttxtMessage
    End Sub

    Private Sub chkFields_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFields.Enter
        lblHint.Text = sHintchkFields
    End Sub

    Private Sub lstFields_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.Enter
        lblHint.Text = sHintlstFields
    End Sub

    Private Sub cmdAdd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Enter
        lblHint.Text = sHintcmdAdd
    End Sub

    Private Sub cmdRemove_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.Enter
        lblHint.Text = sHintcmdRemove
    End Sub

    Private Sub btnRename_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Enter
        lblHint.Text = sHintbtnRename
    End Sub

    Private Sub chkSerialization_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSerialization.Enter
        lblHint.Text = sHintchkSerialization
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub btnCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Enter
        lblHint.Text = sHintbtnCancel
    End Sub

    Private Sub btnHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Enter
        lblHint.Text = sHintbtnHelp
    End Sub

    Private Sub btnInsert_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsert.Enter
        lblHint.Text = sHintbtnInsert
    End Sub

    ''' <summary>
    ''' Runs the base OnLoad, which raises Load, then applies the editor font to the text inputs,
    ''' fills the hint strings and queues the default hint. On Error Resume Next lets each step run
    ''' even if an earlier one fails.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        Globals_Local.SetControlFont(txtClassName, m_dteMain)
        Globals_Local.SetControlFont(cmbInherits, m_dteMain)
        Globals_Local.SetControlFont(txtMessage, m_dteMain)
        Globals_Local.SetControlFont(lstFields, m_dteMain)
        ' SetHintVariables must run before any Enter or MouseMove handler reads the hint fields.
        SetHintVariables()
        ' Passing -1 for both coordinates makes ShowDescription accept the call whatever the last
        ' mouse position was, so the default text is always queued on load.
        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Opens the naming standards manager with the same environment objects. Each generator
    ''' constructor calls m_oNS.Init again before it names anything.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try
            Dim oStandards As SyvoRix.CodeSMART2008_2K5.Standards.StandardsManager = _
                New SyvoRix.CodeSMART2008_2K5.Standards.StandardsManager(m_dteMain, m_addinMain, _
                        m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_Workspace)
            oStandards.ShowManager()
            oStandards = Nothing
        Catch ex As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    ''' <summary>
    ''' Assigns the hint texts once per form load. The Enter and MouseMove handlers read them.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttxtClassName = "Enter here a valid name for the custom exception class. Please note that you should use the 'Exception' suffix."
        sHintcmbModifiers = "Select an appropriate modifier for the custom exception class."
        sHintcmbInherits = "Select the appropriate exception type from which the new exception class should inherit."
        sHintchkMessage = "Check this option if you want to provide a constant message for the new exception class."
        sHinttxtMessage = "Enter here the constant message to be provided for the new exception class."
        sHintchkFields = "Check this option if you want to have custom fields in the exception class."
        sHintlstFields = "List of additional fields that will be included in the custom exception class."
        sHintcmdAdd = "Click to add a new field to the exception class."
        sHintcmdRemove = "Click to remove the selected field from the exception class."
        sHintbtnRename = "Click to edit the exception class selected field."
        sHintchkSerialization = "Check this option if you want to add serialization and deserialization code to the exception class (for its fields)."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        sHintbtnCancel = "Click to cancel changes and close this dialog."
        sHintbtnHelp = "Click to open this subsystem's online documentation."
        sHintbtnInsert = "Click to close this dialog and insert the generated code into the active document window."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."
    End Sub

    ''' <summary>
    ''' Each MouseMove passes the pointer position within the control, so ShowDescription can ignore
    ''' repeated events at the same spot.
    ''' </summary>
    Private Sub txtClassName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtClassName.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtClassName)
    End Sub

    Private Sub cmbModifiers_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbModifiers.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbModifiers)
    End Sub

    Private Sub cmbInherits_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbInherits.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbInherits)
    End Sub

    Private Sub chkMessage_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkMessage.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkMessage)
    End Sub

    Private Sub txtMessage_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMessage.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtMessage)
    End Sub

    Private Sub chkFields_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkFields.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkFields)
    End Sub

    Private Sub lstFields_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFields.MouseMove
        SetDelayedHint(e.X, e.Y, sHintlstFields)
    End Sub

    Private Sub cmdAdd_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdAdd.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdAdd)
    End Sub

    Private Sub cmdRemove_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdRemove.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdRemove)
    End Sub

    Private Sub btnRename_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRename.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnRename)
    End Sub

    Private Sub chkSerialization_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSerialization.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkSerialization)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub btnCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCancel)
    End Sub

    Private Sub btnHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnHelp)
    End Sub

    Private Sub btnInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnInsert.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnInsert)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' Queues the default hint. It is called on load with -1, -1 and when the pointer moves over
    ''' the form background.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "Select or move your mouse over a setting to see a quick explanation here.")
    End Sub

    ''' <summary>
    ''' Queues a hint to appear after 500 ms. The timer is created on first use with the form as
    ''' SynchronizingObject, so Elapsed runs on the UI thread and may write to lblHint. Stopping and
    ''' restarting the timer resets the delay, so only the last hint requested within that half
    ''' second is shown.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, _
            Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")
        If Not ShowDescription(X, Y) Then
            Exit Sub
        End If

        ' Repeated requests for the text already pending do not restart the timer, so continuous
        ' movement over one control still lets its hint appear.
        If sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping first makes the timer fire once per request instead of repeating every
        ' interval.
        oTmrDelayedHint.Stop()
        ' An empty pending text falls back to the default hint.
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
            Exit Sub
        End If
        lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
    End Sub

    ''' <summary>
    ''' Returns True for the -1, -1 call and for any position that differs from the previous one,
    ''' and records the new position; the same X and Y twice in a row return False. Example: (10, 5)
    ''' then (10, 5) gives True, then False, and (10, 6) next gives True. The Static locals keep the
    ''' last position between calls and start at 0, 0.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iLastY As Integer
        Static iLastX As Integer
        Dim bShow As Boolean

        If X = -1 And Y = -1 Then
            bShow = True
        ElseIf iLastX = X And iLastY = Y Then
            bShow = False
        Else
            iLastX = X
            iLastY = Y
            bShow = True
        End If

        ShowDescription = bShow
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    'Kinds of standard constructors generated by Std_Constructor
    Private Enum EConstructorType
        ectParamless
        ectText
        ectTextAndInnerException
    End Enum

    '---------------------------------------------------------------------------------------
    ' Private Class CGenerateVbCode
    '       Method for generating code (VB.NET)
    '---------------------------------------------------------------------------------------
    '
    Private Class CGenerateVbCode
        ''' <summary>
        ''' Builds the VB text for the exception class from the values captured at construction;
        ''' GetCode assembles the pieces. Addit_Definitions, Addit_Constructors and the
        ''' serialization methods each derive member and argument names afresh from the same field
        ''' entry. Naming changes must therefore be made in all of them alike, or declarations and
        ''' uses stop matching.
        ''' </summary>
        Private sScopeModifier    As String = ""
        Private sClassName        As String = ""
        Private sInherits         As String = ""

        Private bHasAdditionalFields  As Boolean
        Private bHasConstantMessage   As Boolean
        Private sConstantMessage      As String = ""
        ''' <summary>
        ''' The form's own lstFields, read entry by entry as 'Name : Type'. It must not change while
        ''' GetCode runs.
        ''' </summary>
        Private lstAdditionalFields   As ListBox
        Private bNeedsSerialization   As Boolean

        Public Sub New(ByVal ScopeModifier As String, ByVal ClassName As String, _
                        ByVal InheritsFrom As String, ByVal HasConstantMessage As Boolean, _
                        ByVal ConstantMessage As String, ByVal HasAdditionalFields As Boolean, _
                        ByVal AdditionalFields As ListBox, ByVal NeedsSerialization As Boolean)
            'Store parameters
            sScopeModifier = ScopeModifier
            sClassName = ClassName
            sInherits = InheritsFrom
            bHasConstantMessage = HasConstantMessage
            ' Doubling each quote makes the text valid inside a VB string literal: He said "hi"
            ' becomes He said ""hi"".
            sConstantMessage = ConstantMessage.Replace("""", """""")
            bHasAdditionalFields = HasAdditionalFields
            lstAdditionalFields = AdditionalFields

            ' Re-initialises the shared m_oNS with the shared environment objects. m_oNS must
            ' still be set, which holds only between Init and the end of GenerateCode.
            m_oNS.Init(m_dteMain, m_addinMain, _
                        m_oAppSettings_HKCU, m_oAppSettings_HKLM, _
                        m_DBPers, m_DBTeam, m_Workspace)

            ' Overrides the value stored above. Fields count only when the box is checked and the
            ' list has entries, and serialization counts only when there are fields. For example,
            ' serialization checked with an empty list yields a class with just the standard
            ' constructors.
            bHasAdditionalFields = HasAdditionalFields And AdditionalFields.Items.Count > 0
            bNeedsSerialization = NeedsSerialization And bHasAdditionalFields
        End Sub


        '---------------------------------------------------------------------------------------
        ' Public Function GetCode
        '       Returns the generated code, needed for creating the custom exception
        '---------------------------------------------------------------------------------------
        '
        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                                ByVal GenerateXmlComments As Boolean, _
                                ByVal Fields As String()) As String
            '--- Init
            Dim sCode As String = System.Environment.NewLine
            Dim sConstr As String
            Dim sConstr_Addit As String
            Dim sSerialize As String

            If GenerateXmlComments Then
                Dim sAllFields As String = ""
                Dim sField As String = ""

                If Not Fields Is Nothing Then
                    For Each sField In Fields
                        sAllFields &= "    TODO: Give details on the '" & sField & "' field usage here" & vbCrLf
                    Next
                End If
                sCode &= Utils.GetXmlComment("TODO: Describe the purpose of this exception class here", _
                                IIf(sAllFields.Length > 0, "Additional fields: " & vbCrLf & sAllFields, ""), True)
            End If

            sConstr_Addit = ""
            sConstr = ""
            sSerialize = ""

            '---------------------------------------------------------
            'Generate constructors and serialization/deserialization methods
            '
            If bHasAdditionalFields Then
                ' Field declarations and properties come first in the class, then the extra
                ' constructors followed by the deserialization constructor, with GetObjectData
                ' last. Without fields, only the standard constructors are emitted.
                If bNeedsSerialization Then
                    sConstr_Addit = Addit_Definitions(GenerateXmlComments)
                    sConstr = Addit_Constructors(GenerateXmlComments) & _
                                    Addit_Deserialization(GenerateXmlComments)
                    sSerialize = Addit_Serialization(GenerateXmlComments)
                Else
                    sConstr_Addit = Addit_Definitions(GenerateXmlComments)
                    sConstr = Addit_Constructors(GenerateXmlComments)
                End If
            Else
                'no code/comments at all is generated
            End If

            ' The class is always marked Serializable. Std_Constructor yields three constructors,
            ' or two when there is a constant message, because the text-only constructor is then
            ' empty.
            sCode &= "<Serializable()> _" & System.Environment.NewLine & _
                        sScopeModifier & " Class " & sClassName & System.Environment.NewLine & _
                                "Inherits " & sInherits & System.Environment.NewLine & _
                                sConstr_Addit & _
                                Std_Constructor(EConstructorType.ectParamless, GenerateXmlComments) & _
                                Std_Constructor(EConstructorType.ectText, GenerateXmlComments) & _
                                Std_Constructor(EConstructorType.ectTextAndInnerException, GenerateXmlComments) & _
                                sConstr & _
                                sSerialize & System.Environment.NewLine & _
                        "End Class" & System.Environment.NewLine

            ' ApplyRegion wraps the whole class, XML comment included, in a region named after the
            ' class. VB passes no indent.
            If EncloseInRegion Then
                sCode = Globals_Local.ApplyRegion(sCode, "'" & sClassName & "' custom exception class", ELanguageType.eltVBasic, "") & _
                        System.Environment.NewLine
            Else
                sCode &= System.Environment.NewLine
            End If

            Return sCode

        End Function


        '------------------------------------------------------------------
        ' VB - Standard constructors
        '------------------------------------------------------------------
        '
        Private Function Std_Constructor(ByVal ectX As EConstructorType, _
                                       ByVal GenerateXmlComments As Boolean) As String
            ' Returns the text of one standard constructor. Without a constant message the three
            ' kinds are New(), New(Message) and New(Message, e), each forwarding its arguments to
            ' MyBase.New. With a constant message, New() and New(e) pass the stored literal
            ' instead, and the text-only kind returns an empty string.
            Dim sCode As String
            Select Case ectX

                Case EConstructorType.ectParamless
                    If Not bHasConstantMessage Then
                        sCode = System.Environment.NewLine & _
                                    IIf(GenerateXmlComments, _
                                        Utils.GetXmlComment(S_CONSTR_DEFAULT, "", True), _
                                        Utils.GetStdComment(S_CONSTR_DEFAULT, True)) & _
                                    "Public Sub New()" & System.Environment.NewLine & _
                                    System.Environment.NewLine & _
                                    "MyBase.New()" & System.Environment.NewLine & _
                                    System.Environment.NewLine & _
                                "End Sub" & System.Environment.NewLine

                    Else  'constant string message
                        ' The constant message, already quote-escaped in the constructor, is
                        ' emitted as the string literal passed to MyBase.New.
                        sCode = System.Environment.NewLine & _
                                    IIf(GenerateXmlComments, _
                                        Utils.GetXmlComment(S_CONSTR_DEFAULT, "", True), _
                                        Utils.GetStdComment(S_CONSTR_DEFAULT, True)) & _
                                    "Public Sub New()" & System.Environment.NewLine & _
                                    System.Environment.NewLine & _
                                    "MyBase.New(""" & sConstantMessage & """)" & System.Environment.NewLine & _
                                    System.Environment.NewLine & _
                                "End Sub" & System.Environment.NewLine

                    End If

                Case EConstructorType.ectText
                    If Not bHasConstantMessage Then
                        sCode = System.Environment.NewLine & _
                                    IIf(GenerateXmlComments, _
                                        Utils.GetXmlComment(S_CONSTR_TEXTMSG, "", True), _
                                        Utils.GetStdComment(S_CONSTR_TEXTMSG, True)) & _
                                    "Public Sub New(Message As String)" & System.Environment.NewLine & _
                                    System.Environment.NewLine & _
                                    "MyBase.New(Message)" & System.Environment.NewLine & _
                                    System.Environment.NewLine & _
                                "End Sub" & System.Environment.NewLine

                    Else
                        ' There is no message-only constructor when the message is constant;
                        ' GetCode simply concatenates the empty text.
                        sCode = ""

                    End If

                Case EConstructorType.ectTextAndInnerException
                    If Not bHasConstantMessage Then
                        sCode = System.Environment.NewLine & _
                                    IIf(GenerateXmlComments, _
                                        Utils.GetXmlComment(S_CONSTR_TEXTMSG_INNEREXC, "", True), _
                                        Utils.GetStdComment(S_CONSTR_TEXTMSG_INNEREXC, True)) & _
                                    "Public Sub New(Message As String, e As System.Exception)" & System.Environment.NewLine & _
                                    System.Environment.NewLine & _
                                    "MyBase.New(Message, e)" & System.Environment.NewLine & _
                                    System.Environment.NewLine & _
                                "End Sub" & System.Environment.NewLine

                    Else
                        ' Takes only the inner exception and passes the constant text along with
                        ' it.
                        sCode = System.Environment.NewLine & _
                                    IIf(GenerateXmlComments, _
                                        Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_INNEREXC, "", True), _
                                        Utils.GetStdComment(S_CONSTR_TEXTMSGCT_INNEREXC, True)) & _
                                    "Public Sub New(e As System.Exception)" & System.Environment.NewLine & _
                                    System.Environment.NewLine & _
                                    "MyBase.New(""" & sConstantMessage & """, e)" & System.Environment.NewLine & _
                                    System.Environment.NewLine & _
                                "End Sub" & System.Environment.NewLine

                    End If

                Case Else
                    sCode = ""

            End Select

            Return sCode

        End Function


        '------------------------------------------------------------------
        ' VB - Additional fields
        '------------------------------------------------------------------
        '
        Private Function Addit_Definitions(ByVal GenerateXmlComments As Boolean) As String
            'Method variables
            Dim aData() As String = {"", ""}
            Dim sVar    As String
            Dim iPos    As Integer
            Dim sCode   As String

            ' Emits one Private field per entry, then one ReadOnly property per entry that returns
            ' that field and carries the entry's name. The field name comes from
            ' m_oNS.GetStdVariableName. If that call throws, or returns the entry's own name, "m_"
            ' plus the entry name is used instead, because VB names are case-insensitive and a
            ' field named like its property would clash. For example, if the builder returned code
            ' for entry Code, the field becomes m_Code.
            sCode = System.Environment.NewLine
            sCode &= "' Define the additional fields" & System.Environment.NewLine

            'One local variable for each additional field
            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVar = ""
                Try  'Never fails, but better be safe...
                    sVar = m_oNS.GetStdVariableName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                Catch ex As Exception
                    sVar = "m_" & aData(0)

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = "m_" & aData(0)
                End Try

                ' The type text is emitted as entered after the colon.
                sCode &= "Private " & sVar & " As " & aData(1) & System.Environment.NewLine
            Next

            'One readonly property for each field
            sCode &= System.Environment.NewLine & "' Define read-only properties for the additional fields" & _
                        System.Environment.NewLine
            'ROProperty variables
            Dim sVarName  As String
            ' The property loop repeats the same naming steps, so each getter returns the very
            ' field declared above.
            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVarName = ""
                Try  'Never fails, but better be safe...
                    sVarName = m_oNS.GetStdVariableName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                Catch ex As Exception
                    sVarName = "m_" & aData(0)

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVarName.Trim.ToLower = aData(0).Trim.ToLower) Then sVarName = "m_" & aData(0)
                End Try

                sCode &= System.Environment.NewLine & _
                        IIf(GenerateXmlComments, _
                            Utils.GetXmlComment("TODO: Describe the '" & aData(0).Trim & "' property here", "", True), _
                            "") & _
                                        "ReadOnly Property " & aData(0).Trim & "() As " & _
                                        aData(1).Trim & System.Environment.NewLine & _
                            System.Environment.NewLine & _
                        "Get" & System.Environment.NewLine & _
                             "Return " & sVarName & System.Environment.NewLine & _
                        "End Get" & System.Environment.NewLine & _
                        System.Environment.NewLine & _
                        "End Property" & System.Environment.NewLine
            Next
            Return sCode

        End Function

#Region "Individual serialization/deserialization methods"

        '------------------------------------------------------------------
        ' VB - Additional fields - Serialization method
        '------------------------------------------------------------------
        '
        Private Function Addit_Serialization(ByVal GenerateXmlComments As Boolean) As String
            'Method variables
            Dim aData() As String = {"", ""}
            Dim sVar    As String
            Dim iPos    As Integer
            Dim sCode   As String

            ' Writes each field under its trimmed entry name with Info.AddValue, then calls
            ' MyBase.GetObjectData so the base class adds its own data. These keys must match the
            ' ones Addit_Deserialization reads back.
            If bNeedsSerialization Then
                sCode = ""
                For iPos = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                    sVar = ""
                    Try  'Never fails, but better be safe...
                        sVar = m_oNS.GetStdVariableName(aData(0).Trim, _
                                            Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                    Catch ex As Exception
                        sVar = "m_" & aData(0)

                    Finally
                        'If the variable has been ended with the same name as its 
                        'equivalent field name, enter an underscore.
                        If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = "m_" & aData(0)
                    End Try

                    sCode &= "Info.AddValue(""" & aData(0).Trim & _
                             """, " & sVar & ")" & System.Environment.NewLine
                Next
                ' The method is emitted as Overrides, so the chosen base type must provide an
                ' overridable GetObjectData.
                sCode = System.Environment.NewLine & _
                        IIf(GenerateXmlComments, Utils.GetXmlComment(S_SERMETHOD, "", True), Utils.GetStdComment(S_SERMETHOD, True)) & _
                            "Overrides Sub GetObjectData(ByVal Info As System.Runtime.Serialization.SerializationInfo, Context as System.Runtime.Serialization.StreamingContext)" & System.Environment.NewLine & _
                        System.Environment.NewLine & _
                        sCode & System.Environment.NewLine & _
                        "MyBase.GetObjectData(Info, Context)" & System.Environment.NewLine & _
                        System.Environment.NewLine & _
                    "End Sub" & System.Environment.NewLine

            Else
                sCode = ""
            End If

            Return sCode

        End Function


        '------------------------------------------------------------------
        ' VB - Additional fields - Deserialization method
        '------------------------------------------------------------------
        '
        Private Function Addit_Deserialization(ByVal GenerateXmlComments As Boolean) As String
            'Method variables
            Dim aData() As String = {"", ""}
            Dim sVar    As String
            Dim iPos    As Integer
            Dim sCode   As String

            ' Emits the deserialization constructor. It first calls MyBase.New(Info, Context),
            ' then reads each field back with Info.GetValue under the same key used when
            ' serialising, converting with CType.
            If bNeedsSerialization Then

                'Deserialize
                sCode = ""
                For iPos = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                    sVar = ""
                    Try  'Never fails, but better be safe...
                        sVar = m_oNS.GetStdVariableName(aData(0).Trim, _
                                            Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                    Catch ex As Exception
                        sVar = "m_" & aData(0)

                    Finally
                        'If the variable has been ended with the same name as its 
                        'equivalent field name, enter an underscore.
                        If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = "m_" & aData(0)
                    End Try

                    ' GetType and CType both use the entry's type text, so that text must be a
                    ' valid VB type name.
                    sCode &= sVar & " = CType(Info.GetValue(""" & aData(0).Trim & _
                             """, GetType(" & aData(1).Trim & ")), " & _
                             aData(1).Trim & ")" & System.Environment.NewLine
                Next
                ' NotInheritable classes get a Private constructor; other classes get a Protected
                ' one so derived classes can chain to it.
                sCode = System.Environment.NewLine & _
                        IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_DESER, "", True), Utils.GetStdComment(S_CONSTR_DESER, True)) & _
                            IIf(sScopeModifier = "NotInheritable", "Private ", "Protected ") & _
                                "Sub New(Info As System.Runtime.Serialization.SerializationInfo, Context as System.Runtime.Serialization.StreamingContext)" & System.Environment.NewLine & _
                        System.Environment.NewLine & _
                        "MyBase.New(Info, Context)" & System.Environment.NewLine & _
                        System.Environment.NewLine & _
                        sCode & System.Environment.NewLine & _
                    "End Sub" & System.Environment.NewLine

            Else
                sCode = ""

            End If

            Return sCode

        End Function


        '------------------------------------------------------------------
        ' VB - Additional fields - Other constructors
        '------------------------------------------------------------------
        '
        Private Function Addit_Constructors(ByVal GenerateXmlComments As Boolean) As String
            ' Returns empty text when there are no fields. Otherwise it emits two constructors
            ' that each take one argument per field. The first takes the message, or none when it
            ' is constant, and chains to Me.New(Message) or Me.New(). The second adds an inner
            ' exception and chains to Me.New(Message, e) or Me.New(e). Both then copy every
            ' argument into its field, so the chained standard constructors must exist with
            ' matching signatures.
            If Not bHasAdditionalFields Then
                Return ""  'Do nothing
            End If

            'Method variables
            Dim aData() As String = {"", ""}
            Dim sCode   As String
            Dim sVar    As String
            Dim iPos    As Integer

            sCode = System.Environment.NewLine
            'Any version of the constructor must contain arguments for the message and the addit. fields
            If Not bHasConstantMessage Then
                sCode &= IIf(GenerateXmlComments, _
                            Utils.GetXmlComment(S_CONSTR_TEXTMSG_ADDITFIELDS, "", True), _
                            Utils.GetStdComment(S_CONSTR_TEXTMSG_ADDITFIELDS, True)) & _
                            "Public Sub New(ByVal Message as String, "
            Else
                sCode &= IIf(GenerateXmlComments, _
                            Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_ADDITFIELDS, "", True), _
                            Utils.GetStdComment(S_CONSTR_TEXTMSGCT_ADDITFIELDS, True)) & _
                            "Public Sub New("
            End If

            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVar = ""
                Try  'Never fails, but better be safe...
                    ' Argument names come from GetStdArgumentName. If that call throws, or the
                    ' result equals the entry name, the name becomes the entry name joined to its
                    ' type: entry Code of type Integer gives CodeInteger, which keeps the argument
                    ' distinct from the property of that name.
                    sVar = m_oNS.GetStdArgumentName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "Basic"), EFileType.EFile_Basic)
                Catch ex As Exception
                    sVar = aData(0).Trim & aData(1).Trim

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = aData(0).Trim & aData(1).Trim
                End Try

                sCode &= "ByVal " & sVar & " As " & aData(1) & ", "
            Next
            ' Removes the trailing ", " left by the loop, so "New(ByVal Message as String, ByVal a
            ' As Integer, " ends in "As Integer" before the closing parenthesis is added. The
            ' field list is not empty here because of the check at the top.
            sCode = sCode.Substring(0, sCode.Length - 2)

            sCode &= ")" & System.Environment.NewLine & _
                        System.Environment.NewLine & _
                     "Me.New("
            If Not bHasConstantMessage Then sCode &= "Message"
            'NOTE: Empty Me.New() is still fine here!

            sCode &= ")" & System.Environment.NewLine & _
                        System.Environment.NewLine

            'Only method variables are allowed in the custom constructor
            'Variables
            Dim sVarName  As String  'Generated variable name
            ' The assignment loop derives both names with the same rules as Addit_Definitions and
            ' the parameter loop above, so each line assigns a parameter from the signature to a
            ' field declared in the class.
            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVarName = "" : sVar = ""
                Try  'Never fails, but better be safe...
                    sVarName = m_oNS.GetStdVariableName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                    sVar = m_oNS.GetStdArgumentName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "Basic"), EFileType.EFile_Basic)
                Catch ex As Exception
                    sVarName = "m_" & aData(0)
                    sVar = aData(0).Trim & aData(1).Trim

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVarName.Trim.ToLower = aData(0).Trim.ToLower) Then sVarName = "m_" & aData(0)
                    If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = aData(0).Trim & aData(1).Trim
                End Try

                ' Each line assigns one constructor argument to its backing field, such as m_Code
                ' = CodeInteger when both fallbacks apply.
                sCode &= sVarName & " = " & sVar & System.Environment.NewLine
            Next
            sCode &= System.Environment.NewLine & _
                    "End Sub" & System.Environment.NewLine


            'New constructor signature
            sCode &= System.Environment.NewLine
            If Not bHasConstantMessage Then
                '- normal constructor
                sCode &= IIf(GenerateXmlComments, _
                                Utils.GetXmlComment(S_CONSTR_TEXTMSG_INNEREXC_ADDITFIELDS, "", True), _
                                Utils.GetStdComment(S_CONSTR_TEXTMSG_INNEREXC_ADDITFIELDS, True)) & _
                                "Public Sub New(ByVal Message as String, "
            Else
                '- constant message constructor
                sCode &= IIf(GenerateXmlComments, _
                                Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_INNEREXC_ADDITFIELDS, "", True), _
                                Utils.GetStdComment(S_CONSTR_TEXTMSGCT_INNEREXC_ADDITFIELDS, True)) & _
                                "Public Sub New("

            End If

            'Use the same arguments
            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVar = ""
                Try  'Never fails, but better be safe...
                    sVar = m_oNS.GetStdArgumentName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "Basic"), EFileType.EFile_Basic)
                Catch ex As Exception
                    sVar = aData(0).Trim & aData(1).Trim

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = aData(0).Trim & aData(1).Trim
                End Try

                ' The second signature keeps the trailing comma because the inner exception
                ' parameter is appended after the loop.
                sCode &= "ByVal " & sVar & " As " & aData(1) & ", "
            Next

            'New constructor - another possible signature
            sCode &= "e As System.Exception)" & System.Environment.NewLine & _
                        System.Environment.NewLine & _
                     "Me.New("
            ' With a constant message the chain is Me.New(e), which resolves to the constant
            ' inner-exception constructor emitted by Std_Constructor.
            If Not bHasConstantMessage Then sCode &= "Message, "
            sCode &= "e)" & System.Environment.NewLine & _
                        System.Environment.NewLine

            'Only method variables are allowed in the custom constructor
            'Variables
            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVarName = "" : sVar = ""
                Try  'Never fails, but better be safe...
                    sVarName = m_oNS.GetStdVariableName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                    sVar = m_oNS.GetStdArgumentName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "Basic"), EFileType.EFile_Basic)
                Catch ex As Exception
                    sVarName = "m_" & aData(0)
                    sVar = aData(0).Trim & aData(1).Trim

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVarName.Trim.ToLower = aData(0).Trim.ToLower) Then sVarName = "m_" & aData(0)
                    If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = aData(0).Trim & aData(1).Trim
                End Try

                ' Uses the same naming rules as the first constructor, so both constructors fill
                ' the same fields.
                sCode &= sVarName & " = " & sVar & System.Environment.NewLine
            Next
            sCode &= System.Environment.NewLine & _
                    "End Sub" & System.Environment.NewLine

            Return sCode

        End Function

#End Region

    End Class

    '---------------------------------------------------------------------------------------
    ' Private Class CGenerateCsCode
    '       Method for generating code (C#)
    '---------------------------------------------------------------------------------------
    '
    Private Class CGenerateCsCode
        ''' <summary>
        ''' Same structure as CGenerateVbCode, but it emits C#. It also takes the indentation used
        ''' for the region, and it passes False as the last argument to Utils.GetXmlComment and
        ''' Utils.GetStdComment where the VB generator passes True.
        ''' </summary>
        Private sScopeModifier    As String = ""
        Private sClassName        As String = ""
        Private sInherits         As String = ""

        Private bHasAdditionalFields  As Boolean
        Private bHasConstantMessage   As Boolean
        Private sConstantMessage      As String = ""
        Private lstAdditionalFields   As ListBox
        Private bNeedsSerialization   As Boolean

        ''' <summary>
        ''' Indent from Globals_Local.GetCSIndent, used only by ApplyRegion in GetCode.
        ''' </summary>
        Private sCSIndent             As String = ""


        Public Sub New(ByVal ScopeModifier As String, ByVal ssClassName As String, _
                        ByVal InheritsFrom As String, ByVal HasConstantMessage As Boolean, _
                        ByVal ConstantMessage As String, ByVal HasAdditionalFields As Boolean, _
                        ByVal AdditionalFields As ListBox, ByVal NeedsSerialization As Boolean, _
                        ByVal CSIndent As String)
            'Store parameters
            sScopeModifier = ScopeModifier
            sClassName = ssClassName
            sInherits = InheritsFrom
            bHasConstantMessage = HasConstantMessage
            ' Backslashes are doubled before quotes are escaped; the other order would double the
            ' backslashes just added. For example, a\b"c becomes a\\b\"c inside the C# literal.
            sConstantMessage = ConstantMessage.Replace("\", "\\").Replace("""", "\""")
            bHasAdditionalFields = HasAdditionalFields
            lstAdditionalFields = AdditionalFields
            sCSIndent = CSIndent

            m_oNS.Init(m_dteMain, m_addinMain, _
                        m_oAppSettings_HKCU, m_oAppSettings_HKLM, _
                        m_DBPers, m_DBTeam, m_Workspace)

            ' Same rule as in the VB generator: fields need the box checked and at least one
            ' entry, and serialization needs fields.
            bHasAdditionalFields = HasAdditionalFields And AdditionalFields.Items.Count > 0
            bNeedsSerialization = NeedsSerialization And bHasAdditionalFields

        End Sub


        '---------------------------------------------------------------------------------------
        ' Public Function GetCode
        '       Returns the generated custom exception code
        '---------------------------------------------------------------------------------------
        '
        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                                ByVal GenerateXmlComments As Boolean, _
                                ByVal Fields As String()) As String
            '--- Init
            Dim sCode As String = System.Environment.NewLine
            Dim sConstr As String
            Dim sConstr_Addit As String
            Dim sSerialize As String

            If GenerateXmlComments Then
                Dim sAllFields As String = ""
                Dim sField As String = ""

                If Not Fields Is Nothing Then
                    For Each sField In Fields
                        sAllFields &= "    TODO: Give details on the '" & sField & "' field usage here" & vbCrLf
                    Next
                End If
                sCode &= Utils.GetXmlComment("TODO: Describe the purpose of this exception class here", _
                                IIf(sAllFields.Length > 0, "Additional fields: " & vbCrLf & sAllFields, ""), False)
            End If

            sConstr_Addit = ""
            sConstr = ""
            sSerialize = ""

            '---------------------------------------------------------
            'Generate constructors and serialization/deserialization methods
            '
            If bHasAdditionalFields Then
                If bNeedsSerialization Then
                    sConstr_Addit = Addit_Definitions(GenerateXmlComments)
                    sConstr = Addit_Constructors(GenerateXmlComments) & _
                                    Addit_Deserialization(GenerateXmlComments)
                    sSerialize = Addit_Serialization(GenerateXmlComments)

                Else
                    sConstr_Addit = Addit_Definitions(GenerateXmlComments)
                    sConstr = Addit_Constructors(GenerateXmlComments)

                End If

            Else
                'no code/comments at all is generated

            End If

            ' The C# header names both the base type and ISerializable, and the class is always
            ' marked [Serializable]. Braces take the place of the VB Inherits and End Class lines.
            sCode &= "[Serializable]" & System.Environment.NewLine & _
                        sScopeModifier & " class " & sClassName & " : " & sInherits & _
                        ", System.Runtime.Serialization.ISerializable" & _
                                System.Environment.NewLine & _
                        "{" & System.Environment.NewLine & _
                            sConstr_Addit & _
                            Std_Constructor(EConstructorType.ectParamless, GenerateXmlComments) & _
                            Std_Constructor(EConstructorType.ectText, GenerateXmlComments) & _
                            Std_Constructor(EConstructorType.ectTextAndInnerException, GenerateXmlComments) & _
                            sConstr & _
                            sSerialize & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine

            ' The C# indent is passed so the region markers match the indentation of the
            ' surrounding code.
            If EncloseInRegion Then
                sCode = Globals_Local.ApplyRegion(sCode, "'" & sClassName & "' custom exception class", _
                                ELanguageType.eLTCSharp, sCSIndent) & _
                        System.Environment.NewLine
            Else
                sCode &= System.Environment.NewLine
            End If

            Return sCode
        End Function

        '------------------------------------------------------------------
        ' CS - Standard constructors
        '------------------------------------------------------------------
        '
        Private Function Std_Constructor(ByVal ectX As EConstructorType, _
                                       ByVal GenerateXmlComments As Boolean) As String
            Dim sCode As String
            Select Case ectX

                ' Each standard constructor chains with : base(...), forwarding its own arguments
                ' or the constant message, and has an empty body. As in the VB generator, the
                ' text-only kind is empty when the message is constant.
                Case EConstructorType.ectParamless
                    If Not bHasConstantMessage Then
                        sCode = System.Environment.NewLine & _
                                    IIf(GenerateXmlComments, _
                                        Utils.GetXmlComment(S_CONSTR_DEFAULT, "", False), _
                                        Utils.GetStdComment(S_CONSTR_DEFAULT, False)) & _
                                    "public "
                        sCode &= sClassName & "() : base()" & System.Environment.NewLine & _
                                    "{" & System.Environment.NewLine & _
                                    "}" & System.Environment.NewLine

                    Else   'constant string message
                        sCode = System.Environment.NewLine & _
                                    IIf(GenerateXmlComments, _
                                        Utils.GetXmlComment(S_CONSTR_DEFAULT, "", False), _
                                        Utils.GetStdComment(S_CONSTR_DEFAULT, False)) & _
                                    "public "
                        sCode &= sClassName & "() : base(""" & sConstantMessage & """)" & _
                                    System.Environment.NewLine & _
                                    "{" & System.Environment.NewLine & _
                                    "}" & System.Environment.NewLine

                    End If

                Case EConstructorType.ectText
                    If Not bHasConstantMessage Then
                        sCode = System.Environment.NewLine & _
                                    IIf(GenerateXmlComments, _
                                        Utils.GetXmlComment(S_CONSTR_TEXTMSG, "", False), _
                                        Utils.GetStdComment(S_CONSTR_TEXTMSG, False)) & _
                                    "public "
                        sCode &= sClassName & "(string message) : base(message)" & _
                                    System.Environment.NewLine & _
                                    "{" & System.Environment.NewLine & _
                                    "}" & System.Environment.NewLine

                    Else
                        sCode = ""

                    End If

                Case EConstructorType.ectTextAndInnerException
                    If Not bHasConstantMessage Then
                        sCode = System.Environment.NewLine & _
                                    IIf(GenerateXmlComments, _
                                        Utils.GetXmlComment(S_CONSTR_TEXTMSG_INNEREXC, "", False), _
                                        Utils.GetStdComment(S_CONSTR_TEXTMSG_INNEREXC, False)) & _
                                    "public "
                        sCode &= sClassName & "(string message, System.Exception e) : base(message, e)" & _
                                    System.Environment.NewLine & _
                                    "{" & System.Environment.NewLine & _
                                    "}" & System.Environment.NewLine

                    Else
                        ' Takes only the inner exception and passes the escaped constant text to
                        ' base with it.
                        sCode = System.Environment.NewLine & _
                                    IIf(GenerateXmlComments, _
                                        Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_INNEREXC, "", False), _
                                        Utils.GetStdComment(S_CONSTR_TEXTMSGCT_INNEREXC, False)) & _
                                    "public "
                        sCode &= sClassName & "(System.Exception e): base(""" & sConstantMessage & _
                                    """, e)" & System.Environment.NewLine & _
                                    "{" & System.Environment.NewLine & _
                                    "}" & System.Environment.NewLine

                    End If

                Case Else
                    sCode = ""

            End Select

            Return sCode

        End Function


        '------------------------------------------------------------------
        ' CS - Additional fields
        '------------------------------------------------------------------
        '
        Private Function Addit_Definitions(ByVal GenerateXmlComments As Boolean) As String
            'Method variables
            Dim aData() As String = {"", ""}
            Dim sVar    As String
            Dim iPos    As Integer
            Dim sCode   As String

            'One local variable for each additional field
            sCode = System.Environment.NewLine
            ' Fields are emitted as private declarations followed by get-only properties with the
            ' entry's name. The naming rule and the m_ fallback are the same as in the VB
            ' generator.
            sCode &= "// Define the additional fields" & System.Environment.NewLine

            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVar = ""
                Try  'Never fails, but better be safe...
                    sVar = m_oNS.GetStdVariableName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                Catch ex As Exception
                    sVar = "m_" & aData(0).Trim

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = "m_" & aData(0)
                End Try

                ' The type text is trimmed here because C# places it before the name.
                sCode &= "private " & aData(1).Trim & " " & sVar & ";" & _
                         System.Environment.NewLine
            Next

            'One readonly property for each field
            sCode &= System.Environment.NewLine & _
                        "// Define read-only properties for the additional fields" & _
                            System.Environment.NewLine
            Dim sVarName  As String 'Generated variable name
            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVarName = ""
                Try  'Never fails, but better be safe...
                    sVarName = m_oNS.GetStdVariableName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                Catch ex As Exception
                    sVarName = "m_" & aData(0).Trim

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVarName.Trim.ToLower = aData(0).Trim.ToLower) Then sVarName = "m_" & aData(0)
                End Try

                ' Each property's getter returns the field named by the same rule as the
                ' declaration loop above.
                sCode &= System.Environment.NewLine & _
                        IIf(GenerateXmlComments, _
                            Utils.GetXmlComment("TODO: Describe the '" & aData(0).Trim & "' property here", "", False), _
                            "") & _
                        "public " & aData(1).Trim & " " & aData(0).Trim & _
                            System.Environment.NewLine & _
                        "{" & System.Environment.NewLine & _
                        "    get" & System.Environment.NewLine & _
                        "    {" & System.Environment.NewLine & _
                        "        return " & sVarName & ";" & System.Environment.NewLine & _
                        "    }" & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine
            Next

            Return sCode

        End Function

#Region "Individual serialization/deserialization methods"

        '------------------------------------------------------------------
        ' CS - Additional fields - Serialization method
        '------------------------------------------------------------------
        '
        Private Function Addit_Serialization(ByVal GenerateXmlComments As Boolean) As String
            'Method variables
            Dim aData() As String = {"", ""}
            Dim sVar    As String
            Dim iPos    As Integer
            Dim sCode   As String

            ' Writes each field with info.AddValue and then calls base.GetObjectData, mirroring
            ' the VB serialization method.
            If bNeedsSerialization Then
                'Serialize
                sCode = ""
                For iPos = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                    sVar = ""
                    Try  'Never fails, but better be safe...
                        sVar = m_oNS.GetStdVariableName(aData(0).Trim, _
                                            Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                    Catch ex As Exception
                        sVar = "m_" & aData(0).Trim

                    Finally
                        'If the variable has been ended with the same name as its 
                        'equivalent field name, enter an underscore.
                        If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = "m_" & aData(0)
                    End Try

                    ' Keys are the trimmed entry names, matching the reads in
                    ' Addit_Deserialization.
                    sCode &= "info.AddValue(""" & aData(0).Trim & _
                             """, " & sVar & ");" & System.Environment.NewLine
                Next
                ' Emitted as public override, so the base type chosen in cmbInherits must provide
                ' an overridable GetObjectData.
                sCode = System.Environment.NewLine & _
                        IIf(GenerateXmlComments, Utils.GetXmlComment(S_SERMETHOD, "", False), Utils.GetStdComment(S_SERMETHOD, False)) & _
                                "public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) {" & _
                            System.Environment.NewLine & _
                            sCode & System.Environment.NewLine & _
                            "base.GetObjectData(info, context);" & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine
            Else
                sCode = ""

            End If

            Return sCode

        End Function


        '------------------------------------------------------------------
        ' CS - Additional fields - Deserialization method
        '------------------------------------------------------------------
        '
        Private Function Addit_Deserialization(ByVal GenerateXmlComments As Boolean) As String
            'Method variables
            Dim aData() As String = {"", ""}
            Dim sVar    As String
            Dim iPos    As Integer
            Dim sCode   As String

            If bNeedsSerialization Then
                'Deserialize
                sCode = ""
                For iPos = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                    sVar = ""
                    Try  'Never fails, but better be safe...
                        sVar = m_oNS.GetStdVariableName(aData(0).Trim, _
                                            Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                    Catch ex As Exception
                        sVar = "m_" & aData(0).Trim

                    Finally
                        'If the variable has been ended with the same name as its 
                        'equivalent field name, enter an underscore.
                        If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = "m_" & aData(0)
                    End Try

                    ' Each field is read back with info.GetValue under its entry name and cast to
                    ' the entry's type; the base constructor runs first through : base(info,
                    ' context).
                    sCode &= sVar.Trim & " = (" & aData(1).Trim & ") info.GetValue(""" & _
                             aData(0).Trim & """, typeof(" & aData(1).Trim & "));" & _
                             System.Environment.NewLine
                Next

                ' sealed classes get a private deserialization constructor and other classes a
                ' protected one. The test compares against the exact text "sealed" from
                ' cmbModifiers.
                sCode = System.Environment.NewLine & _
                        IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_DESER, "", False), Utils.GetStdComment(S_CONSTR_DESER, False)) & _
                            IIf(sScopeModifier = "sealed", "private ", "protected ") & _
                            sClassName & _
                                "(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)" & _
                            System.Environment.NewLine & _
                        "{" & System.Environment.NewLine & _
                            sCode & System.Environment.NewLine & _
                        "}" & System.Environment.NewLine
            Else
                sCode = ""

            End If

            Return sCode

        End Function


        '------------------------------------------------------------------
        ' CS - Additional fields - Other constructors
        '------------------------------------------------------------------
        '
        Private Function Addit_Constructors(ByVal GenerateXmlComments As Boolean) As String
            ' Emits the same two extra constructors as the VB generator. They chain with :
            ' this(message) or : this(), and : this(message, e) or : this(e), and then assign each
            ' argument to its field.
            If Not bHasAdditionalFields Then
                Return ""  'Do nothing
            End If

            'Method variables
            Dim aData() As String = {"", ""}
            Dim sCode   As String
            Dim sVar    As String
            Dim iPos    As Integer

            sCode = System.Environment.NewLine
            'Any version of the constructor must contain arguments for the message and the addit. fields
            If Not bHasConstantMessage Then
                sCode &= IIf(GenerateXmlComments, _
                                    Utils.GetXmlComment(S_CONSTR_TEXTMSG_ADDITFIELDS, "", False), _
                                    Utils.GetStdComment(S_CONSTR_TEXTMSG_ADDITFIELDS, False)) & _
                                    "public "
                ' C# constructors repeat the class name where VB uses New.
                sCode &= sClassName & " (string message, "
            Else
                sCode &= IIf(GenerateXmlComments, _
                                    Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_ADDITFIELDS, "", False), _
                                    Utils.GetStdComment(S_CONSTR_TEXTMSGCT_ADDITFIELDS, False)) & _
                                    "public "
                sCode &= sClassName & " ("
            End If

            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVar = ""
                Try  'Never fails, but better be safe...
                    sVar = m_oNS.GetStdArgumentName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "CSharp"), EFileType.EFile_CSharp)
                Catch ex As Exception
                    sVar = aData(0).Trim & aData(1).Trim

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = aData(0).Trim & aData(1).Trim
                End Try

                sCode &= aData(1).Trim & " " & sVar & ", "
            Next
            ' Drops the final ", " from the parameter list. At least one field exists at this
            ' point.
            sCode = sCode.Substring(0, sCode.Length - 2)

            sCode &= ") : this("
            If Not bHasConstantMessage Then sCode &= "message"

            sCode &= ")" & _
                        System.Environment.NewLine & _
                     "{" & System.Environment.NewLine

            Dim sVarName As String
            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVarName = "" : sVar = ""
                Try  'Never fails, but better be safe...
                    sVarName = m_oNS.GetStdVariableName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                    sVar = m_oNS.GetStdArgumentName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "CSharp"), EFileType.EFile_CSharp)
                Catch ex As Exception
                    sVarName = "m_" & aData(0).Trim
                    sVar = aData(0).Trim & aData(1).Trim

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVarName.Trim.ToLower = aData(0).Trim.ToLower) Then sVarName = "m_" & aData(0)
                    If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = aData(0).Trim & aData(1).Trim
                End Try

                ' The assignments reuse the naming rules of the declaration and parameter loops,
                ' so the left side names a declared field and the right side a declared parameter.
                sCode &= sVarName & " = " & sVar & ";" & System.Environment.NewLine
            Next
            sCode &= "}" & System.Environment.NewLine

            'New constructor signature
            sCode &= System.Environment.NewLine
            If Not bHasConstantMessage Then
                '- normal constructor
                sCode &= IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_TEXTMSG_INNEREXC_ADDITFIELDS, "", False), _
                                Utils.GetStdComment(S_CONSTR_TEXTMSG_INNEREXC_ADDITFIELDS, False)) & _
                                "public "
                sCode &= sClassName & "(string message, "
            Else
                '- constant message constructor
                sCode &= IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_INNEREXC_ADDITFIELDS, "", False), _
                                Utils.GetStdComment(S_CONSTR_TEXTMSGCT_INNEREXC_ADDITFIELDS, False)) & _
                                "public "
                sCode &= sClassName & "("

            End If

            'Use the same arguments
            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVar = ""
                Try  'Never fails, but better be safe...
                    sVar = m_oNS.GetStdArgumentName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "CSharp"), EFileType.EFile_CSharp)
                Catch ex As Exception
                    sVar = aData(0).Trim & aData(1).Trim

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = aData(0).Trim & aData(1).Trim
                End Try

                ' The trailing comma stays because the System.Exception parameter follows.
                sCode &= aData(1).Trim & " " & sVar & ", "
            Next

            'New constructor
            sCode &= "System.Exception e) : this("
            If Not bHasConstantMessage Then sCode &= "message, "
            sCode &= "e)" & System.Environment.NewLine & _
                     "{" & System.Environment.NewLine
            'Only method variables are allowed in the custom constructor
            For iPos = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(iPos).ToString.Split(":"c)

                sVarName = "" : sVar = ""
                Try  'Never fails, but better be safe...
                    sVarName = m_oNS.GetStdVariableName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                    sVar = m_oNS.GetStdArgumentName(aData(0).Trim, _
                                        Utils.GetSystemTypeName(aData(1), "CSharp"), EFileType.EFile_CSharp)
                Catch ex As Exception
                    sVarName = "m_" & aData(0).Trim
                    sVar = aData(0).Trim & aData(1).Trim

                Finally
                    'If the variable has been ended with the same name as its 
                    'equivalent field name, enter an underscore.
                    If (sVarName.Trim.ToLower = aData(0).Trim.ToLower) Then sVarName = "m_" & aData(0)
                    If (sVar.Trim.ToLower = aData(0).Trim.ToLower) Then sVar = aData(0).Trim & aData(1).Trim
                End Try

                ' Same assignments as in the first constructor, so both constructors fill every
                ' field.
                sCode &= sVarName & " = " & sVar & ";" & System.Environment.NewLine
            Next
            sCode &= "}" & System.Environment.NewLine

            Return sCode

        End Function

#End Region

    End Class

End Class
