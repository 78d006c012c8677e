' Shows a modal dialog that builds the source of a custom attribute class, derived from
' System.Attribute and marked with AttributeUsage, and inserts it into the active Visual Basic or
' C# document. Init must run first: it stores the environment objects, checks the insertion point,
' rejects enums and structures, restores the window position and reloads the last-used options
' from the HKCU settings. GenerateCode then shows the dialog. Only after a confirmed Insert does
' it save the options, have the nested CGenerateVBCode or CGenerateCSCode class build the text,
' and insert and format that text inside one undo step. A timer-driven hint label explains
' whichever control the mouse rests on or the focus enters.
Imports EnvDTE
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards
Imports SolvaRen

Partial Friend Class FCustomAttribute

    ''' <summary>
    ''' Only builds the controls; the dialog is not usable until Init has stored the environment
    ''' objects and the insertion target.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Class constants"

    ''' <summary>
    ''' Text of the comment placed above the generated parameterless constructor, written either as
    ''' an XML summary or as a plain comment.
    ''' </summary>
    Private Const S_CONSTR_DEFAULT As String = "Parameterless (default) attribute class constructor"
    ''' <summary>
    ''' Comment emitted inside the generated constructor body; its embedded vbCrLf splits it over
    ''' two lines.
    ''' </summary>
    Private Const S_ADD_INITCODE As String = "If appropriate, add custom parameters to this constructor and" & vbCrLf & _
                                             "then add here the corresponding extra fields initialization code"
    ''' <summary>
    ''' Only its length (8) is used: it sets how many leading characters of S_TEXTBOX_DEFAULT get
    ''' selected, so typing replaces "MyCustom" and keeps the "Attribute" suffix.
    ''' </summary>
    Private Const S_TYPE_HERE As String = "MyCustom"
    Private Const S_TEXTBOX_DEFAULT As String = "MyCustomAttribute"
    ''' <summary>
    ''' Settings subkey under which LoadControlsStatus and SaveControlsStatus read and write the
    ''' dialog options; both must use the same value names below it.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CustomAttribute"

#End Region

#Region "Class members"

    Private m_dteMain As DTE
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    ''' <summary>
    ''' Shared, so every instance of this dialog sees the databases and workspace passed to the
    ''' latest Init call; btnStandards_Click hands them on to the standards manager.
    ''' </summary>
    Private Shared m_DBPers As DAO.Database
    Private Shared m_DBTeam As DAO.Database
    Private Shared m_Workspace As DAO.Workspace
    Private m_oFormRestore As FormRestore
    Private m_TextDoc As TextDocument
    ''' <summary>
    ''' Type whose body end receives the generated class; Nothing when no accepted type was found,
    ''' in which case GenerateCode uses the namespace end or the caret line instead.
    ''' </summary>
    Private m_CodeType As CodeType
    Private m_CodeNamespace As CodeNamespace
    ''' <summary>
    ''' Set by the Insert and Cancel handlers and read by GenerateCode after ShowDialog returns; it
    ''' stays False when the window is closed any other way.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Count passed in by the caller; any value above zero makes Insert show a usage-limit warning
    ''' before closing.
    ''' </summary>
    Private m_iTimes As Integer
    Private m_eLanguageType As ELanguageType
    Private m_oSupp As New CSuppGlobal

#End Region

    ''' <summary>
    ''' Created lazily by SetDelayedHint and released in OnClosing; WithEvents lets
    ''' oTmrDelayedHint_Elapsed handle its ticks.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ''' <summary>
    ''' Stores the environment objects and validates the insertion target; it must return True
    ''' before GenerateCode is called, because GenerateCode reads the text document, type and
    ''' namespace gathered here.
    ''' </summary>
    Public Function Init(ByVal DteObject As DTE, _
                         ByVal AddinObject As AddIn, _
                         ByVal AppSettingsObject_HKCU As CAppSettings, _
                         ByVal AppSettingsObject_HKLM As CAppSettings, _
                         ByVal oDBPers As DAO.Database, _
                         ByVal oDBTeam As DAO.Database, _
                         ByVal oWorkspace As DAO.Workspace, _
                         ByVal iTimes As Integer) As Boolean

        m_iTimes = iTimes
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_DBPers = oDBPers
        m_DBTeam = oDBTeam
        m_Workspace = oWorkspace

        ' Prepares the help object that cmdHelp_Click later uses through m_oSupp.htmlhelp.
        Me.m_oSupp.InitHtmlHelp()

        Dim oCodeType As CodeType

        ' When this check fails, Init falls through to the end and returns the Boolean default,
        ' False, without restoring the form or loading the options.
        If CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, _
                               oCodeType, m_CodeNamespace, True, False, True) Then
            If Not oCodeType Is Nothing Then
                ' Enums and structures are refused; any other element kind becomes the type whose
                ' body end receives the generated class.
                Select Case oCodeType.Kind
                    Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementStruct
                        MsgBox("Cannot insert the requested code here. Not a valid insertion location.", _
                                MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, _
                                "CodeSMART")
                        Return False
                    Case Else
                        m_CodeType = oCodeType
                End Select
            End If
            ' Restores the saved window position and the previous option values before the dialog
            ' is shown, so they are in place for the ShowDialog call in GenerateCode.
            m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
            m_oFormRestore.GetPosition(Me)
            LoadControlsStatus()
            Return True
        End If

    End Function

    ''' <summary>
    ''' Runs the whole cycle: it labels the region option for the language, shows the dialog, and
    ''' then saves the options, builds the code and inserts it at the target chosen during Init.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)

        Dim sCode As String
        Dim edtEP, edtStart As EditPoint
        Dim iLine As Integer
        Dim txsSel As TextSelection

        m_eLanguageType = eeLanguageType

        ' Only the caption of the region checkbox differs by language; eltOther keeps the designer
        ' caption.
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case ELanguageType.eltCSharp
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
        End Select

        ' Blocks until Insert or Cancel closes the form; m_bOK tells which one did.
        Me.ShowDialog()

        If Not m_bOK Then Exit Sub

        ' Options are saved only after a confirmed Insert, so cancelling keeps the previous
        ' settings for next time.
        SaveControlsStatus()

        sCode = ""

        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                ' Inherited is passed as True only when the checkbox is both enabled and checked,
                ' so a value left checked while UpdateInherited has disabled the box is emitted as
                ' False.
                Dim oCodeGen As New CGenerateVBCode(Me.txtClassName.Text, Me.cklbTarget, _
                                                    Me.rdbAll.Checked, Me.ckbAllowMultiple.Checked, _
                                                    Me.ckbInherited.Enabled And Me.ckbInherited.Checked)
                sCode = oCodeGen.GetCode(Me.chkEncloseTheInsertedTextInARegion.Checked, Me.chkGenerateComments.Checked, GetAttributesCodeForComment)
            Case ELanguageType.eltCSharp
                ' The C# generator also gets the indent for the target type or namespace, which it
                ' hands to ApplyRegion when the code is wrapped in a region.
                Dim oCodeGen As New CGenerateCSCode(Me.txtClassName.Text, Me.cklbTarget, _
                                                    Me.rdbAll.Checked, Me.ckbAllowMultiple.Checked, _
                                                    Me.ckbInherited.Enabled And Me.ckbInherited.Checked, _
                                                    GetCSIndent(m_CodeType, m_CodeNamespace))
                sCode = oCodeGen.GetCode(Me.chkEncloseTheInsertedTextInARegion.Checked, Me.chkGenerateComments.Checked, GetAttributesCodeForComment)
            Case ELanguageType.eltOther
                'shouldn't get here
                sCode = ""
        End Select

        'Insert the new code

        m_dteMain.UndoContext.Open("Insert custom attribute class: " & Me.txtClassName.Text, False)

        ' The undo context opened above makes the insertion and the formatting a single undo step;
        ' the Finally block closes it even after an exception has been reported.
        Try
            ' Insertion point is the end of the type body, else the end of the namespace, else the
            ' start of the caret's line in the current document.
            If Not (m_CodeType Is Nothing) Then
                edtStart = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            ElseIf Not (m_CodeNamespace Is Nothing) Then
                edtStart = m_CodeNamespace.EndPoint.CreateEditPoint
            Else
                edtStart = m_TextDoc.[Selection].ActivePoint.CreateEditPoint
                edtStart.StartOfLine()
            End If

            ' The start line is kept so that formatting and the final caret move can return to the
            ' first line of the inserted text.
            iLine = edtStart.Line
            ' A separate edit point does the inserting, so edtStart stays at the original position
            ' while edtEP moves to the end of the inserted text.
            edtEP = edtStart.CreateEditPoint

            ' Both languages insert the same way, at the start of the line; the generated text
            ' ends with line breaks, so whatever was on that line moves below the new class.
            Select Case m_eLanguageType

                Case ELanguageType.eltCSharp
                    edtEP.StartOfLine()
                    edtEP.Insert(sCode)

                Case ELanguageType.eltVBasic
                    edtEP.StartOfLine()
                    edtEP.Insert(sCode)

                Case ELanguageType.eltOther
                    'shouldn't get here
            End Select

            ' SmartFormat reindents everything from the saved first line to where edtEP ended,
            ' which is why the generated class text carries no indentation of its own.
            edtStart.MoveToLineAndOffset(iLine, 1)
            edtStart.SmartFormat(edtEP)

            ' Moves the caret to the first inserted line and scrolls it into view.
            txsSel = m_TextDoc.[Selection]
            txsSel.MoveToLineAndOffset(iLine, 1, False)
            txsSel.ActivePoint.TryToShow()
        Catch exc As Exception
            ExceptionMessage("Exception while inserting the custom attribute class.", exc)
        Finally
            m_dteMain.UndoContext.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Validates the class name, shows the usage warning when required, then closes the dialog and
    ''' marks it as confirmed.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Click

        Try
            ' An invalid name keeps the dialog open with focus on the text box; an exception from
            ' the validation is ignored, and the dialog then closes as if the name were valid.
            If Not ControlTextIsValid(txtClassName.Text, True) Then
                txtClassName.Focus()
                Return
            End If
        Catch ex As Exception
            'do nothing
        End Try

        Dim s As New CSuppGlobal
        If m_iTimes > 0 Then
            s.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If
        ' ShowDialog returns only after this handler has finished, so m_bOK, set on the next line,
        ' is already True when GenerateCode reads it.
        Me.Close()

        m_bOK = True
    End Sub

    ''' <summary>
    ''' Leaving m_bOK False makes GenerateCode exit without saving options or inserting anything.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

        m_bOK = False
    End Sub

    ''' <summary>
    ''' An empty or blank name disables Insert; otherwise UpdateInherited decides, and it may enable
    ''' Insert again.
    ''' </summary>
    Private Sub txtClassName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClassName.TextChanged
        If Me.txtClassName.Text.Trim.Length = 0 Then
            Me.cmdInsert.Enabled = False
        Else
            Try
                UpdateInherited()
            Catch
            End Try
        End If
    End Sub

    Private Sub cklbTarget_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cklbTarget.SelectedIndexChanged
        Try
            UpdateInherited()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes two states from the target choices. Inherited is enabled when All is chosen or
    ''' any of Class, Method, Property, Event or Parameter is checked, and Insert is enabled when
    ''' All is chosen or at least one item is checked. Every caller wraps this in Try, so an
    ''' exception leaves both controls unchanged.
    ''' </summary>
    Private Sub UpdateInherited()

        Dim bOneIsSelected As Boolean
        Dim i As Integer

        With Me.cklbTarget

            ' VB's Or does not short-circuit, so every named item is looked up by IndexOf even
            ' when rdbAll is checked.
            If Me.rdbAll.Checked Or .GetItemChecked(.Items.IndexOf("Class")) Or .GetItemChecked(.Items.IndexOf("Method")) Or .GetItemChecked(.Items.IndexOf("Property")) Or .GetItemChecked(.Items.IndexOf("Event")) Or .GetItemChecked(.Items.IndexOf("Parameter")) Then
                Me.ckbInherited.Enabled = True
            Else
                Me.ckbInherited.Enabled = False
            End If

            bOneIsSelected = False
            ' Example: with items 2 and 5 checked, the loop stops at index 2; with none checked,
            ' bOneIsSelected stays False and Insert is enabled only if All is chosen.
            For i = 0 To .Items.Count - 1
                If .GetItemChecked(i) Then
                    bOneIsSelected = True
                    Exit For
                End If
            Next
            Me.cmdInsert.Enabled = Me.rdbAll.Checked Or bOneIsSelected
        End With

    End Sub

    ''' <summary>
    ''' Toggling a check with the space bar does not change the selection, so the recomputation is
    ''' repeated here.
    ''' </summary>
    Private Sub cklbTarget_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cklbTarget.KeyUp
        Try
            If e.KeyCode = Keys.Space Then
                UpdateInherited()
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            ' Uses the help object prepared in Init; a failure is reported through
            ' ExceptionMessage instead of being raised.
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_AttributeClass.htm")
        Catch exc As Exception
            ExceptionMessage("Exception while looking for help.", exc)
        End Try
    End Sub

    ''' <summary>
    ''' The two radio buttons are kept mutually exclusive by hand. Choosing All clears the list
    ''' selection and disables the list but leaves its check marks, which the generators ignore
    ''' while All is on.
    ''' </summary>
    Private Sub rdbAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbAll.CheckedChanged
        If Me.rdbAll.Checked Then
            Me.rdbSome.Checked = False
            Me.cklbTarget.SelectedIndex = -1
            Me.cklbTarget.Enabled = False
        Else
            Me.cklbTarget.Enabled = True
        End If
        Try
            UpdateInherited()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors rdbAll_CheckedChanged: checking Some enables the list, and unchecking it disables
    ''' the list.
    ''' </summary>
    Private Sub rdbSome_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbSome.CheckedChanged
        If Me.rdbSome.Checked Then
            Me.rdbAll.Checked = False
            Me.cklbTarget.Enabled = True
        Else
            Me.cklbTarget.Enabled = False
        End If
        Try
            UpdateInherited()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs on each load, after Init restored the options: the name box is reset to the default,
    ''' and its first 8 characters are selected.
    ''' </summary>
    Private Sub FCustomAttribute_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Me.txtClassName
            .Text = S_TEXTBOX_DEFAULT
            .SelectionStart = 0
            .SelectionLength = S_TYPE_HERE.Length
        End With
        Try
            UpdateInherited()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Focusing the name box shows its hint and selects "MyCustom" while the default name is
    ''' unchanged, otherwise the whole name, so typing replaces it.
    ''' </summary>
    Private Sub txtClassName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClassName.Enter
        Me.lblHint.Text = Me.sHinttxtClassName
        With Me.txtClassName
            .SelectionStart = 0
            If .Text.Equals(S_TEXTBOX_DEFAULT) Then
                .SelectionLength = S_TYPE_HERE.Length
            Else
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    ''' <summary>
    ''' Reads each option from the HKCU settings, using 1 or 0 as the default for a missing value; a
    ''' nonzero value means checked. cklbTarget must hold at least 14 items, indexes 0 to 13, each
    ''' stored under its own Item_n value.
    ''' </summary>
    Private Sub LoadControlsStatus()
        With Me.m_oAppSettings_HKCU
            Me.ckbAllowMultiple.Checked = .GetSetting(S_REG_KEY, "Allow multiple applies", 1)
            Me.ckbInherited.Checked = .GetSetting(S_REG_KEY, "Inherited", 1)
            Me.rdbSome.Checked = .GetSetting(S_REG_KEY, "Some", 0)
            Me.cklbTarget.SetItemChecked(0, .GetSetting(S_REG_KEY, "Item_0", 0))
            Me.cklbTarget.SetItemChecked(1, .GetSetting(S_REG_KEY, "Item_1", 0))
            Me.cklbTarget.SetItemChecked(2, .GetSetting(S_REG_KEY, "Item_2", 0))
            Me.cklbTarget.SetItemChecked(3, .GetSetting(S_REG_KEY, "Item_3", 0))
            Me.cklbTarget.SetItemChecked(4, .GetSetting(S_REG_KEY, "Item_4", 0))
            Me.cklbTarget.SetItemChecked(5, .GetSetting(S_REG_KEY, "Item_5", 0))
            Me.cklbTarget.SetItemChecked(6, .GetSetting(S_REG_KEY, "Item_6", 0))
            Me.cklbTarget.SetItemChecked(7, .GetSetting(S_REG_KEY, "Item_7", 0))
            Me.cklbTarget.SetItemChecked(8, .GetSetting(S_REG_KEY, "Item_8", 0))
            Me.cklbTarget.SetItemChecked(9, .GetSetting(S_REG_KEY, "Item_9", 0))
            Me.cklbTarget.SetItemChecked(10, .GetSetting(S_REG_KEY, "Item_10", 0))
            Me.cklbTarget.SetItemChecked(11, .GetSetting(S_REG_KEY, "Item_11", 0))
            Me.cklbTarget.SetItemChecked(12, .GetSetting(S_REG_KEY, "Item_12", 0))
            Me.cklbTarget.SetItemChecked(13, .GetSetting(S_REG_KEY, "Item_13", 0))
            ' All is applied after Some and the items; with the defaults (Some 0, All 1), All ends
            ' up checked and its handler unchecks Some.
            Me.rdbAll.Checked = .GetSetting(S_REG_KEY, "All", 1)
            Me.chkEncloseTheInsertedTextInARegion.Checked = .GetSetting(S_REG_KEY, "EncloseInRegion", 1)
            Me.chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateXmlComments", 1)
        End With
    End Sub

    ''' <summary>
    ''' Writes every option as 1 or 0 under the same value names that LoadControlsStatus reads; a
    ''' value added to one list must be added to the other.
    ''' </summary>
    Private Sub SaveControlsStatus()
        With Me.m_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "Allow multiple applies", IIf(Me.ckbAllowMultiple.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Inherited", IIf(Me.ckbInherited.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Some", IIf(Me.rdbSome.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Item_0", IIf(Me.cklbTarget.GetItemChecked(0), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_1", IIf(Me.cklbTarget.GetItemChecked(1), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_2", IIf(Me.cklbTarget.GetItemChecked(2), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_3", IIf(Me.cklbTarget.GetItemChecked(3), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_4", IIf(Me.cklbTarget.GetItemChecked(4), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_5", IIf(Me.cklbTarget.GetItemChecked(5), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_6", IIf(Me.cklbTarget.GetItemChecked(6), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_7", IIf(Me.cklbTarget.GetItemChecked(7), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_8", IIf(Me.cklbTarget.GetItemChecked(8), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_9", IIf(Me.cklbTarget.GetItemChecked(9), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_10", IIf(Me.cklbTarget.GetItemChecked(10), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_11", IIf(Me.cklbTarget.GetItemChecked(11), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_12", IIf(Me.cklbTarget.GetItemChecked(12), 1, 0))
            .SaveSetting(S_REG_KEY, "Item_13", IIf(Me.cklbTarget.GetItemChecked(13), 1, 0))
            .SaveSetting(S_REG_KEY, "All", IIf(Me.rdbAll.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(Me.chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(Me.chkGenerateComments.Checked, 1, 0))
        End With
    End Sub

    ''' <summary>
    ''' Stops and drops the hint timer so no later tick reaches the closing form, then saves the
    ''' window position; each step ignores its own errors, so closing continues to the base handler.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Not Me.oTmrDelayedHint Is Nothing Then
            Try
                Me.oTmrDelayedHint.Stop()
            Catch
            End Try
            Me.oTmrDelayedHint = Nothing
        End If

        Try
            Me.m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        ' With the restorer cleared, a later Init must create a new one before the form is shown
        ' again.
        Me.m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Builds the readable target list used in the generated XML comment: "Everything" when All is
    ''' chosen, otherwise the checked item names joined by commas, so Class and Method give "Class,
    ''' Method". With nothing checked the result is an empty string, and any exception yields
    ''' "Everything".
    ''' </summary>
    Private Function GetAttributesCodeForComment() As String
        Dim sCode As String = ""
        Dim i As Integer
        Dim Str As String = ""

        Try
            If Me.rdbAll.Checked Then
                Str = "Everything"
            Else
                For i = 0 To Me.cklbTarget.CheckedItems.Count - 1
                    Str &= Me.cklbTarget.CheckedItems.Item(i) & ", "
                Next
                ' Drops the trailing ", "; the length check keeps an empty string from being cut.
                If (Str.Length >= 2) Then Str = Str.Substring(0, Str.Length - 2)
            End If
        Catch exc As Exception
            Str = "Everything"
        End Try

        sCode = Str

        Return sCode
    End Function

    Private Sub rdbTarget_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbAll.Enter, rdbSome.Enter
        Me.lblHint.Text = Me.sHintrdbTarget
    End Sub

    ''' <summary>
    ''' Focusing the list selects its first item if none is selected; On Error Resume Next covers a
    ''' list with no items.
    ''' </summary>
    Private Sub cklbTarget_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cklbTarget.Enter
        On Error Resume Next
        Me.lblHint.Text = Me.sHintcklbTarget
        If Me.cklbTarget.SelectedItem Is Nothing Then
            Me.cklbTarget.SelectedItem = Me.cklbTarget.Items(0)
        End If
    End Sub

    Private Sub ckbAllowMultiple_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbAllowMultiple.Enter
        Me.lblHint.Text = Me.sHintckbAllowMultiple
    End Sub

    Private Sub ckbInherited_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbInherited.Enter
        Me.lblHint.Text = Me.sHintckbInherited
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        Me.lblHint.Text = Me.sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        Me.lblHint.Text = Me.sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        Me.lblHint.Text = Me.sHintcmdHelp
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        Me.lblHint.Text = Me.sHintcmdCancel
    End Sub

    Private Sub cmdInsert_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
        Me.lblHint.Text = Me.sHintcmdInsert
    End Sub

    ''' <summary>
    ''' The base OnLoad raises the Load event first, so FCustomAttribute_Load runs before the font,
    ''' the hint texts and the hint reset below; On Error Resume Next skips any step that fails.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        SetControlFont(Me.txtClassName, m_dteMain)
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try
            ' The standards manager receives the same environment objects and databases that Init
            ' stored.
            Dim oStandardsManager As New StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_DBPers, m_DBTeam, m_Workspace)
            oStandardsManager.ShowManager()
            oStandardsManager = Nothing
        Catch exc As Exception
            ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", exc)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        Me.lblHint.Text = Me.sHintbtnStandards
    End Sub


    ''' <summary>
    ''' Builds Visual Basic source for the attribute class from options captured at construction. It
    ''' holds a reference to the list box rather than its checked items, so GetCode reads whatever
    ''' is checked at the time it runs.
    ''' </summary>
    Private Class CGenerateVBCode
        Dim sClassName As String = ""
        Dim cklbT As CheckedListBox
        Dim bAllowMultiple As Boolean
        Dim bAll As Boolean
        Dim bInherited As Boolean

        Sub New(ByVal ClassName As String, ByVal cklT As CheckedListBox, ByVal Alll As Boolean, _
                ByVal AllowMultiple As Boolean, ByVal Inheritedd As Boolean)
            sClassName = ClassName
            cklbT = cklT
            bAll = Alll
            bAllowMultiple = AllowMultiple
            bInherited = Inheritedd
        End Sub

        ''' <summary>
        ''' Assembles a leading line break, an optional XML comment, the AttributeUsage line and the
        ''' class body, then optionally wraps it all in a region. The attribute line ends with " _",
        ''' VB's line continuation, so the attribute applies to the class on the next line.
        ''' </summary>
        Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean, _
                         ByVal AttributesCodeForComment As String) As String
            Dim sTxt As String = vbCrLf

            If GenerateXmlComments Then sTxt &= GetXmlComment("TODO: Describe the purpose of this custom attribute here", _
                                                              "This attribute can target: " & AttributesCodeForComment, _
                                                              True)

            ' Example: Class and Method checked, AllowMultiple on and Inherited off give
            ' <AttributeUsage(AttributeTargets.Class or AttributeTargets.Method,
            ' AllowMultiple:=True, Inherited:=False)> _ followed by the class.
            sTxt = sTxt & "<AttributeUsage(" & Me.GetAttributesCode() & GetAllowMultipleAndInheritedCode() & ")> _" & vbCrLf _
                   & GetBodyCode(GenerateXmlComments)

            If EncloseInRegion Then
                ' The VB generator passes an empty indent to ApplyRegion, unlike the C# generator,
                ' which passes its computed indent.
                sTxt = ApplyRegion(sTxt, "'" & sClassName & "' custom attribute class", ELanguageType.eltVBasic, "") & vbCrLf
            Else
                sTxt = sTxt & vbCrLf
            End If

            Return sTxt
        End Function

        ''' <summary>
        ''' Joins the checked names with VB's bitwise " or " so that the targets combine, and
        ''' Substring removes the final 4-character " or ". With nothing checked, Str is empty,
        ''' Substring throws, and the Catch falls back to AttributeTargets.All, the same result as
        ''' bAll.
        ''' </summary>
        Private Function GetAttributesCode() As String
            Dim sCode As String = ""
            Dim i As Integer
            Dim Str As String = ""

            Try
                If Me.bAll Then
                    Str = "AttributeTargets.All"
                Else
                    For i = 0 To cklbT.CheckedItems.Count - 1
                        Str = Str & "AttributeTargets." & Me.cklbT.CheckedItems.Item(i) & " or "
                    Next
                    Str = Str.Substring(0, Str.Length - 4)
                End If
            Catch exc As Exception
                Str = "AttributeTargets.All"
            End Try

            sCode = Str

            Return sCode
        End Function

        ''' <summary>
        ''' Both named arguments are always written in VB's := syntax, so the generated code states
        ''' both values explicitly rather than relying on AttributeUsage defaults.
        ''' </summary>
        Private Function GetAllowMultipleAndInheritedCode() As String
            Dim sCode As String = ""
            Dim Str As String = ""

            Str = ""
            If Me.bAllowMultiple Then
                Str = Str & ", AllowMultiple:=True"
            Else
                Str = Str & ", AllowMultiple:=False"
            End If

            If Me.bInherited Then
                Str = Str & ", Inherited:=True"
            Else
                Str = Str & ", Inherited:=False"
            End If

            sCode = Str

            Return sCode
        End Function

        ''' <summary>
        ''' Produces an unindented class that inherits System.Attribute and has one empty
        ''' parameterless constructor. Example for MyCustomAttribute: Public Class
        ''' MyCustomAttribute, Inherits System.Attribute, then Public Sub New() holding the
        ''' S_ADD_INITCODE comment, End Sub and End Class.
        ''' </summary>
        Private Function GetBodyCode(ByVal GenerateXmlComments As Boolean) As String
            Dim sCode As String = ""
            Dim Str As String = ""

            Str = ""
            Str = "Public Class " & sClassName & vbCrLf & "Inherits System.Attribute" & vbCrLf & vbCrLf
            ' IIf evaluates both branches, so GetXmlComment and GetStdComment are both called and
            ' only the chosen text is kept.
            Str = Str & IIf(GenerateXmlComments, GetXmlComment(S_CONSTR_DEFAULT, "", True), _
                                                 GetStdComment(S_CONSTR_DEFAULT, True)) & _
                        "Public Sub New()" & vbCrLf & GetStdComment(S_ADD_INITCODE, True) & "End Sub" & vbCrLf & vbCrLf & "End Class" & _
                        vbCrLf
            sCode = Str

            Return sCode
        End Function
    End Class

    ''' <summary>
    ''' C# counterpart of CGenerateVBCode, taking the same options plus the indent string for the
    ''' region; the steps match and only the syntax of the emitted text differs.
    ''' </summary>
    Private Class CGenerateCSCode
        Dim sClassName As String = ""
        Dim cklbT As CheckedListBox
        Dim bAllowMultiple As Boolean
        Dim bAll As Boolean
        Dim bInherited As Boolean
        Dim sCSIndent As String = ""

        Sub New(ByVal ClassName As String, ByVal cklT As CheckedListBox, ByVal Alll As Boolean, _
                ByVal AllowMultiple As Boolean, ByVal Inheritedd As Boolean, ByVal CSIndent As String)
            sClassName = ClassName
            cklbT = cklT
            bAll = Alll
            bAllowMultiple = AllowMultiple
            bInherited = Inheritedd
            sCSIndent = CSIndent
        End Sub

        Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean, _
                         ByVal AttributesCodeForComment As String) As String

            Dim sTxt As String = vbCrLf

            If GenerateXmlComments Then sTxt &= GetXmlComment("TODO: Describe the purpose of this custom attribute here", _
                                                              "This attribute can target: " & AttributesCodeForComment, _
                                                              False)

            ' C# needs no continuation after the attribute; example output:
            ' [AttributeUsage(AttributeTargets.Class | AttributeTargets.Method, AllowMultiple =
            ' true, Inherited = false)].
            sTxt = sTxt & "[AttributeUsage(" & Me.GetAttributesCode() & GetAllowMultipleAndInheritedCode() & ")]" & vbCrLf _
                   & GetBodyCode(GenerateXmlComments)

            If EncloseInRegion Then
                ' The indent from GetCSIndent is handed to ApplyRegion here; the class text itself
                ' carries none.
                sTxt = ApplyRegion(sTxt, "'" & sClassName & "' custom attribute class", ELanguageType.eltCSharp, sCSIndent) & vbCrLf
            Else
                sTxt = sTxt & vbCrLf
            End If

            Return sTxt
        End Function

        ''' <summary>
        ''' Same as the VB version but joined with C#'s bitwise " | ", so the trailing cut is 3
        ''' characters; no checked items again fall back to AttributeTargets.All.
        ''' </summary>
        Private Function GetAttributesCode() As String
            Dim sCode As String = ""
            Dim i As Integer
            Dim Str As String = ""

            Try
                If Me.bAll Then
                    Str = "AttributeTargets.All"
                Else
                    For i = 0 To cklbT.CheckedItems.Count - 1
                        Str = Str & "AttributeTargets." & Me.cklbT.CheckedItems.Item(i) & " | "
                    Next
                    Str = Str.Substring(0, Str.Length - 3)
                End If
            Catch exc As Exception
                Str = "AttributeTargets.All"
            End Try

            sCode = Str

            Return sCode
        End Function

        ''' <summary>
        ''' Writes C# named-property syntax with lowercase true and false; both properties are
        ''' always present.
        ''' </summary>
        Private Function GetAllowMultipleAndInheritedCode() As String
            Dim sCode As String = ""
            Dim Str As String = ""

            Str = ""
            If Me.bAllowMultiple Then
                Str = Str & ", AllowMultiple = true"
            Else
                Str = Str & ", AllowMultiple = false"
            End If

            If Me.bInherited Then
                Str = Str & ", Inherited = true"
            Else
                Str = Str & ", Inherited = false"
            End If

            sCode = Str

            Return sCode
        End Function

        ''' <summary>
        ''' Example for MyCustomAttribute: public class MyCustomAttribute : System.Attribute in
        ''' braces, holding a public MyCustomAttribute() constructor whose body is only the
        ''' S_ADD_INITCODE comment; C# constructors repeat the class name.
        ''' </summary>
        Private Function GetBodyCode(ByVal GenerateXmlComments As Boolean) As String
            Dim sCode As String = ""
            Dim Str As String = ""

            Str = ""
            Str = "public class " & sClassName & " : System.Attribute" & vbCrLf & "{" & vbCrLf & vbCrLf
            Str = Str & IIf(GenerateXmlComments, GetXmlComment(S_CONSTR_DEFAULT, "", False), _
                                                 GetStdComment(S_CONSTR_DEFAULT, False)) & _
                        "public " & sClassName & "()" & vbCrLf & "{" & vbCrLf & GetStdComment(S_ADD_INITCODE, _
                                                                                    False) & "}" & vbCrLf & vbCrLf & "}" & vbCrLf
            sCode = Str

            Return sCode
        End Function
    End Class

    ''' <summary>
    ''' Hint waiting for the timer; SetDelayedHint compares new requests against it, so moving
    ''' within the same control does not restart the delay.
    ''' </summary>
    Private sDelayedHint As String

    ''' <summary>
    ''' Per-control hint texts, filled by SetHintVariables during OnLoad and shown at once on focus
    ''' or, after the delay, on mouse hover.
    ''' </summary>
    Private sHinttxtClassName As String
    Private sHintrdbTarget As String
    Private sHintcklbTarget As String
    Private sHintckbAllowMultiple As String
    Private sHintckbInherited As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintcmdHelp As String
    Private sHintcmdCancel As String
    Private sHintcmdInsert As String
    Private sHintbtnStandards As String

    ''' <summary>
    ''' Each control's MouseMove handler requests that control's hint; the form's own MouseMove at
    ''' the end requests an empty hint, which brings back the general instruction text.
    ''' </summary>
    Private Sub txtClassName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtClassName.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHinttxtClassName)
    End Sub
    Private Sub rdbTarget_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbAll.MouseMove, rdbSome.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintrdbTarget)
    End Sub
    Private Sub cklbTarget_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cklbTarget.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintcklbTarget)
    End Sub
    Private Sub ckbAllowMultiple_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbAllowMultiple.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintckbAllowMultiple)
    End Sub
    Private Sub ckbInherited_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbInherited.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintckbInherited)
    End Sub
    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintchkGenerateComments)
    End Sub
    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintchkEncloseTheInsertedTextInARegion)
    End Sub
    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintcmdHelp)
    End Sub
    Private Sub cmdCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintcmdCancel)
    End Sub
    Private Sub cmdInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintcmdInsert)
    End Sub
    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' Requests an empty hint; at (-1,-1) the position check always passes, which is how OnLoad
    ''' uses it.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetHintVariables()
        Me.sHinttxtClassName = "Enter here a valid name for the custom attribute class. Please note that you should use the 'Attribute' suffix."
        Me.sHintrdbTarget = "Use these options to specify whether the new attribute can be applied to all code elements or only to a subset."
        Me.sHintcklbTarget = "Use this list to specify which items are considered valid targets for the new custom attribute."
        Me.sHintckbAllowMultiple = "Check this option if you want to allow the attribute to be applied multiple times to a single target."
        Me.sHintckbInherited = "Check this option if you want the attribute to propagate to types that will have this type as a base."
        Me.sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        Me.sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        Me.sHintcmdHelp = "Click to open this subsystem's online documentation."
        Me.sHintcmdCancel = "Click to cancel changes and close this dialog."
        Me.sHintcmdInsert = "Click to close this dialog and insert the generated code into the active document window."
        Me.sHintbtnStandards = "Click to review the current naming standards used when generating the code."
    End Sub

    ''' <summary>
    ''' Debounces hint changes. It exits when the mouse has not moved since the last call or when
    ''' the same hint is already pending; otherwise it stores the hint and restarts a 500 ms timer,
    ''' so moving from the name box to Cancel shows the Cancel hint only if no different request
    ''' arrives within half a second.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        If Not ShowDescription(X, Y) Then Exit Sub

        If sHint = Me.sDelayedHint Then Exit Sub

        Me.sDelayedHint = sHint

        If Me.oTmrDelayedHint Is Nothing Then
            Me.oTmrDelayedHint = New System.Timers.Timer
            ' SynchronizingObject makes Elapsed run on the form's UI thread, which setting
            ' lblHint.Text requires.
            Me.oTmrDelayedHint.SynchronizingObject = Me
            Me.oTmrDelayedHint.Interval = 500
        End If

        ' Stop followed by Start restarts the full interval, so the hint appears 500 ms after the
        ' latest change.
        Me.oTmrDelayedHint.Stop()
        Me.oTmrDelayedHint.Start()
    End Sub

    ''' <summary>
    ''' Acts as a one-shot timer: it stops on the first tick, so each request shows its hint once,
    ''' and an empty pending hint shows the general instruction text.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        Me.oTmrDelayedHint.Stop()

        If Me.sDelayedHint.Length > 0 Then
            Me.lblHint.Text = Me.sDelayedHint
        Else
            Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    ''' <summary>
    ''' Last mouse coordinates recorded by ShowDescription; one pair serves all controls.
    ''' </summary>
    Private r As Integer, s As Integer

    ''' <summary>
    ''' Returns True for the (-1,-1) pair without recording it, False when X and Y equal the last
    ''' recorded pair, and otherwise records them and returns True. Example: two MouseMove events at
    ''' (10,5) give True, then False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If X = -1 And Y = -1 Then
            ShowDescription = True
            Exit Function
        End If

        If (r = X) And (s = Y) Then
            Return False
        End If

        r = X
        s = Y
        Return True
    End Function

    ''' <summary>
    ''' Moving over the form's background clears the pending hint, so the general text returns after
    ''' the delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

End Class
