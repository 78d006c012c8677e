' Implements a code-builder dialog and the Visual Basic generator it drives. When the form closes,
' it saves the user's choices to per-user settings. It keeps the validation-method check boxes
' enabled only while validation is on. Each control has a hint text, shown immediately on focus,
' or 500 ms after the pointer brings a new text, through one shared System.Timers.Timer. The
' nested CGenerateVBCode takes all its options once in its constructor. GetCode then joins the
' text returned by its private builder methods into one class, optionally wrapped in a region and,
' for a new file, in Imports and Namespace lines.
Option Strict On
Option Explicit On

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Standards


#Region "Class's declarations"
Partial Friend Class StronglyTypedCollection
    Inherits System.Windows.Forms.Form

#Region "Class level declarations:"

#End Region

#Region "Saves user settings:"
    ''' <summary>
    ''' Saves the dialog's current choices to the per-user settings object under S_REG_KEY, so a
    ''' later session can read them back; OnClosing calls it. Because of On Error Resume Next, a
    ''' failing SaveSetting call skips only that one value and the rest are still written.
    ''' </summary>
    Private Sub SaveUserSettings()
        On Error Resume Next

        Dim oSettings As CyvaTor.CAppSettings = m_oAppSettings_HKCU

        ' The modifier index goes under a language-specific key, so a Visual Basic choice and a C#
        ' choice are kept apart; any other language value saves no modifier at all.
        Select Case m_eLanguageType
            Case ELanguageType.eltVBasic
                oSettings.SaveSetting(S_REG_KEY, "VBModifier", CObj(cmbModifiers.SelectedIndex))
            Case ELanguageType.eltCSharp
                oSettings.SaveSetting(S_REG_KEY, "CSModifier", CObj(cmbModifiers.SelectedIndex))
        End Select

        ' Check boxes are stored as 1 or 0 rather than as Boolean; IIf returns Object, which is
        ' the same kind of value SaveSetting receives for the boxed SelectedIndex entries.
        oSettings.SaveSetting(S_REG_KEY, "NestedEnumerator", IIf(chkNestedEnumerator.Checked, 1, 0))
        oSettings.SaveSetting(S_REG_KEY, "ImplementValidation", IIf(chkImplementValidations.Checked, 1, 0))
        oSettings.SaveSetting(S_REG_KEY, "ImplementOnSet", IIf(chkOnSet.Checked, 1, 0))
        oSettings.SaveSetting(S_REG_KEY, "ImplementOnInsert", IIf(chkOnInsert.Checked, 1, 0))
        oSettings.SaveSetting(S_REG_KEY, "ImplementOnRemove", IIf(chkOnRemove.Checked, 1, 0))
        oSettings.SaveSetting(S_REG_KEY, "ImplementOnClear", IIf(chkOnClear.Checked, 1, 0))
        oSettings.SaveSetting(S_REG_KEY, "ImplementOnValidate", IIf(chkOnValidate.Checked, 1, 0))
        oSettings.SaveSetting(S_REG_KEY, "ImplementOnGet", IIf(chkOnGet.Checked, 1, 0))
        oSettings.SaveSetting(S_REG_KEY, "Serializable", IIf(chkSerializable.Checked, 1, 0))
        oSettings.SaveSetting(S_REG_KEY, "GenerateComments", IIf(chkGenerateComments.Checked, 1, 0))
        oSettings.SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
        ' The combo's index is stored, not its text, so reordering the cmbBaseClass items would
        ' change what an already saved value means.
        oSettings.SaveSetting(S_REG_KEY, "BaseClass", CObj(cmbBaseClass.SelectedIndex))
        oSettings.SaveSetting(S_REG_KEY, "CodeInNewFile", IIf(chkNewFile.Checked, 1, 0))

        oSettings = Nothing

    End Sub
#End Region

#Region "Enables the validation options:"
    ''' <summary>
    ''' Makes the per-method validation boxes usable only while chkImplementValidations is checked;
    ''' only Enabled changes, and their Checked state is left as it was.
    ''' </summary>
    Private Sub CheckValidations()
        On Error Resume Next

        chkOnSet.Enabled = chkImplementValidations.Checked
        chkOnInsert.Enabled = chkImplementValidations.Checked
        chkOnRemove.Enabled = chkImplementValidations.Checked
        chkOnClear.Enabled = chkImplementValidations.Checked
        chkOnValidate.Enabled = chkImplementValidations.Checked
        ' chkOnGet has an extra condition: it is enabled only while the second entry of
        ' cmbBaseClass (index 1) is selected. cmbBaseClass_SelectedIndexChanged applies the same
        ' rule, so both lines must change together.
        chkOnGet.Enabled = chkImplementValidations.Checked And cmbBaseClass.SelectedIndex = 1

    End Sub
#End Region

#Region "Focused textbox's text selection"
    ''' <summary>
    ''' Shows this field's hint at once, with no timer, and preselects the editable part of the name
    ''' so that typing replaces it while the proposed suffix stays.
    ''' </summary>
    Private Sub txtCollectionName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCollectionName.Enter
        lblHint.Text = sHinttxtCollectionName

        With txtCollectionName
            If .Text.Length > 0 Then
                ' Text shorter than the suffix cannot end with it, and Substring would get a
                ' negative start index, so the whole text is selected instead.
                If .Text.Length < S_SUFFIX.Length Then
                    .SelectionStart = 0
                    .SelectionLength = .Text.Length
                Else
                    ' When the text ends with S_SUFFIX, only the part before it is selected. For
                    ' example, a 15-character name ending in a 10-character suffix gets
                    ' SelectionLength 5, leaving the suffix in place. The comparison is
                    ' case-sensitive, so an ending in different case selects everything.
                    If .Text.Substring(.Text.Length - S_SUFFIX.Length, S_SUFFIX.Length).Equals(S_SUFFIX) Then
                        .SelectionStart = 0
                        .SelectionLength = .Text.Length - S_SUFFIX.Length
                    Else
                        .SelectionStart = 0
                        .SelectionLength = .Text.Length
                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Selects the whole base name on entry so typing replaces it; an empty box gets no selection.
    ''' </summary>
    Private Sub txtBaseName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBaseName.Enter
        lblHint.Text = sHinttxtBaseName

        With txtBaseName
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With

    End Sub
#End Region

#Region "Load event:"
    ''' <summary>
    ''' MyBase.OnLoad raises the Load event, so StronglyTypedCollection_Load restores the window
    ''' position before the hint strings are set. SetHintVariables runs next. Then
    ''' ClearDescription(-1, -1) queues the default hint, since the -1 pair always passes
    ''' ShowDescription.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next

        MyBase.OnLoad(e)

        '--- Sets the hint variables' content:
        SetHintVariables()

        '--- Clears the description:
        ClearDescription(-1, -1)

    End Sub
#End Region

#Region "ClosingDown event:"
    ''' <summary>
    ''' Tears the form down on closing; each step has its own guard, so one failure does not skip
    ''' the rest. The timer is stopped and released first, so its Elapsed handler cannot write to
    ''' lblHint while the form goes away.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        '-- Stops the delayed hint timer:
        If Not (oTmrDelayedHint Is Nothing) Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try
            oTmrDelayedHint = Nothing
        End If

        '--- Saves user click preferences on exit:
        Try
            ' Settings and position are written before MyBase.OnClosing raises the Closing event,
            ' so they are saved even if a Closing handler then sets e.Cancel.
            SaveUserSettings()
        Catch ex As Exception
            'no worries
        End Try


        Try
            m_oFormRestore.SavePosition(Me)
        Catch ex As Exception
            'no worries
        End Try

        ' Released unconditionally; any later use of m_oFormRestore in this form needs it created
        ' again, as StronglyTypedCollection_Load does.
        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch ex As Exception
            'no worries
        End Try

    End Sub
#End Region

#Region "'BaseClass' SelectedIndexChanged event"
    ''' <summary>
    ''' Applies the chkOnGet rule from CheckValidations again when the base class changes, without
    ''' touching the other validation boxes.
    ''' </summary>
    Private Sub cmbBaseClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBaseClass.SelectedIndexChanged
        On Error Resume Next

        chkOnGet.Enabled = chkImplementValidations.Checked And cmbBaseClass.SelectedIndex = 1

    End Sub
#End Region

#Region "'btnStandards' Click event"
    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try
            ' The manager gets the same host, add-in, settings, database and workspace objects
            ' this form holds. Any exception while building or showing it goes to
            ' Utils.ExceptionMessage instead of leaving the click handler.
            With New Standards.StandardsManager(m_DteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_Workspace)
                .ShowManager()
            End With

        Catch ex As Exception
            Call Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try

    End Sub
#End Region

#Region "oTmrDelayedHint:"
    ''' <summary>
    ''' Declared WithEvents so that oTmrDelayedHint_Elapsed is wired through Handles. It starts as
    ''' Nothing, SetDelayedHint creates it on first use, and OnClosing clears it again.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
#End Region

#Region "Focus events:"
    ''' <summary>
    ''' Focus handlers set lblHint directly with no delay, unlike the mouse-move handlers, which go
    ''' through the timer.
    ''' </summary>
    Private Sub cmbModifiers_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbModifiers.Enter
        lblHint.Text = sHintcmbModifiers
    End Sub

    Private Sub cmbBaseClass_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBaseClass.Enter
        lblHint.Text = sHintcmbBaseClass
    End Sub

    Private Sub chkNestedEnumerator_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNestedEnumerator.Enter
        lblHint.Text = sHintchkNestedEnumerator
    End Sub

    Private Sub chkImplementValidations_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkImplementValidations.Enter
        lblHint.Text = sHintchkImplementValidations
    End Sub

    ''' <summary>
    ''' One handler serves all six validation-method check boxes, which share a single hint text.
    ''' </summary>
    Private Sub chkOnValidationMethods_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOnSet.Enter, _
    chkOnInsert.Enter, chkOnRemove.Enter, chkOnClear.Enter, chkOnValidate.Enter, chkOnGet.Enter
        lblHint.Text = sHintchkOnValidationMethods
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    Private Sub chkSerializable_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSerializable.Enter
        lblHint.Text = sHintchkSerializable
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdClose_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Enter
        lblHint.Text = sHintcmdClose
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdInsert_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub

#End Region

#Region "Sets the hint variables' content:"
    ''' <summary>
    ''' Fills the hint strings that the Enter and MouseMove handlers use. OnLoad calls it, so before
    ''' that point those strings hold whatever the fields were initialised with.
    ''' </summary>
    Private Sub SetHintVariables()

        sHinttxtCollectionName = _
        "Enter here a valid name for the collection class or use the generated name " & _
        "(the 'Collection' suffix is proposed by CodeSMART)."

        sHinttxtBaseName = _
        "Enter here the type name of the new collection item " & _
        "(the type item's existence is not required at this point)."

        sHintcmbModifiers = _
        "Select an appropriate modifier for the new strongly typed collection class."

        sHintcmbBaseClass = _
        "Select the strongly type collection's base, that is, it can be collection-based " & _
        "(a.k.a. indexed list) or dictionary-based (a.k.a. item-key pair list)."

        sHintchkNestedEnumerator = _
        "Check this option to include the enumerator class within the new collection class."

        sHintchkImplementValidations = _
        "Check this option to additionally override base class methods " & _
        "used in validation operations."

        sHintchkOnValidationMethods = _
        "Check to implement the corresponding overridable validation method."

        sHintchkSerializable = _
        "Check this option to add the 'Serializable' attribute to the collection class " & _
        "(makes possible collection serialization)."

        sHintchkGenerateComments = _
        "Check this option if you want to also have XML descriptive comments generated by CodeSMART."

        sHintchkEncloseTheInsertedTextInARegion = _
        "Check this option to enclose the generated code in a region."

        sHintcmdClose = _
        "Click to cancel changes and close this dialog."

        sHintcmdHelp = _
        "Click to open this subsystem's online documentation."

        sHintcmdInsert = _
        "Click to close this dialog and insert the generated code into the active document window."

        sHintbtnStandards = _
        "Click to review the current naming standards used when generating the code."

        sHintchkNew = _
        "Check this option if you want to add the generated code into a new file with the same name as the collection name."

    End Sub
#End Region

#Region "Mouse move events:"
    ''' <summary>
    ''' Mouse-move handlers pass the pointer position relative to the control. SetDelayedHint
    ''' ignores repeated moves at the same coordinates and restarts the timer only when the hint
    ''' text changes.
    ''' </summary>
    Private Sub txtCollectionName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCollectionName.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtCollectionName)
    End Sub

    Private Sub txtBaseName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtBaseName.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtBaseName)
    End Sub

    Private Sub cmbModifiers_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbModifiers.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbModifiers)
    End Sub

    Private Sub cmbBaseClass_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbBaseClass.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbBaseClass)
    End Sub

    Private Sub chkNestedEnumerator_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkNestedEnumerator.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkNestedEnumerator)
    End Sub

    Private Sub chkImplementValidations_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkImplementValidations.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkImplementValidations)
    End Sub

    Private Sub chkOnValidationMethods_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkOnSet.MouseMove, _
    chkOnInsert.MouseMove, chkOnRemove.MouseMove, chkOnClear.MouseMove, chkOnValidate.MouseMove, chkOnGet.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkOnValidationMethods)
    End Sub

    Private Sub chkSerializable_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSerializable.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkSerializable)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdClose_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdClose.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdClose)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdInsert)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub
#End Region

#Region "Sets the delayed hint for the control passed as parameter:"
    ''' <summary>
    ''' Sends the default hint text through SetDelayedHint. OnLoad calls it with -1, -1, and
    ''' Me_MouseMove calls it with real coordinates when the pointer is over the form itself.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Debounces hint changes: the timer updates the label 500 ms after the requested text last
    ''' changed, not on each mouse move. Leaving out sHint selects the default message.
    ''' </summary>
    Private Overloads Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, _
    Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")

        ' A repeated MouseMove event at the same point stops here, so the timer is not restarted.
        If Not ShowDescription(X, Y) Then Exit Sub

        ' Only a new text restarts the countdown, so moving within the same control keeps the
        ' pending or shown hint. A text of "" is remembered, but the Elapsed handler later shows
        ' the default message for it.
        If Not sHint = sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' SynchronizingObject makes the Timers.Timer raise Elapsed on the form's UI
                ' thread, which the handler needs because it writes to lblHint.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start restarts the 500 ms interval from zero, so quickly sweeping across
            ' several controls shows only the last control's hint.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' A System.Timers.Timer repeats by default, so the handler stops it to make each countdown
    ''' fire only once.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        oTmrDelayedHint.Stop()

        ' An empty pending text falls back to the default message.
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub
#End Region

#Region "Returns whether to show the description in the UI:"
    ''' <summary>
    ''' Decides whether a hint request goes ahead. The pair -1, -1 always passes and is not
    ''' recorded; any other pair passes only when it differs from the last recorded pair, and it
    ''' then becomes the recorded one. Coordinates are control-relative, so the same point on two
    ''' different controls counts as a repeat: (10, 5) on one box and then (10, 5) on the next
    ''' returns False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If X = -1 And Y = -1 Then
            Return True
        Else
            If m_LastX = X And m_LastY = Y Then
                Return False
            Else
                m_LastX = X
                m_LastY = Y
                Return True
            End If
        End If

    End Function
#End Region

#Region "Load event:"
    ''' <summary>
    ''' Creates the position helper and restores the form's saved placement; OnClosing uses the same
    ''' object to save it.
    ''' </summary>
    Private Sub StronglyTypedCollection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_DteMain)
        m_oFormRestore.GetPosition(Me)

    End Sub
#End Region

#Region "MouseMove event:"
    ''' <summary>
    ''' Moving over the form background, outside any control, resets the hint to the default
    ''' message.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Call ClearDescription(e.X, e.Y)
    End Sub
#End Region

#Region "'chkNew' Focus events:"
    ''' <summary>
    ''' chkNewFile uses the sHintchkNew text set in SetHintVariables, both on focus and on mouse
    ''' move.
    ''' </summary>
    Private Sub chkNewFile_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNewFile.Enter
        lblHint.Text = sHintchkNew
    End Sub


    Private Sub chkNewFile_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkNewFile.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkNew)
    End Sub
#End Region

End Class
#End Region

#Region "'CGenerateVBCode' class:"
#Region " Class level description: "
    ' ****  CodeSMART - Strongly Typed Collection Builder  	  
    ' ****  Code Generator for VB.NET 
#End Region
    Partial Class StronglyTypedCollection

#Region " Class level declarations: "

        Partial Private Class CGenerateVBCode

#Region "Declarations:"
            ''' <summary>
            ''' These fields hold the options captured from the dialog; their initialisers are only
            ''' defaults, since the constructor assigns every one of them.
            ''' </summary>
            Private m_oStdNames As AxCsNamingStandardsNet2K5.CNameBuilder
            Private m_BaseName As String = ""
            Private m_CollectionName As String = ""
            Private m_CollectionModifier As String = ""
            ''' <summary>
            ''' The constructor compares this as an exact string to choose between collection-based
            ''' and dictionary-based output.
            ''' </summary>
            Private m_InheritsBase As String = "System.Collections.CollectionBase"
            Private m_GenerateEnumAsNested As Boolean = True
            Private m_AddValidation As Boolean = False
            Private m_OnSet As Boolean = False
            Private m_OnInsert As Boolean = False
            Private m_OnRemove As Boolean = False
            Private m_OnClear As Boolean = False
            Private m_OnValidate As Boolean = False
            Private m_OnGet As Boolean = False
            Private m_GenerateXMLComments As Boolean = True
            Private m_EncloseInRegion As Boolean = True
            Private m_Serializable As Boolean = True
            Private m_ListName As String = ""
            Private m_EnumeratorClassName As String = ""
            Private m_CodeInNewFile As Boolean = False
            Private m_NamespaceName As String = ""
            Private m_bCollectionBased As Boolean = True
#End Region

#Region "Object constructor:"
            ''' <summary>
            ''' Copies every option into fields and derives two more values from them. In this
            ''' signature the OnClear argument comes before OnRemove, so callers must pass them in
            ''' that order.
            ''' </summary>
            Public Sub New(ByVal StdNamesObject As AxCsNamingStandardsNet2K5.CNameBuilder, _
            ByVal BaseName As String, ByVal CollectionName As String, ByVal CollectionModifier As String, _
            ByVal InheritsBase As String, ByVal GenerateEnumAsNested As Boolean, ByVal AddValidation As Boolean, _
            ByVal OnSet As Boolean, ByVal OnInsert As Boolean, ByVal OnClear As Boolean, _
            ByVal OnRemove As Boolean, ByVal OnValidate As Boolean, ByVal OnGet As Boolean, _
            ByVal GenerateXMLComments As Boolean, ByVal EncloseInRegion As Boolean, ByVal Serializable As Boolean, _
            ByVal ListName As String, ByVal CodeInNewFile As Boolean, ByVal NamespaceName As String)

                m_oStdNames = StdNamesObject

                m_BaseName = BaseName
                m_CollectionName = CollectionName
                m_CollectionModifier = CollectionModifier
                m_InheritsBase = InheritsBase
                m_GenerateEnumAsNested = GenerateEnumAsNested
                m_AddValidation = AddValidation
                m_OnSet = OnSet
                m_OnInsert = OnInsert
                m_OnClear = OnClear
                m_OnRemove = OnRemove
                m_OnValidate = OnValidate
                m_OnGet = OnGet
                m_GenerateXMLComments = GenerateXMLComments
                m_EncloseInRegion = EncloseInRegion
                m_Serializable = Serializable
                m_ListName = ListName
                m_CodeInNewFile = CodeInNewFile
                m_NamespaceName = NamespaceName

                ' For example, BaseName "Order" gives "OrderEnumerator".
                m_EnumeratorClassName = m_BaseName & "Enumerator"
                ' True only for an exact, case-sensitive match with
                ' "System.Collections.CollectionBase"; any other base string selects the
                ' dictionary form of AddRange.
                m_bCollectionBased = m_InheritsBase = "System.Collections.CollectionBase"

            End Sub
#End Region

#Region "GetCode:"
            ''' <summary>
            ''' Builds the complete VB source as one string by joining the fragment methods in a
            ''' fixed order, then optionally wraps it in a region and in file-level Imports and
            ''' Namespace lines. The result starts with a newline.
            ''' </summary>
            Public Function GetCode() As String
                Dim sRetVal As String = Environment.NewLine

#Region "Core code:"
                ' The XML comment and the attribute are written before the Class line so that they
                ' apply to the class.
                If m_GenerateXMLComments Then
                    sRetVal &= GetXMLComment("A collection that stores '" & m_BaseName & "' objects.")
                End If

                If m_Serializable Then
                    ' The trailing " _" is a line continuation, so the attribute and the Class
                    ' line form one statement.
                    sRetVal &= "<Serializable()> _" & Environment.NewLine
                End If

                ' The fragment order here is the member order of the emitted class;
                ' ImplementedProperties gets no newline after it, so its own text must end with
                ' one. IIf evaluates both arguments, so EnumeratorClass() runs twice whatever
                ' m_GenerateEnumAsNested is, and only the chosen text is kept: before End Class
                ' when nested, otherwise after it at the outer level.
                sRetVal &= _
                m_CollectionModifier & " Class " & m_CollectionName & Environment.NewLine & _
                "Inherits " & m_InheritsBase & Environment.NewLine & Environment.NewLine & _
                StdConstructor_Simple() & Environment.NewLine & _
                StdConstructor_Collection() & Environment.NewLine & _
                AddRange_Collection() & Environment.NewLine & _
                StdConstructor_Array() & System.Environment.NewLine & _
                AddRange_Array() & Environment.NewLine & _
                ParameterfullProperty() & Environment.NewLine & _
                ImplementedProperties() & _
                RegularMethods() & Environment.NewLine & _
                OverridenMethods() & Environment.NewLine & _
                EnumeratorMethod() & Environment.NewLine & _
                IIf(m_GenerateEnumAsNested, _
                EnumeratorClass() & Environment.NewLine & "End Class" & Environment.NewLine, "End Class" & Environment.NewLine & _
                Environment.NewLine & EnumeratorClass() & Environment.NewLine).ToString()
#End Region

#Region "Encloses it in a region:"
                If m_EncloseInRegion Then
                    ' ApplyRegion receives text that already holds the whole class; either branch
                    ' ends the result with one extra newline.
                    sRetVal = Globals_Local.ApplyRegion(sRetVal, "'" & m_CollectionName & "' strongly typed collection class", ELanguageType.eltVBasic, "") & Environment.NewLine
                Else
                    sRetVal &= Environment.NewLine
                End If
#End Region

#Region "Creates a new file:"
                If m_CodeInNewFile Then
                    ' A namespace is added only for a non-empty name. For example, "Tools" gives
                    ' Imports System, a blank line, Namespace Tools, the code, then End Namespace
                    ' with no trailing newline.
                    If m_NamespaceName.Length > 0 Then
                        'WithNamespace candidate:
                        sRetVal = "Imports System" & Environment.NewLine & Environment.NewLine & _
                        "Namespace " & m_NamespaceName & Environment.NewLine & _
                        sRetVal & Environment.NewLine & _
                        "End Namespace"
                    Else
                        'WithoutNamespace candidate:
                        sRetVal = "Imports System" & Environment.NewLine & Environment.NewLine & _
                        sRetVal
                    End If

                End If
#End Region

                Return sRetVal

            End Function
#End Region

#Region "Private methods:"

#Region "StdConstructor_Simple:"
            ''' <summary>
            ''' Emits a parameterless constructor that only calls MyBase.New().
            ''' </summary>
            Private Function StdConstructor_Simple() As String
                Dim sRetVal As String = ""

                If m_GenerateXMLComments Then
                    sRetVal = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "'.")
                End If

                sRetVal = _
                sRetVal & _
                "Public Sub New()" & _
                Environment.NewLine & _
                "    MyBase.New()" & _
                Environment.NewLine & _
                "End Sub" & _
                Environment.NewLine

                Return sRetVal

            End Function
#End Region

#Region "StdConstructor_Collection:"
            ''' <summary>
            ''' Emits a copy constructor whose body calls the AddRange overload built by
            ''' AddRange_Collection, so the parameter type and method name in both must stay
            ''' matched.
            ''' </summary>
            Private Function StdConstructor_Collection() As String
                Dim sRetVal As String = ""
                Dim sSC_Param As String = ""

                If m_GenerateXMLComments Then
                    sRetVal = GetXMLComment("Initializes a new instance of '" & m_CollectionName & _
                    "' based on an already existing instance.")
                End If

#Region "Gets variables' names based on standards:"
                ' The parameter name is fixed text here, the same one AddRange_Collection uses.
                sSC_Param = "sourceCollection"
#End Region

#Region "Builds the code:"
                sRetVal = sRetVal & _
                "Public Sub New(ByVal " & sSC_Param & " As " & m_CollectionName & ")" & Environment.NewLine & _
                "    MyBase.New()" & Environment.NewLine & _
                "    Me.AddRange(" & sSC_Param & ")" & Environment.NewLine & _
                "End Sub" & Environment.NewLine

                Return sRetVal
#End Region

            End Function
#End Region

#Region "AddRange_Collection:"
            ''' <summary>
            ''' Emits AddRange taking another instance of the generated class, in one of two shapes
            ''' chosen by m_bCollectionBased.
            ''' </summary>
            Private Function AddRange_Collection() As String
                Dim sRetVal As String = ""
                Dim sAR_Param As String = ""
                Dim sAR_Counter As String = ""
                Dim sAR_LocalKeys As String = ""
                Dim sAR_LocalValues As String = ""

                If m_GenerateXMLComments Then
                    sRetVal = GetXMLComment("Adds the contents of another '" & m_CollectionName & "' at the end of this instance.")
                End If

#Region "Gets variables' names based on standards:"
                sAR_Param = "sourceCollection"
                sAR_Counter = "counter"
#End Region

#Region "Builds the code:"
                If m_bCollectionBased Then
                    ' Collection-based: copies items by index from 0 to Count - 1 through the
                    ' default property and Me.Add.
                    sRetVal = sRetVal & _
                    "Public Overloads Sub AddRange(ByVal " & sAR_Param & " As " & m_CollectionName & ")" & Environment.NewLine & _
                    "    Dim " & sAR_Counter & " As Integer = 0" & Environment.NewLine & _
                    "    Do While (" & sAR_Counter & " < " & sAR_Param & ".Count)" & Environment.NewLine & _
                    "        Me.Add(" & sAR_Param & "(" & sAR_Counter & "))" & Environment.NewLine & _
                    "        " & sAR_Counter & " = " & sAR_Counter & " + 1" & Environment.NewLine & _
                    "    Loop" & Environment.NewLine & _
                    "End Sub" & Environment.NewLine
                Else
                    ' Dictionary-based: the keys and values are first copied into two arrays, then
                    ' added pair by pair from the same positions.
                    sAR_LocalKeys = "localKeys"
                    sAR_LocalValues = "localValues"

                    ' VB array bounds are upper bounds, so Count - 1 gives Count slots. A source
                    ' with 3 entries gets indexes 0 to 2; an empty source gets bound -1, a
                    ' zero-length array, and the loop does not run. The generated Me.Add(key,
                    ' value) call needs the emitted class to provide that overload.
                    sRetVal = sRetVal & _
                    "Public Overloads Sub AddRange(ByVal " & sAR_Param & " As " & m_CollectionName & ")" & Environment.NewLine & _
                    "    Dim " & sAR_Counter & " As Integer = 0" & Environment.NewLine & _
                    "    Dim " & sAR_LocalKeys & "(" & sAR_Param & ".Count - 1) As Object" & Environment.NewLine & _
                    "    Dim " & sAR_LocalValues & "(" & sAR_Param & ".Count - 1) As " & m_BaseName & Environment.NewLine & _
                    System.Environment.NewLine & _
                    "    " & sAR_Param & ".Keys.CopyTo(" & sAR_LocalKeys & ", 0)" & Environment.NewLine & _
                    "    " & sAR_Param & ".Values.CopyTo(" & sAR_LocalValues & ", 0)" & Environment.NewLine & _
                    System.Environment.NewLine & _
                    "    Do While (" & sAR_Counter & " < " & sAR_Param & ".Count)" & Environment.NewLine & _
                    "        Me.Add(" & sAR_LocalKeys & "(" & sAR_Counter & "), " & sAR_LocalValues & "(" & sAR_Counter & "))" & Environment.NewLine & _
                    "        " & sAR_Counter & " = " & sAR_Counter & " + 1" & Environment.NewLine & _
                    "    Loop" & Environment.NewLine & _
                    "End Sub" & Environment.NewLine
                End If


                Return sRetVal
#End Region

            End Function
#End Region

#End Region

        End Class
#End Region

    End Class
#End Region
