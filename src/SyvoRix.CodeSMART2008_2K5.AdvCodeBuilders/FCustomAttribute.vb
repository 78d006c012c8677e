' Shows a modal dialog that collects the settings for a new custom attribute class, then writes
' the generated class into the active code document through the EnvDTE automation model. Init must
' run first: it stores the host objects, resolves the insertion point, rejects enums and
' structures, and restores the last-used settings. GenerateCode then shows the dialog. Only when
' the insert button accepted it does GenerateCode save the settings, build the text with the
' nested VB or C# generator, and insert and format it inside one undo context. UpdateInherited
' keeps the inherited option and the insert button in step with the target choices. Mouse-move and
' focus handlers feed explanations into a hint label, using a short timer.
Imports EnvDTE

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Standards
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports DAO

Friend Class FCustomAttribute

#Region "Constants"

    ''' <summary>
    ''' Goes into the generated code as the comment above the parameterless constructor, as an XML
    ''' or a plain comment.
    ''' </summary>
    Private Const S_CONSTR_DEFAULT As String = "Parameterless (default) attribute class constructor"
    Private Const S_ADD_INITCODE As String = "If appropriate, add custom parameters to this constructor and" + vbNewLine + _
        "then add here the corresponding extra fields initialization code"

    ''' <summary>
    ''' Its length, 8, is how many leading characters of the default class name get selected, so
    ''' typing replaces "MyCustom" and keeps the "Attribute" suffix.
    ''' </summary>
    Private Const S_TYPE_HERE As String = "MyCustom"
    Private Const S_TEXTBOX_DEFAULT As String = "MyCustomAttribute"
    ''' <summary>
    ''' Settings subkey under which LoadControlsStatus and SaveControlsStatus keep every option of
    ''' this dialog.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CustomAttribute"

#End Region

#Region "Private variables"

    Private m_dteMain As DTE
    Private m_addinMain As AddIn
    ''' <summary>
    ''' The HKCU settings hold the dialog options and the form position; the HKLM settings are only
    ''' passed on to the standards manager.
    ''' </summary>
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
    Private m_oAppSettings_HKLM As CyvaTor.CAppSettings

    Private m_oFormRestore As FormRestore

    Private m_TextDoc As TextDocument
    Private m_CodeType As CodeType
    Private m_CodeNamespace As CodeNamespace

    Private m_oDBServer As DbServer

    Private m_Workspace As Workspace

    ''' <summary>
    ''' Set by the insert and cancel handlers and read by GenerateCode after ShowDialog returns. It
    ''' starts False, so closing the dialog any other way counts as a cancel.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Only tested for being greater than zero, which decides whether the insert handler shows its
    ''' warning.
    ''' </summary>
    Private m_iTimes As Integer

    Private m_eLanguageType As ELanguageType

    Private m_oSupp As New CyvaTor.CSuppGlobal

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Initialization"

    ''' <summary>
    ''' Returns True only when the caret is at an accepted insertion point. If CheckInsertionPoint
    ''' fails, the function reaches its end without a Return and yields the Boolean default False.
    ''' The caller should call GenerateCode only after a True result.
    ''' </summary>
    Public Function Init(ByVal DteObject As DTE, _
                         ByVal AddinObject As AddIn, _
                         ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, _
                         ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, _
                         ByVal oDBServer As DbServer, _
                         ByVal oWorkspace As Workspace, _
                         ByVal iTimes As Integer) _
    As Boolean

        Dim oCodeType As CodeType = Nothing

        m_iTimes = iTimes

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer
        m_Workspace = oWorkspace

        ' Prepares the help object that cmdHelp_Click later uses to open its topic.
        m_oSupp.InitHtmlHelp()

        ' GenerateCode later reads m_TextDoc and m_CodeNamespace, and this call is the only place
        ' they are given to. When oCodeType comes back Nothing, m_CodeType stays Nothing, and
        ' insertion falls back to the namespace end or the caret line.
        If CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, m_CodeNamespace, True, False, True) Then
            'We're in.
            If Not oCodeType Is Nothing Then

                ' Enum and structure bodies are refused with a message and a False result. Any
                ' other kind of type is kept as m_CodeType, and GenerateCode inserts at the end of
                ' its body.
                Select Case oCodeType.Kind
                    Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementStruct
                        MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                        Return False
                    Case Else
                        'OK.
                        m_CodeType = oCodeType
                End Select

            End If

            ' Runs before ShowDialog, so the dialog opens with the options stored at the last
            ' accepted insertion.
            LoadControlsStatus()

            Return True
        End If

    End Function

    ''' <summary>
    ''' Needs a prior successful Init, because it uses m_TextDoc, m_CodeType and m_CodeNamespace as
    ''' Init left them. Does nothing further when the dialog is cancelled.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)

        Dim otsActual As TextSelection

        m_eLanguageType = eeLanguageType
        ' The checkbox caption is set here because the target language is only known now; it uses
        ' the region keywords of that language.
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case ELanguageType.eltCSharp
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
        End Select
        ShowDialog()

        If Not m_bOK Then
            Exit Sub
        End If

        ' Saved only on acceptance, so changes made in a cancelled dialog are not remembered.
        SaveControlsStatus()

        Dim cLinesOfCode As String = ""

        Dim oEdPStart As EditPoint
        Dim oEdPEnd As EditPoint
        Dim lLine As Integer

        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                ' Inherited is passed as Enabled And Checked. When UpdateInherited has disabled
                ' the box, a tick left in it still produces Inherited False.
                Dim x As New CGenerateVBCode(txtClassName.Text, _
                                             cklbTarget, _
                                             rdbAll.Checked, _
                                             ckbAllowMultiple.Checked, _
                                             ckbInherited.Enabled And ckbInherited.Checked _
                                             )

                cLinesOfCode = x.GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                                         chkGenerateComments.Checked, _
                                         GetAttributesCodeForComment)
            Case ELanguageType.eltCSharp
                ' The C# builder also receives the indentation of the enclosing type or namespace,
                ' which it hands to ApplyRegion for the region lines.
                Dim x As New CGenerateCSCode(txtClassName.Text, _
                                             cklbTarget, _
                                             rdbAll.Checked, _
                                             ckbAllowMultiple.Checked, _
                                             ckbInherited.Enabled And ckbInherited.Checked, _
                                             GetCSIndent(m_CodeType, m_CodeNamespace) _
                                             )

                cLinesOfCode = x.GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                                         chkGenerateComments.Checked, _
                                         GetAttributesCodeForComment)
            ' With no supported language the text stays empty. The steps below still run, so the
            ' only visible effect is the caret move.
            Case ELanguageType.eltOther
                cLinesOfCode = ""
        End Select

        ' Opening the undo context here groups the insertion and the formatting into one undo step
        ' named after the class.
        m_dteMain.UndoContext.Open("Insert custom attribute class: " & txtClassName.Text, False)

        Try

            ' Insertion point by priority: the end of the enclosing class body, else the end of
            ' the enclosing namespace, else the start of the caret line for code outside any
            ' namespace.
            If Not m_CodeType Is Nothing Then
                oEdPEnd = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            ElseIf Not m_CodeNamespace Is Nothing Then
                oEdPEnd = m_CodeNamespace.EndPoint.CreateEditPoint
            Else 'Global code (outside any namespaces)
                oEdPEnd = m_TextDoc.Selection.ActivePoint.CreateEditPoint
                oEdPEnd.StartOfLine()
            End If

            ' Recorded before inserting, so lLine is the line where the first generated line will
            ' sit once the text is in place.
            lLine = oEdPEnd.Line
            oEdPStart = oEdPEnd.CreateEditPoint

            Select Case m_eLanguageType
                Case ELanguageType.eltCSharp
                    ' Moving to column 1 puts the generated block on whole lines ahead of whatever
                    ' was on that line, which is pushed down below it.
                    oEdPStart.StartOfLine()

                    oEdPStart.Insert(cLinesOfCode)

                Case ELanguageType.eltVBasic
                    oEdPStart.StartOfLine()

                    oEdPStart.Insert(cLinesOfCode)

                Case ELanguageType.eltOther

            End Select

            ' Resetting oEdPEnd to column 1 of lLine makes the formatted range start at the first
            ' inserted line, wherever the insertion left this point. SmartFormat then indents
            ' everything up to oEdPStart, including the unindented VB lines.
            oEdPEnd.MoveToLineAndOffset(lLine, 1)
            oEdPEnd.SmartFormat(oEdPStart)

            ' Puts the caret on the first generated line and scrolls it to the middle of the pane.
            otsActual = m_TextDoc.Selection
            otsActual.MoveToLineAndOffset(lLine, 1, False)
            otsActual.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowCentered)

        Catch ex As Exception
            ExceptionMessage("Exception while inserting the custom attribute class.", ex)
        Finally
            ' In Finally, so the undo context is closed even when insertion throws. Any such
            ' exception is reported by the Catch.
            m_dteMain.UndoContext.Close()
        End Try

    End Sub

#End Region

#Region "Form events"

    ''' <summary>
    ''' Checks the class name, then closes the dialog and marks it accepted. An exception from the
    ''' check is caught and ignored, so the dialog then closes as accepted.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Click

        Try

            If Not ControlTextIsValid(txtClassName.Text, True) Then
                txtClassName.Focus()
                Exit Sub
            End If

        Catch
        End Try

        Dim oSupp As New CyvaTor.CSuppGlobal

        ' Only shows a message; whatever the value, execution goes on to close the dialog as
        ' accepted.
        If m_iTimes > 0 Then
            oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        ' m_bOK is assigned after Close, but GenerateCode reads it only after ShowDialog returns,
        ' which happens once this handler has finished.
        Me.Close()
        m_bOK = True

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        m_bOK = False
    End Sub

    ''' <summary>
    ''' A blank or all-space name disables the insert button. Any other text re-runs
    ''' UpdateInherited, which can enable the button again.
    ''' </summary>
    Private Sub txtClassName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtClassName.TextChanged

        If (txtClassName.Text.Trim.Length = 0) Then
            'Disable the insert button
            cmdInsert.Enabled = False
        Else
            Try
                Call UpdateInherited()
            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Fires when the highlighted row changes. Ticks made with the keyboard are picked up by the
    ''' KeyUp handler instead.
    ''' </summary>
    Private Sub cklbTarget_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cklbTarget.SelectedIndexChanged

        Try
            Call UpdateInherited()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Enables the inherited option when everything is targeted or when any of Class, Method,
    ''' Property, Event or Parameter is ticked. Exceptions, for instance from GetItemChecked when
    ''' IndexOf returns -1 for a caption that is not in the list, are left to the callers' empty
    ''' Catch blocks.
    ''' </summary>
    Private Sub UpdateInherited()

        With cklbTarget
            If rdbAll.Checked Or _
                             (.GetItemChecked(.Items.IndexOf("Class")) Or _
                              .GetItemChecked(.Items.IndexOf("Method")) Or _
                              .GetItemChecked(.Items.IndexOf("Property")) Or _
                              .GetItemChecked(.Items.IndexOf("Event")) Or _
                              .GetItemChecked(.Items.IndexOf("Parameter")) _
                              ) Then
                ckbInherited.Enabled = True
            Else
                ckbInherited.Enabled = False
            End If

            ' Despite its name, this becomes True as soon as any item is ticked.
            Dim fNoItemChecked As Boolean = False

            For lIndex As Integer = 0 To .Items.Count - 1
                If .GetItemChecked(lIndex) Then
                    fNoItemChecked = True
                    Exit For
                End If
            Next

            ' For example, with "Some" selected and nothing ticked, both operands are False and
            ' the insert button is disabled. Ticking one item enables it again.
            cmdInsert.Enabled = (rdbAll.Checked Or fNoItemChecked)

        End With

    End Sub

    ''' <summary>
    ''' A space press toggles the highlighted item's tick, so the dependent controls are recomputed
    ''' after the key is released.
    ''' </summary>
    Private Sub cklbTarget_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cklbTarget.KeyUp

        Try
            If e.KeyCode = Keys.Space Then
                Call UpdateInherited()
            End If
        Catch
        End Try

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        Try
            ' Opens the topic through the help object that Init prepared.
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_AttributeClass.htm")
        Catch ex As Exception
            ExceptionMessage("Exception while looking for help.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Selecting "All" clears the highlight and locks the list, but the ticks are kept, so they are
    ''' still saved and restored.
    ''' </summary>
    Private Sub rdbAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbAll.CheckedChanged

        If rdbAll.Checked Then
            rdbSome.Checked = False
            cklbTarget.SelectedIndex = -1
            cklbTarget.Enabled = False
        Else
            cklbTarget.Enabled = True
        End If

        Try
            Call UpdateInherited()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the two option buttons exclusive by hand and enables the list only while "Some" is
    ''' selected.
    ''' </summary>
    Private Sub rdbSome_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbSome.CheckedChanged

        If rdbSome.Checked Then
            rdbAll.Checked = False
            cklbTarget.Enabled = True
        Else
            cklbTarget.Enabled = False
        End If

        Try
            Call UpdateInherited()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Raised from MyBase.OnLoad inside the OnLoad override, so it runs before the hint texts are
    ''' set there.
    ''' </summary>
    Private Sub FCustomAttribute_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The FormRestore object is created here and released in OnClosing, so each showing of the
        ' form gets a fresh one.
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)

        ' For example, the default text "MyCustomAttribute" gets selection start 0 and length 8,
        ' which highlights "MyCustom".
        With txtClassName
            .Text = S_TEXTBOX_DEFAULT
            .SelectionStart = 0
            .SelectionLength = S_TYPE_HERE.Length
        End With

        Try
            Call UpdateInherited()
        Catch
        End Try

    End Sub

#End Region

#Region "Helper functions"

    ''' <summary>
    ''' Keeps the "MyCustom" selection only while the default name is unchanged; otherwise the whole
    ''' text is selected for replacement.
    ''' </summary>
    Private Sub txtClassName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtClassName.Enter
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
    ''' Stored values are 1 or 0 and are assigned to Boolean properties. Items 0 through 13 are set
    ''' by index, so the list must hold at least 14 items.
    ''' </summary>
    Private Sub LoadControlsStatus()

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

            ' Set after "Some" and the ticks. When it is 1, its CheckedChanged handler unchecks
            ' "Some" and locks the list, so "All" wins when both stored values are 1.
            rdbAll.Checked = .GetSetting(S_REG_KEY, "All", 1)
            chkEncloseTheInsertedTextInARegion.Checked = .GetSetting(S_REG_KEY, "EncloseInRegion", 1)
            chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateXmlComments", 1)
        End With

    End Sub

    ''' <summary>
    ''' Writes each option as 1 or 0 under the same names LoadControlsStatus reads, including the
    ''' ticks of list items 0 through 13.
    ''' </summary>
    Private Sub SaveControlsStatus()

        With m_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "Allow multiple applies", IIf(ckbAllowMultiple.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Inherited", IIf(ckbInherited.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Some", IIf(rdbSome.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_0", IIf(cklbTarget.GetItemChecked(0), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_1", IIf(cklbTarget.GetItemChecked(1), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_2", IIf(cklbTarget.GetItemChecked(2), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_3", IIf(cklbTarget.GetItemChecked(3), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_4", IIf(cklbTarget.GetItemChecked(4), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_5", IIf(cklbTarget.GetItemChecked(5), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_6", IIf(cklbTarget.GetItemChecked(6), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_7", IIf(cklbTarget.GetItemChecked(7), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_8", IIf(cklbTarget.GetItemChecked(8), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_9", IIf(cklbTarget.GetItemChecked(9), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_10", IIf(cklbTarget.GetItemChecked(10), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_11", IIf(cklbTarget.GetItemChecked(11), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_12", IIf(cklbTarget.GetItemChecked(12), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_13", IIf(cklbTarget.GetItemChecked(13), 1, 0))
            .SaveSetting(S_REG_KEY, "All", IIf(rdbAll.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))
        End With

    End Sub

    ''' <summary>
    ''' Stops and drops the hint timer so it cannot raise Elapsed on a closing form, then stores the
    ''' window position. Each step is wrapped on its own so one failure does not prevent the close.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Not oTmrDelayedHint Is Nothing Then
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

        Try
            MyBase.OnClosing(e)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Builds the readable target list for the XML comment: "Everything" when all targets are
    ''' chosen, otherwise the ticked captions joined by commas.
    ''' </summary>
    Private Function GetAttributesCodeForComment() As String

        Dim lIndex As Integer
        Dim sAttributes As String = ""

        Try

            If rdbAll.Checked Then
                sAttributes = "Everything"
                ' Jumps past the list building so the "Everything" text is returned unchanged.
                GoTo FormatErrorHandler
            End If

            For lIndex = 0 To cklbTarget.CheckedItems.Count - 1
                sAttributes &= CStr(cklbTarget.CheckedItems.Item(lIndex)) & ", "
            Next

            ' Removes the trailing ", ". For example, "Class, Method, " becomes "Class, Method".
            ' With nothing ticked the string stays empty.
            If sAttributes.Length >= 2 Then
                sAttributes = sAttributes.Substring(0, sAttributes.Length - 2)
            End If

        Catch
            sAttributes = "Everything"
        End Try

FormatErrorHandler:

        Return sAttributes

    End Function

#Region "Class CGenerateVBCode"

    ''' <summary>
    ''' Builds the VB text of the attribute class from the values captured at construction. It reads
    ''' the list's ticked items only when GetCode runs.
    ''' </summary>
    Private Class CGenerateVBCode

        Private sClassName As String = ""
        Private cklbT As CheckedListBox
        Private bAllowMultiple As Boolean
        Private bAll As Boolean
        Private bInherited As Boolean

        Public Sub New(ByVal ClassName As String, ByVal cklT As CheckedListBox, ByVal Alll As Boolean, ByVal AllowMultiple As Boolean, ByVal Inheritedd As Boolean)
            sClassName = ClassName
            cklbT = cklT
            bAll = Alll
            bAllowMultiple = AllowMultiple
            bInherited = Inheritedd
        End Sub

        ''' <summary>
        ''' Assembles the text in this order: a leading newline, the optional XML summary, the
        ''' AttributeUsage line, and the class body. It then optionally wraps everything in a region
        ''' and ends it with one more newline.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean, ByVal AttributesCodeForComment As String) As String

            Dim cPart As String = Environment.NewLine

            If GenerateXmlComments Then
                cPart &= GetXmlComment("TODO: Describe the purpose of this custom attribute here", "This attribute can target: " & AttributesCodeForComment, True)
            End If

            ' For example, targets Class and Method with AllowMultiple on and Inherited off give
            ' "<AttributeUsage(AttributeTargets.Class or AttributeTargets.Method,
            ' AllowMultiple:=True, Inherited:=False)> _". The trailing " _" joins the attribute to
            ' the class line that follows.
            cPart = cPart & "<AttributeUsage(" & GetAttributesCode() & GetAllowMultipleAndInheritedCode() & ")> _" & _
                     Environment.NewLine & _
                     GetBodyCode(GenerateXmlComments)

            If EncloseInRegion Then
                cPart = ApplyRegion(cPart, "'" & sClassName & "' custom attribute class", ELanguageType.eltVBasic, "") & Environment.NewLine
            Else
                cPart &= Environment.NewLine
            End If

            Return cPart

        End Function

        ''' <summary>
        ''' Each ticked caption is used directly as an AttributeTargets member name, so the captions
        ''' must match those names.
        ''' </summary>
        Private Function GetAttributesCode() As String

            Dim lIndex As Integer
            Dim sAttributes As String = ""

            Try

                If bAll Then
                    sAttributes = "AttributeTargets.All"
                    GoTo FormatErrorHandler
                End If

                For lIndex = 0 To cklbT.CheckedItems.Count - 1
                    sAttributes &= "AttributeTargets." & CStr(cklbT.CheckedItems.Item(lIndex)) & " or "
                Next

                ' Removes the final " or " (4 characters). With nothing ticked, Substring gets a
                ' length of -4 and throws, and the Catch returns "AttributeTargets.All" instead.
                sAttributes = sAttributes.Substring(0, sAttributes.Length - 4)

            Catch
                sAttributes = "AttributeTargets.All"
            End Try

FormatErrorHandler:

            Return sAttributes

        End Function

        ''' <summary>
        ''' Both named arguments are always written, True or False, in VB named-argument syntax with
        ''' ":=".
        ''' </summary>
        Private Function GetAllowMultipleAndInheritedCode() As String

            Dim cPart As String = ""

            cPart = ""

            If bAllowMultiple Then
                cPart &= ", AllowMultiple:=True"
            Else
                cPart &= ", AllowMultiple:=False"
            End If

            If bInherited Then
                cPart &= ", Inherited:=True"
            Else
                cPart &= ", Inherited:=False"
            End If

            Return cPart

        End Function

        ''' <summary>
        ''' The body has no indentation; GenerateCode's SmartFormat call indents it after insertion.
        ''' </summary>
        Private Function GetBodyCode(ByVal GenerateXmlComments As Boolean) As String

            Dim cPart As String = ""

            cPart = ""
            ' IIf evaluates both branches, so GetXmlComment and GetStdComment are both called and
            ' only one result is used. CStr is needed because IIf returns Object.
            cPart = "Public Class " & sClassName & Environment.NewLine & _
                    "Inherits System.Attribute" & Environment.NewLine & Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, GetXmlComment(S_CONSTR_DEFAULT, "", True), GetStdComment(S_CONSTR_DEFAULT, True))) & _
                    "Public Sub New()" & Environment.NewLine & _
                    GetStdComment(S_ADD_INITCODE, True) & _
                    "End Sub" & Environment.NewLine & Environment.NewLine & _
                    "End Class" & Environment.NewLine

            Return cPart

        End Function

    End Class

#End Region

#Region "Class CGenerateCSCode"

    ''' <summary>
    ''' The C# counterpart of CGenerateVBCode. It differs in syntax, in the indent it passes to
    ''' ApplyRegion, and in passing False as the last comment-helper argument.
    ''' </summary>
    Private Class CGenerateCSCode

        Private sClassName As String = ""
        Private cklbT As CheckedListBox
        Private bAllowMultiple As Boolean
        Private bAll As Boolean
        Private bInherited As Boolean
        Private sCSIndent As String = ""

        Public Sub New(ByVal ClassName As String, ByVal cklT As CheckedListBox, ByVal Alll As Boolean, ByVal AllowMultiple As Boolean, ByVal Inheritedd As Boolean, ByVal CSIndent As String)
            sClassName = ClassName
            cklbT = cklT
            bAll = Alll
            bAllowMultiple = AllowMultiple
            bInherited = Inheritedd
            sCSIndent = CSIndent
        End Sub

        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean, ByVal AttributesCodeForComment As String) As String

            Dim cPart As String = Environment.NewLine

            If GenerateXmlComments Then
                cPart &= GetXmlComment("TODO: Describe the purpose of this custom attribute here", "This attribute can target: " & AttributesCodeForComment, False)
            End If

            ' For example, targets Class and Method with AllowMultiple on give
            ' "[AttributeUsage(AttributeTargets.Class | AttributeTargets.Method, AllowMultiple =
            ' true, Inherited = false)]". There is no continuation mark, because C# attributes
            ' need none.
            cPart = cPart & "[AttributeUsage(" & GetAttributesCode() & GetAllowMultipleAndInheritedCode() & ")]" & _
                     Environment.NewLine & _
                     GetBodyCode(GenerateXmlComments)

            If EncloseInRegion Then
                cPart = ApplyRegion(cPart, "'" & sClassName & "' custom attribute class", ELanguageType.eltCSharp, sCSIndent) & Environment.NewLine
            Else
                cPart &= Environment.NewLine
            End If

            Return cPart

        End Function

        Private Function GetAttributesCode() As String

            Dim lIndex As Integer
            Dim sAttributes As String = ""

            Try

                If bAll Then
                    sAttributes = "AttributeTargets.All"
                    GoTo FormatErrorHandler
                End If

                For lIndex = 0 To cklbT.CheckedItems.Count - 1
                    sAttributes &= "AttributeTargets." & CStr(cklbT.CheckedItems.Item(lIndex)) & " | "
                Next

                ' Removes the final " | " (3 characters). With nothing ticked, the negative length
                ' throws and the Catch falls back to AttributeTargets.All.
                sAttributes = sAttributes.Substring(0, sAttributes.Length - 3)

            Catch
                sAttributes = "AttributeTargets.All"
            End Try

FormatErrorHandler:

            Return sAttributes

        End Function

        ''' <summary>
        ''' Writes the lowercase C# literals true and false with "=" named-property syntax.
        ''' </summary>
        Private Function GetAllowMultipleAndInheritedCode() As String

            Dim cPart As String = ""

            cPart = ""

            If bAllowMultiple Then
                cPart &= ", AllowMultiple = true"
            Else
                cPart &= ", AllowMultiple = false"
            End If

            If bInherited Then
                cPart &= ", Inherited = true"
            Else
                cPart &= ", Inherited = false"
            End If

            Return cPart

        End Function

        ''' <summary>
        ''' Produces the class declaring System.Attribute as its base, with a public parameterless
        ''' constructor named after the class.
        ''' </summary>
        Private Function GetBodyCode(ByVal GenerateXmlComments As Boolean) As String

            Dim cPart As String = ""

            cPart = ""
            cPart = "public class " & sClassName & " : System.Attribute" & Environment.NewLine & _
                    "{" & Environment.NewLine & Environment.NewLine & _
                     CStr(IIf(GenerateXmlComments, GetXmlComment(S_CONSTR_DEFAULT, "", False), GetStdComment(S_CONSTR_DEFAULT, False))) & _
                    "public " & sClassName & "()" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    GetStdComment(S_ADD_INITCODE, False) & _
                    "}" & Environment.NewLine & Environment.NewLine & _
                    "}" & Environment.NewLine

            Return cPart

        End Function

    End Class

#End Region

#End Region

#Region "Load/Unload events"

    ''' <summary>
    ''' Any failing step is skipped because of On Error Resume Next. The hint texts are assigned
    ''' only after MyBase.OnLoad has raised the Load event.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        On Error Resume Next

        MyBase.OnLoad(e)

        Call SetControlFont(txtClassName, m_dteMain)

        Call SetHintVariables()
        ' Passing -1, -1 makes ShowDescription return True, which schedules the default hint text.
        Call ClearDescription(-1, -1)

    End Sub

#End Region

#Region "Standards"

    ''' <summary>
    ''' Opens the standards manager with the same host objects and settings this dialog received in
    ''' Init.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStandards.Click

        Try
            Dim oStd As New StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_Workspace)
            oStd.ShowManager()
            oStd = Nothing
        Catch ex As Exception
            ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try

    End Sub

#End Region

#Region "Hints"

    ''' <summary>
    ''' Created lazily by SetDelayedHint and released in OnClosing; WithEvents connects its Elapsed
    ''' handler.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer

    Private sDelayedHint, sHinttxtClassName, sHintrdbTarget, _
        sHintcklbTarget, sHintckbAllowMultiple, sHintckbInherited, _
        sHintchkGenerateComments, sHintchkEncloseTheInsertedTextInARegion, _
        sHintcmdHelp, sHintcmdCancel, sHintcmdInsert, sHintbtnStandards As String

    Private Sub SetHintVariables()

        sHinttxtClassName = "Enter here a valid name for the custom attribute class. Please note that you should use the 'Attribute' suffix."
        sHintrdbTarget = "Use these options to specify whether the new attribute can be applied to all code elements or only to a subset."
        sHintcklbTarget = "Use this list to specify which items are considered valid targets for the new custom attribute."
        sHintckbAllowMultiple = "Check this option if you want to allow the attribute to be applied multiple times to a single target."
        sHintckbInherited = "Check this option if you want the attribute to propagate to types that will have this type as a base."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintcmdInsert = "Click to close this dialog and insert the generated code into the active document window."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."

    End Sub

#Region "MouseMove events"

    Private Sub txtClassName_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtClassName.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtClassName)
    End Sub

    Private Sub rdbTarget_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbAll.MouseMove, rdbSome.MouseMove
        SetDelayedHint(e.X, e.Y, sHintrdbTarget)
    End Sub

    Private Sub cklbTarget_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cklbTarget.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcklbTarget)
    End Sub

    Private Sub ckbAllowMultiple_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbAllowMultiple.MouseMove
        SetDelayedHint(e.X, e.Y, sHintckbAllowMultiple)
    End Sub

    Private Sub ckbInherited_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbInherited.MouseMove
        SetDelayedHint(e.X, e.Y, sHintckbInherited)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdCancel)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdInsert)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

#End Region

#Region "Enter events"

    Private Sub rdbTarget_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbAll.Enter, rdbSome.Enter
        lblHint.Text = sHintrdbTarget
    End Sub

    Private Sub cklbTarget_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cklbTarget.Enter
        On Error Resume Next

        lblHint.Text = sHintcklbTarget
        If cklbTarget.SelectedItem Is Nothing Then
            'Select the first element if none are selected
            cklbTarget.SelectedItem = cklbTarget.Items.Item(0)
        End If

    End Sub

    Private Sub ckbAllowMultiple_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbAllowMultiple.Enter
        lblHint.Text = sHintckbAllowMultiple
    End Sub

    Private Sub ckbInherited_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbInherited.Enter
        lblHint.Text = sHintckbInherited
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


    Private Sub btnStandards_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

#End Region

    ''' <summary>
    ''' Restarts the 500 ms timer only when the requested hint differs from the pending one, so
    ''' moving within one control does not keep resetting the wait. Without a hint, the default text
    ''' is scheduled.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")

        ' Ignores repeated calls at the same coordinates, which ShowDescription detects.
        If Not ShowDescription(X, Y) Then Exit Sub

        If sHint <> sDelayedHint Then
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' With the form as synchronizing object, Elapsed is raised on the form's thread,
                ' so the handler can set lblHint directly.
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' Stopping the timer first makes it fire only once per scheduled hint. An empty pending hint
    ''' falls back to the default text.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then lblHint.Text = sDelayedHint Else lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."

    End Sub

#Region "Common methods"

    ''' <summary>
    ''' Returns False only when X and Y both equal the last remembered pair. The pair -1, -1 always
    ''' returns True and is not remembered.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' Static locals keep the last coordinates between calls and are shared by every control.
        ' The coordinates are relative to the control that raised the event, so equal pairs from
        ' two controls also count as a repeat.
        Static lOldY As Integer
        Static lOldX As Integer

        'This returns true only if the new mouse location is different from the old
        If X = -1 And Y = -1 Then
            Return True
        ElseIf (lOldX = X And lOldY = Y) Then
            'skip to save processing cycles
            Return False
        Else
            lOldX = X
            lOldY = Y
            Return True
        End If

    End Function

#End Region

#End Region

#Region "Description"

    ''' <summary>
    ''' Schedules the default hint; the coordinates only go through ShowDescription's repeat check.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, _
    ByVal Y As Integer)

        SetDelayedHint(X, Y)

    End Sub

    ''' <summary>
    ''' Moving over the bare form surface brings the default hint text back.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

End Class
