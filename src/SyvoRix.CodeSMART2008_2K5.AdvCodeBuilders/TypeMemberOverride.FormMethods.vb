' Runs a modal dialog in which the user picks overridable members from the base types of a code
' class, then inserts code for them just before the end of that class's body. GenerateCode creates
' a CGenerateCode bound to the form's tree and list, fills the tree with base types, restores
' saved options, and blocks in ShowDialog. While the dialog is open, selecting a base node lists
' its members, and checking a member adds a base-and-member key to the generator's override list.
' The button handlers set m_bOK, which decides whether the code is fetched and inserted as a
' single undo step. Mouse moves over the controls queue hint texts that a 500 ms timer writes into
' lblHint.
#Region " Imports "

Option Explicit On 
Option Infer Off


Imports EnvDTE

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Standards

#End Region

Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

#Region " Class Local Variables "

    '------------------------------------------------------------
    'Class local variables
    '------------------------------------------------------------
    'Topic: CodeSMART_htm_reference.chm::/htm/AdvCodeBuilders_MemberOverride.htm

    '----------
    'Controls
    '----------

    '----------
    'Objects
    '----------

    '----------
    ' Values
    '----------

    Private WithEvents oTmrDelayedHint As System.Timers.Timer

#End Region

#Region " Class Exposed Methods "

    ''' <summary>
    ''' Must be called once per dialog: the generator is built and loaded before the form is shown,
    ''' and everything after ShowDialog runs only once the user has closed the form.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType)
        '------------------------------------------------------------
        'Shows the dialog, adds generated elements to code
        '------------------------------------------------------------
        m_eLanguageType = eeLanguageType

        m_dteMain.StatusBar.Text = "Loading information..."

        'setup code generator
        m_GenCode = New CGenerateCode(m_CodeType, tvw, lst, m_oNS, m_eLanguageType)

        m_GenCode.UseFullName = chkUseFullName.Checked

        'attempt to load class/interface information
        m_GenCode.LoadInformation()

        m_dteMain.StatusBar.Text = "Ready"

        'Load the global user variables from app settings
        With m_oAppSettings_HKCU

            ' The ratio is stored as whole thousandths of the panel width, so the default "400"
            ' gives 400 / 1000 = 0.4.
            m_SplitterRatio = CInt(.GetSetting(S_REG_KEY, "SplitterRatio", "400")) / 1000

            ' Setting a checkbox here raises CheckedChanged, which pushes the value into m_GenCode
            ' and redraws the tree node texts; the flags are stored as 1 or 0.
            chkUseFullName.Checked = CBool(.GetSetting(S_REG_KEY, "UseFullName", 0))
            chkGenerateComments.Checked = CBool(.GetSetting(S_REG_KEY, "GenerateComments", 1))
            chkEncloseTheInsertedTextInARegion.Checked = CBool(.GetSetting(S_REG_KEY, "EncloseInRegion", 1))

        End With

        ' Keeps the ratio strictly between 0 and 1, so a corrupt, zero or oversized stored value
        ' falls back to 0.4 and the tree can never take the whole panel or none of it.
        If Not (m_SplitterRatio > 0 And m_SplitterRatio < 1) Then
            m_SplitterRatio = 0.4
        End If

        ' For example, a 750-pixel panel with ratio 0.4 gives a tree 300 pixels wide.
        tvw.Width = CInt(pnlPanel1.Width * m_SplitterRatio)
        lblLabel1.Left = lst.Left + 11

        ' Only the wording changes with the language; VB uses the #Region / #End Region form and
        ' other languages the lowercase #region / #endregion form.
        With chkEncloseTheInsertedTextInARegion
            If m_eLanguageType = ELanguageType.eltVBasic Then
                .Text = "&Enclose generated code between #Region / #End Region"
            Else
                .Text = "&Enclose generated code between #region / #endregion"
            End If
        End With

        ' Insert stays disabled until at least one member is in the override list; lst_ItemCheck
        ' keeps this in step afterwards.
        btnInsert.Enabled = (m_GenCode.OverrideListCount > 0)

        m_dteMain.StatusBar.Text = ""

        ' Blocks until the form closes; btnInsert_Click or btnCancel_Click has set m_bOK by the
        ' time control returns here.
        Me.ShowDialog()

        'Retrieve the current user screen preferences
        With m_oAppSettings_HKCU

            ' The splitter position is saved whether the dialog was confirmed or cancelled. For
            ' example, a splitter at 300 in a 750-pixel panel is stored as "400".
            m_SplitterRatio = splitter1.Left / pnlPanel1.Width
            If Not (m_SplitterRatio > 0 And m_SplitterRatio < 1) Then
                m_SplitterRatio = 0.4
            End If
            .SaveSetting(S_REG_KEY, "SplitterRatio", CStr(CInt(m_SplitterRatio * 1000)))

        End With

        ' When the dialog was cancelled, the option checkboxes are not saved and no code is
        ' inserted.
        If Not m_bOK Then
            Exit Sub
        End If

        'Retrieve the current user selections
        With m_oAppSettings_HKCU

            ' IIf turns each checkbox into 1 or 0, the same form in which GenerateCode reads them
            ' back.
            .SaveSetting(S_REG_KEY, "UseFullName", IIf(chkUseFullName.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "GenerateComments", IIf(chkGenerateComments.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))

        End With


        Dim sCode As String
        Dim oEndPt As EditPoint
        Dim oStartPt As EditPoint
        Dim iLine As Integer

        ' Opening the undo context inside the Try makes the Finally close it whenever the code
        ' inside fails or completes.
        Try

            ' The whole insertion forms one undo step. Errors inside are shown by the
            ' Catch, and the Finally always closes the context.
            m_dteMain.UndoContext.Open("Implement member override for: " & m_CodeType.Name, False)

            sCode = ""
            ' The two checkbox states decide whether region markers and descriptive comments are
            ' part of the generated text.
            sCode = m_GenCode.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked)

            'Find the right place inside the class
            oEndPt = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint

            ' The line of the body's end point is remembered because the inserted text shifts that
            ' point; the line is later used both for formatting and for placing the cursor.
            iLine = oEndPt.Line

            'Insert the method or property and format it

            oStartPt = oEndPt.CreateEditPoint

            ' Moving to the start of the closing line makes the new code go in front of the body's
            ' closing text, not after its indentation.
            oStartPt.StartOfLine()
            oStartPt.Insert(sCode)

            ' Insert leaves oStartPt after the inserted text, so moving oEndPt back to the
            ' remembered line makes the two points enclose exactly the new code.
            oEndPt.MoveToLineAndOffset(iLine, 1)

            ' Formats only the range between the two points, so the rest of the document keeps its
            ' layout.
            oEndPt.SmartFormat(oStartPt)

            Dim oDoc As TextSelection = m_TextDoc.Selection

            ' Position cursor at the start of the inserted code
            oDoc.MoveToLineAndOffset(iLine, 1)
            ' Scrolls the editor so the first inserted line is centred in view.
            oDoc.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowCentered)

        Catch ex As Exception
            ' Any failure is reported here; text already inserted before the failure stays inside
            ' the same undo step.
            Utils.ExceptionMessage("Exception while inserting the member override code", ex)
        Finally
            m_dteMain.UndoContext.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Releases the generator's collections and drops the generator, so a later GenerateCode call
    ''' starts from a new instance.
    ''' </summary>
    Public Sub Shutdown()

        If Not m_GenCode Is Nothing Then
            m_GenCode.Shutdown()
            m_GenCode = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Each step is guarded on its own so that a failure in one does not stop the others or the
    ''' close itself.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Stopping the timer first means no delayed hint can fire against a form that is closing.
        If Not oTmrDelayedHint Is Nothing Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try

            oTmrDelayedHint = Nothing
        End If

        'Save the current Form position and size
        Try
            ' m_oFormRestore is created in TypeMemberOverride_Load and used up here, one instance
            ' per showing of the form.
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
    ''' Setting m_bOK after Close is enough, because a modal dialog only leaves ShowDialog after
    ''' this handler has returned.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
        m_bOK = False
    End Sub

    ''' <summary>
    ''' Closes the dialog as confirmed; GenerateCode then saves the options and inserts the code.
    ''' </summary>
    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click

        If m_iTimes > 0 Then
            m_oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        Me.Close()
        m_bOK = True

    End Sub

#End Region

#Region " Class Coding Events "

    ''' <summary>
    ''' Bolds nodX when at least one list item counts as checked and sets it back to regular
    ''' otherwise. When iIndex is given, the item at that index is judged by bChecked, because
    ''' ItemCheck fires before the item's Checked value changes, so that item still reports its old
    ''' state.
    ''' </summary>
    Private Sub MarkNode(ByVal nodX As System.Windows.Forms.TreeNode, Optional ByVal iIndex As Integer = -1, Optional ByVal bChecked As Boolean = False)

        Dim oLI As System.Windows.Forms.ListViewItem = Nothing
        Dim bBold As Boolean = False
        Dim iListCount As Integer = 0

        Dim l As Integer

        ' A missing node or an empty list leaves the node font untouched.
        If nodX Is Nothing Then
            Exit Sub
        End If

        Try
            iListCount = lst.Items.Count
        Catch
        End Try

        If iListCount = 0 Then
            Exit Sub
        End If

        ' Stops at the first item that counts as checked, since one is enough to bold the node.
        For l = 0 To iListCount - 1
            Try
                oLI = Nothing
                oLI = lst.Items(l)
            Catch
                'just eat the error...
            End Try

            If Not oLI Is Nothing Then
                If iIndex <> -1 Then
                    If oLI.Index = iIndex Then
                        If bChecked Then
                            bBold = True
                        End If
                    Else
                        If oLI.Checked Then
                            bBold = True
                        End If
                    End If
                Else
                    If oLI.Checked Then
                        bBold = True
                    End If
                End If

                If bBold Then
                    Exit For
                End If
            End If
        Next

        If bBold = True Then
            ' Adding the bold flag keeps any other style bits the node font already has.
            nodX.NodeFont = New System.Drawing.Font(nodX.NodeFont, nodX.NodeFont.Style Or System.Drawing.FontStyle.Bold)
            ' Reassigning the text makes the tree remeasure the node for the new font.
            nodX.Text = nodX.Text
        Else
            ' FontStyle.Regular is zero, so ANDing with it clears every style bit and leaves a
            ' regular font.
            nodX.NodeFont = New System.Drawing.Font(nodX.NodeFont, nodX.NodeFont.Style And System.Drawing.FontStyle.Regular)
            nodX.Text = nodX.Text
        End If

    End Sub

    ''' <summary>
    ''' Fills the list with the selected base's members, then bolds the node if any of them is
    ''' already checked. Selecting the first node in LoadInformation reaches this handler too.
    ''' </summary>
    Private Sub tvw_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw.AfterSelect

        Dim nodX As System.Windows.Forms.TreeNode = Nothing

        Try
            nodX = e.Node
            If nodX Is Nothing Then
                nodX = tvw.SelectedNode
            End If
        Catch
        End Try

        If nodX Is Nothing Then
            Exit Sub
        End If

        ' Guards against tree events raised before the generator exists or after it has been
        ' released.
        If m_GenCode Is Nothing Then
            Exit Sub
        End If

        Try
            m_GenCode.LoadChildrenInList(nodX)
            MarkNode(nodX)

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the single column 20 pixels narrower than the list whenever the list is resized.
    ''' </summary>
    Private Sub lst_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst.Resize
        '------------------------------------------------------------
        'Resizes the list column to match the list width.
        '------------------------------------------------------------
        On Error Resume Next
        lst.Columns.Item(0).Width = lst.Width - 20
    End Sub

    Private Sub Splitter1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitter1.SplitterMoved
        '------------------------------------------------------------
        'Splitter moved, so label's position needs to be updated too.
        '------------------------------------------------------------
        On Error Resume Next
        lblLabel1.Left = lst.Left + 11
    End Sub

    ''' <summary>
    ''' Changing the option relabels every node below the first root with short or full type names.
    ''' </summary>
    Private Sub chkUseFullName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseFullName.CheckedChanged

        Try

            m_GenCode.UseFullName = chkUseFullName.Checked

            m_GenCode.ChangeNodesTextAppearance(tvw.Nodes.Item(0))

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the generator's override list and the base node's bold state in step with each check
    ''' change, including changes made by UpdateListChecks.
    ''' </summary>
    Private Sub lst_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lst.ItemCheck

        Dim nodX As System.Windows.Forms.TreeNode
        Dim sBase As String = ""
        Dim sMethProp As String = ""

        Try
            nodX = tvw.SelectedNode

            ' Passes the index and the new value because the item's own Checked property still
            ' shows the old state during this event.
            MarkNode(nodX, e.Index, e.NewValue = System.Windows.Forms.CheckState.Checked)

            sBase = CStr(tvw.SelectedNode.Tag)
            ' The key is the selected node's tag and the item's tag without its first two
            ' characters, joined by a newline.
            sMethProp = CStr(lst.Items.Item(e.Index).Tag).Substring(2)

            ' Or evaluates both sides; an empty part on either side skips the list update.
            If sBase.Length = 0 Or sMethProp.Length = 0 Then
                Exit Sub
            End If

            If e.NewValue = System.Windows.Forms.CheckState.Checked Then
                m_GenCode.AddToOverrideList(sBase & Environment.NewLine & sMethProp)
            Else
                m_GenCode.DeleteFromOverrideList(sBase & Environment.NewLine & sMethProp)
            End If

            ' Re-evaluated after every change, so unchecking the last member disables Insert
            ' again.
            btnInsert.Enabled = (m_GenCode.OverrideListCount > 0)

        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by designer.", ex)
        End Try

    End Sub

#End Region

#Region " Class Coding Events - Setting button hints "

    Private Sub tvw_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvw.Enter
        lblHint.Text = sHinttvw
    End Sub

    ''' <summary>
    ''' Selects and focuses the first item when nothing is selected yet; On Error Resume Next covers
    ''' an empty list, where item 0 does not exist.
    ''' </summary>
    Private Sub lst_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst.Enter
        On Error Resume Next

        lblHint.Text = sHintlst

        If lst.SelectedItems.Count = 0 Then
            lst.Items.Item(0).Selected = True
            lst.Items.Item(0).Focused = True
        End If
    End Sub

    Private Sub chkUseFullName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseFullName.Enter
        lblHint.Text = sHintchkUseFullName
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub btnHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Enter
        lblHint.Text = sHintbtnHelp
    End Sub

    Private Sub btnCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Enter
        lblHint.Text = sHintbtnCancel
    End Sub

    Private Sub btnInsert_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsert.Enter
        lblHint.Text = sHintbtnInsert
    End Sub

#End Region

#Region " Class Coding Events - Time consuming events "

    ''' <summary>
    ''' Setting Checked on each item raises ItemCheck, so the override list, the node's bold state
    ''' and the Insert button all follow through lst_ItemCheck.
    ''' </summary>
    Private Sub UpdateListChecks(ByVal bChecked As Boolean)
        '------------------------------------------------------------
        'Checks/Unchecks all interface methods and properties
        '------------------------------------------------------------

        On Error Resume Next

        Dim l As Integer

        For l = 0 To lst.Items.Count - 1
            lst.Items.Item(l).Checked = bChecked
        Next

    End Sub


    ''' <summary>
    ''' Opens the help topic for this dialog; a failure to start help is reported, not thrown.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        '------------------------------------------------
        'Displays help information for this form
        '------------------------------------------------
        Dim oSupp As CyvaTor.CSuppGlobal

        Try

            oSupp = New CyvaTor.CSuppGlobal
            oSupp.InitHtmlHelp()

            oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_MemberOverride.htm")

        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)

        End Try
    End Sub

    Private Sub llbAllOn_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOn.LinkClicked
        UpdateListChecks(True)
    End Sub

    Private Sub llbAllOff_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOff.LinkClicked
        UpdateListChecks(False)
    End Sub

    Private Sub llbAllOn_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbAllOn.Enter
        lblHint.Text = sHintllbAllOn
    End Sub

    Private Sub llbAllOff_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbAllOff.Enter
        lblHint.Text = sHintllbAllOff
    End Sub

    ''' <summary>
    ''' Cancelling every collapse keeps the whole base-type tree expanded.
    ''' </summary>
    Private Sub tvw_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvw.BeforeCollapse
        '------------------------------------------------------------
        'Don't allow collapsing of any nodes
        '------------------------------------------------------------
        e.Cancel = True
    End Sub
    
    ''' <summary>
    ''' Entering this label passes the focus straight on to the tree.
    ''' </summary>
    Private Sub lblLabel3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLabel3.Enter
        On Error Resume Next
        tvw.Focus()
    End Sub

    ''' <summary>
    ''' Entering this label passes the focus straight on to the list.
    ''' </summary>
    Private Sub lblLabel1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLabel1.Enter
        On Error Resume Next
        lst.Focus()
    End Sub


    ''' <summary>
    ''' MyBase.OnLoad raises Load first, so TypeMemberOverride_Load restores the form's position
    ''' before the fonts and hints are set up here.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        '------------------------------------------------------------
        'Form loading procedure
        '------------------------------------------------------------

        On Error Resume Next

        MyBase.OnLoad(e)

        SetControlFont(Me.tvw, m_dteMain)
        SetControlFont(Me.lst, m_dteMain)

        ' The hint texts must be filled before any MouseMove or Enter handler reads them.
        SetHintVariables()

        ' Passing -1, -1 bypasses the position check in ShowDescription, so the default hint is
        ' always queued at load.
        ClearDescription(-1, -1)

    End Sub


    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        '------------------------------------------------
        'Contains logic to display the 'Naming Standards
        'Manager' Dialog.
        '------------------------------------------------
        Try

            ' The manager is built from the same IDE, add-in, settings and workspace objects the
            ' form already holds.
            Dim oSMSD As StandardsManager = New StandardsManager(m_dteMain, _
                                                                 m_addinMain, _
                                                                 m_oAppSettings_HKCU, _
                                                                 m_oAppSettings_HKLM, _
                                                                 m_oDBServer, _
                                                                 m_Workspace)
            oSMSD.ShowManager()
            oSMSD = Nothing

        Catch ex As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)

        End Try

    End Sub

#End Region

#Region " Class Coding Events - Setting btnStandards hint "

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        '------------------------------------------------
        'Set hint label
        '------------------------------------------------

        lblHint.Text = sHintbtnStandards

    End Sub

#End Region

#Region " Class Methods - Implement dynamic hint and description "

    ''' <summary>
    ''' Fills the per-control hint strings that both the Enter handlers and the MouseMove handlers
    ''' read.
    ''' </summary>
    Private Sub SetHintVariables()
        '------------------------------------------------------------
        'Define a description text for each control
        '------------------------------------------------------------

        sHinttvw = "Select one of the active type's inherited base types " & _
                   "in order to view its overridable methods and properties. " & _
                   "Base type nodes are bolded if there is at least one method selected (checked)."

        sHintlst = "Select overridable methods for the current base type by checking their corresponding check box."

        sHintchkUseFullName = "Check this option to display full base type names in the corresponding TreeView control."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."

        sHintbtnHelp = "Click to open this subsystem's online documentation."
        sHintbtnCancel = "Click to cancel changes and close this dialog."
        sHintbtnInsert = "Click to close this dialog and insert the generated code into the active document window."
        sHintllbAllOn = "Click to check all overridable methods in the current base type."
        sHintllbAllOff = "Click to uncheck all overridable methods in the current base type."

        sHintbtnStandards = "Click to review the current naming standards used when generating the code."

    End Sub

    ''' <summary>
    ''' Each MouseMove handler queues its own control's hint; the coordinates let ShowDescription
    ''' ignore events where the mouse has not moved.
    ''' </summary>
    Private Sub tvw_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvw.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttvw)
    End Sub

    Private Sub lst_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst.MouseMove
        SetDelayedHint(e.X, e.Y, sHintlst)
    End Sub

    Private Sub chkUseFullName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkUseFullName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkUseFullName)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub btnHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnHelp)
    End Sub

    Private Sub btnCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCancel)
    End Sub

    Private Sub btnInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnInsert.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnInsert)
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

    ''' <summary>
    ''' Queues the default hint text; with -1, -1 it is queued unconditionally.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        '------------------------------------------------------------
        'Displays the default description/hint and stops the Timer
        '------------------------------------------------------------

        SetDelayedHint(X, Y, "Select or move your mouse over a setting to see a quick explanation here.")

    End Sub

    ''' <summary>
    ''' Only a changed hint restarts the timer, so moving within one control does not keep
    ''' postponing its hint. For example, a move from the tree onto the list changes the text and
    ''' restarts the 500 ms wait, while further moves over the list change nothing.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, _
                               ByVal Y As Integer, _
                   Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")
        '------------------------------------------------------------
        'Sets the delayed hint and starts the Timer
        '------------------------------------------------------------

        If Not ShowDescription(X, Y) Then
            ' A repeated event at the same coordinates leaves both the pending hint and the timer
            ' as they are.
            Exit Sub
        End If

        If sHint <> sDelayedHint Then

            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' With the form as synchronizing object, Elapsed runs on the UI thread, so the
                ' handler can set lblHint directly.
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()

        End If

    End Sub

    ''' <summary>
    ''' Shows the pending hint once per timer start, falling back to the default text when the
    ''' pending hint is empty.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, _
                                        ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        '------------------------------------------------------------
        'Applies the hint description, stops the Timer
        '------------------------------------------------------------
        On Error Resume Next

        ' Stopping first makes the timer fire once per start instead of every 500 ms.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub

#End Region

#Region " Class Methods - Variables important for hint and description implementation "

    '----------------------------------------------------------
    ' Class Variables used for implementing the dynamic 
    ' hints and description text
    '----------------------------------------------------------

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        '------------------------------------------------------------
        'Determines if description will show
        '------------------------------------------------------------
        Static m_XMove As Integer
        ' The static variables keep the last seen position between calls and are shared by every
        ' caller of this function, whichever control raised the event.
        Static m_YMove As Integer

        ' -1, -1 always returns True and leaves the stored position unchanged.
        If X = -1 And Y = -1 Then
            ShowDescription = True
            Exit Function
        End If

        ' For example, a first call with (10, 5) returns True and stores it, and a second (10, 5)
        ' returns False.
        If m_XMove = X And m_YMove = Y Then
            ShowDescription = False
            Exit Function
        End If

        m_XMove = X
        m_YMove = Y

        ShowDescription = True

    End Function

#End Region

#Region " Class Support Routines - Load the form's position "

    ''' <summary>
    ''' Restores the size and position saved in OnClosing, from the current user's settings.
    ''' </summary>
    Private Sub TypeMemberOverride_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '------------------------------------------------------------
        ' Wrap the load so the position and size from the last run can be restored
        '------------------------------------------------------------

        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)

    End Sub

#End Region

#Region " Class Support Routines - Clear the description text"

    ''' <summary>
    ''' Moving over the form's own surface, outside the controls, goes back to the default hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        '------------------------------------------
        'Display the default hint
        '------------------------------------------

        ClearDescription(e.X, e.Y)

    End Sub

#End Region


#Region " CGenerateCode Class "

    Partial Private Class CGenerateCode
        '--------------------------------------------------------------------------
        ' Class with exposed methods to generate the code.
        ' Has XML comments implementation.
        '--------------------------------------------------------------------------
        Private Const S_TODO As String = "TODO: Add your implementation before or after the following base method call"
        Private Const S_TODO_VB As String = "'TODO: Add your implementation before or after the following base method call"
        Private Const S_TODO_CS As String = "//TODO: Add your implementation before or after the following base method call"

#Region " Class Variables "

        ''' <summary>
        ''' The class whose bases are listed and into which the code is inserted.
        ''' </summary>
        Private mm_Class As CodeClass
        Private mm_TVW As TreeView
        Private mm_LST As ListView
        Private mm_bUseFullName As Boolean

        ''' <summary>
        ''' Shared fields are overwritten by every constructor call, so the latest instance's
        ''' language, naming builder and comment flag apply to all instances.
        ''' </summary>
        Private Shared mm_LangType As ELanguageType
        Private Shared m_oStdNames As AxCsNamingStandardsNet2K5.CNameBuilder

        ''' <summary>
        ''' Bases maps each tree node key to its CBase; override collects the base-and-member keys
        ''' built in lst_ItemCheck.
        ''' </summary>
        Private mm_colBases As System.Collections.Hashtable
        Private mm_colOverride As System.Collections.Hashtable

        Private mm_WorkWithReflection As Boolean

        Private Shared mm_bUseXMLComments As Boolean

#End Region

#Region " Class Methods - Constructor "

        ''' <summary>
        ''' Only stores the class, controls and settings; the tree is not filled until
        ''' LoadInformation is called.
        ''' </summary>
        Public Sub New(ByVal oClass As CodeClass, _
                       ByVal oTVW As TreeView, _
                       ByVal oLST As ListView, _
                       ByVal oNS As AxCsNamingStandardsNet2K5.CNameBuilder, _
                       ByVal LangType As ELanguageType)
            '--------------------------------------------------------------------------
            ' Class constructor.
            '--------------------------------------------------------------------------

            mm_Class = oClass
            mm_TVW = oTVW
            mm_LST = oLST
            mm_LangType = LangType

            m_oStdNames = oNS

            mm_colBases = New System.Collections.Hashtable
            mm_colOverride = New System.Collections.Hashtable

            mm_WorkWithReflection = False
            mm_bUseXMLComments = False

        End Sub

#End Region

#Region " Class Methods - Shutdown "

        ''' <summary>
        ''' After this call the collections are Nothing, so the instance is not meant to be used
        ''' again.
        ''' </summary>
        Public Sub Shutdown()

            mm_colBases = Nothing
            mm_colOverride = Nothing

        End Sub

#End Region

#Region " Class Methods - Load Base Class/Interface(s) Information "

        ''' <summary>
        ''' Rebuilds the tree from scratch: the class's bases when it reports any, otherwise a
        ''' single System.Object node. Selecting the first node at the end raises AfterSelect, which
        ''' fills the member list.
        ''' </summary>
        Public Sub LoadInformation()

            '--------------------------------------------------------------------------
            ' Try adding the class/interface base(s) and/or 
            ' interface(s) implemented to the TreeView
            '--------------------------------------------------------------------------

            mm_TVW.Nodes.Clear()

            Dim bClass As Boolean = False

            'May not work in C, expecting a GTCE

            Try
                ' An exception while reading Bases counts the same as having no bases.
                If mm_Class.Bases.Count > 0 Then
                    bClass = True
                End If
            Catch
                bClass = False
            End Try

            If bClass Then
                LoadBaseAndInterfaces(CType(mm_Class, CodeElement), Nothing)
            Else
                Dim oType As System.Type = System.Type.GetType("System.Object")
                Dim nodTemp As System.Windows.Forms.TreeNode = Nothing
                Dim oBase As CGenerateCode.CBase = New CGenerateCode.CBase

                ' The "0_" prefix becomes part of this base's key and of its node.
                oBase.InitInfo(oType, "0_", mm_bUseFullName)

                Try
                    nodTemp = AddNode(Nothing, oBase.Key, oBase.Text)
                Catch
                End Try

                'Add base to base collection if successfully added
                If Not nodTemp Is Nothing Then
                    ' The base is recorded only when its node was created, so every key in the
                    ' collection matches a tree node.
                    mm_colBases.Add(oBase.Key, oBase)
                End If

            End If

            Try
                ' Fails without effect when the tree ended up empty.
                mm_TVW.SelectedNode = mm_TVW.Nodes(0)
            Catch
            End Try

        End Sub

#End Region

        ''' <summary>
        ''' Replaces the list with the overridable members of the base behind nodX's tag, sorted
        ''' when there are two or more, and returns True when any added item comes out checked.
        ''' </summary>
        Public Function LoadChildrenInList(ByVal nodX As TreeNode) As Boolean

            Dim l As Integer
            Dim lsti As System.Windows.Forms.ListViewItem

            Dim sBaseName As String = ""

            Dim BaseInfo As CGenerateCode.CBase = Nothing
            Dim BaseMember As CGenerateCode.CBaseMember = Nothing

            Dim bChecked As Boolean

            Try

                ' BeginUpdate pairs with EndUpdate in the Finally, so the list is redrawn even
                ' when loading stops early.
                mm_LST.BeginUpdate()

                mm_LST.Items.Clear()

                Try
                    sBaseName = nodX.Tag.ToString
                    BaseInfo = CType(mm_colBases(sBaseName), CGenerateCode.CBase)
                Catch
                End Try

                ' Exit Try jumps to the Finally, so an unknown key, missing members or zero
                ' members leave an empty list and a False result.
                If BaseInfo Is Nothing Then Exit Try

                If BaseInfo.Members Is Nothing Then Exit Try

                l = BaseInfo.Members.Count

                If l = 0 Then Exit Try

                ' BaseMember is not reset between items, so an entry that fails the cast reuses
                ' the previous member.
                For Each o As Object In BaseInfo.Members.Values

                    Try
                        BaseMember = CType(o, CGenerateCode.CBaseMember)
                    Catch
                    End Try

                    If Not BaseMember Is Nothing Then

                        If BaseMember.AsCodeElement IsNot Nothing Then
                            ' Nested classes, interfaces and structs are never offered; other
                            ' code-model members are listed only when they can be overridden.
                            Select Case BaseMember.AsCodeElement.Kind

                                Case _
                                 vsCMElement.vsCMElementClass, _
                                 vsCMElement.vsCMElementInterface, _
                                 vsCMElement.vsCMElementStruct

                                    ' skip

                                Case Else
                                    If BaseMember.CanBeOverriden Then
                                        lsti = AddListItem(BaseMember)
                                        If Not bChecked Then
                                            bChecked = lsti.Checked
                                        End If
                                    End If
                            End Select

                        Else
                            ' A member without a code-model element is listed without the kind and
                            ' overridability checks.
                            lsti = AddListItem(BaseMember)
                            If Not bChecked Then
                                bChecked = lsti.Checked
                            End If
                        End If

                    End If

                Next

                ' With a single item the list is neither sorted nor given a selection.
                If mm_LST.Items.Count > 1 Then
                    SortList()
                    mm_LST.Items.Item(0).Selected = True
                End If

            Catch

            Finally

                mm_LST.EndUpdate()

            End Try

            Return bChecked

        End Function

    End Class

#End Region

End Class
