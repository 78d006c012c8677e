' Edits the Name and Text properties of a component on a form designer, either right after it is
' dropped (HandleNewControl) or when it is selected (HandleSelectedControl). Both entry points
' read the current name and text through DesignerHelper, fill the two boxes and show the form
' modally. While the dialog is open, the text handlers can derive one box from the other in either
' direction: the naming-standards builder adds or strips a standard affix, and the designer's
' INameCreationService keeps names valid and unique. OK and Apply write both values back inside
' one DesignerTransaction, and the dialog options and window position are read from and saved to
' the current-user settings.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region


Imports System.Text.RegularExpressions
Imports SyvoRix.CodeSMART2008_2K5.Globals


Friend Class NewControlSpyForm
    ''' <summary>
    ''' Section name under which each dialog option (first-words, CrLf conversion, word count and
    ''' both autofill modes) is stored in the current-user settings.
    ''' </summary>
    Private Const S_NEWCONTROLSPY_REG As String = "NewControlSpy"

    Private m_dteMain As EnvDTE.DTE, m_addinMain As EnvDTE.AddIn
    ''' <summary>
    ''' The HKCU object holds the dialog options, the standards switch and the window position; both
    ''' objects are also handed on to the name builder and the Standards Manager.
    ''' </summary>
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings, m_oAppSettings_HKLM As CyvaTor.CAppSettings
    ''' <summary>
    ''' Passed on unchanged to the name builder's Init and to the Standards Manager.
    ''' </summary>
    Private m_oDBServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer
    Private m_oWorkspace As DAO.Workspace
    Private m_oSupport As CyvaTor.CSuppGlobal

    ''' <summary>
    ''' Created in OnLoad and released in OnClosing after the window position is saved.
    ''' </summary>
    Private m_oFormRestore As SyvoRix.CodeSMART2008_2K5.Globals.FormRestore

    ''' <summary>
    ''' Produces standard names for a component class and file type; rebuilt in btnStandards_Click
    ''' so that edits made in the Standards Manager take effect.
    ''' </summary>
    Private m_oNameBuilder As AxCsNamingStandardsNet2K5.CNameBuilder

    ''' <summary>
    ''' Host of the form being designed; it supplies the transaction in UpdateControlSettings, the
    ''' name-creation service and the component container used for lookups.
    ''' </summary>
    Private m_oDesignerHost As System.ComponentModel.Design.IDesignerHost
    ''' <summary>
    ''' Recreated on every HandleNewControl and HandleSelectedControl call; every property read and
    ''' write on m_Control goes through it.
    ''' </summary>
    Private m_oDesignerHelper As SyvoRix.CodeSMART2008_2K5.Various.SubsystemDesigner.DesignerHelper

    ''' <summary>
    ''' Read from the "Naming Standards"/"Enable" setting in the constructor; when False, generated
    ''' names get no standard affix from the builder.
    ''' </summary>
    Private m_bUseStandards As Boolean = False
    ''' <summary>
    ''' True when the active document's language is not the supported VB/C# pair; then no builder
    ''' call is made for names, and GetTextFromName keeps the full name without stripping an affix.
    ''' </summary>
    Private m_bStdNotSupportedInThisDesigner As Boolean = False
    ''' <summary>
    ''' True only when the component has a Text property that DesignerHelper reports as browsable;
    ''' it gates the text box, both sync buttons and whether Text is compared and written back.
    ''' </summary>
    Private m_bEnableText As Boolean
    ''' <summary>
    ''' Selects the dialog title and which autofill key (AutoFill_NewControl or AutoFill) is read in
    ''' Activated and saved in Closed.
    ''' </summary>
    Private m_bNewControl As Boolean

    ''' <summary>
    ''' Both flags are reset to False on every activation; btnSyncText_Click replaces its regex
    ''' result with GetTextFromName only while m_bTextEdited is False.
    ''' </summary>
    Private m_bNameEdited As Boolean
    Private m_bTextEdited As Boolean

    ''' <summary>
    ''' Name and Text read from the component when the dialog was opened; UpdateControlSettings
    ''' compares the boxes against them, and they are not refreshed after an apply.
    ''' </summary>
    Private m_sPrevName As String = ""
    Private m_sPrevText As String = ""
    Private m_Control As ComponentModel.IComponent
    ''' <summary>
    ''' File type of the active document; it is set only in the constructor and passed to every
    ''' GetStdControlName call.
    ''' </summary>
    Private m_FileType As CyvaTor.EFileType

    ''' <summary>
    ''' Re-entrancy guards: when one box's TextChanged handler writes the other box, it clears the
    ''' opposite flag so the second handler does not write back and loop.
    ''' </summary>
    Private m_bAllowChangingName As Boolean, m_bAllowChangingText As Boolean
    ''' <summary>
    ''' Chooses the box that gets focus in Activated: True focuses txtName, False focuses txtText;
    ''' HandleNewControl always passes False.
    ''' </summary>
    Private m_bSelectName As Boolean

    ''' <summary>
    ''' Declaration of the event to handle the click on apply button
    ''' </summary>
    ''' <param name="ControlName">The new control name if successful changes</param>
    Public Event ApplyChanges(ByVal ControlName As String)

    ''' <summary>
    ''' Stores the host objects, reads the standards switch, prepares HTML help, decides whether
    ''' standards apply to the active document's language and initialises the name builder with
    ''' gDbCode and gDbTeam from DBServerObject. The DTE must have an active document, because its
    ''' file type is read here.
    ''' </summary>
    Public Sub New(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, ByVal DBServerObject As SyvoRix.CodeSMART2008_2K5.Globals.DbServer, ByVal WorkspaceObject As DAO.Workspace)


        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_dteMain = DTEObject : m_addinMain = AddInObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = DBServerObject
        m_oWorkspace = WorkspaceObject

        ' The stored value is converted to Boolean, with default 1 meaning standards are on when
        ' nothing is stored.
        Me.m_bUseStandards = CType(m_oAppSettings_HKCU.GetSetting("Naming Standards", "Enable", 1), Boolean)
        m_oSupport = New CyvaTor.CSuppGlobal()
        m_oSupport.InitHtmlHelp()

        'Designers and control types for which the standards are not implemented, insofar are in a project using another language
        m_bStdNotSupportedInThisDesigner = (Not Utils.IsActiveDocumentLanguageSupported(DTEObject, Globals.ELanguageType.eltVbNetCBoth))

        m_sPrevName = "'" : m_sPrevText = ""

        Dim objMySupport As New CyvaTor.CDTESupport()
        m_FileType = objMySupport.FileType(m_dteMain.ActiveDocument)
        objMySupport = Nothing

        m_bNewControl = True

        m_oNameBuilder = Nothing
        ' Init must run before any GetStdControlName call made by the handlers below.
        m_oNameBuilder = New AxCsNamingStandardsNet2K5.CNameBuilder()
        m_oNameBuilder.Init(DTEObject, AddInObject, AppSettingsObject_HKCU, AppSettingsObject_HKLM, DBServerObject.gDbCode, DBServerObject.gDbTeam, WorkspaceObject)
    End Sub

    ''' <summary>
    ''' Prepares and shows the dialog for a freshly added component, pre-filling txtName with a
    ''' standard name when standards apply. Returns False without showing anything when an argument
    ''' is missing or the component has no Name. Otherwise it returns btnApply's state when the
    ''' modal dialog closes; UpdateControlsStatus enables that button for a non-empty name, and
    ''' btnApply_Click clears it after a successful apply.
    ''' </summary>
    Public Function HandleNewControl(ByVal Control As ComponentModel.IComponent, ByVal oDesignerHost As ComponentModel.Design.IDesignerHost) As Boolean
        ' called AFTER the control has been added and AFTER any visual change done by the user at design time.
        ' (changes in the property grid, if visible, are performed on properties before this procedure is called)

        Dim sNewName As String = "", sUniqueNewName As String = ""
        ' Starting as False makes each early exit and the exception path return False.
        HandleNewControl = False
        If Control Is Nothing Then Return False
        If oDesignerHost Is Nothing Then Exit Function

        ' Both guards start open so the autofill handlers can react to the pre-filling below.
        m_bAllowChangingName = True : m_bAllowChangingText = True

        Try

            ' so, load "stuff" and then show the form
            m_oDesignerHelper = New SyvoRix.CodeSMART2008_2K5.Various.SubsystemDesigner.DesignerHelper()

            m_sPrevName = m_oDesignerHelper.PropertyValue(Control, "Name")
            ' A component with no readable Name cannot be renamed, so the dialog is not shown.
            If m_sPrevName.Length = 0 Then Exit Function

            ' Unlike HandleSelectedControl, the font is copied here even when Text is not
            ' editable.
            SetTextFont(Control)

            ' new one
            m_bNewControl = True
            m_Control = Control : m_oDesignerHost = oDesignerHost

            Me.m_bEnableText = (m_oDesignerHelper.HasProperty(m_Control, "Text") AndAlso (m_oDesignerHelper.IsPropertyBrowsable(m_Control, "Text") = CodeBuilder.EDynamicTriState.dtsTrue))
            If m_bEnableText Then m_sPrevText = m_oDesignerHelper.PropertyValue(m_Control, "Text")
            btnSyncName.Enabled = m_bEnableText : btnSyncText.Enabled = m_bEnableText : lblText.Enabled = m_bEnableText : txtText.Enabled = m_bEnableText

            sNewName = ""
            ' Three cases: when standards are unsupported for this language, the old name is kept;
            ' when they are supported but switched off, sNewName stays empty, which also keeps the
            ' old name below; otherwise the builder proposes a standard name.
            If Not m_bStdNotSupportedInThisDesigner Then
                If Me.m_bUseStandards Then
                    ' 25.0 Apr 2007: due to the phantom error on line "m_oNameBuilder = New AxCsNamingStandards.CNameBuilder()" (never the same in time), this "On Error" will be controlled by application standards
                    Try
                        ' A builder failure only leaves sNewName empty, so the dialog still opens
                        ' with the current name.
                        sNewName = m_oNameBuilder.GetStdControlName(m_sPrevName, System.ComponentModel.TypeDescriptor.GetClassName(m_Control), m_FileType)
                        sNewName = sNewName.Trim
                    Catch
                        sNewName = ""
                    End Try
                End If
            Else
                ' no check against standards
                sNewName = m_sPrevName
            End If

            ' A proposal that differs from the old name by more than case goes through
            ' GetUniqueControlName, and an empty unique result falls back to the proposal itself.
            ' A proposal that differs only in case, such as button1 versus Button1, names the same
            ' component and is shown without the uniqueness check.
            If sNewName.Length > 0 Then
                ' to check only if standards are applied
                If Not sNewName.Equals(m_sPrevName) Then
                    If Not sNewName.ToLower.Equals(m_sPrevName.ToLower) Then
                        sUniqueNewName = GetUniqueControlName(sNewName).Trim
                    Else
                        sUniqueNewName = ""
                    End If
                    If sUniqueNewName.Length > 0 Then
                        txtName.Text = sUniqueNewName
                    Else
                        txtName.Text = sNewName
                    End If
                Else
                    txtName.Text = m_sPrevName
                End If
            Else
                txtName.Text = m_sPrevName
            End If
            ' Assigning txtText after txtName fires txtText_TextChanged, so if the name-autofill
            ' radio button is already checked the name can be regenerated from the old text; the
            ' stored autofill mode is applied only later, in Activated.
            txtText.Text = m_sPrevText

            Me.Text = "New Control: " & m_sPrevName

            ' Enables OK and Apply from the pre-filled name; HandleNewControl does not set
            ' btnApply anywhere else.
            UpdateControlsStatus()
            m_bSelectName = False
            ' Blocks until the dialog closes; Activated loads the stored options and sets focus
            ' once the window appears.
            Me.ShowDialog()

            ' The result reflects only btnApply's state, not which button closed the dialog.
            Return Me.btnApply.Enabled

        Catch ex As System.Exception
            Utils.ExceptionMessage("Exception while handling the newly added control.", ex)
        End Try

    End Function

    ''' <summary>
    ''' Shows the dialog for an already selected component with its current Name and Text;
    ''' bSelectName chooses whether txtName or txtText gets focus. Returns the name in txtName only
    ''' when Apply is still enabled and the dialog closed with DialogResult OK. Otherwise it returns
    ''' an empty string, including for missing arguments, an empty Name or an exception.
    ''' </summary>
    Public Function HandleSelectedControl(ByVal Control As ComponentModel.IComponent, ByVal oDesignerHost As ComponentModel.Design.IDesignerHost, Optional ByVal bSelectName As Boolean = True) As String
        ' called BEFORE any change in the property grid; changes are NOT applied to the control till the user clicks OK or Apply.

        Dim sChangedName As String = ""

        Try
            ' Exit Try jumps to the final Return, so invalid input yields an empty string.
            If Control Is Nothing OrElse oDesignerHost Is Nothing Then Exit Try

            m_bAllowChangingName = True : m_bAllowChangingText = True

            m_bNewControl = False

            m_Control = Control : m_oDesignerHost = oDesignerHost

            m_oDesignerHelper = New SyvoRix.CodeSMART2008_2K5.Various.SubsystemDesigner.DesignerHelper()
            m_sPrevName = m_oDesignerHelper.PropertyValue(m_Control, "Name")
            If m_sPrevName.Length = 0 Then Exit Try

            Me.m_bEnableText = (m_oDesignerHelper.HasProperty(m_Control, "Text") AndAlso (m_oDesignerHelper.IsPropertyBrowsable(m_Control, "Text") = CodeBuilder.EDynamicTriState.dtsTrue))
            If m_bEnableText Then m_sPrevText = m_oDesignerHelper.PropertyValue(m_Control, "Text")
            ' Here the font is copied only when Text is editable.
            If m_bEnableText Then SetTextFont(Control)
            btnSyncName.Enabled = m_bEnableText : btnSyncText.Enabled = m_bEnableText : lblText.Enabled = m_bEnableText : txtText.Enabled = m_bEnableText
            txtName.Text = m_sPrevName : txtText.Text = m_sPrevText
            btnApply.Enabled = False

            Me.Text = "Selected Control: " & m_sPrevName

            ' UpdateControlsStatus sets btnApply from the name just assigned, so the False above
            ' holds only until this call.
            UpdateControlsStatus()
            m_bSelectName = bSelectName
            ' After the dialog closes, a non-empty result also needs DialogResult OK, which
            ' btnOK_Click resets to None when UpdateControlSettings fails.
            Me.ShowDialog()

            ' so the result is both about name and text
            If Me.btnApply.Enabled AndAlso Me.DialogResult = System.Windows.Forms.DialogResult.OK Then sChangedName = txtName.Text

        Catch ex As System.Exception
            Utils.ExceptionMessage("Exception while handling the selected control.", ex)
        End Try

        Return sChangedName

    End Function

    ''' <summary>
    ''' Makes txtText show the component's font face, style, unit and character set while keeping
    ''' txtText's own size. Any failure, such as a component without a Font property, leaves the
    ''' current font as it was.
    ''' </summary>
    Private Sub SetTextFont(ByVal Control As ComponentModel.IComponent)
        Try
            Dim oFont As System.Drawing.Font, sizeFont As System.Drawing.Font
            ' Obtain the font in the control
            Dim propDesc As ComponentModel.PropertyDescriptor
            Dim properties As ComponentModel.PropertyDescriptorCollection = Nothing

            ' size so far
            sizeFont = Me.txtText.Font

            properties = System.ComponentModel.TypeDescriptor.GetProperties(Control)
            propDesc = properties("Font")
            oFont = CType(propDesc.GetValue(Control), Font)
            ' maintain size
            Me.txtText.Font = New System.Drawing.Font(oFont.Name, sizeFont.Size, oFont.Style, oFont.Unit, oFont.GdiCharSet)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Closes only after UpdateControlSettings succeeds; on failure, focus returns to txtName and
    ''' DialogResult is set to None so the modal dialog stays open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If UpdateControlSettings() Then
                Me.Close()
            Else
                Me.txtName.Focus()
                Me.DialogResult = System.Windows.Forms.DialogResult.None
            End If
        Catch ex As System.Exception
            Utils.ExceptionMessage("Exception while performing the changes.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the changes while keeping the dialog open, then disables Apply until the next edit
    ''' re-enables it through UpdateControlsStatus, and raises ApplyChanges with the new name. No
    ''' event is raised when the update fails.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Try
            If UpdateControlSettings() Then
                Me.btnApply.Enabled = False
                Me.txtName.Focus()
                RaiseEvent ApplyChanges(Me.txtName.Text)
            End If
        Catch ex As System.Exception
            Utils.ExceptionMessage("Exception while applying new control settings.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without writing anything to the component.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the edited Name and Text to the component inside one designer transaction, so both
    ''' changes commit together or are cancelled together. Returns True when nothing differs or both
    ''' writes succeed. Returns False, after cancelling the transaction, when the name fails
    ''' validation or a property write throws.
    ''' </summary>
    Private Function UpdateControlSettings() As Boolean

        Dim sNewName As String = "", sNewText As String = ""
        Dim bNameDifferent As Boolean, bTextDifferent As Boolean
        Dim oChg As System.ComponentModel.Design.DesignerTransaction
        Dim oSite As ComponentModel.ISite

        ' The name is trimmed but the text is kept as typed, so leading or trailing spaces in the
        ' text count as a change.
        sNewName = Me.txtName.Text.Trim()
        sNewText = Me.txtText.Text

        ' A binary comparison makes a case-only rename, such as button1 to Button1, count as a
        ' change.
        bNameDifferent = (StrComp(m_sPrevName, sNewName, CompareMethod.Binary) <> 0)
        ' Text is left out entirely when the component has no browsable Text property.
        bTextDifferent = (Me.m_bEnableText AndAlso (StrComp(m_sPrevText, sNewText, CompareMethod.Binary) <> 0))

        If Not (bNameDifferent Or bTextDifferent) Then Return True ' nothing to change

        ' Opened only after the early return, so an OK or Apply that changes nothing creates no
        ' transaction.
        oChg = m_oDesignerHost.CreateTransaction("Change Name and Text")

        If bNameDifferent Then
            ' Validation runs inside the transaction, so a rejected name cancels it before
            ' anything is written.
            If Not Me.ValidateControlName(sNewName) Then
                oChg.Cancel() : txtName.Focus() : Return False 'throw out
            End If

            Try
                ' When DesignerHelper reports that it could not set Name, the site's Name is
                ' assigned directly; a component without a site is then left with its old name
                ' while the method continues.
                If Not (m_oDesignerHelper.SetPropertyValue(m_Control, "Name", sNewName, False)) Then
                    ' if SetPropertyValue returns false, the component can't be found in the container. Try to set it directly.
                    ' At this point so we "cheat" and directly assign the site name.
                    Try
                        oSite = m_Control.Site : If Not (oSite Is Nothing) Then oSite.Name = sNewName
                    Catch
                        ' try to remove the possible action before the error
                        oChg.Cancel() : txtName.Focus() : Return False
                    End Try
                End If
            Catch ex As System.Exception
                Utils.ExceptionMessage("Exception while setting the control's name.", ex)
                oChg.Cancel() : Return False
            End Try

            ' The title is re-read from the component so it shows the name actually applied;
            ' m_sPrevName is not updated here.
            Me.Text = "Selected Control: " & CStr(m_oDesignerHelper.PropertyValue(m_Control, "Name"))
        End If

        If bTextDifferent Then
            Try
                ' A failed text write cancels the transaction, which attempts to roll back a name
                ' already set inside it.
                m_oDesignerHelper.SetPropertyValue(m_Control, "Text", sNewText, True)
            Catch ex As System.Exception
                Utils.ExceptionMessage("Exception while setting the control's text.", ex)
                oChg.Cancel() : Return False
            End Try
        End If

        ' Committed only after every requested write has succeeded.
        oChg.Commit()

        Return True

    End Function
    ''' <summary>
    ''' Returns whether the project file containing the active document exists on disk; any failure
    ''' along the chain, such as no active document, gives False.
    ''' </summary>
    Private Function ProjectFileExists() As Boolean
        ' Used because if ve.m_oDTE.ActiveDocument is invalid (non-existent) then m_oDesignerHelper can't perform the check "m_oDesignerHelper.HasProperty(m_Control, "Name")"
        ' (but there is no error)
        Try : Return System.IO.File.Exists(m_dteMain.ActiveDocument.ProjectItem.ContainingProject.FullName) : Catch : Return False : End Try
    End Function

    ''' <summary>
    ''' Accepts a name when the designer's INameCreationService calls it valid. A rejected name is
    ''' still accepted when the container's component under that name is m_Control itself, so a
    ''' case-only rename of the same component passes. If that name belongs to another component, or
    ''' to none, a message is shown and the name is rejected; a missing service or any exception
    ''' also rejects it.
    ''' </summary>
    Private Function ValidateControlName(ByVal Name As String) As Boolean

        Dim oNCS As System.ComponentModel.Design.Serialization.INameCreationService
        Dim oComponent As ComponentModel.IComponent
        oNCS = Nothing : oComponent = Nothing

        Try
            ' Get the NCS service First
            Try : oNCS = CType(m_oDesignerHost.GetService(System.Type.GetType("System.ComponentModel.Design.Serialization.INameCreationService,System")), System.ComponentModel.Design.Serialization.INameCreationService) : Catch : End Try
            ' Without the service no name can be checked, so the rename is refused without a
            ' message.
            If oNCS Is Nothing Then Return False

            If Not oNCS.IsValidName(Name) Then
                ' A lookup that throws or finds nothing leads to the invalid-name message below.
                Try : oComponent = m_oDesignerHost.Container.Components(Name) : Catch ex As System.Exception : oComponent = Nothing : End Try
                If Not oComponent Is Nothing Then
                    If oComponent Is Me.m_Control Then oComponent = Nothing : Return True ' change of case is not a problem (we are not checking the naming standards here)
                    MsgBox("There is already a component named '" & Name & "'." + vbCrLf + "Components must have unique names and names must be case-insensitive." & _
                                                 "A name also cannot conflict with the name of any component in an inherited class.", MsgBoxStyle.Exclamation, "CodeSMART")
                    oComponent = Nothing : Return False
                Else
                    MsgBox("Invalid control name '" & Name & "'.", MsgBoxStyle.Exclamation, "CodeSMART")
                    Return False
                End If
            Else
                ' name is ok: in VB.net (and c#.net too, I think) if the name is ok then I don't need other checks
            End If

        Catch ex As System.Exception
            Utils.ExceptionMessage("Exception while processing the control name.", ex)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns ControlName unchanged when the name-creation service accepts it. Otherwise it trims
    ''' trailing characters found in aDigits and appends counters 1 to 999 in turn, returning the
    ''' first candidate the service accepts; for example, if btnSave is rejected but btnSave1 is
    ''' accepted, the result is btnSave1. An empty result means no service, no accepted candidate or
    ''' an exception, and callers then fall back to another name.
    ''' </summary>
    Private Function GetUniqueControlName(ByVal ControlName As String) As String
        ' given a standard name for the type allocates it adding an integer counter from 1 to 999
        Dim sName As String = ""
        Dim aDigits() As Char = {ChrW(48), ChrW(49), ChrW(50), _
                                 ChrW(51), ChrW(52), ChrW(53), _
                                 ChrW(54), ChrW(55), ChrW(56), ChrW(57)}
        Dim oNCS As System.ComponentModel.Design.Serialization.INameCreationService
        Dim iCounter As Integer = 1

        oNCS = Nothing

        Try
            ' Get the NCS service First
            Try : oNCS = CType(m_oDesignerHost.GetService(System.Type.GetType("System.ComponentModel.Design.Serialization.INameCreationService,System")), System.ComponentModel.Design.Serialization.INameCreationService) : Catch : End Try
            If oNCS Is Nothing Then Return ""

            If Not oNCS.IsValidName(ControlName) Then
                ' now begin: append to the standard name a counter from 1 to 999,  while sName doesn't exist
                sName = ControlName.TrimEnd(aDigits)
                ' The loop stops at the first accepted candidate; reaching 1000 means all 999 were
                ' rejected.
                While (iCounter < 1000) ' = max index for controls
                    If oNCS.IsValidName(sName & iCounter.ToString) Then Exit While
                    iCounter += 1
                End While
                ' go
                If iCounter < 1000 Then ' a valid name was found before reaching 1000
                    Return sName & iCounter.ToString
                Else
                    Return ""
                End If
            Else
                Return ControlName
            End If

        Catch ex As System.Exception
            Utils.ExceptionMessage("Exception while validating the control name.", ex)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Derives the Text from the current name. A regex inserts a space before each capital A–Z and
    ''' underscores become spaces, so SaveButton gives Save Button. While m_bTextEdited is False,
    ''' that result is replaced by GetTextFromName, which also strips the standard affix.
    ''' m_bAllowChangingName is cleared meanwhile so txtText_TextChanged does not rewrite the name
    ''' from this text.
    ''' </summary>
    Private Sub btnSyncText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSyncText.Click
        ' changes Text from Name

        Me.m_bAllowChangingName = False

        Try

            Dim sNewText As String = "", sNewName As String = ""
            Dim rgNumber As System.Text.RegularExpressions.Regex
            Dim MatchVar As System.Text.RegularExpressions.Match
            Dim MatchNotLatinChars As System.Text.RegularExpressions.MatchCollection

            sNewText = "" : sNewName = ""

            ' RightToLeft yields matches from the end, so inserting a space at a later index never
            ' shifts the indices of matches still to come: SaveButton gets a space at 4 and then
            ' at 0, giving " Save Button" before Trim.
            rgNumber = New System.Text.RegularExpressions.Regex("[A-Z]", System.Text.RegularExpressions.RegexOptions.Singleline Or _
                                                               System.Text.RegularExpressions.RegexOptions.RightToLeft)

            sNewText = txtName.Text.Trim : sNewName = sNewText
            MatchNotLatinChars = rgNumber.Matches(sNewName)
            For Each MatchVar In MatchNotLatinChars
                sNewText = sNewText.Insert(MatchVar.Index, " ")
            Next
            sNewText = sNewText.Replace("_", " ")

            txtText.Text = sNewText.Trim

            If Not m_bTextEdited Then txtText.Text = Me.GetTextFromName(txtName.Text.Trim)

        Catch ex As System.Exception
            Utils.ExceptionMessage("Exception while changing the Text property.", ex)
        End Try

        Me.m_bAllowChangingName = True

    End Sub

    ''' <summary>
    ''' Builds a name from the trimmed text through GetNameFromText; m_bAllowChangingText is cleared
    ''' meanwhile so txtName_TextChanged does not regenerate the text from the new name.
    ''' </summary>
    Private Sub btnSyncName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSyncName.Click
        ' changes Name from Text

        Me.m_bAllowChangingText = False

        Try
            txtName.Text = Me.GetNameFromText(Me.m_sPrevName, Me.txtText.Text.Trim)
        Catch ex As System.Exception
            Utils.ExceptionMessage("Exception while changing the Name property.", ex)
        End Try

        Me.m_bAllowChangingText = True

    End Sub

    ''' <summary>
    ''' Refreshes the button states on every name edit and, in text-autofill mode, regenerates
    ''' txtText from the name. The m_bAllowChangingText check skips this when the name was itself
    ''' written by txtText_TextChanged or btnSyncName_Click, and m_bAllowChangingName is cleared
    ''' during the write so the text change does not feed back into the name.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        UpdateControlsStatus()
        If Me.m_bAllowChangingText And Me.rdbAutoFillText.Checked Then
            m_bAllowChangingName = False
            Try
                txtText.Text = Me.GetTextFromName(txtName.Text.Trim)
            Catch ex As System.Exception
                Utils.ExceptionMessage("Exception while changing the Text property.", ex)
            End Try
            m_bAllowChangingName = True
        End If
    End Sub

    ''' <summary>
    ''' On Delete or Backspace in the text box, any selected text is removed first, and txtName is
    ''' then reassigned its trimmed value, which runs txtName_TextChanged when trimming changes the
    ''' name.
    ''' </summary>
    Private Sub txtText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtText.KeyDown
        Dim sTrimText As String = txtName.Text.Trim
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Delete, System.Windows.Forms.Keys.Back
                ' delete selection content
                txtText.SelectedText = ""
                txtName.Text = sTrimText
        End Select
    End Sub

    ''' <summary>
    ''' Mirror of txtName_TextChanged: in name-autofill mode each text edit regenerates the name,
    ''' with m_bAllowChangingText cleared during the write so the text is not regenerated in return.
    ''' </summary>
    Private Sub txtText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.TextChanged
        UpdateControlsStatus()
        If Me.m_bAllowChangingName And Me.rdbAutoFillName.Checked Then
            m_bAllowChangingText = False
            Try
                txtName.Text = Me.GetNameFromText(Me.m_sPrevName, txtText.Text.Trim)
            Catch ex As System.Exception
                Utils.ExceptionMessage("Exception while changing the Name property.", ex)
            End Try
            m_bAllowChangingText = True
        End If

    End Sub


    ''' <summary>
    ''' Runs on every activation, not only the first, so returning to the dialog from another window
    ''' such as the Standards Manager reloads the options from the stored settings, resets both edit
    ''' flags and moves focus again. On Error Resume Next skips failing statements, so an unreadable
    ''' setting leaves that control as it was.
    ''' </summary>
    Private Sub FNewControlSpy_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        On Error Resume Next

        ' read setting from the register

        Dim iOpt As Integer
        Dim oAppSettings As CyvaTor.CAppSettings = Me.m_oAppSettings_HKCU

        ' Both flags default to 1 (checked) and the word count defaults to 2 when nothing is
        ' stored.
        Me.chkUseOnlyTextFirstWords.Checked = CBool(oAppSettings.GetSetting(Me.S_NEWCONTROLSPY_REG, "UseFirstWords", 1))
        Me.chkConvertCarriageReturnsIntoUnderscores.Checked = CBool(oAppSettings.GetSetting(Me.S_NEWCONTROLSPY_REG, "ConvertCrLf", 1))
        Me.txtWords.Text = oAppSettings.GetSetting(Me.S_NEWCONTROLSPY_REG, "Words", 2).ToString()

        If m_bNewControl Then
            ' The defaults differ by mode: new controls start in name autofill (0), selected
            ' controls in no autofill (2).
            iOpt = CType(oAppSettings.GetSetting(Me.S_NEWCONTROLSPY_REG, "AutoFill_NewControl", 0), Integer)
        Else
            iOpt = CType(oAppSettings.GetSetting(Me.S_NEWCONTROLSPY_REG, "AutoFill", 2), Integer)
        End If

        ' Setting Checked in code does not raise the radio buttons' Click handlers, so the
        ' pictures are synchronised explicitly below; an iOpt outside 0–2 leaves all three
        ' unchecked.
        Me.rdbAutoFillName.Checked = (iOpt = 0)
        Me.rdbAutoFillText.Checked = (iOpt = 1)
        Me.rdbNoAutoFill.Checked = (iOpt = 2)
        SetPicturesStatus(Me.rdbAutoFillName.Checked, rdbAutoFillText.Checked, Me.rdbNoAutoFill.Checked)

        oAppSettings = Nothing

        UpdateControlsStatus()

        ' Reset after the options above are applied and before focus moves to a text box.
        m_bNameEdited = False : m_bTextEdited = False

        ' set focus
        If Not m_bSelectName Then
            txtText.Focus() ' on text
        Else
            txtName.Focus() ' on name
        End If

    End Sub

    ''' <summary>
    ''' Turns Text into a control name. ApplyNameSettings builds a capitalised identifier, the
    ''' builder adds a standard affix when standards are on and supported, and a result that differs
    ''' from PrevName by more than case is made unique. If no unique name is found, the affixed name
    ''' is returned with characters other than letters, digits and underscores removed. Blank text
    ''' returns an empty string, and text that yields no identifier returns PrevName.
    ''' </summary>
    Private Function GetNameFromText(ByVal PrevName As String, ByVal NewName As String) As String
        ' newname from text
        ' prevname is just the control name.

        Dim sNewName As String = "", sUniqueNewName As String = ""

        If NewName.Trim.Length = 0 Then Return ""

        ' to be sure
        sUniqueNewName = Me.GetNameFromText_ApplyNameSettings(NewName)
        sNewName = PrevName  ' must return in every case a non empty string

            ' With standards off, or in designers without standard support, the converted text is used without an affix.
            If m_bUseStandards AndAlso Not m_bStdNotSupportedInThisDesigner Then
                Try
                    ' A builder error is reported, and the identifier without an affix is used.
                    sUniqueNewName = m_oNameBuilder.GetStdControlName(sUniqueNewName, System.ComponentModel.TypeDescriptor.GetClassName(m_Control), m_FileType).Trim()
                Catch ex As System.Exception
                    Utils.ExceptionMessage("Exception while getting standard control name", ex)
                End Try
            End If
            If sUniqueNewName.Length > 0 Then
                ' A case-only match with PrevName is returned without the uniqueness check, since
                ' it names the same component.
                If Not sUniqueNewName.ToLower.Equals(PrevName.ToLower) Then
                    sNewName = GetUniqueControlName(sUniqueNewName).Trim
                    If sNewName.Length > 0 Then
                        Return sNewName
                    Else
                        Return Me.GetNameFromText_RemoveIllegalCharacters(sUniqueNewName)
                    End If
                Else
                    Return sUniqueNewName
                End If
            Else
                Return PrevName
            End If

    End Function

    ''' <summary>
    ''' Scans the text one character at a time and keeps only ASCII letters, digits and underscores.
    ''' Every other character except &amp; ends a word, and the first letter of the text and of each
    ''' later word is upper-cased; &amp; is dropped without ending a word, so E&amp;xit becomes
    ''' Exit. Digits before the first letter or underscore are dropped. Runs of underscores are
    ''' collapsed at the end.
    ''' </summary>
    Private Function GetNameFromText_ApplyNameSettings(ByVal sText As String) As String

        Dim sNewName As String = "", iPos As Integer, bDone1 As Boolean, bDone2 As Boolean, bDone3 As Boolean

        Dim iAsc As Integer, x As Integer, valX As Integer
        Dim s As String = "", sPrevChar As String = ""

        If sText.Length = 0 Then Return sText

        sNewName = "" : valX = 0 : bDone1 = True : bDone2 = True : sPrevChar = ""

        For x = 1 To sText.Length
            s = CStr(Mid(sText, x, 1))

            ' With the first-words option active, scanning stops at the start of a word beyond the
            ' count in txtWords: "save the file" with 2 gives SaveThe. txtWords must then hold an
            ' integer, or CInt throws to the caller's handler.
            If Me.chkUseOnlyTextFirstWords.Enabled AndAlso Me.chkUseOnlyTextFirstWords.Checked AndAlso (valX > CInt(Me.txtWords.Text) - 1) AndAlso bDone1 Then Exit For
            ' for VB spaces in text string are ignored
            iAsc = CInt(Asc(s))
            ' Characters outside the ASCII letter, digit and underscore codes, spaces included,
            ' are never copied into the name.
            If Not (((iAsc >= 97) And (iAsc <= 122)) Or ((iAsc >= 65) And (iAsc <= 90)) Or ((iAsc >= 48) And (iAsc <= 57)) Or (iAsc = 95)) Then
                If (iAsc = 13) Then
                    ' vb can be a new code line
                    If Me.chkConvertCarriageReturnsIntoUnderscores.Enabled AndAlso Me.chkConvertCarriageReturnsIntoUnderscores.Checked Then
                        ' A carriage return becomes an underscore only when the convert option is
                        ' checked; a line feed adds nothing, and both still end the current word.
                        sNewName = sNewName & "_"
                    End If
                End If
                If Not (s.Equals("&")) Then
                    bDone3 = True
                    bDone1 = True
                End If
            Else
                ' valX counts the words started so far; a word starting with an underscore is not
                ' counted.
                If bDone1 And (Not (iAsc = 95)) Then
                    valX += 1
                    bDone1 = False
                End If
                If bDone2 Then
                    ' bDone2 stays True while only digits have been seen, so 2nd becomes Nd.
                    If Not ((iAsc >= 48) And (iAsc <= 57)) Then
                        sNewName = sNewName & s.ToUpper : bDone2 = False
                    End If
                ElseIf bDone3 Then
                    sNewName = sNewName & s.ToUpper
                Else
                    sNewName = sNewName & s
                End If
                ' bDone3 records that the previous character ended a word, so only the first
                ' character after a separator is upper-cased.
                bDone3 = False
            End If
        Next

        ' then for Visual Basic unuseful underscores must be removed
        sNewName = GetNameFromText_RemoveMultipleUnderscores(sNewName)

        Return sNewName

    End Function

    ''' <summary>
    ''' Collapses each run of underscores into a single one, so Save__As becomes Save_As; every
    ''' other character passes through unchanged.
    ''' </summary>
    Private Function GetNameFromText_RemoveMultipleUnderscores(ByVal InitialString As String) As String
        Dim chX As String = "", inPointerA As Integer
        Dim PrevChar As String, thisString As String
        thisString = "" : PrevChar = "" : chX = ""
        For inPointerA = 1 To InitialString.Length
            chX = Mid(InitialString, inPointerA, 1)
            If chX.Equals("_") Then
                ' an underscore is kept only when the previous character is not an underscore too
                If Not PrevChar.Equals("_") Then
                    thisString += chX
                End If
            Else
                thisString += chX
            End If
            PrevChar = chX
        Next inPointerA
        Return thisString
    End Function

    ''' <summary>
    ''' Keeps characters that Char.IsLetterOrDigit accepts, so non-ASCII letters survive here, plus
    ''' underscores; it is the last fallback in GetNameFromText when no unique name is found.
    ''' </summary>
    Private Function GetNameFromText_RemoveIllegalCharacters(ByVal InputText As String) As String
        Dim ch As Char, iPointer As Integer, sReturn As String = ""
        For iPointer = 1 To InputText.Length
            ch = CChar(Mid(InputText, iPointer, 1))
            If System.Char.IsLetterOrDigit(ch) Or ch.Equals("_"c) Then sReturn = sReturn & ch
        Next
        Return sReturn
    End Function

    ''' <summary>
    ''' Turns a control name, passed in PrevText, into readable text. The standard affix is removed
    ''' first unless standards are unsupported here. A capital followed by a lowercase letter starts
    ''' a new, lower-cased word, while runs of capitals stay together, so SaveButton gives Save
    ''' button and OKButton gives OK button. A blank name, or one the affix removal empties, returns
    ''' an empty string.
    ''' </summary>
    Private Function GetTextFromName(ByVal PrevText As String) As String
        Dim iPointer As Integer, sText As String = "", sNewNameNoStd As String = ""
        Dim sPrevChar As String, sFuturChar As String
        Dim sChar As String = "", sNewText As String = ""
        sPrevChar = "" : sFuturChar = ""

        If PrevText.Trim.Length = 0 Then Return ""

        ' takeoff the standard from name (according to the filetype), so to get the VB name, at least here in VB
        If Not Me.m_bStdNotSupportedInThisDesigner Then
            sNewNameNoStd = Me.GetTextFromName_TakeOffStandard(PrevText)
        Else
            sNewNameNoStd = PrevText
        End If

        If sNewNameNoStd.Trim.Length = 0 Then Return ""

        ' now set the starting text
        sText = CStr(Mid(sNewNameNoStd, 1, 1)).ToUpper()

        ' Only interior characters are handled here; the first was upper-cased above and the last
        ' is handled after the loop.
        For iPointer = 2 To sNewNameNoStd.Length - 1
            sPrevChar = CStr(Mid(sNewNameNoStd, iPointer - 1, 1))
            sChar = CStr(Mid(sNewNameNoStd, iPointer, 1))
            sFuturChar = CStr(Mid(sNewNameNoStd, iPointer + 1, 1))

            If sChar.Equals(sChar.ToLower) Then
                sText = sText & sChar
            Else
                ' group maintained or new word?  (like VanDyke)
                If sFuturChar.Equals(sFuturChar.ToLower) Then
                    ' A capital before a lowercase letter starts a lower-cased word, like the B of
                    ' SaveButton; a capital after a lowercase letter but before another capital
                    ' starts an upper-case group, like the O of FileOK, which gives File OK.
                    sText = sText & " " & sChar.ToLower
                ElseIf sPrevChar.Equals(sPrevChar.ToLower) Then
                    sText = sText & " " & sChar.ToUpper
                Else
                    sText = sText & sChar.ToUpper
                End If
            End If

        Next

        ' A one-character name is returned as that character upper-cased.
        If sNewNameNoStd.Length <= 1 Then Return sText
        sChar = CStr(Mid(sNewNameNoStd, sNewNameNoStd.Length, 1))

        If sChar.Equals(sChar.ToUpper) Then
            If sNewNameNoStd.Length <= 1 Then
                sText = sText & sChar
            Else
                sPrevChar = CStr(Mid(sNewNameNoStd, sNewNameNoStd.Length - 1, 1))
                ' group maintained or new word?
                If sPrevChar.Equals(sPrevChar.ToUpper) Then
                    sText = sText & sChar
                Else
                    sText = sText & sChar.ToLower
                End If
            End If
        Else
            sText = sText & sChar
        End If

        ' single capital letters between spaces become lowercase (except "I")
        sNewText = sText : sText = CStr(Mid(sNewText, 1, 1))
        ' In this second pass over the interior characters, SaveAButton, which the first pass
        ' turned into Save A button, becomes Save a button.
        For iPointer = 2 To sNewText.Length - 1

            sPrevChar = CStr(Mid(sNewText, iPointer - 1, 1))
            sChar = CStr(Mid(sNewText, iPointer, 1))
            sFuturChar = CStr(Mid(sNewText, iPointer + 1, 1))

            If sPrevChar.Equals(" ") And sFuturChar.Equals(" ") And sChar.Equals(sChar.ToUpper) And (Not sChar.Equals("I")) Then
                sText = sText & sChar.ToLower
            Else
                sText = sText & sChar
            End If

        Next

        ' The final character is taken unchanged from the name, not from the first pass.
        sText = sText & CStr(Mid(sNewNameNoStd, sNewNameNoStd.Length, 1))

        Return sText

    End Function

    ''' <summary>
    ''' Learns the affix by asking the builder to standardise the name wrapped in an extra a on each
    ''' side and then locating the wrapped text in the result. If the wrapped text starts the
    ''' result, the rest is a suffix; otherwise what precedes it is a prefix. The affix is removed
    ''' only when NameWithStandard actually carries it (case-sensitive). The name is returned
    ''' unchanged when the builder's result does not contain the wrapped text or any step throws,
    ''' such as for a name shorter than the affix.
    ''' </summary>
    Private Function GetTextFromName_TakeOffStandard(ByVal NameWithStandard As String) As String
        '  extract from 'NameWithStandard' the name part and the standard separately
        '  then takes off the standard part (prefix or postfix) to give in return just the name

        ' def variables
        Dim sTmpA As String = ""
        Dim iAns As Integer
        Dim sTmpB As String = ""
        Dim sTmpC As String = ""

        ' Worked cases: if the builder turned aSavea into btnaSavea, InStr finds it at 4, the
        ' prefix is btn and btnSave yields Save; if it returned aSaveaButton, InStr gives 1, the
        ' suffix is Button and SaveButton yields Save.
        Try

            ' to get the actual name standard, the name is wrapped with another character on both sides
            sTmpA = "a" & NameWithStandard & "a"

            ' get the new name suggested by the Naming Standard Subsystem for the wrapped name
            sTmpB = m_oNameBuilder.GetStdControlName(sTmpA, System.ComponentModel.TypeDescriptor.GetClassName(m_Control), m_FileType).Trim()

            ' find where the wrapped name starts inside the standard name
            iAns = InStr(sTmpB, sTmpA, CompareMethod.Text)

            ' If there is NO standard inclusion, then I immediately return the name as it is
            If iAns = 0 Then Return NameWithStandard

            ' if the wrapped name starts at the first character, the standard adds a suffix
            If iAns = 1 Then
                ' suffix case
                sTmpC = sTmpB.Substring(sTmpA.Length, sTmpB.Length - sTmpA.Length)
                ' if the name ends with the suffix, return it without the suffix
                If NameWithStandard.Substring(NameWithStandard.Length - sTmpC.Length, sTmpC.Length).Equals(sTmpC) Then
                    Return NameWithStandard.Substring(0, NameWithStandard.Length - sTmpC.Length)
                Else
                    Return NameWithStandard
                End If
            Else
                ' prefix case
                sTmpC = sTmpB.Substring(0, sTmpB.Length - sTmpA.Length)
                If NameWithStandard.Substring(0, sTmpC.Length).Equals(sTmpC) Then
                    Return NameWithStandard.Substring(sTmpC.Length, NameWithStandard.Length - sTmpC.Length)
                Else
                    Return NameWithStandard
                End If
            End If

        Catch
            Return NameWithStandard
        End Try

    End Function


    ''' <summary>
    ''' Stops the hint timer, saves the window position and then runs the base handler; each step
    ''' catches its own errors, so a failure in one does not stop the others. Clearing the timer
    ''' makes SetDelayedHint create a new one if hints are requested again.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' save the app. settings
        If oTmrDelayedHint IsNot Nothing Then
            Try : oTmrDelayedHint.Stop() : Catch : End Try
            oTmrDelayedHint = Nothing
        End If
        Try : m_oFormRestore.SavePosition(Me) : Catch : End Try
        m_oFormRestore = Nothing
        Try : MyBase.OnClosing(e) : Catch : End Try
    End Sub

    ''' <summary>
    ''' Enter handlers show a control's hint at once, unlike MouseMove, which waits for the timer;
    ''' selecting all lets a typed count replace the old one.
    ''' </summary>
    Private Sub txtWords_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWords.Enter
        Me.lblHint.Text = sHinttxtWords
        Me.txtWords.SelectAll()
    End Sub

    ''' <summary>
    ''' Recomputes which buttons and options are usable from the current box contents. OK and Apply
    ''' need a non-empty trimmed name, so any edit re-enables Apply after btnApply_Click has
    ''' disabled it. Sync Text needs a name and an editable text box. Sync Name needs non-blank
    ''' editable text and, when first-words is checked, a word count that is neither blank nor 0.
    ''' </summary>
    Private Sub UpdateControlsStatus()
        On Error Resume Next

        Dim bPresenceText As Boolean, bPresenceFirstWordsAndValidNumber As Boolean

        Me.btnOK.Enabled = (Me.txtName.Text.Trim.Length > 0)
        Me.btnApply.Enabled = Me.btnOK.Enabled
        Me.btnSyncText.Enabled = (Me.txtName.Text.Trim.Length > 0) And Me.txtText.Enabled

        ' In VB, AndAlso binds tighter than Or, so this reads: not checked, or checked with a
        ' usable count.
        bPresenceFirstWordsAndValidNumber = (Not Me.chkUseOnlyTextFirstWords.Checked) Or _
                                            (Me.chkUseOnlyTextFirstWords.Checked) AndAlso _
                                            (Not ((Me.txtWords.Text.Trim.Length = 0) Or Me.txtWords.Text.Trim.Equals("0")))
        bPresenceText = (Me.txtText.Text.Trim.Length > 0) And Me.txtText.Enabled
        Me.btnSyncName.Enabled = bPresenceText And bPresenceFirstWordsAndValidNumber
        Me.chkUseOnlyTextFirstWords.Enabled = Me.txtText.Enabled
        ' The word-count box is usable only while the first-words option is both enabled and
        ' checked.
        Me.txtWords.Enabled = Me.chkUseOnlyTextFirstWords.Enabled And Me.chkUseOnlyTextFirstWords.Checked
        Me.lblWords.Enabled = Me.chkUseOnlyTextFirstWords.Enabled
        Me.chkConvertCarriageReturnsIntoUnderscores.Enabled = Me.txtText.Enabled
    End Sub

    Private Sub txtWords_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWords.TextChanged
        UpdateControlsStatus()
    End Sub

    Private Sub chkUseOnlyTextFirstWords_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseOnlyTextFirstWords.CheckedChanged
        UpdateControlsStatus()
    End Sub

    ''' <summary>
    ''' Saves the options to the current-user settings when the dialog closes, in the forms
    ''' Activated reads: flags as 1 or 0, the word count as typed, and the autofill mode as 0
    ''' (name), 1 (text) or 2 (none) under the key for the current mode. Errors are skipped, so a
    ''' failed save loses only that value.
    ''' </summary>
    Private Sub NewControlSpyForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        On Error Resume Next

        Dim iOpt As Integer
        Dim oAppSettings As CyvaTor.CAppSettings = Me.m_oAppSettings_HKCU

        oAppSettings.SaveSetting(Me.S_NEWCONTROLSPY_REG, "UseFirstWords", IIf(Me.chkUseOnlyTextFirstWords.Checked, 1, 0))
        oAppSettings.SaveSetting(Me.S_NEWCONTROLSPY_REG, "ConvertCrLf", IIf(Me.chkConvertCarriageReturnsIntoUnderscores.Checked, 1, 0))
        oAppSettings.SaveSetting(Me.S_NEWCONTROLSPY_REG, "Words", CStr(Me.txtWords.Text))

        If Me.rdbAutoFillName.Checked Then
            iOpt = 0
        ElseIf Me.rdbAutoFillText.Checked Then
            iOpt = 1
        Else
            iOpt = 2
        End If
        If Me.m_bNewControl Then
            oAppSettings.SaveSetting(Me.S_NEWCONTROLSPY_REG, "AutoFill_NewControl", CObj(iOpt))
        Else
            oAppSettings.SaveSetting(Me.S_NEWCONTROLSPY_REG, "AutoFill", CObj(iOpt))
        End If

        oAppSettings = Nothing

    End Sub

    ''' <summary>
    ''' When the text is editable and the name is not empty, only the part of the name without its
    ''' standard affix is selected, so typing replaces just that part; otherwise the whole name is
    ''' selected.
    ''' </summary>
    Private Sub txtName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Enter
        lblHint.Text = Me.sHinttxtName
        If Me.rdbAutoFillText.Checked Then
            lblHint.Text &= " The control's 'Text' property will be autogenerated while typing."
        End If
        If txtName.Text.Length > 0 AndAlso m_bEnableText Then
            MakeRightSelectionFor_txtName()
        Else
            txtName.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Selects the affix-free part found by GetTextFromName_TakeOffStandard; with prefix btn,
    ''' btnSave selects Save from index 3. Any exception falls back to selecting everything.
    ''' </summary>
    Private Sub MakeRightSelectionFor_txtName()
        ' selection position
        Dim iStarter As Integer
        Try
            Dim sNewText As String = txtName.Text
            If sNewText.Length = 0 Then Exit Sub
            Dim sTextWithoutStd As String = Me.GetTextFromName_TakeOffStandard(sNewText)
            iStarter = sNewText.IndexOf(sTextWithoutStd)
            txtName.Select(iStarter, sTextWithoutStd.Length)
        Catch
            txtName.SelectAll()
        End Try
    End Sub

    Private Sub btnSyncName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSyncName.Enter
        lblHint.Text = Me.sHintbtnSyncName
    End Sub

    Private Sub btnSyncText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSyncText.Enter
        lblHint.Text = Me.sHintbtnSyncText
    End Sub

    Private Sub txtText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.Enter
        lblHint.Text = Me.sHinttxtText
        If Me.rdbAutoFillName.Checked Then
            lblHint.Text &= " The control's 'Name' will be autogenerated."
        End If
        txtText.SelectAll()
    End Sub

    Private Sub chkUseOnlyTextFirstWords_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseOnlyTextFirstWords.Enter
        lblHint.Text = Me.sHintchkUseOnlyTextFirstWords
    End Sub

    Private Sub chkConvertCarriageReturnsIntoUnderscores_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConvertCarriageReturnsIntoUnderscores.Enter
        lblHint.Text = Me.sHintchkConvertCarriageReturnsIntoUnderscores
    End Sub

    Private Sub btnOK_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Enter
        lblHint.Text = Me.sHintbtnOK
    End Sub

    Private Sub btnApply_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Enter
        lblHint.Text = Me.sHintbtnApply
    End Sub

    Private Sub btnCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Enter
        lblHint.Text = Me.sHintbtnCancel
    End Sub

    ''' <summary>
    ''' Opens the Standards Manager with its designer section requested through the
    ''' ShowDesignerSection setting, which Finally resets to 0 on every path. Afterwards the name
    ''' builder is rebuilt and re-initialised so later names follow any edited standards. The button
    ''' stays disabled until Finally runs.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try
            Me.btnStandards.Enabled = False
            m_dteMain.StatusBar.Text = "Loading the Naming Standards Manager..."
            Dim oStdsMngr As SyvoRix.CodeSMART2008_2K5.Standards.StandardsManager
            Try
                m_oAppSettings_HKCU.SaveSetting("Code Builders\Naming Standards", "ShowDesignerSection", 1)
            Catch
            End Try
            oStdsMngr = New SyvoRix.CodeSMART2008_2K5.Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_oWorkspace)
            oStdsMngr.ShowManager()
            oStdsMngr = Nothing

            ' The old builder is dropped and a fresh one initialised with the same host objects as
            ' in the constructor.
            Me.m_oNameBuilder = Nothing
            Me.m_oNameBuilder = New AxCsNamingStandardsNet2K5.CNameBuilder()
            m_oNameBuilder.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer.gDbCode, m_oDBServer.gDbTeam, Me.m_oWorkspace)

        Catch ex As SyvoRix.CodeSMART2008_2K5.Utility.SyvoRixException
            ' A SyvoRixException propagates to the caller; Finally still resets the setting and
            ' the button.
            Throw
        Catch ex As System.Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Various.NewControlSpyForm.btnStandards_Click (System.Object, System.EventArgs)", ex)
        Finally
            Try
                m_oAppSettings_HKCU.SaveSetting("Code Builders\Naming Standards", "ShowDesignerSection", 0)
            Catch
            End Try
            Me.btnStandards.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the visible mode picture moves to the next mode in the cycle name, text, none,
    ''' name; this one moves from name autofill to text autofill.
    ''' </summary>
    Private Sub picAutoFillName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picAutoFillName.Click
        On Error Resume Next
        Me.rdbAutoFillText.Checked = True
        Me.rdbAutoFillText.Focus()
    End Sub

    ''' <summary>
    ''' Moves from text autofill to no autofill.
    ''' </summary>
    Private Sub picAutoFillText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picAutoFillText.Click
        On Error Resume Next
        Me.rdbNoAutoFill.Checked = True
        Me.rdbNoAutoFill.Focus()
    End Sub

    ''' <summary>
    ''' Wraps from no autofill back to name autofill.
    ''' </summary>
    Private Sub picNoFill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picNoFill.Click
        On Error Resume Next
        Me.rdbAutoFillName.Checked = True
        Me.rdbAutoFillName.Focus()
    End Sub

    ''' <summary>
    ''' Shows only the picture for the selected mode; every caller passes exactly one True.
    ''' </summary>
    Private Sub SetPicturesStatus(ByVal bOne As Boolean, ByVal bTwo As Boolean, ByVal bThree As Boolean)
        Me.picAutoFillName.Visible = bOne
        Me.picAutoFillText.Visible = bTwo
        Me.picNoFill.Visible = bThree
    End Sub

    ''' <summary>
    ''' The radio buttons' Click handlers keep the pictures in step with the user's choice.
    ''' </summary>
    Private Sub rdbAutoFillName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbAutoFillName.Click
        SetPicturesStatus(True, False, False)
    End Sub

    Private Sub rdbAutoFillText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbAutoFillText.Click
        SetPicturesStatus(False, True, False)
    End Sub

    Private Sub rdbNoAutoFill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbNoAutoFill.Click
        SetPicturesStatus(False, False, True)
    End Sub

    ''' <summary>
    ''' Keeps the pictures horizontally centred on txtName, shifted 6 pixels left: Left 10 and Width
    ''' 200 give 10 + 100 − 6 = 104.
    ''' </summary>
    Private Sub NewControlSpyForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        Dim iMiddleTextBoxLeft As Integer = CInt(txtName.Left + (txtName.Width / 2) - 6)
        Me.SuspendLayout()
        picAutoFillName.Left = iMiddleTextBoxLeft
        picAutoFillText.Left = iMiddleTextBoxLeft
        picNoFill.Left = iMiddleTextBoxLeft
        Me.ResumeLayout(True)
    End Sub

    Private Sub rdbAutoFillName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbAutoFillName.Enter
        Me.lblHint.Text = Me.sHintrdbAutoFillName
    End Sub

    Private Sub rdbAutoFillText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbAutoFillText.Enter
        Me.lblHint.Text = Me.sHintrdbAutoFillText
    End Sub

    Private Sub rdbNoAutoFill_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbNoAutoFill.Enter
        Me.lblHint.Text = Me.sHintrdbNoAutoFill
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            Me.m_oSupport.htmlhelp.ShowTopic("htm\DesignerTools_ChangeNameAndTextProperties.htm")
        Catch ex As System.Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    Private Sub btnHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Enter
        lblHint.Text = Me.sHintbtnHelp
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        Me.lblHint.Text = Me.sHintbtnStandards
    End Sub

    ''' <summary>
    ''' Places the three mode pictures centred under txtName and overlapping its bottom edge by 2
    ''' pixels, restores the saved window position, fills the hint texts and requests the empty hint
    ''' through ClearDescription. On Error Resume Next skips any failing step.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)

        With Me.txtName
            ' For Top 20 and Height 22, the pictures sit at 40.
            Dim iMiddleTextBoxLeft As Integer = CInt(.Left + (.Width / 2) - 6)
            Dim iBelowTextBoxTop As Integer = .Top + .Height - 2
            Me.SuspendLayout()
            picAutoFillName.Left = iMiddleTextBoxLeft : picAutoFillText.Left = iMiddleTextBoxLeft : picNoFill.Left = iMiddleTextBoxLeft
            picAutoFillName.Top = iBelowTextBoxTop : picAutoFillText.Top = iBelowTextBoxTop : picNoFill.Top = iBelowTextBoxTop
            Me.ResumeLayout(True)
        End With

        ' set the previous position of the dialog
        m_oFormRestore = New SyvoRix.CodeSMART2008_2K5.Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        m_oFormRestore.GetPosition(Me)

        ' The hints must be filled before any Enter or MouseMove handler copies one into lblHint.
        SetHintVariables()

        ' Clear the description area
        ClearDescription(-1, -1)

    End Sub

#Region "     ui class & controls' hints    "

    ' Our member variable referencing our System.Timers.Timer control.
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint currently scheduled; a new request restarts the delay only when its text differs from
    ''' this one.
    ''' </summary>
    Private sDelayedHint As String

    Private sHinttxtWords As String
    Private sHinttxtName As String
    Private sHintbtnSyncName As String
    Private sHintbtnSyncText As String
    Private sHinttxtText As String
    Private sHintchkUseOnlyTextFirstWords As String
    Private sHintchkConvertCarriageReturnsIntoUnderscores As String
    Private sHintbtnOK As String
    Private sHintbtnApply As String
    Private sHintbtnCancel As String
    Private sHintrdbAutoFillName As String
    Private sHintrdbAutoFillText As String
    Private sHintrdbNoAutoFill As String
    Private sHintbtnHelp As String
    Private sHintbtnStandards As String

    ''' <summary>
    ''' Fills the hint strings that the Enter and MouseMove handlers show; it runs from OnLoad.
    ''' </summary>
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


    ''' <summary>
    ''' Every MouseMove handler below passes its own control's hint and local mouse position to
    ''' SetDelayedHint.
    ''' </summary>
    Private Sub txtWords_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtWords.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHinttxtWords)
    End Sub

    Private Sub txtName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtName.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHinttxtName)
    End Sub

    Private Sub btnSyncName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSyncName.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnSyncName)
    End Sub

    Private Sub btnSyncText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSyncText.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnSyncText)
    End Sub

    Private Sub txtText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtText.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHinttxtText)
    End Sub

    Private Sub chkUseOnlyTextFirstWords_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkUseOnlyTextFirstWords.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintchkUseOnlyTextFirstWords)
    End Sub

    Private Sub chkConvertCarriageReturnsIntoUnderscores_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkConvertCarriageReturnsIntoUnderscores.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintchkConvertCarriageReturnsIntoUnderscores)
    End Sub

    Private Sub btnOK_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnOK)
    End Sub

    Private Sub btnApply_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnApply.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnApply)
    End Sub

    Private Sub btnCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnCancel)
    End Sub

    Private Sub rdbAutoFillName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbAutoFillName.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintrdbAutoFillName)
    End Sub

    Private Sub rdbAutoFillText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbAutoFillText.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintrdbAutoFillText)
    End Sub

    Private Sub rdbNoAutoFill_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbNoAutoFill.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintrdbNoAutoFill)
    End Sub

    Private Sub btnHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnHelp.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnHelp)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnStandards)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Schedules sHint to appear in lblHint 500 ms after the requested hint last changed. A call at
    ''' the same mouse position as the previous one is ignored by ShowDescription, and a different
    ''' hint stops and restarts the timer so that only the latest request is shown. The timer is
    ''' created on first use with the form as its SynchronizingObject, so Elapsed runs on the UI
    ''' thread and may touch lblHint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        If Not Me.ShowDescription(X, Y) Then
            Exit Sub
        End If
        If sHint <> sDelayedHint Then
            ' Store the newly requested delayed hint.
            Me.sDelayedHint = sHint
            ' Check to see if we've already instantiated a System.Timers.Timer object.
            If oTmrDelayedHint Is Nothing Then
                Me.oTmrDelayedHint = New System.Timers.Timer()
                Me.oTmrDelayedHint.Interval = 500
                Me.oTmrDelayedHint.SynchronizingObject = Me
            End If
            Me.oTmrDelayedHint.Stop()
            Me.oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer so each request is shown once; an empty hint puts the default prompt back.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        Me.oTmrDelayedHint.Stop()
        If Me.sDelayedHint.Length > 0 Then
            Me.lblHint.Text = Me.sDelayedHint
        Else
            Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
        Exit Sub
    End Sub

#End Region


    ''' <summary>
    ''' Last position seen by ShowDescription; the form and every control share it, although each
    ''' MouseMove reports coordinates relative to its own control.
    ''' </summary>
    Private X_Mouse As Integer
    Private Y_Mouse As Integer
    ''' <summary>
    ''' The pair (-1, -1) always passes and leaves the stored position untouched; any other position
    ''' returns False when it equals the stored one, as with a repeated MouseMove at the same point,
    ''' and is stored otherwise.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            Return True
        End If
        If X_Mouse = X And Y_Mouse = Y Then
            Return False
        End If
        X_Mouse = X : Y_Mouse = Y
        Return True
    End Function
    ''' <summary>
    ''' Moving over the form's empty area requests the empty hint, which shows the default prompt
    ''' after the delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

End Class
