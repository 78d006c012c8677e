#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region

#Region " Imports Statements "

Imports System.ComponentModel
Imports System.Timers

Imports SyvoRix.CodeSMART10.Globals
Imports EnvDTE
Imports EnvDTE80
Imports SyvoRix.CodeSMART10.AdvCodeBuilders.Globals_Local
Imports DraraRen
Imports AxCsNamingStandardsNet10

#End Region

Friend Class EventDefinitionForm
    Inherits System.Windows.Forms.Form

#Region " Constants Declarations "

    ''' <summary>
    ''' LoadControlStatus and SaveControlsStatus keep the per-user options under this key. Changing
    ''' it loses the choices saved so far.
    ''' </summary>
    Const S_REG_KEY As String = "AdvancedCodeBuilders\CSharpEventDefinition"
    Const S_DELEGATE_EVENT_XML As String = "This represents the delegate method prototype that" & vbCrLf & "event receivers must implement"
    Const S_DELEGATE_EVENT_STD As String = "Delegate method prototype that event receivers must implement"
    Const S_EVENT_XML As String = "TODO: Describe the purpose of this event here"
    Const S_EVENT_STD As String = "Main event definition"
    Const S_EVENT_CODE As String = "Explicit event definition with accessor methods"
    Const S_DELEGATE_LINKED_LIST_EXPLICIT As String = "Private delegate linked list (explicitly defined)"
    Const S_DELEGATE_LINKED_LIST_IMPLICIT As String = "Private delegate linked list (explicitly defined)"
    Const S_EVENT_NOTIFIER As String = "This is the method that is responsible for notifying" & vbCrLf & "receivers that the event occurred"
    Const S_EVENTARGS_CLS As String = "EventArgs derived type which holds the custom event fields"
    Const S_EVENTARGS_CLS_CONSTR As String = "Use this constructor to initialize the event arguments" & vbCrLf & "object with the custom event fields"
    Const S_EVENTARGS_CLS_FIELD As String = "TODO: Describe the purpose of this event argument here"

#End Region

#Region " Class Level Declarations "

    ''' <summary>
    ''' Shared, so every instance sees the objects passed to the most recent Init.
    ''' </summary>
    Private Shared m_dteMain As DTE2
    Private Shared m_addinMain As AddIn
    Private Shared m_oAppSettings_HKCU As CAppSettings
    Private Shared m_oAppSettings_HKLM As CAppSettings
    Private Shared m_oDBServer As DbServer
    Private Shared m_DBPers As DAO.Database
    Private Shared m_DBTeam As DAO.Database
    Private Shared m_Workspace As DAO.Workspace

    Private m_oFormRestore As FormRestore
    Private m_TextDoc As TextDocument
    Private m_CodeType As EnvDTE.CodeType
    Private m_bOK As Boolean
    Private m_iTimes As Integer
    Private m_eLanguageType As ELanguageType
    Private m_oSupp As CSuppGlobal = New CSuppGlobalClass
    Private Shared m_oNS As CNameBuilder

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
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

#End Region

    Public Sub New()
        MyBase.New()

        'Required by the Windows Form Designer
        InitializeComponent()

    End Sub

#Region " Public Class Methods "

    'Entry point for outside world to get access to main form elements
    Public Function Init(ByVal DteObject As DTE2, _
                         ByVal AddinObject As AddIn, _
                         ByVal AppSettingsObject_HKCU As CAppSettings, _
                         ByVal AppSettingsObject_HKLM As CAppSettings, _
                         ByVal oDBServer As DbServer, _
                         ByVal oWorkspace As DAO.Workspace, _
                         ByVal iTimes As Integer) As Boolean

        'Used to store the methods to insert into
        Dim oNamespace As CodeNamespace = Nothing
        Dim oCodeType As EnvDTE.CodeType = Nothing

        'Initialization code
        m_dteMain = DteObject
        m_addinMain = AddinObject

        'Track the settings and database server objects
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer

        'Track individual database objects as well
        m_DBPers = oDBServer.gDbCode
        m_DBTeam = oDBServer.gDbTeam

        'Track the parent workspace from which these database objects were spawned
        m_Workspace = oWorkspace

        m_oSupp.InitHtmlHelp()

        'Times CodeSMART has been opened
        m_iTimes = iTimes

        'This builder always targets C# code
        m_eLanguageType = ELanguageType.eltCSharp

        'Create a new instance of the naming standards library and initialize it
        m_oNS = New CNameBuilderClass
        ' m_oNS is Shared so the nested CGenerateCSCode can call it. Each Init replaces the
        ' instance.
        m_oNS.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_DBPers, m_DBTeam, m_Workspace)

        'Continue only if the insertion point is valid
        If CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, oNamespace,
                                True, True, False) Then

            ' oCodeType and m_TextDoc are read after CheckInsertionPoint returns True, so that
            ' call is where they get their values. Structs, modules and enums are rejected, and
            ' any other kind is accepted.
            Select Case oCodeType.Kind
                Case EnvDTE.vsCMElement.vsCMElementStruct, _
                     EnvDTE.vsCMElement.vsCMElementModule, _
                     EnvDTE.vsCMElement.vsCMElementEnum
                    MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                    Return False

                ' m_CodeType is set only on this path. GenerateCode uses it, so it must only be
                ' called after Init returned True.
                Case Else : m_CodeType = oCodeType
            End Select

            'Get the previously set button and control status
            LoadControlStatus()

            'Return success
            Return True

        Else : Return False

        End If

    End Function

    Public Sub GenerateCode()

        Dim sCSIndent As String = ""

        'Show the dialog and work with the generated code
        Me.ShowDialog()
        ' m_bOK becomes True only in cmdInsert_Click after the name passes validation. Cancel,
        ' Escape or the window's close button leave it False, so nothing is inserted and no
        ' settings are saved.
        If Not m_bOK Then Exit Sub

        'Save the controls' status
        SaveControlsStatus()

        'Get indentation
        sCSIndent = GetCSIndent(m_CodeType, Nothing)

        'Initialize a new code generation class
        Dim oGenerate As New CGenerateCSCode(txtEventName.Text, m_CodeType.Name, chkArgs.Checked, lstArgs, ckbExplicit.Checked, sCSIndent, chkGeneric.Checked)

        'Return the generated code
        Dim sInsertCode As String = oGenerate.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked)

        'Insert the code in the text buffer
        Try

            ' One undo context groups the insertion and the formatting, so a single undo removes
            ' the whole block. Finally closes the context even when an error occurs.
            m_dteMain.UndoContext.Open("Implement C# event definition code for: " & txtEventName.Text)

            ' The code is inserted at the end point of the type's body.
            Dim ep As TextPoint = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody)

            'Get the insertion point of the code
            Dim epInsp As EditPoint = ep.CreateEditPoint

            'Make sure the insertion point is a virtual copy of the previous location
            Dim epVirtInsp As EditPoint = epInsp.CreateEditPoint

            'Store the line of the insertion point
            Dim lEditLine As Integer = epInsp.Line
            ' Only the copy moves to column 1, so the text goes in before whatever that line
            ' already holds. epInsp still records the line.
            epVirtInsp.StartOfLine()

            'Insert the generated code at the insertion point
            epVirtInsp.Insert(sInsertCode)

            'Return back to the original location and do a smart format on the inserted code
            epInsp.MoveToLineAndOffset(lEditLine, 1)
            ' After Insert, epVirtInsp sits at the end of the inserted text, so the formatting
            ' covers exactly the new lines.
            epInsp.SmartFormat(epVirtInsp)

            'Place the cursor on the first line of the inserted code
            Dim sel As TextSelection = m_TextDoc.Selection

            'Move the selection to the start of the inserted code
            sel.MoveToLineAndOffset(lEditLine, 1, False)
            ' lEditLine is the first inserted line, so the caret lands at the start of the
            ' generated code.
            sel.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowCentered)

        Catch ex As Exception
            'Signal the error condition
            Utils.ExceptionMessage("Exception while inserting the generated code.", ex)

        Finally

            'Dismiss the undo context
            If (m_dteMain.UndoContext.IsOpen) Then m_dteMain.UndoContext.Close()

        End Try

    End Sub

#End Region

#Region "Control Manipulation Methods"

    'Remove the selected argument from the 'arguments list'
    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.Click

        'Reference the 'fields list' index on which the 'Remove' button was clicked,
        'and if the index is valid, remove this item from the list, NO MATTER WHAT!
        Try

            ' SelectedIndex is -1 when nothing is selected, and RemoveAt(-1) would throw.
            If lstArgs.SelectedIndex > -1 Then lstArgs.Items.RemoveAt(lstArgs.SelectedIndex)

        Catch
            'Let the debugging perspective deal with edge code errors

        End Try

    End Sub

    'Responsible to add one additional variable in the 'fields list' 
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        'Initialization code
        Dim sType As String = ""        'Variable type to define
        Dim sName As String = ""        'The variable name

        Try

            'Show the 'Add fields' form and get the fields definition tag
            Dim frm As New FAddFields(m_oAppSettings_HKCU, m_dteMain)
            frm.Text = "Add Additional Event Arguments"

            ' Nothing is added unless GetData returns True.
            If frm.GetData(m_eLanguageType, sName, sType) Then
                'Add the field in the 'fields list'
                lstArgs.Items.Add(sName & " : " & sType)
            End If

        Catch ex As Exception

            'Signal the error condition
            Utils.ExceptionMessage("Exception while adding an argument.", ex)

        Finally

        End Try

    End Sub

    'Close the dialog without creating the object and without generating code in the text buffer
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        m_bOK = False
        Me.Close()

    End Sub

    Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Click

        'Make sure the event name is valid
        Try

            ' An invalid name keeps the dialog open with focus on the name, and m_bOK stays False.
            If Not ControlTextIsValid(txtEventName.Text, True) Then
                txtEventName.Focus()
                Exit Sub
            End If

        Catch
            'Let the debugging perspective deal with edge code errors

        End Try

        'Set the return flag to TRUE and close the form
        m_bOK = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Names made only of spaces keep Insert disabled. Full validation waits for cmdInsert_Click.
    ''' </summary>
    Private Sub txtEventName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEventName.TextChanged
        'Enable the 'insert' button only when some text has been typed in the 'event name' control
        cmdInsert.Enabled = txtEventName.Text.Trim.Length > 0
    End Sub

    Private Sub chkArgs_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkArgs.CheckedChanged

        'Enable or disable the list based on the 'give additional args' checkmark
        lstArgs.Enabled = chkArgs.Checked
        'Adjust the background colors based on the control status
        If Not lstArgs.Enabled Then
            lstArgs.BackColor = System.Drawing.SystemColors.Control
        Else
            lstArgs.BackColor = System.Drawing.SystemColors.Window
        End If

        cmdAdd.Enabled = chkArgs.Checked
        ' These provisional values are corrected by CheckIfEmpty right below.
        btnRename.Enabled = chkArgs.Checked 'Is SELECTION dependent (below)
        cmdRemove.Enabled = chkArgs.Checked 'Is SELECTION dependent (below)

        'Enable or disable the 'Remove' button based on the selection status of the list
        CheckIfEmpty()

    End Sub

    Private Sub CheckIfEmpty()

        'Enable or disable the 'Remove' button based on the selection status of the list
        On Error Resume Next
        With lstArgs
            ' Edit and Delete need an enabled list, at least one item and a selection. Every
            ' handler that changes any of these calls this method.
            If Not .Enabled Or .Items.Count = 0 Or .SelectedIndex < 0 Then
                cmdRemove.Enabled = False
                btnRename.Enabled = False
            Else
                cmdRemove.Enabled = True
                btnRename.Enabled = True
            End If
        End With

    End Sub

    ''' <summary>
    ''' This re-syncs the list and buttons each time the form regains focus, including after the
    ''' FAddFields dialog closes.
    ''' </summary>
    Private Sub EventDefinitionForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'Adjust the background colors based on the control status
        lstArgs.Enabled = chkArgs.Checked
        If Not lstArgs.Enabled Then
            lstArgs.BackColor = System.Drawing.SystemColors.Control
        Else
            lstArgs.BackColor = System.Drawing.SystemColors.Window
        End If
        'Enable or disable the 'Remove' button based on the selection status of the list
        CheckIfEmpty()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_CSharpEventDef.htm")

        Catch ex As Exception

            'Display some error message to the user
            Utils.ExceptionMessage("Exception while looking for help.", ex)

        End Try

    End Sub

    Private Sub btnRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Click

        'Initialization code
        Dim sType As String = ""        'Variable type to define
        Dim sName As String = ""        'The variable name
        Dim narrData() As String = New String() {"", ""}
        Dim ifld As Integer             'Current item index

        Try

            'Get the value of the currently selected item
            ifld = lstArgs.SelectedIndex
            ' This relies on the "name : type" format. Edit is enabled only with a selection, so
            ' ifld is not -1 here.
            narrData = CStr(lstArgs.Items(ifld)).Split(New Char() {":"c})

            sName = narrData(0).Trim        'The variable name
            sType = narrData(1).Trim        'Variable type to define

            'Show the 'Add fields' form and get the fields definition tag
            Dim frm As New FAddFields(m_oAppSettings_HKCU, m_dteMain)
            frm.Text = "Rename Additional Arguments"

            ' The item is replaced only when GetData returns True.
            If frm.GetData(m_eLanguageType, sName, sType) Then
                'Rename the item in the 'args list'
                lstArgs.Items(ifld) = sName & " : " & sType
            End If

        Catch ex As Exception

            'Signal the error condition
            Utils.ExceptionMessage("Exception while renaming argument.", ex)

        Finally

        End Try
    End Sub

    Private Sub lstArgs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstArgs.SelectedIndexChanged
        'Enable or disable the 'Remove' button based on the selection status of the list
        CheckIfEmpty()
    End Sub

    Private Sub txtEventName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEventName.Enter
        'Show corresponding hint
        lblHint.Text = sHinttxtEventName
        'Select the text box content
        With txtEventName
            If .Text.Length > 0 Then
                ' Selecting the whole text lets typing replace the default "MyEvent" at once.
                .SelectionStart = 0
                .SelectionLength = .TextLength
            End If
        End With
    End Sub

    'Get the values and set the controls on this form
    Private Sub LoadControlStatus()

        'Initialization code
        Dim oReg As CAppSettings = m_oAppSettings_HKCU

        'Set the controls' status
        chkArgs.Checked = CBool(oReg.GetSetting(S_REG_KEY, "CustomArguments", 0))
        ' When no value is saved, custom arguments default to off and the other options to on.
        ' SaveControlsStatus writes them back as 1 or 0 under the same value names.
        ckbExplicit.Checked = CBool(oReg.GetSetting(S_REG_KEY, "ExplicitImplementation", 1))
        chkGeneric.Checked = CBool(oReg.GetSetting(S_REG_KEY, "Generic", 1))
        chkEncloseTheInsertedTextInARegion.Checked = CBool(oReg.GetSetting(S_REG_KEY, "EncloseInRegion", 1))
        chkGenerateComments.Checked = CBool(oReg.GetSetting(S_REG_KEY, "GenerateXmlComments", 1))

        oReg = Nothing

    End Sub

    'Save the status of the application's variables
    Private Sub SaveControlsStatus()

        'Save the controls' status
        Dim oReg As CAppSettings = m_oAppSettings_HKCU
        ' IIf yields 1 or 0 as Object, which LoadControlStatus reads back with CBool.
        oReg.SaveSetting(S_REG_KEY, "CustomArguments", IIf(chkArgs.Checked, 1, 0))
        oReg.SaveSetting(S_REG_KEY, "ExplicitImplementation", IIf(ckbExplicit.Checked, 1, 0))
        oReg.SaveSetting(S_REG_KEY, "Generic", IIf(chkGeneric.Checked, 1, 0))
        oReg.SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
        oReg.SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))

    End Sub

#End Region

    ''' <summary>
    ''' The hint timer is stopped first so it cannot fire into a closing form. Each step is wrapped
    ''' so that one failure does not block the rest of the closing.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        'Terminate the delayed hint generating timer, if still alive
        If Not Me.oTmrDelayedHint Is Nothing Then
            Try : Me.oTmrDelayedHint.Stop()
            Catch
            End Try
            Me.oTmrDelayedHint = Nothing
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

    Private Sub chkArgs_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkArgs.Enter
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
        Me.lblHint.Text = Me.sHintcmdHelp
    End Sub

    Private Sub cmdInsert_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next

        ' MyBase.OnLoad raises Load, so EventDefinitionForm_Load restores the position before the
        ' fonts and hints below are set.
        MyBase.OnLoad(e)

        'Use the main CodeSMART font for all controls on this form
        SetControlFont(Me.txtEventName, m_dteMain)
        SetControlFont(Me.lstArgs, m_dteMain)

        'Initialize the form's hint variables
        SetHintVariables()

        'Clear the default hint label on the bottom of the window
        ClearDescription(-1, -1)

    End Sub

    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click

        Try
            m_oNS.Customize()
        Catch ex As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    Private Sub chkGeneric_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGeneric.Enter
        lblHint.Text = sHintchkGeneric
    End Sub

#Region " Form Description Area Logic "

    Private Sub SetHintVariables()

        'Initialize all hint variables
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
        sHintchkGeneric = "Check this option if you want CodeSMART to use the 'EventHandler<T>' generic delegate in defining the new event."

    End Sub

    Private Sub txtEventName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtEventName.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHinttxtEventName)
    End Sub

    Private Sub chkArgs_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkArgs.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkArgs)
    End Sub

    Private Sub lstArgs_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstArgs.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintlstArgs)
    End Sub

    Private Sub cmdAdd_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdAdd.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintcmdAdd)
    End Sub

    Private Sub btnRename_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRename.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintbtnRename)
    End Sub

    Private Sub cmdRemove_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdRemove.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintcmdRemove)
    End Sub

    Private Sub ckbExplicit_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbExplicit.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintckbExplicit)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintcmdHelp)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintcmdInsert)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintcmdCancel)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintbtnStandards)
    End Sub

    Private Sub chkGeneric_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGeneric.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkGeneric)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        'Set the default string
        Me.SetDelayedHint(X, Y, "Select or move your mouse over a setting to see a quick explanation here.")
    End Sub

    ''' <summary>
    ''' A new hint restarts the 500 ms countdown, so it appears only after the mouse pauses that
    ''' long. The same hint, or a repeated position, changes nothing.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")

        'Show a new description after the mouse has paused for at least 500 ms
        If Me.ShowDescription(X, Y) AndAlso (sHint <> Me.sDelayedHint) Then

            'Save the last delayed hint
            Me.sDelayedHint = sHint

            If Me.oTmrDelayedHint Is Nothing Then
                Me.oTmrDelayedHint = New System.Timers.Timer
                Me.oTmrDelayedHint.Interval = 500
                Me.oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop followed by Start resets the countdown, so it does not run on from an earlier
            ' move.
            Me.oTmrDelayedHint.Stop()
            Me.oTmrDelayedHint.Start()

        End If

    End Sub


    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        'Show previously set description
        On Error Resume Next

        ' Stopping here makes each countdown fire once. With the timer's default AutoReset, it
        ' would otherwise repeat every 500 ms.
        Me.oTmrDelayedHint.Stop()

        ' sDelayedHint is always assigned before the timer first starts. An empty hint shows the
        ' default text.
        If Me.sDelayedHint.Length > 0 Then
            Me.lblHint.Text = Me.sDelayedHint
        Else
            Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        Static iLastX As Integer
        Static iLastY As Integer

        ' (-1, -1) always passes. ClearDescription uses it from OnLoad to queue the default hint
        ' without a mouse position.
        If (X = -1) And (Y = -1) Then
            Return True
        Else
            ' The Static values persist across calls, so repeated MouseMove events at the same
            ' point are ignored.
            If (iLastX = X) And (iLastY = Y) Then
                Return False
            Else
                iLastX = X
                iLastY = Y
                Return True
            End If
        End If

    End Function

    Private Sub EventDefinitionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Initialize the form positions
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        ' OnClosing saves the position through the same m_oFormRestore and then releases it.
        m_oFormRestore.GetPosition(Me)

    End Sub

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

#Region " Code Generation Class "

    ''' <summary>
    ''' Builds the C# text from the dialog choices. It reads the shared naming standards object, so
    ''' Init must have run first.
    ''' </summary>
    Private Class CGenerateCSCode

        Private sEventName As String = ""
        Private sClassName As String = ""
        Private bArgs As Boolean
        Private lstFields As System.Windows.Forms.ListBox
        Private bExplicit As Boolean
        Private sCSIndent As String = ""
        Private bGeneric As Boolean
        Private sEventArgs As String = ""

        Public Sub New(ByVal ssEventName As String, _
                       ByVal ssClassName As String, _
                       ByVal bbArgs As Boolean, _
                       ByVal listboxFields As System.Windows.Forms.ListBox, _
                       ByVal bbExplicit As Boolean, _
                       ByVal CSIndent As String, _
                       ByVal bbGeneric As Boolean)

            'Store the code generation settings
            sEventName = ssEventName
            sClassName = ssClassName
            bArgs = bbArgs
            ' The ListBox itself is kept, so its items are read when GetCode runs rather than when
            ' this object is created.
            lstFields = listboxFields
            bExplicit = bbExplicit
            sCSIndent = CSIndent
            bGeneric = bbGeneric

            'Use a custom event arguments type only when custom arguments were given
            If bArgs And lstFields.Items.Count > 0 Then
                ' For example, "MyEvent" gives "MyEventEventArgs". This name is used for the class
                ' and in the delegate and raising-method signatures.
                sEventArgs = sEventName & "EventArgs"
            Else
                sEventArgs = "System.EventArgs"
            End If

        End Sub

        'Return the whole generated code
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String

            ' The output order is: arguments class, delegate, event, then the raising method.
            Dim sCode As String = GetClassDelegateCode(GenerateXmlComments) & GetEventCode(GenerateXmlComments)

            If EncloseInRegion Then
                ' For the event "MyEvent", the region title is "'MyEvent' event definition code".
                sCode = ApplyRegion(sCode, "'" & sEventName & "' event definition code", ELanguageType.eltCSharp, sCSIndent)
            End If

            sCode &= Environment.NewLine
            Return sCode

        End Function

        'Generate the custom event arguments type and the delegate
        Private Function GetClassDelegateCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sResult As String = ""
            Dim sCode As String = ""

            ' This must match the test in the constructor that chose sEventArgs, or the signatures
            ' would name a class that is never emitted.
            If bArgs And lstFields.Items.Count > 0 Then

                sCode = sCode & Environment.NewLine &
                    CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_EVENTARGS_CLS, "", False), Utils.GetStdComment(S_EVENTARGS_CLS, False))) &
                    "public class " & sEventArgs & " : System.EventArgs" & Environment.NewLine &
                    "{" & Environment.NewLine &
                    CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_EVENTARGS_CLS_CONSTR, "", False), Utils.GetStdComment(S_EVENTARGS_CLS_CONSTR, False))) &
                    "public " & sEventArgs & "("

                Dim iField As Integer
                Dim narrData() As String = New String(1) {}

                'Constructor arguments
                For iField = 0 To lstFields.Items.Count - 1
                    ' Items are "name : type" strings written by cmdAdd_Click and btnRename_Click.
                    ' Part 0 is the field name and part 1 is its type.
                    narrData = lstFields.Items(iField).ToString.Split(New Char() {":"c})
                    Dim sArgName As String = ""
                    Try
                        sArgName = m_oNS.GetStdArgumentName(narrData(0).Trim, narrData(1).Trim, EFileType.EFile_CSharp)
                    Catch ex As Exception
                        ' If the naming standards library throws, name and type are joined the
                        ' same way as for a clashing name.
                        sArgName = narrData(0).Trim & narrData(1).Trim
                    Finally
                        ' A standard name equal to the field name, ignoring case, would clash with
                        ' the field, so the type is appended instead. For example, "count : int"
                        ' gives the parameter "countint".
                        If sArgName.Trim.ToLower.Equals(narrData(0).Trim.ToLower) Then
                            sArgName = narrData(0).Trim & narrData(1).Trim
                        End If
                    End Try
                    sCode = sCode & narrData(1).Trim & " " & sArgName & ", "
                Next

                ' Length - 2 drops the ", " left after the last parameter. This branch needs at
                ' least one field, so the loop above always leaves that ", " behind.
                sCode = sCode.Substring(0, sCode.Length - 2)
                sCode = sCode & ")" & Environment.NewLine & "{" & Environment.NewLine

                'Constructor body
                For iField = 0 To lstFields.Items.Count - 1
                    narrData = lstFields.Items(iField).ToString.Split(New Char() {":"c})
                    Dim sArgName As String = ""
                    Try
                        sArgName = m_oNS.GetStdArgumentName(narrData(0).Trim, narrData(1).Trim, EFileType.EFile_CSharp)
                    Catch ex As Exception
                        sArgName = narrData(0).Trim & narrData(1).Trim
                    Finally
                        If sArgName.Trim.ToLower.Equals(narrData(0).Trim.ToLower) Then
                            sArgName = narrData(0).Trim & narrData(1).Trim
                        End If
                    End Try
                    sCode = sCode & "this." & narrData(0).Trim & " = " & sArgName & ";" & Environment.NewLine
                Next

                sCode = sCode & "}" & Environment.NewLine & Environment.NewLine

                'Event argument fields
                For iField = 0 To lstFields.Items.Count - 1
                    narrData = lstFields.Items(iField).ToString.Split(New Char() {":"c})
                    ' The fields are public readonly, which the generated constructor is still
                    ' allowed to assign.
                    sCode = sCode &
                        CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_EVENTARGS_CLS_FIELD, "", False), "")) &
                        "public readonly " & narrData(1).Trim & " " & narrData(0).Trim & ";" & Environment.NewLine & Environment.NewLine
                Next

                sCode = sCode & "}" & Environment.NewLine

            End If

            ' With the generic option, EventHandler<T> is used and no named delegate is emitted.
            ' Otherwise the delegate is named after the event, e.g. "MyEventEventHandler".
            If Not bGeneric Then
                sCode = sCode & Environment.NewLine &
                    CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_DELEGATE_EVENT_XML, "", False), Utils.GetStdComment(S_DELEGATE_EVENT_STD, False))) &
                    "public delegate void " & sEventName & "EventHandler(object sender, " & sEventArgs & " args);" & Environment.NewLine
            End If

            sResult = sCode
            Return sResult

        End Function

        'Generate the event definition and the method that raises the event
        Private Function GetEventCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sResult As String = ""
            Dim sCode As String = ""
            Dim sDelegateName As String = ""

            ' In C#, an event with explicit add/remove accessors cannot be invoked by its own
            ' name. The raising method must therefore call the private backing delegate, while a
            ' field-like event is invoked directly.
            If Not bGeneric Then

                If bExplicit Then
                    sCode = sCode & Environment.NewLine &
                        Utils.GetStdComment(S_DELEGATE_LINKED_LIST_EXPLICIT, False) &
                        "private " & sEventName & "EventHandler " & sEventName & "EventHandlerDelegate;" & Environment.NewLine & Environment.NewLine &
                        CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_EVENT_XML, "", False), Utils.GetStdComment(S_EVENT_STD, False))) &
                        "public event " & sEventName & "EventHandler " & sEventName & Environment.NewLine &
                        "{" & Environment.NewLine &
                        Utils.GetStdComment(S_EVENT_CODE, False) &
                        "add" & Environment.NewLine &
                        "{" & Environment.NewLine &
                        sEventName & "EventHandlerDelegate = (" & sEventName & "EventHandler) Delegate.Combine(" & sEventName & "EventHandlerDelegate, value); " & Environment.NewLine &
                        "}" & Environment.NewLine &
                        "remove" & Environment.NewLine &
                        "{" & Environment.NewLine &
                        sEventName & "EventHandlerDelegate = (" & sEventName & "EventHandler) Delegate.Remove(" & sEventName & "EventHandlerDelegate, value); " & Environment.NewLine &
                        "}" & Environment.NewLine &
                        "}" & Environment.NewLine
                    ' The raising method below invokes this backing field, not the event.
                    sDelegateName = sEventName & "EventHandlerDelegate"
                Else
                    sCode = sCode & Environment.NewLine &
                        CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_EVENT_XML, "", False), Utils.GetStdComment(S_EVENT_STD, False))) &
                        "public event " & sEventName & "EventHandler " & sEventName & ";" & Environment.NewLine
                    ' A field-like event can be invoked through its own name.
                    sDelegateName = sEventName
                End If

                ' An event with no subscribers is null, and invoking it would throw, hence the
                ' null test in the generated method.
                sCode = sCode & Environment.NewLine &
                    CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_EVENT_NOTIFIER, "", False), Utils.GetStdComment(S_EVENT_NOTIFIER, False))) &
                    "protected virtual void On" & sEventName & "(" & sEventArgs & " e)" & Environment.NewLine &
                    "{" & Environment.NewLine &
                    "if (" & sDelegateName & " != null)" & Environment.NewLine &
                    "{" & Environment.NewLine &
                    sDelegateName & "(this, e);" & Environment.NewLine &
                    "}" & Environment.NewLine &
                    "}" & Environment.NewLine
                sResult = sCode

            Else

                If bExplicit Then
                    sCode = sCode & Environment.NewLine &
                        Utils.GetStdComment(S_DELEGATE_LINKED_LIST_EXPLICIT, False) &
                        "private EventHandler <" & sEventArgs & "> " & sEventName & "EventHandlerDelegate;" & Environment.NewLine & Environment.NewLine &
                        CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_EVENT_XML, "", False), Utils.GetStdComment(S_EVENT_STD, False))) &
                        "public event EventHandler <" & sEventArgs & "> " & sEventName & Environment.NewLine &
                        "{" & Environment.NewLine &
                        Utils.GetStdComment(S_EVENT_CODE, False) &
                        "add" & Environment.NewLine &
                        "{" & Environment.NewLine &
                        sEventName & "EventHandlerDelegate = (EventHandler <" & sEventArgs & ">) Delegate.Combine(" & sEventName & "EventHandlerDelegate, value); " & Environment.NewLine &
                        "}" & Environment.NewLine &
                        "remove" & Environment.NewLine &
                        "{" & Environment.NewLine &
                        sEventName & "EventHandlerDelegate = (EventHandler <" & sEventArgs & ">) Delegate.Remove(" & sEventName & "EventHandlerDelegate, value); " & Environment.NewLine &
                        "}" & Environment.NewLine &
                        "}" & Environment.NewLine
                    ' The raising method below invokes this backing field, not the event.
                    sDelegateName = sEventName & "EventHandlerDelegate"
                Else
                    sCode = sCode & Environment.NewLine &
                        CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_EVENT_XML, "", False), Utils.GetStdComment(S_EVENT_STD, False))) &
                        "public event EventHandler <" & sEventArgs & "> " & sEventName & ";" & Environment.NewLine
                    ' A field-like event can be invoked through its own name.
                    sDelegateName = sEventName
                End If

                sCode = sCode & Environment.NewLine &
                    CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_EVENT_NOTIFIER, "", False), Utils.GetStdComment(S_EVENT_NOTIFIER, False))) &
                    "protected virtual void On" & sEventName & "(" & sEventArgs & " e)" & Environment.NewLine &
                    "{" & Environment.NewLine &
                    "if (" & sDelegateName & " != null)" & Environment.NewLine &
                    "{" & Environment.NewLine &
                    sDelegateName & "(this, e);" & Environment.NewLine &
                    "}" & Environment.NewLine &
                    "}" & Environment.NewLine
                sResult = sCode

            End If

            Return sResult

        End Function

    End Class

#End Region

End Class
