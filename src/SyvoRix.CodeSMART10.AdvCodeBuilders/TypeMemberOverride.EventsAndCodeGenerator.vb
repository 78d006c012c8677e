' Implements the behaviour of a dialog for choosing inherited members to override, and the
' CGenerateCode helper that builds the base-type tree, fills the member list and produces the
' override code. The form's event handlers pass the user's actions to a CGenerateCode instance
' held in m_GenCode. Selecting a tree node reloads the list, and checking list items adds or
' removes keys in that instance's override table, which GetCode later turns into source text. A
' 500 ms timer delays updates to the hint label, so the hint does not flicker while the mouse
' moves.
Imports EnvDTE80
Imports SyvoRix.CodeSMART10.Globals

Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

    'Member defs for Screen Hints
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    'Forms Objects

#Region " Event Handlers "

    ''' <summary>
    ''' Loads the member list for the node that was just selected. If the event supplies no node, it
    ''' falls back to the tree's current selection.
    ''' </summary>
    Private Sub tvw_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw.AfterSelect

        Dim nodCodeEl As TreeNode = Nothing

        Try
            nodCodeEl = e.Node
            If nodCodeEl Is Nothing Then
                nodCodeEl = tvw.SelectedNode
            End If
        Catch
        End Try

        If Not nodCodeEl Is Nothing Then
            ' Nothing happens until m_GenCode has been assigned; errors from the reload are
            ' swallowed so that selecting a node never raises an exception.
            If Not m_GenCode Is Nothing Then
                Try
                    m_GenCode.LoadChildrenInList(nodCodeEl)
                    ' Index -1 with False is passed after the list has been rebuilt for the node.
                    MarkNode(nodCodeEl, -1, False)
                Catch
                End Try
            End If
        End If

    End Sub

    Private Sub lst_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst.Resize

        On Error Resume Next
        ' Keeps the single column 20 pixels narrower than the list. On Error Resume Next covers
        ' the case where the list has no columns yet.
        lst.Columns(0).Width = lst.Width - 20

    End Sub

    Private Sub Splitter1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitter1.SplitterMoved

        On Error Resume Next
        lblLabel1.Left = lst.Left + 11

    End Sub

    Private Sub chkUseFullName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseFullName.CheckedChanged

        Try
            ' The flag must be set before the redraw, because ChangeNodesTextAppearance reads it
            ' for every node. Starting at Nodes(0) relabels the whole tree recursively; the Try
            ' covers an empty tree or an unset m_GenCode.
            m_GenCode.UseFullName = chkUseFullName.Checked
            m_GenCode.ChangeNodesTextAppearance(tvw.Nodes(0))
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's Checked state changes, so e.NewValue, not the item's
    ''' current state, tells whether the member is being selected.
    ''' </summary>
    Private Sub lst_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lst.ItemCheck

        Dim nodX As TreeNode
        Dim sNodeKey As String = ""
        Dim sLVWKey As String = ""

        Try
            nodX = tvw.SelectedNode

            ' MarkNode runs before the key checks below, so it is still called when one of the
            ' keys turns out to be empty.
            MarkNode(nodX, e.Index, e.NewValue = CheckState.Checked)

            sNodeKey = CStr(tvw.SelectedNode.Tag)
            ' The first two characters of the list item's tag are dropped, and what remains is
            ' used as the member part of the key.
            sLVWKey = CStr(lst.Items.Item(e.Index).Tag).Substring(2)

            If sNodeKey.Length = 0 Or sLVWKey.Length = 0 Then
                Return
            End If

            If e.NewValue = CheckState.Checked Then
                ' The stored key is the base node's tag and the member key on two lines.
                ' GetMemberCode splits them again at the first line break, so the layout must stay
                ' in step with it.
                m_GenCode.AddToOverrideList(sNodeKey & Environment.NewLine & sLVWKey)
            Else
                m_GenCode.DeleteFromOverrideList(sNodeKey & Environment.NewLine & sLVWKey)
            End If

            ' Insert is only useful while at least one member is selected, so the button follows
            ' the table's count after every change.
            btnInsert.Enabled = (m_GenCode.OverrideListCount > 0)

        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by designer.", ex)
        End Try

    End Sub

    'lblHint Enter Events

    Private Sub tvw_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvw.Enter

        lblHint.Text = sHinttvw

    End Sub

    Private Sub lst_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst.Enter

        ' Errors are ignored so that entering an empty list, where Items(0) does not exist, does
        ' nothing beyond updating the hint.
        On Error Resume Next
        lblHint.Text = sHintlst
        ' Selecting and focusing the first item gives keyboard users a visible starting row when
        ' they tab into the list.
        If lst.SelectedItems.Count = 0 Then
            lst.Items(0).Selected = True
            lst.Items(0).Focused = True
        End If

    End Sub

    Private Sub chkUseFullName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseFullName.Enter

        lblHint.Text = sHintchkUseFullName

    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter

        lblHint.Text = sHintchkGenerateComments

    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter

        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion

    End Sub

    Private Sub btnHelp_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Enter

        lblHint.Text = sHintbtnHelp

    End Sub

    Private Sub btnCancel_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Enter

        lblHint.Text = sHintbtnCancel

    End Sub

    Private Sub btnInsert_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Enter

        lblHint.Text = sHintbtnInsert

    End Sub

    Private Sub UpdateListChecks(ByVal bChecked As Boolean)

        Dim i As Int32

        ' Setting Checked on each item raises lst_ItemCheck for it, so the override table and the
        ' Insert button are updated one item at a time. The loop only covers the members currently
        ' shown for the selected base.
        On Error Resume Next
        For i = 0 To lst.Items.Count - 1
            lst.Items.Item(i).Checked = bChecked
        Next

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Opens the help topic for this dialog; any failure is reported through
            ' Utils.ExceptionMessage instead of being raised.
            Dim oCss As New DraraRen.CSuppGlobal
            oCss.InitHtmlHelp()
            oCss.htmlhelp.ShowTopic("htm/AdvCodeBuilders_MemberOverride.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    Private Sub llbAllOn_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOn.LinkClicked

        UpdateListChecks(True)

    End Sub

    Private Sub llbAllOff_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbAllOff.LinkClicked

        UpdateListChecks(False)

    End Sub

    Private Sub llbAllOn_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llbAllOn.Enter

        lblHint.Text = sHintllbAllOn

    End Sub

    Private Sub llbAllOff_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llbAllOff.Enter

        lblHint.Text = sHintllbAllOff

    End Sub

    Private Sub tvw_BeforeCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvw.BeforeCollapse

        ' Every collapse is cancelled, so the tree stays fully expanded.
        e.Cancel = True

    End Sub

    Private Sub lblLabel3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLabel3.Enter

        On Error Resume Next
        ' Entering the label moves focus straight on to the tree, so the label's mnemonic or tab
        ' stop leads to the control it names.
        tvw.Focus()

    End Sub

    Private Sub lblLabel1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLabel1.Enter

        On Error Resume Next
        ' Forwards focus from the label to the member list in the same way.
        lst.Focus()

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        On Error Resume Next
        ' MyBase.OnLoad raises the Load event, so TypeMemberOverride_Load restores the form
        ' position before the fonts and hints below are applied.
        MyBase.OnLoad(e)

        SetControlFont(tvw, m_dteMain) 'treeview always gets IDE font
        SetControlFont(lst, m_dteMain) 'listview always gets IDE font

        ' The hint strings must be filled before the Enter and MouseMove handlers read them.
        SetHintVariables()
        ' Passing -1, -1 makes ShowDescription accept the call unconditionally, so the default
        ' hint is scheduled on every load.
        ClearDescription(-1, -1)

    End Sub

    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click

        Try
            ' Passes along the form's IDE, add-in, settings, database and workspace objects.
            Dim oStandards As New Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_Workspace)
            oStandards.ShowManager()

        Catch ex As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try

    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter

        lblHint.Text = sHintbtnStandards

    End Sub

#End Region

#Region "Form Hint Method Calls"

    'Subroutine to set hint value variables:
    Private Sub SetHintVariables()

        ' Each sHint field set below is read by both the Enter handler and the MouseMove handler
        ' of the matching control.
        sHinttvw = "Select one of the active type's inherited base types in order to view " _
                    & "its overridable methods and properties. " _
                    & "Base type nodes are bolded if there is at least one method selected (checked)."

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

    'All Labels/Controls that follow have names
    'with a prefix - "sHint" - and suffix that
    'matches the exact object name, according the
    'controls specifications. The value of the strings
    'is data to be displayed in the form-level "Hint label",
    'or lblHint, when cursor hovers over a specified control
    Private Sub tvw_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvw.MouseMove
        ' Mouse moves only schedule a hint. The label changes once the timer fires, unless a
        ' different hint restarts the countdown.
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

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' The optional argument is omitted, so the default prompt text becomes the pending hint.
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")
        ' Movements reported at the same point as the previous one are ignored, and so is a hint
        ' equal to the one already pending; the timer is only restarted for a real change.
        If ShowDescription(X, Y) Then
            If sHint <> sDelayedHint Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    ' With the form as SynchronizingObject, Elapsed runs on the form's UI thread,
                    ' so the handler can set lblHint.Text directly.
                    oTmrDelayedHint.SynchronizingObject = Me
                    oTmrDelayedHint.Interval = 500
                End If
                ' Stopping before starting restarts the 500 ms countdown. For example, moving from
                ' the tree to the list within 300 ms means the tree hint is never shown, only the
                ' list hint 500 ms later.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' The timer is stopped on its first tick, so each scheduled hint is applied once.
        oTmrDelayedHint.Stop()

        ' An empty pending hint falls back to the same default prompt text used by SetDelayedHint.
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' Static locals keep the last accepted point between calls and start at 0, 0.
        Static lastX As Integer, lastY As Integer
        ' -1, -1 means "no position" and always passes without touching the stored point.
        ' Otherwise, a call at (10, 5) right after another at (10, 5) returns False, while (11, 5)
        ' is accepted and stored.
        If X = -1 And Y = -1 Then
            Return True
        ElseIf lastX = X And lastY = Y Then
            Return False
        Else
            lastX = X
            lastY = Y
        End If
        Return True
    End Function

#End Region

    Private Sub TypeMemberOverride_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moving over the form's background, away from any control, puts the default prompt back.
        ClearDescription(e.X, e.Y)
    End Sub

#Region "CGenerateCode Support Class"

    Partial Private Class CGenerateCode

        Private Const S_TODO As String = "TODO: Add your implementation before or after the following base method call"
        Private Const S_TODO_VB As String = "'" & S_TODO
        Private Const S_TODO_CS As String = "//" & S_TODO

        '//Member Declarations
        Private mm_Class As EnvDTE.CodeClass

        Private mm_TVW As System.Windows.Forms.TreeView
        Private mm_LST As System.Windows.Forms.ListView
        Private mm_bUseFullName As Boolean
        ''' <summary>
        ''' These Shared fields, and mm_bUseXMLComments, belong to the class rather than the
        ''' instance. Each constructor call or GetCode call overwrites them for every CGenerateCode
        ''' object.
        ''' </summary>
        Private Shared mm_LangType As SyvoRix.CodeSMART10.Globals.ELanguageType
        Private Shared m_oStdNames As AxCsNamingStandardsNet10.CNameBuilder

        ''' <summary>
        ''' mm_colBases maps a tree node's tag to its CBase. mm_colOverride holds the two-line keys
        ''' of the selected members, each used as both key and value.
        ''' </summary>
        Private mm_colBases As Hashtable
        Private mm_colOverride As Hashtable
        ''' <summary>
        ''' While this flag is False, LoadBaseAndInterfaces tries the EnvDTE code model first and
        ''' reflection only as a fallback.
        ''' </summary>
        Private mm_WorkWithReflection As Boolean
        Private Shared mm_bUseXMLComments As Boolean

        Public Sub New(ByVal oClass As EnvDTE.CodeClass, ByVal oTVW As System.Windows.Forms.TreeView, ByVal oLST As System.Windows.Forms.ListView, ByVal oNS As AxCsNamingStandardsNet10.CNameBuilder, ByVal LangType As SyvoRix.CodeSMART10.Globals.ELanguageType)

            '//Set the class member objects:
            mm_Class = oClass
            mm_TVW = oTVW
            mm_LST = oLST
            mm_LangType = LangType
            m_oStdNames = oNS
            mm_colBases = New Hashtable
            mm_colOverride = New Hashtable
            mm_WorkWithReflection = False
            mm_bUseXMLComments = False

        End Sub

        Public Sub Shutdown()

            ' After this, OverrideListCount still returns 0 through its Nothing check.
            mm_colBases = Nothing
            mm_colOverride = Nothing

        End Sub

        ''' <summary>
        ''' Rebuilds the tree from scratch for the class given to the constructor.
        ''' </summary>
        Public Sub LoadInformation()

            Dim bMayHaveOverridableMembers As Boolean = False

            mm_TVW.Nodes.Clear()

            Try
                ' Reading Bases can throw; that is treated the same as having no bases.
                If mm_Class.Bases.Count > 0 Then
                    bMayHaveOverridableMembers = True
                End If

            Catch
                bMayHaveOverridableMembers = False

            End Try

            If bMayHaveOverridableMembers Then

                '//Class/Struct/Interface exposes either bases/inherits. 
                LoadBaseAndInterfaces(CType(mm_Class, EnvDTE.CodeElement), Nothing)

            Else

                Dim oObjType As System.Type

                '//Get the reflection type information for System.Object class, since it doesn't expose bases/inherits:
                oObjType = System.Type.GetType("System.Object")

                Dim oBase As CBase = New CBase()

                oBase.InitInfo(oObjType, "0_", mm_bUseFullName)

                Dim nodX As TreeNode = Nothing

                Try
                    nodX = AddNode(Nothing, oBase.Key, oBase.Text)
                Catch
                End Try

                ' The base is registered only if its node was created, so every registered key has
                ' a node whose tag matches it.
                If Not nodX Is Nothing Then
                    mm_colBases.Add(oBase.Key, oBase)
                End If

            End If

            Try
                ' Selecting the first root raises the tree's AfterSelect event. The Try covers a
                ' tree left empty.
                mm_TVW.SelectedNode = mm_TVW.Nodes(0)
            Catch
            End Try

        End Sub

        ''' <summary>
        ''' Fills the list with the overridable members of the base whose key is in the node's tag.
        ''' Returns True when at least one added item comes out checked.
        ''' </summary>
        Public Function LoadChildrenInList(ByVal nodX As TreeNode) As Boolean

            Dim sKey As String = ""
            Dim oBase As CBase = Nothing
            Dim oMember As CBaseMember = Nothing
            Dim oListItem As System.Windows.Forms.ListViewItem
            Dim bAnyChildrenSelected As Boolean

            Try

                ' EndUpdate sits in the Finally block, so drawing resumes even on the early Return
                ' paths. On those paths the list has already been cleared and stays empty.
                mm_LST.BeginUpdate()
                mm_LST.Items.Clear()

                Try
                    sKey = nodX.Tag.ToString()
                    oBase = CType(mm_colBases.Item(sKey), CBase)
                Catch
                End Try

                If oBase Is Nothing Then
                    Return False
                End If

                If oBase.Members Is Nothing Then
                    Return False
                End If

                If oBase.Members.Count = 0 Then
                    Return False
                End If

                Dim obj As Object
                For Each obj In oBase.Members.Values()

                    Try
                        oMember = CType(obj, CBaseMember)
                    Catch
                    End Try

                    If Not oMember Is Nothing Then

                        If Not oMember.AsCodeElement Is Nothing Then

                            ' Nested classes, interfaces and structs are skipped. Other code-model
                            ' members appear only if CanBeOverriden says so.
                            Select Case oMember.AsCodeElement.Kind

                                Case EnvDTE.vsCMElement.vsCMElementClass
                                Case EnvDTE.vsCMElement.vsCMElementInterface
                                Case EnvDTE.vsCMElement.vsCMElementStruct
                                Case Else
                                    If oMember.CanBeOverriden Then
                                        oListItem = AddListItem(oMember)
                                        ' Once one checked item is found, later items cannot reset
                                        ' the result to False.
                                        If Not bAnyChildrenSelected Then
                                            bAnyChildrenSelected = oListItem.Checked
                                        End If
                                    End If

                            End Select

                        Else

                            ' Members with no code element (loaded through reflection) are listed
                            ' without the CanBeOverriden check.
                            oListItem = AddListItem(oMember)
                            If Not bAnyChildrenSelected Then
                                bAnyChildrenSelected = oListItem.Checked
                            End If

                        End If

                    End If

                Next

                '//Resort list, if needed:
                If mm_LST.Items.Count > 1 Then
                    ' Sorting happens only with two or more items; the first row is then selected
                    ' so the list has a current item.
                    SortList()
                    mm_LST.Items.Item(0).Selected = True
                End If

            Catch

            Finally

                mm_LST.EndUpdate()

            End Try

            Return bAnyChildrenSelected

        End Function

        ''' <summary>
        ''' Relabels a node and, recursively, all its children, using the current full-name setting.
        ''' The code-model element is preferred, and the reflection type is used when the element is
        ''' absent.
        ''' </summary>
        Public Sub ChangeNodesTextAppearance(ByVal nodX As TreeNode)

            Dim sKey As String = ""
            Dim oBase As CBase = Nothing
            Dim nod As TreeNode
            Dim nodcol As TreeNodeCollection = Nothing

            If Not nodX Is Nothing Then

                ' The tag is read outside the Try, so a node without a tag stops the walk with an
                ' exception that the caller must handle.
                sKey = nodX.Tag.ToString()

                Try
                    oBase = CType(mm_colBases.Item(sKey), CBase)
                Catch

                End Try

                If Not oBase Is Nothing Then

                    If Not oBase.Base_AsCodeEl Is Nothing Then
                        nodX.Text = EnvDTEHelper.GetText(oBase.Base_AsCodeEl, mm_bUseFullName)
                    Else
                        nodX.Text = ReflectionHelper.GetText(oBase.Base_AsType, mm_bUseFullName)
                    End If

                    Try
                        nodcol = nodX.Nodes

                    Catch
                    End Try

                    If Not nodcol Is Nothing Then

                        For Each nod In nodcol
                            ChangeNodesTextAppearance(nod)
                        Next

                    End If

                End If

            End If

        End Sub

        ''' <summary>
        ''' Hashtable.Add throws on a key that already exists; the empty Catch makes a repeated add
        ''' a no-op.
        ''' </summary>
        Public Sub AddToOverrideList(ByVal NewKey As String)
            'KEY COMPONENTS:
            ' a) The member type key in the first line
            ' b) Full qualified member name in the second line
            Try
                mm_colOverride.Add(NewKey, NewKey)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' The key must match the added string exactly, including the line break. Removing a key
        ''' that is not present leaves the table unchanged.
        ''' </summary>
        Public Sub DeleteFromOverrideList(ByVal ExistingKey As String)
            'KEY COMPONENTS:
            ' a) The member type key in the first line
            ' b) Full qualified member name in the second line
            Try
                mm_colOverride.Remove(ExistingKey)
            Catch
            End Try
        End Sub

        Public Function OverrideListCount() As Integer

            If mm_colOverride Is Nothing Then
                Return 0
            Else
                Return mm_colOverride.Count
            End If

        End Function

        ''' <summary>
        ''' Builds the text to insert from every selected key. The result starts with a line break,
        ''' and each member's code is followed by one more.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal UseXMLComments As Boolean) As String

            GetCode = Environment.NewLine
            Dim sTemp As String = ""
            Dim sList As String = ""

            ' Stored in a Shared field so that code built during this call can read the setting.
            mm_bUseXMLComments = UseXMLComments

            ' Hashtable enumeration order is not the order in which items were checked, so members
            ' appear in an unspecified order.
            For Each sList In mm_colOverride.Values

                sTemp = GetMemberCode(sList)

                ' A member's text is skipped if it already occurs anywhere in the result built so
                ' far.
                If GetCode.IndexOf(sTemp) < 0 Then
                    GetCode = GetCode & sTemp & Environment.NewLine
                End If

            Next

            If EncloseInRegion Then

                ' The region wrapping is applied last, around the whole text including its leading
                ' line break.
                GetCode = ApplyRegion(GetCode, "Implement member override", mm_LangType, "")

            End If

        End Function

        ''' <summary>
        ''' Splits a two-line key and returns that member's override body plus a line break.
        ''' </summary>
        Private Function GetMemberCode(ByVal Key As String) As String

            Dim sKey As String = ""
            Dim sSubKey As String = ""
            Dim oMemberCodeEl As EnvDTE.CodeElement = Nothing
            Dim oMemberMemberInfo As System.Reflection.MemberInfo = Nothing
            Dim oMember As CBaseMember = Nothing
            Dim sOverride As String = ""

            'EXAMPLE OF SOURCE STRING:
            '   1_
            '   System.String.GetType()

            sSubKey = ""
            sKey = ""

            Try
                'The first line is the sKey:
                sKey = Key.Substring(0, Key.IndexOf(Environment.NewLine)).Trim

                'The second line is the SubKey:
                sSubKey = Key.Substring(Key.IndexOf(Environment.NewLine))
                sSubKey = sSubKey.Replace(Environment.NewLine, "").Trim

            Catch
            End Try

            ' A key without a line break makes the Substring calls above throw. Both parts then
            ' stay empty, and "" is returned without a trailing line break.
            If sKey.Length = 0 Or sSubKey.Length = 0 Then
                Return ""
            End If

            Try
                ' Looks up the base by the first line and the member by the second. Any failed
                ' lookup leaves both references Nothing.
                oMember = CType(CType(mm_colBases.Item(sKey), CBase).Members.Item(sSubKey), CBaseMember)
                oMemberCodeEl = oMember.AsCodeElement
                oMemberMemberInfo = oMember.AsMemberInfo

            Catch

            End Try

            If Not oMemberMemberInfo Is Nothing OrElse Not oMemberCodeEl Is Nothing Then

                ' The code-model body is preferred when both forms exist. If neither exists, only
                ' a line break is returned.
                If Not oMemberCodeEl Is Nothing Then
                    sOverride = EnvDTEHelper.GetFullBody(oMember, sSubKey, sKey, mm_LangType)
                Else
                    sOverride = ReflectionHelper.GetFullBody(oMember, sSubKey, sKey, mm_LangType)
                End If

            End If

            GetMemberCode = sOverride & Environment.NewLine

            oMember = Nothing
            oMemberCodeEl = Nothing

        End Function

#Region "Loading Methods"

        ''' <summary>
        ''' Chooses between the code model and reflection for one element and adds its bases beneath
        ''' nodCodeEl, where Nothing means the tree root.
        ''' </summary>
        Private Sub LoadBaseAndInterfaces(ByVal CodeEl As EnvDTE.CodeElement, ByVal nodCodeEl As System.Windows.Forms.TreeNode)
            Dim bEnvDTE As Boolean

            If Not mm_WorkWithReflection Then

                Try
                    bEnvDTE = True
                    ' The element counts as usable through the code model only when its
                    ' ProjectItem has a ContainingProject. Any exception while reading that chain
                    ' switches to reflection.
                    bEnvDTE = (CodeEl.ProjectItem.ContainingProject Is Nothing = False)
                Catch

                    bEnvDTE = False
                End Try

                If bEnvDTE Then
                    ' When LoadBase returns False, LoadInterfaces is skipped for this element.
                    If Not LoadBase(CodeEl, nodCodeEl) Then
                        Return
                    End If
                    LoadInterfaces(CodeEl, nodCodeEl)
                End If
            End If


            ' The reflection path replaces the node already created for this element with one
            ' built from the reflection type found for it.
            If Not mm_WorkWithReflection And Not bEnvDTE Then

                Dim cT As Type

                cT = FindType(CodeEl)

                If Not cT Is Nothing Then
                    Dim sTemp As String = ""

                    If nodCodeEl Is Nothing Then
                        sTemp = "0_"
                    Else
                        sTemp = nodCodeEl.Tag.ToString()
                    End If

                    Dim nodX As TreeNode
                    Dim oBase As CBase = Nothing
                    Dim oParentNode As TreeNode = Nothing

                    If Not nodCodeEl Is Nothing Then

                        ' A node with no parent is a root. It is removed with its registered key
                        ' and rebuilt at root level under "0_".
                        If nodCodeEl.Parent Is Nothing Then

                            'Root-level Base element to be processed:
                            'First, remove default node and
                            'clear default key:
                            nodCodeEl.Remove()
                            mm_colBases.Remove(sTemp)

                            'Reset oTreeNode, oBase and sKey variables as root-level data:
                            oBase = New CBase
                            oBase.InitInfo(cT, "0_", mm_bUseFullName)

                            'Create new root node:
                            Try
                                oParentNode = AddNode(Nothing, oBase.Key, oBase.Text)
                            Catch
                            End Try

                        Else 'This is an inherited base of a first-class  or class member:

                            ' For a nested node, the parent's tag is passed to InitInfo before the
                            ' old node and its key are dropped.
                            nodX = nodCodeEl.Parent
                            nodCodeEl.Remove()

                            'Clear default base key:
                            mm_colBases.Remove(sTemp)

                            'Reset oNode, oBase and sKey variables:
                            oBase = New CBase
                            oBase.InitInfo(cT, nodX.Tag.ToString(), mm_bUseFullName)

                            'Create new node:
                            Try
                                oParentNode = AddNode(nodX, oBase.Key, oBase.Text)
                            Catch
                            End Try

                        End If

                    End If

                    ' Registration and recursion happen only when the new node was created; with
                    ' nodCodeEl Nothing no node is made, and the walk stops here.
                    If Not oParentNode Is Nothing Then
                        ' Add the new sKey (SubKey) to the hashtable (key collection):
                        mm_colBases.Add(oBase.Key, oBase)
                        LoadBaseAndInterfaces(cT, oParentNode)
                    End If

                End If

            End If

        End Sub

        ''' <summary>
        ''' Adds one node per class or interface base of the element and recurses into each one.
        ''' Returns True only if at least one base node was added.
        ''' </summary>
        Private Function LoadBase(ByVal CodeEl As EnvDTE.CodeElement, ByVal nodCodeEl As System.Windows.Forms.TreeNode) As Boolean

            Dim nodCollX As EnvDTE.CodeElements = Nothing
            Dim codX As EnvDTE.CodeElement
            Dim nodY As System.Windows.Forms.TreeNode = Nothing
            Dim i As Integer
            Dim oBase As CBase
            Dim sKey As String = ""

            Try
                ' Only classes and interfaces have a Bases collection here; any other kind leaves
                ' the collection Nothing and returns False.
                If CodeEl.Kind = EnvDTE.vsCMElement.vsCMElementClass Then
                    nodCollX = CType(CodeEl, EnvDTE.CodeClass).Bases

                ElseIf CodeEl.Kind = EnvDTE.vsCMElement.vsCMElementInterface Then
                    nodCollX = CType(CodeEl, EnvDTE.CodeInterface).Bases

                End If

            Catch
                'Do nothing.
            End Try

            If nodCollX Is Nothing Then
                Return False

            ElseIf nodCollX.Count = 0 Then

                'System.Object class is a special case
                If mm_LangType = Globals.ELanguageType.eltCSharp Then

                    Dim oSysObjType As System.Type = System.Type.GetType("System.Object")

                    If nodCodeEl Is Nothing Then
                        sKey = "0_"
                    Else
                        sKey = nodCodeEl.Tag.ToString()
                    End If

                    Dim oSysObject As CBase = New CBase

                    oSysObject.InitInfo(oSysObjType, sKey, mm_bUseFullName)

                    Try
                        nodY = AddNode(nodCodeEl, oSysObject.Key, oSysObject.Text)
                    Catch
                    End Try

                    If Not nodY Is Nothing Then
                        mm_colBases.Add(oSysObject.Key, oSysObject)
                    End If

                End If

                Return False

            End If

            Dim bReturn As Boolean

            ' EnvDTE's CodeElements collection is indexed from 1, so the loop runs from 1 to
            ' Count.
            For i = 1 To nodCollX.Count
                Try
                    codX = CType(nodCollX.Item(i), EnvDTE.CodeElement)
                Catch
                    codX = Nothing
                End Try
                If Not codX Is Nothing Then

                    Select Case codX.Kind
                        ' Each base is keyed from its parent's tag, or from "0_" at the root, so
                        ' keys follow the tree structure.
                        Case EnvDTE.vsCMElement.vsCMElementClass, EnvDTE.vsCMElement.vsCMElementInterface

                            If nodCodeEl Is Nothing Then
                                sKey = "0_"
                            Else
                                sKey = nodCodeEl.Tag.ToString()
                            End If

                            oBase = New CBase
                            oBase.InitInfo(codX, sKey, mm_bUseFullName)

                            Try
                                nodY = AddNode(nodCodeEl, oBase.Key, oBase.Text)
                            Catch
                                nodY = Nothing
                            End Try

                            If Not nodY Is Nothing Then

                                bReturn = True
                                ' The key is registered before recursing, so nodes deeper in the
                                ' walk can look up this base by its tag.
                                mm_colBases.Add(oBase.Key, oBase)
                                ' Call a recursive function to add/read base information:
                                LoadBaseAndInterfaces(codX, nodY)

                            End If

                    End Select

                End If
            Next

            Return bReturn

        End Function

        Private Function LoadInterfaces(ByVal CodeEl As EnvDTE.CodeElement, ByVal nodCodeEl As System.Windows.Forms.TreeNode) As Boolean

            Return False

        End Function

        Private Function AddNode(ByVal ParentNode As TreeNode, ByVal sKey As String, ByVal sText As String) As TreeNode

            Dim nodX As TreeNode
            nodX = New TreeNode
            ' The tag holds the key that mm_colBases and the override keys refer to, so it must
            ' match the registered CBase key.
            nodX.Tag = sKey
            nodX.Text = sText
            nodX.ImageIndex = 0
            With nodX
                .Expand()
                ' Each node gets its own regular-weight font copied from the tree's font, instead
                ' of sharing the tree's font object.
                .NodeFont = New Font(mm_TVW.Font, FontStyle.Regular)
            End With

            If ParentNode Is Nothing Then
                mm_TVW.Nodes.Add(nodX)
            Else
                ParentNode.Nodes.Add(nodX)
            End If

            Return nodX

        End Function

#End Region

    End Class

#End Region

End Class
