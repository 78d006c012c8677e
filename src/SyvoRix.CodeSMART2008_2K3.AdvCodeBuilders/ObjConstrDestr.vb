' Shows a modal dialog for choosing constructor, finalizer and Dispose stubs for the class at the
' caret, then inserts the generated Visual Basic or C# text into the active document. Init must
' run first: it checks the insertion point, rejects enums, modules, structs and interfaces, stores
' the IDE and settings objects, and restores the saved choices into the controls. GenerateCode
' then shows the dialog and, if Insert was pressed, builds the text with one of the nested
' generator classes. It inserts that text just before the end of the type's body inside a single
' undo context. Focus and mouse-move handlers drive a hint label, using a 500 ms timer for mouse
' hints.
Option Explicit On

Imports SolvaRen

Imports System.Environment

Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Globals.Globals_Local

''' <summary>
''' Form class whose state runs one way: Init fills the fields and controls, GenerateCode reads the
''' controls after the modal dialog closes, and OnClosing saves position and settings.
''' </summary>
Friend Class ObjConstrDestr


  ' =======================================
  '  CONSTRUCT/DESTRUCT KNOWLEDGE
  ' =======================================

	Private Const S_CONSTR_SUMMARY As String = _
			"TODO: Describe this constructor here"

	''' <summary>
	''' Summary text for the generated finalizer in both languages. When XML comments are off it is
	''' still emitted, as a plain comment.
	''' </summary>
	Private Const S_DESTR_SUMMARY As String = _
			"This method will be automatically called by the .NET garbage" & vbNewLine & _
			"collector *sometime*"

	Private Const S_ADD_DESTRCODE As String = _
			"Add object (undeterministic) destruction code here"

	Private Const S_ADD_DISPOSECODE As String = _
			"Add object disposal code here"

	''' <summary>
	''' Body placeholder for every generated constructor; the same text is repeated once per
	''' constructor.
	''' </summary>
	Private Const S_ADD_INITCODE As String = _
			"If appropriate, add custom parameters to this constructor and" & vbNewLine & _
      "then add here the corresponding extra fields initialization code"

	''' <summary>
	''' Used as the XML remarks for Dispose, or as its only plain comment when XML comments are off.
	''' </summary>
	Private Const S_DISPOSE_REMARKS As String = _
			"This method will *not* be called automatically. You will have" & vbNewLine & _
			"to place an explicit call to it (either directly or through" & vbNewLine & _
			"IDisposable) in your code when you want to execute the cleanup" & vbNewLine & _
			"it performs."

  '  GLOBALS
  ' =======================================
  Private Const S_REG_KEY As String = _
          "AdvancedCodeBuilders\ObjectConstruction"
  ''' <summary>
  ''' IDE automation root; gives the active document in Init and the undo context in GenerateCode.
  ''' </summary>
  Private m_dteMain As EnvDTE.DTE
  Private m_addinMain As EnvDTE.AddIn
  ''' <summary>
  ''' Per-user settings store; it supplies the saved control values and window position, and
  ''' receives them again on close.
  ''' </summary>
  Private m_oAppSettings_HKCU As CAppSettings
  Private m_oAppSettings_HKLM As CAppSettings
  ''' <summary>
  ''' These three are Shared, so every instance sees whatever the most recent Init stored; they are
  ''' only passed on to the standards manager.
  ''' </summary>
  Private Shared m_DBPers As DAO.Database
  Private Shared m_DBTeam As DAO.Database
  Private Shared m_Workspace As DAO.Workspace
  Private m_oFormRestore As FormRestore
  ''' <summary>
  ''' Set by the Insert and Cancel buttons and read after ShowDialog returns; it stays False if the
  ''' dialog is closed any other way.
  ''' </summary>
  Private m_bOK As Boolean
  ''' <summary>
  ''' Only tested for being greater than zero when Insert is clicked.
  ''' </summary>
  Private m_iTimes As Integer
  ''' <summary>
  ''' Passed to CheckInsertionPoint in Init and later used for the caret selection; no other line in
  ''' this class assigns it.
  ''' </summary>
  Private m_TextDoc As EnvDTE.TextDocument
  ''' <summary>
  ''' Target type, stored only after it passes the kind check in Init.
  ''' </summary>
  Private m_CodeType As EnvDTE.CodeType
  ''' <summary>
  ''' Set by GenerateCode before the dialog is shown, and used to choose the insertion branch.
  ''' </summary>
  Private m_eLanguageType As ELanguageType
  ''' <summary>
  ''' Created in the constructor so that it exists before Init calls InitHtmlHelp on it.
  ''' </summary>
  Private m_oSupp As CSuppGlobal


  ''' <summary>
  ''' Created lazily by SetDelayedHint; WithEvents lets oTmrDelayedHint_Elapsed handle its ticks.
  ''' </summary>
  Private WithEvents oTmrDelayedHint As System.Timers.Timer

  ''' <summary>
  ''' Leaves the form empty of context; Init must be called before GenerateCode.
  ''' </summary>
  Public Sub New()
    MyBase.New()

     m_oSupp = New CSuppGlobal

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
  End Sub

  ''' <summary>
  ''' Returns False, leaving m_CodeType unset, when the caret is not at a usable point or the type
  ''' kind is rejected. Returns True once the window position and control values have been restored.
  ''' </summary>
  Public Function Init(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, _
          ByVal AppSettingsObject_HKCU As CAppSettings, _
          ByVal AppSettingsObject_HKLM As CAppSettings, _
          ByVal oDBPers As DAO.Database, ByVal oDBTeam As DAO.Database, _
          ByVal oWorkspace As DAO.Workspace, ByVal iTimes As Integer) As Boolean
    Dim CodeNamespace As EnvDTE.CodeNamespace
    Dim CodeType As EnvDTE.CodeType

    m_iTimes = iTimes
    m_dteMain = DteObject
    m_addinMain = AddinObject
    m_oAppSettings_HKCU = AppSettingsObject_HKCU
    m_oAppSettings_HKLM = AppSettingsObject_HKLM
    m_DBPers = oDBPers
    m_DBTeam = oDBTeam
    m_Workspace = oWorkspace
    ' Prepares the help object that cmdHelp_Click uses later.
    m_oSupp.InitHtmlHelp()

    ' Fills CodeType and CodeNamespace for the code element at the caret; if the check fails, Init
    ' stops before touching any form state.
    If Not CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, CodeType, CodeNamespace, True, True, False) Then Return False

    ' Only the four kinds listed are refused; any other kind falls through and is accepted.
    Select Case CodeType.Kind
      Case EnvDTE.vsCMElement.vsCMElementEnum, EnvDTE.vsCMElement.vsCMElementModule, _
           EnvDTE.vsCMElement.vsCMElementStruct, EnvDTE.vsCMElement.vsCMElementInterface
        MsgBox("Cannot insert the requested code here. Not a valid insertion location.", _
               MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "CodeSMART")
        Return False
    End Select

    m_CodeType = CodeType

    'Restore window position
    m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
    ' Window position is restored before the controls, so layout is settled before the values
    ' change.
    m_oFormRestore.GetPosition(Me)

    ' Each value is read with 1 as the last argument and converted with CBool, so a stored 1
    ' checks a box and 0 clears it.
    With m_oAppSettings_HKCU
      'Restore control values
      ckbConstructor.Checked = CBool(.GetSetting(S_REG_KEY, "AddConstructors", 1))
      ' Assigning a value outside the control's Minimum and Maximum throws, as does a stored text
      ' that is not a number; both fall back to one constructor.
      Try
        dmnNumber.Value = CDec(.GetSetting(S_REG_KEY, "NoOfConstructors", 1))
      Catch ex As Exception
        dmnNumber.Value = 1
      End Try
      ckbBase.Checked = CBool(.GetSetting(S_REG_KEY, "CallBaseTypeConstructor", 1))
      ckbFinalize.Checked = CBool(.GetSetting(S_REG_KEY, "Finalize", 1))
      ckbDispose.Checked = CBool(.GetSetting(S_REG_KEY, "Dispose", 1))
      chkGenerateComments.Checked = CBool(.GetSetting(S_REG_KEY, "GenerateXMLComments", 1))
      chkEncloseTheInsertedTextInARegion.Checked = CBool(.GetSetting(S_REG_KEY, "EncloseInRegion", 1))
    End With

    Return True
  End Function

  ''' <summary>
  ''' Shows the dialog and, on confirmation, inserts code for the type chosen in Init;
  ''' eeLanguageType picks the generator, the region caption and the insertion branch.
  ''' </summary>
  Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)
    Dim sGenCode As String = ""
    Dim ep As EnvDTE.EditPoint
    Dim epAux As EnvDTE.EditPoint
    Dim iLine As Integer
    Dim GVBCode As CGenerateVBCode
    Dim GCSCode As CGenerateCSCode
    Dim tsSelection As EnvDTE.TextSelection

    m_eLanguageType = eeLanguageType

    ' Brings the Insert button in line with the values Init restored, before the user sees the
    ' dialog.
    UpdateInsert()

    ' The caption follows the region syntax of the target language; for eltOther it keeps its
    ' designer text.
    Select Case eeLanguageType
      Case ELanguageType.eltVBasic
        chkEncloseTheInsertedTextInARegion.Text = _
            "&Enclose generated code between #Region / #End Region"
      Case ELanguageType.eltCSharp
        chkEncloseTheInsertedTextInARegion.Text = _
            "&Enclose generated code between #region / #endregion"
    End Select

    ' Blocks until a button or the window close ends the dialog; OnClosing saves settings on every
    ' path.
    Me.ShowDialog()

    ' Cancel, or closing the window, leaves m_bOK False, so nothing is generated or inserted.
    If Not m_bOK Then Exit Sub

    ' Writes the choices again here; OnClosing has already saved them when the dialog closed.
    SaveControlsStatus()

    ' With constructors on, a count of 2 and finalize on, the text holds two parameterless
    ' constructors followed by one finalizer, in that fixed order.
    Select Case eeLanguageType
      Case ELanguageType.eltVBasic
        GVBCode = New CGenerateVBCode(ckbConstructor.Checked, ckbBase.Checked, _
                                      CInt(dmnNumber.Value), _
                                      ckbFinalize.Checked, ckbDispose.Checked)
        sGenCode = (GVBCode.GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                                    chkGenerateComments.Checked))
      Case ELanguageType.eltCSharp
        ' C# needs the type name for constructor and finalizer names, plus the indentation for the
        ' region lines.
        GCSCode = New CGenerateCSCode(m_CodeType.Name, ckbConstructor.Checked, ckbBase.Checked, _
                                      CInt(dmnNumber.Value), _
                                      ckbFinalize.Checked, ckbDispose.Checked, GetCSIndent(m_CodeType, Nothing))
        sGenCode = (GCSCode.GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                                    chkGenerateComments.Checked))
      ' No generator runs for eltOther, so the text stays empty.
      Case ELanguageType.eltOther
        sGenCode = ""
    End Select

    Try

      ' Groups the interface edit and the insertion into one undo step; the Finally block closes
      ' it even when an insertion throws.
      m_dteMain.UndoContext.Open("Implement object construction and destruction for: " & _
                                 m_CodeType.Name, False)

      Select Case m_eLanguageType

        Case ELanguageType.eltCSharp

          'Add inherited interfaces, if appropriate
          If _
              ckbDispose.Checked AndAlso _
              Not TypeHasInterface(m_CodeType, "IDisposable", True, False) Then
            ' The C# "public void Dispose()" stub needs IDisposable in the base list. The cast
            ' assumes a class, which is why Init rejects enums, modules, structs and interfaces.
            AddInterfaceCS(CType(m_CodeType, EnvDTE.CodeClass), "IDisposable")
          End If

          ' The body end point is on the line that closes the type, so inserting at the start of
          ' that line places the text just before the closing brace.
          epAux = m_CodeType.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint
          iLine = epAux.Line
          ' ep starts where epAux is; Insert advances ep past the new text, so epAux and ep then
          ' bracket the inserted block.
          ep = epAux.CreateEditPoint()
          ep.StartOfLine()
          ep.Insert(sGenCode)

        Case ELanguageType.eltVBasic

          'Add inherited interfaces, if appropriate
          If _
              ckbDispose.Checked AndAlso _
              Not TypeHasInterface(m_CodeType, "IDisposable", True, False) Then
            ' Adds the Implements line at the start of the body's first line. This happens before
            ' the end point is read below, so the end line already accounts for the extra line.
            epAux = m_CodeType.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint
            epAux.StartOfLine()
            epAux.Insert("Implements System.IDisposable" & vbNewLine)
          End If

          ' Same placement as in the C# branch: inserting at the start of the closing line puts
          ' the text just inside the type.
          epAux = m_CodeType.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint
          iLine = epAux.Line
          ep = epAux.CreateEditPoint()
          ep.StartOfLine()
          ep.Insert(sGenCode)

        Case ELanguageType.eltOther

      End Select

      'Position the cursor at the beginning of inserted text
      epAux.MoveToLineAndOffset(iLine, 1)
      ' Reformats the range from the first inserted line (epAux) to the end of the insertion (ep),
      ' so the editor indents the unindented generated lines.
      epAux.SmartFormat(ep)
      ' Moves the caret to the first inserted line and scrolls it to the centre of the pane.
      tsSelection = m_TextDoc.Selection()
      tsSelection.MoveToLineAndOffset(iLine, 1)
      tsSelection.ActivePoint.TryToShow(EnvDTE.vsPaneShowHow.vsPaneShowCentered)

    Catch ex As Exception
      ' Failures are reported to the user and not rethrown; the undo context is still closed in
      ' Finally.
      Utils.ExceptionMessage("Exception while inserting the generated code.", ex)
    Finally
      m_dteMain.UndoContext.Close()
    End Try

  End Sub

  ''' <summary>
  ''' The base-call option and the count only matter when constructors are generated, so they are
  ''' enabled with that box.
  ''' </summary>
  Private Sub ckbConstructor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbConstructor.CheckedChanged
    ckbBase.Enabled = ckbConstructor.Checked
    lblNumber.Enabled = ckbConstructor.Checked
    dmnNumber.Enabled = ckbConstructor.Checked
    UpdateInsert()
  End Sub

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    m_bOK = False
    Me.Close()
  End Sub

  ''' <summary>
  ''' The warning text appears whenever m_iTimes is above zero, but it does not stop the insertion;
  ''' m_bOK is still set.
  ''' </summary>
  Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
    Dim oSupp As New SolvaRen.CSuppGlobal
    If (m_iTimes > 0) Then
      oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
    End If

    m_bOK = True
    Me.Close()
  End Sub

  ''' <summary>
  ''' And binds tighter than Or: Insert is enabled when constructors are on with a non-zero count,
  ''' or finalize is on, or dispose is on. Example: constructors on with count 0 and the other two
  ''' off disables it; finalize on alone enables it.
  ''' </summary>
  Private Sub UpdateInsert()
    cmdInsert.Enabled = _
        ckbConstructor.Checked And (dmnNumber.Value <> 0) Or _
        ckbFinalize.Checked Or _
        ckbDispose.Checked
  End Sub

  Private Sub ckbFinalize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbFinalize.CheckedChanged
    UpdateInsert()
  End Sub

  Private Sub ckbDispose_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbDispose.CheckedChanged
    UpdateInsert()
  End Sub

  Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    Try
      m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_ObjConstruction.htm")
    Catch ex As Exception
      Utils.ExceptionMessage("Exception while looking for help.", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Focus shows the hint at once, without the timer delay.
  ''' </summary>
  Private Sub dmnNumber_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dmnNumber.Enter
    lblHint.Text = sHintdmnNumber
    On Error Resume Next
    ' Selects the whole number so typing replaces it; On Error Resume Next lets an error here pass
    ' without stopping the handler.
    dmnNumber.Select(0, dmnNumber.Text.Length)
  End Sub

  ''' <summary>
  ''' Booleans are stored as 1 and 0 to match the CBool reads in Init; the count is stored as the
  ''' control's Decimal value.
  ''' </summary>
  Private Sub SaveControlsStatus()
    With m_oAppSettings_HKCU
      .SaveSetting(S_REG_KEY, "AddConstructors", IIf(ckbConstructor.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "NoOfConstructors", dmnNumber.Value)
      .SaveSetting(S_REG_KEY, "CallBaseTypeConstructor", IIf(ckbBase.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "Finalize", IIf(ckbFinalize.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "Dispose", IIf(ckbDispose.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
    End With
  End Sub

  ''' <summary>
  ''' The hint strings must be filled before any handler shows them. Errors here are ignored so the
  ''' form still loads.
  ''' </summary>
  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    On Error Resume Next
    MyBase.OnLoad(e)
    SetHintVariables()
    ClearDescription(-1, -1)
  End Sub

  ''' <summary>
  ''' Stops the hint timer first so no tick reaches a closing form, then saves position and
  ''' settings. Each step is wrapped so closing continues even if a save fails.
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

    'Save control states
    If Not m_oAppSettings_HKCU Is Nothing Then
      ' This block also writes GenerateXMLComments, which SaveControlsStatus does not, so that
      ' choice is kept through this path.
      With m_oAppSettings_HKCU
        Try
          .SaveSetting(S_REG_KEY, "AddConstructors", IIf(ckbConstructor.Checked, 1, 0))
          .SaveSetting(S_REG_KEY, "NoOfConstructors", dmnNumber.Value)
          .SaveSetting(S_REG_KEY, "CallBaseTypeConstructor", IIf(ckbBase.Checked, 1, 0))
          .SaveSetting(S_REG_KEY, "Finalize", IIf(ckbFinalize.Checked, 1, 0))
          .SaveSetting(S_REG_KEY, "Dispose", IIf(ckbDispose.Checked, 1, 0))
          .SaveSetting(S_REG_KEY, "GenerateXMLComments", IIf(chkGenerateComments.Checked, 1, 0))
          .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
        Catch
        End Try
      End With
    End If

    ' Any exception from the base closing logic is swallowed as well.
    Try
      MyBase.OnClosing(e)
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Focus handlers like this one set the label directly, while mouse movement goes through
  ''' SetDelayedHint.
  ''' </summary>
  Private Sub ckbConstructor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbConstructor.Enter
    lblHint.Text = sHintckbConstructor
  End Sub

  Private Sub ckbFinalize_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbFinalize.Enter
    lblHint.Text = sHintckbFinalize
  End Sub

  Private Sub ckbDispose_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbDispose.Enter
    lblHint.Text = sHintckbDispose
  End Sub

  Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
    lblHint.Text = sHintchkGenerateComments
  End Sub

  Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
    lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
  End Sub

  Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
    lblHint.Text = sHintcmdHelp
  End Sub

  Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
    lblHint.Text = sHintcmdCancel
  End Sub

  Private Sub cmdInsert_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
    lblHint.Text = sHintcmdInsert
  End Sub

  Private Sub ckbBase_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbBase.Enter
    lblHint.Text = sHintckbBase
  End Sub

  ''' <summary>
  ''' Opens the standards manager with the same context Init received. Errors are reported, and the
  ''' dialog stays open.
  ''' </summary>
  Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click
    Try
      Dim nsm As New Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_DBPers, m_DBTeam, m_Workspace)
      nsm.ShowManager()
      nsm = Nothing
    Catch ex As Exception
      Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
    End Try
  End Sub

  Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
    lblHint.Text = sHintbtnStandards
  End Sub

  ''' <summary>
  ''' Hint waiting for the timer tick; comparing new hints with it avoids restarting the countdown
  ''' for the same hint.
  ''' </summary>
  Private sDelayedHint As String
  Private sHintdmnNumber As String
  Private sHintckbConstructor As String
  Private sHintckbFinalize As String
  Private sHintckbDispose As String
  Private sHintchkGenerateComments As String
  Private sHintchkEncloseTheInsertedTextInARegion As String
  Private sHintcmdHelp As String
  Private sHintcmdCancel As String
  Private sHintcmdInsert As String
  Private sHintckbBase As String
  Private sHintbtnStandards As String
  ''' <summary>
  ''' Fills each hint shown by the focus and mouse handlers; OnLoad calls it before any hint can be
  ''' needed.
  ''' </summary>
  Private Sub SetHintVariables()
    sHintdmnNumber = "Enter here the number of basic constructor methods that you want to provide for the active type."
    sHintckbConstructor = "Check this option if you want to provide basic constructor methods for the active type."
    sHintckbFinalize = "Check this option if you want the active type to implement the 'Finalize' method."
    sHintckbDispose = "Check this option if you want the active type to implement the 'Dispose' method."
    sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
    sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
    sHintcmdHelp = "Click to open this subsystem's online documentation."
    sHintcmdCancel = "Click to cancel changes and close this dialog."
    sHintcmdInsert = "Click to close this dialog and insert the generated code into the active document window."
    sHintckbBase = "Check this option if you want each constructor to call the corresponding base type constructor."
    sHintbtnStandards = "Click to review the current naming standards used when generating the code."
  End Sub

  ''' <summary>
  ''' Mouse-move handlers like this one request their control's hint with a delay, instead of
  ''' setting the label at once.
  ''' </summary>
  Private Sub dmnNumber_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dmnNumber.MouseMove
    SetDelayedHint(e.X, e.Y, sHintdmnNumber)
  End Sub

  Private Sub ckbConstructor_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbConstructor.MouseMove
    SetDelayedHint(e.X, e.Y, sHintckbConstructor)
  End Sub

  Private Sub ckbFinalize_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbFinalize.MouseMove
    SetDelayedHint(e.X, e.Y, sHintckbFinalize)
  End Sub

  Private Sub ckbDispose_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbDispose.MouseMove
    SetDelayedHint(e.X, e.Y, sHintckbDispose)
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

  Private Sub ckbBase_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbBase.MouseMove
    SetDelayedHint(e.X, e.Y, sHintckbBase)
  End Sub

  Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
    SetDelayedHint(e.X, e.Y, sHintbtnStandards)
  End Sub

  ''' <summary>
  ''' An empty hint makes the timer tick show the default prompt.
  ''' </summary>
  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
    SetDelayedHint(X, Y, "")
  End Sub

  ''' <summary>
  ''' The timer restarts only when both the pointer position and the hint text have changed.
  ''' Example: moving from a checkbox onto the form background schedules the default prompt 500 ms
  ''' later, and entering another control first restarts the countdown with that control's hint.
  ''' </summary>
  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
    If Not ShowDescription(X, Y) Then Exit Sub

    If sHint <> sDelayedHint Then
      sDelayedHint = sHint
      If oTmrDelayedHint Is Nothing Then
        oTmrDelayedHint = New System.Timers.Timer
        oTmrDelayedHint.Interval = 500 'Miliseconds
        ' Makes Elapsed run on the form's UI thread, so the tick handler can set lblHint.
        oTmrDelayedHint.SynchronizingObject = Me
      End If
      ' Stop then Start resets the 500 ms countdown instead of letting an earlier one finish.
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Start()
    End If
  End Sub

  ''' <summary>
  ''' Stops the timer so each scheduled hint is shown once; errors are ignored so a late tick cannot
  ''' raise one.
  ''' </summary>
  Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
    On Error Resume Next
    oTmrDelayedHint.Stop()

    If sDelayedHint.Length > 0 Then
      lblHint.Text = sDelayedHint
    Else
      lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
    End If
  End Sub

  ''' <summary>
  ''' Last pointer position seen. Positions come from whichever control raised MouseMove, and are
  ''' compared without regard to which control that was.
  ''' </summary>
  Private m_iLastX As Integer
  Private m_iLastY As Integer
  ''' <summary>
  ''' Returns True for the pair -1, -1 without recording it. It returns False for a repeat of the
  ''' last position, and otherwise records the new position and returns True.
  ''' </summary>
  Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
    If X = -1 And Y = -1 Then
      Return True
    ElseIf m_iLastX = X And m_iLastY = Y Then
      Return False
    Else
      m_iLastX = X
      m_iLastY = Y
      Return True
    End If
  End Function

  ''' <summary>
  ''' Pointing at the form background, outside any control, schedules the default prompt.
  ''' </summary>
  Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
    ClearDescription(e.X, e.Y)
  End Sub

  ''' <summary>
  ''' Builds Visual Basic member text from the options given to its constructor; the editor's
  ''' SmartFormat adds the indentation after insertion.
  ''' </summary>
  Private Class CGenerateVBCode
    Private bConstructor As Boolean
    Private bBase As Boolean
    Private iNumber As Integer
    Private bFinalize As Boolean
    Private bDispose As Boolean


    Public Sub New(ByVal bbConstructor As Boolean, ByVal bbBase As Boolean, _
                   ByVal iiNumber As Integer, ByVal bbFinalize As Boolean, _
                   ByVal bbDispose As Boolean)
      bConstructor = bbConstructor
      bBase = bbBase
      iNumber = iiNumber
      bFinalize = bbFinalize
      bDispose = bbDispose
    End Sub

    ''' <summary>
    ''' Joins constructors, finalizer and Dispose in that order, optionally wraps them in a region,
    ''' then appends one NewLine (Environment.NewLine, through the Imports).
    ''' </summary>
    Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String
      Dim sCode As String

      sCode = GetConstructorCode(GenerateXmlComments) & _
          GetFinalizeCode(GenerateXmlComments) & _
          GetDisposeCode(GenerateXmlComments)

      If EncloseInRegion Then
        sCode = ApplyRegion(sCode, "Object construction/destruction", ELanguageType.eltVBasic, "")
      End If

      ' The trailing line break keeps the type's closing line on its own line after insertion.
      sCode &= NewLine

      Return sCode
    End Function

    ''' <summary>
    ''' Emits iNumber copies of the same parameterless constructor; a count of 0 or less leaves the
    ''' text empty. With bBase on, each body starts with MyBase.New(), surrounded by blank lines.
    ''' </summary>
    Private Function GetConstructorCode(ByVal GenerateXmlComments As Boolean) As String
      Dim sCode As String
      Dim i As Integer

      sCode = ""
      If (bConstructor) Then
        sCode = ""
        For i = 1 To iNumber
          sCode &= NewLine & _
            IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_SUMMARY, "", True), "") & _
                  "Public Sub New()" & _
            NewLine & IIf(bBase, NewLine & "MyBase.New()" & NewLine, "") & NewLine & _
                  Utils.GetStdComment("TODO: " & S_ADD_INITCODE, True) & _
            NewLine & "End Sub" & NewLine
        Next
      End If
      Return sCode
    End Function

    ''' <summary>
    ''' Unlike the constructors, the finalizer always carries its summary: as XML, or as a plain
    ''' comment when XML is off.
    ''' </summary>
    Private Function GetFinalizeCode(ByVal GenerateXmlComments As Boolean) As String
      Dim sCode As String

      sCode = ""
      If bFinalize Then
        sCode = _
          NewLine & _
        IIf(GenerateXmlComments, _
            Utils.GetXmlComment(S_DESTR_SUMMARY, "", True), _
            Utils.GetStdComment(S_DESTR_SUMMARY, True)) & _
          "Protected Overrides Sub Finalize()" & NewLine & NewLine & _
          Utils.GetStdComment("TODO: " & S_ADD_DESTRCODE, True) & _
          NewLine & "End Sub" & NewLine
      End If
      Return sCode
    End Function

    ''' <summary>
    ''' SuppressFinalize is emitted only when a finalizer is also generated. The last argument to
    ''' the comment helpers is True throughout this class and False throughout the C# one.
    ''' </summary>
    Private Function GetDisposeCode(ByVal GenerateXmlComments As Boolean) As String
      Dim sCode As String

      sCode = ""
      If bDispose Then
        sCode = _
          NewLine & _
        IIf(GenerateXmlComments, _
            Utils.GetXmlComment("Inherited from IDisposable", S_DISPOSE_REMARKS, True), _
            Utils.GetStdComment(S_DISPOSE_REMARKS, True)) & _
          "Public Sub Dispose() _" & NewLine & _
          "       Implements IDisposable.Dispose" & NewLine & NewLine & _
          IIf(bFinalize, "System.GC.SuppressFinalize(Me)" & NewLine & NewLine, "") & _
          Utils.GetStdComment("TODO: " & S_ADD_DISPOSECODE, True) & _
          NewLine & "End Sub" & NewLine

      End If
      Return sCode
    End Function
  End Class

  ''' <summary>
  ''' Builds C# member text; unlike the Visual Basic generator it needs the class name for member
  ''' names and an indent string for the region lines.
  ''' </summary>
  Private Class CGenerateCSCode
    Private sClassName As String = ""
    Private bConstructor As Boolean
    Private bBase As Boolean
    Private iNumber As Integer
    Private bFinalize As Boolean
    Private bDispose As Boolean
    Private sCSIndent As String = ""

    Public Sub New(ByVal ClassName As String, ByVal bbConstructor As Boolean, ByVal bbBase As Boolean, _
                   ByVal iiNumber As Integer, ByVal bbFinalize As Boolean, _
                   ByVal bbDispose As Boolean, ByVal CSIndent As String)

      sClassName = ClassName
      bConstructor = bbConstructor
      bBase = bbBase
      iNumber = iiNumber
      bFinalize = bbFinalize
      bDispose = bbDispose
      sCSIndent = CSIndent
    End Sub

    ''' <summary>
    ''' Same order and trailing NewLine as the Visual Basic version, but passes sCSIndent to
    ''' ApplyRegion.
    ''' </summary>
    Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String
      Dim sCode As String

      sCode = GetConstructorCode(GenerateXmlComments) & _
          GetFinalizeCode(GenerateXmlComments) & _
          GetDisposeCode(GenerateXmlComments)

      If EncloseInRegion Then
        sCode = ApplyRegion(sCode, "Object construction/destruction", ELanguageType.eltCSharp, sCSIndent)
      End If

      sCode &= NewLine

      Return sCode
    End Function

    ''' <summary>
    ''' Each copy is named after the class. With bBase on, " : base()" is added to the signature, so
    ''' for a class Foo the line is "public Foo() : base()".
    ''' </summary>
    Private Function GetConstructorCode(ByVal GenerateXmlComments As Boolean) As String
      Dim sCode As String
      Dim i As Integer

      sCode = ""
      If bConstructor Then
        sCode = ""
        For i = 1 To iNumber
          sCode &= NewLine & _
            IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_SUMMARY, "", False), "") & _
              "public " & sClassName & "()" & _
            IIf(bBase, " : base()", "") & _
            NewLine & "{" & NewLine & Utils.GetStdComment("TODO: " & S_ADD_INITCODE, False) & _
            "}" & NewLine
        Next
      End If
      Return sCode
    End Function

    ''' <summary>
    ''' The finalizer is written with destructor syntax, "~" plus the class name. For a class Foo it
    ''' is "~Foo()".
    ''' </summary>
    Private Function GetFinalizeCode(ByVal GenerateXmlComments As Boolean) As String
      Dim sCode As String
      sCode = ""
      If bFinalize Then
        sCode = _
            NewLine & _
            IIf(GenerateXmlComments, _
                Utils.GetXmlComment(S_DESTR_SUMMARY, "", False), _
                Utils.GetStdComment(S_DESTR_SUMMARY, False)) & _
            "~" & sClassName & "()" & _
            NewLine & "{" & NewLine & _
            Utils.GetStdComment("TODO: " & S_ADD_DESTRCODE, False) & _
            NewLine & "}" & NewLine
      End If
      Return sCode
    End Function

    ''' <summary>
    ''' The stub has no interface clause; GenerateCode adds IDisposable to the class's base list
    ''' when it is missing.
    ''' </summary>
    Private Function GetDisposeCode(ByVal GenerateXmlComments As Boolean) As String
      Dim sCode As String

      sCode = ""
      If bDispose Then
        sCode = _
          NewLine & _
        IIf(GenerateXmlComments, _
            Utils.GetXmlComment("Inherited from IDisposable", S_DISPOSE_REMARKS, False), _
            Utils.GetStdComment(S_DISPOSE_REMARKS, False)) & _
          "public void Dispose()" & NewLine & _
          "{" & NewLine & _
          IIf(bFinalize, "System.GC.SuppressFinalize(this);" & NewLine & NewLine, "") & _
          Utils.GetStdComment("TODO: " & S_ADD_DISPOSECODE, False) & _
          "}" & NewLine
      End If
      Return sCode
    End Function
  End Class

End Class
