' Implements a dialog that builds C# event-definition code for the type at the caret and inserts
' it into the active document. Init checks the insertion point and restores the saved dialog
' settings. GenerateCode then shows the form modally and, when Insert was clicked, hands the event
' name, the argument list and the option boxes to the nested CGenerateCSCode builder. The builder
' returns one text block, which GenerateCode inserts inside a single undo step. The remaining
' handlers keep the argument buttons in step with the list, and a 500 ms timer shows a hint for
' whichever control the mouse rests on.
Option Strict Off
Option Explicit On

Imports SolvaRen
Imports AxCsNamingStandardsNet2K3
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards
Imports EnvDTE

Friend Class EventDefinitionForm

    Public Sub New()
        MyBase.New()

        'Required by the Windows Form Designer
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ' registry access constants
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CSharpEventDefinition"

    ''' <summary>
    ''' Comment texts for the generated code. Each pair has an XML-comment form and a plain-comment
    ''' form, and GenerateXmlComments picks between them; the nested builder reads these constants
    ''' directly.
    ''' </summary>
    Private Const S_DELEGATE_EVENT_XML As String = "This represents the delegate method prototype that" & vbNewLine & _
                                                    "event receivers must implement"
    Private Const S_DELEGATE_EVENT_STD As String = "Delegate method prototype that event receivers must implement"
    Private Const S_EVENT_XML As String = "TODO: Describe the purpose of this event here"
    Private Const S_EVENT_STD As String = "Main event definition"
    Private Const S_EVENT_CODE As String = "Explicit event definition with accessor methods"
    Private Const S_DELEGATE_LINKED_LIST_EXPLICIT As String = "Private delegate linked list (explicitly defined)"
    Private Const S_DELEGATE_LINKED_LIST_IMPLICIT As String = "Private delegate linked list (explicitly defined)"
    Private Const S_EVENT_NOTIFIER As String = "This is the method that is responsible for notifying" & vbNewLine & _
                                                 "receivers that the event occurred"

    Private Const S_EVENTARGS_CLS As String = "EventArgs derived type which holds the custom event fields"
    Private Const S_EVENTARGS_CLS_CONSTR As String = "Use this constructor to initialize the event arguments" & vbNewLine & _
                                                     "object with the custom event fields"
    Private Const S_EVENTARGS_CLS_FIELD As String = "TODO: Describe the purpose of this event argument here"

    ' internal variables
    Private Shared m_dteMain As EnvDTE.DTE
    ''' <summary>
    ''' These fields are Shared, so every instance of the form uses the objects passed to the latest
    ''' Init call, and a new Init replaces them for all instances.
    ''' </summary>
    Private Shared m_addinMain As EnvDTE.AddIn
    Private Shared m_oAppSettings_HKCU As CAppSettings
    Private Shared m_oAppSettings_HKLM As CAppSettings
    ' internal variables
    Private Shared m_DBPers As DAO.Database
    ''' <summary>
    ''' DAO handles that are only passed on to the name builder in Init and are not otherwise used
    ''' by this form.
    ''' </summary>
    Private Shared m_DBTeam As DAO.Database
    Private Shared m_Workspace As DAO.Workspace
    ''' <summary>
    ''' Created in Init and released in OnClosing after the window position has been saved.
    ''' </summary>
    Private m_oFormRestore As FormRestore
    Private m_TextDoc As EnvDTE.TextDocument
    ''' <summary>
    ''' The class or interface that receives the generated code; it is set only when Init succeeds.
    ''' </summary>
    Private m_CodeType As EnvDTE.CodeType
    ''' <summary>
    ''' Becomes True only through cmdInsert_Click. Cancel or closing the window leaves it False, so
    ''' GenerateCode inserts nothing.
    ''' </summary>
    Private m_bOK As Boolean
    Private m_iTimes As Int32
    Private m_eLanguageType As ELanguageType
    Private m_oSupp As New CSuppGlobal
    ''' <summary>
    ''' Shared so that the nested CGenerateCSCode can call it to derive constructor parameter names.
    ''' </summary>
    Private Shared m_oNS As CNameBuilder

    ''' <summary>
    ''' Returns True only when the caret sits in a type that can hold an event. On any early exit
    ''' the result stays at its default of False, and m_CodeType and m_oFormRestore are then not
    ''' set. For that reason GenerateCode should only be called after Init has returned True.
    ''' </summary>
    Public Function Init(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings, ByVal oDBPers As DAO.Database, ByVal oDBTeam As DAO.Database, ByVal oWorkspace As DAO.Workspace, iTimes As Int32) As Boolean

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_DBPers = oDBPers
        m_DBTeam = oDBTeam
        m_Workspace = oWorkspace

        m_oSupp.InitHtmlHelp()
        m_iTimes = iTimes
        m_eLanguageType = ELanguageType.eltCSharp

        m_oNS = New CNameBuilderClass
        m_oNS.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_DBPers, m_DBTeam, m_Workspace)

        Dim objClass As EnvDTE.CodeType
        Dim objNS As EnvDTE.CodeNamespace
        ' CheckInsertionPoint fills m_TextDoc and objClass for the active document; objClass is
        ' read right after this call, so a False result must end Init first.
        If CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, objClass, objNS, True, True, False) = False Then
            Exit Function
        End If
        ' Enums, modules and structs are turned away with a message, so only classes and the other
        ' kinds CheckInsertionPoint accepts reach the insertion step.
        Select Case objClass.Kind
            Case EnvDTE.vsCMElement.vsCMElementEnum, EnvDTE.vsCMElement.vsCMElementModule, EnvDTE.vsCMElement.vsCMElementStruct
                MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "CodeSMART")
                Exit Function
        End Select
        m_CodeType = objClass

        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)

        ' Loading the saved check states happens before the form is shown, so the dialog opens
        ' with the options last used on Insert.
        LoadControlStatus()

        Return True
    End Function

    ''' <summary>
    ''' Shows the dialog modally, and on Insert builds and inserts the code. If Insert was not
    ''' clicked, nothing is saved or inserted.
    ''' </summary>
    Public Sub GenerateCode()
        Dim sCode As String = ""

        Me.ShowDialog()
        If Not m_bOK Then
            Exit Sub
        End If

        ' Settings are saved only after a confirmed Insert, so cancelling keeps the previously
        ' stored options.
        SaveControlsStatus()

        Dim GenerateCSCode As CGenerateCSCode
        ' The indent string is used by the builder only when it wraps the code in a region; the
        ' rest of the indentation comes from SmartFormat below.
        Dim sIndent As String = GetCSIndent(m_CodeType, Nothing)
        ' The list box itself is passed, so the builder reads the argument entries exactly as they
        ' stand when the dialog closed.
        GenerateCSCode = New CGenerateCSCode(txtEventName.Text, m_CodeType.Name, chkArgs.Checked, lstArgs, ckbExplicit.Checked, sIndent)
        sCode = GenerateCSCode.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked)

        Dim objStartPoint As EnvDTE.EditPoint
        Dim objEndPoint As EnvDTE.EditPoint
        Try
            Dim iLine As Int32
            ' Opening an undo context groups the insert and the reformat, so one Undo removes the
            ' whole generated block.
            m_dteMain.UndoContext.Open("Implement C# event definition code for: " & txtEventName.Text, False)

            ' The code goes at the start of the line holding the end of the type body, so it lands
            ' above that line. iLine keeps that line number for formatting and for placing the caret.
            objEndPoint = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            objStartPoint = objEndPoint.CreateEditPoint

            iLine = objEndPoint.Line
            objStartPoint.StartOfLine()
            objStartPoint.Insert(sCode)

            ' After the insert, objEndPoint is put back at column 1 of line iLine, where the new text
            ' begins, so SmartFormat covers the whole inserted block and supplies its indentation.
            objEndPoint.MoveToLineAndOffset(iLine, 1)
            objEndPoint.SmartFormat(objStartPoint)

            ' The caret goes to column 1 of the first inserted line. Because the generated text
            ' starts with a newline, that line is blank and sits just above the new code.
            With m_TextDoc.Selection
                .MoveToLineAndOffset(iLine, 1, False)
                .ActivePoint.TryToShow()
            End With
        Catch exc As Exception
            ExceptionMessage("Exception while inserting the generated code.", exc)
        Finally
            ' Closing in Finally keeps the undo context from staying open when inserting or
            ' formatting throws.
            If m_dteMain.UndoContext.IsOpen Then
                m_dteMain.UndoContext.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Turns the dialog's choices into C# source text. Its output has three parts in a fixed order.
    ''' An optional EventArgs-derived class comes first, then the handler delegate, then the event
    ''' with its On&lt;Name&gt; notifier method.
    ''' </summary>
    Private Class CGenerateCSCode
        Private sEventName As String = ""
        Private sClassName As String = ""
        Private bArgs As Boolean
        Private lstFields As System.Windows.Forms.ListBox
        Private bExplicit As Boolean
        Private sCSIndent As String = ""
        Private sEventArgs As String = ""

        ''' <summary>
        ''' Works out the event-arguments type name once, so the class, the delegate and the
        ''' notifier all use the same name.
        ''' </summary>
        Public Sub New(ByVal ssEventName As String, ByVal ssClassName As String, ByVal bbArgs As Boolean, ByVal listboxFields As System.Windows.Forms.ListBox, ByVal bbExplicit As Boolean, ByVal CSIndent As String)
            sEventName = ssEventName
            sClassName = ssClassName
            bArgs = bbArgs
            lstFields = listboxFields
            bExplicit = bbExplicit
            sCSIndent = CSIndent
            ' A custom arguments type is used only when the option is checked and at least one
            ' argument is listed. For an event named Saved with one argument, sEventArgs becomes
            ' "SavedEventArgs"; with the option off or the list empty, it becomes
            ' "System.EventArgs".
            If bArgs = True And lstFields.Items.Count > 0 Then
                sEventArgs = sEventName & "EventArgs"
            Else
                sEventArgs = "System.EventArgs"
            End If
        End Sub

        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String
            Dim sCode As String

            ' The class and delegate text comes before the event text, because the event refers to
            ' the delegate by name.
            sCode = GetClassDelegateCode(GenerateXmlComments) & GetEventCode(GenerateXmlComments)

            If EncloseInRegion Then
                sCode = ApplyRegion(sCode, "'" & sEventName & "' event definition code", ELanguageType.eltCSharp, sCSIndent)
            End If

            ' The trailing newline makes the code end on its own line, so the closing brace of the
            ' type that follows the insert stays on a separate line.
            sCode = sCode & Environment.NewLine

            Return sCode
        End Function

        ''' <summary>
        ''' Builds the optional arguments class and then the delegate declaration. The class gets a
        ''' constructor that takes one parameter per list entry, assigns each one to a public
        ''' readonly field, and declares those fields after the constructor.
        ''' </summary>
        Private Function GetClassDelegateCode(ByVal GenerateXmlComments As Boolean) As String
            Dim sCode As String = ""
            Dim sClass As String = ""
            Dim s(1) As String
            Dim i As Integer
            Dim sArgName As String
            Dim sType As String

            ' List entries have the form "name : type", as written by cmdAdd_Click and
            ' btnRename_Click. Splitting on ':' and trimming the parts gets back the field name in
            ' s(0) and the C# type in s(1).
            If bArgs = True And lstFields.Items.Count > 0 Then
                sClass = sClass _
                    & Environment.NewLine _
                    & IIf(GenerateXmlComments, GetXmlComment(S_EVENTARGS_CLS, "", False), GetStdComment(S_EVENTARGS_CLS, False)) _
                    & "public class " & sEventArgs & " : System.EventArgs" & Environment.NewLine _
                    & "{" & Environment.NewLine _
                    & IIf(GenerateXmlComments, GetXmlComment(S_EVENTARGS_CLS_CONSTR, "", False), GetStdComment(S_EVENTARGS_CLS_CONSTR, False)) _
                    & "public " & sEventArgs & "("
                ' Each parameter name comes from the naming standard for the field name and type.
                ' If that call throws, or returns the field name itself, ignoring case, the name
                ' and type are joined instead. For example, "Count : int" with a standard result
                ' of "count" becomes "Countint", so a parameter name never equals its field name.
                For i = 0 To lstFields.Items.Count - 1
                    s = lstFields.Items(i).ToString.Split(":"c)
                    sArgName = ""
                    Try
                        sArgName = m_oNS.GetStdArgumentName(s(0).Trim, s(1).Trim, EFileType.EFile_CSharp)
                    Catch ex As Exception
                        sArgName = s(0).Trim & s(1).Trim
                    Finally
                        If sArgName.Trim.ToLower.Equals(s(0).Trim.ToLower) Then
                            sArgName = s(0).Trim & s(1).Trim
                        End If
                    End Try
                    sClass = sClass & s(1).Trim & " " & sArgName & ", "
                Next
                ' This removes the ", " left after the last parameter. The block runs only when
                ' there is at least one entry, so there is always one to remove. For "Count : int"
                ' and "Name : string" the parameter list ends as "(int Countint, string
                ' Namestring)".
                sClass = sClass.Substring(0, sClass.Length - 2) & ")" & Environment.NewLine & "{" & Environment.NewLine
                ' This repeats the naming steps of the first loop, so the right-hand sides of the
                ' assignments match the constructor parameter names exactly. A change to either
                ' loop must be made to both. Despite its name, sType holds the parameter name
                ' here.
                For i = 0 To lstFields.Items.Count - 1
                    s = lstFields.Items(i).ToString.Split(":"c)
                    sType = ""
                    Try
                        sType = m_oNS.GetStdArgumentName(s(0).Trim, s(1).Trim, EFileType.EFile_CSharp)
                    Catch ex As Exception
                        sType = s(0).Trim & s(1).Trim
                    Finally
                        If sType.Trim.ToLower.Equals(s(0).Trim.ToLower) Then
                            sType = s(0).Trim & s(1).Trim
                        End If
                    End Try
                    sClass = sClass & "this." & s(0).Trim & " = " & sType & ";" & Environment.NewLine
                Next
                sClass = sClass & "}" & Environment.NewLine & Environment.NewLine
                ' Field declarations use the raw trimmed name and type from each entry. XML
                ' comments are added only when requested; with plain comments, fields get no
                ' comment at all.
                For i = 0 To lstFields.Items.Count - 1
                    s = lstFields.Items(i).ToString.Split(":"c)
                    sClass = sClass _
                             & IIf(GenerateXmlComments, GetXmlComment(S_EVENTARGS_CLS_FIELD, "", False), "") _
                             & "public readonly " & s(1).Trim & " " & s(0).Trim & ";" & Environment.NewLine _
                             & Environment.NewLine
                Next
                sClass = sClass & "}" & Environment.NewLine
            End If

            ' The delegate is emitted whether or not an arguments class was generated. Its second
            ' parameter uses sEventArgs, so it is System.EventArgs when there are no custom
            ' arguments.
            sClass = sClass _
                & Environment.NewLine _
                & IIf(GenerateXmlComments, GetXmlComment(S_DELEGATE_EVENT_XML, "", False), GetStdComment(S_DELEGATE_EVENT_STD, False)) _
                & "public delegate void " & sEventName _
                & "EventHandler(object sender, " & sEventArgs & " args);" _
                & Environment.NewLine
            sCode = sClass

            GetClassDelegateCode = sCode

        End Function

        ''' <summary>
        ''' Builds the event declaration and its protected virtual On&lt;Name&gt; method. The
        ''' explicit and implicit forms differ only in what the notifier checks and invokes.
        ''' </summary>
        Private Function GetEventCode(ByVal GenerateXmlComments As Boolean) As String
            Dim sCode As String = ""
            Dim sCodeEvent As String = ""
            Dim sEventHandlerLocation As String = ""

            ' In the explicit form, a private delegate field stores the subscribers. The add and
            ' remove accessors update that field through Delegate.Combine and Delegate.Remove, and
            ' the result is cast back to the handler type.
            If bExplicit Then
                sCodeEvent = sCodeEvent _
                             & Environment.NewLine _
                             & GetStdComment(S_DELEGATE_LINKED_LIST_EXPLICIT, False) _
                             & "private " & sEventName & "EventHandler " & sEventName & "EventHandlerDelegate;" _
                             & Environment.NewLine & Environment.NewLine _
                             & IIf(GenerateXmlComments, GetXmlComment(S_EVENT_XML, "", False), GetStdComment(S_EVENT_STD, False)) _
                             & "public event " & sEventName & "EventHandler " & sEventName & Environment.NewLine _
                             & "{" & Environment.NewLine _
                             & GetStdComment(S_EVENT_CODE, False) _
                             & "add" & Environment.NewLine _
                             & "{" & Environment.NewLine _
                             & sEventName & "EventHandlerDelegate = (" & sEventName & "EventHandler) " _
                             & "Delegate.Combine(" & sEventName & "EventHandlerDelegate, value); " & Environment.NewLine _
                             & "}" & Environment.NewLine _
                             & "remove" & Environment.NewLine _
                             & "{" & Environment.NewLine _
                             & sEventName & "EventHandlerDelegate = (" & sEventName & "EventHandler) " _
                             & "Delegate.Remove(" & sEventName & "EventHandlerDelegate, value); " & Environment.NewLine _
                             & "}" & Environment.NewLine _
                             & "}" & Environment.NewLine
                ' In the explicit form, the notifier has to invoke the private field, because in
                ' C# an event with custom accessors cannot be invoked by its own name.
                sEventHandlerLocation = sEventName & "EventHandlerDelegate"
            Else
                sCodeEvent = sCodeEvent _
                             & Environment.NewLine _
                             & IIf(GenerateXmlComments, GetXmlComment(S_EVENT_XML, "", False), GetStdComment(S_EVENT_STD, False)) _
                             & "public event " & sEventName & "EventHandler " & sEventName & ";" _
                             & Environment.NewLine
                ' In the implicit form, a field-like event can be null-checked and invoked by its
                ' own name from inside the class.
                sEventHandlerLocation = sEventName
            End If

            ' The notifier raises the event only when at least one handler is attached, because
            ' invoking a null delegate would throw. For "Saved" in explicit form it tests and
            ' calls SavedEventHandlerDelegate(this, e).
            sCodeEvent = sCodeEvent _
                & Environment.NewLine _
                & IIf(GenerateXmlComments, GetXmlComment(S_EVENT_NOTIFIER, "", False), GetStdComment(S_EVENT_NOTIFIER, False)) _
                & "protected virtual void On" & sEventName & "(" & sEventArgs & " e)" & Environment.NewLine _
                & "{" & Environment.NewLine _
                & "if (" & sEventHandlerLocation & " != null)" & Environment.NewLine _
                & "{" & Environment.NewLine _
                & sEventHandlerLocation & "(this, e);" & Environment.NewLine _
                & "}" & Environment.NewLine _
                & "}" & Environment.NewLine
            sCode = sCodeEvent

            GetEventCode = sCode
        End Function

    End Class

    ''' <summary>
    ''' An exception thrown during removal is ignored, and with nothing selected the list is left
    ''' unchanged.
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
    ''' FAddFields.GetData fills in the name and type when it returns True. The entry is stored as
    ''' "name : type", a format that the builder and btnRename_Click later split on ':'.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim sName As String = ""
        Dim sType As String = ""
        Dim frmFields As FAddFields
        Try
            frmFields = New FAddFields(m_oAppSettings_HKCU, m_dteMain)
            frmFields.Text = "Add Additional Event Arguments"
            If frmFields.GetData(m_eLanguageType, sName, sType) = True Then
                lstArgs.Items.Add(sName & " : " & sType)
            End If
        Catch ex As Exception
            ExceptionMessage("Exception while adding an argument.", ex)
        Finally
            frmFields = Nothing
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_bOK = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' If the name check fails, the dialog stays open with focus on the name box. Otherwise m_bOK
    ''' is set before Close, so GenerateCode goes on to insert once ShowDialog returns.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click

        Try
            If ControlTextIsValid(txtEventName.Text, True) = False Then
                txtEventName.Focus()
                Exit Sub
            End If
        Catch
        End Try

        Dim oSupp As New CSuppGlobal
        ' evaluate how many times we've invoked this feature
        If m_iTimes > 0 Then
            ' The warning is shown when m_iTimes is above zero, and the insert still goes ahead
            ' afterwards.
            oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        m_bOK = True
        Me.Close()

    End Sub

    Private Sub txtEventName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEventName.TextChanged
        ' Insert is enabled only for a name that is not blank after trimming.
        cmdInsert.Enabled = (txtEventName.Text.Trim.Length > 0)
    End Sub

    ''' <summary>
    ''' The Add, Rename and Remove buttons follow the check box. CheckIfEmpty runs last so it can
    ''' turn Rename and Remove back off when the list has no selection.
    ''' </summary>
    Private Sub chkArgs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkArgs.CheckedChanged
        lstArgs.Enabled = chkArgs.Checked
        If lstArgs.Enabled = False Then
            lstArgs.BackColor = System.Drawing.SystemColors.Control
        Else
            lstArgs.BackColor = System.Drawing.SystemColors.Window
        End If
        cmdAdd.Enabled = chkArgs.Checked
        btnRename.Enabled = chkArgs.Checked
        cmdRemove.Enabled = chkArgs.Checked
        CheckIfEmpty()
    End Sub

    ''' <summary>
    ''' Rename and Remove are enabled only when the list is enabled, has items and has a selection.
    ''' This keeps btnRename_Click from reading a missing entry.
    ''' </summary>
    Private Sub CheckIfEmpty()
        On Error Resume Next
        With lstArgs
            If (.Enabled = False) Or (.Items.Count = 0) Or .SelectedIndex < 0 Then
                cmdRemove.Enabled = False
                btnRename.Enabled = False
            Else
                cmdRemove.Enabled = True
                btnRename.Enabled = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' This repeats the list-state sync on activation. If loading the saved setting leaves chkArgs
    ''' unchanged, CheckedChanged never fires, and the controls would otherwise not match the check
    ''' box.
    ''' </summary>
    Private Sub EventDefinitionForm_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        lstArgs.Enabled = chkArgs.Checked
        If lstArgs.Enabled = False Then
            lstArgs.BackColor = System.Drawing.SystemColors.Control
        Else
            lstArgs.BackColor = System.Drawing.SystemColors.Window
        End If
        CheckIfEmpty()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_CSharpEventDef.htm")
        Catch exc As Exception
            ExceptionMessage("Exception while looking for help.", exc)
        End Try
    End Sub

    ''' <summary>
    ''' The selected entry is split back into name and type to prefill the dialog, and the entry is
    ''' replaced in place only when GetData returns True. Any exception, such as one from reading a
    ''' missing entry, is reported in a message.
    ''' </summary>
    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim sArgName As String = ""
        Dim sArgType As String = ""
        Dim frmFields As FAddFields
        Dim i As Integer
        Dim s(1) As String

        Try
            i = lstArgs.SelectedIndex
            s = CStr(lstArgs.Items(i)).Split(":"c)
            sArgName = s(0).Trim
            sArgType = s(1).Trim
            frmFields = New FAddFields(m_oAppSettings_HKCU, m_dteMain)
            frmFields.Text = "Rename Additional Arguments"
            If frmFields.GetData(m_eLanguageType, sArgName, sArgType) = True Then
                lstArgs.Items(i) = sArgName & " : " & sArgType
            End If
        Catch ex As Exception
            ExceptionMessage("Exception while renaming argument.", ex)
        Finally
            frmFields = Nothing
        End Try
    End Sub

    Private Sub lstArgs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstArgs.SelectedIndexChanged
        CheckIfEmpty()
    End Sub

    ''' <summary>
    ''' Focusing the name box selects its whole text, so typing replaces the existing name.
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

    ''' <summary>
    ''' Stored values are read back through CBool, so any nonzero value checks the box. When nothing
    ''' is stored, custom arguments default to off and the other three options default to on.
    ''' </summary>
    Private Sub LoadControlStatus()

        With m_oAppSettings_HKCU
            chkArgs.Checked = CBool(.GetSetting(S_REG_KEY, "CustomArguments", 0))
            ckbExplicit.Checked = CBool(.GetSetting(S_REG_KEY, "ExplicitImplementation", 1))
            chkEncloseTheInsertedTextInARegion.Checked = CBool(.GetSetting(S_REG_KEY, "EncloseInRegion", 1))
            chkGenerateComments.Checked = CBool(.GetSetting(S_REG_KEY, "GenerateXmlComments", 1))
        End With
    End Sub

    ''' <summary>
    ''' Check states are stored as 1 or 0, which LoadControlStatus reads back with CBool.
    ''' </summary>
    Private Sub SaveControlsStatus()
        With m_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "CustomArguments", IIf(chkArgs.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ExplicitImplementation", IIf(ckbExplicit.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))
        End With
    End Sub

    ''' <summary>
    ''' The hint timer is stopped and released first, so Elapsed cannot update the label of a
    ''' closing form. Each later step is wrapped separately, so a failure in one does not stop the
    ''' others or the base close.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not (oTmrDelayedHint Is Nothing) Then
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

    ''' <summary>
    ''' Keyboard focus sets the hint right away, while mouse movement goes through the delayed path
    ''' in SetDelayedHint. The Enter handlers below follow the same pattern.
    ''' </summary>
    Private Sub chkArgs_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkArgs.Enter
        lblHint.Text = sHintchkArgs
    End Sub

    Private Sub lstArgs_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstArgs.Enter
        lblHint.Text = sHintlstArgs
    End Sub

    Private Sub cmdAdd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Enter
        lblHint.Text = sHintcmdAdd
    End Sub

    Private Sub btnRename_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Enter
        lblHint.Text = sHintbtnRename
    End Sub

    Private Sub cmdRemove_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.Enter
        lblHint.Text = sHintcmdRemove
    End Sub

    Private Sub ckbExplicit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbExplicit.Enter
        lblHint.Text = sHintckbExplicit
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

    Private Sub cmdInsert_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    ''' <summary>
    ''' Errors are ignored throughout loading. Fonts are applied and hint texts filled in before
    ''' ClearDescription runs, because the hint path reads those fields.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        SetControlFont(txtEventName, m_dteMain)
        SetControlFont(lstArgs, m_dteMain)

        ' set variables for control hints
        SetHintVariables()

        ' init the bottom description
        ClearDescription(-1, -1)

    End Sub

    ''' <summary>
    ''' Opens the naming-standards editor of the shared name builder, whose rules GetStdArgumentName
    ''' applies when constructor parameters are named.
    ''' </summary>
    Private Sub btnStandards_Click(sender As Object, e As EventArgs) Handles btnStandards.Click
        Try
            m_oNS.Customize()
        Catch ex As Exception
            ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    Private Sub btnStandards_Enter(sender As Object, e As EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

#Region "Hint code"

    ''' <summary>
    ''' Created on first use in SetDelayedHint, so it is Nothing until the mouse first asks for a
    ''' hint.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ' internal variables for hints
    Private sDelayedHint As String
    ''' <summary>
    ''' Hint texts, filled once by SetHintVariables during OnLoad and read by both the Enter and
    ''' MouseMove handlers.
    ''' </summary>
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

    Private Sub SetHintVariables()
        sHinttxtEventName = "Enter here a valid name for the new event."
        sHintchkArgs = "Check this option if you want to provide additional event arguments."
        sHintlstArgs = "List of additional event arguments, which will be initialized through the custom event arguments type constructor."
        sHintcmdAdd = "Click to add a new event argument."
        sHintbtnRename = "Click to edit the selected event argument."
        sHintcmdRemove = "Click to remove the selected event argument."
        sHintckbExplicit = "Check this option if you want CodeSMART to generate explicit implementation code for the event accessor methods."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdInsert = "Click to close this dialog and insert the generated code into the active document window."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."
    End Sub

    Private Sub txtEventName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtEventName.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtEventName)
    End Sub

    Private Sub chkArgs_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkArgs.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkArgs)
    End Sub

    Private Sub lstArgs_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstArgs.MouseMove
        SetDelayedHint(e.X, e.Y, sHintlstArgs)
    End Sub

    Private Sub cmdAdd_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdAdd.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdAdd)
    End Sub

    Private Sub btnRename_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRename.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnRename)
    End Sub

    Private Sub cmdRemove_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdRemove.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdRemove)
    End Sub

    Private Sub ckbExplicit_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbExplicit.MouseMove
        SetDelayedHint(e.X, e.Y, sHintckbExplicit)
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

    Private Sub cmdInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdInsert)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdCancel)
    End Sub

    Private Sub btnStandards_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' An empty hint asks for the default text. The call with -1, -1 from OnLoad gets past the
    ''' position filter in ShowDescription.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' The timer restarts only when the requested hint differs from the pending one. Stop followed
    ''' by Start resets the 500 ms countdown, so the label changes only after the pointer has stayed
    ''' on one control for half a second. In VB an empty string equals Nothing, so the first empty
    ''' request starts no timer and leaves lblHint as it is.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        If ShowDescription(X, Y) = False Then
            Exit Sub
        End If

        If Not (sHint = sDelayedHint) Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' SynchronizingObject runs Elapsed on the form's UI thread, where lblHint may be
                ' changed safely.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped on the first tick, so each restart shows one hint; an empty pending
    ''' hint shows the default prompt.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    Private iX As Integer
    Private iY As Integer

    ''' <summary>
    ''' This filters out repeated calls from the same pointer position: it returns False when X and
    ''' Y equal the last stored pair. The pair -1, -1 always passes and is not stored.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf (iX = X And iY = Y) Then
            ShowDescription = False
        Else
            iX = X
            iY = Y
            ShowDescription = True
        End If
    End Function

    ''' <summary>
    ''' Moving over the form's own surface rather than a control requests the default prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, _
                         ByVal e As System.Windows.Forms.MouseEventArgs) _
                         Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

End Class
