Imports DTE = EnvDTE
Imports System.Drawing.Font
Imports SyvoRix
Imports RenvaRel
Imports SolvaRen
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports AxCsNamingStandardsNet2K3
Imports System.Timers
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DialogResult
Imports System.Reflection
Imports System.Resources
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Options
Imports SyvoRix.CodeSMART2008_2K3.Various.SubsystemDesigner
Imports SyvoRix.CodeSMART2008_2K3.Standards


''' <summary>
''' Modal dialog that renames a control in the form designer and edits its Text, optionally deriving
''' one from the other through the naming standards. HandleNewControl and HandleSelectedControl fill
''' and show it. Changes reach the designer as one undoable transaction.
''' </summary>
Public Class NewControlSpyForm
    Inherits System.Windows.Forms.Form
    'constants
    Private Const S_NEWCONTROLSPY_REG As String = "NewControlSpy"

    ''' <summary>
    ''' Delays the hint shown in lblHint. It is created in SetDelayedHint and stopped in OnClosing.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

#Region "Module level variables"
    Dim m_dteMain As EnvDTE.DTE
    Dim m_addinMain As EnvDTE.AddIn
    Dim m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Dim m_oAppSettings_HKLM As SolvaRen.CAppSettings
    Dim m_oDBServer As Globals.DbServer
    Dim m_oWorkspace As DAO.Workspace
    Dim m_oSupport As CSuppGlobal

    Dim m_oFormRestore As FormRestore
    Dim m_oNameBuilder As CNameBuilder
    Dim m_oDesignerHost As IDesignerHost
    Dim m_oDesignerHelper As DesignerHelper
    Dim m_bUseStandards As Boolean = False

    Dim m_bStdNotSupportedInThisDesigner As Boolean = False
    Dim m_bEnableText As Boolean 'indicates if the Text sub-settings could be enabled or not
    Dim m_bNewControl As Boolean 'indicates if the current control has been just added or selection changed

    Dim m_bNameEdited As Boolean
    Dim m_bTextEdited As Boolean
    Dim m_sPrevName As String = "" 'the initial name of the selected control
    Dim m_sPrevText As String = "" 'the initial text of the selected control
    Dim m_Control As System.ComponentModel.IComponent
    Dim m_FileType As SolvaRen.EFileType
    ''' <summary>
    ''' m_bAllowChangingName and m_bAllowChangingText are cleared while one box is written from the
    ''' other. This stops the TextChanged handler of the written box from writing back.
    ''' </summary>
    Dim m_bAllowChangingName As Boolean 'manages the event recursivity
    Dim m_bAllowChangingText As Boolean 'manages the event recursivity
    Dim m_bSelectName As Boolean
#End Region

    'Ps - Raised when the user applies the new control settings.
    'Timing - Event is raised after a successful btnApply_Click.
    Public Event ApplyChanges(ByVal ControlName As String)

    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

    Public Sub New(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, _
                   ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, _
                   ByVal DBServerObject As Globals.DbServer, ByVal WorkspaceObject As DAO.Workspace)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_dteMain = DTEObject
        m_addinMain = AddInObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = DBServerObject
        m_oWorkspace = WorkspaceObject

        Dim oDTESupport As SolvaRen.CDTESupport

        ' Naming standards are on unless the setting says otherwise.
        m_bUseStandards = CBool(m_oAppSettings_HKCU.GetSetting("Naming Standards", "Enable", 1))

        m_oSupport = New CSuppGlobal
        m_oSupport.InitHtmlHelp()

        ' Standard names are built only for VB.NET and C# documents; elsewhere the current name is
        ' kept.
        m_bStdNotSupportedInThisDesigner = Not Utils.IsActiveDocumentLanguageSupported(DTEObject, ELanguageType.eltVBasic Or ELanguageType.eltCSharp)

        m_sPrevName = "'"
        m_sPrevText = ""

        oDTESupport = New SolvaRen.CDTESupport
        m_FileType = oDTESupport.FileType(DTEObject.ActiveDocument)
        oDTESupport = Nothing

        m_bNewControl = True

        m_oNameBuilder = Nothing
        m_oNameBuilder = New CNameBuilder
        m_oNameBuilder.Init(DTEObject, _
                                AddInObject, _
                                AppSettingsObject_HKCU, _
                                AppSettingsObject_HKLM, _
                                DBServerObject.gDbCode, _
                                DBServerObject.gDbTeam, _
                                WorkspaceObject)
    End Sub

    '############-MEMBER-PROCEDURES-################

    'Ps - This sub performs new control customization.
    'Pa - Control - control that is currently added to the active designer (as a 'IComponent' object); oDesignerHost - active designer's 'IDesignerHost' object.
    'Outp - Returns true if changes were made, by user's request, and false otherwise.
    'Note - The changes to be performed are grouped into a transaction. This way you will be able to undo/redo the macro.
    'Timing - Event is raised by the VDManager's new control monitor when the Standards Tools' designer changes.
    Public Function HandleNewControl(ByVal Control As System.ComponentModel.IComponent, ByVal oDesignerHost As IDesignerHost) As Boolean
        ' Shows the dialog for a newly added control with a suggested name. Nothing is shown and
        ' False is returned when either argument is Nothing or the control has no name.
        Dim sNewName As String = ""
        Dim sNewNameUnique As String = ""
        '-----------------------------------------------
        HandleNewControl = False

        If Not Control Is Nothing AndAlso Not oDesignerHost Is Nothing Then

            m_bAllowChangingName = True
            m_bAllowChangingText = True
            Try

                m_oDesignerHelper = New DesignerHelper

                ' quit if there is no name for this control.
                m_sPrevName = m_oDesignerHelper.PropertyValue(Control, "Name")
                If m_sPrevName.Length = 0 Then Exit Function

                'Set the properties for the new control 
                Call SetTextFont(Control)
                m_bNewControl = True
                m_Control = Control
                m_oDesignerHost = oDesignerHost
                ' Text is offered only when the property exists and is browsable. Otherwise the
                ' text box and sync buttons stay disabled and the text is not written back.
                m_bEnableText = (m_oDesignerHelper.HasProperty(m_Control, "Text") AndAlso m_oDesignerHelper.IsPropertyBrowsable(m_Control, "Text") = 1)
                If m_bEnableText Then m_sPrevText = m_oDesignerHelper.PropertyValue(m_Control, "Text")

                btnSyncName.Enabled = m_bEnableText
                btnSyncText.Enabled = m_bEnableText
                lblText.Enabled = m_bEnableText
                txtText.Enabled = m_bEnableText
                If m_bEnableText = True Then
                    ctlShape2.BackColor = SystemColors.Window
                Else
                    ctlShape2.BackColor = SystemColors.Control
                End If

                sNewName = ""

                If m_bStdNotSupportedInThisDesigner = False Then

                    'Set root control's name, as specified in standards
                    If m_bUseStandards = True Then
                        Try
                            ' A builder error leaves sNewName empty, which keeps the current name.
                            sNewName = m_oNameBuilder.GetStdControlName(m_sPrevName, ComponentModel.TypeDescriptor.GetClassName(m_Control), m_FileType)
                            sNewName = sNewName.Trim
                        Catch ex As Exception
                            sNewName = ""
                        End Try
                    End If

                Else
                    'set root control's name as it was initially
                    sNewName = m_sPrevName
                End If
                'Obtain the unique name of the control
                If sNewName.Length > 0 Then
                    ' A suggestion that differs only in case names the same control, so no unique
                    ' variant is looked for.
                    If Not sNewName.Equals(m_sPrevName) Then
                        If Not sNewName.ToLower.Equals(m_sPrevName.ToLower) Then
                            sNewNameUnique = GetUniqueControlName(sNewName).Trim
                        Else
                            sNewNameUnique = ""
                        End If
                        ' An empty unique name means no numbered variant was accepted. The
                        ' suggestion is shown anyway and validated on OK or Apply.
                        If sNewNameUnique.Length > 0 Then
                            txtName.Text = sNewNameUnique
                        Else
                            txtName.Text = sNewName
                        End If
                    Else
                        ' sNewName is the same with the initial name.
                        txtName.Text = m_sPrevName
                    End If
                Else
                    ' newly generated name is empty string
                    txtName.Text = m_sPrevName
                End If

                '********************************************************
                txtText.Text = m_sPrevText

                Me.Text = "New Control: " & m_sPrevName
                Call UpdateControlsStatus()
                ' False puts the focus on the text box when the dialog activates.
                m_bSelectName = False

                Me.ShowDialog()

                ' The result is btnApply.Enabled when the dialog closes. UpdateControlsStatus
                ' enables it for a non-blank name, and a successful Apply disables it.
                HandleNewControl = btnApply.Enabled

            Catch ex As Exception
                Call Utils.ExceptionMessage("Exception while handling the newly added control.", ex)
            End Try
        End If

    End Function


    'Ps - This sub performs selected control customization.
    'Pa - Control - control that is currently selected in the active designer (as a 'System.ComponentModel.IComponent' object); oDesignerHost - active designer's 'IDesignerHost' object.
    'Outp - Returns the new name, set by the end-user, or empty string if changes have been cancelled.
    'Timing - Event is raised when a new control is selected in the VB Designer.
    Public Function HandleSelectedControl(ByVal Control As System.ComponentModel.IComponent, ByVal oDesignerHost As IDesignerHost, _
                                            Optional ByVal bSelectName As Boolean = True) As String

        Try

            HandleSelectedControl = ""

            If Control Is Nothing OrElse oDesignerHost Is Nothing Then Exit Function

            m_bAllowChangingName = True
            m_bAllowChangingText = True
            ' False makes Activated and Closed use the "AutoFill" setting instead of
            ' "AutoFill_NewControl".
            m_bNewControl = False
            m_Control = Control
            m_oDesignerHost = oDesignerHost

            m_oDesignerHelper = New DesignerHelper
            ' quit if there is no name for this control.
            m_sPrevName = m_oDesignerHelper.PropertyValue(m_Control, "Name")
            If m_sPrevName.Length = 0 Then Exit Function

            m_bEnableText = (m_oDesignerHelper.HasProperty(m_Control, "Text") AndAlso m_oDesignerHelper.IsPropertyBrowsable(m_Control, "Text") = 1)
            If m_bEnableText Then m_sPrevText = m_oDesignerHelper.PropertyValue(m_Control, "Text")
            If m_bEnableText Then Call SetTextFont(Control)

            btnSyncName.Enabled = m_bEnableText
            btnSyncText.Enabled = m_bEnableText
            lblText.Enabled = m_bEnableText
            txtText.Enabled = m_bEnableText
            If m_bEnableText = True Then
                ctlShape2.BackColor = SystemColors.Window
            Else
                ctlShape2.BackColor = SystemColors.Control
            End If

            txtName.Text = m_sPrevName
            txtText.Text = m_sPrevText

            btnApply.Enabled = False
            Me.Text = "Selected Control: " & m_sPrevName
            Call UpdateControlsStatus()
            m_bSelectName = bSelectName

            Me.ShowDialog()

            ' The name in the box is returned only while Apply is still enabled and OK closed the dialog.
            If btnApply.Enabled = True AndAlso Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
                HandleSelectedControl = txtName.Text
            End If

        Catch ex As Exception
            Call Utils.ExceptionMessage("Exception while handling the selected control.", ex)
        End Try
    End Function

    'Ps - This sub sets the Text field font.
    'Pa - The control
    'Outp - none
    'Note -
    'Timing - It is called only from HandleNewControl() and HandleSelectedControl() procedures.
    Private Sub SetTextFont(ByVal Control As System.ComponentModel.IComponent)

        ' Shows the text in the control's own font face, style, unit and charset at the text box's
        ' size. Any failure, such as a control without a Font property, leaves the current font.
        Try
            Dim oFont As Font
            Dim fnt As Font
            Dim pc As PropertyDescriptor
            Dim pdc As PropertyDescriptorCollection = Nothing

            fnt = txtText.Font
            pdc = TypeDescriptor.GetProperties(Control)
            pc = pdc("Font")

            oFont = pc.GetValue(Control)
            txtText.Font = New Font(oFont.Name, fnt.Size, oFont.Style, oFont.Unit, oFont.GdiCharSet)

        Catch ex As Exception

        End Try

    End Sub
    'Ps - This sub handles the end-user's decision to accept the changes and close the designer.
    'Pa - sender - object that raised the event
    '     e - event arguments
    'Outp - none
    'Note -
    'Timing - Event is raised when the user clicks on btnOK.
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try

            If Me.UpdateControlSettings Then
                Me.Close()
            Else
                txtName.Focus()
                ' DialogResult None keeps the modal dialog open so the name can be corrected.
                Me.DialogResult = Windows.Forms.DialogResult.None
            End If

        Catch ex As Exception
            Call Utils.ExceptionMessage("Exception while performing the changes.", ex)
        End Try

    End Sub

    'Ps - This sub applies the changes and keeps the designer open.
    'Timing - Event is raised when the user clicks on btnApply.
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        Try

            If Me.UpdateControlSettings Then
                ' Apply stays disabled until the next edit re-enables it through
                ' UpdateControlsStatus.
                btnApply.Enabled = False
                txtName.Focus()
                RaiseEvent ApplyChanges(txtName.Text)
            End If

        Catch ex As Exception
            Call Utils.ExceptionMessage("Exception while applying new control settings.", ex)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    'Ps - Writes the new name and text into the control, grouped in a designer transaction.
    'Outp - True if the changes were applied (or nothing had to be changed), false otherwise.
    Private Function UpdateControlSettings() As Boolean
        ' Writes name and text to the designed control as one designer transaction, so a single
        ' undo reverts both. Returns True when there was nothing to change.
        Dim bNameChanged As Boolean, bTextChanged As Boolean
        Dim oSite As System.ComponentModel.ISite
        Dim sNewName As String = ""
        Dim sNewText As String = ""
        Dim oTransaction As DesignerTransaction

        ' The name is trimmed. The text is kept as typed, so leading and trailing spaces stay part
        ' of it.
        sNewName = txtName.Text.Trim
        sNewText = txtText.Text

        ' The compare is binary, so a case-only rename counts as a change.
        bNameChanged = Not (StrComp(m_sPrevName, sNewName, CompareMethod.Binary) = 0)
        ' Text is written only when the control has a browsable Text property, whatever the text
        ' box holds.
        bTextChanged = (m_bEnableText AndAlso Not (StrComp(m_sPrevText, sNewText, CompareMethod.Binary) = 0))

        If bNameChanged Or bTextChanged Then
            ' Every failure path below cancels the transaction before returning, so a rejected
            ' name or text leaves nothing half-applied.
            oTransaction = m_oDesignerHost.CreateTransaction("Change Name and Text")

            If bNameChanged Then
                If Not ValidateControlName(sNewName) Then
                    oTransaction.Cancel()
                    txtName.Focus()
                    Return False
                End If

                Try
                    ' Renaming through the site lets the designer container accept or reject the
                    ' name. Success requires the site to report exactly the new name; otherwise
                    ' the Name property is set instead.
                    oSite = m_Control.Site
                    If Not oSite Is Nothing Then
                        Try
                            oSite.Name = sNewName
                            UpdateControlSettings = oSite.Name.Equals(sNewName)
                        Catch ex As Exception
                        End Try
                    End If
                    ' The function value still holds its default False here when there is no site
                    ' or the site rename threw.
                    If Not UpdateControlSettings Then
                        m_oDesignerHelper.SetPropertyValue(m_Control, "Name", sNewName)
                    End If
                Catch ex As Exception
                    Call Utils.ExceptionMessage("Exception while setting the control's name.", ex)
                    oTransaction.Cancel()
                    Return False
                End Try

                ' The title is read back from the control so it shows the name actually stored.
                Me.Text = "Selected Control: " & m_oDesignerHelper.PropertyValue(m_Control, "Name")
            End If

            If bTextChanged Then
                Try
                    m_oDesignerHelper.SetPropertyValue(m_Control, "Text", sNewText)
                Catch ex As Exception
                    Call Utils.ExceptionMessage("Exception while setting the control's text.", ex)
                    oTransaction.Cancel()
                    Return False
                End Try
            End If

            oTransaction.Commit()
        End If

        Return True

    End Function

    'Ps - Checks that the new name can be given to the current control.
    'Pa - Name - the desired control name
    'Outp - True if the name is valid, false otherwise.
    Private Function ValidateControlName(ByVal Name As String) As Boolean
        ' Accepts a name the name creation service approves, or one already held by this same
        ' control. Anything else is reported to the user and rejected.
        Dim oComponent As System.ComponentModel.IComponent
        Dim oCollService As INameCreationService = Nothing

        oComponent = Nothing

        Try
            ' The service type is resolved by name from the System assembly. Without the service
            ' every name is rejected.
            oCollService = CType(m_oDesignerHost.GetService(System.Type.GetType("System.ComponentModel.Design.Serialization.INameCreationService,System")), System.ComponentModel.Design.Serialization.INameCreationService)

            If oCollService Is Nothing Then
                Return False
            End If

            If Not oCollService.IsValidName(Name) Then
                Try
                    ' The container is searched only when the service rejects the name. A lookup
                    ' failure counts as no such component.
                    oComponent = m_oDesignerHost.Container.Components(Name)
                Catch ex As Exception
                    oComponent = Nothing
                End Try

                If Not oComponent Is Nothing Then
                    ' The name already belongs to this control, as with a case-only rename, so it
                    ' is allowed.
                    If oComponent Is m_Control Then
                        oComponent = Nothing
                        Return True
                    End If

                    MsgBox("There is already a component named '" & Name & "'." & vbCrLf & "Components must have unique names and names must be case-insensitive.A name also cannot conflict with the name of any component in an inherited class.", MsgBoxStyle.Exclamation, "CodeSMART")
                    oComponent = Nothing
                    Return False
                End If

                MsgBox("Invalid control name '" & Name & "'.", MsgBoxStyle.Exclamation, "CodeSMART")
                Return False
            End If

        Catch ex As Exception
            Call Utils.ExceptionMessage("Exception while processing the control name.", ex)
            Return False
        End Try

        Return True

    End Function


    'Ps - This procedure handles the activation of the form and updates the interface.
    'Pa - Parent form.
    'Outp - none
    'Note -
    'Timing - Event is raised when the form is to be activated.
    Private Sub FNewControlSpy_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim lAutoFillValue As Integer
        ' Errors in any step are skipped so the remaining settings and the focus are still
        ' applied. Activated runs on every activation, so settings are reread and the edit flags
        ' reset each time.
        On Error Resume Next
        ctlShape1.SendToBack()
        ctlShape2.SendToBack()
        ctlShape3.SendToBack()


        'Read previous values:
        With m_oAppSettings_HKCU
            ' Defaults are: first-words limit on, carriage returns to underscores on, and 2 words.
            chkUseOnlyTextFirstWords.Checked = CBool(.GetSetting(S_NEWCONTROLSPY_REG, "UseFirstWords", 1))
            chkConvertCarriageReturnsIntoUnderscores.Checked = CBool(.GetSetting(S_NEWCONTROLSPY_REG, "ConvertCrLf", 1))
            txtWords.Text = .GetSetting(S_NEWCONTROLSPY_REG, "Words", 2).ToString
            ' New and selected controls keep separate auto-fill modes. The default is 0 (name from
            ' text) for new controls and 2 (no auto-fill) for selected ones.
            If m_bNewControl = True Then
                lAutoFillValue = CInt(.GetSetting(S_NEWCONTROLSPY_REG, "AutoFill_NewControl", 0))
                ' it may be a bit confusing that 'new controls' are the only one referred here.
                ' primarily, these settings should apply to both situations [a new control is added to the form | an existing control is selected].
            Else
                lAutoFillValue = CInt(.GetSetting(S_NEWCONTROLSPY_REG, "AutoFill", 2))
            End If
            ' The values 0, 1 and 2 map to the three radio buttons and must match the mapping
            ' saved in NewControlSpyForm_Closed.
            rdbAutoFillName.Checked = (lAutoFillValue = 0)
            rdbAutoFillText.Checked = (lAutoFillValue = 1)
            rdbNoAutoFill.Checked = (lAutoFillValue = 2)
            Call SetPicturesStatus(rdbAutoFillName.Checked, rdbAutoFillText.Checked, rdbNoAutoFill.Checked)
        End With

        Call UpdateControlsStatus()
        ' controls are not modified yet.
        m_bNameEdited = False
        m_bTextEdited = False

        ' put focus on the name textbox.
        If m_bSelectName = False Then
            txtText.Focus()
        Else
            txtName.Focus()
        End If

    End Sub
    'Ps - This procedure builds the control name from the given text, applying the naming settings and standards.
    'Pa - Current control name
    '   - Desired control name (control's text value)
    'Outp - The new control name
    'Note -
    'Timing - Event is raised by the command buttons that sync names and text fields (btnSyncName_Click), and by the naming
    '   - mechanism in txtText_Change.
    Private Function GetNameFromText(ByVal PrevName As String, ByVal NewName As String) As String
        ' Builds a name from text; blank text gives an empty name. With standards on, the
        ' settings-built name goes through the name builder; it is then made unique. If no unique
        ' variant is found, illegal characters are stripped instead.
        Dim sNewName As String
        Dim sSource As String = ""
        Dim sNewNameUnique As String = ""


        If NewName.Trim.Length = 0 Then Return ""

        'Write Control Text and apply name settings
        sSource = GetNameFromText_ApplyNameSettings(NewName)

        sNewName = PrevName

        'add standards if required
            'it is disabled?
            If m_bUseStandards = True AndAlso m_bStdNotSupportedInThisDesigner = False Then
                Try
                    sSource = m_oNameBuilder.GetStdControlName(sSource, _
                                                                 ComponentModel.TypeDescriptor.GetClassName(m_Control), _
                                                                 m_FileType).Trim

                Catch ex As Exception
                    ' A builder error is reported, and the settings-built name is used as is.
                    Call Utils.ExceptionMessage("Exception while getting standard control name", ex)
                End Try
                'end if disabled.
            End If


            If sSource.Length > 0 Then
                ' A name equal to the current one except for case is kept without a uniqueness
                ' search, since it names the same control.
                If Not sSource.ToLower.Equals(PrevName.ToLower) Then
                    sNewNameUnique = GetUniqueControlName(sSource).Trim
                    If sNewNameUnique.Length > 0 Then
                        sNewName = sNewNameUnique
                    Else
                        'remove illegal characters
                        sNewName = GetNameFromText_RemoveIllegalCharacters(sSource)
                    End If
                Else
                    '--------------------------------------------------------------------------------
                    'Newly generated name is equal to the initial name
                    sNewName = sSource
                End If
            Else
                '--------------------------------------------------------------------------------
                'Newly generated name is empty
                sNewName = PrevName
            End If

        Return sNewName

    End Function


    'Ps - Prepares the text typed in the Name box, based on the naming settings in the 'New Control' dialog box.
    '   - Takes out any non-alphanumeric characters too, so that we get a valid sub-standard name.
    'Pa - Text that is to be converted into name
    'Outp - The new generated name
    'Note -
    'Timing -
    Private Function GetNameFromText_ApplyNameSettings(ByVal sText As String) As String
        ' Converts free text into a name. Only ASCII letters, digits and underscores are kept,
        ' every other character ends a word, and each word starts with a capital. With the word
        ' limit on and set to 2, "&Save file now" gives "SaveFile".
        Dim pos As Integer
        Dim lNrOfWords As Integer
        Dim sChar As String
        Dim sNewString As String = ""
        Dim bUseOnlyNlfWrds As Boolean
        Dim bNoNlfWrds As Boolean
        Dim bNewWord As Boolean
        Dim sPrevChar As String

        'init variables
        sPrevChar = ""
        sChar = ""

        If sText.Length = 0 Then GetNameFromText_ApplyNameSettings = sText

        sNewString = ""
        lNrOfWords = 0
        bUseOnlyNlfWrds = True
        bNoNlfWrds = True
        sPrevChar = ""

        For pos = 1 To sText.Length
            sChar = Mid(sText, pos, 1)

            'Wordcount:
            If chkUseOnlyTextFirstWords.Enabled = True And chkUseOnlyTextFirstWords.Checked = True Then
                ' This is checked before each character. Once the limit is reached, the first
                ' character after a delimiter stops the scan, so the last counted word is kept
                ' whole. A non-numeric word count makes CInt throw, which the calling handlers
                ' report.
                If lNrOfWords > CInt(txtWords.Text) - 1 And bUseOnlyNlfWrds = True Then
                    Exit For
                End If
            End If

            ' Asc is compared against ASCII ranges only, so accented letters act as delimiters
            ' here.
            If (Asc(sChar) < Asc("a") Or Asc(sChar) > Asc("z")) And _
                (Asc(sChar) < Asc("A") Or Asc(sChar) > Asc("Z")) And _
                (Asc(sChar) < Asc("0") Or Asc(sChar) > Asc("9")) And _
                Asc(sChar) <> Asc("_") _
            Then
                ' A carriage return becomes "_" when that option is on. The line feed after it
                ' only ends the word.
                If Asc(sChar) = 13 Then
                    If chkConvertCarriageReturnsIntoUnderscores.Enabled = True And chkConvertCarriageReturnsIntoUnderscores.Checked = True Then
                        sNewString = sNewString & "_"
                    End If
                End If
                ' "&" is dropped without starting a new word, so "Sa&ve" gives "Save". A space or
                ' any other symbol makes the next letter a capital.
                If Not sChar.Equals("&") Then
                    bNewWord = True ' A chr(13) char is a "word delimiter".
                    bUseOnlyNlfWrds = True
                End If
            Else
                ' A word is counted at its first letter or digit; an underscore never starts one.
                If bUseOnlyNlfWrds = True And Asc(sChar) <> Asc("_") Then
                    lNrOfWords = lNrOfWords + 1
                    bUseOnlyNlfWrds = False
                End If
                ' bNoNlfWrds
                If bNoNlfWrds = True Then
                    ' Digits before the first non-digit character are dropped so the name cannot
                    ' start with a digit: "1st item" gives "StItem".
                    If Asc(sChar) < Asc("0") Or Asc(sChar) > Asc("9") Then
                        sNewString = sNewString & sChar.ToUpper
                        bNoNlfWrds = False
                    Else
                        bNewWord = True
                    End If
                Else
                    If bNewWord = True Then
                        sNewString = sNewString & sChar.ToUpper
                    Else
                        sNewString = sNewString & sChar
                    End If
                End If
                bNewWord = False
            End If
        Next pos



        sNewString = GetNameFromText_RemoveMultipleUnderscores(sNewString)


        Return sNewString


    End Function


    'Ps - This function replaces the sequences of multiple underscores characters with just one underscore.
    'Pa - sInitialString - String that will be parsed.
    'Outp - FixedString - String with multiple underscores removed.
    'Note -
    'Timing - For getting a valid name by removing multiple underscores.
    Private Function GetNameFromText_RemoveMultipleUnderscores(ByVal InitialString As String) As String
        Dim ShortString As String = ""
        Dim ShortStringPrevChar As String = ""
        Dim ShortStringLastChar As String = ""
        Dim FixedString As String = ""

        ShortString = ""
        ShortStringPrevChar = ""
        ShortStringLastChar = ""
        FixedString = ""

        ' Collapses each run of underscores to one: "A__B___C" gives "A_B_C".
        For i As Integer = 1 To InitialString.Length
            ShortStringLastChar = Mid(InitialString, i, 1)
            If ShortStringLastChar.Equals("_") Then
                If Not ShortStringPrevChar.Equals("_") Then
                    FixedString = FixedString & ShortStringLastChar
                End If
            Else
                FixedString = FixedString & ShortStringLastChar
            End If
            ShortStringPrevChar = ShortStringLastChar
        Next i

        Return FixedString

    End Function

    'Ps - This function returns the original string, from which invalid name characters, actually illegal chars, were removed.
    'Pa - Actually illegal name
    'Outp - Cleaned up name
    'Note - Only 'change makers' should be added here. Thus, naming standards cannot 'ruin' the following code.
    'Timing - it is called from GetNameFromText WHEN one of its standard names is illegal.
    Private Function GetNameFromText_RemoveIllegalCharacters(ByVal InputText As String) As String
        ' Unlike the ASCII check in GetNameFromText_ApplyNameSettings, Char.IsLetterOrDigit
        ' accepts any Unicode letter or digit: "Save-File 1" gives "SaveFile1".
        Dim sChar As Char
        Dim lPos As Integer
        Dim sOutputString As String = ""

        For lPos = 1 To InputText.Length
            sChar = Mid(InputText, lPos, 1)

            If Char.IsLetterOrDigit(sChar) = True Or sChar.Equals("_"c) Then
                sOutputString = sOutputString & sChar
            End If
        Next lPos

        Return sOutputString

    End Function
    'Ps - This procedure builds the control text from the given control name, taking off the standard fragments
    '   - and splitting the words.
    'Pa - Current control name
    'Outp - New text
    'Note -
    'Timing - Event is raised by the command buttons that sync names and text fields (btnSyncText_Click), and by the naming
    '   - mechanism in txtName_Change.
    Private Function GetTextFromName(ByVal PrevText As String) As String
        ' Splits a camel-case name into words. "OpenURLFile" gives "Open URL file": a capital
        ' followed by a lower-case letter starts a lower-case word, and a run of capitals stays an
        ' upper-case word. Blank input, or a name that is blank once the standard fragment is
        ' taken off, gives an empty text.
        Dim lNdx As Integer, sChar As String = ""
        Dim sNewText As String = "", sPrevChar As String, sNextChar As String, sSpacedText As String
        Dim sModText As String = ""
        sPrevChar = ""
        sNextChar = ""

        If PrevText.Trim.Length = 0 Then Return ""

        'take off standard from initial string
        If m_bStdNotSupportedInThisDesigner = False Then
            ' The standard fragment is taken off whenever this designer supports standards, even
            ' with naming standards switched off.
            sNewText = GetTextFromName_TakeOffStandard(PrevText)
        Else
            sNewText = PrevText
        End If


        If sNewText.Trim.Length = 0 Then Return ""

        ' The first character is always upper-cased. The loop covers only the second through
        ' next-to-last characters because it reads one neighbour on each side.
        sModText = Mid(sNewText, 1, 1).ToUpper

        'write all the chars - and prepare to convert last char in the text
        For lNdx = 2 To sNewText.Length - 1
            sPrevChar = Mid(sNewText, lNdx - 1, 1)
            sChar = Mid(sNewText, lNdx, 1)
            sNextChar = Mid(sNewText, lNdx + 1, 1)

            'common condition
            If sChar.Equals(sChar.ToLower) Then
                'lower char
                sModText = sModText & sChar
            ElseIf sNextChar.Equals(sNextChar.ToLower) Then
                ' A capital followed by lower case starts a new lower-case word, so "FileAs"
                ' becomes "file as".
                sModText = sModText & " " & sChar.ToLower
            ElseIf sPrevChar.Equals(sPrevChar.ToLower) Then
                ' A capital after lower case and before another capital starts an upper-case word,
                ' such as an acronym.
                sModText = sModText & " " & sChar.ToUpper
            Else
                sModText = sModText & sChar.ToUpper
            End If

        Next lNdx


        ' The last character has no right neighbour and is handled on its own.
        If sNewText.Length <= 1 Then Return sModText
        sChar = Mid(sNewText, sNewText.Length, 1)
        If sChar.Equals(sChar.ToUpper) Then
            If sNewText.Length <= 1 Then
                sModText = sModText & sChar
            Else
                sPrevChar = Mid(sNewText, sNewText.Length - 1, 1)

                If sPrevChar.Equals(sPrevChar.ToUpper) Then
                    sModText = sModText & sChar
                Else
                    sModText = sModText & sChar.ToLower
                End If
            End If
        Else
            sModText = sModText & sChar
        End If

        sSpacedText = sModText

        ' In this second pass, a lone capital between two spaces is lowered, except "I".
        ' "GetAThing" becomes "Get A thing" in the first pass and "Get a thing" here.
        sModText = Mid(sSpacedText, 1, 1)

        'remove the automatically added spaces between each 2 chars, where necessary
        For lNdx = 2 To sSpacedText.Length - 1
            sPrevChar = Mid(sSpacedText, lNdx - 1, 1)
            sChar = Mid(sSpacedText, lNdx, 1)
            sNextChar = Mid(sSpacedText, lNdx + 1, 1)

            If sPrevChar.Equals(" ") And sNextChar.Equals(" ") And _
                    sChar.Equals(sChar.ToUpper) And Not sChar.Equals("I") Then
                sModText = sModText & sChar.ToLower
            Else
                sModText = sModText & sChar
            End If
        Next lNdx

        sModText = sModText & Mid(sNewText, sNewText.Length, 1)

        Return sModText


    End Function

    'Ps - Returns the original string, from which the standard name fragments are taken off.
    'Pa - NameWithStandard - A 'mixture' between generated standard and actual name
    'Outp - Actual name
    'Note -
    'Timing - it is called from GetTextFromName WHEN naming standards are in use.
    Private Function GetTextFromName_TakeOffStandard(ByVal NameWithStandard As String) As String
        Dim sTmp As String = ""
        Dim sStandard As String = ""
        Dim lPos As Integer

        Dim sRootStd As String = "" 'standard added before the name
        Dim sSuffixStd As String = "" 'standard added after the name

        ' The name is wrapped as "a" + name + "a" and passed through the name builder, and where
        ' this probe lands in the result shows which fragment the builder added. For example, if
        ' the builder prefixes "btn", the name "btnSave" gives the probe "abtnSavea" and the
        ' result "btnabtnSavea". The probe is found at position 4, and the prefix is the first 12
        ' - 9 = 3 characters, so "Save" is returned.
        Try


            ' add specific RootStd & SuffixStd to the actual name.
            sTmp = "a" & NameWithStandard & "a"

            'get full-standard name (root + actual + suffix)
            sStandard = m_oNameBuilder.GetStdControlName(sTmp, _
                                                          ComponentModel.TypeDescriptor.GetClassName(m_Control), _
                                                          m_FileType).Trim

            'get start position for actual input name
            lPos = InStr(sStandard, sTmp, CompareMethod.Text)

            ' InStr ignores case, so the probe is found even if the builder changed its case. The
            ' fragment checks below do compare case. When the probe is not found, no fragment can
            ' be separated and the name is returned unchanged.
            If lPos = 0 Then Return NameWithStandard

            'get standard ending (SuffixStd) or starting (RootStd), irrespectively of the actual name
            If lPos = 1 Then
                ' Probe at the start means everything after it is a suffix. This split assumes the
                ' builder adds either a suffix or a prefix, not both.
                sSuffixStd = sStandard.Substring(sTmp.Length, sStandard.Length - sTmp.Length)

                ' The suffix is removed only when the name really ends with it, compared with
                ' case. A suffix longer than the name makes Substring throw, and the catch returns
                ' the name unchanged.
                If NameWithStandard.Substring(NameWithStandard.Length - sSuffixStd.Length, sSuffixStd.Length).Equals(sSuffixStd) Then
                    'standard appears to be ending
                    Return NameWithStandard.Substring(0, NameWithStandard.Length - sSuffixStd.Length)
                Else
                    Return NameWithStandard
                End If
            Else
                ' Probe not at the start means the prefix length is the result length minus the
                ' probe length, e.g. 12 - 9 = 3.
                sRootStd = sStandard.Substring(0, sStandard.Length - sTmp.Length)

                If NameWithStandard.Substring(0, sRootStd.Length).Equals(sRootStd) Then
                    'standard appears to be starting
                    Return NameWithStandard.Substring(sRootStd.Length, NameWithStandard.Length - sRootStd.Length)
                Else
                    Return NameWithStandard
                End If
            End If

        Catch ex As Exception
            Return NameWithStandard
        End Try

    End Function

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' The timer is stopped first so a pending Elapsed does not write a hint after closing.
        ' Each step is guarded so the position save and base closing still run.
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
    'Ps - This sub automatically selects the contents of a textbox when the box is focus-ed
    'Pa - sender - Control that calls event
    'Pa - e - Event data
    'Outp - none
    Private Sub txtWords_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWords.Enter
        lblHint.Text = sHinttxtWords
        txtWords.SelectAll()
    End Sub
    'Ps - Sets the enabled status of the controls that depend on the name and text content, including the main form buttons.
    'Pa - none
    'Outp - none
    'Note -
    'Timing -
    Private Sub UpdateControlsStatus()
        Dim bTmp As Boolean


        On Error Resume Next

        ' OK and Apply need a non-blank name; Sync Text also needs an enabled text box.
        btnOK.Enabled = (txtName.Text.Trim.Length > 0)
        btnApply.Enabled = btnOK.Enabled
        btnSyncText.Enabled = (txtName.Text.Trim.Length > 0 And txtText.Enabled = True)


        ' Sync Name needs non-blank text, and with the first-words limit on, a word count that is
        ' neither empty nor "0".
        bTmp = (Not chkUseOnlyTextFirstWords.Checked) Or _
                        (chkUseOnlyTextFirstWords.Checked And Not (txtWords.Text.Trim.Length = 0 Or txtWords.Text.Trim.Equals("0")))
        btnSyncName.Enabled = (txtText.Text.Trim.Length > 0 And txtText.Enabled = True And bTmp)

        chkUseOnlyTextFirstWords.Enabled = txtText.Enabled
        txtWords.Enabled = chkUseOnlyTextFirstWords.Enabled And chkUseOnlyTextFirstWords.Checked
        If txtWords.Enabled = True Then
            ctlShape3.BackColor = SystemColors.Window
        Else
            ctlShape3.BackColor = SystemColors.Control
        End If
        lblWords.Enabled = chkUseOnlyTextFirstWords.Enabled
        chkConvertCarriageReturnsIntoUnderscores.Enabled = txtText.Enabled

    End Sub

    Private Sub txtWords_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWords.TextChanged
        UpdateControlsStatus()
    End Sub

    Private Sub chkUseOnlyTextFirstWords_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseOnlyTextFirstWords.CheckedChanged
        UpdateControlsStatus()
    End Sub


    'Ps - Releases resources and saves controls defaults.
    Private Sub NewControlSpyForm_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim lAutoFillValue As Integer

        On Error Resume Next

        'Save UI settings for next time:
        With m_oAppSettings_HKCU
            .SaveSetting(S_NEWCONTROLSPY_REG, "UseFirstWords", IIf(chkUseOnlyTextFirstWords.Checked = True, 1, 0))
            .SaveSetting(S_NEWCONTROLSPY_REG, "ConvertCrLf", IIf(chkConvertCarriageReturnsIntoUnderscores.Checked = True, 1, 0))
            .SaveSetting(S_NEWCONTROLSPY_REG, "Words", txtWords.Text)

            ' Uses the same 0/1/2 mapping read in FNewControlSpy_Activated, saved under the key
            ' for the current mode.
            If rdbAutoFillName.Checked Then
                lAutoFillValue = 0
            ElseIf rdbAutoFillText.Checked Then
                lAutoFillValue = 1
            Else
                lAutoFillValue = 2
            End If

            If m_bNewControl Then
                .SaveSetting(S_NEWCONTROLSPY_REG, "AutoFill_NewControl", lAutoFillValue)
            Else
                .SaveSetting(S_NEWCONTROLSPY_REG, "AutoFill", lAutoFillValue)
            End If
        End With

    End Sub


    'Ps - Sets the text selection in the name box: the part of the name that is not a standard fragment is selected.
    'Pa - none
    'Outp - none
    'Note -
    'Timing -
    Private Sub MakeRightSelectionFor_txtName()

        Try
            Dim lStartPos As Integer
            Dim sRawText As String

            sRawText = txtName.Text

            If sRawText.Length = 0 Then
                Exit Sub
            End If

            ' Selects only the part that is not a standard fragment: with a prefix "btn",
            ' "btnSave" selects 4 characters from index 3. If the part is not found, IndexOf gives
            ' -1, Select throws, and the whole name is selected.
            Dim sModText As String = GetTextFromName_TakeOffStandard(sRawText)
            'select text
            lStartPos = sRawText.IndexOf(sModText)
            'apply selection
            txtName.Select(lStartPos, sModText.Length)

        Catch ex As Exception
            txtName.SelectAll()
        End Try

    End Sub


    'Ps - Attempts to generate a unique control name starting from a prefix.
    'Pa - Desired prefix
    'Outp - A unique control name. If there is no such unique name, an empty string is returned.
    'Note - The procedures looks for a valid control name
    Private Function GetUniqueControlName(ByVal ControlName As String) As String
        'Array with numeric characters:
        Dim sNumber() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c}
        ' Returns ControlName if the service accepts it. Otherwise it returns the first accepted
        ' root plus a number from 1 to 999, where the root is the name without trailing digits: if
        ' "btnSave3" is rejected, "btnSave1", "btnSave2" and so on are tried. Returns an empty
        ' string when none is accepted or the service is missing.
        Dim oCollService As INameCreationService = Nothing
        Dim lNumber As Integer = 1
        Dim sNameRoot As String = ""

        Try
            oCollService = CType(m_oDesignerHost.GetService(System.Type.GetType("System.ComponentModel.Design.Serialization.INameCreationService,System")), System.ComponentModel.Design.Serialization.INameCreationService)

            If oCollService Is Nothing Then
                Return ""
            End If


            If oCollService.IsValidName(ControlName) = True Then
                Return ControlName
            End If

            'initialize AnswerRoot, and trim any trailing digits.
            sNameRoot = ControlName.TrimEnd(sNumber)
            While lNumber < 1000
                If oCollService.IsValidName(sNameRoot & lNumber.ToString) = True Then
                    Exit While
                End If
                lNumber = lNumber + 1
            End While

            If lNumber < 1000 Then
                Return sNameRoot & lNumber.ToString
            Else
                Return ""
            End If


        Catch ex As Exception
            Call Utils.ExceptionMessage("Exception while validating the control name.", ex)
            Return ""
        End Try
    End Function

    'Ps - Forces the control text update in the appropriate textbox, based on the actual contents of the name textbox.
    'Pa - sender - Object that raised the event
    '   - e - Event information
    'Outp - none
    'Note - The method is called when the user clicks on the command button that completes the empty or sub-standard text box
    'Timing - Event is raised when the end-user clicks on the 'button with a pagebreak' that syncs text with name.
    Private Sub btnSyncText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSyncText.Click

        ' While the text box is filled, txtText_TextChanged must not regenerate the name from it.
        ' The flag is restored at the end because the Try catches every error.
        m_bAllowChangingName = False

        Dim rxTmp As Regex
        Dim mchTmp As Match
        Dim mchBuildIn As MatchCollection

        Dim sShortString As String
        Dim sModString As String

        Try
            sShortString = ""
            sModString = ""

            ' Add a blank space before the uppercase char.
            ' Leave this 'space-delimiter' technique, because it is a great way to add the delimiter for CamelNotation
            rxTmp = New Regex("[A-Z]", RegexOptions.RightToLeft Or _
                                       RegexOptions.Singleline)
            ' Only ASCII capitals are split; underscores become spaces afterwards.
            sShortString = txtName.Text.Trim
            sModString = sShortString

            mchBuildIn = rxTmp.Matches(sModString)

            ' RightToLeft returns matches from the end, so each inserted space only shifts
            ' characters that were already handled. "SaveFileAs" gets spaces at indexes 8, 4 and
            ' 0, giving " Save File As", which is trimmed to "Save File As".
            For Each mchTmp In mchBuildIn
                sShortString = sShortString.Insert(mchTmp.Index, " ")
            Next

            'Replace underscores with spaces
            sShortString = sShortString.Replace("_", " ")

            txtText.Text = sShortString.Trim

            'Complete it with text-to-search-and-replace
            If Not m_bTextEdited Then
                ' Unless the text was edited by hand, the split result is replaced by
                ' GetTextFromName, which also takes off the standard fragment and lowers the
                ' words.
                txtText.Text = GetTextFromName(txtName.Text.Trim)
            End If

        Catch ex As Exception
            Call Utils.ExceptionMessage("Exception while changing the Text property.", ex)
        End Try

        m_bAllowChangingName = True

    End Sub

    'Ps - Forces the control name update in the appropriate textbox, based on the actual contents of the text textbox.
    'Pa - sender - Object that raised the event
    '   - e - Event information
    'Outp - none
    'Note - The method is called when the user clicks on the command button that completes the empty or sub-standard name box
    'Timing - Event is raised when the end-user clicks on the 'button with a pagebreak' that syncs name with text.
    Private Sub btnSyncName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSyncName.Click

        ' Stops txtName_TextChanged from regenerating the text while the name is written.
        m_bAllowChangingText = False
        Try
            txtName.Text = GetNameFromText(m_sPrevName, txtText.Text.Trim)
        Catch ex As Exception
            Call Utils.ExceptionMessage("Exception while changing the Name property.", ex)
        End Try

        m_bAllowChangingText = True

    End Sub
    'Ps - Monitors the txtName changes by updating the standards fragments.
    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged

        Call UpdateControlsStatus()

        'automatically generate the text by the name
        If m_bAllowChangingText And rdbAutoFillText.Checked Then
            ' Blocks txtText_TextChanged from writing the name back, which would otherwise make
            ' the two handlers call each other without end.
            m_bAllowChangingName = False
            Try
                txtText.Text = GetTextFromName(txtName.Text.Trim)
            Catch ex As Exception
                Call Utils.ExceptionMessage("Exception while changing the Text property.", ex)
            End Try
            m_bAllowChangingName = True
        End If
    End Sub
    'Ps - Monitors the txtText changes by updating the name box.
    Private Sub txtText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtText.TextChanged

        Call UpdateControlsStatus()

        'automatically generate the name by the text
        If m_bAllowChangingName And rdbAutoFillName.Checked Then
            ' Blocks txtName_TextChanged from writing the text back while the name is generated.
            m_bAllowChangingText = False
            Try
                txtName.Text = GetNameFromText(m_sPrevName, txtText.Text.Trim)
            Catch ex As Exception
                Call Utils.ExceptionMessage("Exception while changing the Name property.", ex)
            End Try
            m_bAllowChangingText = True
        End If

    End Sub


    'Ps - This sub sets the hints that appear at the bottom of the form
    'Pa - sender - object that rise event
    '   - e - event argument
    'Outp - none
    'Note -
    'Timing - When the controls on the form get the focus
    Private Sub txtName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Enter
        lblHint.Text = sHinttxtName
        If rdbAutoFillText.Checked Then lblHint.Text = lblHint.Text & " The control's 'Text' property will be autogenerated while typing."
        'select text
        If txtName.Text.Length > 0 AndAlso m_bEnableText = True Then
            Call MakeRightSelectionFor_txtName()
        Else
            txtName.SelectAll()
        End If

    End Sub
    Private Sub btnSyncName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSyncName.Enter
        lblHint.Text = sHintbtnSyncName
    End Sub
    Private Sub btnSyncText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSyncText.Enter
        lblHint.Text = sHintbtnSyncText
    End Sub
    Private Sub txtText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.Enter
        lblHint.Text = sHinttxtText
        If rdbAutoFillName.Checked Then lblHint.Text = lblHint.Text & " The control's 'Name' will be autogenerated."
        'select text
        txtText.SelectAll()
    End Sub
    Private Sub chkUseOnlyTextFirstWords_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseOnlyTextFirstWords.Enter
        lblHint.Text = sHintchkUseOnlyTextFirstWords
    End Sub
    Private Sub chkConvertCarriageReturnsIntoUnderscores_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConvertCarriageReturnsIntoUnderscores.Enter
        lblHint.Text = sHintchkConvertCarriageReturnsIntoUnderscores
    End Sub
    Private Sub btnOK_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Enter
        lblHint.Text = sHintbtnOK
    End Sub
    Private Sub btnApply_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Enter
        lblHint.Text = sHintbtnApply
    End Sub
    Private Sub btnCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Enter
        lblHint.Text = sHintbtnCancel
    End Sub

    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click

        Dim oStandardsManager As StandardsManager
        Dim oAxEx As Utility.SyvoRixException

        Try

            'set statusbar text
            m_dteMain.StatusBar.Text = "Loading the Naming Standards Manager..."

            'show system standards efficiently
            Try
                ' The manager shows its designer section while this setting is 1. The Finally
                ' block resets it to 0 even when the manager fails.
                m_oAppSettings_HKCU.SaveSetting("Code Builders\Naming Standards", "ShowDesignerSection", 1)
            Catch
                'continue
            End Try
            '-----------------------------------------------------------------------
            oStandardsManager = New StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_oWorkspace)
            oStandardsManager.ShowManager()
            oStandardsManager = Nothing
            ' The builder is recreated after the manager closes so edited standards apply to the
            ' next generated name.
            m_oNameBuilder = Nothing
            m_oNameBuilder = New CNameBuilder
            m_oNameBuilder.Init(m_dteMain, _
                                    m_addinMain, _
                                    m_oAppSettings_HKCU, _
                                    m_oAppSettings_HKLM, _
                                    m_oDBServer.gDbCode, _
                                    m_oDBServer.gDbTeam, _
                                    m_oWorkspace)

        Catch oAxEx
            ' Utility.SyvoRixException is rethrown unchanged. Its catch must stay before the
            ' general Exception catch.
            Throw
        Catch ex As Exception
            Call Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                            "SyvoRix.CodeSMART2008_2K3.Various.NewControlSpyForm.btnStandards_Click (System.Object, System.EventArgs)", ex)
        Finally
            'Save the setting for the StandardsTree in the registry.
            Try
                m_oAppSettings_HKCU.SaveSetting("Code Builders\Naming Standards", "ShowDesignerSection", 0)
            Catch
                'continue
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Each picture is visible only beside its checked radio button. Clicking it moves to the next
    ''' mode: name, then text, then none, then name again.
    ''' </summary>
    Private Sub picAutoFillName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picAutoFillName.Click
        On Error Resume Next
        rdbAutoFillText.Checked = True
        rdbAutoFillText.Focus()
    End Sub

    Private Sub picAutoFillText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picAutoFillText.Click
        On Error Resume Next
        rdbNoAutoFill.Checked = True
        rdbNoAutoFill.Focus()
    End Sub

    Private Sub picNoFill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picNoFill.Click
        On Error Resume Next
        rdbAutoFillName.Checked = True
        rdbAutoFillName.Focus()
    End Sub

    Private Sub SetPicturesStatus(ByVal bOne As Boolean, ByVal bTwo As Boolean, ByVal bThree As Boolean)
        picAutoFillName.Visible = bOne
        picAutoFillText.Visible = bTwo
        picNoFill.Visible = bThree
    End Sub
    Private Sub rdbAutoFillName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbAutoFillName.Click
        Call SetPicturesStatus(True, False, False)
    End Sub
    Private Sub rdbAutoFillText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbAutoFillText.Click
        Call SetPicturesStatus(False, True, False)
    End Sub
    Private Sub rdbNoAutoFill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbNoAutoFill.Click
        Call SetPicturesStatus(False, False, True)
    End Sub

    Private Sub NewControlSpyForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ' Centres the pictures on txtName: with Left 100 and Width 200 they go to 100 + 100 - 6 =
        ' 194.
        Dim lLeft As Integer = CInt(txtName.Left + txtName.Width / 2 - 6)
        SuspendLayout()
        picAutoFillName.Left = lLeft
        picAutoFillText.Left = lLeft
        picNoFill.Left = lLeft
        ResumeLayout(True)
    End Sub

    Private Sub rdbAutoFillName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbAutoFillName.Enter
        lblHint.Text = sHintrdbAutoFillName
    End Sub

    Private Sub rdbAutoFillText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbAutoFillText.Enter
        lblHint.Text = sHintrdbAutoFillText
    End Sub

    Private Sub rdbNoAutoFill_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbNoAutoFill.Enter
        lblHint.Text = sHintrdbNoAutoFill
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            m_oSupport.htmlhelp.ShowTopic("htm\DesignerTools_ChangeNameAndTextProperties.htm")
        Catch ex As Exception
            Call Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    Private Sub btnHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Enter
        lblHint.Text = sHintbtnHelp
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        ' initialization code.
        ' *************************************************
        Dim lMoveLeft As Integer = CInt(txtName.Left + txtName.Width / 2 - 6)
        Dim lTop As Integer = ctlShape1.Top + ctlShape1.Height
        SuspendLayout()
        picAutoFillName.Left = lMoveLeft
        picAutoFillText.Left = lMoveLeft
        picNoFill.Left = lMoveLeft
        picAutoFillName.Top = lTop
        picAutoFillText.Top = lTop
        picNoFill.Top = lTop
        ResumeLayout(True)

        'position the form
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        ' The FormRestore created here is the one OnClosing uses to save the position.
        With Me
            .AutoScale = False
            m_oFormRestore.GetPosition(Me)
            'initialize hint fields - use only once
            SetHintVariables()
            ClearDescription(-1, -1)
        End With


    End Sub

    Private Sub SetHintVariables()

        sHinttxtWords = "Enter here the number of words from the control's 'Text' property used to generate the control's 'Name'."
        sHinttxtName = "Change the control's 'Name' property."
        sHintbtnSyncName = "Completes the control name in the corresponding text box, based on the 'Text' property value and defined naming standards."
        sHintbtnSyncText = "Completes the 'Text' property value in the corresponding text box based on the control name and defined naming standards."
        sHinttxtText = "Change the control's 'Text' property."
        sHintchkUseOnlyTextFirstWords = "If checked, the control name will be generated from the 'Text' property value by using a specialized algorithm."
        sHintchkConvertCarriageReturnsIntoUnderscores = "If checked, the control name will be generated from the 'Text' property by using a specialized algorithm."
        sHintbtnOK = "Click to apply changes (this wizard will close)."
        sHintbtnApply = "Click this button in order to apply changes (this wizard will remain open)."
        sHintbtnCancel = "Click to cancel changes and close this dialog."
        sHintrdbAutoFillName = "The control name will be autogenerated while changing the 'Text' property in the corresponding text box."
        sHintrdbAutoFillText = "The 'Text' property will be autogenerated while changing the control name in the corresponding text box."
        sHintrdbNoAutoFill = "No text generation is made while changing either the 'Name' or the 'Text' properties in the corresponding text boxes (use the command buttons instead)."
        sHintbtnHelp = "Click to view this subsystem's online documentation."
        sHintbtnStandards = "Opens the 'Naming Standards Manager' so that you will be able to review the current settings."

    End Sub

    Dim sDelayedHint As String
    Dim sHinttxtWords As String
    Dim sHinttxtName As String
    Dim sHintbtnSyncName As String
    Dim sHintbtnSyncText As String
    Dim sHinttxtText As String
    Dim sHintchkUseOnlyTextFirstWords As String
    Dim sHintchkConvertCarriageReturnsIntoUnderscores As String
    Dim sHintbtnOK As String
    Dim sHintbtnApply As String
    Dim sHintbtnCancel As String
    Dim sHintrdbAutoFillName As String
    Dim sHintrdbAutoFillText As String
    Dim sHintrdbNoAutoFill As String
    Dim sHintbtnHelp As String
    Dim sHintbtnStandards As String


    Private Sub txtWords_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtWords.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHinttxtWords)
    End Sub
    Private Sub txtName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtName.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHinttxtName)
    End Sub
    Private Sub btnSyncName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSyncName.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnSyncName)
    End Sub
    Private Sub btnSyncText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSyncText.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnSyncText)
    End Sub
    Private Sub txtText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtText.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHinttxtText)
    End Sub
    Private Sub chkUseOnlyTextFirstWords_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkUseOnlyTextFirstWords.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintchkUseOnlyTextFirstWords)
    End Sub
    Private Sub chkConvertCarriageReturnsIntoUnderscores_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkConvertCarriageReturnsIntoUnderscores.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintchkConvertCarriageReturnsIntoUnderscores)
    End Sub
    Private Sub btnOK_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnOK)
    End Sub

    Private Sub btnApply_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnApply.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnApply)
    End Sub
    Private Sub btnCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnCancel)
    End Sub

    Private Sub rdbAutoFillName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbAutoFillName.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintrdbAutoFillName)
    End Sub
    Private Sub rdbAutoFillText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbAutoFillText.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintrdbAutoFillText)
    End Sub
    Private Sub rdbNoAutoFill_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbNoAutoFill.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintrdbNoAutoFill)
    End Sub

    Private Sub btnHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnHelp.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnHelp)
    End Sub
    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub


    'Ps - Clears the description.
    'Pa - Current X, Y
    'Outp - none
    'Note -
    'Timing - called by the form's mouse move handler and when the form is loaded
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        Call SetDelayedHint(X, Y, "")

    End Sub

    'Ps - Sets the timer that delays the hint, so the end user has time to read it.
    'Pa - X,Y, and the hint stored in sHint
    'Outp -
    'Note -
    'Timing -
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        'check if the mousemove is on the same control.
        If Not ShowDescription(X, Y) Then Exit Sub


        ' The same hint does not restart the countdown, so moving within one control shows its
        ' hint 500 ms after first entering it.
        If sHint = sDelayedHint Then Exit Sub


        sDelayedHint = sHint

        ' The timer is created on first use; the WithEvents field hooks the Elapsed handler to the
        ' new timer.
        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New Timers.Timer
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Stop followed by Start restarts the 500 ms countdown.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()


    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes the timer fire once per hint change instead of repeating.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub

    'Ps - Determines if the mouse has moved since the last time the quick help clue was shown
    'Pa - X, Y coordinates of the moving mouse
    'Outp - True or false - should or not show the description
    'Timing -
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' Static locals keep the last position between calls. (-1, -1) always passes, and a
        ' MouseMove at the same position as the last call is ignored.
        Static lastX As Integer, lastY As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf lastX = X And lastY = Y Then
            ShowDescription = False
        Else
            lastX = X
            lastY = Y
            ShowDescription = True
        End If

    End Function

    ''' <summary>
    ''' Moving over the form background brings back the default hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Call ClearDescription(e.X, e.Y)
    End Sub


    ' handle collision between delete & backspace keys and the name/text synchronization
    Private Sub txtText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtText.KeyDown
        ' The name is read before the selection is cleared, because clearing txtText can
        ' regenerate txtName through txtText_TextChanged. Writing it back restores the name as it
        ' was before the key.
        Dim sName As String = txtName.Text.Trim
        Select Case e.KeyCode
            Case Keys.Back, Keys.Delete
                txtText.SelectedText = ""
                txtName.Text = sName
        End Select
    End Sub

End Class
