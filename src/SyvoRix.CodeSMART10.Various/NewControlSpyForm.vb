Imports EnvDTE
Imports EnvDTE80
Imports SyvoRix.CodeSMART10.Globals
Imports System.ComponentModel
Imports System.Text.RegularExpressions

''' <summary>
''' A modal dialog driven by HandleNewControl or HandleSelectedControl. Each call stores the
''' component and designer host, fills the boxes and shows the form. UpdateControlSettings then
''' writes the changes through a designer transaction.
''' </summary>
Friend Class NewControlSpyForm

  ''' <summary>
  ''' Registry section shared by loading (Activated) and saving (Closed). Renaming it makes saved
  ''' options fall back to defaults.
  ''' </summary>
  Const S_NEWCONTROLSPY_REG As String = "NewControlSpy"

  Private m_dteMain As DTE2
  Private m_addinMain As AddIn

  Private m_oAppSettings_HKCU As DraraRen.CAppSettings
  Private m_oAppSettings_HKLM As DraraRen.CAppSettings
  Private m_oDBServer As DbServer
  Private m_oWorkspace As DAO.Workspace
  Private m_oSupport As DraraRen.CSuppGlobal
  Private m_oFormRestore As FormRestore

  Private m_oNameBuilder As AxCsNamingStandardsNet10.CNameBuilder
  Private m_oDesignerHost As System.ComponentModel.Design.IDesignerHost
  Private m_oDesignerHelper As SubsystemDesigner.DesignerHelper

  Private m_bUseStandards As Boolean = False
  Private m_bStdNotSupportedInThisDesigner As Boolean = False
  Private m_bEnableText As Boolean

  Private m_bNewControl As Boolean

  Private m_bNameEdited As Boolean
  Private m_bTextEdited As Boolean

  Private m_sPrevName As String = ""
  Private m_sPrevText As String = ""
  Private m_Control As IComponent
  Private m_FileType As DraraRen.EFileType

  Private m_bAllowChangingName As Boolean
  Private m_bAllowChangingText As Boolean

  Private m_bSelectName As Boolean

  Public Event ApplyChanges(ByVal ControlName As String)

  Public Sub New(ByVal DteObject As DTE2, _
                 ByVal AddInObject As EnvDTE.AddIn, _
                 ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, _
                 ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, _
                 ByVal DBServerObject As DbServer, _
                 ByVal WorkspaceObject As DAO.Workspace)
    ' Necesario para la compatibilidad con el Diseñador de clases
    InitializeComponent()

    ' Guardar los objetos estándares del EnvDTE
    ' ------------------------------------------------------------
    m_dteMain = DteObject
    m_addinMain = AddInObject
    ' ------------------------------------------------------------

    ' Guardar las referencias a las bases de datos
    ' ------------------------------------------------------------
    m_oAppSettings_HKCU = AppSettingsObject_HKCU
    m_oAppSettings_HKLM = AppSettingsObject_HKLM
    m_oDBServer = DBServerObject
    m_oWorkspace = WorkspaceObject
    ' ------------------------------------------------------------

    ' Check if standards have been disabled
    ' ------------------------------------------------------------
    m_bUseStandards = m_oAppSettings_HKCU.GetSetting("Naming Standards", "Enable", 1)
    ' ------------------------------------------------------------

    ' Needed for the VtenGlobals functions
    ' ------------------------------------------------------------
    m_oSupport = New DraraRen.CSuppGlobal()
    m_oSupport.InitHtmlHelp()
    ' ------------------------------------------------------------

    ' Check if the designer is supported by standards
    ' ------------------------------------------------------------
    m_bStdNotSupportedInThisDesigner = Not (Utils.IsActiveDocumentLanguageSupported(DteObject, ELanguageType.eltVBasic))
    ' ------------------------------------------------------------

    ' Initialized the name taken from the text property
    ' ------------------------------------------------------------
    m_sPrevName = "'"
    m_sPrevText = ""
    ' ------------------------------------------------------------

    ' Store the file type of the document in the active window
    ' ------------------------------------------------------------
    With New DraraRen.CDTESupport
      ' The file type is captured once, from the document active when the form is built. Later
      ' calls on the same instance keep using it.
      m_FileType = .FileType(DteObject.ActiveDocument)
    End With
    ' ------------------------------------------------------------

    ' Indicate that we are naming a new control
    ' ------------------------------------------------------------
    m_bNewControl = True
    ' ------------------------------------------------------------

    ' Initialize the NameBuilder
    ' ------------------------------------------------------------
    m_oNameBuilder = Nothing
    m_oNameBuilder = New AxCsNamingStandardsNet10.CNameBuilder
    ' DBServerObject and both settings objects are used here and above, so none may be Nothing.
    m_oNameBuilder.Init(DteObject, AddInObject, AppSettingsObject_HKCU, AppSettingsObject_HKLM, DBServerObject.gDbCode, DBServerObject.gDbTeam, WorkspaceObject)
    ' ------------------------------------------------------------
  End Sub

  ''' <summary>
  ''' Handles a new control in the designer in order to assist the developer in selecting a proper name and text for the control being added to the form.
  ''' </summary>
  ''' <param name="Control">The reference to the new control added to the form.</param>
  ''' <param name="oDesignerHost">The reference to the designer.</param>
  ''' <remarks>
  ''' This method checks if the component poses the 'Name' property and if so, checks the 'Name' property value. If the 'Name' property'
  '''   value is empty then no actions are performed and the method exits. Otherwise a dialog is displayed. This dialog allows the developer
  '''   to select proper names. If standards are enabled then the method tries to create a standard name based on the claas and the language
  '''   in the active document and also on the current name of the control. If this name is different from the current name (which is always
  '''   obtained with the class name first) then the function proceeds to check if the name is unique in the current container and if not
  '''   then a unique name is created based on the standard name. This name is shown as the possible name but the developer can change it.
  '''   If the code claims to update text first then the text property can also be changed (only if the control has the 'Text' property).
  '''   If 'text first' autofill option is enabled then the method suggest a name for this text based on the title casing of the text.
  '''   If the 'name first' autofill option is enabled then the method takes the initial name and suggest a text based on this name. 
  ''' </remarks>
  Public Function HandleNewControl(ByVal Control As IComponent, ByVal oDesignerHost As System.ComponentModel.Design.IDesignerHost) As Boolean
    Dim sName As String = ""
    Dim sUniqueName As String = ""
    HandleNewControl = False
    ' Exits before any state is touched and returns False.
    If Control Is Nothing OrElse oDesignerHost Is Nothing Then Exit Function
    ' Set default actions
    m_bAllowChangingName = True
    m_bAllowChangingText = True
    Try
      ' Retrieve the designer helper
      m_oDesignerHelper = New SubsystemDesigner.DesignerHelper
      ' Get the original name of the control
      m_sPrevName = m_oDesignerHelper.PropertyValue(Control, "Name")
      ' Exit if the user cancels his File.New operation
      If m_sPrevName.Length = 0 Then Exit Function
      ' Sets the font in txtText according to the font property of the control
      SetTextFont(Control)
      ' Remember this control
      m_bNewControl = True
      m_Control = Control
      m_oDesignerHost = oDesignerHost
      ' Check if standards can be applied
      m_bEnableText = m_oDesignerHelper.HasProperty(m_Control, "Text") AndAlso _
                      m_oDesignerHelper.IsPropertyBrowsable(m_Control, "Text") = 1
      ' Retrieve the text if possible
      If m_bEnableText Then m_sPrevText = m_oDesignerHelper.PropertyValue(m_Control, "Text")
      ' Update some controls status
      btnSyncName.Enabled = m_bEnableText
      btnSyncText.Enabled = m_bEnableText
      lblText.Enabled = m_bEnableText
      txtText.Enabled = m_bEnableText
      ' Get the control name based on the original control name
      sName = ""
      If Not m_bStdNotSupportedInThisDesigner Then
        If m_bUseStandards Then
          Try
            sName = m_oNameBuilder.GetStdControlName(m_sPrevName, TypeDescriptor.GetClassName(m_Control), m_FileType)
            sName = sName.Trim()
          Catch
            sName = ""
          End Try
        End If
      Else
        ' In a designer the standards do not support, the original name is offered unchanged.
        sName = m_sPrevName
      End If
      ' Validate the new name
      If sName.Length > 0 Then
        ' A result that differs from the original only in letter case is used as is, without a
        ' uniqueness check. A different name goes through GetUniqueControlName, falling back to
        ' the builder's name when no free variant is found.
        If Not sName.Equals(m_sPrevName) Then
          ' Check if we have to generate a new name
          If Not sName.ToLower.Equals(m_sPrevName.ToLower) Then
            sUniqueName = GetUniqueControlName(sName).Trim
          Else
            sUniqueName = ""
          End If
          If sUniqueName.Length > 0 Then
            txtName.Text = sUniqueName
          Else
            txtName.Text = sName
          End If
        Else
          txtName.Text = m_sPrevName
        End If
      Else
        txtName.Text = m_sPrevName
      End If
      txtText.Text = m_sPrevText
      ' Set the caption of this form
      Me.Text = "New Control: " & m_sPrevName
      ' Update the controls status
      UpdateControlsStatus()
      m_bSelectName = False
      ' Ready to show the dialog
      Me.ShowDialog()
      ' Reads the Apply button state the dialog left behind. A successful Apply disables it, and
      ' UpdateControlsStatus re-enables it whenever the name is not blank.
      HandleNewControl = btnApply.Enabled
    Catch ex As Exception
      Utils.ExceptionMessage("Exception while handling the newly added control.", ex)
    End Try
  End Function

  ''' <summary>
  ''' Handles the selected control in the designer in order to assist the developer in selecting a proper name and text for the selected control.
  ''' </summary>
  ''' <param name="Control">The reference to the new control added to the form.</param>
  ''' <param name="oDesignerHost">The reference to the designer.</param>
  ''' <remarks>
  ''' This method checks if the component poses the 'Name' property and if so, checks the 'Name' property value. If the 'Name' property'
  '''   value is empty then no actions are performed and the method exits. Otherwise a dialog is displayed. This dialog allows the developer
  '''   to change the control name. The code does not generate any names. The same caption rules than those for new controls are applied.
  ''' </remarks>
  Public Function HandleSelectedControl(ByVal Control As IComponent, ByVal oDesignerHost As System.ComponentModel.Design.IDesignerHost, Optional ByVal bSelectName As Boolean = True) As String
    HandleSelectedControl = ""
    Try
      If Control Is Nothing OrElse oDesignerHost Is Nothing Then Exit Function
      ' Set default actions
      m_bAllowChangingName = True
      m_bAllowChangingText = True
      m_bNewControl = False
      m_Control = Control
      m_oDesignerHost = oDesignerHost
      ' Retrieve the designer helper
      m_oDesignerHelper = New SubsystemDesigner.DesignerHelper
      ' Get the original name of the control
      m_sPrevName = m_oDesignerHelper.PropertyValue(m_Control, "Name")
      ' Exit if the user cancels his File.New operation
      If m_sPrevName.Length = 0 Then Exit Function
      ' Check if standards can be applied
      m_bEnableText = m_oDesignerHelper.HasProperty(m_Control, "Text") AndAlso _
        m_oDesignerHelper.IsPropertyBrowsable(m_Control, "Text") = 1
      ' Retrieve the text if possible
      If m_bEnableText Then m_sPrevText = m_oDesignerHelper.PropertyValue(m_Control, "Text")
      ' Sets the font in txtText according to the font property of the control
      If m_bEnableText Then SetTextFont(Control)
      ' Update some controls status
      btnSyncName.Enabled = m_bEnableText
      btnSyncText.Enabled = m_bEnableText
      lblText.Enabled = m_bEnableText
      txtText.Enabled = m_bEnableText
      ' Set the text properties
      txtName.Text = m_sPrevName
      txtText.Text = m_sPrevText
      ' Disable apply button
      btnApply.Enabled = False
      ' Set the caption of this form
      Me.Text = "Selected Control: " & m_sPrevName
      ' Update the controls status
      UpdateControlsStatus()
      ' True puts focus on txtName when the dialog activates, False on txtText. HandleNewControl
      ' always starts in txtText.
      m_bSelectName = bSelectName
      ' Ready to show the dialog
      Me.ShowDialog()
      ' Return the new name
      If Not StrComp(m_sPrevName, CStr(m_oDesignerHelper.PropertyValue(m_Control, "Name"))) = 0 Then HandleSelectedControl = CStr(m_oDesignerHelper.PropertyValue(m_Control, "Name"))
    Catch ex As Exception
      Utils.ExceptionMessage("Exception while handling the selected control.", ex)
    End Try
  End Function

  ''' <summary>
  ''' Sets the Font of the txtText text box based on the Font of the control.
  ''' </summary>
  ''' <param name="Control">The control to retrieve the font from.</param>
  ''' <remarks>This procedure does not return success or failure.</remarks>
  Private Sub SetTextFont(ByVal Control As IComponent)
    Dim oPICTFont As Font
    Dim oCurrFont As Font
    Try
      oPICTFont = txtText.Font
      ' A component without a Font property makes this throw, and the Catch leaves txtText's font
      ' as it was. The control's face, style and charset are used, but txtText keeps its own size
      ' so large control fonts do not overflow the box.
      oCurrFont = CType(TypeDescriptor.GetProperties(Control).Item("Font").GetValue(Control), Font)
      txtText.Font = New Font(oCurrFont.Name, oPICTFont.Size, oCurrFont.Style, oCurrFont.Unit, oCurrFont.GdiCharSet)
    Catch
      Exit Sub
    End Try
  End Sub

  Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
    Try
      If UpdateControlSettings Then
        Me.Close()
      Else
        txtName.Focus()
        ' btnOK has DialogResult OK in the designer, so the form would close after this handler
        ' returns. Resetting DialogResult to None keeps the dialog open when the name is rejected.
        Me.DialogResult = System.Windows.Forms.DialogResult.None
      End If
    Catch ex As Exception
      Utils.ExceptionMessage("Exception while performing the changes.", ex)
    End Try
  End Sub

  Private Sub btnApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Click
    Try
      If UpdateControlSettings Then
        btnApply.Enabled = False
        Me.txtName.Focus()
        ' ApplyChanges is raised only from Apply. OK applies the same changes but closes without
        ' raising it.
        RaiseEvent ApplyChanges(Me.txtName.Text)
      End If
    Catch ex As Exception
      Utils.ExceptionMessage("Exception while applying new control settings.", ex)
    End Try
  End Sub

  Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Sets the changes in the name and text values to the control being handled.
  ''' </summary>
  Private Function UpdateControlSettings() As Boolean
    ' Pushes the edited name and text to the designer. The name is trimmed and the text is used
    ' exactly as typed, so leading or trailing spaces and line breaks reach the Text property.
    ' m_sPrevName and m_sPrevText are not updated on success. Repeated OK or Apply compares
    ' against the values the dialog opened with.
    Dim sNewName As String = ""
    Dim sNewText As String = ""
    Dim bNameChanged As Boolean
    Dim bTextChanged As Boolean

    ' Get the name and the text in the textboxes
    ' ----------------------------------------------------
    sNewName = Me.txtName.Text.Trim
    sNewText = Me.txtText.Text
    ' ----------------------------------------------------

    ' Check if the name and the text have changed
    ' ----------------------------------------------------
    bNameChanged = Not StrComp(m_sPrevName, sNewName) = 0
    bTextChanged = (m_bEnableText) AndAlso (Not StrComp(m_sPrevText, sNewText) = 0)
    ' ----------------------------------------------------

    If bNameChanged Or bTextChanged Then

      ' Initialize the designer transaction
      ' ------------------------------------------------
      Dim oHostTrans As System.ComponentModel.Design.DesignerTransaction
      Dim oSite As ISite

      ' Both changes share one designer transaction so they form a single undo step. Every failure
      ' path below must call Cancel before returning, or the transaction is left open.
      oHostTrans = m_oDesignerHost.CreateTransaction("Change Name and Text")
      ' ------------------------------------------------

      If bNameChanged Then
        ' ----------------------------------------------------
        If Not ValidateControlName(sNewName) Then
          ' Cancel the transaction and return failure
          ' ------------------------------------------------
          oHostTrans.Cancel()
          ' ------------------------------------------------
          Me.txtName.Focus()
          Return False
          ' ------------------------------------------------
        End If

        Try
          ' Set the new name to the control
          ' ------------------------------------------------
          If Not m_oDesignerHelper.SetPropertyValue(m_Control, "Name", sNewName, False) Then
            ' In the case the control does not a 'Name' property
            Try
              oSite = m_Control.Site
              If Not oSite Is Nothing Then
                oSite.Name = sNewName
              End If
            Catch
              ' Cancel the transaction and return failure
              ' ------------------------------------------------
              oHostTrans.Cancel()
              ' ------------------------------------------------
              Me.txtName.Focus()
              Return False
            End Try
          End If
        Catch ex As Exception
          Utils.ExceptionMessage("Exception while setting the control's name.", ex)
          ' Cancel the transaction and return failure
          ' ------------------------------------------------
          oHostTrans.Cancel()
          Return False
          ' ------------------------------------------------
        End Try
        ' Modify the current caption
        ' ------------------------------------------------
        Me.Text = "Selected Control: " & m_oDesignerHelper.PropertyValue(m_Control, "Name")
        ' ------------------------------------------------
      End If

      ' The text is written only after the name succeeded. A rejected name returns earlier and
      ' leaves the text untouched.
      If bTextChanged Then
        ' ----------------------------------------------------

        Try
          ' Set the new text to the control
          ' ------------------------------------------------
          m_oDesignerHelper.SetPropertyValue(m_Control, "Text", sNewText, True)
          ' ------------------------------------------------
        Catch ex As Exception
          Utils.ExceptionMessage("Exception while setting the control's text.", ex)
          ' Cancel the transaction and return failure
          ' ------------------------------------------------
          oHostTrans.Cancel()
          Return False
          ' ------------------------------------------------
        End Try

      End If

      ' Commit the transaction
      ' ------------------------------------------------
      oHostTrans.Commit()
      ' ------------------------------------------------

    End If


    Return True
  End Function

  Private Function ProjectFileExists() As Boolean
    Try
      Return IO.File.Exists(m_dteMain.ActiveDocument.ProjectItem.ContainingProject.FullName)
    Catch
      Return False
    End Try
  End Function

  ''' <summary>
  '''   This method verifies that the control name to be set is a valid and unique control name within the context of the control container.
  ''' </summary>
  ''' <param name="Name">The name to be verified and validated.</param>
  ''' <returns>True if no errors are found or False if there are errors in the name.</returns>
  ''' <remarks>This code verifies the rules applied to control names. These rules are mostly the same than variable names.</remarks>
  Private Function ValidateControlName(ByVal Name As String) As Boolean
    Dim oNameService As System.ComponentModel.Design.Serialization.INameCreationService = Nothing
    Dim oExistingComponent As IComponent = Nothing

    Try
      ' Get the NameCreationService
      Try
        oNameService = DirectCast(m_oDesignerHost.GetService(Type.GetType("System.ComponentModel.Design.Serialization.INameCreationService,System")), System.ComponentModel.Design.Serialization.INameCreationService)
      Catch
      End Try
      ' Without an INameCreationService every rename is refused without a message. btnOK then
      ' keeps the dialog open with focus on txtName.
      If oNameService Is Nothing Then Return False
      ' Check if the name is valid
      If Not oNameService.IsValidName(Name) Then
        ' cannot tell if name already exists
        Try
          oExistingComponent = m_oDesignerHost.Container.Components.Item(Name)
        Catch ex As Exception
          oExistingComponent = Nothing
        End Try
        If Not oExistingComponent Is Nothing Then
          ' If that existing component is actually the one we are changing,
          '   then skip it, and change it to the parameter name.
          '   This is kind of weird case - the only way I can get this
          '   condition is if I make user type in same name
          If oExistingComponent Is m_Control Then
            oExistingComponent = Nothing
            Return True
          Else
            ' If that existing component is someone else,
            '   then emit an error message!
            MsgBox("There is already a component named '" & Name & "'." & vbCrLf & _
                                   "Components must have unique names and names must be case-insensitive." & _
                                   "A name also cannot conflict with the name of any component in an inherited class.", _
                                   MsgBoxStyle.Exclamation, "CodeSMART")
            oExistingComponent = Nothing
            Return False
          End If
        Else
          ' Name is not valid, and we can't return the old name,
          ' so bail
          MsgBox("Invalid control name '" & Name & "'.", MsgBoxStyle.Exclamation, "CodeSMART")
          Return False
        End If
      End If
    Catch ex As Exception
      Utils.ExceptionMessage("Exception while processing the control name.", ex)
      Return False
    End Try
    Return True
  End Function

  ''' <summary>
  ''' Gets a unique control name version based on the original control name.
  ''' </summary>
  ''' <param name="ControlName">The control name to be verified and validated.</param>
  ''' <returns>A non-empty and unique name if the initial name is already taken or an empty string if a unique name could not be created.</returns>
  Private Function GetUniqueControlName(ByVal ControlName As String) As String
    ' Returns ControlName when it is free. Otherwise it strips trailing digits and tries suffixes
    ' 1 to 999. Example: if "Label10" is taken, it tries "Label1", "Label2", and so on, and may
    ' return a number lower than the original. It returns "" when the service is missing or all
    ' 999 are taken.
    Dim sTryName As String = ""
    Dim aCharsToCut() As Char = New Char() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
    Dim iCount As Integer = 1
    Dim oNameService As System.ComponentModel.Design.Serialization.INameCreationService = Nothing
    Try
      ' Get the NameCreationService
      Try
        oNameService = DirectCast(m_oDesignerHost.GetService(Type.GetType("System.ComponentModel.Design.Serialization.INameCreationService,System")), System.ComponentModel.Design.Serialization.INameCreationService)
      Catch
      End Try
      If oNameService Is Nothing Then Return ""
      ' Check if the name is valid
      If oNameService.IsValidName(ControlName) Then Return ControlName
      ' Check if the control name can be applied by appending the Count property
      ' (this code unsafely assumes the string ends with the numeric portion already, 
      ' but GenerateName does not provide any way for us to handle this better)
      sTryName = ControlName.TrimEnd(aCharsToCut)
      While iCount < 1000
        If oNameService.IsValidName(sTryName & iCount.ToString) Then Exit While
        iCount += 1
      End While
      If iCount < 1000 Then
        Return sTryName & iCount.ToString
      End If
      Return ""
    Catch ex As Exception
      Utils.ExceptionMessage("Exception while validating the control name.", ex)
      Return ""
    End Try
  End Function

  ''' <summary>
  ''' Adds spaces between words according to the control name.
  ''' </summary>
  ''' <remarks>Adds spaces in words of the name that are separated by capitals and then the 'Text' property of the control is set to the capitalized and spaced text.</remarks>
  Private Sub btnSyncText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSyncText.Click
    Dim sName As String
    Dim sCapitals As String
    Dim oMatch As Match
    Dim oMc As MatchCollection
    ' Same guard for the manual Text << Name: the text written here must not regenerate the name.
    m_bAllowChangingName = False
    Try
      ' Initialize string variables
      ' ------------------------------------------------
      sName = ""
      sCapitals = ""
      ' ------------------------------------------------
      ' Add spaces to control names
      ' ------------------------------------------------
      ' Initialize RegEx
      Dim rx As New Regex("[A-Z]", RegexOptions.Singleline Or RegexOptions.RightToLeft)
      ' Get the current name in the control name text box
      sName = txtName.Text.Trim
      ' Create a work string to search for capital characters
      sCapitals = sName
      ' Search for capital characters in the work string
      oMc = rx.Matches(sCapitals)
      ' Add spaces in the name string
      For Each oMatch In oMc
        ' The regex runs RightToLeft, so spaces are inserted at the highest index first and the
        ' earlier match indexes stay valid. Example: "btnSaveAs" gets a space at 6, then at 3,
        ' giving "btn Save As".
        sName = sName.Insert(oMatch.Index, " ")
      Next
      ' Remove underscores from the spaced string
      sName = sName.Replace("_", " ")
      ' Trim the resulting string
      txtText.Text = sName.Trim
      ' Call GetTextFromName to remove invalid characters if txtText was not previously edited
      If Not m_bTextEdited Then txtText.Text = GetTextFromName(txtName.Text.Trim)
      ' ------------------------------------------------
    Catch ex As Exception
      Utils.ExceptionMessage("Exception while changing the Text property.", ex)
    End Try
    m_bAllowChangingName = True
  End Sub

  ''' <summary>
  ''' Gets the control name from the control text.
  ''' </summary>
  Private Sub btnSyncName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSyncName.Click
    ' Clearing m_bAllowChangingText keeps a manual Name << Text from being echoed back into
    ' txtText when "text from name" auto fill is selected.
    m_bAllowChangingText = False
    Try
      txtName.Text = GetNameFromText(m_sPrevName, txtText.Text.Trim)
    Catch ex As Exception
      Utils.ExceptionMessage("Exception while changing the Name property.", ex)
    End Try
    m_bAllowChangingText = True
  End Sub

  Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtName.TextChanged
    Dim sNewText As String
    UpdateControlsStatus()
    ' m_bAllowChangingName is cleared while txtText is written. Otherwise txtText_TextChanged
    ' would regenerate the name from this text and feed back into txtName.
    If m_bAllowChangingText And rdbAutoFillText.Checked Then
      m_bAllowChangingName = False
      Try
        ' Generate the text from the current name
        sNewText = GetTextFromName(txtName.Text.Trim)
        txtText.Text = sNewText
      Catch ex As Exception
        Utils.ExceptionMessage("Exception while changing the Text property.", ex)
      End Try
      m_bAllowChangingName = True
    End If
  End Sub

  Private Sub txtText_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtText.KeyDown
    Dim sText As String
    sText = txtName.Text.Trim
    Select Case e.KeyCode
      Case Keys.Back
      Case Else
        ' do nothing
    End Select
  End Sub

  Private Sub txtText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtText.TextChanged
    Dim sNewName As String
    UpdateControlsStatus()
    ' The mirror of the guard in txtName_TextChanged. Clearing m_bAllowChangingText stops the name
    ' written here from triggering a text rebuild.
    If m_bAllowChangingName And rdbAutoFillName.Checked Then
      m_bAllowChangingText = False
      Try
        ' If txtName was edited before, the code uses the Name corresponding to txtName; otherwise, the code uses the original name
        sNewName = GetNameFromText(m_sPrevName, txtText.Text.Trim)
        txtName.Text = sNewName
      Catch ex As Exception
        Utils.ExceptionMessage("Exception while changing the Name property.", ex)
      End Try
      m_bAllowChangingText = True
    End If
  End Sub

  Private Sub FNewControlSpy_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
    Dim iOption As Integer
    ' Activated fires each time the form regains focus, not only when it first shows. Returning
    ' from a message box or from the Standards manager reloads these saved values, re-selects the
    ' auto fill option and moves focus again. A failed read leaves the designer defaults.
    On Error Resume Next
    ' ---------  Retrieve the last used settings  --------
    chkUseOnlyTextFirstWords.Checked = m_oAppSettings_HKCU.GetSetting(S_NEWCONTROLSPY_REG, "UseFirstWords", 1)
    chkConvertCarriageReturnsIntoUnderscores.Checked = m_oAppSettings_HKCU.GetSetting(S_NEWCONTROLSPY_REG, "ConvertCrLf", 1)
    txtWords.Text = m_oAppSettings_HKCU.GetSetting(S_NEWCONTROLSPY_REG, "Words", 2).ToString
    ' Get the auto fill setting
    If m_bNewControl Then
      iOption = m_oAppSettings_HKCU.GetSetting(S_NEWCONTROLSPY_REG, "AutoFill_NewControl", 0)
    Else
      iOption = m_oAppSettings_HKCU.GetSetting(S_NEWCONTROLSPY_REG, "AutoFill", 2)
    End If
    ' 0, 1 and 2 map to Name from Text, Text from Name and None. This mapping must match the one
    ' used when saving in NewControlSpyForm_Closed. Any other stored value leaves no option
    ' checked.
    rdbAutoFillName.Checked = (iOption = 0)
    rdbAutoFillText.Checked = (iOption = 1)
    rdbNoAutoFill.Checked = (iOption = 2)
    ' Set the status of the pictures aligned with the type of relationship
    SetPicturesStatus(rdbAutoFillName.Checked, rdbAutoFillText.Checked, rdbNoAutoFill.Checked)
    ' ---------  Give focus to the txtName textbox  ------
    UpdateControlsStatus()
    m_bNameEdited = False
    m_bTextEdited = False
    If Not m_bSelectName Then
      txtText.Focus()
    Else
      txtName.Focus()
    End If
  End Sub

  ''' <summary>
  ''' Gets a valid control name that can be applied to the control from a string.
  ''' </summary>
  ''' <param name="PrevName">The current name for the control.</param>
  ''' <param name="NewName">The text property value of the control.</param>
  ''' <returns>A non-empty string if success or an empty string otherwise.</returns>
  Private Function GetNameFromText(ByVal PrevName As String, ByVal NewName As String) As String
    Dim sNewName As String = ""
    Dim sUniqueName As String = ""
    ' Empty or blank text leaves the current name in place rather than clearing txtName.
    If NewName.Trim.Length = 0 Then Return PrevName
    sNewName = GetNameFromText_ApplyNameSettings(NewName)
    GetNameFromText = PrevName
      If m_bUseStandards AndAlso Not m_bStdNotSupportedInThisDesigner Then
        Try
          sNewName = m_oNameBuilder.GetStdControlName(sNewName, TypeDescriptor.GetClassName(m_Control), m_FileType).Trim
        Catch ex As Exception
          Utils.ExceptionMessage("Exception while getting standard control name", ex)
        End Try
      End If
      If sNewName.Length > 0 Then
        ' PrevName is the control's original name, so text that maps to that same name (ignoring
        ' case) keeps it without a numeric suffix. Without this check, the original name would be
        ' reported as taken and become e.g. "btnOK1".
        If Not sNewName.ToLower.Equals(PrevName.ToLower) Then
          sUniqueName = GetUniqueControlName(sNewName).Trim
          If sUniqueName.Length > 0 Then
            GetNameFromText = sUniqueName
          Else
            ' When no free numbered variant exists, the builder's name is used after stripping
            ' disallowed characters. ValidateControlName still checks it on OK or Apply.
            GetNameFromText = GetNameFromText_RemoveIllegalCharacters(sNewName)
          End If
        Else
          GetNameFromText = sNewName
        End If
      Else
        GetNameFromText = PrevName
      End If
  End Function

  ''' <summary>
  ''' Turns free caption text into a PascalCase identifier. Only ASCII letters, digits and
  ''' underscore are kept; every other character ends the current word. Letters inside a word keep
  ''' their case: "OK button" gives "OKButton", and "&amp;Save As" gives "SaveAs".
  ''' </summary>
  Private Function GetNameFromText_ApplyNameSettings(ByVal sText As String) As String
    Dim i As Integer
    Dim bAfterSpace As Boolean
    Dim sBuildString As String = ""
    Dim iWords As Integer
    Dim bFirstLetter As Boolean
    Dim bFirstDigit As Boolean
    Dim sCurChar As String = ""
    If sText.Length = 0 Then Return sText

    ' text accumulator
    sBuildString = ""
    iWords = 0
    bFirstLetter = True
    bFirstDigit = True

    ' loop through each character in the sText
    For i = 1 To sText.Length
      ' make a copy of sText char
      sCurChar = Mid(sText, i, 1)
      ' The limit is checked before a character is added. The loop stops only when the word count
      ' is already reached and a new word is about to start. With txtWords = 1, "&Save As" stops
      ' at "A" and gives "Save". txtWords.Text is parsed with CInt for every character while the
      ' option is enabled.
      If chkUseOnlyTextFirstWords.Enabled And chkUseOnlyTextFirstWords.Checked Then
        ' If option of using 1st X words is enabled,
        '    don't look at anything after the first X words
        If iWords > CInt(txtWords.Text) - 1 And bFirstLetter Then Exit For
      End If
      If Not ((Asc(sCurChar) >= 97 And Asc(sCurChar) <= 122) Or (Asc(sCurChar) >= 65 And Asc(sCurChar) <= 90) Or (Asc(sCurChar) >= 48 And Asc(sCurChar) <= 57) Or (Asc(sCurChar) = 95)) Then
        ' is it a carriage return?
        If Asc(sCurChar) = 13 Then
          If chkConvertCarriageReturnsIntoUnderscores.Enabled And chkConvertCarriageReturnsIntoUnderscores.Checked Then
            ' if convert CR/LF into underscores is enabled and current character is a new line character,
            ' make it an underscore
            sBuildString = sBuildString & "_"
          End If
        End If
        ' "&" is the mnemonic marker in captions. It neither adds a character nor splits a word,
        ' so "Sa&ve" gives "Save".
        If Not sCurChar.Equals("&") Then
          ' set bAfterSpace since there was character that is not a letter or a digit
          ' after the word was processed.
          bAfterSpace = True
          bFirstLetter = True
        End If
      Else
        ' sCurChar is a letter or a digit
        If bFirstLetter And Not (Asc(sCurChar) = 95) Then
          iWords = iWords + 1
          bFirstLetter = False
        End If
        ' is 1st character
        If bFirstDigit Then
          ' if first char. is not a digit
          If Not ((Asc(sCurChar) >= 48 And Asc(sCurChar) <= 57)) Then
            ' make it uppercase
            sBuildString = sBuildString & sCurChar.ToUpper
            bFirstDigit = False
          End If
        Else
          ' is not 1st character
          If bAfterSpace Then
            ' if space before current character
            ' it is cap
            sBuildString = sBuildString & sCurChar.ToUpper
          Else
            ' not after space, then add as lower case
            sBuildString = sBuildString & sCurChar
          End If
        End If
        ' set bAfterSpace since this iteration is about letters and digits
        bAfterSpace = False
      End If
    Next

    ' Remove duplicate successive underscores
    sBuildString = GetNameFromText_RemoveMultipleUnderscores(sBuildString)
    Return sBuildString
  End Function

  ''' <summary>
  ''' Collapses runs of underscores into one, e.g. "A___B" becomes "A_B". Consecutive CR or
  ''' separator conversions can produce such runs.
  ''' </summary>
  Private Function GetNameFromText_RemoveMultipleUnderscores(ByVal InitialString As String) As String
    Dim sCurrChar As String = ""
    Dim sPrevChar As String = ""
    Dim sNext As String = ""
    sCurrChar = ""
    sPrevChar = ""
    sNext = ""
    For i As Integer = 1 To InitialString.Length
      sCurrChar = Mid(InitialString, i, 1)
      If sCurrChar.Equals("_") Then
        If Not sPrevChar.Equals("_") Then
          sNext = sNext & sCurrChar
        End If
      Else
        sNext = sNext & sCurrChar
      End If
      sPrevChar = sCurrChar
    Next
    Return sNext
  End Function

  ''' <summary>
  ''' Removes characters in a string that are not allowed in a variable name. This includes any non-latin characters.
  ''' </summary>
  ''' <param name="InputText">The input string.</param>
  ''' <returns>A new string without illegal characters.</returns>
  ''' <remarks>The procedure does nor check for digits at the first character.</remarks>
  Private Function GetNameFromText_RemoveIllegalCharacters(ByVal InputText As String) As String
    Dim sNewText As String = ""
    Dim iPos As Integer
    Dim cAux As Char
    For iPos = 1 To InputText.Length
      cAux = CChar(Mid(InputText, iPos, 1))
      ' Char.IsLetterOrDigit accepts any Unicode letter or digit, not only ASCII.
      If Char.IsLetterOrDigit(cAux) Or cAux.Equals("_"c) Then
        sNewText &= cAux
      End If
    Next
    Return sNewText
  End Function

  ''' <summary>
  ''' Gets a valid text that can be applied to the control text from a string.
  ''' </summary>
  ''' <param name="PrevText">The new name of the control.</param>
  ''' <returns>A non-empty string if success or an empty string otherwise.</returns>
  Private Function GetTextFromName(ByVal PrevText As String) As String
    ' convert each the first letter of each word into a space
    Dim sName As String = ""
    Dim sText As String = ""
    Dim sCurrChar As String = ""
    Dim sPrevChar As String = ""
    Dim sAfterChar As String = ""
    Dim sPrevString As String = ""
    ' Splits a PascalCase name back into caption words. The first letter is upper case, and later
    ' words start lower case unless they are acronyms. Digits count as lower case because
    ' "1".ToLower equals "1". Examples: "SaveAsPDF" gives "Save as PDF", and "ShowAMessage" gives
    ' "Show a message".
    If PrevText.Trim.Length = 0 Then Return ""

    ' take off the standard from the name prior to converting it into a string
    If Not m_bStdNotSupportedInThisDesigner Then
      ' The standard prefix or suffix is taken off first so it does not appear in the caption. If
      ' the builder cannot locate it, the whole name is converted.
      sName = GetTextFromName_TakeOffStandard(PrevText)
    Else
      sName = PrevText
    End If

    If sName.Trim.Length = 0 Then Return ""

    sText = Mid(sName, 1, 1).ToUpper
    For i As Integer = 2 To (sName.Length - 1)
      sPrevChar = Mid(sName, i - 1, 1)
      sCurrChar = Mid(sName, i, 1)
      sAfterChar = Mid(sName, i + 1, 1)
      If sCurrChar.Equals(sCurrChar.ToLower) Then
        sText = sText & sCurrChar
      Else
        ' An upper-case letter followed by lower case starts a normal word and is lowered. One
        ' followed by upper case is part of an acronym: it gets a space only when the previous
        ' letter was lower case, so "PDF" stays together.
        If sAfterChar.Equals(sAfterChar.ToLower) Then
          sText = sText & " " & sCurrChar.ToLower
        Else
          If (sPrevChar.Equals(sPrevChar.ToLower)) Then
            sText = sText & " " & sCurrChar.ToUpper
          Else
            sText = sText & sCurrChar.ToUpper
          End If
        End If
      End If
    Next
    If sName.Length <= 1 Then Return sText
    sCurrChar = Mid(sName, sName.Length, 1)
    If sCurrChar.Equals(sCurrChar.ToUpper) Then
      If sName.Length <= 1 Then
        sText = sText & sCurrChar
      Else
        sPrevChar = Mid(sName, sName.Length - 1, 1)
        If sPrevChar.Equals(sPrevChar.ToUpper) Then
          sText = sText & sCurrChar
        Else
          sText = sText & sCurrChar.ToLower
        End If
      End If
    Else
      sText = sText & sCurrChar
    End If

    ' convert all words of 2 or less letters (where the last letter must be uppercased) 
    ' into all lowercase letters
    sPrevString = sText
    sText = Mid(sPrevString, 1, 1)
    For i As Integer = 2 To (sPrevString.Length - 1)
      sPrevChar = Mid(sPrevString, i - 1, 1)
      sCurrChar = Mid(sPrevString, i, 1)
      sAfterChar = Mid(sPrevString, i + 1, 1)
      ' Only a single upper-case character with a space on both sides is lowered. "I" is excluded
      ' so it stays a pronoun: "ShowAMessage" passes through as "Show A message" and ends as "Show
      ' a message".
      If (sPrevChar.Equals(" ")) And (sAfterChar.Equals(" ")) And _
         (sCurrChar.Equals(sCurrChar.ToUpper)) And Not (sCurrChar.Equals("I")) Then
        sText = sText & sCurrChar.ToLower
      Else
        sText = sText & sCurrChar
      End If
    Next
    sText = sText & Mid(sName, sName.Length, 1)

    Return sText

  End Function

  ''' <summary>
  ''' Finds out where the naming standard adds its prefix or suffix. It wraps the name in "a", asks
  ''' the name builder for the standard name of that wrapped string, and looks for the wrapped
  ''' string inside the result. Found at position 1 means the standard appended a suffix. Found
  ''' later means it prepended a prefix. Not found means the builder changed the text itself, and
  ''' the name is returned unchanged.
  ''' </summary>
  Private Function GetTextFromName_TakeOffStandard(ByVal NameWithStandard As String) As String
    Dim sAux As String = ""
    Dim sNewName As String = ""
    Dim sStandard As String = ""
    Dim sName As String = ""
    Dim lPos As Integer
    Try
      ' The "a" padding makes the name builder see a plain word rather than the finished name. Its
      ' output then shows the standard around a known piece of text.
      sAux = "a" & NameWithStandard & "a"
      sNewName = m_oNameBuilder.GetStdControlName(sAux, TypeDescriptor.GetClassName(m_Control), m_FileType).Trim
      ' The search ignores case, but the later checks compare the prefix or suffix with Equals. A
      ' standard that differs from the name only in letter case is therefore not stripped.
      lPos = InStr(sNewName, sAux, Microsoft.VisualBasic.CompareMethod.Text)
      If lPos = 0 Then
        Return NameWithStandard
      ElseIf lPos = 1 Then
        sName = sNewName.Substring(sAux.Length, sNewName.Length - sAux.Length)
        If NameWithStandard.Substring(NameWithStandard.Length - sName.Length, sName.Length).Equals(sName) Then
          Return NameWithStandard.Substring(0, NameWithStandard.Length - sName.Length)
        Else
          Return NameWithStandard
        End If
      Else
        ' Worked example: for "btnSave", sAux is "abtnSavea" (9 chars). If the builder returns
        ' "btnabtnSavea" (12 chars), lPos is 4, sStandard is the first 12 - 9 = 3 chars "btn", and
        ' the result is "Save".
        sStandard = sNewName.Substring(0, sNewName.Length - sAux.Length)
        ' If sStandard is longer than the name, Substring throws and the Catch returns the name
        ' unchanged.
        If NameWithStandard.Substring(0, sStandard.Length).Equals(sStandard) Then
          Return NameWithStandard.Substring(sStandard.Length, NameWithStandard.Length - sStandard.Length)
        Else
          Return NameWithStandard
        End If
      End If
    Catch
      Return NameWithStandard
    End Try
  End Function

  Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
    ' Stop and dispose the timer object, if it exists.
    If Not oTmrDelayedHint Is Nothing Then
      Try
        ' Stopping the timer keeps a pending hint from firing after the form has closed.
        oTmrDelayedHint.Stop()
      Catch
      End Try
      oTmrDelayedHint = Nothing
    End If
    ' Save the position of this form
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

  Private Sub txtWords_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtWords.Enter
    lblHint.Text = sHinttxtWords
    txtWords.SelectAll()
  End Sub

  Private Sub UpdateControlsStatus()
    On Error Resume Next
    Dim bEnableWordsCheckBoxes As Boolean
    ' Enable/Disable OK button
    btnOK.Enabled = txtName.Text.Trim.Length > 0
    ' Apply follows OK: both require a non-blank name. Any edit re-enables Apply after a
    ' successful Apply.
    btnApply.Enabled = btnOK.Enabled
    ' Enable or disable sync button depending on whether a name was provided
    btnSyncText.Enabled = (txtName.Text.Trim.Length > 0) And txtText.Enabled
    ' If we are using words as a reference, don't enable the sync button if no words have been entered
    bEnableWordsCheckBoxes = (Not chkUseOnlyTextFirstWords.Checked) Or (chkUseOnlyTextFirstWords.Checked And Not (txtWords.Text.Trim.Length = 0 Or txtWords.Text.Trim.Equals("0")))
    ' Name << Text stays disabled while the "first words" option is on with an empty or "0" word
    ' count, because no word could be taken from the text.
    btnSyncName.Enabled = (txtText.Text.Trim.Length > 0) And txtText.Enabled And bEnableWordsCheckBoxes
    chkUseOnlyTextFirstWords.Enabled = txtText.Enabled
    txtWords.Enabled = (chkUseOnlyTextFirstWords.Enabled) And (chkUseOnlyTextFirstWords.Checked)
    lblWords.Enabled = chkUseOnlyTextFirstWords.Enabled
    chkConvertCarriageReturnsIntoUnderscores.Enabled = txtText.Enabled
  End Sub

  Private Sub txtWords_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtWords.TextChanged
    UpdateControlsStatus()
  End Sub

  Private Sub chkUseOnlyTextFirstWords_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseOnlyTextFirstWords.CheckedChanged
    UpdateControlsStatus()
  End Sub

  Private Sub NewControlSpyForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
    ' Settings are saved on every close, including Cancel, so option changes persist even when the
    ' control is left unchanged.
    Dim iOption As Integer
    On Error Resume Next
    With m_oAppSettings_HKCU
      ' ------- Save the settings of this form --------
      ' Save the setting that indicates to use the 1st X words
      .SaveSetting(S_NEWCONTROLSPY_REG, "UseFirstWords", IIf(chkUseOnlyTextFirstWords.Checked, 1, 0))
      ' Save the setting that indicates to convert caariage returns into underscores
      .SaveSetting(S_NEWCONTROLSPY_REG, "ConvertCrLf", IIf(chkConvertCarriageReturnsIntoUnderscores.Checked, 1, 0))
      ' Save the number of words
      .SaveSetting(S_NEWCONTROLSPY_REG, "Words", txtWords.Text)
      ' Get the auto fill setting option
      If rdbAutoFillName.Checked Then
        ' Same 0/1/2 mapping as the Activated handler. Changing one without the other swaps the
        ' user's saved choice.
        iOption = 0
      ElseIf rdbAutoFillText.Checked Then
        iOption = 1
      Else
        iOption = 2
      End If
      ' Save the auto fill setting
      If m_bNewControl Then
        .SaveSetting(S_NEWCONTROLSPY_REG, "AutoFill_NewControl", iOption)
      Else
        .SaveSetting(S_NEWCONTROLSPY_REG, "AutoFill", iOption)
      End If
    End With
  End Sub

  Private Sub txtName_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtName.Enter
    lblHint.Text = sHinttxtName
    If rdbAutoFillText.Checked Then
      lblHint.Text &= " The control's 'Text' property will be autogenerated while typing."
    End If
    ' Avoid the autoselection if the user is completing a name that got submitted by CodeSMART.
    If txtName.Text.Length > 0 AndAlso m_bEnableText Then
      ' The partial selection is used only when the control has a Text property. Otherwise the
      ' whole name is selected.
      MakeRightSelectionFor_txtName()
    Else
      txtName.SelectAll()
    End If
  End Sub

  ''' <summary>
  ''' Selects only the part of the name without the standard prefix or suffix, so typing replaces
  ''' the base name and keeps the standard. Example: if the standard is taken off "btnSave" as
  ''' "Save", IndexOf gives 3 and characters 3 to 6 are selected. If nothing is stripped, the whole
  ''' name is selected.
  ''' </summary>
  Private Sub MakeRightSelectionFor_txtName()
    Try
      Dim sName As String
      Dim sPrefix As String
      Dim iIndexPrefix As Integer
      sName = txtName.Text
      ' Exit if the name is empty
      If sName.Length = 0 Then Exit Sub
      ' ---------------------------------------------------------------------
      ' Get the name of sName without its standard prefix
      ' ---------------------------------------------------------------------
      sPrefix = GetTextFromName_TakeOffStandard(sName)
      ' ---------------------------------------------------------------------
      ' Get its index in sName
      ' ---------------------------------------------------------------------
      iIndexPrefix = sName.IndexOf(sPrefix)
      ' ---------------------------------------------------------------------
      ' Select the suffix of the Name in txtName
      ' ---------------------------------------------------------------------
      txtName.Select(iIndexPrefix, sPrefix.Length)
      ' ---------------------------------------------------------------------
    Catch
      txtName.SelectAll()
    End Try
  End Sub

  Private Sub btnSyncName_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnSyncName.Enter
    lblHint.Text = sHintbtnSyncName
  End Sub

  Private Sub btnSyncText_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnSyncText.Enter
    lblHint.Text = sHintbtnSyncText
  End Sub

  Private Sub txtText_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtText.Enter
    lblHint.Text = sHinttxtText
    If rdbAutoFillName.Checked Then
      lblHint.Text &= " The control's 'Name' will be autogenerated."
    End If
    Me.txtText.SelectAll()
  End Sub

  Private Sub chkUseOnlyTextFirstWords_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseOnlyTextFirstWords.Enter
    lblHint.Text = sHintchkUseOnlyTextFirstWords
  End Sub

  Private Sub chkConvertCarriageReturnsIntoUnderscores_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkConvertCarriageReturnsIntoUnderscores.Enter
    lblHint.Text = sHintchkConvertCarriageReturnsIntoUnderscores
  End Sub

  Private Sub btnOK_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Enter
    lblHint.Text = sHintbtnOK
  End Sub

  Private Sub btnApply_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Enter
    lblHint.Text = sHintbtnApply
  End Sub

  Private Sub btnCancel_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Enter
    lblHint.Text = sHintbtnCancel
  End Sub

  Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStandards.Click
    Try
      btnStandards.Enabled = False
      m_dteMain.StatusBar.Text = "Loading the Naming Standards Manager..."
      Try
        ' The flag is set before the manager opens and is reset to 0 in Finally, even when the
        ' manager fails.
        m_oAppSettings_HKCU.SaveSetting("Code Builders\Naming Standards", "ShowDesignerSection", 1)
      Catch
      End Try
      Dim oStdMgr As New Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_oWorkspace)
      oStdMgr.ShowManager()
      ' The name builder is rebuilt after the manager closes so standards edited there apply to
      ' names generated from now on. If ShowManager throws, the old builder stays in use.
      m_oNameBuilder = Nothing
      m_oNameBuilder = New AxCsNamingStandardsNet10.CNameBuilder
      m_oNameBuilder.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer.gDbCode, m_oDBServer.gDbTeam, m_oWorkspace)
    Catch ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
      Throw
    Catch ex As Exception
      Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Various.NewControlSpyForm.btnStandards_Click (System.Object, System.EventArgs)", ex)
    Finally
      Try
        m_oAppSettings_HKCU.SaveSetting("Code Builders\Naming Standards", "ShowDesignerSection", 0)
      Catch
      End Try
      btnStandards.Enabled = True
    End Try
  End Sub

  ''' <summary>
  ''' Only the picture of the checked mode is visible, so clicking it steps to the next mode: Name
  ''' from Text, then Text from Name, then None, then back.
  ''' </summary>
  Private Sub picAutoFillName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picAutoFillName.Click
    On Error Resume Next
    rdbAutoFillText.Checked = True
    rdbAutoFillText.Focus()
  End Sub

  Private Sub picAutoFillText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picAutoFillText.Click
    On Error Resume Next
    rdbNoAutoFill.Checked = True
    rdbNoAutoFill.Focus()
  End Sub

  Private Sub picNoFill_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picNoFill.Click
    On Error Resume Next
    rdbAutoFillName.Checked = True
    rdbAutoFillName.Focus()
  End Sub

  Private Sub SetPicturesStatus(ByVal bOne As Boolean, ByVal bTwo As Boolean, ByVal bThree As Boolean)
    
    ' Make the AutoFillName Picture visible if bOne = True and invisible otherwise
    ' ------------------------------------------------------------------------------------
    Me.picAutoFillName.Visible = bOne
    ' ------------------------------------------------------------------------------------
    ' Make the picAutoFillText Picture visible if bTwo = True and invisible otherwise
    ' ------------------------------------------------------------------------------------
    Me.picAutoFillText.Visible = bTwo
    ' ------------------------------------------------------------------------------------
    ' Make the picNoFill Picture visible if bThree = True and invisible otherwise
    ' ------------------------------------------------------------------------------------
    Me.picNoFill.Visible = bThree
    ' ------------------------------------------------------------------------------------
  End Sub

  Private Sub rdbAutoFillName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rdbAutoFillName.Click
    ' Display only the picAutoFillName picture since rbdAutoFillName is being clicked.
    SetPicturesStatus(True, False, False)
  End Sub

  Private Sub rdbAutoFillText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rdbAutoFillText.Click
    ' Display  only the picAutoFillText picture since rbdAutoFillText is being clicked.
    SetPicturesStatus(False, True, False)
  End Sub

  Private Sub rdbNoAutoFill_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rdbNoAutoFill.Click
    ' Display  only the picNoFill picture since rbdNoAutoFill is being clicked.
    SetPicturesStatus(False, False, True)
  End Sub

  Private Sub NewControlSpyForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
    Dim iLeft As Integer
    On Error Resume Next
    ' txtName is anchored left and right, so its centre moves when the form is resized. Only Left
    ' is recomputed because the pictures are anchored to the top.
    iLeft = CInt(Me.txtName.Left + (Me.txtName.Width / 2) - 6)
    Me.SuspendLayout()
    Me.picAutoFillName.Left = iLeft
    Me.picAutoFillText.Left = iLeft
    Me.picNoFill.Left = iLeft
    Me.ResumeLayout(True)
  End Sub

  Private Sub rdbAutoFillName_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles rdbAutoFillName.Enter
    lblHint.Text = sHintrdbAutoFillName
  End Sub

  Private Sub rdbAutoFillText_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles rdbAutoFillText.Enter
    lblHint.Text = sHintrdbAutoFillText
  End Sub

  Private Sub rdbNoAutoFill_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles rdbNoAutoFill.Enter
    lblHint.Text = sHintrdbNoAutoFill
  End Sub

  Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
    Try
      Me.m_oSupport.htmlhelp.ShowTopic("htm\DesignerTools_ChangeNameAndTextProperties.htm")
    Catch ex As Exception
      Utils.ExceptionMessage("Exception while looking for help.", ex)
    End Try
  End Sub

  Private Sub btnHelp_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Enter
    lblHint.Text = sHintbtnHelp
  End Sub

  Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnStandards.Enter
    lblHint.Text = sHintbtnStandards
  End Sub

  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    On Error Resume Next
    Dim iLeft As Integer
    Dim iTop As Integer
    MyBase.OnLoad(e)
    ' Places the mode pictures centred under txtName. With the designer sizes, iLeft = 92 + 303 /
    ' 2 - 6 = 237.5, which CInt rounds to 238, and iTop = 7 + 21 - 2 = 26.
    iLeft = CInt(Me.txtName.Left + (Me.txtName.Width / 2) - 6)
    iTop = CInt((Me.txtName.Top + Me.txtName.Height) - 2)
    Me.SuspendLayout()
    Me.picAutoFillName.Left = iLeft
    Me.picAutoFillText.Left = iLeft
    Me.picNoFill.Left = iLeft
    Me.picAutoFillName.Top = iTop
    Me.picAutoFillText.Top = iTop
    Me.picNoFill.Top = iTop
    Me.ResumeLayout(True)
    ' ---------  Get this form's size and position  ------
    m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
    Me.AutoScaleMode = AutoScaleMode.None
    m_oFormRestore.GetPosition(Me)
    ' ----------------------------------------------------
    SetHintVariables()
    ClearDescription(-1, -1)
  End Sub


  ' ###############################################################################
  ' ######################## Dynamic Help Code variables  #########################
  ' ###############################################################################

  ' A timer to manage the delayed hint.
  Private WithEvents oTmrDelayedHint As Timers.Timer

  ' String to be displayed.
  Private sDelayedHint As String

  ' Hint message variables for each control in this form
  Dim sHinttxtWords, _
      sHinttxtName, _
      sHintbtnSyncName, _
      sHintbtnSyncText, _
      sHinttxtText, _
      sHintchkUseOnlyTextFirstWords, _
      sHintchkConvertCarriageReturnsIntoUnderscores, _
      sHintbtnOK, _
      sHintbtnApply, _
      sHintbtnCancel, _
      sHintrdbAutoFillName, _
      sHintrdbAutoFillText, _
      sHintrdbNoAutoFill, _
      sHintbtnHelp, _
      sHintbtnStandards As String

  ' Auxilary variables to XY-position
  Dim u, v As Integer

  ' ###############################################################################
  ' ==================  New Code for System Wide Dynamic Help  ==================
  ' ###############################################################################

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

  ' ---------------- Controls variables ----------------------
#Region " ------------------- Controls variables  ------------------- "

  Private Sub txtWords_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtWords.MouseMove
    SetDelayedHint(e.X, e.Y, sHinttxtWords)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub txtName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtName.MouseMove
    SetDelayedHint(e.X, e.Y, sHinttxtName)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub btnSyncName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSyncName.MouseMove
    SetDelayedHint(e.X, e.Y, sHintbtnSyncName)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub btnSyncText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSyncText.MouseMove
    SetDelayedHint(e.X, e.Y, sHintbtnSyncText)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub txtText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtText.MouseMove
    SetDelayedHint(e.X, e.Y, sHinttxtText)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub chkUseOnlyTextFirstWords_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkUseOnlyTextFirstWords.MouseMove
    SetDelayedHint(e.X, e.Y, sHintchkUseOnlyTextFirstWords)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub chkConvertCarriageReturnsIntoUnderscores_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkConvertCarriageReturnsIntoUnderscores.MouseMove
    SetDelayedHint(e.X, e.Y, sHintchkConvertCarriageReturnsIntoUnderscores)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub btnOK_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseMove
    SetDelayedHint(e.X, e.Y, sHintbtnOK)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub btnApply_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnApply.MouseMove
    SetDelayedHint(e.X, e.Y, sHintbtnApply)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub btnCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
    SetDelayedHint(e.X, e.Y, sHintbtnCancel)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub rdbAutoFillName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbAutoFillName.MouseMove
    SetDelayedHint(e.X, e.Y, sHintrdbAutoFillName)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub rdbAutoFillText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbAutoFillText.MouseMove
    SetDelayedHint(e.X, e.Y, sHintrdbAutoFillText)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub rdbNoAutoFill_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbNoAutoFill.MouseMove
    SetDelayedHint(e.X, e.Y, sHintrdbNoAutoFill)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub btnHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnHelp.MouseMove
    SetDelayedHint(e.X, e.Y, sHintbtnHelp)
  End Sub
  '--------------------------------------------------------------------------------------------------
  Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
    SetDelayedHint(e.X, e.Y, sHintbtnStandards)
  End Sub
  '--------------------------------------------------------------------------------------------------

#End Region

  ' ###############################################################################
  ' ==================  New Code for System Wide Dynamic Help  ==================
  ' ###############################################################################

  ' ============================== Dim's =========================================
#Region " ----------------------------- Dynamic Help Function's ------------------------------ "

  ' Clear Description function
  ' Called from: Current Form: Sub Me_MouseMove and OnLoad
  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
    SetDelayedHint(X, Y)
  End Sub
  '--------------------------------------------------------------------------------------------------

  ' SetDelayedHint function
  ' Called from: Current Form: Sub ClearDescription and MouseMove Events  
  ' Parameters: sHint for the hint to be shown
  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
    ' Restarts the 500 ms timer only when the hint changes, so the label updates once the pointer
    ' has settled. VB compares Nothing and "" as equal here, so an empty hint while sDelayedHint
    ' is still Nothing does not start the timer.
    If ShowDescription(X, Y) Then
      If sHint <> sDelayedHint Then
        sDelayedHint = sHint
        If oTmrDelayedHint Is Nothing Then
          ' Initialize the timer object.
          oTmrDelayedHint = New System.Timers.Timer
          ' Set the interval to 500 milliseconds.
          oTmrDelayedHint.Interval = 500.0#
          ' Raise Elapsed on the form's UI thread.
          oTmrDelayedHint.SynchronizingObject = Me
        End If
        ' Stop the timer if it is armed.
        oTmrDelayedHint.Stop()
        ' Start the timer.
        oTmrDelayedHint.Start()
      End If
    End If
  End Sub
  '--------------------------------------------------------------------------------------------------

  ' Sub oTmrDelayedHint_Elapsed: display hint at the lblHint label
  ' Called from When the time elapsed gets to 0.5 sec. or more
  Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
    On Error Resume Next
    ' Stopped on the first Elapsed, so the timer acts as a one-shot for each hint.
    oTmrDelayedHint.Stop()
    If sDelayedHint.Length > 0 Then lblHint.Text = sDelayedHint Else lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
  End Sub
  '--------------------------------------------------------------------------------------------------

  ' ShowDescription function
  ' Called from: SetDelayedHint function
  Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
    ' -1, -1 always passes. Any other point is ignored when it repeats the last recorded
    ' coordinates, so a MouseMove at the same spot does not restart the timer.
    If X = -1 And Y = -1 Then ShowDescription = True : Exit Function
    If u = X And v = Y Then ShowDescription = False : Exit Function
    u = X : v = Y
    ShowDescription = True
  End Function
  '--------------------------------------------------------------------------------------------------

  ' Clear descriptions when mouse moves over other areas of the form
  Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    ClearDescription(e.X, e.Y)
  End Sub
  '--------------------------------------------------------------------------------------------------

#End Region

End Class
