Imports System
Imports System.Drawing
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards
Imports Microsoft.VisualBasic

Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

    '****************************************************************************
    '* Method:     GenerateCode
    '* Purpose:    Expose a public entry point from the class so that It can be used
    '*             directly or use the class as the code generator engine.
    '*             
    '* Parameters: eeLanguageType - element specifying the language of the active document.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)

        Dim txtep As EnvDTE.EditPoint
        Dim txteptrg As EnvDTE.EditPoint
        Dim iLine As Integer
        Dim sCode As String
        Dim oClasspt As EnvDTE.TextPoint
        Dim oTxtSel As EnvDTE.TextSelection

        m_eLanguageType = eeLanguageType

        m_dteMain.StatusBar.Text = "Loading information..."
        m_GenCode = New CGenerateCode( _
                                m_CodeType, _
                                tvw, _
                                lst, _
                                m_oNS, _
                                m_eLanguageType)

        m_GenCode.UseFullName = chkUseFullName.Checked
        ' This must run after m_GenCode is assigned and UseFullName is set. Selecting the
        ' first node raises tvw_AfterSelect, which fills the list only when m_GenCode is not
        ' Nothing, and the node captions use the full-name flag.
        m_GenCode.LoadInformation()
        m_dteMain.StatusBar.Text = "Ready"

        '+++ New family member support

        With m_oAppSettings_HKCU
            ' The ratio is stored as thousandths. The default "400" becomes 0.4, so a 500 px
            ' panel gives a 200 px tree.
            m_SplitterRatio = CInt(.GetSetting(S_REG_KEY, "SplitterRatio", "400")) / 1000
            ' Restoring the check box runs after m_GenCode exists, because a change raises
            ' chkUseFullName_CheckedChanged, which relabels the tree through m_GenCode. The
            ' stored values are the 1/0 written when the dialog closes with Insert.
            chkUseFullName.Checked = .GetSetting(S_REG_KEY, "UseFullName", 0)
            chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateComments", 1)
            chkEncloseTheInsertedTextInARegion.Checked = .GetSetting(S_REG_KEY, "EncloseInRegion", 1)
        End With

        ' Anything outside the open range 0 to 1, such as a stored 0 or 1000, falls back to
        ' 0.4, so neither pane can collapse to nothing or fill the panel.
        If m_SplitterRatio > 0 And m_SplitterRatio < 1 Then
        Else
            m_SplitterRatio = 0.4
        End If

        tvw.Width = m_SplitterRatio * pnlPanel1.Width

        lblLabel1.Left = lst.Left + 11

        With chkEncloseTheInsertedTextInARegion
            If m_eLanguageType = ELanguageType.eltCSharp Then
                .Text = "&Enclose generated code between #region / #endregion"
            Else
                .Text = "&Enclose generated code between #Region / #End Region"
            End If
        End With

        ' Insert stays disabled until at least one member is in the override list;
        ' lst_ItemCheck keeps this current.
        btnInsert.Enabled = (m_GenCode.OverrideListCount > 0)

        m_dteMain.StatusBar.Text = ""

        ShowDialog()

        With m_oAppSettings_HKCU
            ' The splitter is read after ShowDialog returns; a modal form closed with Close is
            ' hidden rather than disposed, so its controls still hold their last layout.
            ' Example: splitter at 230 in a 575 px panel gives 0.4, saved as "400".
            m_SplitterRatio = splitter1.Left / pnlPanel1.Width
            If m_SplitterRatio > 0 And m_SplitterRatio < 1 Then
            Else
                m_SplitterRatio = 0.4
            End If
            ' The layout is saved whether the dialog was confirmed or cancelled; the options
            ' below are saved only on Insert.
            .SaveSetting(S_REG_KEY, "SplitterRatio", CStr(CInt(m_SplitterRatio * 1000)))
        End With

        '--- If the dialog was cancelled, don't make any changes.
        If Not m_bOK Then Exit Sub

        '--- Save implementation settings.
        '+++ New family member support

        With m_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "UseFullName", IIf(chkUseFullName.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "GenerateComments", IIf(chkGenerateComments.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
        End With

        Try

            ' All edits below form one undo step, so a single Undo removes the inserted code
            ' together with its formatting.
            m_dteMain.UndoContext.Open("Implement member override for: " & m_CodeType.Name, False)

            sCode = ""
            sCode = m_GenCode.GetCode((chkEncloseTheInsertedTextInARegion.Checked), chkGenerateComments.Checked)

            ' The closing line of the class body is the anchor, so the generated members land
            ' just above the class's own closing statement and stay inside the class.
            oClasspt = m_CodeType.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody)
            txteptrg = oClasspt.CreateEditPoint
            ' The line is recorded before the insert, because inserting text pushes the class
            ' end point down while this number stays on the first inserted line.
            iLine = txteptrg.Line
            txtEP = txteptrg.CreateEditPoint
            txtEP.StartOfLine()
            ' After Insert, txtEP sits at the end of the inserted text, so txteptrg at the
            ' recorded line and txtEP together bound exactly the new code.
            txtEP.Insert(sCode)
            txteptrg.MoveToLineAndOffset(iLine, 1)
            ' Only the inserted range is reformatted; the rest of the document keeps its
            ' layout.
            txteptrg.SmartFormat(txtEP)

            oTxtSel = m_TextDoc.Selection()

            ' The caret goes to the first generated line and TryToShow scrolls it into view.
            oTxtSel.MoveToLineAndOffset(iLine, 1, False)

            oTxtSel.ActivePoint.TryToShow()

        Catch ex As Exception
            ExceptionMessage("Exception while inserting the generated code.", ex)
        Finally
            ' Closing in Finally ends the undo step even when insertion or formatting throws;
            ' the Catch reports such a failure in a message.
            m_dteMain.UndoContext.Close()
        End Try

    End Sub

    '****************************************************************************
    '* Method:     Shutdown
    '* Purpose:    Expose a public method that will call its clean-up code just in
    '*             case it is used as a high level class to perform code generation.
    '*             
    '* Parameters: void
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Public Sub Shutdown()

        ' This can be called more than once; the second call finds Nothing and does nothing.
        If m_GenCode IsNot Nothing Then
            m_GenCode.Shutdown()
            m_GenCode = Nothing
        End If

    End Sub

    '****************************************************************************
    '* Method:     OnClosing
    '* Purpose:    Handle the event for when a form is closing.
    '*             
    '* Parameters: e - parameters that are always passed to form closing handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)

        ' oTmrDelayedHint is declared WithEvents, so setting it to Nothing also unhooks the
        ' Elapsed handler. Stopping it first keeps a pending hint from firing after the dialog
        ' closes.
        If oTmrDelayedHint IsNot Nothing Then
            Try
                oTmrDelayedHint.Stop()
            Catch ex As Exception
                '--- Watch silent error if ever needed at some point.
            End Try

            oTmrDelayedHint = Nothing
        End If

        Try
            m_oFormRestore.SavePosition(Me)
        Catch ex As Exception
            '--- Watch silent error if ever needed at some point.
        End Try
        ' The reference is cleared after saving, so any later close attempt saves the position
        ' no more.
        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch ex As Exception
            '--- Watch silent error if ever needed at some point.
        End Try

    End Sub

    '****************************************************************************
    '* Method:     btnCancel_Click
    '* Purpose:    Handle cancel button events.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnCancel_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles btnCancel.Click

        Close()
        ' Setting the flag after Close still takes effect, because Close on a modal form only
        ' ends ShowDialog once this handler has returned.
        m_bOK = False

    End Sub

    '****************************************************************************
    '* Method:     btnInsert_Click
    '* Purpose:    Handle insert button events.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnInsert_Click( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles btnInsert.Click

        If m_iTimes > 0 Then
            m_oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        Close()
        ' m_bOK decides in GenerateCode whether anything is inserted; it is read only after
        ' ShowDialog returns.
        m_bOK = True

    End Sub

    '****************************************************************************
    '* Method:     MarkNode
    '* Purpose:    When called, sets font style based on whether the node has at
    '*             least one item in the list view control checked or not.
    '*             
    '* Parameters: nodX - tree node whose font is updated.
    '*             iIndex - index of the list item whose check state is changing.
    '*             bChecked - new check state of that list item.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub MarkNode(ByVal nodX As TreeNode, _
                            Optional ByVal iIndex As Integer = -1, _
                            Optional ByVal bChecked As Boolean = False)

        Dim i As Integer
        Dim bSomethingChecked As Boolean = False
        Dim iListCount As Integer = 0
        Dim lstitm As ListViewItem

        If nodX Is Nothing Then Exit Sub

        Try
            iListCount = lst.Items.Count
        Catch ex As Exception
            '--- Watch silent error if ever needed at some point.
        End Try
        If iListCount = 0 Then Exit Sub

        For i = 0 To iListCount - 1

            Try
                lstitm = Nothing
                lstitm = lst.Items(i)
            Catch ex As Exception
                '--- Watch silent error if ever needed at some point.
            End Try

            If lstitm IsNot Nothing Then

                ' During ItemCheck the item still reports its old Checked value, so the
                ' changing item's state comes from bChecked. Every other item is read as it
                ' stands.
                If iIndex <> -1 Then

                    If lstitm.Index = iIndex Then

                        If bChecked Then bSomethingChecked = True

                    Else

                        If lstitm.Checked Then bSomethingChecked = True

                    End If

                Else

                    If lstitm.Checked Then bSomethingChecked = True

                End If

                ' A single checked member is enough to bold the node, so the scan stops at the
                ' first one.
                If bSomethingChecked Then Exit For

            End If

        Next

        If bSomethingChecked Then
            nodX.NodeFont = New Font(nodX.NodeFont, nodX.NodeFont.Style Or FontStyle.Bold)
            ' Reassigning the same text makes the tree view redraw the node's label under its
            ' new font.
            nodX.Text = nodX.Text
        Else
            ' FontStyle.Regular is zero, so this And clears every style bit, not only Bold.
            nodX.NodeFont = New Font(nodX.NodeFont, nodX.NodeFont.Style And FontStyle.Regular)
            nodX.Text = nodX.Text
        End If

    End Sub

    '****************************************************************************
    '* Method:     tvw_AfterSelect
    '* Purpose:    Handles select events on tree view control.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub tvw_AfterSelect(ByVal sender As System.Object, _
                                    ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw.AfterSelect

        Dim nodX As TreeNode

        Try
            nodX = e.Node
            If nodX Is Nothing Then
                nodX = tvw.SelectedNode
            End If
        Catch ex As Exception
            '--- Watch silent error if ever needed at some point.
        End Try

        If nodX Is Nothing Then Exit Sub

        If m_GenCode IsNot Nothing Then
            Try
                m_GenCode.LoadChildrenInList(nodX)
                ' Called without an index, MarkNode reads the checked states the list now
                ' holds.
                MarkNode(nodX)
            Catch ex As Exception
                '--- Watch silent error if ever needed at some point.
            End Try
        End If

    End Sub

    '****************************************************************************
    '* Method:     lst_Resize
    '* Purpose:    Resets the width of the only List View header column.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub lst_Resize(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles lst.Resize
        On Error Resume Next
        ' The only column is kept 20 px narrower than the list, e.g. 300 gives 280. On Error
        ' covers the case where the column does not exist yet.
        lst.Columns(0).Width = lst.Width - 20
    End Sub

    '****************************************************************************
    '* Method:     Splitter1_SplitterMoved
    '* Purpose:    Called when the Splitter moves.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub Splitter1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitter1.SplitterMoved
        On Error Resume Next
        ' The label stays 11 px right of the list's left edge after the splitter moves, the
        ' same offset set when the dialog opens.
        lblLabel1.Left = lst.Left + 11
    End Sub

    '****************************************************************************
    '* Method:     chkUseFullName_CheckedChanged
    '* Purpose:    Called when the "Display the full name of the base..." CheckBox
    '*             is checked/unchecked.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub chkUseFullName_CheckedChanged(ByVal sender As System.Object, _
                                                    ByVal e As System.EventArgs) Handles chkUseFullName.CheckedChanged

        Try
            m_GenCode.UseFullName = chkUseFullName.Checked
            m_GenCode.ChangeNodesTextAppearance(tvw.Nodes(0))
        Catch ex As Exception
            '--- Watch silent error if ever needed at some point.
        End Try

    End Sub

    '****************************************************************************
    '* Method:     lst_ItemCheck
    '* Purpose:    Handle checked items in the member list to maintain a list of
    '*             methods to override.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub lst_ItemCheck( _
                ByVal sender As System.Object, _
                ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lst.ItemCheck

        Dim nodX As TreeNode
        Dim sBase As String = ""
        Dim sMemberName As String = ""

        Try

            nodX = tvw.SelectedNode
            ' MarkNode runs before the empty-name check below, so the node's bold state
            ' follows the click even when the override list is not touched.
            MarkNode(nodX, e.Index, (e.NewValue = CheckState.Checked))

            sBase = tvw.SelectedNode.Tag

            ' The first two characters of the item tag are dropped before use. A tag shorter
            ' than two characters throws and is reported through ExceptionMessage.
            sMemberName = CStr(lst.Items(e.Index).Tag).Substring(2)

            If sBase.Length = 0 Or sMemberName.Length = 0 Then Exit Sub

            If e.NewValue = CheckState.Checked Then
                ' The override key is the base node's tag, a newline, then the member name.
                ' Add and delete build it the same way so that they match.
                m_GenCode.AddToOverrideList((sBase & Environment.NewLine & sMemberName))
            Else
                m_GenCode.DeleteFromOverrideList((sBase & Environment.NewLine & sMemberName))
            End If

            btnInsert.Enabled = (m_GenCode.OverrideListCount > 0)

        Catch ex As Exception

            ExceptionMessage("Exception caught by designer.", ex)

        End Try

    End Sub

    '****************************************************************************
    '* Method:     tvw_Enter
    '* Purpose:    When the control receives focus, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub tvw_Enter( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles tvw.Enter

        lblHint.Text = sHinttvw

    End Sub

    '****************************************************************************
    '* Method:     lst_Enter
    '* Purpose:    When the control receives focus, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub lst_Enter(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles lst.Enter
        On Error Resume Next

        lblHint.Text = sHintlst

        ' Focus entering an unselected list selects the first item; On Error covers an empty
        ' list, where Items(0) throws.
        If lst.SelectedItems.Count = 0 Then
            lst.Items(0).Selected = True
            lst.Items(0).Focused = True
        End If

    End Sub

    '****************************************************************************
    '* Method:     chkUseFullName_Enter
    '* Purpose:    When the control receives focus, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub chkUseFullName_Enter( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles chkUseFullName.Enter

        lblHint.Text = sHintchkUseFullName

    End Sub

    '****************************************************************************
    '* Method:     chkGenerateComments_Enter
    '* Purpose:    When the control receives focus, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub chkGenerateComments_Enter( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles chkGenerateComments.Enter

        lblHint.Text = sHintchkGenerateComments

    End Sub

    '****************************************************************************
    '* Method:     chkEncloseTheInsertedTextInARegion_Enter
    '* Purpose:    When the control receives focus, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub chkEncloseTheInsertedTextInARegion_Enter( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter

        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion

    End Sub

    '****************************************************************************
    '* Method:     btnHelp_Enter
    '* Purpose:    When the control receives focus, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnHelp_Enter(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnHelp.Enter

        lblHint.Text = sHintbtnHelp

    End Sub

    '****************************************************************************
    '* Method:     btnCancel_Enter
    '* Purpose:    When the control receives focus, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnCancel_Enter(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles btnCancel.Enter

        lblHint.Text = sHintbtnCancel

    End Sub

    '****************************************************************************
    '* Method:     btnInsert_Enter
    '* Purpose:    When the control receives focus, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnInsert_Enter(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles btnInsert.Enter

        lblHint.Text = sHintbtnInsert

    End Sub

    '****************************************************************************
    '* Method:     UpdateListChecks
    '* Purpose:    Check or uncheck all list members.
    '*             
    '* Parameters: bChecked - element that specifies whether the child members
    '*                        will be checked or not.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub UpdateListChecks(ByVal bChecked As Boolean)

        Dim iCounter As Integer

        ' An error on one item skips to the next, so the remaining items are still updated.
        On Error Resume Next

        For iCounter = 0 To lst.Items.Count - 1
            ' Each change raises lst_ItemCheck, so the override list, node bolding and Insert
            ' button update for every item.
            lst.Items(iCounter).Checked = bChecked
        Next

    End Sub

    '****************************************************************************
    '* Method:     btnHelp_Click
    '* Purpose:    Open the help CHM file.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnHelp_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnHelp.Click

        Try
            Dim oSupp As New SolvaRen.CSuppGlobal
            oSupp.InitHtmlHelp()
            oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_MemberOverride.htm")
        Catch ex As Exception
            ExceptionMessage("Exception while looking for help.", ex)
        End Try

    End Sub

    '****************************************************************************
    '* Method:     llbAllOn_LinkClicked
    '* Purpose:    Check all list members.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub llbAllOn_LinkClicked( _
                         ByVal sender As System.Object, _
                         ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOn.LinkClicked

        UpdateListChecks(True)

    End Sub

    '****************************************************************************
    '* Method:     llbAllOff_LinkClicked
    '* Purpose:    Uncheck all list members.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub llbAllOff_LinkClicked( _
                         ByVal sender As System.Object, _
                         ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOff.LinkClicked

        UpdateListChecks(False)

    End Sub

    '****************************************************************************
    '* Method:     llbAllOn_Enter
    '* Purpose:    When the control receives focus, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub llbAllOn_Enter( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles llbAllOn.Enter

        lblHint.Text = sHintllbAllOn

    End Sub

    '****************************************************************************
    '* Method:     llbAllOff_Enter
    '* Purpose:    When the control receives focus, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub llbAllOff_Enter( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles llbAllOff.Enter

        lblHint.Text = sHintllbAllOff

    End Sub

    '****************************************************************************
    '* Method:     tvw_BeforeCollapse
    '* Purpose:    Prevent the tree nodes from being collapsed.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub tvw_BeforeCollapse( _
                        ByVal sender As System.Object, _
                        ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvw.BeforeCollapse

        ' Every collapse is cancelled, so all base types stay visible.
        e.Cancel = True

    End Sub

    '****************************************************************************
    '* Method:     lblLabel3_Enter
    '* Purpose:    When the user tries to leave a label as a tab stop, skip it and
    '*             move on to the next and by attaching the label's TabIndex to its
    '*             related input box, it can receive focus.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub lblLabel3_Enter( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles lblLabel3.Enter
        On Error Resume Next
        ' The label passes focus on to its tree view, so tabbing never stops on the label.
        tvw.Focus()
    End Sub

    '****************************************************************************
    '* Method:     lblLabel1_Enter
    '* Purpose:    When the user tries to leave a label as a tab stop, skip it and
    '*             move on to the next and by attaching the label's TabIndex to its
    '*             related input box, it can receive focus.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub lblLabel1_Enter( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles lblLabel1.Enter
        On Error Resume Next
        ' The label passes focus on to its list view, so tabbing never stops on the label.
        lst.Focus()
    End Sub

    '****************************************************************************
    '* Method:     OnLoad
    '* Purpose:    Set the hint text when the dialog loads.
    '*             
    '* Parameters: e - Generic parameters that are always passed to form load
    '*                 handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        ' The tree and list take their fonts from the IDE before the hint texts are set.
        SetControlFont(tvw, m_dteMain)
        SetControlFont(lst, m_dteMain)
        SetHintVariables()
        ' Coordinates of -1, -1 bypass the same-position check in ShowDescription, so the
        ' default hint is always queued on load.
        ClearDescription(-1, -1)
    End Sub

    '****************************************************************************
    '* Method:     btnStandards_Click
    '* Purpose:    When triggered, show the naming standards dialog.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnStandards_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles btnStandards.Click

        Try
            Dim oStandardsManager As New Standards.StandardsManager( _
                m_dteMain, m_addinMain, _
                m_oAppSettings_HKCU, m_oAppSettings_HKLM, _
                m_DBPers, m_DBTeam, m_Workspace)

            oStandardsManager.ShowManager()
            oStandardsManager = Nothing
        Catch ex As Exception
            ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    '****************************************************************************
    '* Method:     btnStandards_Enter
    '* Purpose:    When the control receives focus, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnStandards_Enter( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles btnStandards.Enter

        lblHint.Text = sHintbtnStandards

    End Sub

    '****************************************************************************
    '* Method:     SetHintVariables
    '* Purpose:    Set the hint text for each control on the dialog.
    '*             
    '* Parameters: void
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub SetHintVariables()

        sHinttvw = _
              "Select one of the active type's inherited base types in order to " & _
              "view its overridable methods and properties. Base type nodes are " & _
              "bolded if there is at least one method selected (checked)."

        sHintlst = _
              "Select overridable methods for the current base type by checking " & _
              "their corresponding check box."

        sHintchkUseFullName = _
              "Check this option to display full base type names in the " & _
              "corresponding TreeView control."

        sHintchkGenerateComments = _
              "Check this option if you want to also have XML descriptive " & _
              "comments generated by CodeSMART."

        sHintchkEncloseTheInsertedTextInARegion = _
              "Check this option to enclose the generated code in a region."

        sHintbtnHelp = _
              "Click to open this subsystem's online documentation."

        sHintbtnCancel = _
              "Click to cancel changes and close this dialog."

        sHintbtnInsert = _
              "Click to close this dialog and insert the generated code into " & _
              "the active document window."

        sHintllbAllOn = "Click to check all overridable methods in the current base type."

        sHintllbAllOff = "Click to uncheck all overridable methods in the current base type."

        sHintbtnStandards = "Click to review the current naming standards used when generating the code."

    End Sub

    '****************************************************************************
    '* Method:     tvw_MouseMove
    '* Purpose:    Set the hint text for the class/designer treeview control.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub tvw_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvw.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttvw)
    End Sub

    '****************************************************************************
    '* Method:     lst_MouseMove
    '* Purpose:    Set the hint text for the list view parameters control.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub lst_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst.MouseMove
        SetDelayedHint(e.X, e.Y, sHintlst)
    End Sub

    '****************************************************************************
    '* Method:     chkUseFullName_MouseMove
    '* Purpose:    Set the hint text for the full name checkbox.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub chkUseFullName_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkUseFullName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkUseFullName)
    End Sub

    '****************************************************************************
    '* Method:     chkGenerateComments_MouseMove
    '* Purpose:    Set the hint text for the generate comments checkbox.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub chkGenerateComments_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    '****************************************************************************
    '* Method:     chkEncloseTheInsertedTextInARegion_MouseMove
    '* Purpose:    Set the hint text for the enclose in region checkbox.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    '****************************************************************************
    '* Method:     btnHelp_MouseMove
    '* Purpose:    Set the hint text for the help button.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnHelp_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnHelp)
    End Sub

    '****************************************************************************
    '* Method:     btnCancel_MouseMove
    '* Purpose:    Set the hint text for the cancel button.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnCancel_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCancel)
    End Sub

    '****************************************************************************
    '* Method:     btnInsert_MouseMove
    '* Purpose:    Set the hint text for the insert button.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnInsert_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnInsert.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnInsert)
    End Sub

    '****************************************************************************
    '* Method:     llbAllOn_MouseMove
    '* Purpose:    Set the hint text for the check all link.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub llbAllOn_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbAllOn.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbAllOn)
    End Sub

    '****************************************************************************
    '* Method:     llbAllOff_MouseMove
    '* Purpose:    Set the hint text for the uncheck all link.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub llbAllOff_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbAllOff.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbAllOff)
    End Sub

    '****************************************************************************
    '* Method:     btnStandards_MouseMove
    '* Purpose:    Set the hint text for the naming standards button.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub btnStandards_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

    '****************************************************************************
    '* Method:     ClearDescription
    '* Purpose:    Wrapper for SetDelayedHint to make the code more readable.
    '*             
    '* Parameters: X - X-coordinate of the control.
    '*             Y - Y-coordinate of the control.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub ClearDescription(ByVal X As Integer, _
                                    ByVal Y As Integer)

        ' No hint argument means an empty hint, which the timer turns into the default
        ' instruction text.
        SetDelayedHint(X, Y)

    End Sub

    '****************************************************************************
    '* Method:     SetDelayedHint
    '* Purpose:    Set the text for the info label control after a delay using a
    '*             timer object.
    '*             
    '* Parameters: X - X-coordinate of the control.
    '*             Y - Y-coordinate of the control.
    '*             Hint - string that contains the text to be displayed in the
    '*                    info label control.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, _
                                Optional ByVal sHint As String = "")

        ' Repeated mouse-move events at an unchanged point do not restart the timer.
        If Not ShowDescription(X, Y) Then Exit Sub

        ' The timer restarts only when the hint changes, so moving within one control does not
        ' keep postponing its hint.
        If sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                ' Assigning the WithEvents field hooks oTmrDelayedHint_Elapsed automatically.
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start resets the countdown, so the label changes only 500 ms after the
            ' last change of hint.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    '****************************************************************************
    '* Method:     oTmrDelayedHint_Elapsed
    '* Purpose:    When the delayed hint occurs, set the text for the info label.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes each restart show its hint once instead of repeatedly.
        oTmrDelayedHint.Stop()
        ' An empty hint, as queued by ClearDescription, shows the default instruction text.
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    '****************************************************************************
    '* Method:     ShowDescription
    '* Purpose:    Based on current mouse position on the screen, decide whether
    '*             the hint text is going to be updated or not.
    '*             
    '* Parameters: X - X-coordinate of the control.
    '*             Y - Y-coordinate of the control.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Function ShowDescription(Optional ByVal X As Integer = -1, _
                                        Optional ByVal Y As Integer = -1) As Boolean

        ' The static fields keep the last point across calls and are shared by every control.
        ' Coordinates are relative to each control, so (5, 5) in the tree followed by (5, 5)
        ' in the list counts as no move. Both start at 0, so a first event at (0, 0) is
        ' ignored.
        Static PX As Integer
        Static PY As Integer

        ' The pair -1, -1 always passes and leaves the stored point unchanged.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf PX = X And PY = Y Then
            ShowDescription = False
        Else
            PX = X
            PY = Y
            ShowDescription = True
        End If

    End Function

    '****************************************************************************
    '* Method:     Me_MouseMove
    '* Purpose:    Set an empty hint text.
    '*             
    '* Parameters: sender - Object that fired the event.
    '*             e - Generic parameters that are always passed to click handlers.
    '*             
    '* Modified:   July, 2004
    '****************************************************************************
    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Moving over the form's background queues an empty hint, which brings back the
        ' default text.
        ClearDescription(e.X, e.Y)
    End Sub

    Partial Private Class CGenerateCode

        Private Const S_TODO As String = "TODO: Add your implementation before or after the following base method call"
        Private Const S_TODO_VB As String = "'TODO: Add your implementation before or after the following base method call"
        Private Const S_TODO_CS As String = "//TODO: Add your implementation before or after the following base method call"

        Private mm_Class As EnvDTE.CodeClass
        Private mm_TVW As TreeView
        Private mm_LST As ListView
        Private mm_bUseFullName As Boolean
        Private Shared mm_LangType As ELanguageType
        Private Shared m_oStdNames As AxCsNamingStandardsNet2K3.CNameBuilder
        Private mm_colBases As Hashtable
        Private mm_colOverride As Hashtable
        Private mm_WorkWithReflection As Boolean
        Private Shared mm_bUseXMLComments As Boolean

        '=================================================================================
        ' Method: New
        ' Note:   Prepares the class environment and sets all private variables to the
        '         default environment.
        '
        ' Parameters: oClass - class being edited.
        '             oTVW - tree view that shows the base types.
        '             oLST - list view that shows the overridable members.
        '             oNS - naming standards builder.
        '             LangType - language of the active document.
        '
        ' Modified: July, 2004
        '=================================================================================
        Public Sub New(ByVal oClass As EnvDTE.CodeClass, _
                        ByVal oTVW As TreeView, _
                        ByVal oLST As ListView, _
                        ByVal oNS As AxCsNamingStandardsNet2K3.CNameBuilder, _
                        ByVal LangType As ELanguageType)

            mm_Class = oClass
            mm_TVW = oTVW
            mm_LST = oLST
            mm_LangType = LangType
            m_oStdNames = oNS

            mm_colBases = New Hashtable
            mm_colOverride = New Hashtable
            mm_WorkWithReflection = False
            ' Reset on each construction; being Shared, this also clears the value for any
            ' other instance.
            mm_bUseXMLComments = False

        End Sub

        '=================================================================================
        ' Method: Shutdown
        ' Note:   Cleans up the class before it is removed from scope.
        '
        ' Parameters: none.
        '
        ' Modified: July, 2004
        '=================================================================================
        Public Sub Shutdown()

            ' After Shutdown the collections are Nothing, so the other methods can no longer
            ' be used on this instance.
            mm_colBases = Nothing
            mm_colOverride = Nothing

        End Sub

        '=================================================================================
        ' Method: LoadInformation
        ' Note:   Loads the information in the tree view control.
        '
        ' Parameters: none.
        '
        ' Modified: July, 2004
        '=================================================================================
        Public Sub LoadInformation()

            Dim bHasBaseTypes As Boolean
            Dim oBase As TypeMemberOverride.CGenerateCode.CBase
            Dim nodObject As TreeNode
            Dim oType As System.Type

            ' The tree is rebuilt from scratch; base entries are added to mm_colBases
            ' alongside the nodes.
            mm_TVW.Nodes.Clear()

            '--- Check if the class being edited inherits from another class OR
            '    implements at least one interface.
            bHasBaseTypes = False

            Try
                If mm_Class.Bases.Count > 0 Then
                    bHasBaseTypes = True
                End If
            Catch ex As Exception
                ' A class whose Bases cannot be read is treated like one without base types.
                bHasBaseTypes = False
            End Try

            If bHasBaseTypes = True Then

                LoadBaseAndInterfaces(CType(mm_Class, EnvDTE.CodeElement), Nothing)

            Else

                ' With no declared bases, System.Object is offered as the only base, under key
                ' "0_".
                oType = System.Type.GetType("System.Object")

                oBase = New TypeMemberOverride.CGenerateCode.CBase
                oBase.InitInfo(oType, "0_", mm_bUseFullName)

                Try
                    nodObject = AddNode(Nothing, oBase.Key, oBase.Text)
                Catch ex As Exception
                    '--- No action needed.
                End Try
                ' The base is recorded only when its node was created, so every entry in
                ' mm_colBases has a node.
                If nodObject IsNot Nothing Then
                    mm_colBases.Add(oBase.Key, oBase)
                End If

            End If

            ' At least one node is required here; with an empty tree Item(0) throws. Selecting
            ' the node raises AfterSelect, which loads the list.
            mm_TVW.SelectedNode = mm_TVW.Nodes.Item(0)

        End Sub

        '=================================================================================
        ' Method: LoadChildrenInList
        ' Note:   Loads the information on the list view control.
        '
        ' Parameters: nodX - TreeNode object that contains the information to load.
        '
        ' Modified: July, 2004
        '=================================================================================
        Public Function LoadChildrenInList(ByVal nodX As TreeNode) As Boolean

            Dim bReturn As Boolean
            Dim oBaseMember As TypeMemberOverride.CGenerateCode.CBaseMember
            Dim iListCount As Integer
            Dim lstitm As ListViewItem
            Dim oBase As TypeMemberOverride.CGenerateCode.CBase
            Dim sNodeKey As String = ""

            Try

                ' BeginUpdate is matched by EndUpdate in Finally. A GoTo out of the Try block
                ' still runs Finally, so the list is never left in update mode.
                mm_LST.BeginUpdate()

                mm_LST.Items.Clear()

                Try
                    sNodeKey = nodX.Tag.ToString()
                    ' Nodes are looked up by Tag in mm_colBases, so a node's tag must equal
                    ' the key its base was stored under. A Hashtable returns Nothing for a
                    ' missing key, which ends the load with an empty list.
                    oBase = CType(mm_colBases.Item(sNodeKey), TypeMemberOverride.CGenerateCode.CBase)
                Catch ex As Exception
                    '--- No action needed.
                End Try

                If oBase Is Nothing Then GoTo lblExit

                If oBase.Members Is Nothing Then GoTo lblExit

                iListCount = oBase.Members.Count

                If iListCount = 0 Then GoTo lblExit

                For Each obj As Object In oBase.Members.Values

                    Try
                        oBaseMember = CType(obj, TypeMemberOverride.CGenerateCode.CBaseMember)
                    Catch ex As Exception
                        '--- Watch silent error if ever needed at some point.
                    End Try

                    If Not oBaseMember Is Nothing Then

                        If Not oBaseMember.AsCodeElement Is Nothing Then

                            With oBaseMember.AsCodeElement

                                ' Nested classes, interfaces and structs are never listed;
                                ' other code elements are listed only when they can be
                                ' overridden.
                                Select Case .Kind

                                    '--- Don't display these element kinds.
                                    Case EnvDTE.vsCMElement.vsCMElementClass, _
                                        EnvDTE.vsCMElement.vsCMElementInterface, _
                                        EnvDTE.vsCMElement.vsCMElementStruct

                                    Case Else
                                        If oBaseMember.CanBeOverriden Then
                                            lstitm = AddListItem(oBaseMember)
                                            ' The result is True when at least one listed member
                                            ' is already checked.
                                            If bReturn = False Then bReturn = lstitm.Checked
                                        End If

                                End Select

                            End With

                        Else

                            ' A member with no code element is listed without the
                            ' CanBeOverriden check.
                            lstitm = AddListItem(oBaseMember)
                            If bReturn = False Then bReturn = lstitm.Checked

                        End If

                    End If

                Next

                ' A single item is neither sorted nor selected.
                If mm_LST.Items.Count > 1 Then
                    SortList()
                    mm_LST.Items(0).Selected = True
                End If

            Catch ex As Exception
                '--- No action needed.
            Finally
                mm_LST.EndUpdate()
            End Try

lblExit:
            LoadChildrenInList = bReturn

        End Function

        '=================================================================================
        ' Method: ChangeNodesTextAppearance
        ' Note:   Loops through each tree node to refresh its text based on the
        '         full name setting.
        '
        ' Parameters: nodX - TreeNode object to be checked.
        '
        ' Modified: July, 2004
        '=================================================================================
        Public Sub ChangeNodesTextAppearance(ByVal nodX As TreeNode)

            Dim nodesC As TreeNodeCollection
            Dim nodChildX As TreeNode
            Dim oBase As TypeMemberOverride.CGenerateCode.CBase
            Dim sNodeKey As String = ""

            ' This visits the given node and all its descendants depth first; the caller
            ' passes only the first root node.
            If nodX Is Nothing Then Exit Sub

            ' Node tags are keys into mm_colBases; a node without a matching base keeps its
            ' text, and its children are skipped too.
            sNodeKey = nodX.Tag.ToString
            Try
                oBase = CType(mm_colBases.Item(sNodeKey), TypeMemberOverride.CGenerateCode.CBase)
            Catch ex As Exception
                '--- No action needed.
            End Try

            If Not oBase Is Nothing Then

                ' The caption comes from the code element when one exists, otherwise from the
                ' reflected type, in both cases honouring the full-name flag set just before
                ' this call.
                If Not oBase.Base_AsCodeEl Is Nothing Then
                    nodX.Text = EnvDTEHelper.GetText(oBase.Base_AsCodeEl, mm_bUseFullName)
                Else
                    nodX.Text = ReflectionHelper.GetText(oBase.Base_AsType, mm_bUseFullName)
                End If

                Try
                    nodesC = nodX.Nodes
                Catch ex As Exception
                    '--- No action needed.
                End Try

                If Not nodesC Is Nothing Then
                    For Each nodChildX In nodesC
                        ChangeNodesTextAppearance(nodChildX)
                    Next
                End If

            End If

        End Sub

    End Class

End Class
