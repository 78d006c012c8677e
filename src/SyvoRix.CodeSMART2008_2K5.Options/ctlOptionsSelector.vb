' Builds and drives the category tree of an options dialog: a two-level TreeView in which
' top-level folder nodes carry tags starting with "#" and each child carries the tag of a settings
' pane. Selecting a node bolds and expands its folder, collapses the previously active folder and
' raises NodeSelected so the host can show the matching pane. A struck-out "#Separator" row
' between the general folders and the product folders can't be selected, and the arrow keys jump
' over it. The last chosen pane tag is saved through g_oAppSettings_HKCU and selected again on
' load, with License Details as the fallback. Mouse movement feeds a 500 ms Timers.Timer that
' raises ShowHint with either the tree's hint or a default prompt.
Imports System.Timers

Imports SyvoRix.CodeSMART2008_2K5.Standards
Imports SyvoRix.CodeSMART2008_2K5.Globals

Imports EnvDTE

Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K5.Globals.Utils


''' <summary>
''' Callers reach the tree through TreeV and CurrNodeFullPath and react to NodeSelected and
''' ShowHint. tv_KeyDown relies on the separator sitting directly between the About folder and the
''' #CA folder, so a node inserted between them changes where the arrow keys land.
''' </summary>
Friend Class ctlOptionsSelector
    Inherits System.Windows.Forms.UserControl

#Region " Assumptions/Known issues "
    'INFO: ORDER OF NODES IN TV IS IMPORTANT
#End Region '##########################################################################################################
#Region " Variables "
    Dim m_SelectedCodeNode As System.Windows.Forms.TreeNode
    Dim m_sFirstNodeKey As String = ""
    ''' <summary>
    ''' The top-level folder currently shown bold and expanded. tv_AfterSelect collapses it and
    ''' resets it to oFont_Normal when the selection moves to another folder. It stays Nothing until
    ''' the first selection.
    ''' </summary>
    Dim m_LastFolderSelectedNode As TreeNode
    ''' <summary>
    ''' Created once in the Load handler from the tree's font, and swapped onto folder nodes by
    ''' tv_AfterSelect to mark the active folder.
    ''' </summary>
    Private oFont_Normal, oFont_Bold As Font
    ''' <summary>
    ''' Holds the last value CurrNodeFullPath computed for a child node; folder selections return
    ''' early and leave it unchanged.
    ''' </summary>
    Dim m_sCurrNodeFullPath As String = ""
    Dim m_tv As TreeView

    ''' <summary>
    ''' Raised from tv_AfterSelect with either a pane child node or a folder node; handlers can tell
    ''' them apart by the "#" prefix of the node's tag.
    ''' </summary>
    Public Event NodeSelected(ByVal Node As TreeNode)
    ''' <summary>
    ''' Carries the text for the host's hint area. It is raised at once when the tree gains focus,
    ''' and otherwise when the delayed-hint timer elapses.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)
#End Region '##########################################################################################################
#Region " Form specific hints "
    'INFO: In this section are hints descriptions for every setting - Strings that are shown in hint textbox when mouseover setting.
    Dim WithEvents oTmrDelayedHint As Timers.Timer
    ''' <summary>
    ''' Hint text the timer reports when it elapses. It is Nothing until the first SetDelayedHint
    ''' call, which the ClearDescription call in Me_Load makes at startup.
    ''' </summary>
    Dim sDelayedHint As String
    ''' <summary>
    ''' Hint for the whole tree, filled by SetHintVariables and passed on every mouse move over the
    ''' tree and on focus.
    ''' </summary>
    Dim sHinttv As String

#End Region '##########################################################################################################

#Region " Properties "
    ''' <summary>
    ''' Stores the designer's tree in m_tv and hands it out, so callers work on the same TreeView
    ''' whose events this control handles.
    ''' </summary>
    Public ReadOnly Property TreeV() As TreeView
        Get
            m_tv = Me.tv
            Return m_tv
        End Get
    End Property

    ''' <summary>
    ''' Builds a display path for the selection. A folder returns its FullPath as is; a child
    ''' returns the folder text, Separator and child text joined. For example, with Fonts selected
    ''' under Interface and Separator " &gt; ", FullPath "Interface   \Fonts" splits into two parts
    ''' and yields "Interface    &gt; Fonts", keeping the folder's trailing spaces. Returns "" when
    ''' nothing is selected.
    ''' </summary>
    Public ReadOnly Property CurrNodeFullPath(Optional ByVal Separator As String = "") As String
        Get
            Dim sSeparatedString(2) As String

            If tv.SelectedNode IsNot Nothing Then
                With tv.SelectedNode
                    ' Folder tags begin with "#". Substring(0, 1) needs a non-empty tag, which
                    ' every node built in the Load handler has.
                    If CStr(.Tag).Substring(0, 1).Equals("#") Then
                        Return .FullPath
                    End If
                End With

                ' A path with only one part puts index 1 outside the array, and the Catch then
                ' returns that single part.
                Try
                    ' Splitting on "\" matches the TreeView's default PathSeparator, which is what
                    ' FullPath uses to join node texts.
                    sSeparatedString = Split(tv.SelectedNode.FullPath, "\")
                    m_sCurrNodeFullPath = sSeparatedString(0) & Separator & sSeparatedString(1)
                Catch
                    m_sCurrNodeFullPath = sSeparatedString(0)
                End Try
                Return m_sCurrNodeFullPath
            End If

            Return ""
        End Get

    End Property

#End Region '##########################################################################################################
#Region " Public Methods: save and open last selected node "
    ''' <summary>
    ''' Stores the tag of the pane to reopen next time. When a folder is selected, its first child's
    ''' tag is saved instead, so the stored value is a child tag, which is what
    ''' LastKnownNodeSelected searches for. No selection, or a folder without children, throws
    ''' inside the Try. The name is then left empty and the save is skipped, so the previously
    ''' stored value stays.
    ''' </summary>
    Public Sub SaveLastSelectedNode()
        Dim sNodeName As String = ""

        Try
            sNodeName = tv.SelectedNode.Tag
            If sNodeName.StartsWith("#") Then
                sNodeName = tv.SelectedNode.Nodes(0).Tag
            End If
        Catch
            sNodeName = ""
        End Try

        If sNodeName IsNot Nothing AndAlso sNodeName.Length > 0 Then
            ' The section "Settings\Options" and key "LastOptNodeTag" must match the names
            ' LastKnownNodeSelected reads back.
            g_oAppSettings_HKCU.SaveSetting("Settings\Options", "LastOptNodeTag", sNodeName)
        End If
    End Sub

    ''' <summary>
    ''' Selects the node whose tag equals NodeTag exactly (case-sensitive), checking each folder's
    ''' children before the folder itself. Exit For inside the child loop leaves only that inner
    ''' loop, so the scan goes on through later folders; only a folder match stops the outer loop.
    ''' When nothing matches, the selection is left as it was, and that previous node, possibly
    ''' Nothing, is returned.
    ''' </summary>
    Public Function MakeSelectedNode(ByVal NodeTag As String) As TreeNode
        For Each ParentNode As TreeNode In tv.Nodes
            If ParentNode.GetNodeCount(True) > 0 Then
                For Each oChildNode As TreeNode In ParentNode.Nodes
                    If CStr(oChildNode.Tag).Equals(NodeTag) Then
                        ' Assigning SelectedNode fires tv_BeforeSelect and tv_AfterSelect, which
                        ' restyle the folders and raise NodeSelected.
                        tv.SelectedNode = oChildNode
                        Exit For
                    End If
                Next
            End If
            If CStr(ParentNode.Tag).Equals(NodeTag) Then
                tv.SelectedNode = ParentNode
                Exit For
            End If
        Next

        Return tv.SelectedNode
    End Function

    ''' <summary>
    ''' Reads the saved pane tag, selects the child node whose tag matches it ignoring case, and
    ''' returns True. Only second-level nodes are searched, since SaveLastSelectedNode stores child
    ''' tags. A failed read leaves "", which matches no child. When there is no match, the function
    ''' ends without a Return and gives the Boolean default, False.
    ''' </summary>
    Public Function LastKnownNodeSelected() As Boolean
        Dim oNode As TreeNode
        Dim sLastNode As String = ""

        sLastNode = ""
        Try
            sLastNode = g_oAppSettings_HKCU.GetSetting("Settings\Options", "LastOptNodeTag", "")
        Catch
            sLastNode = ""
        End Try

        For Each oParentNodes As TreeNode In tv.Nodes
            For Each oNode In oParentNodes.Nodes
                If CStr(oNode.Tag).ToLower.Equals(sLastNode.ToLower) Then
                    tv.SelectedNode = oNode
                    Return True
                End If
            Next
        Next
    End Function '################################################################################################

#End Region '##########################################################################################################
#Region " Form load and init tv "


    ''' <summary>
    ''' Builds the whole tree on each load: clears it, adds the folders in display order with their
    ''' pane children, collapses everything, then selects the saved pane or License Details. The
    ''' selection happens after EndUpdate, so tv_AfterSelect runs against the finished tree and
    ''' raises NodeSelected for the initial pane.
    ''' </summary>
    Private Sub ctlOptionsSelector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim newNode As TreeNode
        Dim newParentNode As TreeNode
        Dim oSelectedNode As TreeNode
        Dim oFont As Font
        Dim oFontNormal As Font

        ' Kept in fields for tv_AfterSelect, which swaps folder fonts between these two.
        oFont_Normal = New Font(Me.tv.Font, FontStyle.Regular)
        oFont_Bold = New Font(Me.tv.Font, FontStyle.Bold)

        With tv.Nodes
            .Clear()
            tv.BeginUpdate()

            ' One regular font shared by every node; a folder gets oFont_Bold only when
            ' tv_AfterSelect makes it active.
            oFont = New Font(Me.tv.Font, FontStyle.Regular)

            'INFO: Root node with subnodes (panes)
            newParentNode = New TreeNode
            ' The trailing spaces widen each folder label so that, once tv_AfterSelect turns the
            ' text bold, it isn't clipped; a WinForms TreeView lays out labels with its own font.
            newParentNode.Text = "General   "
            ' Folder tags start with "#"; CurrNodeFullPath, SaveLastSelectedNode and
            ' tv_AfterSelect all use that prefix to tell folders from panes.
            newParentNode.Tag = "#General"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.NodeFont = oFont
            newNode.Text = "Identification"
            ' Child tags name the pane the host shows on NodeSelected and are the values saved as
            ' LastOptNodeTag.
            newNode.Tag = "ctlPane_General_ID"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.NodeFont = oFont
            newNode.Text = "Error Reporting"
            newNode.Tag = "ctlPane_General_ErrorReporting"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.NodeFont = oFont
            newNode.Text = "Web Update"
            newNode.Tag = "ctlPane_General_Update"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Databases   "
            newParentNode.Tag = "#Databases"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.NodeFont = oFont
            newNode.Text = "Code Databases"
            newNode.Tag = "ctlPane_General_CodeDB"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.NodeFont = oFont
            newNode.Text = "Offline"
            newNode.Tag = "ctlPane_General_Offline"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Interface   "
            newParentNode.Tag = "#Interface"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Dialog Positions"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_Interface_DialogPos"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "Menu and Toolbars"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_Interface_Toolbar"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "ToolWindows"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_Interface_ToolWindowRestore"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "Fonts"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_Interface_Font"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "Messages"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_Interface_Messages"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Keyboard   "
            newParentNode.Tag = "#Keyboard"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Shortcuts"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_Keyboard_Shortcuts"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "About  "
            newParentNode.Tag = "#About"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "File Versions"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_About_FV"
            newParentNode.Nodes.Add(newNode)
            ' Kept in its own variable so the end of the Load handler can fall back to selecting
            ' License Details.
            oSelectedNode = New TreeNode
            oSelectedNode.Text = "License Details"
            oSelectedNode.NodeFont = oFont
            oSelectedNode.Tag = "ctlPane_About_LD"
            newParentNode.Nodes.Add(oSelectedNode)

            newParentNode = New TreeNode
            ' Divider row: forty spaces drawn in a strikeout font show as a light gray line.
            ' tv_BeforeSelect cancels any attempt to select it, and tv_KeyDown jumps over it. Both
            ' depend on it sitting right after About and right before Code Analyzer.
            newParentNode.Text = "                                        "
            newParentNode.Tag = "#Separator"
            oFontNormal = New Font(Me.tv.Font, FontStyle.Strikeout)
            newParentNode.NodeFont = oFontNormal
            newParentNode.ForeColor = Color.LightGray
            tv.Nodes.Add(newParentNode)

#Region " Add all products to tv "
            newParentNode = New TreeNode
            newParentNode.Text = "Code Analyzer     "
            ' tv_KeyDown checks for this exact tag to jump from Code Analyzer up over the
            ' separator.
            newParentNode.Tag = "#CA"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Settings"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CA_Settings"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Code Explorer   "
            newParentNode.Tag = "#Code Explorer"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Behavior"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_SolutionExplorer_Behavior"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "Sorting"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_SolutionExplorer_Sorting"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "View"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_SolutionExplorer_View"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "Filter"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_SolutionExplorer_Filter"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "Panes"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_SolutionExplorer_ResultPanes"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Code Highlighting     "
            newParentNode.Tag = "#Code Highlighting"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Results Highlighting"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CH_Results"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "Name Highlighting"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CH_TypeName"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "Colors"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CH_Colors"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Code View Assistant       "
            newParentNode.Tag = "#Code View Assistant"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Availability"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CVA_Availability"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "Features"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CVA_Features"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Coding Tools    "
            newParentNode.Tag = "#Coding Tools"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "AutoBrackets"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CodingTools_AutoBrackets"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "AutoText"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CodingTools_AutoText"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "SmartComplete"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CodingTools_TextSuggest"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "Standard Parameters"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CodingTools_StandardParameters"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Commenting Tools      "
            newParentNode.Tag = "#Commenting Tools"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Regular Comments"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CommentingTools_StandardComments"
            newParentNode.Nodes.Add(newNode)

            newNode = New TreeNode
            newNode.Text = "XML Comments"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_CommentingTools_XMLComments"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Designer Analyzer      "
            newParentNode.Tag = "#Designer Analyzer"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Settings"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_DA_Settings"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Designer Explorer      "
            newParentNode.Tag = "#Designer Explorer"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Settings"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_DesignerExplorer_Settings"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Designer Tools    "
            newParentNode.Tag = "#Designer Tools"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "New Control Spy"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_DesignerTools_NewControl"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Exception Handling     "
            newParentNode.Tag = "#Exception Handling"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Settings"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_ExceptionH_Settings"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Find and Replace     "
            newParentNode.Tag = "#Find and Replace"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Results"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_ExtendedFind_Color"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Property Tips     "
            newParentNode.Tag = "#Property Tips"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Status"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_Tips_Status"
            newParentNode.Nodes.Add(newNode)
            newNode = New TreeNode
            newNode.Text = "Properties"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_Tips_Properties"
            newParentNode.Nodes.Add(newNode)
            newNode = New TreeNode
            newNode.Text = "Behavior"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_Tips_Delay"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Spelling Checker      "
            newParentNode.Tag = "#Spelling Checker"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Language"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_SP_Languages"
            newParentNode.Nodes.Add(newNode)
            newNode = New TreeNode
            newNode.Text = "Paths"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_SP_Paths"
            newParentNode.Nodes.Add(newNode)
            newNode = New TreeNode
            newNode.Text = "Settings"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_SP_Settings"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Standards   "
            newParentNode.Tag = "#Standards"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Naming Standards"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_Naming_Standards"
            newParentNode.Nodes.Add(newNode)

            newParentNode = New TreeNode
            newParentNode.Text = "Team Foundation      "
            newParentNode.Tag = "#TFS"
            tv.Nodes.Add(newParentNode)
            newParentNode.NodeFont = oFont
            newNode = New TreeNode
            newNode.Text = "Lockup Prevention"
            newNode.NodeFont = oFont
            newNode.Tag = "ctlPane_TFS_Lockup"
            newParentNode.Nodes.Add(newNode)
#End Region
            ' All folders start closed; tv_AfterSelect expands only the active one.
            tv.CollapseAll()

            tv.EndUpdate()


        End With

        ' Falls back to License Details when the saved tag is missing or matches no pane.
        If Not LastKnownNodeSelected() Then
            tv.SelectedNode = oSelectedNode
        End If
    End Sub
#End Region '##########################################################################################################
#Region " Recurse in ParentNode for selection "
    ''' <summary>
    ''' Walks the direct children from FirstNode through NextNode and returns the first one whose
    ''' IsSelected is set. Returns Nothing when no child is selected or the node has none.
    ''' </summary>
    Private Function GetSelectedChildren(ByVal ParentNode As TreeNode) As TreeNode
        Dim oNode As TreeNode

        If ParentNode.GetNodeCount(True) > 0 Then
            oNode = ParentNode.FirstNode
            Do Until oNode Is Nothing
                If oNode.IsSelected Then
                    Return oNode
                End If
                oNode = oNode.NextNode
            Loop
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Selects NodeToSelect only when one of ParentNode's direct children has the same FullPath,
    ''' and sets its SelectedImageIndex to 2; otherwise nothing changes.
    ''' </summary>
    Private Sub SelectChildrenNode(ByVal ParentNode As TreeNode, ByVal NodeToSelect As TreeNode)
        Dim oNode As TreeNode

        If ParentNode.GetNodeCount(True) > 0 Then
            For Each oNode In ParentNode.Nodes
                If oNode.FullPath = NodeToSelect.FullPath Then
                    NodeToSelect.SelectedImageIndex = 2
                    tv.SelectedNode = NodeToSelect
                End If
            Next
        End If
    End Sub
#End Region '##########################################################################################################
#Region "    Handle TV events (afterselect, keydown, beforeselect)"
    ''' <summary>
    ''' Tracks one active folder: selecting a child activates its parent, and selecting a folder
    ''' activates and expands that folder. The previously active folder is collapsed and reset to
    ''' the normal font only when it differs from the new one, so moving between panes of one folder
    ''' keeps it open. For example, going from Interface\Fonts to Keyboard\Shortcuts collapses
    ''' Interface, bolds Keyboard and raises NodeSelected with the Shortcuts node.
    ''' </summary>
    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        Dim oNode As TreeNode

        Try
            oNode = tv.SelectedNode

            If Not CStr(oNode.Tag).StartsWith("#") Then
                If m_LastFolderSelectedNode IsNot Nothing Then
                    If m_LastFolderSelectedNode IsNot oNode.Parent Then
                        m_LastFolderSelectedNode.Collapse()
                        m_LastFolderSelectedNode.NodeFont = oFont_Normal
                        m_LastFolderSelectedNode = oNode.Parent
                    End If
                Else
                    m_LastFolderSelectedNode = oNode.Parent
                End If
                m_LastFolderSelectedNode.NodeFont = oFont_Bold
                RaiseEvent NodeSelected(oNode)
            Else
                If m_LastFolderSelectedNode IsNot Nothing Then
                    If m_LastFolderSelectedNode IsNot oNode Then
                        m_LastFolderSelectedNode.Collapse()
                        m_LastFolderSelectedNode.NodeFont = oFont_Normal
                        m_LastFolderSelectedNode = oNode

                    End If
                Else
                    m_LastFolderSelectedNode = oNode
                End If
                If Not oNode.IsExpanded Then
                    oNode.Expand()
                End If
                oNode.NodeFont = oFont_Bold
                RaiseEvent NodeSelected(oNode)
            End If

        Catch ex As Exception
            ' Any failure, such as a node without a tag, is reported through ExceptionMessage
            ' instead of escaping the event.
            ExceptionMessage("Exception while selecting nodes.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The arrow keys would otherwise stop at the separator, because tv_BeforeSelect cancels its
    ''' selection, so these two cases jump over it.
    ''' </summary>
    Private Sub tv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tv.KeyDown
        Dim i As Integer
        Dim oSelectNode As TreeNode

        Select Case e.KeyCode
            Case Keys.Down
                ' License Details is the last child of About. With About at index i, tv.Nodes(i +
                ' 1) is the separator and i + 2 is Code Analyzer; About at 4 gives target index 6.
                If CStr(tv.SelectedNode.Tag) = "ctlPane_About_LD" Then
                    i = tv.SelectedNode.Parent.Index
                    oSelectNode = tv.Nodes(i + 2)
                    If oSelectNode IsNot Nothing Then
                        tv.SelectedNode = oSelectNode
                        ' Marking the key handled stops the TreeView's own arrow handling from
                        ' moving the selection again.
                        e.Handled = True
                    End If
                End If
            Case Keys.Up
                ' From Code Analyzer at index 6, index 4 is the About folder, so Up lands on the
                ' folder rather than its last child.
                If CStr(tv.SelectedNode.Tag) = "#CA" Then
                    i = tv.SelectedNode.Index
                    oSelectNode = tv.Nodes(i - 2)
                    If oSelectNode IsNot Nothing Then
                        tv.SelectedNode = oSelectNode
                        e.Handled = True
                    End If
                End If
            Case Else
        End Select

    End Sub

    Private Sub tv_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeSelect
        ' Cancelling here keeps the separator from becoming SelectedNode, whether by mouse,
        ' keyboard or an assignment in code, so tv_AfterSelect never receives it.
        If CStr(e.Node.Tag) = "#Separator" Then
            e.Cancel = True
        End If
    End Sub
#End Region '##########################################################################################################


    ''' <summary>
    ''' Shows the tree hint at once on focus without going through the timer, and leaves
    ''' sDelayedHint untouched.
    ''' </summary>
    Private Sub tv_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.Enter
        RaiseEvent ShowHint(sHinttv)
    End Sub

#Region " Delayed hint "
    Private Sub SetHintVariables()
        sHinttv = "Use this tree to edit and configure CodeSMART's functionality and appearance."
    End Sub

    ''' <summary>
    ''' Every move over the tree asks for the tree hint. SetDelayedHint restarts the timer only when
    ''' the pending hint changes, so a steady stream of moves doesn't keep postponing it.
    ''' </summary>
    Private Sub tv_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttv)
    End Sub

    ''' <summary>
    ''' Passing no hint requests the empty hint, which the timer turns into the default prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Restarts the 500 ms timer only on the very first call or when sHint differs from the pending
    ''' hint. ShowDescription is always evaluated first and records the new position as a side
    ''' effect. Trace: after startup the pending hint is "". Moving onto the tree at (10, 20) passes
    ''' sHinttv, which differs, so the tree hint appears 500 ms later. Further moves inside the tree
    ''' match the pending hint and change nothing. Moving onto the control's own surface passes ""
    ''' and schedules the default prompt.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        If sDelayedHint Is Nothing OrElse Not sHint = sDelayedHint Then
            sDelayedHint = sHint
            ' Created once and reused on later calls; Interval is in milliseconds.
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop then Start resets the countdown, so the hint appears a full 500 ms after the
            ' latest change rather than when an earlier countdown ends.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is this control, so Elapsed, and the ShowHint raised here,
    ''' run on the UI thread. The timer auto-resets, so stopping it first
    ''' makes each hint fire only once.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            ' An empty pending hint, set while the mouse is over the control outside the tree,
            ' shows this default prompt instead.
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Reports whether the point differs from the last recorded one and stores it when it does. The
    ''' Static locals persist across calls and start at 0, so a first call at (0, 0) returns False.
    ''' (-1, -1) returns True and stores nothing. Example: (5, 5) twice returns True then False, and
    ''' a later (6, 5) returns True.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static X_Old As Integer
        Static Y_Old As Integer

        If X = -1 And Y = -1 Then Return True
        If X_Old = X And Y_Old = Y Then
            Return False
        Else
            X_Old = X
            Y_Old = Y
            Return True
        End If
    End Function

    ''' <summary>
    ''' A UserControl's own MouseMove fires only over its surface outside child controls, so leaving
    ''' the tree switches the pending hint to the default prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ClearDescription(e.X, e.Y)

    End Sub

    ''' <summary>
    ''' A second handler for the same Load event as ctlOptionsSelector_Load. It fills the tree hint
    ''' and queues the default prompt through the timer.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()

        ' (-1, -1) bypasses the repeated-position check. VB's = treats a Nothing string as equal
        ' to "", so SetDelayedHint lets this first empty hint through explicitly to start the timer.
        ClearDescription(-1, -1)
    End Sub

End Class
