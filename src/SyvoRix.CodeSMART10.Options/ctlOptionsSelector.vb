' Builds and drives the tree of option categories in an options dialog. The tree has top-level
' folder nodes whose Tag starts with "#", each holding pane nodes whose Tag names a pane, plus one
' unselectable separator row. Load fills the tree and restores the pane that SaveLastSelectedNode
' stored, using LastKnownNodeSelected; if that fails it falls back to the license pane. Every
' selection then passes through AfterSelect, which keeps one folder bold and expanded and raises
' NodeSelected for the host. A half-second timer shared by the mouse handlers delays ShowHint, so
' the host's status text changes only after the pointer settles on a new area.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Timers
Imports System.Windows.forms
Imports SyvoRix.CodeSMART10.Globals

Friend Class ctlOptionsSelector
    Inherits UserControl

    Private m_SelectedCodeNode As TreeNode
    Private m_sFirstNodeKey As String = ""
    ''' <summary>
    ''' Folder that AfterSelect last made bold and expanded. It is collapsed and reset to the normal
    ''' font when the selection moves to a different folder or to a pane under another folder.
    ''' </summary>
    Private m_LastFolderSelectedNode As TreeNode
    ''' <summary>
    ''' Both fonts are built once in Load from the tree's font. AfterSelect swaps folders between
    ''' them, so they must exist before the first selection fires.
    ''' </summary>
    Private oFont_Normal As Font
    Private oFont_Bold As Font
    ''' <summary>
    ''' Last path that CurrNodeFullPath produced for a pane node. The folder branch returns FullPath
    ''' directly and leaves this value as it was.
    ''' </summary>
    Private m_sCurrNodeFullPath As String = ""

    ''' <summary>
    ''' Filled only when TreeV is read; the rest of the control works on tv directly.
    ''' </summary>
    Private m_tv As TreeView

    'Declare a public event that informs the caller of a Node selection.
    Public Event NodeSelected(ByVal Node As TreeNode)

    'Declare a public event that informs the form that its status bar needs changing
    Public Event ShowHint(ByVal HintMsg As String)

    ' Declare timers for showing status-bar descriptions
    Private WithEvents oTmrDelayedHint As System.Timers.Timer    ' Delayed mouse-over

    ' Declare a string variable to store status-bar descriptions
    Private sDelayedHint As String

    ' Declare string variable for tree view description
    Private sHinttv As String

    ''' <summary>
    ''' Copies tv into m_tv on every read and returns that same tree instance.
    ''' </summary>
    Public ReadOnly Property TreeV() As TreeView
        Get
            m_tv = tv
            TreeV = m_tv
        End Get
    End Property

    ''' <summary>
    ''' Returns the full tree path for a folder and "folder &amp; Separator &amp; pane" for a pane,
    ''' or an empty string when nothing is selected. Folder texts keep their trailing spaces.
    ''' Selecting Identification with Separator " &gt; " yields "General    &gt; Identification",
    ''' and with the default empty Separator it yields "General   Identification".
    ''' </summary>
    Public ReadOnly Property CurrNodeFullPath(Optional ByVal Separator As String = "") As String
        Get
            Dim sSeparatedString() As String = New String(2) {}

            If Not tv.SelectedNode Is Nothing Then
                ' Folder nodes are recognised by the leading "#" of their Tag; pane tags start
                ' with "ctlPane_".
                If CStr(tv.SelectedNode.Tag).Substring(0, 1).Equals("#") Then
                    CurrNodeFullPath = tv.SelectedNode.FullPath
                Else
                    Try
                        ' FullPath is split on "\". If it yields only one part, sSeparatedString(1) throws and
                        ' the catch keeps just sSeparatedString(0).
                        sSeparatedString = Split(tv.SelectedNode.FullPath, "\")
                        m_sCurrNodeFullPath = sSeparatedString(0) & Separator & sSeparatedString(1)
                    Catch
                        m_sCurrNodeFullPath = sSeparatedString(0)
                    End Try
                    CurrNodeFullPath = m_sCurrNodeFullPath
                End If
            Else
                CurrNodeFullPath = ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' The value written here is what LastKnownNodeSelected reads back at the next Load, so both
    ''' must use the same Settings\Options key and value name.
    ''' </summary>
    Sub SaveLastSelectedNode()

        Dim sLastOptNode As String = ""

        'This saves the current selection LastOptNodeTag to the registry for later retrieval when displaying the Options dialog

        Try
            ' With no selection SelectedNode is Nothing, so this access throws and the catch
            ' leaves an empty tag.
            sLastOptNode = CStr(tv.SelectedNode.Tag)
            ' A folder tag is swapped for its first child's tag because LastKnownNodeSelected only
            ' matches second-level nodes. Selecting General therefore saves "ctlPane_General_ID".
            ' The separator has no children, so Nodes(0) throws and the empty result is not saved.
            If sLastOptNode.StartsWith("#") Then
                sLastOptNode = CStr(tv.SelectedNode.Nodes(0).Tag)
            End If
        Catch
            sLastOptNode = ""
        End Try

        ' Empty tags are skipped, so a failed read never overwrites the pane saved earlier.
        If Not sLastOptNode Is Nothing Then
            If sLastOptNode.Length > 0 Then GlobalTypes.g_oAppSettings_HKCU.SaveSetting("Settings\Options", "LastOptNodeTag", sLastOptNode)
        End If


    End Sub
    ''' <summary>
    ''' Searches each folder's direct children, then the folder itself, for an exact, case-sensitive
    ''' Tag match and selects it, which raises AfterSelect. Exit For inside the child loop only
    ''' leaves that inner loop, so later folders are still scanned. With no match the current
    ''' selection is returned unchanged.
    ''' </summary>
    Function MakeSelectedNode(ByVal NodeTag As String) As TreeNode
        'Activate the Node which has been set.

        Dim oNode As TreeNode
        Dim oNodeChild As TreeNode

        For Each oNode In tv.Nodes
            If oNode.GetNodeCount(True) > 0 Then
                For Each oNodeChild In oNode.Nodes
                    If CStr(oNodeChild.Tag).Equals(NodeTag) Then
                        tv.SelectedNode = oNodeChild
                        Exit For
                    End If
                Next
            End If
            If CStr(oNode.Tag).Equals(NodeTag) Then
                tv.SelectedNode = oNode
                Exit For
            End If
        Next

        MakeSelectedNode = tv.SelectedNode

    End Function
    ''' <summary>
    ''' Compares without regard to case and selects the first pane node carrying the saved tag;
    ''' folder nodes are never compared. Returns False when the setting is absent, empty or
    ''' unreadable, since no pane tag equals the empty string.
    ''' </summary>
    Function LastKnownNodeSelected() As Boolean

        Dim oNode As TreeNode
        Dim oNodeChild As TreeNode
        Dim sLastOptNode As String = ""

        'This checks whether there is a last known selection LastOptNodeTag saved from the registry, if so,
        'then it displays it

        sLastOptNode = ""

        Try
            sLastOptNode = CStr(GlobalTypes.g_oAppSettings_HKCU.GetSetting("Settings\Options", "LastOptNodeTag", ""))

        Catch
            sLastOptNode = ""
        End Try
        For Each oNode In tv.Nodes

            For Each oNodeChild In oNode.Nodes
                If CStr(oNodeChild.Tag).ToLower.Equals(sLastOptNode.ToLower) Then
                    tv.SelectedNode = oNodeChild
                    LastKnownNodeSelected = True
                    Exit Function
                End If
            Next
        Next
        LastKnownNodeSelected = False


    End Function

    ''' <summary>
    ''' Rebuilds the whole tree on each load. Clear removes earlier nodes, and BeginUpdate/EndUpdate
    ''' hold back repainting while nodes are added. The selection is made only after EndUpdate, so
    ''' the AfterSelect it raises works on the finished tree and the host receives NodeSelected
    ''' during Load.
    ''' </summary>
    Private Sub ctlOptionsSelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oNodeFont As Font
        Dim oNode As TreeNode
        Dim oNodeChild As TreeNode
        Dim oNodeSpec As TreeNode
        Dim oNodeSep As TreeNode

        'Bold Nodes for folders, normal fonts for Nodes
        oFont_Normal = New Font(tv.Font, FontStyle.regular)
        oFont_Bold = New Font(tv.Font, FontStyle.Bold)

        tv.Nodes.Clear()
        tv.BeginUpdate()

        'General options folder
        oNodeFont = New Font(tv.Font, FontStyle.regular)
        ' Every folder gets a "#" tag and every pane a "ctlPane_" tag. AfterSelect,
        ' CurrNodeFullPath, SaveLastSelectedNode and MakeSelectedNode depend on that split, so new
        ' entries must follow it. One regular Font instance, oNodeFont, is shared by all nodes.
        oNode = New TreeNode
        ' Trailing spaces are part of Text, so they also appear in FullPath and in the result of
        ' CurrNodeFullPath.
        oNode.Text = "General   "
        oNode.Tag = "#General"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Text = "Identification"
        oNodeChild.Tag = "ctlPane_General_ID"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Text = "Error Reporting"
        oNodeChild.Tag = "ctlPane_General_ErrorReporting"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Text = "Web Update"
        oNodeChild.Tag = "ctlPane_General_Update"
        oNode.Nodes.Add(oNodeChild)

        'Databases
        oNode = New TreeNode
        oNode.Text = "Databases   "
        oNode.Tag = "#Databases"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Text = "Code Databases"
        oNodeChild.Tag = "ctlPane_General_CodeDB"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Text = "Offline"
        oNodeChild.Tag = "ctlPane_General_Offline"
        oNode.Nodes.Add(oNodeChild)

        'Interface behavior
        oNode = New TreeNode
        oNode.Text = "Interface   "
        oNode.Tag = "#Interface"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.Text = "Dialog Positions"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_Interface_DialogPos"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.Text = "Menu and Toolbars"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_Interface_Toolbar"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.Text = "ToolWindows"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_Interface_ToolWindowRestore"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.Text = "Fonts"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_Interface_Font"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.Text = "Messages"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_Interface_Messages"
        oNode.Nodes.Add(oNodeChild)

        'Keyboard
        oNode = New TreeNode
        oNode.Text = "Keyboard   "
        oNode.Tag = "#Keyboard"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.Text = "Shortcuts"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_Keyboard_Shortcuts"
        oNode.Nodes.Add(oNodeChild)


        'Help, About and License
        oNode = New TreeNode
        oNode.Text = "About  "
        oNode.Tag = "#About"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        ' Kept in oNodeSpec as the pane selected at the end of Load when no saved pane is found.
        oNodeSpec = New TreeNode
        oNodeSpec.Text = "License Details"
        oNodeSpec.NodeFont = oNodeFont
        oNodeSpec.Tag = "ctlPane_About_LD"
        oNode.Nodes.Add(oNodeSpec)

        '-------------------------------------------------------------------

        'Separator
        oNodeSep = New TreeNode
        ' The separator is a childless root node whose blank text is drawn with a strikeout font
        ' in light gray, giving a horizontal rule. Its position between About (root index 4) and
        ' Code Analyzer (root index 6) is what the jumps of two in tv_KeyDown rely on.
        oNodeSep.Text = "                                        "
        oNodeSep.Tag = "#Separator"
        Dim oFontSep As New Font(tv.Font, FontStyle.Strikeout)

        oNodeSep.NodeFont = oFontSep
        oNodeSep.ForeColor = Color.LightGray
        tv.Nodes.Add(oNodeSep)



        '-------------------------------------------------------------------

        'Code Analyzer
        oNode = New TreeNode
        oNode.Text = "Code Analyzer     "
        oNode.Tag = "#CA"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.Text = "Settings"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_CA_Settings"
        oNode.Nodes.Add(oNodeChild)

        '---------------------------------------------------------------
        'Code Highlighting
        oNode = New TreeNode
        oNode.Text = "Code Highlighting     "
        oNode.Tag = "#Code Highlighting"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.Text = "Results Highlighting"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_CH_Results"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.Text = "Name Highlighting"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_CH_TypeName"
        oNode.Nodes.Add(oNodeChild)

        '-------------------------------------------------------------------

        'Code Tools
        oNode = New TreeNode
        oNode.Text = "Coding Tools    "
        oNode.Tag = "#Coding Tools"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        'Code Tools
        oNodeChild = New TreeNode
        oNodeChild.Text = "AutoBrackets"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_CodingTools_AutoBrackets"
        oNode.Nodes.Add(oNodeChild)

        'Code Tools
        oNodeChild = New TreeNode
        oNodeChild.Text = "AutoText"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_CodingTools_AutoText"
        oNode.Nodes.Add(oNodeChild)

        'Code Tools
        oNodeChild = New TreeNode
        oNodeChild.Text = "Standard Parameters"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_CodingTools_StandardParameters"
        oNode.Nodes.Add(oNodeChild)


        '----------------------------------------------------------------------

        oNode = New TreeNode
        oNode.Text = "Commenting Tools      "
        oNode.Tag = "#Commenting Tools"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.Text = "Regular Comments"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_CommentingTools_StandardComments"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.Text = "XML Comments"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_CommentingTools_XMLComments"
        oNode.Nodes.Add(oNodeChild)


        '----------------------------------------------------------------------


        oNode = New TreeNode
        oNode.Text = "Designer Analyzer      "
        oNode.Tag = "#Designer Analyzer"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont
        oNodeChild = New TreeNode
        oNodeChild.Text = "Settings"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_DA_Settings"
        oNode.Nodes.Add(oNodeChild)

        oNode = New TreeNode
        oNode.Text = "Designer Explorer      "
        oNode.Tag = "#Designer Explorer"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.Text = "Settings"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_DesignerExplorer_Settings"
        oNode.Nodes.Add(oNodeChild)

        oNode = New TreeNode
        oNode.Text = "Designer Tools    "
        oNode.Tag = "#Designer Tools"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.Text = "New Control Spy"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_DesignerTools_NewControl"
        oNode.Nodes.Add(oNodeChild)


        'Exception Handling
        oNode = New TreeNode
        oNode.Text = "Exception Handling     "
        oNode.Tag = "#Exception Handling"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.Text = "Settings"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_ExceptionH_Settings"
        oNode.Nodes.Add(oNodeChild)


        'Find and Replace
        oNode = New TreeNode
        oNode.Text = "Find and Replace     "
        oNode.Tag = "#Find and Replace"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.Text = "Results"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_ExtendedFind_Color"
        oNode.Nodes.Add(oNodeChild)

        'Property Tips
        oNode = New TreeNode
        oNode.Text = "Property Tips     "
        oNode.Tag = "#Property Tips"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont

        oNodeChild = New TreeNode
        oNodeChild.Text = "Status"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_Tips_Status"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.Text = "Properties"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_Tips_Properties"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.Text = "Behavior"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_Tips_Delay"
        oNode.Nodes.Add(oNodeChild)


        'Spelling Checker
        oNode = New TreeNode
        oNode.Text = "Spelling Checker      "
        oNode.Tag = "#Spelling Checker"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont


        oNodeChild = New TreeNode
        oNodeChild.Text = "Language"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_SP_Languages"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.Text = "Paths"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_SP_Paths"
        oNode.Nodes.Add(oNodeChild)

        oNodeChild = New TreeNode
        oNodeChild.Text = "Settings"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_SP_Settings"
        oNode.Nodes.Add(oNodeChild)

        oNode = New TreeNode
        oNode.Text = "Standards   "
        oNode.Tag = "#Standards"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont


        'Standards
        oNodeChild = New TreeNode
        oNodeChild.Text = "Naming Standards"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_Naming_Standards"
        oNode.Nodes.Add(oNodeChild)


        'TFS
        oNode = New TreeNode
        oNode.Text = "Team Foundation      "
        oNode.Tag = "#TFS"
        tv.Nodes.Add(oNode)
        oNode.NodeFont = oNodeFont


        oNodeChild = New TreeNode
        oNodeChild.Text = "Lockup Prevention"
        oNodeChild.NodeFont = oNodeFont
        oNodeChild.Tag = "ctlPane_TFS_Lockup"
        oNode.Nodes.Add(oNodeChild)
        ' Collapsing everything first means only the folder opened by the following selection ends
        ' up expanded.
        tv.CollapseAll()

        tv.EndUpdate()
        ' Falls back to License Details when no saved pane matches.
        If Not LastKnownNodeSelected() Then
            tv.SelectedNode = oNodeSpec
        End If

    End Sub


    ''' <summary>
    ''' Walks the direct children from FirstNode through NextNode and returns the first selected
    ''' one. Returns Nothing when there are no children or none is selected. GetNodeCount(True)
    ''' counts all descendants, but any positive count means FirstNode exists.
    ''' </summary>
    Private Function GetSelectedChildren(ByVal ParentNode As TreeNode) As TreeNode
        'Find selected tree view item(s)

        Dim nodex As TreeNode
        If ParentNode.GetNodeCount(True) > 0 Then
            nodex = ParentNode.FirstNode
            Do Until nodex Is Nothing
                If nodex.IsSelected Then
                    GetSelectedChildren = nodex
                    Exit Function
                End If
                nodex = nodex.NextNode
            Loop
        End If

        GetSelectedChildren = Nothing

    End Function

    ''' <summary>
    ''' Matches direct children by FullPath rather than by reference, so a child with the same path
    ''' text counts as the target. On a match the node gets selected image 2 and becomes the
    ''' selection, raising AfterSelect.
    ''' </summary>
    Private Sub SelectChildrenNode(ByVal ParentNode As TreeNode, ByVal NodeToSelect As TreeNode)
        Dim nodex As TreeNode
        If ParentNode.GetNodeCount(True) > 0 Then
            For Each nodex In ParentNode.Nodes
                If nodex.FullPath = NodeToSelect.FullPath Then

                    NodeToSelect.SelectedImageIndex = 2
                    tv.SelectedNode = NodeToSelect

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Keeps a single folder highlighted. Selecting a pane bolds its parent folder; selecting a
    ''' folder expands and bolds it. In both cases the previously recorded folder is collapsed and
    ''' unbolded if it is a different node. With General recorded, choosing Interface &gt; Fonts
    ''' collapses General and bolds Interface; choosing Messages next finds the same parent and only
    ''' raises NodeSelected again.
    ''' </summary>
    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect

        Try
            Dim oNodeSel As TreeNode

            oNodeSel = tv.SelectedNode

            ' The separator cannot arrive here because BeforeSelect cancels it, so the selected
            ' node is either a folder or a pane whose parent is a folder.
            If Not CStr(oNodeSel.Tag).StartsWith("#") Then

                If Not m_LastFolderSelectedNode Is Nothing Then
                    If m_LastFolderSelectedNode IsNot oNodeSel.Parent Then
                        m_LastFolderSelectedNode.Collapse()
                        m_LastFolderSelectedNode.NodeFont = oFont_Normal
                        m_LastFolderSelectedNode = oNodeSel.Parent
                    End If
                Else
                    m_LastFolderSelectedNode = oNodeSel.Parent
                End If

                ' Set on every pane selection, including the first one, when no folder was
                ' recorded yet.
                m_LastFolderSelectedNode.NodeFont = oFont_Bold

                RaiseEvent NodeSelected(oNodeSel)
            Else

                If Not m_LastFolderSelectedNode Is Nothing Then
                    If m_LastFolderSelectedNode IsNot oNodeSel Then
                        m_LastFolderSelectedNode.Collapse()
                        m_LastFolderSelectedNode.NodeFont = oFont_Normal
                        m_LastFolderSelectedNode = oNodeSel
                    End If
                Else
                    m_LastFolderSelectedNode = oNodeSel
                End If

                ' Folders expand on selection, and the host is told about the folder node itself
                ' rather than a pane.
                If Not oNodeSel.IsExpanded Then oNodeSel.Expand()
                oNodeSel.NodeFont = oFont_Bold

                RaiseEvent NodeSelected(oNodeSel)
            End If


        Catch ex As Exception
            ' Errors are shown through Utils.ExceptionMessage instead of propagating into the
            ' tree's event dispatch.
            Utils.ExceptionMessage("Exception while selecting nodes.", ex)
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' Skips the separator during keyboard navigation. Down from License Details, the pane under
    ''' About at root index 4, jumps to root node 4 + 2 = 6, Code Analyzer. Up from Code Analyzer at
    ''' index 6 jumps to 6 - 2 = 4, About. Setting Handled stops the tree's own one-step move onto
    ''' the separator, which BeforeSelect would cancel. Both jumps rely on the fixed root order
    ''' built in Load.
    ''' </summary>
    Private Sub tv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tv.KeyDown
        Select Case e.KeyCode
            Case Keys.Down
                'If not folder only; PreventKeyEvent if At End of Tree View

                Dim sSelectedTag As String = CStr(tv.SelectedNode.Tag)
                If sSelectedTag = "ctlPane_About_LD" Then
                    Dim noNode As TreeNode
                    Dim nIndex As Integer = tv.SelectedNode.Parent.Index
                    noNode = tv.Nodes.Item(nIndex + 2)
                    If Not noNode Is Nothing Then
                        tv.SelectedNode = noNode
                        e.Handled = True
                    End If
                End If

            Case Keys.Up
                'If not folder only; PreventKeyEvent if At Top of Tree View
                If CStr(tv.SelectedNode.Tag) = "#CA" Then
                    Dim noNode As TreeNode
                    Dim nIndex As Integer = tv.SelectedNode.Index
                    noNode = tv.Nodes.Item(nIndex - 2)
                    If Not noNode Is Nothing Then
                        tv.SelectedNode = noNode
                        e.Handled = True
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Cancels any attempt, by mouse or keyboard, to select the separator row.
    ''' </summary>
    Private Sub tv_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeSelect
        If CStr(e.Node.Tag) = "#Separator" Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the tree's hint at once when focus enters the tree, without the timer delay.
    ''' </summary>
    Private Sub tv_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.Enter
        RaiseEvent ShowHint(sHinttv)
    End Sub

    ''' <summary>
    ''' Must run before the mouse and focus handlers use sHinttv; Me_Load calls it.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttv = "Use this tree to edit and configure CodeSMART's functionality and appearance."
    End Sub

    ''' <summary>
    ''' Pointer movement over the tree queues the tree hint. Movement over the control's own surface
    ''' goes through ClearDescription instead.
    ''' </summary>
    Private Sub tv_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttv)
    End Sub

    ''' <summary>
    ''' Queues an empty hint, which Elapsed turns into the general prompt; the coordinates only feed
    ''' the point stored by ShowDescription.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Restarts the countdown only when the hint text has changed. Moving
    ''' around inside the tree therefore does not keep delaying a hint that is already waiting. The
    ''' timer is created on first use.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' VB's Or evaluates both operands, so ShowDescription records the point on every call. The
        ' timer is restarted only when the text differs from the one already pending.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    ' With SynchronizingObject set to the control, Elapsed runs on the control's
                    ' thread, so ShowHint reaches the host's status bar there; the interval of 500
                    ' is in milliseconds.
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop before Start restarts the full 500 ms countdown even if an earlier one is
                ' still running.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires once per change: the timer is stopped first because a System.Timers.Timer repeats by
    ''' default. An empty pending hint becomes the general prompt.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        ' SetDelayedHint assigns sDelayedHint before any Start, so it holds a string by the time
        ' this runs.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when called again with the same X and Y as the previous call. (-1, -1)
    ''' always returns True and leaves the stored point unchanged. iLastX and iLastY keep the last point
    ''' between calls, and the tree and the control share them even though their coordinates differ.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' Static locals start at 0 and persist across calls, so a first call with (0, 0) already
        ' returns False.
        Static iLastX As Integer
        Static iLastY As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            If iLastX = X And iLastY = Y Then
                ShowDescription = False
            Else
                iLastX = X
                iLastY = Y
                ShowDescription = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Movement over the control outside the tree replaces the pending tree hint with the general
    ''' prompt after the delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        SetHintVariables()
        ' At load sDelayedHint is still Nothing, and String.Equals("", Nothing) is False, so this
        ' call creates and starts the timer. 500 ms later the general prompt appears in the host's
        ' status bar. (-1, -1) passes the point check without storing a point.
        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Stops and releases the hint timer together with the control, so no countdown outlives it.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

End Class
