Imports EnvDTE
Imports VSLangProj
Imports System.ComponentModel
Imports System.Timers
Imports SolvaRen
Imports DAO

''' <summary>
''' The dialog is used in two steps. Init must return True before GenerateCode is called, because
''' GenerateCode relies on m_CodeType, m_TextDoc and the field list that Init fills.
''' </summary>
Friend Class FObjectSerialization

    Private Const S_DESER_XML As String = "Deserialization constructor"
    Private Const S_SER_XML As String = "Serialization method. Inherited from the ISerializable interface."

    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\ObjectSerialization"
    Private m_dteMain As DTE
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    ''' <summary>
    ''' These are Shared, so every Init overwrites them for all instances, and the Standards manager
    ''' gets whatever the last Init passed.
    ''' </summary>
    Private Shared m_DBPers As Database
    Private Shared m_DBTeam As Database
    Private Shared m_Workspace As Workspace
    Private m_oFormRestore As Globals.FormRestore
    Private m_bOK As Boolean
    Private m_iTimes As Integer
    Private m_eLanguageType As Globals.ELanguageType
    Private m_oSupp As CSuppGlobal
    Private m_TextDoc As TextDocument
    Private m_CodeType As CodeType
    ''' <summary>
    ''' This is Shared so the nested generator classes can read it without a reference to the form.
    ''' It is keyed by field name, and the checked-list entries are the same names, which is how
    ''' each field finds its type. Hashtable.Add throws on a repeated key, so each member name must
    ''' be unique. Each Init replaces the whole table.
    ''' </summary>
    Private Shared m_ReturnType As Hashtable

    Public Sub New()
        MyBase.New()

        '
        'Instantiate a new CSuppGlobal Class
        '
        m_oSupp = New CSuppGlobal

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    '@DotNetRole: Initializer
    Public Function Init( _
                        ByVal DteObject As DTE, _
                        ByVal AddinObject As AddIn, _
                        ByVal AppSettingsObject_HKCU As CAppSettings, _
                        ByVal AppSettingsObject_HKLM As CAppSettings, _
                        ByVal oDBPers As Database, _
                        ByVal oDBTeam As Database, _
                        ByVal oWorkspace As Workspace, _
                        ByVal iTimes As Integer) As Boolean
        m_iTimes = iTimes
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_DBPers = oDBPers
        m_DBTeam = oDBTeam
        m_Workspace = oWorkspace

        '
        'Get the handle of the HTML Help file
        m_oSupp.InitHtmlHelp()

        '
        'Declares
        Dim oCodeNamespace As CodeNamespace
        Dim oCodeType As CodeType

        '
        'Check insertion point
        If Globals_Local.CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, oCodeNamespace, True, True, False) = True Then
            'OK, we're in a codetype...
            Select Case oCodeType.Kind
                ' Enums and modules cannot implement an interface or have an instance constructor,
                ' so they are rejected. The False return tells the caller not to call
                ' GenerateCode.
                Case vsCMElement.vsCMElementEnum _
                        , vsCMElement.vsCMElementModule
                    'No
                    MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                    Return False

                Case Else
                    'OK
            End Select

            '
            'Remember the CodeType
            m_CodeType = oCodeType

            '
            'Init form's restore functionality class
            m_oFormRestore = New Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)
            ' Position is restored before the controls are loaded, and OnClosing saves it again.
            m_oFormRestore.GetPosition(Me)

            '
            'Load controls
            LoadControlsStatus()

            '
            'List fields
            Dim oCodeElt As CodeElement
            Dim oCodeVar As CodeVariable
            Dim bSelected As Boolean
            Dim oCodeAttribute As CodeElement
            ' The table is rebuilt for each Init, so types left over from a previously opened type
            ' are never used.
            m_ReturnType = New Hashtable
            For Each oCodeElt In m_CodeType.Members
                If TypeOf oCodeElt Is CodeVariable Then
                    oCodeVar = DirectCast(oCodeElt, CodeVariable)

                    'Include only if the element is not a constant
                    If Not oCodeVar.IsConstant Then
                        '
                        'Remember ReturnType
                        m_ReturnType.Add(oCodeVar.Name, Globals_Local.GetReturnType(oCodeVar))

                        '
                        'Check attributes and set bSelected
                        bSelected = True
                        ' Attribute enumeration can throw for some elements. On failure the field
                        ' simply stays pre-selected.
                        Try
                            For Each oCodeAttribute In oCodeVar.Attributes
                                ' Only the exact full name matches. Fields marked NonSerialized
                                ' start unchecked, but the user can still check them.
                                If oCodeAttribute.FullName = "System.NonSerializedAttribute" Then
                                    bSelected = False
                                    Exit For
                                End If
                            Next
                        Catch
                            'no need to do anything
                        End Try

                        '
                        'Add item
                        cklbFields.Items.Add(oCodeElt.Name, bSelected)
                    End If

                End If
            Next

            '
            'If count = 0
            If cklbFields.Items.Count = 0 Then
                ' The no-fields label sits in the list's place and is shown instead. All options
                ' are disabled, and Insert stays off because AtLeastOneChecked returns False.
                cklbFields.Visible = False
                lblTypeHasNoFields.Visible = True
                llbAllOn.Enabled = False
                llbAllOff.Enabled = False
                ckbSerialization.Enabled = False
                ckbDeserialization.Enabled = False
                chkEncloseTheInsertedTextInARegion.Enabled = False
                chkGenerateComments.Enabled = False
            End If

            '
            'Return
            Return True

        Else
            'No, we're not in a code type...
            Return Init
        End If
    End Function

    '@DotNetRole: Generator
    Public Sub GenerateCode(ByVal eeLanguageType As Globals.ELanguageType)
        '
        'Set the value of the language type property
        m_eLanguageType = eeLanguageType

        '
        'Set states of INSERT button, based on selections in the listbox
        cmdInsert.Enabled = AtLeastOneChecked()

        '
        'Set the VB/C# common texts on the "Enclose generated code..." checkbox
        Select Case eeLanguageType
            ' The designer default is the Visual Basic wording, and the C# case replaces it.
            Case Globals.ELanguageType.eltVBasic
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case Globals.ELanguageType.eltCSharp
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
        End Select

        '
        'Pop the dialog
        Me.ShowDialog()

        '
        'End function if "cancelled"
        If m_bOK = False Then
            ' On cancel nothing is saved or edited, and the previous settings remain.
            Exit Sub
        End If

        '
        'Save control status
        SaveControlsStatus()

        '
        'Declares
        Dim oStartPoint As EditPoint
        Dim oEndPoint As EditPoint
        Dim iEndLine As Integer

        '
        'Insert code
        Try   'This is the only information I need. If I get an exception, something went very wrong.
            '
            'Group actions into one single UNDO block
            m_dteMain.UndoContext.Open("Implement object serialization/deserialization for: " & m_CodeType.Name, False)

            '
            'We're going to insert the generated code inside the class' closing brace
            Dim sCodeContent As String = ""
            Dim oSelection As TextSelection
            Select Case eeLanguageType
                Case Globals.ELanguageType.eltVBasic

                    '
                    'Get code content
                    Dim oCGenerateVBCode As New CGenerateVBCode(m_CodeType, cklbFields, ckbSerialization.Checked, ckbDeserialization.Checked)
                    ' GetCode changes the document, not just the returned string: it adds the
                    ' Serializable attribute to the type. The body end point is therefore read
                    ' only after this call, so its line number includes that edit.
                    sCodeContent = oCGenerateVBCode.GetCode( _
                        chkEncloseTheInsertedTextInARegion.Checked, _
                        chkGenerateComments.Checked)

                Case Globals.ELanguageType.eltCSharp

                    '
                    'Get code content
                    Dim oCGenerateCSCode As New CGenerateCSCode(m_CodeType, cklbFields, ckbSerialization.Checked, ckbDeserialization.Checked, Globals_Local.GetCSIndent(m_CodeType, Nothing))
                    sCodeContent = oCGenerateCSCode.GetCode( _
                        chkEncloseTheInsertedTextInARegion.Checked, _
                        chkGenerateComments.Checked)

                ' With no language no edit point is created. The format step then raises, the
                ' exception is reported by the Catch below, and Finally still closes the undo
                ' block.
                Case Globals.ELanguageType.eltOther

                    '
                    'Nothing to generate here
                    sCodeContent = ""

            End Select

            '
            'Locate the end point of the class
            Select Case m_eLanguageType
                Case Globals.ELanguageType.eltCSharp
                    '
                    'Get cursor position
                    oEndPoint = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
                    '
                    'Get line number and EditPoint
                    iEndLine = oEndPoint.Line
                    ' oStartPoint starts as a copy of oEndPoint. Because they are separate points,
                    ' moving the start to column 1 and inserting there does not move oEndPoint's
                    ' anchor. Column 1 of the end line puts the text before the closing brace or
                    ' End line.
                    oStartPoint = oEndPoint.CreateEditPoint

                    '
                    'Insert everything inside the class' closing brace
                    oStartPoint.StartOfLine()
                    oStartPoint.Insert(sCodeContent)

                Case Globals.ELanguageType.eltVBasic
                    '
                    'Insert Implements clause
                    oEndPoint = m_CodeType.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint
                    oEndPoint.StartOfLine()
                    ' This line is added before the end point is read below, so iEndLine already
                    ' counts it. It is added only when GetObjectData is generated and the type does
                    ' not already implement the interface.
                    If ckbSerialization.Checked AndAlso Globals_Local.TypeHasInterface(m_CodeType, "ISerializable", True, True) = False Then
                        oEndPoint.Insert("Implements System.Runtime.Serialization.ISerializable" & System.Environment.NewLine)
                    End If

                    '
                    'Locate the end point of the class
                    '
                    'Get cursor position
                    oEndPoint = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
                    '
                    'Get line number and EditPoint
                    iEndLine = oEndPoint.Line
                    oStartPoint = oEndPoint.CreateEditPoint

                    '
                    'Insert everything inside the class' closing brace
                    oStartPoint.StartOfLine()
                    oStartPoint.Insert(sCodeContent)

                Case Globals.ELanguageType.eltOther

            End Select

            '
            'Format the text between codetype start and end
            '@CR-010
            oEndPoint.MoveToLineAndOffset(iEndLine, 1)
            ' iEndLine was read before the insert, so it now points at the first inserted line,
            ' not the closing brace. SmartFormat runs from that line to oStartPoint, which the
            ' Insert left just after the new text, so only the generated block is reformatted. The
            ' generator strings carry no indentation of their own and rely on this step for it.
            oEndPoint.SmartFormat(oStartPoint)

            '
            'Move cursor to the beginning of the class' closing brace
            oSelection = m_TextDoc.Selection
            ' The caret lands on column 1 of iEndLine, the first line of the inserted block. The
            ' generated text begins with a line break, so that line is blank.
            oSelection.MoveToLineAndOffset(iEndLine, 1, False)
            '
            'Show cursor
            '@CR-037
            oSelection.ActivePoint.TryToShow()

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while generating the object serialization code.", ex)
        Finally
            'Close UNDO block
            m_dteMain.UndoContext.Close()
        End Try

    End Sub

    '@DotNetRole: EventHandler
    Private Sub cmdInsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsert.Click
        Dim oSuppGlobal As New CSuppGlobal

        If m_iTimes > 0 Then
            oSuppGlobal.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If
        ' Close on a modal form only ends ShowDialog after this handler returns, so the flag set
        ' below is still seen by GenerateCode. OnClosing runs inside Close and saves the position
        ' first.
        Me.Close()
        '
        'Mark form controls as OK
        m_bOK = True
    End Sub

    '@DotNetRole: EventHandler
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' The flag is also False if the form is closed with the title-bar button or Escape,
        ' because only cmdInsert_Click sets it to True.
        Me.Close()
        '
        'Mark form controls as Cancelled
        m_bOK = False
    End Sub

    '@DotNetRole: EventHandler
    Private Sub cklbFields_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cklbFields.SelectedValueChanged

        '
        'Update INSERT enabled state
        UpdateInsert()

    End Sub

    '@DotNetRole: EventHandler
    Private Sub cklbFields_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles cklbFields.ItemCheck

        '
        'Update INSERT enabled state once the new check state has been applied
        If Me.IsHandleCreated Then
            Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf UpdateInsert))
        End If

    End Sub

    ''' <summary>
    ''' Items are checked by zero-based index i - 1. An empty list gives False, which keeps Insert
    ''' disabled when the type has no fields.
    ''' </summary>
    Private Function AtLeastOneChecked() As Boolean
        On Error Resume Next
        '
        'Declares
        Dim i As Integer

        '
        'Initialize
        AtLeastOneChecked = False

        '
        'Loop through all items
        For i = 1 To cklbFields.Items.Count
            '
            'If at least one is checked, return True and get out of here
            If cklbFields.GetItemCheckState(i - 1) = CheckState.Checked Then
                Return True
            End If
        Next

        '
        'Return state
        Return AtLeastOneChecked

    End Function

    Private Sub ckbDeserialization_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbDeserialization.CheckedChanged

        '
        'Update INSERT enabled state
        UpdateInsert()

    End Sub

    Private Sub ckbSerialization_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbSerialization.CheckedChanged

        '
        'Update INSERT enabled state
        UpdateInsert()

    End Sub

    ''' <summary>
    ''' Insert needs at least one checked field and at least one of the two methods.
    ''' </summary>
    Private Sub UpdateInsert()

        '
        'Update INSERT enabled state
        cmdInsert.Enabled = (ckbSerialization.Checked Or ckbDeserialization.Checked) And AtLeastOneChecked()

    End Sub

    '@DotNetRole: EventHandler
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        '
        'Open help
        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_ObjSerialization.htm")
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    '@DotNetRole: PrivateHelper
    Private Sub LoadControlsStatus()

        '
        'Load radio option to use
        With m_oAppSettings_HKCU
            ' A missing setting defaults to 1, so every option starts checked on first use. Any
            ' non-zero stored value reads as checked.
            ckbSerialization.Checked = .GetSetting(S_REG_KEY, "Serialization", 1)
            ckbDeserialization.Checked = .GetSetting(S_REG_KEY, "Deserialization", 1)
            chkEncloseTheInsertedTextInARegion.Checked = .GetSetting(S_REG_KEY, "EncloseInRegion", 1)
            chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateXmlComments", 1)
        End With

    End Sub

    '@DotNetRole: PrivateHelper
    Private Sub SaveControlsStatus()

        '
        'Save radio option to use
        With m_oAppSettings_HKCU
            ' Values are written as 1 and 0 to match the numeric default read back in
            ' LoadControlsStatus.
            .SaveSetting(S_REG_KEY, "Serialization", IIf(ckbSerialization.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Deserialization", IIf(ckbDeserialization.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))
        End With

    End Sub

#Region " OnClosing "

    '@DotNetRole: PrivateHelper
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Stopping and dropping the timer here keeps Elapsed from writing to lblHint once the
        ' dialog is gone.
        If Not oTmrDelayedHint Is Nothing Then
            Try
                oTmrDelayedHint.Stop()
            Catch
                'No need to do anything
            End Try
            oTmrDelayedHint = Nothing
        End If
        '
        'Save best size to have this file mini-browser opened
        Try
            ' Position is saved on every close, including Cancel. A failure is ignored so closing
            ' never stops.
            m_oFormRestore.SavePosition(Me)
        Catch
            'No need to do anything
        End Try
        ' Each Init creates a new FormRestore, so dropping it here does not affect a later run.
        m_oFormRestore = Nothing
        '
        'Call Base's OnClose event
        Try
            MyBase.OnClosing(e)
        Catch
            'No need to do anything
        End Try
    End Sub

#End Region

    '**************************************************************************************
    'Help - from here on...
    '
    '@DotNetRole: EventHandler
    Private Sub cklbFields_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cklbFields.Enter
        ' On Error also covers Items.Item(0) on an empty list.
        On Error Resume Next
        lblHint.Text = sHintcklbFields
        '
        'If there is no selected item
        If cklbFields.SelectedItems.Count = 0 Then
            '
            'Select the first one
            cklbFields.SelectedItem = cklbFields.Items.Item(0)

        End If
    End Sub
    '@DotNetRole: EventHandler
    Private Sub ckbSerialization_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ckbSerialization.Enter
        lblHint.Text = sHintckbSerialization
    End Sub
    '@DotNetRole: EventHandler
    Private Sub ckbDeserialization_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ckbDeserialization.Enter
        lblHint.Text = sHintckbDeserialization
    End Sub
    '@DotNetRole: EventHandler
    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub
    '@DotNetRole: EventHandler
    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub
    '@DotNetRole: EventHandler
    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub
    '@DotNetRole: EventHandler
    Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub
    '@DotNetRole: EventHandler
    Private Sub cmdInsert_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub
    '@DotNetRole: EventHandler
    Private Sub llbAllOn_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOn.LinkClicked
        On Error Resume Next
        Dim i As Integer

        ' SetItemCheckState does not raise SelectedValueChanged, so the Insert state must be
        ' refreshed by hand.
        For i = 0 To cklbFields.Items.Count - 1
            cklbFields.SetItemCheckState(i, CheckState.Checked)
        Next

        '
        'Update INSERT enabled state
        UpdateInsert()

    End Sub
    '@DotNetRole: EventHandler
    Private Sub llbAllOn_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbAllOn.Enter
        lblHint.Text = sHintllbAllOn
    End Sub
    '@DotNetRole: EventHandler
    Private Sub llbAllOff_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOff.LinkClicked
        On Error Resume Next
        Dim i As Integer

        For i = 0 To cklbFields.Items.Count - 1
            cklbFields.SetItemCheckState(i, CheckState.Unchecked)
        Next

        '
        'Update INSERT enabled state
        UpdateInsert()

    End Sub
    '@DotNetRole: EventHandler
    Private Sub llbAllOff_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbAllOff.Enter
        lblHint.Text = sHintllbAllOff
    End Sub
    '@DotNetRole: EventHandler
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Hint texts are set here, so Enter and MouseMove handlers that run before load see empty
        ' strings.
        On Error Resume Next
        '
        'Call base's OnLoad sub
        MyBase.OnLoad(e)

        '
        'Set HTML controls' font
        Globals_Local.SetControlFont(cklbFields, m_dteMain)

        '
        'Init help vars
        SetHintVariables()

        '
        'Clear description
        ClearDescription(-1, -1)

    End Sub
    '@DotNetRole: EventHandler
    Private Sub btnStandards_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStandards.Click

        '
        'Open the "Naming Standards Manager"
        Try
            Dim oStandardsManager As New Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_DBPers, m_DBTeam, m_Workspace)
            oStandardsManager.ShowManager()
            oStandardsManager = Nothing
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try

    End Sub
    '@DotNetRole: EventHandler
    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

#Region " Hints on the form "

    Dim sHintcklbFields As String
    Dim sHintckbSerialization As String
    Dim sHintckbDeserialization As String
    Dim sHintchkGenerateComments As String
    Dim sHintchkEncloseTheInsertedTextInARegion As String
    Dim sHintcmdHelp As String
    Dim sHintcmdCancel As String
    Dim sHintcmdInsert As String
    Dim sHintllbAllOn As String
    Dim sHintllbAllOff As String
    Dim sHintbtnStandards As String

    Private Sub SetHintVariables()
        '
        'Initialize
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

#Region " MouseMove Section "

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

#End Region

#End Region

#Region " Delayed ToolTip-Alike Section "

    Private sDelayedHint As String
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' The timer is restarted only when the hint text changes. Moving around inside one control
    ''' does not postpone a hint that is already pending.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        '
        'If the show description option is off...
        If ShowDescription(X, Y) = False Then
            'Exit here
            Exit Sub
        End If

        '
        'If the provided text is different than the current delayed hint...
        If sHint <> sDelayedHint Then
            sDelayedHint = sHint

            '
            'If needed, initialize timer
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                ' This is a 500 ms delay before a hover hint replaces the label text.
                oTmrDelayedHint.Interval = 500
                ' System.Timers.Timer raises Elapsed on a pool thread by default. Setting the form
                ' as synchronizing object moves Elapsed onto the UI thread, where lblHint may be
                ' updated.
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            '
            'Start (or reset) timer
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' AutoReset is left at its default, so stopping here is what makes each hint fire once.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        '
        'Stop timer
        oTmrDelayedHint.Stop()

        '
        'Update hint control's text
        '
        'If the current delayed hint string is not empty...
        If sDelayedHint.Length > 0 Then
            'Show it
            lblHint.Text = sDelayedHint
        Else
            'Show default text
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub

#End Region

#Region " Mouse Move Section "

    Dim m_X, m_Y As Integer

    ''' <summary>
    ''' X = -1 with Y = -1 always passes. Other coordinates pass only when they differ from the last
    ''' pair seen. m_X and m_Y are shared by all controls, and each event reports coordinates
    ''' relative to its own control.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        '
        'Initialize return value as False
        ShowDescription = False
        '
        'If coordinates are -1, -1 (I.e. comming from a mouse over
        'or enter events), means that we're supposed to clear the current description
        If X = -1 And Y = -1 Then
            'Returning True here, will reset the description label to the
            'default initialization text
            ShowDescription = True
            '
            'If coordinates are != -1, -1 (i.e. this is a MouseMove event with non-(-1) coordinates),
            'compare with the last coordinates and retrn False if the coordinates
            'are the same
        Else
            '
            'If the provided coordinates equal the last coordinates...
            If m_X = X And m_Y = Y Then
                'Exit here: return False
                Exit Function
            Else
                'Remember coordinates
                m_X = X
                m_Y = Y
                '
                'Allow the sub to display the help message
                ShowDescription = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Moving over the bare form queues an empty hint. After the delay, that shows the default
    ''' text.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

#Region " Code Generators - VB "

    ''' <summary>
    ''' The generator reads CheckedItems when GetCode runs, so the output follows list order, which
    ''' follows member order. It reads types from the outer shared m_ReturnType.
    ''' </summary>
    Private Class CGenerateVBCode

        Dim mm_CodeType As CodeType
        Dim ckFields As CheckedListBox
        Dim m_SerOk As Boolean
        Dim m_DeserOk As Boolean

        Public Sub New(ByVal ctCodeType As CodeType, ByVal cklb As CheckedListBox, ByVal SerOk As Boolean, ByVal DeserOk As Boolean)
            mm_CodeType = ctCodeType
            ckFields = cklb
            m_SerOk = SerOk
            m_DeserOk = DeserOk
        End Sub

        ''' <summary>
        ''' Adding Serializable here edits the type in place before the caller inserts the body, so
        ''' this must run before the end point is read.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String

            '
            'Local declarations
            Dim sCode As String

            '
            'Is the Serializable attribute already present?
            '
            'If the type isn't serializable...
            If Globals_Local.TypeHasAttribute(mm_CodeType, "Serializable") = False Then
                'If the code type does not have the 'Serializable' attribute
                'Added it to the class.
                Globals_Local.AddAttributeVB(mm_CodeType, "Serializable")
            End If

            '
            'The body of the class will be formed by both methods
            sCode = GetSerializationCode(GenerateXmlComments) & GetDeserializationCode(GenerateXmlComments)

            '
            'Enclose generated code in a #region / #end region block
            If EncloseInRegion Then
                ' Visual Basic regions get no indent string, and SmartFormat indents them later.
                sCode = Globals_Local.ApplyRegion(sCode, "Object serialization/deserialization", Globals.ELanguageType.eltVBasic, "")
            End If

            '
            'Return
            Return sCode & System.Environment.NewLine

        End Function

        ''' <summary>
        ''' IIf evaluates both of its arguments, so both comment builders run even though only one
        ''' result is used.
        ''' </summary>
        Private Function GetSerializationCode(ByVal GenerateXmlComments As Boolean) As String
            '
            'Init return
            GetSerializationCode = ""
            '
            'If the user wants to generate it
            If m_SerOk = True Then

                '
                'Declares
                Dim i As Integer
                Dim sContent As String

                '
                'Loop through field list and add value entries
                sContent = ""
                sContent = ""
                For i = 0 To ckFields.CheckedItems.Count - 1
                    ' For a checked field m_Count this yields: info.AddValue("m_Count", m_Count).
                    ' The key is the field name, the same name the deserialization constructor
                    ' reads back, so the two sides must keep using identical names.
                    sContent = sContent & _
                        "info.AddValue(""" & _
                        ckFields.CheckedItems.Item(i).ToString & _
                        """, " & _
                        ckFields.CheckedItems.Item(i).ToString & _
                        ")" & _
                        System.Environment.NewLine
                Next

                '
                'Build code
                GetSerializationCode = _
                System.Environment.NewLine & _
                CStr(IIf(GenerateXmlComments, Globals.Utils.GetXmlComment(S_SER_XML, "", True), Globals.Utils.GetStdComment(S_SER_XML, True))) & _
                "Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _" & System.Environment.NewLine & _
                "                         ByVal context as System.Runtime.Serialization.StreamingContext) _" & System.Environment.NewLine & _
                "       Implements System.Runtime.Serialization.ISerializable.GetObjectData" & System.Environment.NewLine & _
                System.Environment.NewLine & _
                sContent & _
                System.Environment.NewLine & _
                "End Sub" & _
                System.Environment.NewLine
            End If
        End Function

        Private Function GetDeserializationCode(ByVal GenerateXmlComments As Boolean) As String
            '
            'Init return
            GetDeserializationCode = ""
            '
            'If the user wants to generate it
            If m_DeserOk = True Then
                '
                'Declares
                Dim i As Integer
                Dim sContent As String
                Dim sPreModifier As String
                Dim sFieldName As String
                Dim sReturnType As String

                '
                'Loop through field list and add value entries
                sPreModifier = ""
                sContent = ""
                sContent = ""
                For i = 0 To ckFields.CheckedItems.Count - 1
                    '
                    'Initialize
                    sFieldName = ""
                    sReturnType = ""

                    '
                    'Assign
                    sFieldName = CStr(ckFields.CheckedItems.Item(i))
                    ' For a field m_Count whose stored type string is Integer, this line yields:
                    ' m_Count = CType(Info.GetValue("m_Count", GetType(Integer)), Integer).
                    sReturnType = CStr(m_ReturnType.Item(sFieldName))

                    '
                    'Body
                    sContent = sContent & _
                        sFieldName & " = CType(Info.GetValue(""" & sFieldName & """, GetType(" & sReturnType & ")), " & _
                            sReturnType & _
                        ")" & _
                        System.Environment.NewLine
                Next

                '
                'Definer
                If mm_CodeType.Kind = EnvDTE.vsCMElement.vsCMElementClass Then
                    ' Classes get a Protected constructor so derived types can chain to it.
                    ' Structures cannot have Protected members, so they get Public. Any other kind
                    ' gets no modifier.
                    sPreModifier = "Protected "
                ElseIf mm_CodeType.Kind = EnvDTE.vsCMElement.vsCMElementStruct Then
                    sPreModifier = "Public "
                End If

                '
                'Code
                GetDeserializationCode = _
                System.Environment.NewLine & _
                CStr(IIf(GenerateXmlComments, Globals.Utils.GetXmlComment(S_DESER_XML, "", True), Globals.Utils.GetStdComment(S_DESER_XML, True))) & _
                sPreModifier & "Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _" & System.Environment.NewLine & _
                "                  ByVal context as System.Runtime.Serialization.StreamingContext)" & System.Environment.NewLine & _
                System.Environment.NewLine & _
                sContent & System.Environment.NewLine & _
                "End Sub" & System.Environment.NewLine

            End If

        End Function

    End Class

#End Region

#Region " Code Generators - C# "

    Private Class CGenerateCSCode

        Dim mm_CodeType As CodeType
        Dim ckFields As CheckedListBox
        Dim m_SerOk As Boolean
        Dim m_DeserOk As Boolean

        ''' <summary>
        ''' The indent is only passed to ApplyRegion. The method bodies are left unindented for
        ''' SmartFormat to fix.
        ''' </summary>
        Dim sCSIndent As String
        Public Sub New(ByVal ctCodeType As CodeType, ByVal cklb As CheckedListBox, ByVal SerOk As Boolean, ByVal DeserOk As Boolean, ByVal CSIndent As String)
            sCSIndent = ""

            mm_CodeType = ctCodeType
            ckFields = cklb
            m_SerOk = SerOk
            m_DeserOk = DeserOk

            sCSIndent = CSIndent
        End Sub

        ''' <summary>
        ''' Unlike the Visual Basic generator, this builds the text first and only then adds the
        ''' attribute and the interface to the type. Both are added even when neither method was
        ''' requested.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String

            '
            'Local declaration
            Dim sCode As String

            '
            'The body of the class will be formed by both methods
            sCode = GetSerializationCode(GenerateXmlComments) & GetDeserializationCode(GenerateXmlComments)

            '
            'Enclose generated code in a #region / #end region block
            If EncloseInRegion Then
                sCode = Globals_Local.ApplyRegion(sCode, "Object serialization/deserialization", Globals.ELanguageType.eltCSharp, sCSIndent)
            End If

            '
            'If the type does not have the 'Serializable', add it
            'to the class.
            If Globals_Local.TypeHasAttribute(mm_CodeType, "Serializable") = False Then
                Globals_Local.AddAttributeCS(mm_CodeType, "Serializable")
            End If

            '
            'Same as above, but here we test for the inclusion of the "ISerializable" interface
            If m_SerOk AndAlso Globals_Local.TypeHasInterface(mm_CodeType, "ISerializable", True, True) = False Then
                'The interface is coded with the fullname because otherwise we're going to have
                'IntelliSense showing an infinite list of options for the interface.
                'This is a bug in IntelliSense that cannot be avoided for C# code.
                'The C# IntelliSense is not getting everything from the project's References.
                'But we should not worry about it, because the code will compile.
                Globals_Local.AddInterfaceCS(mm_CodeType, "System.Runtime.Serialization.ISerializable", True, True)
            End If

            '
            'Return
            Return sCode & System.Environment.NewLine

        End Function

        ''' <summary>
        ''' The method is emitted as an explicit interface implementation. It therefore has no
        ''' access modifier and can only be called through ISerializable.
        ''' </summary>
        Private Function GetSerializationCode(ByVal GenerateXmlComments As Boolean) As String
            '
            'Init return
            GetSerializationCode = ""
            '
            'If the user wants to generate it
            If m_SerOk = True Then

                '
                'Declares
                Dim i As Integer
                Dim sContent As String

                '
                'Loop through field list and add value entries
                sContent = ""
                sContent = ""
                For i = 0 To ckFields.CheckedItems.Count - 1
                    sContent = sContent & _
                        "info.AddValue(""" & _
                        ckFields.CheckedItems.Item(i).ToString & _
                        """, " & _
                        ckFields.CheckedItems.Item(i).ToString & _
                        ");" & _
                        System.Environment.NewLine
                Next

                '
                'Build code
                GetSerializationCode = _
                    System.Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, Globals.Utils.GetXmlComment(S_SER_XML, "", False), Globals.Utils.GetStdComment(S_SER_XML, False))) & _
                    "void System.Runtime.Serialization.ISerializable.GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)" & _
                    System.Environment.NewLine & _
                    "{" & _
                    System.Environment.NewLine & _
                    sContent & _
                    "}" & _
                System.Environment.NewLine
            End If
        End Function

        Private Function GetDeserializationCode(ByVal GenerateXmlComments As Boolean) As String
            '
            'Init return
            GetDeserializationCode = ""
            '
            'If the user wants to generate it
            If m_DeserOk = True Then

                '
                'Declares
                Dim i As Integer
                Dim sContent As String
                Dim sPreModifier As String
                Dim sFieldName As String
                Dim sReturnType As String

                '
                'Loop through field list and add value entries
                sPreModifier = ""
                sContent = ""
                sContent = ""
                For i = 0 To ckFields.CheckedItems.Count - 1
                    '
                    'Initialize
                    sFieldName = ""
                    sReturnType = ""

                    '
                    'Assign
                    sFieldName = CStr(ckFields.CheckedItems.Item(i))
                    sReturnType = CStr(m_ReturnType.Item(sFieldName))

                    '
                    'Body
                    sContent = sContent & _
                        sFieldName & " = (" & sReturnType & ") info.GetValue(""" & sFieldName & """, typeof(" & sReturnType & "));" & _
                        System.Environment.NewLine
                Next

                '
                'Definer
                If mm_CodeType.Kind = EnvDTE.vsCMElement.vsCMElementClass Then
                    sPreModifier = "protected "
                ElseIf mm_CodeType.Kind = EnvDTE.vsCMElement.vsCMElementStruct Then
                    sPreModifier = "public "
                End If

                '
                'Code
                GetDeserializationCode = _
                    System.Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, Globals.Utils.GetXmlComment(S_DESER_XML, "", False), Globals.Utils.GetStdComment(S_DESER_XML, False))) & _
                    sPreModifier & mm_CodeType.Name & "(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)" & System.Environment.NewLine & _
                    "{" & System.Environment.NewLine & _
                        sContent & _
                    "}" & System.Environment.NewLine

            End If

        End Function

    End Class

#End Region

End Class
