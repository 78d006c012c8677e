' Windows Forms dialog code for a strongly typed collection generator, plus a nested builder that
' turns the chosen options into Visual Basic source text. OnLoad sets fonts, fills the hint
' strings and routes an empty hint through the delayed-hint path. Enter handlers write a hint to
' lblHint at once, while MouseMove handlers go through SetDelayedHint, which drops repeated
' coordinates via ShowDescription and shows the hint only after a 500 ms timer elapses. OnClosing
' stops that timer, then saves the option values and the window position. CGenerateVBCode gets
' every option through its constructor, and GetCode then joins the generated fragments in a fixed
' order.
#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO

Imports SolvaRen
Imports AxCsNamingStandardsNet2K3
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Globals.Globals_Local
Imports LanguageType = SyvoRix.CodeSMART2008_2K3.Globals.ELanguageType

#End Region

Partial Friend Class StronglyTypedCollection
    Inherits System.Windows.Forms.Form

#Region " Private Methods "

    ''' <summary>
    ''' Writes each option to m_oAppSettings_HKCU under S_REG_KEY: check boxes as 1 or 0, combo
    ''' boxes as their SelectedIndex. On Error Resume Next lets a failed write fall through to the
    ''' next statement, so one bad value does not stop the rest from being saved.
    ''' </summary>
    Private Sub SaveUserSettings()
        On Error Resume Next

        Dim key As String
        Dim value As String
        Dim objValue As Object

        With Me.m_oAppSettings_HKCU

            ' The modifier is stored under a separate value name for each language, so Visual
            ' Basic and C# each keep their own last choice. Any other language type saves no
            ' modifier at all.
            Select Case m_eLanguageType

                Case LanguageType.eltVBasic

                    key = S_REG_KEY
                    value = "VBModifier"
                    objValue = Me.cmbModifiers.SelectedIndex
                    .SaveSetting(key, value, objValue)

                Case LanguageType.eltCSharp

                    key = S_REG_KEY
                    value = "CSModifier"
                    objValue = Me.cmbModifiers.SelectedIndex
                    .SaveSetting(key, value, objValue)

            End Select

            key = S_REG_KEY
            value = "NestedEnumerator"
            ' IIf returns an Object, so a checked box stores a boxed 1 and an unchecked one stores
            ' 0.
            objValue = IIf(Me.chkNestedEnumerator.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "ImplementValidation"
            objValue = IIf(Me.chkImplementValidations.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "ImplementOnSet"
            objValue = IIf(Me.chkOnSet.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "ImplementOnInsert"
            objValue = IIf(Me.chkOnInsert.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "ImplementOnRemove"
            objValue = IIf(Me.chkOnRemove.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "ImplementOnClear"
            objValue = IIf(Me.chkOnClear.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "ImplementOnValidate"
            objValue = IIf(Me.chkOnValidate.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "ImplementOnGet"
            objValue = IIf(Me.chkOnGet.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "Serializable"
            objValue = IIf(Me.chkSerializable.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "GenerateComments"
            objValue = IIf(Me.chkGenerateComments.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "EncloseInRegion"
            objValue = IIf(Me.chkEncloseTheInsertedTextInARegion.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "BaseClass"
            ' The saved index matters when the form is reopened, because index 1 is the only base
            ' class choice under which chkOnGet can be enabled.
            objValue = Me.cmbBaseClass.SelectedIndex
            .SaveSetting(key, value, objValue)

            key = S_REG_KEY
            value = "CodeInNewFile"
            objValue = IIf(Me.chkNewFile.Checked = True, 1, 0)
            .SaveSetting(key, value, objValue)

        End With

    End Sub

    ''' <summary>
    ''' Enables the per-operation validation boxes only while chkImplementValidations is checked.
    ''' chkOnGet also needs cmbBaseClass at index 1. For example, with validations checked and index
    ''' 0, five boxes are enabled and chkOnGet is not.
    ''' </summary>
    Private Sub CheckValidations()

        On Error Resume Next

        Me.chkOnSet.Enabled = Me.chkImplementValidations.Checked
        Me.chkOnInsert.Enabled = Me.chkImplementValidations.Checked
        Me.chkOnRemove.Enabled = Me.chkImplementValidations.Checked
        Me.chkOnClear.Enabled = Me.chkImplementValidations.Checked
        Me.chkOnValidate.Enabled = Me.chkImplementValidations.Checked
        Me.chkOnGet.Enabled = (Me.chkImplementValidations.Checked And (Me.cmbBaseClass.SelectedIndex = 1))

    End Sub

    ''' <summary>
    ''' Selects the name but leaves S_SUFFIX out of the selection, so typing replaces only the part
    ''' before the suffix. With a 10-character suffix and a 15-character name that ends in it, the
    ''' selection covers characters 0 to 4.
    ''' </summary>
    Private Sub txtCollectionName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCollectionName.Enter

        Me.lblHint.Text = Me.sHinttxtCollectionName

        With Me.txtCollectionName
            If .Text.Length > 0 Then
                ' A name shorter than the suffix would make the Substring start index negative and
                ' throw, so the whole text is selected and the method exits.
                If .Text.Length < S_SUFFIX.Length Then
                    .SelectionStart = 0
                    .SelectionLength = .Text.Length
                    Exit Sub
                End If
                If .Text.Substring(.Text.Length - S_SUFFIX.Length, S_SUFFIX.Length).Equals(S_SUFFIX) = True Then
                    .SelectionStart = 0
                    .SelectionLength = .Text.Length - S_SUFFIX.Length
                Else
                    .SelectionStart = 0
                    .SelectionLength = .Text.Length
                End If
            End If
        End With

    End Sub

    Private Sub txtBaseName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBaseName.Enter

        Me.lblHint.Text = Me.sHinttxtBaseName

        With Me.txtBaseName
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With

    End Sub

    ''' <summary>
    ''' The steps run in a set order, and each has its own Try, so a failure in one does not skip
    ''' the next. Stopping the timer first keeps a pending Elapsed from writing to lblHint while the
    ''' form closes.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)

        If Not Me.oTmrDelayedHint Is Nothing Then

            Try

                Me.oTmrDelayedHint.Stop()

            Catch ' swallow any exception

            End Try

            Me.oTmrDelayedHint = Nothing

        End If

        ' first save settings
        Try
            ' Settings are read from the controls here, before the base class raises Closing.
            SaveUserSettings()
        Catch ' swallow any exception
        End Try

        ' then try to save form position and size
        Try
            Me.m_oFormRestore.SavePosition(Me)
        Catch ' swallow any exception
        End Try
        Me.m_oFormRestore = Nothing

        Try
            ' Calling the base last means any Closing event handlers run after settings and
            ' position have already been written.
            MyBase.OnClosing(e)
        Catch ' swallow any exception
        End Try

    End Sub

    ''' <summary>
    ''' Focus-driven hints bypass the timer and ShowDescription, so tabbing into a control updates
    ''' lblHint at once.
    ''' </summary>
    Private Sub cmbModifiers_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbModifiers.Enter

        Me.lblHint.Text = Me.sHintcmbModifiers

    End Sub

    Private Sub cmbBaseClass_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBaseClass.Enter

        Me.lblHint.Text = Me.sHintcmbBaseClass

    End Sub

    Private Sub chkNestedEnumerator_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNestedEnumerator.Enter

        Me.lblHint.Text = Me.sHintchkNestedEnumerator

    End Sub

    Private Sub chkImplementValidations_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImplementValidations.Enter

        Me.lblHint.Text = Me.sHintchkImplementValidations

    End Sub

    ''' <summary>
    ''' One handler serves all six validation-method check boxes because they share one hint.
    ''' </summary>
    Private Sub chkOnValidationMethods_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOnValidate.Enter, chkOnClear.Enter, chkOnRemove.Enter, chkOnInsert.Enter, chkOnSet.Enter, chkOnGet.Enter

        Me.lblHint.Text = Me.sHintchkOnValidationMethods

    End Sub

    Private Sub chkSerializable_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSerializable.Enter

        Me.lblHint.Text = Me.sHintchkSerializable

    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter

        Me.lblHint.Text = Me.sHintchkGenerateComments

    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter

        Me.lblHint.Text = Me.sHintchkEncloseTheInsertedTextInARegion

    End Sub

    Private Sub cmdClose_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Enter

        Me.lblHint.Text = Me.sHintcmdClose

    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter

        Me.lblHint.Text = Me.sHintcmdHelp

    End Sub

    Private Sub cmdInsert_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter

        Me.lblHint.Text = Me.sHintcmdInsert

    End Sub

    ''' <summary>
    ''' Applies the same chkOnGet rule as CheckValidations, so changing the base class alone
    ''' switches that box.
    ''' </summary>
    Private Sub cmbBaseClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBaseClass.SelectedIndexChanged

        On Error Resume Next

        Me.chkOnGet.Enabled = (Me.chkImplementValidations.Checked And (Me.cmbBaseClass.SelectedIndex = 1))

    End Sub

    ''' <summary>
    ''' The base OnLoad runs first so Load handlers see the form before the font changes are made.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        On Error Resume Next

        MyBase.OnLoad(e)

        Globals_Local.SetControlFont(Me.txtBaseName, m_DteMain)
        Globals_Local.SetControlFont(Me.txtCollectionName, m_DteMain)
        Globals_Local.SetControlFont(Me.cmbBaseClass, m_DteMain)

        ' The hint fields must be filled before anything reads them. The (-1, -1) pair is the
        ' sentinel that makes ShowDescription skip its coordinate check.
        SetHintVariables()
        ClearDescription(-1, -1)

    End Sub

    ''' <summary>
    ''' The manager gets the same environment, settings and database objects this form holds. Any
    ''' exception is shown through Utils.ExceptionMessage instead of leaving the click handler.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click

        Try
            Dim oManager As New Standards.StandardsManager(m_DteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_DBPers, m_DBTeam, m_Workspace)
            oManager.ShowManager()
            oManager = Nothing
        Catch ex As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try

    End Sub

    Private Sub btnStandards_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Enter

        Me.lblHint.Text = Me.sHintbtnStandards

    End Sub

    ''' <summary>
    ''' Fills every hint field that the Enter and MouseMove handlers read. OnLoad calls it before
    ''' any hint is shown.
    ''' </summary>
    Private Sub SetHintVariables()

        Me.sHinttxtCollectionName = _
                "Enter here a valid name for the collection class or use the generated name (the 'Collection' suffix is proposed by CodeSMART)."

        Me.sHinttxtBaseName = _
                "Enter here the type name of the new collection item (the type item's existence is not required at this point)."

        Me.sHintcmbModifiers = _
                "Select an appropriate modifier for the new strongly typed collection class."

        Me.sHintcmbBaseClass = _
                "Select the strongly type collection's base, that is, it can be collection-based (a.k.a. indexed list) or dictionary-based (a.k.a. item-key pair list)."

        Me.sHintchkNestedEnumerator = _
                "Check this option to include the enumerator class within the new collection class."

        Me.sHintchkImplementValidations = _
                "Check this option to additionally override base class methods used in validation operations."

        Me.sHintchkOnValidationMethods = _
                "Check to implement the corresponding overridable validation method."


        Me.sHintchkSerializable = _
                "Check this option to add the 'Serializable' attribute to the collection class (makes possible collection serialization)."

        Me.sHintchkGenerateComments = _
                "Check this option if you want to also have XML descriptive comments generated by CodeSMART."

        Me.sHintchkEncloseTheInsertedTextInARegion = _
                "Check this option to enclose the generated code in a region."

        Me.sHintcmdClose = "Click to cancel changes and close this dialog."

        Me.sHintcmdHelp = "Click to open this subsystem's online documentation."

        Me.sHintcmdInsert = _
                "Click to close this dialog and insert the generated code into the active document window."

        Me.sHintbtnStandards = "Click to review the current naming standards used when generating the code."

        Me.sHintchkNew = _
                 "Check this option if you want to add the generated code into a new file with the same name as the collection name."

    End Sub

    Private Sub chkNewFile_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNewFile.Enter
        Me.lblHint.Text = Me.sHintchkNew
    End Sub

    ''' <summary>
    ''' MouseMove coordinates are relative to whichever control raised the event, so equal numbers
    ''' from two different controls count as no movement in ShowDescription.
    ''' </summary>
    Private Sub chkNewFile_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkNewFile.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkNew)
    End Sub

    Private Sub txtCollectionName_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCollectionName.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHinttxtCollectionName)
    End Sub

    Private Sub txtBaseName_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtBaseName.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHinttxtBaseName)
    End Sub

    Private Sub cmbModifiers_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbModifiers.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintcmbModifiers)
    End Sub

    Private Sub cmbBaseClass_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbBaseClass.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintcmbBaseClass)
    End Sub

    Private Sub chkNestedEnumerator_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkNestedEnumerator.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkNestedEnumerator)
    End Sub

    Private Sub chkImplementValidations_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkImplementValidations.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkImplementValidations)
    End Sub

    Private Sub chkOnValidationMethods_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
        chkOnValidate.MouseMove, chkOnClear.MouseMove, chkOnRemove.MouseMove, chkOnInsert.MouseMove, chkOnSet.MouseMove, chkOnGet.MouseMove

        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkOnValidationMethods)
    End Sub

    Private Sub chkSerializable_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSerializable.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkSerializable)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdClose_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdClose.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintcmdClose)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintcmdHelp)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintcmdInsert)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' An empty hint makes the timer handler show the default prompt instead of a setting's hint.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        Me.SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' Debounces hover hints. A call whose coordinates ShowDescription rejects is ignored. A call
    ''' whose hint equals the pending one does not restart the countdown, so moving around inside
    ''' one control does not keep postponing it. A new hint restarts the 500 ms countdown, so only
    ''' the last hint set within that window reaches lblHint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        If Me.ShowDescription(X, Y) = False Then Exit Sub

        If (sHint = Me.sDelayedHint) = False Then

            Me.sDelayedHint = sHint

            If Me.oTmrDelayedHint Is Nothing Then

                ' The timer is created on first use. Assigning it to the field hooks
                ' oTmrDelayedHint_Elapsed, because a Handles clause needs a WithEvents field.
                Me.oTmrDelayedHint = New System.Timers.Timer
                Me.oTmrDelayedHint.Interval = 500
                ' SynchronizingObject marshals Elapsed onto the form's thread, which the lblHint
                ' assignment in the handler needs.
                Me.oTmrDelayedHint.SynchronizingObject = Me

            End If

            ' Stop followed by Start resets the interval, so a hint that changes at 300 ms shows
            ' 500 ms after the change, not 200 ms after it.
            Me.oTmrDelayedHint.Stop()
            Me.oTmrDelayedHint.Start()

        End If

    End Sub

    ''' <summary>
    ''' Shows the pending hint, or the default prompt when the pending hint is empty.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' System.Timers.Timer repeats by default, so stopping it here makes each Start fire only
        ' once.
        Me.oTmrDelayedHint.Stop()

        If Me.sDelayedHint.Length > 0 Then

            Me.lblHint.Text = Me.sDelayedHint

        Else

            Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."

        End If

    End Sub

    ''' <summary>
    ''' Returns True for the (-1, -1) sentinel without recording it. Otherwise it returns False when
    ''' the position equals the last one recorded, and it records any new position before returning
    ''' True. For example, two events at (10, 4) give True and then False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If X = -1 And Y = -1 Then

            Return True

        End If

        If Me.LastX = X And Me.LastY = Y Then

            Return False

        End If

        Me.LastX = X
        Me.LastY = Y

        Return True

    End Function

    ''' <summary>
    ''' Moving over bare form surface, outside any control, queues the empty hint so the default
    ''' prompt returns.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        Me.ClearDescription(e.X, e.Y)

    End Sub

#End Region

#Region " Nested Types "

    Partial Private Class CGenerateVBCode

#Region " Private Members "

        ''' <summary>
        ''' Naming-standards builder handed in by the constructor.
        ''' </summary>
        Private m_oStdNames As CNameBuilder

        ''' <summary>
        ''' These defaults are all overwritten, because the constructor assigns every field.
        ''' </summary>
        Private m_BaseName As String = ""
        Private m_CollectionName As String = ""
        Private m_CollectionModifier As String = ""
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

#Region " Public Methods (Interface) "

        ''' <summary>
        ''' Note the parameter order: OnClear comes before OnRemove, which differs from the field
        ''' order, so callers must pass the flags in this order.
        ''' </summary>
        Public Sub New( _
                        ByVal StdNamesObject As CNameBuilder, _
                        ByVal BaseName As String, _
                        ByVal CollectionName As String, _
                        ByVal CollectionModifier As String, _
                        ByVal InheritsBase As String, _
                        ByVal GenerateEnumAsNested As Boolean, _
                        ByVal AddValidation As Boolean, _
                        ByVal OnSet As Boolean, _
                        ByVal OnInsert As Boolean, _
                        ByVal OnClear As Boolean, _
                        ByVal OnRemove As Boolean, _
                        ByVal OnValidate As Boolean, _
                        ByVal OnGet As Boolean, _
                        ByVal GenerateXMLComments As Boolean, _
                        ByVal EncloseInRegion As Boolean, _
                        ByVal Serializable As Boolean, _
                        ByVal ListName As String, _
                        ByVal CodeInNewFile As Boolean, _
                        ByVal NamespaceName As String)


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

            ' This is an exact, case-sensitive match. Any other base class string, such as a
            ' dictionary base, selects the key and value shape of the generated AddRange.
            m_bCollectionBased = (m_InheritsBase = "System.Collections.CollectionBase")

        End Sub

        ''' <summary>
        ''' Builds the class text. It starts with a line break, then adds the optional XML comment
        ''' and attribute, the header, and the members in a fixed order. The enumerator class goes
        ''' inside the class when m_GenerateEnumAsNested is set and after End Class otherwise. The
        ''' result is then wrapped in a region and, for a new file, in Imports and Namespace lines.
        ''' </summary>
        Public Function GetCode() As String

            Dim sResultCode As String = System.Environment.NewLine

            If m_GenerateXMLComments Then

                sResultCode += GetXMLComment("A collection that stores '" & m_BaseName & "' objects.")

            End If

            If Me.m_Serializable Then

                ' The trailing line continuation joins the attribute to the Class line that
                ' follows it.
                sResultCode &= "<Serializable()> _" + Environment.NewLine

            End If

            ' IIf evaluates both of its branches, so EnumeratorClass runs twice whichever
            ' placement is chosen.
            sResultCode = sResultCode & Me.m_CollectionModifier & " Class " & Me.m_CollectionName & Environment.NewLine & _
                          "Inherits " & Me.m_InheritsBase & Environment.NewLine & Environment.NewLine & _
                          StdConstructor_Simple() & Environment.NewLine & _
                          StdConstructor_Collection() & Environment.NewLine & _
                          AddRange_Collection() & Environment.NewLine & _
                          StdConstructor_Array() & Environment.NewLine & _
                          AddRange_Array() & Environment.NewLine & _
                          ParameterfullProperty() & Environment.NewLine & _
                          ImplementedProperties() & _
                          RegularMethods() & Environment.NewLine & _
                          OverridenMethods() & Environment.NewLine & _
                          EnumeratorMethod() & Environment.NewLine & _
                          IIf(Me.m_GenerateEnumAsNested, _
                          EnumeratorClass() & Environment.NewLine & "End Class" & Environment.NewLine, _
                          "End Class" & Environment.NewLine & Environment.NewLine & EnumeratorClass() & Environment.NewLine).ToString
            ' The region caption names the collection, for example "'OrderCollection' strongly
            ' typed collection class".
            If Me.m_EncloseInRegion Then
                sResultCode = ApplyRegion(sResultCode, "'" & Me.m_CollectionName & "' strongly typed collection class", LanguageType.eltVBasic, "") + Environment.NewLine

            Else
                sResultCode += Environment.NewLine

            End If

            ' Code for a new file needs its own Imports line. With a namespace such as "Shop", the
            ' text becomes Imports System, a blank line, Namespace Shop, the code, and then End
            ' Namespace with no final line break. Without a namespace, only the Imports line is
            ' added.
            If Me.m_CodeInNewFile Then

                If Me.m_NamespaceName.Length > 0 Then
                    sResultCode = "Imports System" & Environment.NewLine & Environment.NewLine & _
                                  "Namespace " & Me.m_NamespaceName & Environment.NewLine & _
                                  sResultCode & Environment.NewLine & _
                                  "End Namespace"
                    Return sResultCode
                Else
                    sResultCode = "Imports System" & Environment.NewLine & Environment.NewLine & sResultCode
                End If
            End If

            Return sResultCode

        End Function

#End Region

#Region " Construction Methods "

        ''' <summary>
        ''' Parameterless constructor that only chains to the base constructor.
        ''' </summary>
        Private Function StdConstructor_Simple() As String

            Dim sXMLComment As String = ""

            If m_GenerateXMLComments Then
                sXMLComment = Me.GetXMLComment("Initializes a new instance of '" & Me.m_CollectionName & "'.")
            End If

            Dim sResultCode As String = _
                sXMLComment & _
                "Public Sub New()" & Environment.NewLine & _
                "    MyBase.New()" & Environment.NewLine & _
                "End Sub" & Environment.NewLine

            Return sResultCode

        End Function

        ''' <summary>
        ''' Copy constructor that fills the new instance through the generated AddRange overload. It
        ''' uses the same GetStdParamName call as AddRange_Collection, so both parameters get the
        ''' same name.
        ''' </summary>
        Private Function StdConstructor_Collection() As String

            Dim sXMLComment As String = ""
            Dim sParameterName As String = ""

            If m_GenerateXMLComments Then
                sXMLComment = Me.GetXMLComment("Initializes a new instance of '" & Me.m_CollectionName & "' based on an already existing instance.")
            End If

            sParameterName = Me.GetStdParamName("Value", Me.m_CollectionName)

            Dim sResultCode As String = _
                sXMLComment & _
                "Public Sub New(" & _
                    "ByVal " & sParameterName & " As " & Me.m_CollectionName & _
                    ")" & Environment.NewLine & _
                "    MyBase.New()" & Environment.NewLine & _
                "    Me.AddRange(" & sParameterName & ")" & Environment.NewLine & _
                "End Sub" & Environment.NewLine

            Return sResultCode

        End Function
#End Region

#Region " AddRange_Collection Method"

        ''' <summary>
        ''' Emits AddRange for a source of the same collection type. A list-based collection copies
        ''' items by index, while a dictionary-based one copies key and value pairs.
        ''' </summary>
        Private Function AddRange_Collection() As String

            Dim sXMLComment As String = ""
            Dim sInCollectionName As String = "", _
                sCounterName As String = "", _
                sLocalKeysName As String = "", _
                sLocalValuesName As String = ""

            If m_GenerateXMLComments Then
                sXMLComment = GetXMLComment("Adds the contents of another '" & Me.m_CollectionName & "' at the end of this instance.")
            End If

            sInCollectionName = Me.GetStdParamName("Value", Me.m_CollectionName)
            ' The counter name comes from the naming standards for an Int32 variable.
            sCounterName = Me.GetStdVariableName("Counter", "System.Int32")

            Dim sResultCode As String

            If m_bCollectionBased = True Then

                ' Index loop from 0 to Count - 1 that calls Add for each item. An empty source
                ' runs the loop zero times.
                sResultCode = _
                        sXMLComment & _
                        "Public Overloads Sub AddRange(ByVal " & sInCollectionName & _
                        " As " & Me.m_CollectionName & ")" & Environment.NewLine & _
                        "    Dim " & sCounterName & " As Integer = 0" & Environment.NewLine & _
                        "    Do While (" & sCounterName & " < " & sInCollectionName & ".Count)" & Environment.NewLine & _
                        "        Me.Add(" & sInCollectionName & "(" & sCounterName & "))" & Environment.NewLine & _
                        "        " & sCounterName & " = " & sCounterName & " + 1" & Environment.NewLine & _
                        "    Loop" & Environment.NewLine & _
                        "End Sub" & Environment.NewLine

            Else

                ' Names for the local key and value arrays, typed Object and the item type.
                sLocalKeysName = Me.GetStdVariableName("LocalKeys", "System.Object")
                sLocalValuesName = Me.GetStdVariableName("LocalValues", Me.m_BaseName)

                ' The arrays are declared with upper bound Count - 1. A source of 3 entries gives
                ' bounds of 2 (three slots each), and an empty source gives -1, which is a
                ' zero-length array. The generated code expects Keys and Values to list entries in
                ' the same order, so index i pairs a key with its value.
                sResultCode = _
                        sXMLComment & _
                        "Public Overloads Sub AddRange(ByVal " & sInCollectionName & _
                        " As " & Me.m_CollectionName & ")" & Environment.NewLine & _
                        "    Dim " & sCounterName & " As Integer = 0" & Environment.NewLine & _
                        "    Dim " & sLocalKeysName & "(" & sInCollectionName & ".Count - 1) As Object" & Environment.NewLine & _
                        "    Dim " & sLocalValuesName & "(" & sInCollectionName & ".Count - 1) As " & Me.m_BaseName & Environment.NewLine & Environment.NewLine & _
                        "    " & sInCollectionName & ".Keys.CopyTo(" & sLocalKeysName & ", 0)" & Environment.NewLine & _
                        "    " & sInCollectionName & ".Values.CopyTo(" & sLocalValuesName & ", 0)" & Environment.NewLine & Environment.NewLine & _
                        "    Do While (" & sCounterName & " < " & sInCollectionName & ".Count)" & Environment.NewLine & _
                        "        Me.Add(" & sLocalKeysName & "(" & sCounterName & "), " & sLocalValuesName & "(" & sCounterName & "))" & Environment.NewLine & _
                        "        " & sCounterName & " = " & sCounterName & " + 1" & Environment.NewLine & _
                        "    Loop" & Environment.NewLine & _
                        "End Sub" & Environment.NewLine
            End If

            Return sResultCode

        End Function

#End Region

    End Class

#End Region

End Class
