' Shows a modal Visual Studio dialog that collects the options for a custom attribute class, then
' builds that class as VB or C# source text and inserts it into the active document. The caller
' must call Init first. Init checks the insertion point and restores the saved options, and only
' when it returns True should the caller call GenerateCode. GenerateCode shows the dialog, reads
' m_bOK (set by the Insert and Cancel handlers), saves the options and has the nested
' CGenerateVBCode or CGenerateCSCode class build the text. It then inserts and formats that text
' inside one undo context. The region near the end keeps the hint label current: focus changes set
' the label at once, and mouse moves set it through a 500 ms timer.
#Region "Imports directives"
Imports System
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports EnvDTE
Imports EnvDTE80
Imports DraraRen
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Standards
#End Region

Partial Friend Class FCustomAttribute
    Inherits Form

    ''' <summary>
    ''' Comment text placed above the generated parameterless constructor by both nested generators,
    ''' as either an XML or a plain comment.
    ''' </summary>
    Private Const S_CONSTR_DEFAULT As String = "Parameterless (default) attribute class constructor"
    ''' <summary>
    ''' Comment placed inside the generated constructor body; the vbCrLf makes it span two lines of
    ''' text.
    ''' </summary>
    Private Const S_ADD_INITCODE As String = "If appropriate, add custom parameters to this constructor and" & vbCrLf & _
        "then add here the corresponding extra fields initialization code"
    ''' <summary>
    ''' Its length (8) is how many leading characters of the default class name get selected, so
    ''' typing replaces only the "MyCustom" prefix.
    ''' </summary>
    Private Const S_TYPE_HERE As String = "MyCustom"
    ''' <summary>
    ''' Default class name. Selecting S_TYPE_HERE.Length = 8 characters from 0 covers "MyCustom" and
    ''' leaves the "Attribute" suffix unselected.
    ''' </summary>
    Private Const S_TEXTBOX_DEFAULT As String = "MyCustomAttribute"
    ''' <summary>
    ''' Settings subkey shared by LoadControlsStatus and SaveControlsStatus; the value names under
    ''' it must match in both methods.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CustomAttribute"

    ''' <summary>
    ''' Automation root used for the active document, the undo context, the form position and the
    ''' naming standards manager.
    ''' </summary>
    Private m_dteMain As DTE2
    ''' <summary>
    ''' Only forwarded to StandardsManager in btnStandards_Click.
    ''' </summary>
    Private m_addinMain As AddIn

    ''' <summary>
    ''' Per-user settings store, used for the dialog options and, through FormRestore, the window
    ''' position.
    ''' </summary>
    Private m_oAppSettings_HKCU As CAppSettings
    ''' <summary>
    ''' Only forwarded to StandardsManager.
    ''' </summary>
    Private m_oAppSettings_HKLM As CAppSettings
    ''' <summary>
    ''' Created in the Load handler and released in OnClosing after the position is saved.
    ''' </summary>
    Private m_oFormRestore As FormRestore

    ''' <summary>
    ''' Document whose selection supplies the fallback insertion point and is moved to the new code
    ''' afterwards.
    ''' </summary>
    Private m_TextDoc As TextDocument
    ''' <summary>
    ''' Stays Nothing when the insertion point is not inside a type or is inside a struct or enum;
    ''' GenerateCode then falls back to m_CodeNamespace.
    ''' </summary>
    Private m_CodeType As CodeType
    ''' <summary>
    ''' Second choice for the insertion point, and also used to work out the C# indent.
    ''' </summary>
    Private m_CodeNamespace As CodeNamespace

    'Naming Standards related variables:
    Private m_oDBServer As DbServer
    ''' <summary>
    ''' Kept only so btnStandards_Click can pass it, with m_oDBServer, to StandardsManager.
    ''' </summary>
    Private m_Workspace As DAO.Workspace
    ''' <summary>
    ''' Outcome of the dialog. Insert sets it True and Cancel sets it False, and GenerateCode reads
    ''' it after ShowDialog returns. Closing the window any other way leaves its previous value,
    ''' which starts as False.
    ''' </summary>
    Private m_bOK As Boolean
    Private m_iTimes As Integer

    ''' <summary>
    ''' Language captured by GenerateCode so the insertion step matches the generated text.
    ''' </summary>
    Private m_eLanguageType As Globals.ELanguageType

    ''' <summary>
    ''' Help support object; Init calls InitHtmlHelp on it before cmdHelp_Click can show a topic.
    ''' </summary>
    Private m_oSupp As CSuppGlobal = New CSuppGlobalClass


    '*******************************************************************************
    ' METHOD: FCustomAttribute
    '
    ' PURPOSE: Class constructor. Calls the necessary methods to initialize this form.
    '*******************************************************************************
    Sub New()

        InitializeComponent()
    End Sub

    '*******************************************************************************
    ' METHOD: Init
    '
    ' PURPOSE: Initializes the main private variables.
    '*******************************************************************************
    Public Function Init(ByVal DteObject As DTE2, _
                ByVal AddinObject As AddIn, _
                ByVal AppSettingsObject_HKCU As CAppSettings, _
                ByVal AppSettingsObject_HKLM As CAppSettings, _
                ByVal oDBServer As DbServer, _
                ByVal oWorkspace As DAO.Workspace, _
                ByVal iTimes As Integer) As Boolean

        ' The located type is first held locally, so a struct or enum never reaches m_CodeType.
        Dim oCodeType As CodeType = Nothing

        m_iTimes = iTimes

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer
        m_Workspace = oWorkspace

        ' Help is initialised here so the Help button works once the dialog is shown.
        m_oSupp.InitHtmlHelp()

        ' m_TextDoc, oCodeType and m_CodeNamespace are passed here, and nothing else in this form
        ' assigns them, so GenerateCode depends on this call having filled them.
        If CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, _
                m_CodeNamespace, True, False, True) Then
            If oCodeType IsNot Nothing Then
                ' Struct and enum bodies are rejected with a message and a False result. Any other
                ' kind of code element becomes the target, and the class is later inserted at the
                ' end of its body.
                Select Case oCodeType.Kind
                    Case EnvDTE.vsCMElement.vsCMElementStruct, _
                            EnvDTE.vsCMElement.vsCMElementEnum
                        MsgBox("Cannot insert the requested code here. Not a valid insertion location.", _
                            MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CodeSMART")
                        Return False
                    Case Else
                        m_CodeType = oCodeType
                End Select
            End If

            ' Saved options are applied before the dialog is shown. Their CheckedChanged handlers
            ' already run here, so the list's enabled state follows the restored radio buttons.
            Call LoadControlsStatus()

            Return True
        Else
            ' A failed insertion point check also returns False, and the caller is expected not to
            ' call GenerateCode then.
            Return False
        End If

    End Function

    '*******************************************************************************
    ' METHOD: GenerateCode
    '
    ' PURPOSE: Validates user's input and generates the code.
    '*******************************************************************************
    Public Sub GenerateCode(ByVal eeLanguageType As Globals.ELanguageType)
        Dim sCode As String
        Dim iLine As Integer
        Dim epD As EditPoint
        Dim epPaste As EditPoint

        m_eLanguageType = eeLanguageType

        ' Only the caption differs: VB's directive is written "#Region" and C#'s "#region". For
        ' eltOther the caption stays as designed.
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case ELanguageType.eltCSharp
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
        End Select

        ' Blocks until the dialog closes; by then the button handlers have set m_bOK.
        Me.ShowDialog()

        If m_bOK Then
            ' Options are saved only on Insert, so a cancelled session leaves the stored options
            ' unchanged.
            Call SaveControlsStatus()

            sCode = ""
            Select Case eeLanguageType
                Case ELanguageType.eltVBasic
                    'VB.NET
                    Dim oVB As New CGenerateVBCode(txtClassName.Text, cklbTarget, _
                        rdbAll.Checked, ckbAllowMultiple.Checked, _
                        ckbInherited.Enabled And ckbInherited.Checked)
                    ' GetAttributesCodeForComment supplies the readable target list used in the
                    ' XML comment, separate from the AttributeTargets expression.
                    sCode = oVB.GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                        chkGenerateComments.Checked, Me.GetAttributesCodeForComment())

                Case ELanguageType.eltCSharp
                    'CSHARP/C++
                    Dim oCS As New CGenerateCSCode(txtClassName.Text, cklbTarget, _
                        rdbAll.Checked, ckbAllowMultiple.Checked, _
                        ckbInherited.Enabled And ckbInherited.Checked, _
                        Globals_Local.GetCSIndent(m_CodeType, m_CodeNamespace))
                    sCode = oCS.GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                        chkGenerateComments.Checked, Me.GetAttributesCodeForComment())

                ' eltOther yields no text, but the undo context is still opened and the caret
                ' still moves below.
                Case ELanguageType.eltOther
                    sCode = ""
            End Select

            ' Opening an undo context makes the insertion and the formatting a single undo step
            ' named after the class.
            Call m_dteMain.UndoContext.Open("Insert custom attribute class: " & txtClassName.Text, False)
            Try
                ' Insertion point priority: the end of the enclosing type's body, else the end of
                ' the namespace, else the caret's line.
                If m_CodeType IsNot Nothing Then
                    epD = m_CodeType.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint
                ElseIf m_CodeNamespace IsNot Nothing Then
                    epD = m_CodeNamespace.EndPoint.CreateEditPoint
                Else
                    epD = m_TextDoc.Selection.ActivePoint.CreateEditPoint
                    ' With no enclosing type or namespace, the code goes at column 1 of the
                    ' caret's line and pushes that line's text down.
                    epD.StartOfLine()
                End If
                'Take note of the line where we should start formatting
                iLine = epD.Line
                ' A separate edit point is used for the insert, so the start of the range to
                ' format can be recovered afterwards.
                epPaste = epD.CreateEditPoint

                ' Both languages take the same path: moving to column 1 makes the generated text,
                ' which begins with a newline, start at the beginning of the target line.
                Select Case m_eLanguageType
                    Case ELanguageType.eltCSharp
                        epPaste.StartOfLine()
                        epPaste.Insert(sCode)
                    Case ELanguageType.eltVBasic
                        epPaste.StartOfLine()
                        epPaste.Insert(sCode)
                    Case ELanguageType.eltOther
                End Select

                ' epD is reset to column 1 of the first affected line. Together with epPaste, now
                ' after the inserted text, it spans the whole insertion for SmartFormat. This step
                ' matters because the generators emit the class body without indentation.
                epD.MoveToLineAndOffset(iLine, 1)
                epD.SmartFormat(epPaste)

                'Returns focus to codewindow and put cursor at beginning
                'of just dropped declaration
                With m_TextDoc.Selection
                    ' The caret goes to the first line of the insertion, which is the blank line
                    ' made by the generator's leading newline, and the view centres on it.
                    .MoveToLineAndOffset(iLine, 1&, False)
                    .ActivePoint.TryToShow(EnvDTE.vsPaneShowHow.vsPaneShowCentered)
                End With
            Catch ex As Exception
                'Report the failure; the undo context is still closed below.
                ExceptionMessage("Exception while inserting the generated code.", ex)
            Finally
                ' Closing in Finally ensures the undo context is closed even when insertion or
                ' formatting throws.
                Call m_dteMain.UndoContext.Close()
            End Try
        End If

    End Sub

    '*******************************************************************************
    ' METHOD: cmdInsert_Click
    '
    ' PURPOSE: Perform general validation when user clicks the 'Insert' button
    '*******************************************************************************
    Private Sub cmdInsert_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles cmdInsert.Click
        'Make sure there aren't any errors and the resulting
        'identifiers are valid for the current programming language
        Try
            ' An invalid name keeps the dialog open with focus on the name box. If validation
            ' itself throws, the error is ignored and the dialog closes as accepted.
            If Not Globals_Local.ControlTextIsValid(txtClassName.Text, True) Then
                txtClassName.Focus()
                Exit Sub
            End If
        Catch
            'Just continue
        End Try

        ' For a modal form, Close only ends ShowDialog after this handler returns, so m_bOK is set
        ' before GenerateCode reads it.
        Me.Close()
        m_bOK = True
    End Sub

    '*******************************************************************************
    ' METHOD: cmdCancel_Click
    '
    ' PURPOSE: Handle the Cancel click
    '*******************************************************************************
    Private Sub cmdCancel_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Same ordering as Insert: m_bOK is False before ShowDialog returns.
        Me.Close()
        m_bOK = False
    End Sub

    Private Sub txtClassName_TextChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles txtClassName.TextChanged
        ' A blank or all-space name such as "   " disables Insert. Any other name lets
        ' UpdateInherited decide, so Insert still needs All or a checked target.
        If txtClassName.Text.Trim.Length = 0 Then
            cmdInsert.Enabled = False
        Else
            Try
                Call UpdateInherited()
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the Inherited and Insert states whenever the list selection moves.
    ''' </summary>
    Private Sub cklbTarget_SelectedIndexChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles cklbTarget.SelectedIndexChanged
        Try
            Call UpdateInherited()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Works out which controls are enabled from the target choice. Callers wrap it in Try/Catch,
    ''' so a failure leaves the current enabled states unchanged.
    ''' </summary>
    Private Sub UpdateInherited()
        With Me.cklbTarget
            ' Inherited applies only when All is chosen or when at least one of the five named
            ' targets is checked. The names are looked up by item text, so they must match the
            ' list's items.
            If (Me.rdbAll.Checked = True) Or _
                    (.GetItemChecked(.Items.IndexOf("Class")) = True) Or _
                    (.GetItemChecked(.Items.IndexOf("Method")) = True) Or _
                    (.GetItemChecked(.Items.IndexOf("Property")) = True) Or _
                    (.GetItemChecked(.Items.IndexOf("Event")) = True) Or _
                    (.GetItemChecked(.Items.IndexOf("Parameter")) = True) Then
                ckbInherited.Enabled = True
            Else
                ckbInherited.Enabled = False
            End If

            ' Stops at the first checked item; finding one is enough.
            Dim b1AtLeastOneItemChecked As Boolean = False
            For i As Integer = 0 To .Items.Count - 1
                If .GetItemChecked(i) Then
                    b1AtLeastOneItemChecked = True
                    Exit For
                End If
            Next

            ' Insert is enabled when All is chosen or at least one target is checked. For example,
            ' Some with nothing checked disables it.
            Me.cmdInsert.Enabled = Me.rdbAll.Checked Or b1AtLeastOneItemChecked
        End With
    End Sub

    Private Sub cklbTarget_KeyUp(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) Handles cklbTarget.KeyUp
        Try
            ' Space toggles the focused item's check without a mouse click, so the states are
            ' recomputed here too.
            If e.KeyCode = Keys.Space Then
                Call UpdateInherited()
            End If
        Catch
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            'HTML help file
            Call m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_AttributeClass.htm")
        Catch ex As Exception
            ' Any failure while opening the help topic is reported instead of propagating to the
            ' form.
            ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    Private Sub rdbAll_CheckedChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles rdbAll.CheckedChanged
        ' rdbSome is unchecked explicitly, so the two options stay exclusive. The checked items
        ' are kept, only disabled, which means they are still saved and restored.
        If rdbAll.Checked = True Then
            'Make sure the 'Some' radiobutton doesn't know about this
            rdbSome.Checked = False

            'Clear the selection in the available target list
            cklbTarget.SelectedIndex = -1

            cklbTarget.Enabled = False
        Else
            cklbTarget.Enabled = True
        End If

        Try
            Call UpdateInherited()
        Catch
            'Keep going
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of rdbAll_CheckedChanged: choosing Some enables the target list.
    ''' </summary>
    Private Sub rdbSome_CheckedChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles rdbSome.CheckedChanged
        If rdbSome.Checked = True Then
            'Make sure the 'All' radiobutton doesn't know about this
            rdbAll.Checked = False
            cklbTarget.Enabled = True
        Else
            cklbTarget.Enabled = False
        End If

        Try
            Call UpdateInherited()
        Catch
            'Keep going
        End Try
    End Sub

    ''' <summary>
    ''' Runs from MyBase.OnLoad inside the OnLoad override, before the font and hint setup there.
    ''' </summary>
    Private Sub FCustomAttribute_Load(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles MyBase.Load
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)

        ' Pre-fills the default name and selects its first 8 characters, so typing "Audit" gives
        ' "AuditAttribute".
        With txtClassName
            .Text = S_TEXTBOX_DEFAULT
            .SelectionStart = 0
            .SelectionLength = S_TYPE_HERE.Length
        End With
        Try
            Call UpdateInherited()
        Catch
            'Keep going
        End Try

    End Sub

    '*******************************************************************************
    ' METHOD: *_Enter
    '
    ' PURPOSE: Changes the help text based on what control has just gotten the focus
    '*******************************************************************************
    Private Sub txtClassName_Enter(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles txtClassName.Enter
        ' The hint is set at once on focus. The default name gets the same prefix selection as at
        ' load, while any other name is fully selected so that typing replaces it.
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

    '*******************************************************************************
    ' METHOD: Load/SaveControlsStatus
    '
    ' PURPOSE: Handle CAppSettings processing
    '*******************************************************************************
    Private Sub LoadControlsStatus()
        ' When no value is stored, the defaults are: AllowMultiple, Inherited, All, region and
        ' comments on; Some and every target off. Items are addressed by the fixed indices 0 to
        ' 13, so the list needs at least 14 items in a stable order.
        With m_oAppSettings_HKCU
            ckbAllowMultiple.Checked = .GetSetting(S_REG_KEY, "Allow multiple applies", 1)
            ckbInherited.Checked = .GetSetting(S_REG_KEY, "Inherited", 1)
            rdbSome.Checked = .GetSetting(S_REG_KEY, "Some", 0)
            cklbTarget.SetItemChecked(0, .GetSetting(S_REG_KEY, "Item_0", 0))
            cklbTarget.SetItemChecked(1, .GetSetting(S_REG_KEY, "Item_1", 0))
            cklbTarget.SetItemChecked(2, .GetSetting(S_REG_KEY, "Item_2", 0))
            cklbTarget.SetItemChecked(3, .GetSetting(S_REG_KEY, "Item_3", 0))
            cklbTarget.SetItemChecked(4, .GetSetting(S_REG_KEY, "Item_4", 0))
            cklbTarget.SetItemChecked(5, .GetSetting(S_REG_KEY, "Item_5", 0))
            cklbTarget.SetItemChecked(6, .GetSetting(S_REG_KEY, "Item_6", 0))
            cklbTarget.SetItemChecked(7, .GetSetting(S_REG_KEY, "Item_7", 0))
            cklbTarget.SetItemChecked(8, .GetSetting(S_REG_KEY, "Item_8", 0))
            cklbTarget.SetItemChecked(9, .GetSetting(S_REG_KEY, "Item_9", 0))
            cklbTarget.SetItemChecked(10, .GetSetting(S_REG_KEY, "Item_10", 0))
            cklbTarget.SetItemChecked(11, .GetSetting(S_REG_KEY, "Item_11", 0))
            cklbTarget.SetItemChecked(12, .GetSetting(S_REG_KEY, "Item_12", 0))
            cklbTarget.SetItemChecked(13, .GetSetting(S_REG_KEY, "Item_13", 0))
            ' All is restored after Some and the items. Its handler then unchecks Some and
            ' disables the list when All is 1.
            rdbAll.Checked = .GetSetting(S_REG_KEY, "All", 1)
            chkEncloseTheInsertedTextInARegion.Checked = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, _
                "EncloseInRegion", 1)
            chkGenerateComments.Checked = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, _
                "GenerateXmlComments", 1)
        End With
    End Sub
    ''' <summary>
    ''' Writes each option as 1 or 0 under the same value names LoadControlsStatus reads.
    ''' </summary>
    Private Sub SaveControlsStatus()
        With m_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "Allow multiple applies", IIf(ckbAllowMultiple.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Inherited", IIf(ckbInherited.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Some", IIf(rdbSome.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_0", IIf(cklbTarget.GetItemChecked(0) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_1", IIf(cklbTarget.GetItemChecked(1) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_2", IIf(cklbTarget.GetItemChecked(2) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_3", IIf(cklbTarget.GetItemChecked(3) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_4", IIf(cklbTarget.GetItemChecked(4) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_5", IIf(cklbTarget.GetItemChecked(5) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_6", IIf(cklbTarget.GetItemChecked(6) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_7", IIf(cklbTarget.GetItemChecked(7) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_8", IIf(cklbTarget.GetItemChecked(8) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_9", IIf(cklbTarget.GetItemChecked(9) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_10", IIf(cklbTarget.GetItemChecked(10) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_11", IIf(cklbTarget.GetItemChecked(11) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_12", IIf(cklbTarget.GetItemChecked(12) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_13", IIf(cklbTarget.GetItemChecked(13) = True, 1, 0))
            .SaveSetting(S_REG_KEY, "All", IIf(rdbAll.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked = True, 1, 0))
        End With
    End Sub

    '*******************************************************************************
    ' METHOD: OnClosing
    '*******************************************************************************
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Stops the hint timer so its Elapsed handler does not run against a closing form.
        If oTmrDelayedHint IsNot Nothing Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try
            oTmrDelayedHint = Nothing
        End If

        Try
            ' Saves the window position for the next session. A failure there, or in the base
            ' call, does not block closing.
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds the readable target list for the XML comment. For example, Class and Method checked
    ''' gives "Class, Method". If nothing is checked the result is empty, and any exception gives
    ''' "Everything".
    ''' </summary>
    Private Function GetAttributesCodeForComment() As String
        GetAttributesCodeForComment = ""

        Dim sCode As String = ""
        Try
            If rdbAll.Checked Then
                sCode = "Everything"
            Else
                For iAttrib As Integer = 0 To Me.cklbTarget.CheckedItems.Count - 1
                    sCode &= Me.cklbTarget.CheckedItems(iAttrib) & ", "
                Next
                ' Removes the trailing ", "; the length check covers the case of no checked items.
                If sCode.Length >= 2 Then
                    sCode = sCode.Substring(0, sCode.Length - 2)
                End If
            End If
        Catch
            sCode = "Everything"
        End Try

        GetAttributesCodeForComment = sCode
    End Function

#Region " 'Descriptive text' related code"
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'This region of code controls the appearance of the descriptive text,
    '      displayed when the user hovers the mouse over an entry field.
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private sHinttxtClassName As String

    ''' <summary>
    ''' Hint shared by both radio buttons; their Enter and MouseMove events share handlers.
    ''' </summary>
    Private sHintrdbTarget As String
    Private Sub rdbTarget_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbAll.Enter, rdbSome.Enter
        lblHint.Text = sHintrdbTarget
    End Sub

    Private sHintcklbTarget As String
    Private Sub cklbTarget_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cklbTarget.Enter
        ' Errors are ignored, for example Items(0) on an empty list.
        On Error Resume Next
        lblHint.Text = sHintcklbTarget
        If Me.cklbTarget.SelectedItem Is Nothing Then
            ' Entering the list with nothing selected selects the first item, so the keyboard has
            ' an item to act on.
            Me.cklbTarget.SelectedItem = Me.cklbTarget.Items(0)
        End If

    End Sub

    Private sHintckbAllowMultiple As String
    Private Sub ckbAllowMultiple_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbAllowMultiple.Enter
        lblHint.Text = sHintckbAllowMultiple
    End Sub

    Private sHintckbInherited As String
    Private Sub ckbInherited_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbInherited.Enter
        lblHint.Text = sHintckbInherited
    End Sub

    Private sHintchkGenerateComments As String
    Private Sub chkGenerateComments_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private sHintcmdHelp As String
    Private Sub cmdHelp_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private sHintcmdCancel As String
    Private Sub cmdCancel_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private sHintcmdInsert As String
    Private Sub cmdInsert_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Errors in the steps below are skipped, so a font or hint failure does not stop the form
        ' from loading.
        On Error Resume Next
        MyBase.OnLoad(e)

        ' Font setup is done for the name box only.
        SetControlFont(txtClassName, m_dteMain)

        SetHintVariables()

        ' Requests the default hint through the timer, so the label shows it about 500 ms after
        ' the dialog opens.
        Call ClearDescription(-1, -1)
    End Sub

    Private sHintbtnStandards As String
    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try
            ' The naming standards manager gets every object Init stored; this is the only use of
            ' the add-in, HKLM settings, database server and workspace.
            Dim oStdManager As New StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_Workspace)
            oStdManager.ShowManager()
        Catch ex As Exception
            ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    ''' <summary>
    ''' Created on first use in SetDelayedHint; WithEvents connects oTmrDelayedHint_Elapsed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Last hint requested; comparing against it avoids restarting the timer while the pointer
    ''' stays over the same control.
    ''' </summary>
    Private sDelayedHint As String

    ''' <summary>
    ''' Filled in OnLoad; until then the Enter and MouseMove handlers would show empty text.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttxtClassName = "Enter here a valid name for the custom attribute class. " & _
            "Please note that you should use the 'Attribute' suffix."

        sHintrdbTarget = "Use these options to specify whether the new attribute " & _
            "can be applied to all code elements or only to a subset."
        sHintcklbTarget = "Use this list to specify which items are considered " & _
            "valid targets for the new custom attribute."

        sHintckbAllowMultiple = "Check this option if you want to allow the " & _
            "attribute to be applied multiple times to a single target."
        sHintckbInherited = "Check this option if you want the attribute to " & _
            "propagate to types that will have this type as a base."

        sHintchkGenerateComments = "Check this option if you want to also have " & _
            "XML descriptive comments generated by CodeSMART."

        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose " & _
            "the generated code in a region."


        sHintcmdHelp = "Click to open this subsystem's online documentation."

        sHintcmdCancel = "Click to cancel changes and close this dialog."

        sHintcmdInsert = "Click to close this dialog and insert the generated " & _
                "code into the active document window."

        sHintbtnStandards = "Click to review the current naming standards used " & _
            "when generating the code."
    End Sub

    ''' <summary>
    ''' Every MouseMove handler below passes its control's hint to SetDelayedHint; only the text
    ''' differs.
    ''' </summary>
    Private Sub txtClassName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtClassName.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHinttxtClassName)
    End Sub

    Private Sub rdbTarget_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbAll.MouseMove, rdbSome.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintrdbTarget)
    End Sub

    Private Sub cklbTarget_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cklbTarget.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintcklbTarget)
    End Sub

    Private Sub ckbAllowMultiple_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbAllowMultiple.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintckbAllowMultiple)
    End Sub

    Private Sub ckbInherited_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbInherited.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintckbInherited)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintcmdCancel)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintcmdInsert)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' Passing the default sHint makes SetDelayedHint schedule the standard prompt; (-1, -1) forces
    ''' it past the movement check.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        Call SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Updates happen only when ShowDescription reports movement and the hint text has changed.
    ''' Restarting the timer means a hint shows 500 ms after the last change: moving from Cancel to
    ''' Insert within 500 ms shows only Insert's hint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, _
            Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")
        If ShowDescription(X, Y) Then
            If sHint <> sDelayedHint Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    ' Raising Elapsed on the form's thread lets the handler set lblHint directly.
                    oTmrDelayedHint.SynchronizingObject = Me
                    oTmrDelayedHint.Interval = 500
                End If
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping makes each Start deliver a single update.
        oTmrDelayedHint.Stop()

        ' An empty hint falls back to the standard prompt.
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    ''' <summary>
    ''' Last pointer coordinates seen. Each MouseMove gives coordinates relative to its own control,
    ''' and all controls share these two fields.
    ''' </summary>
    Dim X, Y As Integer
    ' Checks if moving the mouse... 
    Private Function ShowDescription(Optional ByVal intX As Integer = -1, _
            Optional ByVal intY As Integer = -1) As Boolean
        ' (-1, -1) always counts as moved. Otherwise equal coordinates count as no movement: (10,
        ' 5) followed by (10, 5) returns False the second time. New coordinates are stored and
        ' return True.
        Dim bShowDescription As Boolean
        If (intX = -1) And (intY = -1) Then
            ' Clear desc
            bShowDescription = True
        ElseIf (X = intX) And (Y = intY) Then
            ' Not moved mouse.
            bShowDescription = False
        Else
            ' Moved mouse.
            X = intX
            Y = intY
            bShowDescription = True
        End If
        Return (bShowDescription)
    End Function

    ''' <summary>
    ''' Moving over the form itself, not a control, brings back the standard prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Call ClearDescription(e.X, e.Y)
    End Sub

#End Region


#Region " Nested classes"
    ''' <summary>
    ''' Holds the user's choices and turns them into the VB class text. It keeps a reference to the
    ''' dialog's list and reads its checked items when GetCode runs.
    ''' </summary>
    Private Class CGenerateVBCode
        Private sClassName As String = ""

        Private cklbT As CheckedListBox

        Private bAllowMultiple As Boolean
        Private bAll As Boolean
        Private bInherited As Boolean

        Public Sub New(ByVal ClassName As String, ByVal cklT As CheckedListBox, _
                ByVal Alll As Boolean, ByVal AllowMultiple As Boolean, _
                ByVal Inheritedd As Boolean)
            MyBase.New()
            sClassName = ClassName
            cklbT = cklT
            bAll = Alll
            bAllowMultiple = AllowMultiple
            bInherited = Inheritedd
        End Sub

        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                ByVal GenerateXmlComments As Boolean, _
                ByVal AttributesCodeForComment As String) As String
            ' The leading newline puts a blank line before the generated block; GenerateCode
            ' inserts at column 1, so the block starts on its own line.
            Dim sCode As String = Environment.NewLine 'DO NOT eliminate this line! 

            If GenerateXmlComments Then
                ' The final True here, compared with False in the C# generator, is the only
                ' language difference passed to the comment helper.
                sCode &= Utils.GetXmlComment( _
                    "TODO: Describe the purpose of this custom attribute here", _
                    "This attribute can target: " & AttributesCodeForComment, True)
            End If

            ' The result looks like "<AttributeUsage(AttributeTargets.All, AllowMultiple:=True,
            ' Inherited:=True)> _". The trailing " _" continues the attribute onto the class line.
            sCode &= "<AttributeUsage(" & Me.GetAttributesCode & _
                            Me.GetAllowMultipleAndInheritedCode & ")> _" & Environment.NewLine & _
                        Me.GetBodyCode(GenerateXmlComments)

            If EncloseInRegion Then
                ' The region wraps the whole text, leading newline included. VB passes an empty
                ' indent.
                sCode = Globals_Local.ApplyRegion(sCode, _
                    "'" & sClassName & "' custom attribute class", _
                    ELanguageType.eltVBasic, "") & Environment.NewLine
            Else
                sCode &= Environment.NewLine
            End If

            Return sCode
        End Function

        ''' <summary>
        ''' Produces the AttributeTargets expression. List item texts are used directly as enum
        ''' member names, so they must match AttributeTargets member names.
        ''' </summary>
        Private Function GetAttributesCode() As String
            GetAttributesCode = ""

            Dim sCode As String = ""
            Try
                If bAll Then
                    sCode = "AttributeTargets.All"
                Else
                    For iAttrib As Integer = 0 To Me.cklbT.CheckedItems.Count - 1
                        sCode &= "AttributeTargets." & Me.cklbT.CheckedItems(iAttrib) & " or "
                    Next
                    ' Removes the final " or ": Class and Method give "AttributeTargets.Class or
                    ' AttributeTargets.Method". With nothing checked, Substring(0, -4) throws and
                    ' the Catch yields AttributeTargets.All.
                    sCode = sCode.Substring(0, sCode.Length - 4)
                End If
            Catch
                sCode = "AttributeTargets.All"
            End Try

            Return sCode
        End Function

        ''' <summary>
        ''' Both named arguments are always written out, whether True or False.
        ''' </summary>
        Private Function GetAllowMultipleAndInheritedCode() As String
            GetAllowMultipleAndInheritedCode = ""

            Dim sCode As String = ""

            sCode = ""

            If bAllowMultiple Then
                sCode &= ", AllowMultiple:=True"
            Else
                sCode &= ", AllowMultiple:=False"
            End If

            If bInherited Then
                sCode &= ", Inherited:=True"
            Else
                sCode &= ", Inherited:=False"
            End If

            Return sCode
        End Function

        ''' <summary>
        ''' The lines are built without indentation, relying on SmartFormat in GenerateCode to
        ''' indent them after insertion.
        ''' </summary>
        Private Function GetBodyCode(ByVal GenerateXmlComments As Boolean) As String
            GetBodyCode = ""

            Dim sCode As String = ""

            sCode = "Public Class " & sClassName & Environment.NewLine & _
                "Inherits System.Attribute" & Environment.NewLine & _
                Environment.NewLine & _
                IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_DEFAULT, "", True), _
                    Utils.GetStdComment(S_CONSTR_DEFAULT, True)) & _
                "Public Sub New()" & Environment.NewLine & _
                Utils.GetStdComment(S_ADD_INITCODE, True) & _
                "End Sub" & Environment.NewLine & _
                Environment.NewLine & _
                "End Class" & Environment.NewLine

            Return sCode
        End Function
    End Class

    ''' <summary>
    ''' C# counterpart of CGenerateVBCode, with brackets, " | " and lowercase booleans. It also
    ''' receives an indent for the region lines.
    ''' </summary>
    Private Class CGenerateCSCode
        Private sClassName As String = ""

        Private cklbT As CheckedListBox

        Private bAllowMultiple As Boolean
        Private bAll As Boolean
        Private bInherited As Boolean
        Private sCSIndent As String = ""

        Public Sub New(ByVal ClassName As String, ByVal cklT As CheckedListBox, _
                ByVal Alll As Boolean, ByVal AllowMultiple As Boolean, _
                ByVal Inheritedd As Boolean, ByVal CSIndent As String)
            MyBase.New()
            sClassName = ClassName
            cklbT = cklT
            bAll = Alll
            bAllowMultiple = AllowMultiple
            bInherited = Inheritedd
            sCSIndent = CSIndent
        End Sub

        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                ByVal GenerateXmlComments As Boolean, _
                ByVal AttributesCodeForComment As String) As String
            ' Same leading blank line as the VB generator, for the same column 1 insertion.
            Dim sCode As String = Environment.NewLine 'DO NOT eliminate this line! 

            If GenerateXmlComments Then
                sCode &= Utils.GetXmlComment( _
                    "TODO: Describe the purpose of this custom attribute here", _
                    "This attribute can target: " & AttributesCodeForComment, False)
            End If

            ' The result looks like "[AttributeUsage(AttributeTargets.All, AllowMultiple = true,
            ' Inherited = true)]", with no line continuation.
            sCode &= "[AttributeUsage(" & Me.GetAttributesCode & _
                            Me.GetAllowMultipleAndInheritedCode & ")]" & Environment.NewLine & _
                        Me.GetBodyCode(GenerateXmlComments)

            If EncloseInRegion Then
                ' Unlike VB, the region lines get the indent of the enclosing type or namespace.
                sCode = Globals_Local.ApplyRegion(sCode, _
                    "'" & sClassName & "' custom attribute class", _
                    ELanguageType.eltCSharp, sCSIndent) & Environment.NewLine
            Else
                sCode &= Environment.NewLine
            End If

            Return sCode
        End Function

        Private Function GetAttributesCode() As String
            GetAttributesCode = ""

            Dim sCode As String = ""
            Try
                If bAll Then
                    sCode = "AttributeTargets.All"
                Else
                    For iAttrib As Integer = 0 To Me.cklbT.CheckedItems.Count - 1
                        sCode &= "AttributeTargets." & Me.cklbT.CheckedItems(iAttrib) & " | "
                    Next
                    ' Removes the final " | ": Class and Method give "AttributeTargets.Class |
                    ' AttributeTargets.Method". With nothing checked, Substring(0, -3) throws and
                    ' the Catch yields AttributeTargets.All.
                    sCode = sCode.Substring(0, sCode.Length - 3)
                End If
            Catch
                sCode = "AttributeTargets.All"
            End Try

            Return sCode
        End Function

        ''' <summary>
        ''' Uses C# named attribute property syntax with lowercase true and false.
        ''' </summary>
        Private Function GetAllowMultipleAndInheritedCode() As String
            GetAllowMultipleAndInheritedCode = ""

            Dim sCode As String = ""

            sCode = ""

            If bAllowMultiple Then
                sCode &= ", AllowMultiple = true"
            Else
                sCode &= ", AllowMultiple = false"
            End If

            If bInherited Then
                sCode &= ", Inherited = true"
            Else
                sCode &= ", Inherited = false"
            End If

            Return sCode
        End Function

        Private Function GetBodyCode(ByVal GenerateXmlComments As Boolean) As String
            GetBodyCode = ""

            Dim sCode As String = ""

            ' The constructor is named after sClassName, as C# requires, and both braces sit at
            ' column 1 until SmartFormat reindents them.
            sCode = "public class " & sClassName & " : System.Attribute" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                Environment.NewLine & _
                IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_DEFAULT, "", False), _
                    Utils.GetStdComment(S_CONSTR_DEFAULT, False)) & _
                "public " & sClassName & "()" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                Utils.GetStdComment(S_ADD_INITCODE, False) & _
                "}" & Environment.NewLine & _
                Environment.NewLine & _
                "}" & Environment.NewLine

            Return sCode
        End Function
    End Class
#End Region

End Class
