' Builds a fixed two-level options tree when the control loads: top-level categories carry tags
' starting with "#", and their child panes carry pane tags. Selecting any node styles the active
' category and raises NodeSelected, while a struck-out separator row is blocked from selection and
' arrow keys step past it. SaveLastSelectedNode writes the selected child's tag to per-user
' settings, and the load handler restores it through LastKnownNodeSelected. Mouse movement over
' the tree or the pane feeds SetDelayedHint, whose 500 ms timer raises ShowHint with the pending
' hint or a default message.
Imports SolvaRen

Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards

Partial Friend Class ctlOptionsSelector

    ''' <summary>
    ''' Raised from tv_AfterSelect for both category and pane nodes, only after the category styling
    ''' has been updated.
    ''' </summary>
    Public Event NodeSelected(ByVal Node As System.Windows.Forms.TreeNode)
    ''' <summary>
    ''' Raised at once when the tree gains focus, and otherwise only from the delay timer's Elapsed
    ''' handler.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Created on first use inside SetDelayedHint rather than here. WithEvents lets the Handles
    ''' clause attach the Elapsed handler whenever the field is assigned, and Me_Disposed releases
    ''' it.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private m_SelectedCodeNode As System.Windows.Forms.TreeNode, m_sFirstNodeKey As String = ""
    ''' <summary>
    ''' Holds the category node that is currently expanded and bold. tv_AfterSelect reads it to
    ''' collapse and unbold the previous category when the user moves to a different one.
    ''' </summary>
    Private m_LastFolderSelectedNode As System.Windows.Forms.TreeNode
    ''' <summary>
    ''' Built from the tree's font in the load handler. It restores a category to plain text after
    ''' it stops being the active one.
    ''' </summary>
    Private oFont_Normal As System.Drawing.Font
    ''' <summary>
    ''' Marks the active category; switched with oFont_Normal on each selection change.
    ''' </summary>
    Private oFont_Bold As System.Drawing.Font
    ''' <summary>
    ''' Receives the last path computed for a pane node by CurrNodeFullPath; category nodes bypass
    ''' it.
    ''' </summary>
    Private m_sCurrNodeFullPath As String = ""

#Region " Properties "
    Private m_tv As TreeView

    ''' <summary>
    ''' Hands out the designer tree and also keeps a copy of it in m_tv.
    ''' </summary>
    Public ReadOnly Property TreeV() As System.Windows.Forms.TreeView
        Get
            m_tv = Me.tv
            Return m_tv
        End Get
    End Property

    ''' <summary>
    ''' For a category (tag starting "#") the result is its FullPath unchanged. For a pane it is the
    ''' parent text, then Separator, then the pane text. For example, "Fonts" under "Interface" with
    ''' Separator " &gt; " gives "Interface &gt; Fonts", and with the default "" gives
    ''' "InterfaceFonts". With nothing selected it returns Nothing. Trailing spaces in node text,
    ''' such as those in "Find and Replace     ", carry into the result.
    ''' </summary>
    Public ReadOnly Property CurrNodeFullPath(Optional ByVal Separator As String = "") As String
        Get
            Dim sSeparatedString(2) As String
            Dim vTemp As String
            Dim oTemp As System.Windows.Forms.TreeNode

            oTemp = Me.tv.SelectedNode

            If oTemp IsNot Nothing Then
                ' Each tag assigned in the load handler is non-empty, which Substring(0, 1) relies
                ' on.
                If CStr(oTemp.Tag).Substring(0, 1).Equals("#") Then
                    vTemp = oTemp.FullPath
                Else
                    Try
                        ' FullPath joins levels with the tree's PathSeparator, which keeps its "\"
                        ' default here, so this split must use the same character. A one-part path
                        ' throws on sSeparatedString(1), and the Catch falls back to sSeparatedString(0).
                        sSeparatedString = Split(Me.tv.SelectedNode.FullPath, "\")
                        m_sCurrNodeFullPath = sSeparatedString(0) & Separator & sSeparatedString(1)
                    Catch
                        m_sCurrNodeFullPath = sSeparatedString(0)
                    End Try
                    vTemp = m_sCurrNodeFullPath
                End If
            End If

            Return vTemp
        End Get

    End Property

#End Region

    ''' <summary>
    ''' If a category is selected, its first child's tag is saved instead, because
    ''' LastKnownNodeSelected searches pane nodes only. No selection, or a category without
    ''' children, throws; the key becomes "" and the stored value is left unchanged.
    ''' </summary>
    Public Sub SaveLastSelectedNode()
        Dim sKey As String = ""

        Try
            sKey = CStr(Me.tv.SelectedNode.Tag)

            If sKey.StartsWith("#") Then
                sKey = CStr(Me.tv.SelectedNode.Nodes(0).Tag)
            End If
        Catch ex As Exception
            sKey = ""
        End Try

        If sKey IsNot Nothing Then
            If sKey.Length > 0 Then
                g_oAppSettings_HKCU.SaveSetting("Settings\Options", "LastOptNodeTag", sKey)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans top-level nodes and their direct children for an exact, case-sensitive tag match. It
    ''' returns the tree's current selection, so when no tag matches, whatever was already selected
    ''' comes back.
    ''' </summary>
    Public Function MakeSelectedNode(ByVal NodeTag As String) As System.Windows.Forms.TreeNode
        Dim objNode As System.Windows.Forms.TreeNode

        For Each objNode In Me.tv.Nodes
            ' GetNodeCount(True) counts every descendant, so this is simply "has at least one
            ' child".
            If objNode.GetNodeCount(True) > 0 Then
                Dim subNode As System.Windows.Forms.TreeNode
                For Each subNode In objNode.Nodes
                    If CStr(subNode.Tag).Equals(NodeTag) Then
                        Me.tv.SelectedNode = subNode
                        ' This leaves only the child loop, so the scan goes on through later
                        ' categories. Because every tag built at load is distinct, no second match
                        ' can replace the first.
                        Exit For
                    End If
                Next
            End If
            If CStr(objNode.Tag).Equals(NodeTag) Then
                Me.tv.SelectedNode = objNode
                Exit For
            End If
        Next

        Return Me.tv.SelectedNode

    End Function

    ''' <summary>
    ''' Reads LastOptNodeTag and compares it, ignoring case, with the tags of second-level nodes
    ''' only, then selects the first match. A missing or empty setting, or a failed read, yields "",
    ''' which matches no pane tag, so the method returns False.
    ''' </summary>
    Public Function LastKnownNodeSelected() As Boolean
        Dim objNode As System.Windows.Forms.TreeNode
        Dim subNode As System.Windows.Forms.TreeNode

        Dim sLastNodeTag As String = ""

        Try
            sLastNodeTag = CStr(g_oAppSettings_HKCU.GetSetting("Settings\Options", "LastOptNodeTag", ""))
        Catch exp As Exception
            sLastNodeTag = ""
        End Try

        For Each objNode In Me.tv.Nodes
            For Each subNode In objNode.Nodes
                If CStr(subNode.Tag).ToLower.Equals(sLastNodeTag.ToLower) Then
                    Me.tv.SelectedNode = subNode
                    Return True
                End If
            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' The tree is cleared and rebuilt inside BeginUpdate/EndUpdate, then collapsed, and only
    ''' afterwards is a node selected. That selection fires tv_AfterSelect, so NodeSelected is
    ''' raised for the restored or default pane before the user touches anything.
    ''' </summary>
    Private Sub ctlOptionsSelector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oTempNode As System.Windows.Forms.TreeNode
        Dim oSubTempNode As System.Windows.Forms.TreeNode
        Dim oParentNode As System.Windows.Forms.TreeNode

        Dim oTempFont As System.Drawing.Font

        ' Both fonts take the tree's font as it is at this point. OnLoad applies SetControlFont
        ' only after the Load handlers have run, so these fonts keep the earlier face and size.
        oFont_Normal = New System.Drawing.Font(Me.tv.Font, System.Drawing.FontStyle.Regular)
        oFont_Bold = New System.Drawing.Font(Me.tv.Font, System.Drawing.FontStyle.Bold)

        'add each category to the treeview
        Me.tv.Nodes.Clear()
        Me.tv.BeginUpdate()

        ' -- Set general font
        oTempFont = New System.Drawing.Font(Me.tv.Font, FontStyle.Regular)

        ' General
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "General"
        oParentNode.Tag = "#General"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Text = "Identification"
        oSubTempNode.Tag = "ctlPane_General_ID"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Text = "Error Reporting"
        oSubTempNode.Tag = "ctlPane_General_ErrorReporting"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Text = "Web Update"
        oSubTempNode.Tag = "ctlPane_General_Update"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Databases
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Databases"
        oParentNode.Tag = "#Databases"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Text = "Code Databases"
        oSubTempNode.Tag = "ctlPane_General_CodeDB"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Text = "Offline"
        oSubTempNode.Tag = "ctlPane_General_Offline"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Interface
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Interface"
        oParentNode.Tag = "#Interface"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Dialog Positions"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Interface_DialogPos"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Menu and Toolbars"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Interface_Toolbar"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "ToolWindows"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Interface_ToolWindowRestore"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Fonts"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Interface_Font"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Messages"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Interface_Messages"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Keyboard
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Keyboard"
        oParentNode.Tag = "#Keyboard"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Shortcuts"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Keyboard_Shortcuts"
        oParentNode.Nodes.Add(oSubTempNode)


        ' About
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "About"
        oParentNode.Tag = "#About"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "File Versions"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_About_FV"
        oParentNode.Nodes.Add(oSubTempNode)

        ' oTempNode is assigned only here, so it stays the "License Details" pane and becomes the
        ' fallback selection at the end of this handler. tv_KeyDown also treats this tag as the
        ' last row before the separator.
        oTempNode = New System.Windows.Forms.TreeNode
        oTempNode.Text = "License Details"
        oTempNode.NodeFont = oTempFont
        oTempNode.Tag = "ctlPane_About_LD"
        oParentNode.Nodes.Add(oTempNode)

        ' separator
        oParentNode = New System.Windows.Forms.TreeNode
        ' A run of blank text in strikeout, light gray, draws as a horizontal rule. The
        ' "#Separator" tag is what tv_BeforeSelect checks to refuse selection, and the node has no
        ' children.
        oParentNode.Text = "                                      "
        oParentNode.Tag = "#Separator"

        Dim oTempFont2 As System.Drawing.Font
        oTempFont2 = New System.Drawing.Font(Me.tv.Font, System.Drawing.FontStyle.Strikeout)

        oParentNode.NodeFont = oTempFont2
        oParentNode.ForeColor = System.Drawing.Color.LightGray
        tv.Nodes.Add(oParentNode)

        ' Code analysis
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Code Analyzer"
        ' tv_KeyDown looks for this tag as the row directly below the separator.
        oParentNode.Tag = "#CA"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Settings"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_CA_Settings"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Code Explorer
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Code Explorer"
        oParentNode.Tag = "#Code Explorer"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Behavior"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_SolutionExplorer_Behavior"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Sorting"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_SolutionExplorer_Sorting"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "View"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_SolutionExplorer_View"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Filter"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_SolutionExplorer_Filter"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Panes"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_SolutionExplorer_ResultPanes"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Coding Tools
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Coding Tools"
        oParentNode.Tag = "#Coding Tools"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "AutoBrackets"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_CodingTools_AutoBrackets"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "AutoText"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_CodingTools_AutoText"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "SmartComplete"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_CodingTools_TextSuggest"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Standard Parameters"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_CodingTools_StandardParameters"
        oParentNode.Nodes.Add(oSubTempNode)


        ' Commenting tools
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Commenting Tools"
        oParentNode.Tag = "#Commenting Tools"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Regular Comments"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_CommentingTools_StandardComments"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "XML Comments"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_CommentingTools_XMLComments"
        oParentNode.Nodes.Add(oSubTempNode)

        ' DA
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Designer Analyzer"
        oParentNode.Tag = "#Designer Analyzer"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Settings"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_DA_Settings"
        oParentNode.Nodes.Add(oSubTempNode)

        ' DE
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Designer Explorer"
        oParentNode.Tag = "#Designer Explorer"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Settings"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_DesignerExplorer_Settings"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Designer Tools
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Designer Tools"
        oParentNode.Tag = "#Designer Tools"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Designer Assistant"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_DesignerTools_Assistant"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "New Control Spy"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_DesignerTools_NewControl"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Exception Handling
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Exception Handling"
        oParentNode.Tag = "#Exception Handling"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Settings"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_ExceptionH_Settings"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Find and Replace
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Find and Replace     "
        oParentNode.Tag = "#Find and Replace"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Results"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_ExtendedFind_Color"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Property Tips
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Property Tips     "
        oParentNode.Tag = "#Property Tips"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Status"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Tips_Status"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Properties"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Tips_Properties"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Behavior"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Tips_Delay"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Spelling Checker
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Spelling Checker"
        oParentNode.Tag = "#Spelling Checker"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Languages"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_SP_Languages"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Paths"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_SP_Paths"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Settings"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_SP_Settings"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Spies
        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Spies"
        ' The tag differs from the visible text. Lookups and saved settings go by tags only, so
        ' the text can change freely but the tag cannot without losing saved selections.
        oParentNode.Tag = "#SaveandBackup"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "AutoSave"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Other_Autosave"
        oParentNode.Nodes.Add(oSubTempNode)

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "AutoBackup"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Other_AutoBackup"
        oParentNode.Nodes.Add(oSubTempNode)

        oParentNode = New System.Windows.Forms.TreeNode
        oParentNode.Text = "Standards"
        oParentNode.Tag = "#Standards"
        tv.Nodes.Add(oParentNode)
        oParentNode.NodeFont = oTempFont

        oSubTempNode = New System.Windows.Forms.TreeNode
        oSubTempNode.Text = "Naming Standards"
        oSubTempNode.NodeFont = oTempFont
        oSubTempNode.Tag = "ctlPane_Naming_Standards"
        oParentNode.Nodes.Add(oSubTempNode)

        ' Collapsing before EndUpdate means the tree is repainted once, fully collapsed.
        Me.tv.CollapseAll()
        Me.tv.EndUpdate()

        'select the last known node
        If Not Me.LastKnownNodeSelected Then
            tv.SelectedNode = oTempNode
        End If
    End Sub 'ctlOptionsSelector_Load

    ''' <summary>
    ''' Walks the direct children through FirstNode/NextNode and returns the first one whose
    ''' IsSelected is True. When none is selected, or the node has no children, the function's
    ''' implicit return value is Nothing.
    ''' </summary>
    Private Function GetSelectedChildren(ByVal ParentNode As System.Windows.Forms.TreeNode) As System.Windows.Forms.TreeNode
        Dim objNode As System.Windows.Forms.TreeNode

        If ParentNode.GetNodeCount(True) > 0 Then
            objNode = ParentNode.FirstNode
            While objNode IsNot Nothing
                If objNode.IsSelected Then
                    GetSelectedChildren = objNode
                    Exit Function
                End If
                objNode = objNode.NextNode
            End While
        End If
    End Function

    ''' <summary>
    ''' Compares FullPath against each direct child. On a match it sets SelectedImageIndex to 2 on
    ''' NodeToSelect before making it the tree's selection.
    ''' </summary>
    Private Sub SelectChildrenNode(ByVal ParentNode As System.Windows.Forms.TreeNode, ByVal NodeToSelect As System.Windows.Forms.TreeNode)
        Dim objNode As System.Windows.Forms.TreeNode

        If ParentNode.GetNodeCount(True) > 0 Then
            For Each objNode In ParentNode.Nodes
                If objNode.FullPath = NodeToSelect.FullPath Then
                    NodeToSelect.SelectedImageIndex = 2
                    Me.tv.SelectedNode = NodeToSelect
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Entering the tree shows its hint immediately, without the timer delay used for mouse
    ''' movement.
    ''' </summary>
    Private Sub tv_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.Enter
        RaiseEvent ShowHint(sHinttv)
    End Sub

    ''' <summary>
    ''' A pane selection makes its parent the tracked category; a category selection makes itself
    ''' the tracked one. In either case the previously tracked category is collapsed and unbolded
    ''' when it differs. For example, choosing "Fonts" while "General" is tracked collapses General,
    ''' returns it to the normal font, and bolds "Interface". Any failure is reported through
    ''' Utils.ExceptionMessage rather than thrown.
    ''' </summary>
    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        Dim oNode As System.Windows.Forms.TreeNode

        Try
            oNode = Me.tv.SelectedNode
            If Not CStr(oNode.Tag).StartsWith("#") Then

                If m_LastFolderSelectedNode IsNot Nothing Then
                    If Not m_LastFolderSelectedNode Is oNode.Parent Then
                        'collapse the previous selected node
                        m_LastFolderSelectedNode.Collapse()
                        'make the item that has children look like normal text again
                        m_LastFolderSelectedNode.NodeFont = oFont_Normal
                        ' Tracking switches only after the old category has been collapsed and
                        ' unbolded, so the old node is never left bold.
                        m_LastFolderSelectedNode = oNode.Parent
                    End If
                Else
                    ' On the first pane selection nothing is tracked yet, so nothing is collapsed.
                    m_LastFolderSelectedNode = oNode.Parent
                End If

                'make the item that has children look bold
                m_LastFolderSelectedNode.NodeFont = oFont_Bold

                RaiseEvent NodeSelected(oNode)

            Else
                'collapse the previous selected node
                If m_LastFolderSelectedNode IsNot Nothing Then
                    ' Reselecting the tracked category leaves it expanded; only a switch to
                    ' another category collapses the old one.
                    If Not m_LastFolderSelectedNode Is oNode Then

                        m_LastFolderSelectedNode.Collapse()
                        'make the item that has children look like normal text again
                        m_LastFolderSelectedNode.NodeFont = oFont_Normal
                        m_LastFolderSelectedNode = oNode

                    End If
                Else
                    m_LastFolderSelectedNode = oNode
                End If

                ' Pane selection leaves expansion to the tree, but a category is expanded
                ' explicitly here so its panes show.
                If Not oNode.IsExpanded Then
                    oNode.Expand()
                End If

                'make the item that has children look bold
                oNode.NodeFont = oFont_Bold

                RaiseEvent NodeSelected(oNode)
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while selecting nodes.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises Load, so both Load handlers run before the font is applied. On Error
    ''' Resume Next hides any failure of SetControlFont, leaving the designer font in place.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        GlobalTypes.SetControlFont(Me.tv, GlobalTypes.g_dteMain)   'set the current font!
    End Sub

    'declaration of the Hint variables
    Private sHinttv As String

    ''' <summary>
    ''' Run from Me_Load; until then sHinttv is Nothing, both in tv_Enter and in the delayed hint.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttv = "Use this tree to edit and configure CodeSMART's functionality and appearance."
    End Sub


    '***********************************
    ' *** Shows the description (hint) of the current control that has the focus.
    Private sDelayedHint As String

    ''' <summary>
    ''' Every move inside the tree requests the same tree hint. After the first request, a new
    ''' position with the same text does not restart the timer.
    ''' </summary>
    Private Sub tv_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttv)
    End Sub

    ''' <summary>
    ''' An empty hint makes the timer show the default "Select or move your mouse" message.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' The timer restarts only when the requested text differs from the pending one. Moving from
    ''' the pane background (hint "") onto the tree (sHinttv) restarts it, and ShowHint fires 500 ms
    ''' after the last switch. Stop followed by Start resets the countdown, so quick back-and-forth
    ''' switching postpones the hint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' ShowDescription is the left operand, so it always runs and always records the new
        ' position, even when the hint comparison then lets the method continue.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub 'if mouse hasn't moved and hint is the same, don't bother

        ' VB string comparison treats Nothing as "", so "" <> Nothing is False. The Is Nothing
        ' test is what lets the first ClearDescription call, from Me_Load, store "" and start the
        ' timer.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                ' 500 ms is both the hint delay and the AutoReset period that the Elapsed handler
                ' cancels with Stop.
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so Elapsed and ShowHint handlers run on the UI
    ''' thread. Stop keeps the AutoReset timer from firing again every 500 ms, so each switch
    ''' gives one hint.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()

        ' An empty pending hint comes from Me_MouseMove over the pane background or from the
        ' initial Me_Load call.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' The Static locals keep the last coordinates across calls, and tree and pane moves share them
    ''' even though each uses its own client coordinates. (-1, -1) always returns True without
    ''' recording anything. Otherwise it returns False only when both values equal the stored pair;
    ''' for example, (10, 5) followed by (10, 5) gives True, then False. The statics start at 0, so
    ''' a first call at (0, 0) returns False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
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
    ''' Moving over the pane outside the tree queues the default message.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Stopping and disposing the timer here keeps a pending Elapsed from raising ShowHint after
    ''' the control is gone.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Setting the hint text first means tv_Enter and mouse moves have text to show.
    ''' ClearDescription(-1, -1) queues the default message about 500 ms after load.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Canceling here blocks both mouse and keyboard from selecting the separator row.
    ''' </summary>
    Private Sub tv_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeSelect

        If CStr(e.Node.Tag) = "#Separator" Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' These two cases depend on the top-level order built at load, where "About" (index 4) is
    ''' followed by the separator (5) and "Code Analyzer" (6). Down from License Details goes to
    ''' index 4 + 2 = 6. Up from "#CA" goes to 6 - 2 = 4, which lands on the About category rather
    ''' than its last pane. Setting Handled stops the tree's default one-row move. Every other key,
    ''' and every other node, uses normal navigation.
    ''' </summary>
    Private Sub tv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tv.KeyDown
        Select Case e.KeyCode

            Case Windows.Forms.Keys.Down
                Dim iTempI As Integer
                Dim oTempNode As System.Windows.Forms.TreeNode

                ' License Details is the last pane under About, so only from it would Down reach
                ' the separator.
                If CStr(Me.tv.SelectedNode.Tag) = "ctlPane_About_LD" Then
                    iTempI = Me.tv.SelectedNode.Parent.Index
                    oTempNode = Me.tv.Nodes(iTempI + 2)
                    If oTempNode IsNot Nothing Then
                        Me.tv.SelectedNode = oTempNode
                        e.Handled = True
                    End If

                End If

            Case Windows.Forms.Keys.Up
                Dim iTempI As Integer
                Dim oTempNode As System.Windows.Forms.TreeNode

                ' Only the category just below the separator needs its Up key redirected.
                If CStr(Me.tv.SelectedNode.Tag) = "#CA" Then
                    iTempI = Me.tv.SelectedNode.Index
                    oTempNode = Me.tv.Nodes(iTempI - 2)
                    If oTempNode IsNot Nothing Then
                        Me.tv.SelectedNode = oTempNode
                        e.Handled = True
                    End If
                End If
        End Select

    End Sub

End Class
