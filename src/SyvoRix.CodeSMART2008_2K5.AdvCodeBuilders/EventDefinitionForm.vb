' A modal dialog that gathers an event name, optional custom argument fields and output options,
' then builds C# event code as text and inserts it at the end of the body of the code type found
' at the insertion point of the active document. Init must run first: it stores the host objects
' in shared fields, rejects unsuitable code elements and restores the saved options. GenerateCode
' then shows the dialog and, only after Insert succeeds, saves the options, has the nested
' CGenerateCSCode build the text and inserts it as one undo step. Control hints appear in lblHint
' at once on focus, and after a 500 ms timer on mouse hover.
Option Strict Off
Option Explicit On

Imports EnvDTE
Imports CyvaTor
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Standards
Imports SyvoRix.CodeSMART2008_2K5.Utility

''' <summary>
''' Enables generation of C# CLR Event code.
''' </summary>
Friend Class EventDefinitionForm
#Region "Constants"

    ''' <summary>
    ''' Settings path under which LoadControlStatus and SaveControlsStatus keep the five checkbox
    ''' options, each stored as 1 or 0.
    ''' </summary>
    Const S_REG_KEY As String = "AdvancedCodeBuilders\CSharpEventDefinition"
    ''' <summary>
    ''' Comment bodies placed above generated members. Where a pair exists, the XML variant is used
    ''' when XML comments are enabled and the STD variant otherwise; this one precedes the custom
    ''' delegate, which is only emitted in non-generic mode.
    ''' </summary>
    Const S_DELEGATE_EVENT_XML As String = "This represents the delegate method prototype that" & vbNewLine & _
                                           "event receivers must implement"
    Const S_DELEGATE_EVENT_STD As String = "Delegate method prototype that event receivers must implement"


    ''' <summary>
    ''' Precede the public event declaration in all four event variants, chosen by the XML comment
    ''' option.
    ''' </summary>
    Const S_EVENT_XML As String = "TODO: Describe the purpose of this event here"
    Const S_EVENT_STD As String = "Main event definition"

    ''' <summary>
    ''' Always emitted as a plain comment just before the add accessor, whatever the XML comment
    ''' option, and only in explicit mode.
    ''' </summary>
    Const S_EVENT_CODE As String = "Explicit event definition with accessor methods"

    ''' <summary>
    ''' Always emitted as a plain comment above the private backing delegate field, in explicit mode
    ''' only, generic or not.
    ''' </summary>
    Const S_DELEGATE_LINKED_LIST_EXPLICIT As String = "Private delegate linked list (explicitly defined)"

    Const S_DELEGATE_LINKED_LIST_IMPLICIT As String = "Private delegate linked list (explicitly defined)"

    ''' <summary>
    ''' Used for the OnEventName notifier method in both comment styles.
    ''' </summary>
    Const S_EVENT_NOTIFIER As String = "This is the method that is responsible for notifying" & vbNewLine & _
                                       "receivers that the event occurred"

    ''' <summary>
    ''' Used only when a custom EventArgs class is generated, that is, with custom arguments on and
    ''' at least one field listed.
    ''' </summary>
    Const S_EVENTARGS_CLS As String = "EventArgs derived type which holds the custom event fields"

    Const S_EVENTARGS_CLS_CONSTR As String = "Use this constructor to initialize the event arguments" & vbNewLine & _
                                              "object with the custom event fields"

    ''' <summary>
    ''' Emitted above each generated field only when XML comments are on; otherwise the fields get
    ''' no comment at all.
    ''' </summary>
    Const S_EVENTARGS_CLS_FIELD As String = "TODO: Describe the purpose of this event argument here"

#End Region

#Region "Module Level Variables"
    ''' <summary>
    ''' Host objects set by every Init call. They are shared, so each Init replaces them for all
    ''' instances of this form.
    ''' </summary>
    Private Shared m_dteMain As DTE
    Private Shared m_addinMain As AddIn
    Private Shared m_oAppSettings_HKCU As CyvaTor.CAppSettings
    Private Shared m_oAppSettings_HKLM As CyvaTor.CAppSettings
    Private Shared m_oDBServer As Globals.DbServer
    Private Shared m_DBPers As DAO.Database
    Private Shared m_DBTeam As DAO.Database
    Private Shared m_Workspace As DAO.Workspace
    ''' <summary>
    ''' Created in the Load handler to restore the window position, then used and cleared in
    ''' OnClosing.
    ''' </summary>
    Private m_oFormRestore As Globals.FormRestore
    ''' <summary>
    ''' Passed to CheckInsertionPoint in Init; GenerateCode later moves its selection to the first
    ''' inserted line.
    ''' </summary>
    Private m_TextDoc As TextDocument
    ''' <summary>
    ''' The code element that receives the generated text; set in Init only after the insertion
    ''' point check passes and its kind is accepted.
    ''' </summary>
    Private m_CodeType As CodeType
    ''' <summary>
    ''' Set True only by cmdInsert_Click after the name validates; GenerateCode inserts nothing
    ''' unless it is True when the dialog closes.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Passed to Init; only decides whether cmdInsert_Click shows its warning, when it is above
    ''' zero.
    ''' </summary>
    Private m_iTimes As Integer
    ''' <summary>
    ''' Always set to C# in Init and passed to FAddFields so the argument dialog works with C#
    ''' types.
    ''' </summary>
    Private m_eLanguageType As ELanguageType
    ''' <summary>
    ''' Gives access to the help viewer and to warning messages; Init must call InitHtmlHelp before
    ''' the Help button can work.
    ''' </summary>
    Private m_oSupp As New CSuppGlobal
    ''' <summary>
    ''' Shared so that the nested CGenerateCSCode, which holds no reference to the form, can call
    ''' GetStdArgumentName on it while building constructor parameters. Init replaces it with a new
    ''' instance each time.
    ''' </summary>
    Private Shared m_oNS As AxCsNamingStandardsNet2K5.CNameBuilder
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns True only when CheckInsertionPoint succeeds and the element at the insertion point
    ''' is not an enum, module or struct; otherwise it returns False, which is the Boolean default
    ''' when the check fails. GenerateCode relies on m_CodeType and m_TextDoc set here, so Init must
    ''' run first. oDBServer must not be Nothing, since both of its databases are read at once.
    ''' </summary>
    Public Function Init(ByVal DteObject As DTE, ByVal AddinObject As AddIn, _
                         ByVal AppSettingsObject_HKCU As CAppSettings, _
                         ByVal AppSettingsObject_HKLM As CAppSettings, _
                         ByVal oDBServer As Globals.DbServer, _
                         ByVal oWorkspace As DAO.Workspace, ByVal iTimes As Integer) As Boolean

        ' Filled by CheckInsertionPoint with the element at the insertion point and read only
        ' after that call reports success.
        Dim oClass As CodeType = Nothing
        Dim oNameSpace As CodeNamespace = Nothing

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer
        m_DBPers = oDBServer.gDbCode
        m_DBTeam = oDBServer.gDbTeam
        m_Workspace = oWorkspace

        ' Must run before the Help button is clicked, since cmdHelp_Click goes through
        ' m_oSupp.htmlhelp.
        m_oSupp.InitHtmlHelp()

        m_iTimes = iTimes
        m_eLanguageType = ELanguageType.eltCSharp

        ' The name builder gets the same host objects and databases just stored, so it must be
        ' created after them.
        m_oNS = New AxCsNamingStandardsNet2K5.CNameBuilder()
        m_oNS.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_DBPers, m_DBTeam, m_Workspace)

        ' If the check fails, nothing more happens: no message is shown here, m_CodeType is left
        ' as it was and the result is False.
        If CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oClass, oNameSpace, True, True, False) Then
            ' Enums, modules and structs are refused with a message; any other element kind falls
            ' through and is accepted.
            Select Case oClass.Kind
                Case vsCMElement.vsCMElementEnum, _
                     vsCMElement.vsCMElementModule, _
                     vsCMElement.vsCMElementStruct
                    MsgBox("Cannot insert the requested code here." & _
                                   " Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                    Return False
            End Select

            m_CodeType = oClass
            ' Restores the saved checkbox states before the dialog is ever shown, so GenerateCode
            ' opens with the last used options.
            LoadControlStatus()
            Return True
        End If
    End Function


    ''' <summary>
    ''' Shows the dialog modally and, if Insert was chosen, builds the code text from the controls
    ''' and inserts it into m_CodeType. Init must have returned True first. When the dialog is
    ''' cancelled or closed another way, m_bOK stays False and nothing is saved or inserted.
    ''' </summary>
    Public Sub GenerateCode()

        Dim cgcsEventDef As CGenerateCSCode
        Dim sEventCode As String = ""
        Dim sIndent As String

        Dim oEndPt As EditPoint, oStartPt As EditPoint
        Dim iStartLine As Integer

        ' Blocks until the form closes; cmdInsert_Click or cmdCancel_Click sets m_bOK just before
        ' closing.
        Me.ShowDialog()
        If Not m_bOK Then Exit Sub

        ' Options are saved only on Insert, so a cancelled dialog keeps the previously stored
        ' settings.
        Me.SaveControlsStatus()

        ' Indentation for the target type; the generator passes it on to ApplyRegion when the code
        ' is wrapped in a region.
        sIndent = GetCSIndent(m_CodeType, Nothing)
        ' The generator keeps a reference to lstArgs itself and reads its items while GetCode
        ' runs, so the list must not change in between.
        cgcsEventDef = New CGenerateCSCode(txtEventName.Text, _
                                           m_CodeType.Name, chkArgs.Checked, _
                                           lstArgs, ckbExplicit.Checked, _
                                           sIndent, chkGeneric.Checked)

        sEventCode = cgcsEventDef.GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                                          chkGenerateComments.Checked)

        ' The whole insertion forms a single undo step. Any failure is reported, and
        ' Finally still closes the undo context, so it is never left open.
        Try
            m_dteMain.UndoContext.Open("Implement C# event definition code for: " & txtEventName.Text, False)
            ' Both edit points start at the end of the type body. oEndPt moves to the start of
            ' that line, so the text goes in before the closing brace, and after Insert it sits at
            ' the end of the new text.
            oStartPt = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
            oEndPt = oStartPt.CreateEditPoint()
            iStartLine = oStartPt.Line
            oEndPt.StartOfLine()
            oEndPt.Insert(sEventCode)
            oStartPt.MoveToLineAndOffset(iStartLine, 1)
            oStartPt.SmartFormat(oEndPt)

            ' Puts the caret on the first inserted line and centres it in the pane, so the new
            ' code is visible.
            With m_TextDoc.Selection()
                .MoveToLineAndOffset(iStartLine, 1, False)
                .ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowCentered)
            End With

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while inserting the generated code.", ex)
        Finally
            ' Checked because Open itself may have failed, and Close is only called on an open
            ' context.
            If m_dteMain.UndoContext.IsOpen Then
                m_dteMain.UndoContext.Close()
            End If
        End Try

    End Sub

#End Region

#Region "Click"

    ''' <summary>
    ''' Removes the selected argument, if any; any exception here is swallowed with no message.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click

        Try
            If lstArgs.SelectedIndex > -1 Then
                lstArgs.Items.RemoveAt(lstArgs.SelectedIndex)
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Opens FAddFields for one new argument. When GetData returns True, the two strings it left in
    ''' sType and sName are joined with " : " into one list item, which is the form that
    ''' btnRename_Click and the generator split apart again.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        Dim frmAddFields As FAddFields
        Dim sType As String = ""
        Dim sName As String = ""

        Try
            frmAddFields = New FAddFields(m_oAppSettings_HKCU, m_dteMain)
            frmAddFields.Text = "Add Additional Event Arguments"

            If frmAddFields.GetData(m_eLanguageType, sType, sName) Then
                ' The generator splits items on every ':' and uses only the first two pieces, so
                ' any text after a second colon in an item is ignored.
                lstArgs.Items.Add(sType & " : " & sName)
            End If
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while adding an argument.", ex)
        Finally
            frmAddFields = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Leaves m_bOK False, so GenerateCode returns without saving or inserting.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        m_bOK = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes the dialog with m_bOK set True once the event name passes ControlTextIsValid; an
    ''' invalid name keeps the dialog open and moves focus back to the name box. If the check
    ''' throws, the exception is swallowed and the dialog goes on as if the name were valid.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click

        Try
            If Not ControlTextIsValid(txtEventName.Text, True) Then
                txtEventName.Focus()
                Exit Sub
            End If
        Catch
        End Try
        Dim m_oSupp As New CSuppGlobal
        ' The warning is only shown; the dialog still closes with m_bOK set True and the code is
        ' still inserted.
        If m_iTimes > 0 Then
            m_oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If
        m_bOK = True
        Me.Close()

    End Sub

#End Region

#Region "Change"
    Private Sub txtEventName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEventName.TextChanged
        ' Insert stays disabled until the name has at least one character that is not whitespace.
        cmdInsert.Enabled = txtEventName.Text.Trim.Length > 0
    End Sub

    ''' <summary>
    ''' Enables the list and its three buttons to match the checkbox, greys the list when off, then
    ''' calls CheckIfEmpty last so that Remove and Rename are disabled again when nothing is
    ''' selected.
    ''' </summary>
    Private Sub chkArgs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkArgs.CheckedChanged

        lstArgs.Enabled = chkArgs.Checked

        If Not lstArgs.Enabled Then
            lstArgs.BackColor = System.Drawing.SystemColors.Control
        Else
            lstArgs.BackColor = System.Drawing.SystemColors.Window
        End If

        cmdAdd.Enabled = chkArgs.Checked
        btnRename.Enabled = chkArgs.Checked
        cmdRemove.Enabled = chkArgs.Checked
        CheckIfEmpty()

    End Sub

    ' Check if no arguments are specified. If so, then removal will not be allowed.
    Private Sub CheckIfEmpty()
        ' Any error while reading the list or setting the buttons is ignored and the rest is
        ' skipped silently.
        On Error Resume Next
        With lstArgs
            ' Remove and Rename need an enabled list with at least one item and a selection;
            ' failing any of the three conditions disables both.
            If Not .Enabled Or (.Items.Count = 0) Or (.SelectedIndex < 0) Then
                cmdRemove.Enabled = False
                btnRename.Enabled = False
            Else
                cmdRemove.Enabled = True
                btnRename.Enabled = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Repeats the list enabling on every activation, because LoadControlStatus raises no
    ''' CheckedChanged when the restored value equals the current one, and the list would otherwise
    ''' not match the checkbox.
    ''' </summary>
    Private Sub EventDefinitionForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        lstArgs.Enabled = chkArgs.Checked

        If Not lstArgs.Enabled Then
            lstArgs.BackColor = System.Drawing.SystemColors.Control
        Else
            lstArgs.BackColor = System.Drawing.SystemColors.Window
        End If

        CheckIfEmpty()

    End Sub
#End Region

#Region "Help"

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        Try
            ' Help page path relative to the help file set up by InitHtmlHelp in Init.
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_CSharpEventDef.htm")
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try

    End Sub

#End Region

#Region "Renaming Argument"
    ''' <summary>
    ''' Edits the selected argument in place through FAddFields. With nothing selected the index is
    ''' -1, reading the item throws, and the exception is reported by message; CheckIfEmpty normally
    ''' keeps the button disabled in that case.
    ''' </summary>
    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click

        Dim sSearchString() As String = New String(1) {}
        Dim frmRename As FAddFields
        Dim iIndex As Integer
        Dim sType As String = ""
        Dim sName As String = ""

        Try
            iIndex = lstArgs.SelectedIndex
            ' For example, "int : Count" splits into "int " and " Count", trimmed to "int" and
            ' "Count", which prefill the dialog and are joined back with " : " when it returns
            ' True.
            sSearchString = CType(lstArgs.Items(iIndex), String).Split(New Char() {":"c})
            sType = sSearchString(0).Trim()
            sName = sSearchString(1).Trim

            frmRename = New FAddFields(m_oAppSettings_HKCU, m_dteMain)
            frmRename.Text = "Rename Additional Arguments"

            If frmRename.GetData(m_eLanguageType, sType, sName) Then
                lstArgs.Items(iIndex) = sType & " : " & sName
            End If
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while renaming argument.", ex)
        Finally
            frmRename = Nothing
        End Try

    End Sub
#End Region

#Region "Getting and Losing the Focus"

    ''' <summary>
    ''' Each selection change decides again whether Remove and Rename are enabled.
    ''' </summary>
    Private Sub lstArgs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstArgs.SelectedIndexChanged
        CheckIfEmpty()
    End Sub

    ''' <summary>
    ''' Shows this control's hint at once and selects the whole name, so typing replaces the current
    ''' name.
    ''' </summary>
    Private Sub txtEventName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEventName.Enter
        lblHint.Text = sHinttxtEventName
        With txtEventName
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .TextLength
            End If
        End With
    End Sub


#End Region

#Region "Loading and Saving Control Status"
    ''' <summary>
    ''' Restores the checkboxes from the stored 1/0 values. When no value is stored, the defaults
    ''' are custom arguments off, and explicit accessors, generic delegate, region and XML comments
    ''' on. A stored 0 gives False, any other number True.
    ''' </summary>
    Private Sub LoadControlStatus()

        With m_oAppSettings_HKCU
            chkArgs.Checked = CBool(.GetSetting(S_REG_KEY, "CustomArguments", 0))
            ckbExplicit.Checked = CBool(.GetSetting(S_REG_KEY, "ExplicitImplementation", 1))

            chkGeneric.Checked = CBool(.GetSetting(S_REG_KEY, "Generic", 1))
            chkEncloseTheInsertedTextInARegion.Checked = CBool(.GetSetting(S_REG_KEY, "EncloseInRegion", 1))
            chkGenerateComments.Checked = CBool(.GetSetting(S_REG_KEY, "GenerateXmlComments", 1))
        End With

    End Sub

    ''' <summary>
    ''' Writes each checkbox as 1 or 0 under the same names LoadControlStatus reads; called by
    ''' GenerateCode only after Insert.
    ''' </summary>
    Private Sub SaveControlsStatus()

        With m_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "CustomArguments", IIf(chkArgs.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ExplicitImplementation", IIf(ckbExplicit.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "Generic", IIf(chkGeneric.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))
        End With

    End Sub
#End Region

#Region "Closing and Unloading"

    ''' <summary>
    ''' Stops and releases the hint timer so Elapsed cannot fire on a closing form, then saves the
    ''' window position and calls the base method. Each step has its own Try, so one failure skips
    ''' neither the later steps nor the base call.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Not (oTmrDelayedHint Is Nothing) Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try
            ' Setting the WithEvents field to Nothing also detaches the Elapsed handler.
            oTmrDelayedHint = Nothing
        End If

        Try
            ' m_oFormRestore is Nothing if the Load handler never ran; the Try covers that case.
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch
        End Try


    End Sub

#End Region


#Region "Hint control handling"
    Private Sub chkArgs_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkArgs.Enter
        ' Focus handlers set the hint directly without the timer, so keyboard navigation shows it
        ' at once.
        lblHint.Text = sHintchkArgs
    End Sub

    Private Sub lstArgs_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstArgs.Enter
        lblHint.Text = sHintlstArgs
    End Sub

    Private Sub cmdAdd_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Enter
        lblHint.Text = sHintcmdAdd
    End Sub

    Private Sub btnRename_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Enter
        lblHint.Text = sHintbtnRename
    End Sub

    Private Sub cmdRemove_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Enter
        lblHint.Text = sHintcmdRemove
    End Sub

    Private Sub ckbExplicit_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbExplicit.Enter
        lblHint.Text = sHintckbExplicit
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

    Private Sub cmdInsert_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises the Load event, so EventDefinitionForm_Load restores the position
    ''' before fonts and hints are set. The hint strings are filled here, and ClearDescription(-1,
    ''' -1) then schedules the default hint. On Error Resume Next lets any failing step be skipped
    ''' without stopping the form from loading.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        SetControlFont(txtEventName, m_dteMain)
        SetControlFont(lstArgs, m_dteMain)

        SetHintVariables()
        ' The -1, -1 pair always passes ShowDescription, so the default hint is scheduled even
        ' before any mouse movement.
        ClearDescription(-1, -1)

    End Sub

    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click

        Try
            ' Changes made here affect the argument names that GetStdArgumentName returns when the
            ' code is next generated.
            m_oNS.Customize()
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try

    End Sub

    Private Sub btnStandards_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        Me.lblHint.Text = sHintbtnStandards
    End Sub
    Private Sub chkGeneric_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGeneric.Enter
        Me.lblHint.Text = sHintchkGeneric
    End Sub

#End Region

#Region "Hint Mouse Management"
    ''' <summary>
    ''' Created on first use in SetDelayedHint. SynchronizingObject is set to the form so Elapsed
    ''' runs on the UI thread and can set lblHint.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer
    ''' <summary>
    ''' The hint last scheduled; a request for the same text does not restart the timer.
    ''' </summary>
    Private sDelayedHint As String
    Private sHinttxtEventName As String
    Private sHintchkArgs As String
    Private sHintlstArgs As String
    Private sHintcmdAdd As String
    Private sHintbtnRename As String
    Private sHintcmdRemove As String
    Private sHintckbExplicit As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintcmdHelp As String
    Private sHintcmdInsert As String
    Private sHintcmdCancel As String
    Private sHintbtnStandards As String
    Private sHintchkGeneric As String

    ''' <summary>
    ''' Called from OnLoad; before that the hint fields are Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttxtEventName = "Enter here a valid name for the new event."
        sHintchkArgs = "Check this option if you want to provide additional event arguments."
        sHintlstArgs = "List of additional event arguments, which will be initialized through" & _
                       " the custom event arguments type constructor."
        sHintcmdAdd = "Click to add a new event argument."
        sHintbtnRename = "Click to edit the selected event argument."
        sHintcmdRemove = "Click to remove the selected event argument."
        sHintckbExplicit = "Check this option if you want CodeSMART to generate " & _
                            "explicit implementation code for the event accessor methods."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive" & _
                               " comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdInsert = "Click to close this dialog and insert the generated code into" & _
                          " the active document window."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."
        sHintchkGeneric = "Check this option if you want CodeSMART to use the 'EventHandler<T>' generic" & _
                          " delegate in defining the new event."
    End Sub

    Private Sub txtEventName_MouseMove(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.MouseEventArgs) _
                                       Handles txtEventName.MouseMove

        ' Each mouse-move handler reports coordinates relative to its own control and the hint for
        ' that control; SetDelayedHint filters repeats.
        SetDelayedHint(e.X, e.Y, sHinttxtEventName)
    End Sub

    Private Sub chkArgs_MouseMove(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.MouseEventArgs) _
                                  Handles chkArgs.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkArgs)
    End Sub

    Private Sub lstArgs_MouseMove(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.MouseEventArgs) _
                                  Handles lstArgs.MouseMove

        SetDelayedHint(e.X, e.Y, sHintlstArgs)
    End Sub

    Private Sub cmdAdd_MouseMove(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.MouseEventArgs) _
                                 Handles cmdAdd.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdAdd)
    End Sub

    Private Sub btnRename_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) _
                                    Handles btnRename.MouseMove

        SetDelayedHint(e.X, e.Y, sHintbtnRename)
    End Sub

    Private Sub cmdRemove_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) _
                                    Handles cmdRemove.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdRemove)
    End Sub

    Private Sub ckbExplicit_MouseMove(ByVal sender As Object, _
                                      ByVal e As System.Windows.Forms.MouseEventArgs) _
                                      Handles ckbExplicit.MouseMove

        SetDelayedHint(e.X, e.Y, sHintckbExplicit)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, _
                                              ByVal e As System.Windows.Forms.MouseEventArgs) _
                                              Handles chkGenerateComments.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, _
                                                             ByVal e As System.Windows.Forms.MouseEventArgs) _
                                                             Handles chkEncloseTheInsertedTextInARegion.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.MouseEventArgs) _
                                  Handles cmdHelp.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) _
                                    Handles cmdInsert.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdInsert)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) _
                                    Handles cmdCancel.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdCancel)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.MouseEventArgs) _
                                       Handles btnStandards.MouseMove

        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

    Private Sub chkGeneric_MouseMove(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.MouseEventArgs) _
                                     Handles chkGeneric.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkGeneric)
    End Sub

    ''' <summary>
    ''' Schedules the default text, since SetDelayedHint is called without a hint and uses its
    ''' optional value.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, _
                                 ByVal Y As Integer)

        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Schedules sHint to appear in lblHint 500 ms after the last change of hint. Repeated
    ''' coordinates and an unchanged hint return early, so moving within one control does not keep
    ''' restarting the countdown. Stop then Start resets the interval: moving from cmdAdd to
    ''' cmdRemove and then onto the form within 300 ms restarts the timer each time, so only the
    ''' default hint is shown.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, _
    Optional ByVal sHint As String = _
    "Select or move your mouse over a setting to see a quick explanation here.")

        ' ShowDescription returns False when the pair equals the last recorded one, as MouseMove
        ' can repeat for the same position.
        If Not ShowDescription(X, Y) Then Exit Sub

        If sHint = sDelayedHint Then Exit Sub
        sDelayedHint = sHint

        ' Created lazily, so a form with no mouse activity and no OnLoad call never allocates it.
        If (oTmrDelayedHint Is Nothing) Then
            oTmrDelayedHint = New Timers.Timer()
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub

    ''' <summary>
    ''' Stops the timer so the hint is set once per scheduling, then shows the pending hint, or the
    ''' default text when the pending hint is empty. Errors are ignored.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) _
    Handles oTmrDelayedHint.Elapsed

        On Error Resume Next
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            Me.lblHint.Text = sDelayedHint
        Else
            Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    ''' <summary>
    ''' Last coordinates accepted by ShowDescription; both start at 0.
    ''' </summary>
    Private xError As Integer
    Private yError As Integer
    ''' <summary>
    ''' The pair -1, -1 always passes and is not recorded. Any other pair fails when it equals the
    ''' recorded one, and otherwise is recorded and passes. For example, (10, 5) passes, a second
    ''' (10, 5) fails, then (11, 5) passes. Coordinates are not tied to a control, so an equal pair
    ''' reported by another control also fails.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If X = -1 And Y = -1 Then
            Return True
        ElseIf X = xError And Y = yError Then
            Return False
        Else
            xError = X
            yError = Y
            Return True
        End If

    End Function

#End Region

    ''' <summary>
    ''' Runs inside MyBase.OnLoad, which OnLoad calls first; creates the object that OnClosing later
    ''' uses to save the position.
    ''' </summary>
    Private Sub EventDefinitionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        m_oFormRestore = New Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)

    End Sub

    Private Sub Me_MouseMove(ByVal sender As Object, _
                             ByVal e As System.Windows.Forms.MouseEventArgs) _
                             Handles MyBase.MouseMove
        ' Mouse movement over the bare form schedules the default hint, so leaving a control
        ' clears its description after the delay.
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Builds the C# event source as one string from the options captured by the constructor; it
    ''' has no state beyond those fields. GetCode joins the EventArgs class and delegate part with
    ''' the event and notifier part, in that order, then optionally wraps the result in a region.
    ''' </summary>
    Private Class CGenerateCSCode

        ''' <summary>
        ''' Stores the options and derives the argument type name. A custom class is named only when
        ''' arguments are on and the list has at least one item: the event "Changed" with fields
        ''' gives "ChangedEventArgs", while arguments on with an empty list give "System.EventArgs".
        ''' listboxFields must not be Nothing, since its count is read even when bbArgs is False.
        ''' </summary>
        Public Sub New(ByVal ssEventName As String, ByVal ssClassName As String, _
                       ByVal bbArgs As Boolean, ByVal listboxFields As ListBox, _
                       ByVal bbExplicit As Boolean, _
                       ByVal CSIndent As String, ByVal bbGeneric As Boolean)

            Me.sEventName = ssEventName
            Me.sClassName = ssClassName
            Me.bArgs = bbArgs
            Me.lstFields = listboxFields
            Me.bExplicit = bbExplicit
            Me.sCSIndent = CSIndent
            Me.bGeneric = bbGeneric

            If bArgs And (lstFields.Items.Count > 0) Then
                Me.sEventArgs = Me.sEventName & "EventArgs"
            Else
                Me.sEventArgs = "System.EventArgs"
            End If
        End Sub

        ''' <summary>
        ''' The region title quotes the event name, and the region uses the same indent the form
        ''' computed for the target type.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String

            Dim sCode As String
            sCode = Me.GetClassDelegateCode(GenerateXmlComments) & _
                           Me.GetEventCode(GenerateXmlComments)

            If EncloseInRegion Then
                sCode = ApplyRegion(sCode, _
                                    "'" & Me.sEventName & "' event definition code", _
                                    ELanguageType.eltCSharp, Me.sCSIndent)
            End If

            ' The text is inserted at the start of the closing brace's line, so this final newline
            ' keeps that brace on a line of its own.
            sCode += Environment.NewLine

            Return sCode
        End Function
        Private sEventName As String = ""
        Private sClassName As String = ""
        Private bArgs As Boolean
        Private lstFields As ListBox
        Private bExplicit As Boolean
        Private sCSIndent As String = ""
        Private bGeneric As Boolean
        Private sEventArgs As String = ""

        ''' <summary>
        ''' Returns the optional EventArgs class followed by the custom delegate. The class has a
        ''' constructor taking one parameter per list item, assigns each to a public readonly field,
        ''' and is built only with arguments on and at least one item. The delegate is emitted only
        ''' in non-generic mode, so generic mode with no fields returns an empty string.
        ''' </summary>
        Private Function GetClassDelegateCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sCode As String = ""
            Dim sEventArgsDeclaration As String = ""
            Dim sSearchString() As String
            Dim iCounter As Integer
            Dim sVarName As String

            'Build the event argument class first (only if applicable).
            'Note that naming standards are not being applied to that class.
            If bArgs And (lstFields.Items.Count > 0) Then

                ' Implement argument
                sEventArgsDeclaration = sEventArgsDeclaration & Environment.NewLine & _
                                            CStr(IIf(GenerateXmlComments, _
                                            GetXmlComment( _
                                            S_EVENTARGS_CLS, "", False), _
                                            GetStdComment(S_EVENTARGS_CLS, False))) & _
                                            "public class " & Me.sEventArgs & " : System.EventArgs" & Environment.NewLine & _
                                            "{" & Environment.NewLine & _
                                             CStr(IIf(GenerateXmlComments, _
                                              GetXmlComment( _
                                              S_EVENTARGS_CLS_CONSTR, "", False), _
                                              GetStdComment(S_EVENTARGS_CLS_CONSTR, False))) & _
                                             "public " & Me.sEventArgs & "("


                sSearchString = New String(1) {}
                For iCounter = 0 To lstFields.Items.Count - 1
                    ' Each item "Name : Type" gives the field name in piece 0 and its C# type in
                    ' piece 1.
                    sSearchString = lstFields.Items(iCounter).ToString.Split(New Char() {":"c})
                    sVarName = ""

                    Try
                        ' The constructor parameter name comes from the naming standards. If that
                        ' call throws, the field name and type joined together are used instead,
                        ' such as "Countint".
                        sVarName = m_oNS.GetStdArgumentName(sSearchString(0).Trim(), _
                                                            sSearchString(1).Trim(), _
                                                            CyvaTor.EFileType.EFile_CRelated)
                    Catch ex As Exception
                        sVarName = sSearchString(0).Trim & sSearchString(1).Trim
                    Finally
                        ' Runs after either path. When the standard name equals the field name
                        ' ignoring case, the joined name is used, so the parameter never has the
                        ' field's own name.
                        If sVarName.Trim.ToLower.Equals(sSearchString(0).Trim.ToLower) Then
                            sVarName = sSearchString(0).Trim & sSearchString(1).Trim
                        End If
                    End Try

                    ' Appends "Type name, ", for example "int Countint, ".
                    sEventArgsDeclaration += sSearchString(1).Trim & " " & sVarName & ", "

                Next
                ' Drops the trailing ", " left after the last parameter. This line is reached
                ' only when there is at least one field, so that trailing separator is always
                ' present. For example, "...(int Countint, " becomes "...(int Countint".
                sEventArgsDeclaration = sEventArgsDeclaration.Substring(0, sEventArgsDeclaration.Length - 2)
                sEventArgsDeclaration += ")" & Environment.NewLine & "{" & Environment.NewLine

                ' Initialize fields with constructor parameters.
                Dim sArgName As String
                ' Names are computed again with the same inputs and fallback rules as the
                ' parameter loop, so each assignment reads a parameter declared above.
                For iCounter = 0 To lstFields.Items.Count - 1
                    sSearchString = lstFields.Items(iCounter).ToString.Split(New Char() {":"c})

                    sArgName = ""

                    Try
                        sArgName = m_oNS.GetStdArgumentName(sSearchString(0).Trim(), _
                                                            sSearchString(1).Trim(), _
                                                            CyvaTor.EFileType.EFile_CRelated)
                    Catch ex As Exception
                        sArgName = sSearchString(0).Trim & sSearchString(1).Trim
                    Finally
                        If sArgName.Trim.ToLower.Equals(sSearchString(0).Trim.ToLower) Then
                            sArgName = sSearchString(0).Trim & sSearchString(1).Trim
                        End If
                    End Try

                    ' For example, "this.Count = Countint;", which fills the readonly field from
                    ' its parameter.
                    sEventArgsDeclaration += "this." & sSearchString(0).Trim & " = " & sArgName & ";" & Environment.NewLine

                Next
                sEventArgsDeclaration += "}" & Environment.NewLine & Environment.NewLine

                ' Add fields to the event argument class.
                For iCounter = 0 To lstFields.Items.Count - 1
                    sSearchString = lstFields.Items(iCounter).ToString.Split(New Char() {":"c})
                    ' Declares each field as "public readonly Type Name;" using the same two
                    ' pieces as the constructor.
                    sEventArgsDeclaration += _
                                                CStr(IIf(GenerateXmlComments, _
                                                 GetXmlComment( _
                                                 S_EVENTARGS_CLS_FIELD, "", False), _
                                                 "")) & _
                                                "public readonly " & sSearchString(1).Trim & " " & _
                                                sSearchString(0).Trim & ";" & _
                                                Environment.NewLine & Environment.NewLine
                Next
                sEventArgsDeclaration = sEventArgsDeclaration & _
                                            "}" & Environment.NewLine
            End If

            'Finally, declare the event delegate. 
            'Note that the event name standard does not 
            'precedes the "EventHandler" name suffix.
            If Not Me.bGeneric Then
                sCode = sEventArgsDeclaration & Environment.NewLine & _
                        CStr(IIf(GenerateXmlComments, _
                            GetXmlComment( _
                            S_DELEGATE_EVENT_XML, "", False), _
                            GetStdComment(S_DELEGATE_EVENT_STD, False))) & _
                        "public delegate void " & Me.sEventName & _
                        "EventHandler(object sender, " & sEventArgs & " args);" & Environment.NewLine
            Else
                sCode = sEventArgsDeclaration
            End If

            GetClassDelegateCode = sCode

        End Function

        ''' <summary>
        ''' Returns the event declaration and its notifier in one of four forms, chosen by the
        ''' generic and explicit options. Explicit mode adds a private backing delegate field and
        ''' add and remove accessors that use Delegate.Combine and Delegate.Remove; implicit mode
        ''' declares a field-like event. sEventDelegateName records which member the notifier tests
        ''' and invokes.
        ''' </summary>
        Private Function GetEventCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sCode As String = ""
            Dim sEventDelegateName As String = ""

            'Declare delegate first.
            If Not bGeneric Then
                ' An event with custom accessors cannot be invoked by name in C#, so explicit mode
                ' stores handlers in the private field and the notifier works through that field.
                If bExplicit Then
                    sCode = sCode & Environment.NewLine & GetStdComment(S_DELEGATE_LINKED_LIST_EXPLICIT, False) & _
                    "private " & Me.sEventName & "EventHandler " & Me.sEventName & "EventHandlerDelegate;" & Environment.NewLine & Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, _
                        GetXmlComment( _
                        S_EVENT_XML, "", False), _
                        GetStdComment(S_EVENT_STD, False))) & _
                    "public event " & Me.sEventName & "EventHandler " & Me.sEventName & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    GetStdComment(S_EVENT_CODE, False) & "add" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    Me.sEventName & "EventHandlerDelegate" & " = " & "(" & Me.sEventName & "EventHandler" & ")" & " Delegate.Combine(" & Me.sEventName & "EventHandlerDelegate, value); " & Environment.NewLine & _
                    "}" & Environment.NewLine & _
                    "remove" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    Me.sEventName & "EventHandlerDelegate" & " = " & "(" & Me.sEventName & "EventHandler" & ")" & " Delegate.Remove(" & Me.sEventName & "EventHandlerDelegate, value); " & Environment.NewLine & _
                    "}" & Environment.NewLine & _
                    "}" & Environment.NewLine

                    ' The notifier tests and invokes the backing field, for example
                    ' "SavedEventHandlerDelegate".
                    sEventDelegateName = Me.sEventName & "EventHandlerDelegate"
                Else
                    sCode = sCode & Environment.NewLine & _
                        CStr(IIf(GenerateXmlComments, _
                            GetXmlComment( _
                            S_EVENT_XML, "", False), _
                            GetStdComment(S_EVENT_STD, False))) & _
                        "public event" & " " & Me.sEventName & "EventHandler " & Me.sEventName & _
                        ";" & Environment.NewLine

                    ' A field-like event can be tested and invoked by name inside its own class,
                    ' so the notifier uses the event name itself.
                    sEventDelegateName = Me.sEventName
                End If
                ' Emits "protected virtual void OnName(ArgsType e)", which calls the handlers with
                ' this as sender only when at least one is attached. For the event "Saved" with no
                ' fields, the parameter type is System.EventArgs.
                sCode = sCode & Environment.NewLine & _
                        CStr(IIf(GenerateXmlComments, _
                            GetXmlComment( _
                            S_EVENT_NOTIFIER, "", False), _
                            GetStdComment(S_EVENT_NOTIFIER, False))) & _
                        "protected virtual void On" & Me.sEventName & "(" & Me.sEventArgs & " e)" & Environment.NewLine & _
                        "{" & Environment.NewLine & _
                        "if (" & sEventDelegateName & " != null)" & Environment.NewLine & _
                        "{" & Environment.NewLine & _
                        sEventDelegateName & "(this, e);" & Environment.NewLine & _
                        "}" & Environment.NewLine & _
                        "}" & Environment.NewLine
                GetEventCode = sCode
            Else
                ' Same structure as the non-generic branch, with EventHandler <ArgsType> in place
                ' of the custom delegate type in the field, the event and both casts.
                If bExplicit Then
                    sCode = sCode & Environment.NewLine & GetStdComment(S_DELEGATE_LINKED_LIST_EXPLICIT, False) & _
                    "private EventHandler <" & Me.sEventArgs & "> " & Me.sEventName & "EventHandlerDelegate;" & Environment.NewLine & Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, _
                        GetXmlComment( _
                        S_EVENT_XML, "", False), _
                        GetStdComment(S_EVENT_STD, False))) & _
                    "public event EventHandler <" & Me.sEventArgs & "> " & Me.sEventName & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    GetStdComment(S_EVENT_CODE, False) & "add" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    Me.sEventName & "EventHandlerDelegate" & " = " & "(EventHandler <" & Me.sEventArgs & ">)" & " Delegate.Combine(" & Me.sEventName & "EventHandlerDelegate, value); " & Environment.NewLine & _
                    "}" & Environment.NewLine & _
                    "remove" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    Me.sEventName & "EventHandlerDelegate" & " = " & "(EventHandler <" & Me.sEventArgs & ">)" & " Delegate.Remove(" & Me.sEventName & "EventHandlerDelegate, value); " & Environment.NewLine & _
                    "}" & Environment.NewLine & _
                    "}" & Environment.NewLine

                    sEventDelegateName = Me.sEventName & "EventHandlerDelegate"
                Else
                    sCode = sCode & Environment.NewLine & _
                        CStr(IIf(GenerateXmlComments, _
                            GetXmlComment( _
                            S_EVENT_XML, "", False), _
                            GetStdComment(S_EVENT_STD, False))) & _
                        "public event" & " EventHandler <" & Me.sEventArgs & "> " & Me.sEventName & _
                        ";" & Environment.NewLine

                    sEventDelegateName = Me.sEventName
                End If
                ' Same notifier as the non-generic branch; sEventDelegateName again picks the
                ' backing field or the event name.
                sCode = sCode & Environment.NewLine & _
                        CStr(IIf(GenerateXmlComments, _
                            GetXmlComment( _
                            S_EVENT_NOTIFIER, "", False), _
                            GetStdComment(S_EVENT_NOTIFIER, False))) & _
                        "protected virtual void On" & Me.sEventName & "(" & Me.sEventArgs & " e)" & Environment.NewLine & _
                        "{" & Environment.NewLine & _
                        "if (" & sEventDelegateName & " != null)" & Environment.NewLine & _
                        "{" & Environment.NewLine & _
                        sEventDelegateName & "(this, e);" & Environment.NewLine & _
                        "}" & Environment.NewLine & _
                        "}" & Environment.NewLine
                Return sCode
            End If

        End Function
    End Class

End Class
