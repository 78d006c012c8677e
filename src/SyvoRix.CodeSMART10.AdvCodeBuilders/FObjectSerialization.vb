' Implements a modal dialog that adds ISerializable support to the class or structure at the
' editor's caret, for Visual Basic and C# documents. Init checks the location, lists the type's
' non-constant fields and its properties, and records each member's type string in the shared
' m_ReturnType table. GenerateCode then shows the dialog and, if Insert was clicked, saves the
' options and passes the checked names to the nested CGenerateVBCode or CGenerateCSCode builder.
' It inserts the returned text at the end of the type body, formats it and scrolls to it inside
' one undo unit. Init must run before GenerateCode.
Option Strict On
Option Explicit On 
Option Infer Off

Imports Microsoft.VisualBasic
Imports EnvDTE
Imports EnvDTE80
Imports SyvoRix.CodeSMART10.Globals
Imports System.Timers
Imports System.ComponentModel

Partial Friend Class FObjectSerialization

   Public Sub New()
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call

   End Sub

   ''' <summary>
   ''' Caption passed to the comment helpers for the generated deserialization constructor;
   ''' S_SER_XML below plays the same role for GetObjectData. Both are read by the nested builder
   ''' classes.
   ''' </summary>
   Private Const S_DESER_XML As String = "Deserialization constructor"
   Private Const S_SER_XML As String = "Serialization method. Inherited from the ISerializable interface."
   ''' <summary>
   ''' Subkey under the per-user settings object where the four dialog options are kept between
   ''' runs.
   ''' </summary>
   Private Const S_REG_KEY As String = "AdvancedCodeBuilders\ObjectSerialization"
   Private m_dteMain As DTE2
   Private m_addinMain As AddIn
   Private m_oAppSettings_HKCU As DraraRen.CAppSettings
   Private m_oAppSettings_HKLM As DraraRen.CAppSettings
   Private m_oDBServer As DbServer
   Private m_Workspace As DAO.Workspace
   Private m_oFormRestore As FormRestore
   ''' <summary>
   ''' Set by the Insert and Cancel handlers; GenerateCode edits the document only when it is True
   ''' after ShowDialog returns.
   ''' </summary>
   Private m_bOK As Boolean
   Private m_iTimes As Integer
   Private m_eLanguageType As ELanguageType
   Private m_oSupp As New DraraRen.CSuppGlobal
   Private m_TextDoc As TextDocument
   ''' <summary>
   ''' Class or structure chosen by Init; the generated members are appended to the end of its body.
   ''' </summary>
   Private m_CodeType As CodeType
   ''' <summary>
   ''' Maps each listed member name to its type string. It is Shared so the nested builder classes
   ''' can read it through the class name, and Init replaces it on every call, so it reflects only
   ''' the most recently initialized type.
   ''' </summary>
   Private Shared m_ReturnType As Hashtable

   ''' <summary>
   ''' Stores the host objects, checks that the caret is in a usable type, loads the saved options
   ''' and fills the member list. Returns False when CheckInsertionPoint fails or the type is an
   ''' Enum or Module, and the caller should then not go on to GenerateCode.
   ''' </summary>
   Public Function Init(ByVal DteObject As DTE2, ByVal AddinObject As AddIn, ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, _
                        ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, ByVal oDBServer As DbServer, _
                        ByVal oWorkspace As DAO.Workspace, ByVal iTimes As Integer) As Boolean

      Dim cdElement As CodeElement
      Dim cdType As CodeType = Nothing
      Dim ns As CodeNamespace = Nothing

      m_iTimes = iTimes
      m_dteMain = DteObject
      m_addinMain = AddinObject
      m_oAppSettings_HKCU = AppSettingsObject_HKCU
      m_oAppSettings_HKLM = AppSettingsObject_HKLM
      m_oDBServer = oDBServer
      m_Workspace = oWorkspace

      ' Prepares the help object that cmdHelp_Click uses later.
      m_oSupp.InitHtmlHelp()

      ' On success, CheckInsertionPoint supplies the text document and the enclosing type through
      ' its arguments. cdType is read on the next line, so this relies on it being filled whenever
      ' True comes back.
      If (CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, cdType, ns, True, True, False) = False) Then Return False

      ' Enums and Modules are rejected with a message; any other kind becomes the target type.
      Select Case cdType.Kind
         Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementModule
            MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
            Return False
         Case Else
            m_CodeType = cdType
      End Select

      LoadControlsStatus()

      ' A fresh table on each Init, so entries from an earlier type never carry over.
      m_ReturnType = New Hashtable

      For Each cdElement In m_CodeType.Members
         ' Constants are skipped. Each other field is recorded with Add and listed checked unless
         ' it carries System.NonSerializedAttribute. A second Add with the same name would throw,
         ' while properties below use the indexer, which adds or replaces.
         If TypeOf cdElement Is CodeVariable Then
            With DirectCast(cdElement, CodeVariable)
               If (.IsConstant = False) Then
                  m_ReturnType.Add(.Name, .Type.AsString)
                  Dim bOK As Boolean = True

                  For Each Attribute As CodeElement In .Attributes
                     If Attribute.FullName = "System.NonSerializedAttribute" Then
                        bOK = False
                        Exit For
                     End If
                  Next

                  Me.cklbFields.Items.Add(cdElement.Name, bOK)
               End If
            End With
         ElseIf TypeOf cdElement Is CodeProperty Then
            With DirectCast(cdElement, CodeProperty)
               m_ReturnType(.Name) = .Type.AsString

               Dim bOK As Boolean = True

               For Each Attribute As CodeElement In .Attributes
                  If Attribute.FullName = "System.NonSerializedAttribute" Then
                     bOK = False
                     Exit For
                  End If
               Next

               ' A property starts checked only when it has both a getter and a setter, because
               ' the generated code reads it for AddValue and also assigns it in the constructor.
               ' It is still listed, so the user can check it by hand.
               If .Getter Is Nothing Or .Setter Is Nothing Then
                  bOK = False
               End If

               Me.cklbFields.Items.Add(cdElement.Name, bOK)
            End With
         End If
      Next

      ' With no listable members, the list is replaced by a label and every option is disabled.
      ' Insert also stays disabled, because AtLeastOneChecked finds nothing.
      If Me.cklbFields.Items.Count = 0 Then
         Me.cklbFields.Visible = False
         Me.lblTypeHasNoFields.Visible = True
         Me.llbAllOn.Enabled = False
         Me.llbAllOff.Enabled = False
         Me.ckbSerialization.Enabled = False
         Me.ckbDeserialization.Enabled = False
         Me.chkEncloseTheInsertedTextInARegion.Enabled = False
         Me.chkGenerateComments.Enabled = False
      End If
      Return True
   End Function

   ''' <summary>
   ''' Shows the dialog for the type found by Init and, if the user clicks Insert, generates and
   ''' inserts the code. The language picks the builder and the region caption; eltOther still shows
   ''' the dialog but produces no text and no edit points.
   ''' </summary>
   Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)
      m_eLanguageType = eeLanguageType

      ' Sets the starting state before the dialog opens: Insert is enabled only when at least one
      ' listed member is already checked.
      cmdInsert.Enabled = AtLeastOneChecked()

      Select Case eeLanguageType
         Case ELanguageType.eltVBasic
            chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
         Case ELanguageType.eltCSharp
            chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
         Case ELanguageType.eltOther
      End Select

      Call ShowDialog()

      If (m_bOK = True) Then
         Dim sCode As String
         Dim insertionEP As EditPoint
         Dim formattingEP As EditPoint
         Dim iEndOfInsertionLineNo As Integer

         ' Options are saved only on Insert, so Cancel leaves the stored defaults unchanged.
         SaveControlsStatus()

         Try
            ' Groups the attribute, Implements line, interface and body edits into one undo step.
            ' Finally always closes the group. An exception is reported to the user, and
            ' edits made before it stay inside this undo unit.
            m_dteMain.UndoContext.Open("Implement object serialization/deserialization for: " & m_CodeType.Name, False)

            sCode = ""

            ' The builders read the checked items straight from the list box and also edit the
            ' code model themselves: they add the Serializable attribute, and the C# builder also
            ' adds the interface. Those edits therefore happen inside the undo unit, before any
            ' text is inserted.
            Select Case eeLanguageType
               Case ELanguageType.eltVBasic
                  Dim GenerateVBCode As CGenerateVBCode = New CGenerateVBCode(m_CodeType, Me.cklbFields, ckbSerialization.Checked, ckbDeserialization.Checked)

                  sCode = GenerateVBCode.GetCode(chkEncloseTheInsertedTextInARegion.Checked, Me.chkGenerateComments.Checked)
               Case ELanguageType.eltCSharp
                  ' The C# builder also receives the type's indent string, which it passes only to
                  ' ApplyRegion when wrapping the code in a region.
                  Dim GenerateCSCode As CGenerateCSCode = New CGenerateCSCode(m_CodeType, Me.cklbFields, ckbSerialization.Checked, _
                                                                              ckbDeserialization.Checked, GetCSIndent(m_CodeType, Nothing))

                  sCode = GenerateCSCode.GetCode(chkEncloseTheInsertedTextInARegion.Checked, Me.chkGenerateComments.Checked)
               Case ELanguageType.eltOther
                  sCode = ""
            End Select
            insertionEP = Nothing
            formattingEP = Nothing

            Select Case m_eLanguageType
               Case ELanguageType.eltCSharp
                  ' -----------------------------------
                  '  Insert the code in the class/struct.
                  ' -----------------------------------
                  insertionEP = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
                  iEndOfInsertionLineNo = insertionEP.Line
                  ' formattingEP is a separate point so that insertionEP stays put. After Insert,
                  ' formattingEP sits at the end of the new text, and the two points then bound
                  ' the range to format.
                  formattingEP = insertionEP.CreateEditPoint()

                  formattingEP.StartOfLine()
                  formattingEP.Insert(sCode)
               Case ELanguageType.eltVBasic
                  ' -----------------------------------
                  '  Get the first editpoint in the first line of the type
                  '  and add the Implements line.
                  ' --------------------------------------
                  If ckbSerialization.Checked AndAlso TypeHasInterface(m_CodeType, "ISerializable", True, True) = False Then
                     insertionEP = VBGetFirstBodyLine(m_CodeType)
                     insertionEP.StartOfLine()
                     insertionEP.Insert("Implements System.Runtime.Serialization.ISerializable" & System.Environment.NewLine)
                  End If

                  ' -----------------------------------
                  '  Insert the code in the class/struct.
                  ' -----------------------------------
                  insertionEP = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
                  iEndOfInsertionLineNo = insertionEP.Line
                  formattingEP = insertionEP.CreateEditPoint()

                  formattingEP.StartOfLine()
                  formattingEP.Insert(sCode)
               Case ELanguageType.eltOther
            End Select
            ' Only the C# and VB branches create edit points, so for eltOther no formatting
            ' happens. insertionEP is moved back to the start of the first generated line, so that
            ' SmartFormat reindents just the inserted block.
            If Not (insertionEP Is Nothing Or _
                    formattingEP Is Nothing) Then
               insertionEP.MoveToLineAndOffset(iEndOfInsertionLineNo, 1)
               insertionEP.SmartFormat(formattingEP)
            End If

            ' Puts the caret on the first generated line and scrolls so that line is centered.
            Dim selStart As TextSelection = m_TextDoc.Selection
            selStart.MoveToLineAndOffset(iEndOfInsertionLineNo, 1, False)
            selStart.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowCentered)
         Catch ex As Exception
            ExceptionMessage("Exception while inserting the generated code.", ex)
         Finally
            m_dteMain.UndoContext.Close()
         End Try
      End If
   End Sub

   ''' <summary>
   ''' Close on a modal dialog ends ShowDialog only after this handler returns, so the flag set
   ''' after Close still reaches GenerateCode.
   ''' </summary>
   Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
      Me.Close()

      m_bOK = True
   End Sub

   Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
      Me.Close()

      m_bOK = False
   End Sub

   Private Sub cklbFields_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cklbFields.SelectedValueChanged
      UpdateInsert()
   End Sub

   ''' <summary>
   ''' Insert needs at least one checked member and at least one of the two options. The loop
   ''' combines the pending value of this item with the current state of the others. For example,
   ''' with items 0 and 2 checked, unchecking 2 still finds 0, while unchecking the last checked
   ''' item disables Insert.
   ''' </summary>
   Private Sub cklbFields_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles cklbFields.ItemCheck
      ' ItemCheck fires before the state changes, so the new value of this item is used.
      Dim bChecked As Boolean = (e.NewValue = CheckState.Checked)
      For i As Integer = 0 To Me.cklbFields.Items.Count - 1
         If i <> e.Index AndAlso Me.cklbFields.GetItemCheckState(i) = CheckState.Checked Then
            bChecked = True
         End If
      Next
      cmdInsert.Enabled = ((ckbSerialization.Checked Or ckbDeserialization.Checked) And bChecked)
   End Sub

   ''' <summary>
   ''' Returns True at the first checked item, and False for an empty list or when nothing is
   ''' checked. The loop runs from 1 to Count and reads index i - 1, so it covers every item from 0.
   ''' Inside ItemCheck it would still see the old state, which is why that handler has its own
   ''' loop.
   ''' </summary>
   Private Function AtLeastOneChecked() As Boolean
      On Error Resume Next

      Dim bRet As Boolean = False

      For i As Integer = 1 To Me.cklbFields.Items.Count
         If Me.cklbFields.GetItemCheckState(i - 1) = CheckState.Checked Then
            Return True
         End If
      Next
      Return bRet
   End Function

   Private Sub ckbDeserialization_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbDeserialization.CheckedChanged
      UpdateInsert()
   End Sub

   Private Sub ckbSerialization_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbSerialization.CheckedChanged
      UpdateInsert()
   End Sub

   ''' <summary>
   ''' Common rule for the Insert button, used by the option checkboxes, the list selection change
   ''' and the all-on and all-off links. Insert is enabled when serialization or deserialization is
   ''' chosen and at least one member is checked.
   ''' </summary>
   Private Sub UpdateInsert()
      cmdInsert.Enabled = ((ckbSerialization.Checked Or ckbDeserialization.Checked) And AtLeastOneChecked())
   End Sub

   Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
      Try
         ' The topic path is resolved by the help object that Init prepared, and any failure is
         ' shown as a message rather than raised.
         m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_ObjSerialization.htm")
      Catch ex As Exception
         ExceptionMessage("Exception while looking for help.", ex)
      End Try
   End Sub

   ''' <summary>
   ''' Each option defaults to 1, so on first use all four boxes start checked. The stored value
   ''' goes through CBool, so any nonzero number reads as checked. Called from Init, before the
   ''' dialog is shown.
   ''' </summary>
   Private Sub LoadControlsStatus()
      With m_oAppSettings_HKCU
         Me.ckbSerialization.Checked = CBool(.GetSetting(S_REG_KEY, "Serialization", 1))
         Me.ckbDeserialization.Checked = CBool(.GetSetting(S_REG_KEY, "Deserialization", 1))
         Me.chkEncloseTheInsertedTextInARegion.Checked = CBool(.GetSetting(S_REG_KEY, "EncloseInRegion", 1))
         Me.chkGenerateComments.Checked = CBool(.GetSetting(S_REG_KEY, "GenerateXmlComments", 1))
      End With
   End Sub

   ''' <summary>
   ''' Writes 1 or 0 for each box, the same encoding LoadControlsStatus reads back.
   ''' </summary>
   Private Sub SaveControlsStatus()
      With m_oAppSettings_HKCU
         .SaveSetting(S_REG_KEY, "Serialization", IIf(Me.ckbSerialization.Checked, 1, 0))
         .SaveSetting(S_REG_KEY, "Deserialization", IIf(Me.ckbDeserialization.Checked, 1, 0))
         .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(Me.chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
         .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(Me.chkGenerateComments.Checked, 1, 0))
      End With
   End Sub

   ''' <summary>
   ''' Stops and drops the hint timer so it does not fire again, and saves the window position
   ''' through the FormRestore created in the Load handler. Each step is wrapped so that a failure
   ''' in it does not keep the form from closing.
   ''' </summary>
   Protected Overloads Overrides Sub OnClosing(ByVal e As CancelEventArgs)
      If (Not (oTmrDelayedHint Is Nothing)) Then
         Try
            oTmrDelayedHint.Stop()
         Catch
         End Try
         oTmrDelayedHint = Nothing
      End If
      Try
         m_oFormRestore.SavePosition(Me)   'save current value
      Catch
      End Try
      m_oFormRestore = Nothing

      Try
         MyBase.OnClosing(e)
      Catch
      End Try
   End Sub

#Region " New code-hinting functions "

   Private Sub cklbFields_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cklbFields.Enter
      On Error Resume Next

      ' On an empty list, Items(0) raises an error that On Error Resume Next passes over, leaving
      ' nothing selected.
      lblHint.Text = sHintcklbFields
      If cklbFields.SelectedItems.Count = 0 Then
         cklbFields.SelectedItem = cklbFields.Items(0) 'as a sort of crude 'checkbox-like' functionality
      End If
   End Sub

   Private Sub ckbSerialization_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbSerialization.Enter
      lblHint.Text = sHintckbSerialization
   End Sub

   Private Sub ckbDeserialization_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbDeserialization.Enter
      lblHint.Text = sHintckbDeserialization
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

   Private Sub llbAllOn_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOn.LinkClicked
      ' Each SetItemCheckState raises ItemCheck, which already updates Insert. The final
      ' UpdateInsert call computes it again once every item holds its new state.
      On Error Resume Next

      For n As Int32 = 0 To Me.cklbFields.Items.Count - 1
         cklbFields.SetItemCheckState(n, CheckState.Checked)
      Next n

      UpdateInsert()
   End Sub

   Private Sub llbAllOn_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbAllOn.Enter
      lblHint.Text = sHintllbAllOn
   End Sub

   Private Sub llbAllOff_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOff.LinkClicked
      On Error Resume Next

      For n As Int32 = 0 To Me.cklbFields.Items.Count - 1
         cklbFields.SetItemCheckState(n, CheckState.Unchecked)
      Next n

      UpdateInsert()
   End Sub

   Private Sub llbAllOff_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbAllOff.Enter
      lblHint.Text = sHintllbAllOff
   End Sub

   ''' <summary>
   ''' MyBase.OnLoad raises the Load event, so FObjectSerialization_Load restores the saved position
   ''' before the font, hint texts and default hint are set here. ClearDescription(-1, -1) always
   ''' passes ShowDescription's check, so the default hint is queued on the timer.
   ''' </summary>
   Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
      On Error Resume Next
      MyBase.OnLoad(e)

      SetControlFont(cklbFields, m_dteMain)
      SetHintVariables()
      ClearDescription(-1, -1)
   End Sub

   Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Click
      Try
         ' Opens the naming standards manager with the same host objects that were handed to Init.
         ' Failures are reported and leave this dialog open.
         Dim NmgManager As SyvoRix.CodeSMART10.Standards.StandardsManager = New SyvoRix.CodeSMART10.Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, _
                                                                                                                               m_oAppSettings_HKLM, m_oDBServer, m_Workspace)
         NmgManager.ShowManager()
      Catch ex As Exception
         ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
      End Try
   End Sub

   Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
      lblHint.Text = sHintbtnStandards
   End Sub

#Region " New code-hinting code "

   ''' <summary>
   ''' Created on first use by SetDelayedHint and released in OnClosing; WithEvents ties its Elapsed
   ''' event to oTmrDelayedHint_Elapsed.
   ''' </summary>
   Private WithEvents oTmrDelayedHint As System.Timers.Timer
   ''' <summary>
   ''' Text the timer will show when it fires. Comparing against it keeps repeated mouse moves over
   ''' one control from restarting the countdown.
   ''' </summary>
   Private sDelayedHint As String
   'Declare hint variables to define a hint message for each control on the form.
   Private sHintcklbFields, sHintckbSerialization, sHintckbDeserialization, sHintchkGenerateComments As String
   Private sHintchkEncloseTheInsertedTextInARegion As String
   Private sHintcmdHelp, sHintcmdCancel, sHintcmdInsert, sHintllbAllOn, sHintllbAllOff As String
   Private sHintbtnStandards As String

   ''' <summary>
   ''' OnLoad calls this before setting the default hint; until then every hint variable is Nothing.
   ''' </summary>
   Private Sub SetHintVariables()
      'Provide a useful fast description/hint for each control on this form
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

   'Handle MouseMove events on all controls.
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

   Private Sub ClearDescription(ByVal X As Int32, ByVal Y As Int32)
      SetDelayedHint(X, Y, "Select or move your mouse over a setting to see a quick explanation here.")
   End Sub

   ''' <summary>
   ''' Schedules sHint to appear after half a second. Nothing happens if the pointer has not moved
   ''' or the same hint is already pending.
   ''' </summary>
   Private Sub SetDelayedHint(ByVal X As Int32, ByVal Y As Int32, Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")
      If ShowDescription(X, Y) = True Then
         'Prevent timer from executing twice.
         If sHint <> sDelayedHint Then
            sDelayedHint = sHint

            'Check to see if the timer has been created previously.
            If (oTmrDelayedHint Is Nothing) Then
               ' The timer is bound to the form through SynchronizingObject, so Elapsed runs on
               ' the UI thread and may set the label directly.
               oTmrDelayedHint = New System.Timers.Timer
               oTmrDelayedHint.Interval = 500 'one-half second
               oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop followed by Start restarts the countdown, so the half second counts from this
            ' move.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
         End If
      End If
   End Sub

   ''' <summary>
   ''' The timer is stopped because it would otherwise fire again on every interval. It shows the
   ''' pending hint, or the default text when the pending hint is empty.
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

#End Region

#End Region

#Region " Code-hinting extended on basis of return values "

   ''' <summary>
   ''' Returns True when the hint may change, and the two Static variables keep the last coordinates
   ''' across calls. For example, (10, 20) is stored and returns True, a repeat of (10, 20) returns
   ''' False, and (-1, -1) returns True without touching the stored values. Because they start at 0,
   ''' a first call at (0, 0) returns False.
   ''' </summary>
   Private Function ShowDescription(Optional ByVal X As Int32 = -1, Optional ByVal Y As Int32 = -1) As Boolean
      Static sglMouseX As Int32
      Static sglMouseY As Int32

      'X = -1 AND Y = -1 signals a call from within the script so
      ' it should always return TRUE because it needs to hide and
      ' then show the description.
      If (X = -1 And Y = -1) Then
         Return True
      End If

      'If the mouse pointer hasn't moved, don't hide and then
      ' reshow the description, otherwise flicker occurs.
      If (sglMouseX = X And sglMouseY = Y) Then
         Return False
      Else
         sglMouseX = X
         sglMouseY = Y
         Return True
      End If
   End Function

   ''' <summary>
   ''' Runs from MyBase.OnLoad. The FormRestore created here is used again in OnClosing to save the
   ''' position.
   ''' </summary>
   Private Sub FObjectSerialization_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
      m_oFormRestore.GetPosition(Me)

   End Sub

#End Region

   Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
      'Attach the same delayed hint event handler to the form.  Since most area of the form is empty,
      'this will allow the delayed hint to display regardless of where the user places the mouse.
      ClearDescription(e.X, e.Y)
   End Sub

   ''' <summary>
   ''' Builds Visual Basic text for GetObjectData and the deserialization constructor from the
   ''' list's checked items, using the shared m_ReturnType table for the cast types. GetCode also
   ''' adds the Serializable attribute through the code model, so calling it edits the document.
   ''' </summary>
   Private Class CGenerateVBCode
      Private mm_CodeType As CodeType
      Private ckFields As System.Windows.Forms.CheckedListBox
      Private m_SerOk As Boolean
      Private m_DeserOk As Boolean

      Public Sub New(ByVal ctCodeType As CodeType, ByVal cklb As System.Windows.Forms.CheckedListBox, ByVal SerOk As Boolean, ByVal DeserOk As Boolean)
         mm_CodeType = ctCodeType
         ckFields = cklb
         m_SerOk = SerOk
         m_DeserOk = DeserOk
      End Sub

      ''' <summary>
      ''' The attribute is added before the text is built. ApplyRegion wraps the text with an empty
      ''' indent, and a trailing newline separates the block from the type's closing line.
      ''' </summary>
      Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String
         If TypeHasAttribute(mm_CodeType, "Serializable") = False Then
            mm_CodeType.AddAttribute("Serializable", "")
         End If

         Dim SerCode As String = GetSerializationCode(GenerateXmlComments) & GetDeserializationCode(GenerateXmlComments)

         If EncloseInRegion = True Then
            SerCode = ApplyRegion(SerCode, "Object serialization/deserialization", ELanguageType.eltVBasic, "")
         End If
         SerCode &= System.Environment.NewLine

         Return SerCode
      End Function

      ''' <summary>
      ''' Emits one AddValue per checked name, using the name both as the key and as the value
      ''' expression. For example, checked items m_Count and Name give info.AddValue("m_Count",
      ''' m_Count) and info.AddValue("Name", Name). With serialization off it returns an empty
      ''' string.
      ''' </summary>
      Private Function GetSerializationCode(ByVal GenerateXmlComments As Boolean) As String
         Dim SerializationCode As String = ""

         If m_SerOk Then
            Dim i As Int32
            Dim InfoCode As String = ""

            InfoCode = ""
            For i = 0 To ckFields.CheckedItems.Count - 1
               InfoCode &= "info.AddValue(""" & ckFields.CheckedItems(i).ToString & """, " & ckFields.CheckedItems(i).ToString & ")" & System.Environment.NewLine
            Next

            ' IIf evaluates both arguments, so both comment helpers are called and only the chosen
            ' result is kept. The signature is emitted over three lines joined with the VB
            ' line-continuation character.
            SerializationCode = System.Environment.NewLine & _
                                CStr(IIf(GenerateXmlComments = True, GetXmlComment(S_SER_XML, "", True), GetStdComment(S_SER_XML, True))) & _
                                "Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _" & System.Environment.NewLine & _
                                "                         ByVal context as System.Runtime.Serialization.StreamingContext) _" & System.Environment.NewLine & _
                                "       Implements System.Runtime.Serialization.ISerializable.GetObjectData" & System.Environment.NewLine & System.Environment.NewLine & _
                                InfoCode & System.Environment.NewLine & _
                                "End Sub" & System.Environment.NewLine
         End If
         Return SerializationCode
      End Function

      ''' <summary>
      ''' Emits one assignment per checked name, casting GetValue to the type string recorded by
      ''' Init. For example, a field m_Count recorded as Integer gives m_Count =
      ''' CType(Info.GetValue("m_Count", GetType(Integer)), Integer).
      ''' </summary>
      Private Function GetDeserializationCode(ByVal GenerateXmlComments As Boolean) As String
         Dim DeserializationCode As String = ""

         If m_DeserOk Then
            Dim i As Int32
            Dim MemberLine As String = ""
            Dim InfoCode As String = ""
            Dim MemberName As String
            Dim ReturnType As String

            InfoCode = ""
            For i = 0 To ckFields.CheckedItems.Count - 1
               MemberName = ""
               ReturnType = ""
               MemberName = CStr(ckFields.CheckedItems(i))
               ReturnType = CStr(AdvCodeBuilders.FObjectSerialization.m_ReturnType(MemberName))
               InfoCode &= MemberName & " = CType(Info.GetValue(""" & MemberName & """, GetType(" & ReturnType & ")), " & ReturnType & ")" & System.Environment.NewLine
            Next

            ' The constructor is Protected in a class and Public in a structure; for any other
            ' kind the modifier is left empty.
            If mm_CodeType.Kind = vsCMElement.vsCMElementClass Then
               MemberLine = "Protected "
            ElseIf mm_CodeType.Kind = vsCMElement.vsCMElementStruct Then
               MemberLine = "Public "
            End If

            DeserializationCode = System.Environment.NewLine & _
                                CStr(IIf(GenerateXmlComments = True, GetXmlComment(S_DESER_XML, "", True), GetStdComment(S_DESER_XML, True))) & _
                                MemberLine & "Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _" & System.Environment.NewLine & _
                                "                  ByVal context as System.Runtime.Serialization.StreamingContext)" & System.Environment.NewLine & System.Environment.NewLine & _
                                InfoCode & System.Environment.NewLine & _
                                "End Sub" & System.Environment.NewLine
         End If

         Return DeserializationCode
      End Function
   End Class

   ''' <summary>
   ''' C# counterpart of CGenerateVBCode. It implements GetObjectData explicitly and names the
   ''' constructor after the type. Besides the Serializable attribute, it adds the ISerializable
   ''' interface through the code model when serialization is chosen and the type lacks it.
   ''' </summary>
   Private Class CGenerateCSCode
      Private mm_CodeType As CodeType
      Private ckFields As System.Windows.Forms.CheckedListBox
      Private m_SerOk As Boolean
      Private m_DeserOk As Boolean
      Private sCSIndent As String = ""

      Public Sub New(ByVal ctCodeType As CodeType, ByVal cklb As System.Windows.Forms.CheckedListBox, ByVal SerOk As Boolean, ByVal DeserOk As Boolean, ByVal CSIndent As String)
         mm_CodeType = ctCodeType
         ckFields = cklb
         m_SerOk = SerOk
         m_DeserOk = DeserOk
         sCSIndent = CSIndent
      End Sub

      ''' <summary>
      ''' Here the code-model edits come after the text is built. They still come before insertion,
      ''' because GenerateCode reads the body end point only after GetCode returns. The region uses
      ''' the indent passed to the constructor.
      ''' </summary>
      Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String
         Dim SerCode As String = GetSerializationCode(GenerateXmlComments) & GetDeserializationCode(GenerateXmlComments)

         If EncloseInRegion = True Then
            SerCode = ApplyRegion(SerCode, "Object serialization/deserialization", ELanguageType.eltCSharp, sCSIndent)
         End If

         If TypeHasAttribute(mm_CodeType, "Serializable") = False Then
            mm_CodeType.AddAttribute("Serializable", "")
         End If

         If m_SerOk AndAlso TypeHasInterface(mm_CodeType, "ISerializable", True, True) = False Then
            AddInterfaceCS(mm_CodeType, "System.Runtime.Serialization.ISerializable", True, True)
         End If

         SerCode &= System.Environment.NewLine

         Return SerCode
      End Function

      ''' <summary>
      ''' Uses explicit interface implementation, so no access modifier is written. For example, a
      ''' checked item named count gives info.AddValue("count", count);.
      ''' </summary>
      Private Function GetSerializationCode(ByVal GenerateXmlComments As Boolean) As String
         Dim SerializationCode As String = ""

         If m_SerOk Then
            Dim i As Int32
            Dim InfoCode As String = ""

            InfoCode = ""
            For i = 0 To ckFields.CheckedItems.Count - 1
               InfoCode &= "info.AddValue(""" & ckFields.CheckedItems(i).ToString & """, " & ckFields.CheckedItems(i).ToString & ");" & System.Environment.NewLine
            Next

            SerializationCode = System.Environment.NewLine & _
                                CStr(IIf(GenerateXmlComments = True, GetXmlComment(S_SER_XML, "", False), GetStdComment(S_SER_XML, False))) & _
                                "void System.Runtime.Serialization.ISerializable.GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)" & _
                                System.Environment.NewLine & "{" & System.Environment.NewLine & InfoCode & "}" & System.Environment.NewLine
         End If
         Return SerializationCode
      End Function

      ''' <summary>
      ''' For example, a field named count recorded as int gives count = (int)
      ''' info.GetValue("count", typeof(int));. The constructor is named from mm_CodeType.Name and
      ''' is protected in a class and public in a struct.
      ''' </summary>
      Private Function GetDeserializationCode(ByVal GenerateXmlComments As Boolean) As String
         Dim DeserializationCode As String = ""

         If m_DeserOk Then
            Dim i As Int32
            Dim MemberLine As String = ""
            Dim InfoCode As String = ""
            Dim MemberName As String
            Dim ReturnType As String

            InfoCode = ""
            For i = 0 To ckFields.CheckedItems.Count - 1
               MemberName = ""
               ReturnType = ""
               MemberName = CStr(ckFields.CheckedItems(i))
               ReturnType = CStr(AdvCodeBuilders.FObjectSerialization.m_ReturnType(MemberName))
               InfoCode &= MemberName & " = (" & ReturnType & ") info.GetValue(""" & MemberName & """, typeof(" & ReturnType & "));" & System.Environment.NewLine
            Next

            If mm_CodeType.Kind = vsCMElement.vsCMElementClass Then
               MemberLine = "protected "
            ElseIf mm_CodeType.Kind = vsCMElement.vsCMElementStruct Then
               MemberLine = "public "
            End If

            DeserializationCode = System.Environment.NewLine & _
                                CStr(IIf(GenerateXmlComments = True, GetXmlComment(S_DESER_XML, "", False), GetStdComment(S_DESER_XML, False))) & _
                                MemberLine & mm_CodeType.Name & "(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)" & _
                                System.Environment.NewLine & "{" & System.Environment.NewLine & InfoCode & "}" & System.Environment.NewLine
         End If
         Return DeserializationCode
      End Function
   End Class

End Class
