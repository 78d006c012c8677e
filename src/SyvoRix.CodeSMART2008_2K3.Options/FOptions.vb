' Runs a modal options dialog in which a category tree (ctlOptionsSelector1), or a filtered copy
' of it (tvwSearch), decides which settings pane inside pnlControls is visible. FormLoadHelper is
' meant to run before GetOption: it creates m_oFormRestore and has every pane load its values, and
' cmdOK_Click later asks the same panes to write them back. Selections from either tree end in
' ctlOptionsSelector_NodeSelected, which records the shown tag in m_sLastNodeTag; cmdHelp_Click
' reads that tag. lblHint changes at once when a control gets focus or a pane raises ShowHint, and
' after a 500 ms timer when the mouse moves. Some pane events are raised again to the dialog's
' owner.
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards.cCASD
Imports EnvDTE

''' <summary>
''' Friend, so only this assembly can create it. The owner reads the outcome from GetOption's return
''' value and from the change properties once the dialog has closed.
''' </summary>
Friend Class FOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised again from the keyboard shortcuts pane handler at the end of the class, as soon as
    ''' that pane raises it, whether or not OK is later pressed.
    ''' </summary>
    Public Event ResetCommandShortcuts()

    #Region "Member Variables"
    ''' <summary>
    ''' Created in FormLoadHelper and released in OnClosing after saving the position. If
    ''' FormLoadHelper never ran it stays Nothing, and the SavePosition call in OnClosing fails
    ''' inside its empty Catch.
    ''' </summary>
    Dim m_oFormRestore As Globals.FormRestore

    ''' <summary>
    ''' Only cmdOK_Click sets this True, after every pane has saved. GetOption and cmdCancel_Click
    ''' set it False, so closing through the window frame also returns False.
    ''' </summary>
    Dim bOK As Boolean
    ''' <summary>
    ''' Tag of the node whose pane is currently shown. An empty value means none, so the next
    ''' NodeSelected call redraws even when it is handed the tag that was shown before.
    ''' </summary>
    Dim m_sLastNodeTag As String = ""
    ''' <summary>
    ''' The folder node in tvwSearch that is drawn bold. When another folder becomes current,
    ''' tvwSearch_AfterSelect sets this node back to the normal font.
    ''' </summary>
    Dim m_LastFolderSelectedNode As TreeNode

    ''' <summary>
    ''' Both fonts are built from tvwSearch's font in FormLoadHelper and disposed in the Disposed
    ''' handler.
    ''' </summary>
    Dim oFont_Normal As Font
    Dim oFont_Bold As Font

    ''' <summary>
    ''' These four flags are written only in cmdOK_Click. After Cancel they keep whatever an earlier
    ''' OK on the same instance left in them, which is False on a new form.
    ''' </summary>
    Dim m_bDatabasesModified As Boolean
    Dim m_bUpdateModeChanged As Boolean
    Dim m_bColorExtFindChanged As Boolean = False
    Dim m_bDesignerExplorerChanged As Boolean = False

    ''' <summary>
    ''' Net count of restart notifications from panes. GetOption resets it to 0 each time the dialog
    ''' is shown.
    ''' </summary>
    Private m_iRestartCounter As Integer

    ''' <summary>
    ''' WithEvents lets oTmrDelayedHint_Elapsed handle the timer. SetDelayedHint creates it on first
    ''' use, and OnClosing stops it and drops the reference.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer

    ''' <summary>
    ''' Text that the timer will show when it fires. It stays Nothing until the first SetDelayedHint
    ''' call, and an empty value means the default explanation.
    ''' </summary>
    Dim sDelayedHint As String

    ''' <summary>
    ''' Filled by SetHintVariables during OnLoad. Enter handlers show them at once, and MouseMove
    ''' handlers show them after the delay.
    ''' </summary>
    Dim sHinttxtSearch As String
    Dim sHinttvwSearch As String
    Dim sHintcmdOK As String
    Dim sHintcmdCancel As String
    Dim sHintcmdHelp As String
    Dim sHintctlOptionsSelector1 As String

    #End Region

    #Region "Properties"

    ''' <summary>
    ''' Copied from the CodeDB pane after it saves. It is only meaningful after GetOption has
    ''' returned True.
    ''' </summary>
    Public ReadOnly Property DatabasesModified() As Boolean
        Get
            DatabasesModified = m_bDatabasesModified
        End Get
    End Property

    Public ReadOnly Property UpdateModeChanged() As Boolean
        Get
            UpdateModeChanged = m_bUpdateModeChanged
        End Get
    End Property

    Public ReadOnly Property ColorExtFindChanged() As Boolean
        Get
            ColorExtFindChanged = m_bColorExtFindChanged
        End Get
    End Property

    Public ReadOnly Property DesignerExplorerSettingsChanged() As Boolean
        Get
            DesignerExplorerSettingsChanged = m_bDesignerExplorerChanged
        End Get
    End Property

    #End Region

    #Region "Public Functions"

    ''' <summary>
    ''' Reads the behavior pane's radio button directly, so it returns the control's state at call
    ''' time whether or not OK saved it.
    ''' </summary>
    Public Function BoldMemebers() As Boolean
        BoldMemebers = Me.CtlPane_SolutionExplorer_Behavior1.radBoldPublic.Checked
    End Function

    #End Region

    #Region "Private Functions"

    ''' <summary>
    ''' Each True moves the counter up by one and each False moves it down by one, and the warning
    ''' is shown while the counter is above zero. For example, two True calls give 2 and one False
    ''' gives 1, so the warning stays visible; a second False gives 0 and hides it. In this class
    ''' only the CodeDB pane's RestartInfoChanged event calls this.
    ''' </summary>
    Private Sub TestCounter(ByVal NeedRestart As Boolean)

        If NeedRestart Then
            m_iRestartCounter += 1
        Else
            m_iRestartCounter -= 1
        End If

        Dim bVisible As Boolean

        bVisible = (m_iRestartCounter > 0)

        lblAttention.Visible = bVisible
        picAttention.Visible = bVisible

    End Sub

    ''' <summary>
    ''' A case-insensitive "contains" test. Wrapping the search text in "*" lets Like treat its
    ''' characters as wildcards, so "?" matches any one character, "#" any digit, and "[a-c]" a
    ''' character set; "auto" matches "AutoText". If the text makes a malformed pattern, such as an
    ''' unclosed "[", Like throws and the Catch falls back to a literal Contains.
    ''' </summary>
    Private Function MatchesSearch(ByVal sText As String, ByVal sSearch As String) As Boolean
        Try
            Return sText.ToLower Like "*" & sSearch.ToLower & "*"
        Catch
            Return sText.ToLower.Contains(sSearch.ToLower)
        End Try
    End Function

    #End Region

    #Region "Events"

    ''' <summary>
    ''' Shows the pane whose control name equals the tag plus "1", compared without case; for
    ''' example, tag "ctlPane_Tips_Delay" shows ctlPane_Tips_Delay1. A tag starting with "#" marks a
    ''' category folder, which has no pane of its own. Because of On Error Resume Next, a failing
    ''' statement (for instance Node.Parent being Nothing) is skipped and the statements after it
    ''' still run.
    ''' </summary>
    Private Sub ctlOptionsSelector_NodeSelected(ByVal Node As System.Windows.Forms.TreeNode) Handles ctlOptionsSelector1.NodeSelected
        Dim ctlControl As Control
        On Error Resume Next

        ' Selecting the same tag again leaves the panes and labels as they are. Clearing
        ' m_sLastNodeTag, as txtSearch_TextChanged does when nothing matches, forces the next call
        ' to redraw.
        If m_sLastNodeTag.Equals(CStr(Node.Tag)) Then Exit Sub

        If Not CStr(Node.Tag).StartsWith("#") Then
            Me.lblExplanation.Text = Node.Parent.Text.TrimEnd() & " - " & Node.Text
            Me.lblHint.Text = "'" & Node.Text & "' options pane."
        Else
            Me.lblExplanation.Text = Node.Text
            Me.lblHint.Text = "Please select a more specific option category."
        End If

        ' #### setting Visible Panes
        For Each ctlControl In Me.pnlControls.Controls
            ' Only controls whose names start with "ctlPa" are treated as panes. Any other control
            ' in pnlControls keeps its visibility.
            If ctlControl.Name.Substring(0, 5).ToLower.Equals("ctlPa".ToLower) Then
                If ctlControl.Name.ToLower.Equals(CStr(Node.Tag).ToLower & "1") Then
                    ctlControl.Visible = True
                Else
                    ctlControl.Visible = False
                End If
            End If
        Next

        ' A folder tag shows Label1 and hides the whole pane area. Any other tag hides Label1 and
        ' shows the pane area.
        Me.Label1.Visible = CStr(Node.Tag).Substring(0, 1) = "#"
        Me.pnlControls.Visible = Not Me.Label1.Visible

        Me.m_sLastNodeTag = CStr(Node.Tag)
    End Sub

    ''' <summary>
    ''' Saves every pane in this fixed order and then reads back their change flags. On Error Resume
    ''' Next means one failing SaveOptions does not stop the rest, and the dialog still closes with
    ''' bOK True. AutoText's NeedMessage runs before that pane's SaveOptions, and the two stay in
    ''' that order.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor

        Me.CtlPane_General_CodeDB1.SaveOptions()
        Me.CtlPane_General_Offline1.SaveOptions()
        Me.CtlPane_General_ID1.SaveOptions()
        Me.CtlPane_General_ErrorReporting1.SaveOptions()
        Me.CtlPane_General_Update1.SaveOptions()
        Me.CtlPane_Interface_Toolbar1.SaveOptions()
        Me.ctlPane_Interface_ToolWindowRestore1.SaveOptions()
        Me.CtlPane_Interface_Messages1.SaveOptions()
        Me.ctlPane_Interface_DialogPos1.SaveOptions()
        Me.CtlPane_Interface_Font1.SaveOptions()
        Me.CtlPane_SolutionExplorer_Behavior1.SaveOptions()
        Me.CtlPane_SolutionExplorer_Sorting1.SaveOptions()
        Me.ctlPane_SolutionExplorer_ResultPanes1.SaveOptions()
        Me.ctlPane_SolutionExplorer_Filter1.SaveOptions()
        Me.ctlPane_SolutionExplorer_View1.SaveOptions()
        Me.ctlPane_CodingTools_AutoBrackets1.SaveOptions()
        Me.CtlPane_CodingTools_AutoText1.NeedMessage()
        Me.CtlPane_CodingTools_AutoText1.SaveOptions()
        Me.CtlPane_CodingTools_StandardParameters1.SaveOptions()
        Me.CtlPane_CodingTools_TextSuggest1.SaveOptions()
        Me.CtlPane_CommentingTools_XMLComments1.SaveOptions()
        Me.CtlPane_CommentingTools_StandardComments1.SaveOptions()
        Me.ctlPane_DesignerExplorer_Settings1.SaveOptions()
        Me.CtlPane_DesignerTools_NewControl1.SaveOptions()
        Me.ctlPane_DesignerTools_Assistant1.SaveOptions()
        Me.ctlPane_ExceptionH_Settings1.SaveOptions()
        Me.ctlPane_ExtendedFind_Color1.SaveOptions()
        Me.ctlPane_Tips_Status1.SaveOptions()
        Me.ctlPane_Tips_Properties1.SaveOptions()
        Me.ctlPane_Tips_Delay1.SaveOptions()
        Me.CtlPane_SP_Languages1.SaveOptions()
        Me.CtlPane_SP_Paths1.SaveOptions()
        Me.CtlPane_SP_Settings1.SaveOptions()
        Me.CtlPane_Other_Autosave1.SaveOptions()
        Me.CtlPane_Other_AutoBackup1.SaveOptions()

        ' These are read after all the saves, so they reflect what each pane reports once it has
        ' written its options.
        m_bDatabasesModified = Me.CtlPane_General_CodeDB1.DatabasesModified
        m_bUpdateModeChanged = Me.CtlPane_General_Offline1.UpdateModeChanged
        m_bColorExtFindChanged = Me.ctlPane_ExtendedFind_Color1.SettingsChanged
        m_bDesignerExplorerChanged = Me.ctlPane_DesignerExplorer_Settings1.SettingsChanged

        Me.bOK = True

        Close()

    End Sub

    ''' <summary>
    ''' ShowDialog blocks until Close is called from OK, Cancel or the window frame. The return
    ''' value is therefore True only when cmdOK_Click ran during this showing.
    ''' </summary>
    Public Function GetOption() As Boolean
        bOK = False

        g_dteMain.StatusBar.Text = ""

        m_iRestartCounter = 0
        Me.ShowDialog()
        GetOption = Me.bOK

    End Function

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        bOK = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs after both OK and Cancel, so the last selected category is remembered either way. A
    ''' failure is reported to the user instead of being thrown.
    ''' </summary>
    Private Sub FOptions_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            ctlOptionsSelector1.SaveLastSelectedNode()
        Catch ex As Exception
            Call Utils.ExceptionMessage("Exception while saving the settings.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each object is checked first because it may never have been created, or OnClosing may
    ''' already have dropped the timer reference.
    ''' </summary>
    Private Sub FOptions_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not (oFont_Normal Is Nothing) Then oFont_Normal.Dispose()
        If Not (oFont_Bold Is Nothing) Then oFont_Bold.Dispose()
        oFont_Normal = Nothing
        oFont_Bold = Nothing
        If Not (oTmrDelayedHint Is Nothing) Then oTmrDelayedHint.Dispose()
        oTmrDelayedHint = Nothing
    End Sub

    ''' <summary>
    ''' Restores the saved position, builds the two tree fonts, and has each pane load its current
    ''' settings. The wait cursor covers the loading, and the default cursor comes back at the end.
    ''' </summary>
    Public Sub FormLoadHelper(ByVal oDteMain As DTE)

        m_oFormRestore = New Globals.FormRestore(g_oAppSettings_HKCU, oDteMain)

        m_oFormRestore.GetPosition(Me)

        oFont_Normal = New Font(Me.tvwSearch.Font, FontStyle.Regular)
        oFont_Bold = New Font(Me.tvwSearch.Font, FontStyle.Bold)

        Me.Cursor = Cursors.WaitCursor

        Me.CtlPane_General_CodeDB1.InitOptions()
        Me.CtlPane_General_Offline1.InitOptions()
        Me.CtlPane_General_ID1.InitOptions()
        Me.CtlPane_General_ErrorReporting1.InitOptions()
        Me.CtlPane_General_Update1.InitOptions()
        Me.CtlPane_Interface_Toolbar1.InitOptions()
        Me.ctlPane_Interface_ToolWindowRestore1.InitOptions()
        Me.CtlPane_Interface_Messages1.InitOptions()
        Me.ctlPane_Interface_DialogPos1.InitOptions()
        Me.CtlPane_Interface_Font1.InitOptions()


        Me.CtlPane_SolutionExplorer_Behavior1.InitOptions()
        Me.CtlPane_SolutionExplorer_Sorting1.InitOptions()
        Me.ctlPane_SolutionExplorer_ResultPanes1.InitOptions()
        Me.ctlPane_SolutionExplorer_Filter1.InitOptions()
        Me.ctlPane_SolutionExplorer_View1.InitOptions()

        Me.ctlPane_CodingTools_AutoBrackets1.InitOptions()
        Me.CtlPane_CodingTools_AutoText1.InitOptions()
        Me.CtlPane_CodingTools_StandardParameters1.InitOptions()
        Me.CtlPane_CodingTools_TextSuggest1.InitOptions()
        Me.CtlPane_CommentingTools_XMLComments1.InitOptions()
        Me.CtlPane_CommentingTools_StandardComments1.InitOptions()
        Me.ctlPane_DesignerExplorer_Settings1.InitOptions()
        Me.CtlPane_DesignerTools_NewControl1.InitOptions()
        Me.ctlPane_DesignerTools_Assistant1.InitOptions()
        Me.ctlPane_ExceptionH_Settings1.InitOptions()
        Me.ctlPane_ExtendedFind_Color1.InitOptions()
        Me.ctlPane_Tips_Status1.InitOptions()
        Me.ctlPane_Tips_Properties1.InitOptions()
        Me.ctlPane_Tips_Delay1.InitOptions()
        Me.CtlPane_SP_Languages1.InitOptions()
        ' Set right after this pane's InitOptions, and the two calls stay in that order.
        Me.CtlPane_SP_Languages1.bInitDone = True
        ' Set before this pane's InitOptions so the pane already holds the dialog's window handle
        ' as an Int32. Reading Me.Handle creates the form's window if it does not exist yet.
        Me.CtlPane_SP_Paths1.hWndParent = Me.Handle.ToInt32
        Me.CtlPane_SP_Paths1.InitOptions()
        Me.CtlPane_SP_Settings1.InitOptions()
        Me.CtlPane_Other_Autosave1.InitOptions(False, False, 5)
        Me.CtlPane_Other_AutoBackup1.InitOptions()

        Me.CtlPane_About_FV1.LoadFileList()
        Me.CtlPane_About_LD1.InitOptions()

        ' Moves the shapes to the bottom of the z-order so the other controls are drawn over them.
        ' txtSearch_TextChanged repeats this after it swaps the trees.
        ctlShape1.SendToBack()
        ctlShape2.SendToBack()
        ctlShape3.SendToBack()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Picks a help topic in two ways. If no pane is visible, it looks for keywords in the current
    ''' tag. Otherwise it uses the visible pane's name (and, for a few cases, the tag). In both
    ''' parts the first test that matches wins, so the order of the tests decides the topic.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim oHtml As SolvaRen.CSuppGlobal
        Dim ctl As Control
        Dim bVisible As Boolean
        Dim sCtlName As String

        oHtml = New SolvaRen.CSuppGlobal

        bVisible = False
        sCtlName = ""

        Try
            oHtml.InitHtmlHelp()

            ' Visible also reports False for a child whose parent is hidden. So while a folder is
            ' shown (pnlControls hidden), no pane is found and the tag-based branch runs.
            For Each ctl In Me.pnlControls.Controls
                If ctl.Visible Then
                    sCtlName = ctl.Name
                    bVisible = True
                    Exit For
                End If
            Next

            If Not bVisible Then
                ' Tag tests are case-insensitive substring checks. For example, a tag that
                ' contains both "Databases" and "General" opens the Database topic because that
                ' test comes first.
                If InStr(m_sLastNodeTag, "Databases", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Database")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "General", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#General")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Interface", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Interface")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Keyboard", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Keyboard")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "About", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#About")
                    Exit Try
                End If

                ' Being a case-insensitive substring test, this matches "ca" anywhere in the tag
                ' unless one of the tests above has already taken it.
                If InStr(m_sLastNodeTag, "CA", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code Analyzer")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Code Explorer", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodeExplorer")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Coding Tools", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodingTools")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Commenting Tools", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CommentingTools")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Designer Analyzer", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Analyzer")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Designer Explorer", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Explorer")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Designer Tools", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#DesignerTools")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Exception", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#ExceptionHandling")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Find and Replace", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Find and Replace")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Property Tips", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#PropertyTips")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Spelling Checker", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#SpellingChecker")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "SaveandBackup", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#SaveandBackup")
                    Exit Try
                End If

                If InStr(m_sLastNodeTag, "Standards", vbTextCompare) > 0 Then
                    oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Standards")
                    Exit Try
                End If

                ' A tag that matches none of the keywords opens the page without an anchor.
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm")
                Exit Try
            End If

            ' CodeDB and Offline are tested on the tag before the pane name is tested for
            ' "General". A visible CtlPane_General_CodeDB1 has a tag containing both words, so it
            ' opens the Database topic and not General.
            If InStr(m_sLastNodeTag, "CodeDB", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Database")
            ElseIf InStr(m_sLastNodeTag, "Offline", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Database")
            ElseIf InStr(sCtlName, "General", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#General")
            ElseIf InStr(sCtlName, "Interface", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Interface")
            ElseIf InStr(sCtlName, "Keyboard", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Keyboard")
            ElseIf InStr(sCtlName, "SolutionExplorer", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodeExplorer")
            ElseIf InStr(sCtlName, "CodingTools", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodingTools")
            ElseIf InStr(sCtlName, "CommentingTools", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CommentingTools")
            ElseIf InStr(sCtlName, "DesignerTools", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#DesignerTools")
            ElseIf InStr(m_sLastNodeTag, "Exception", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#ExceptionHandling")
            ElseIf InStr(sCtlName, "SP_", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#SpellingChecker")
            ElseIf InStr(sCtlName, "_Auto", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#SaveandBackup")
            ElseIf InStr(sCtlName, "DA_Settings", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Analyzer")
            ElseIf InStr(sCtlName, "CA_", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code Analyzer")
            ElseIf InStr(sCtlName, "DesignerExplorer", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Explorer")
            ElseIf InStr(sCtlName, "ExtendedFind", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Find and Replace")
            ElseIf InStr(sCtlName, "Naming", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Standards")
            ElseIf InStr(sCtlName, "Tips", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#PropertyTips")
            ElseIf InStr(sCtlName, "About", vbTextCompare) > 0 Then
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#About")
            Else
                oHtml.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm")
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try

        ' Releases the help object after the topic has been requested or the error reported.
        oHtml = Nothing

    End Sub

    #End Region

    #Region "Overrides"

    ''' <summary>
    ''' Stops the hint timer so that Elapsed no longer fires into a closing form, then saves the
    ''' window position. Each step has its own empty Catch, so one failure neither skips the later
    ''' steps nor stops the form from closing.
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
            ' The base call raises the Closing event. Any exception it throws is swallowed here as
            ' well.
            MyBase.OnClosing(e)
        Catch
        End Try
    End Sub

    #End Region

    ''' <summary>
    ''' Builds tvwSearch from the first two levels of the selector tree. A matching top-level node
    ''' is cloned together with all its children. A non-matching parent is copied without children,
    ''' and is added only when at least one of its direct children matches. For example, "font" can
    ''' yield Interface &gt; Font even though "Interface" itself does not match. Deeper levels are
    ''' not searched. Text that is empty or only spaces brings back the full selector tree.
    ''' </summary>
    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        Dim oLoopNodeC, oLoopNodeD, oNewNodeParentC As TreeNode
        Dim oNewNodeChildC As TreeNode

        Dim sSearchString As String = ""

        Try

            sSearchString = txtSearch.Text

            If Trim(sSearchString).Length > 0 Then

                With ctlOptionsSelector1.TreeV

                    tvwSearch.Nodes.Clear()

                    '##### Copy Nodes to y SearchString and match to y SearchString
                    For Each oLoopNodeC In .Nodes
                        If MatchesSearch(oLoopNodeC.Text, sSearchString) Then
                            ' TreeNode.Clone copies the node's whole subtree, so every child of a
                            ' matching category stays visible.
                            oNewNodeParentC = oLoopNodeC.Clone
                            tvwSearch.Nodes.Add(oNewNodeParentC)
                        Else
                            ' GetNodeCount(True) counts all descendants. A node with none has no
                            ' children to test.
                            If oLoopNodeC.GetNodeCount(True) > 0 Then
                                oNewNodeParentC = New TreeNode
                                oNewNodeParentC.NodeFont = oLoopNodeC.NodeFont
                                oNewNodeParentC.Text = oLoopNodeC.Text
                                oNewNodeParentC.Tag = oLoopNodeC.Tag
                                For Each oLoopNodeD In oLoopNodeC.Nodes
                                    If MatchesSearch(oLoopNodeD.Text, sSearchString) Then
                                        ' The first matching child adds the parent to the tree, so
                                        ' Contains is True for later matches and they only append
                                        ' their child copies.
                                        If tvwSearch.Nodes.Contains(oNewNodeParentC) Then
                                            oNewNodeChildC = New TreeNode
                                            oNewNodeChildC.NodeFont = oLoopNodeD.NodeFont
                                            oNewNodeChildC.Text = oLoopNodeD.Text
                                            oNewNodeChildC.Tag = oLoopNodeD.Tag
                                            oNewNodeParentC.Nodes.Add(oNewNodeChildC)
                                        Else
                                            tvwSearch.Nodes.Add(oNewNodeParentC)
                                            oNewNodeChildC = New TreeNode
                                            oNewNodeChildC.NodeFont = oLoopNodeD.NodeFont
                                            oNewNodeChildC.Text = oLoopNodeD.Text
                                            oNewNodeChildC.Tag = oLoopNodeD.Tag
                                            oNewNodeParentC.Nodes.Add(oNewNodeChildC)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next

                    tvwSearch.ExpandAll()

                    ' Select category...
                    If tvwSearch.GetNodeCount(True) > 0 Then
                        Me.Label1.Text = "Please select a more specific category."

                        ' Mark first Node
                        tvwSearch.SelectedNode = tvwSearch.Nodes(0)
                        ' Selecting the first result in the selector as well keeps both trees on
                        ' the same tag, so NodeSelected receives the selector's node.
                        ctlOptionsSelector1.MakeSelectedNode(CStr(tvwSearch.Nodes(0).Tag))

                        ' Show first Node
                        Call ctlOptionsSelector_NodeSelected(ctlOptionsSelector1.TreeV.SelectedNode)

                        tvwSearch.Nodes(0).EnsureVisible()
                    Else
                        ' No matches: the pane area and prompt are cleared, and the empty
                        ' m_sLastNodeTag makes the next selection redraw.
                        pnlControls.Visible = False
                        Me.Label1.Text = ""
                        m_sLastNodeTag = ""
                    End If

                    ' The selector is hidden and disabled while a filter is active, so the user
                    ' can only pick from the filtered tree.
                    ctlOptionsSelector1.Visible = False
                    ctlOptionsSelector1.Enabled = False

                    tvwSearch.Enabled = True
                    tvwSearch.Visible = True

                End With
            Else

                Me.Label1.Text = "Please select a more specific category."

                tvwSearch.Visible = False
                tvwSearch.Enabled = False

                ctlOptionsSelector1.Visible = True
                ctlOptionsSelector1.Enabled = True

                ' Shows the selector's current node again. If its tag equals m_sLastNodeTag,
                ' NodeSelected returns early and the current pane stays as it is.
                Call ctlOptionsSelector_NodeSelected(ctlOptionsSelector1.TreeV.SelectedNode)
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while searching categories.", ex)
        End Try

        ' Done after both the filtered and the full case because each of them changes which tree
        ' is visible.
        ctlShape1.SendToBack()
        ctlShape2.SendToBack()
        ctlShape3.SendToBack()

    End Sub

    ''' <summary>
    ''' Reads tvwSearch.SelectedNode rather than e, because OnActivated calls this handler with
    ''' Nothing arguments. Only one folder is drawn bold at a time: a child's parent, or the
    ''' selected folder itself.
    ''' </summary>
    Private Sub tvwSearch_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwSearch.AfterSelect
        Dim oSelectedNode As TreeNode

        Try
            oSelectedNode = tvwSearch.SelectedNode

            If Not CStr(oSelectedNode.Tag).StartsWith("#") Then
                If Not m_LastFolderSelectedNode Is Nothing Then
                    If Not m_LastFolderSelectedNode Is oSelectedNode.Parent Then
                        m_LastFolderSelectedNode.NodeFont = oFont_Normal
                        m_LastFolderSelectedNode = oSelectedNode.Parent
                    End If
                Else
                    m_LastFolderSelectedNode = oSelectedNode.Parent
                End If

                m_LastFolderSelectedNode.NodeFont = oFont_Bold

                lblExplanation.Text = oSelectedNode.Parent.Text & " - " & oSelectedNode.Text
                lblHint.Text = "'" & oSelectedNode.Text & "' options pane."
            Else
                If Not m_LastFolderSelectedNode Is Nothing Then
                    If Not m_LastFolderSelectedNode Is oSelectedNode Then
                        m_LastFolderSelectedNode.NodeFont = oFont_Normal
                        m_LastFolderSelectedNode = oSelectedNode
                    End If
                Else
                    m_LastFolderSelectedNode = oSelectedNode
                End If

                ' Opens the selected folder so its children show without a second click.
                If Not oSelectedNode.IsExpanded Then oSelectedNode.Expand()

                oSelectedNode.NodeFont = oFont_Bold

                lblExplanation.Text = oSelectedNode.Text
                lblHint.Text = "Please select a more specific option category."
            End If

            ' NodeSelected sets the same two labels, but it returns early when the tag has not
            ' changed. In that case the texts set above are the ones that stay.
            ctlOptionsSelector1.MakeSelectedNode(CStr(oSelectedNode.Tag))

            Call ctlOptionsSelector_NodeSelected(ctlOptionsSelector1.TreeV.SelectedNode)


        Catch ex As Exception
            Utils.ExceptionMessage("Exception after selecting a category.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' lblNodeSearch is hidden while the box has focus and shown again on Leave only if the box is
    ''' empty. Existing text is selected unless the user already has part of it selected.
    ''' </summary>
    Private Sub txtSearch_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.Enter
        lblHint.Text = sHinttxtSearch

        lblNodeSearch.Visible = False

        If txtSearch.SelectionLength = 0 Then txtSearch.SelectAll()
    End Sub

    Private Sub tvwSearch_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwSearch.Enter
        lblHint.Text = sHinttvwSearch
    End Sub

    Private Sub cmdOK_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Enter
        lblHint.Text = sHintcmdOK
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    ''' <summary>
    ''' One handler serves the selector and every pane that raises ShowHint, and it sets the hint at
    ''' once. If the delay timer is still running, it later replaces this text with sDelayedHint.
    ''' </summary>
    Private Sub ctlAll_ShowHint(ByVal HintMsg As String) Handles CtlPane_Interface_Font1.ShowHint, ctlPane_SolutionExplorer_Filter1.ShowHint, ctlPane_DesignerExplorer_Settings1.ShowHint, ctlPane_ExtendedFind_Color1.ShowHint, CtlPane_Naming_Standards1.ShowHint, ctlPane_CA_Settings1.ShowHint, ctlPane_DA_Settings1.ShowHint, CtlPane_General_Update1.ShowHint, ctlOptionsSelector1.ShowHint, ctlPane_SolutionExplorer_ResultPanes1.ShowHint, CtlPane_CodingTools_TextSuggest1.ShowHint, CtlPane_CodingTools_AutoText1.ShowHint, CtlPane_General_Offline1.ShowHint, CtlPane_SP_Paths1.ShowHint, CtlPane_Other_AutoBackup1.ShowHint, CtlPane_SP_Languages1.ShowHint, CtlPane_Other_Autosave1.ShowHint, CtlPane_Interface_Messages1.ShowHint, ctlPane_SolutionExplorer_View1.ShowHint, CtlPane_General_ID1.ShowHint, ctlPane_Tips_Status1.ShowHint, CtlPane_SP_Settings1.ShowHint, CtlPane_General_CodeDB1.ShowHint, CtlPane_About_FV1.ShowHint, ctlPane_Tips_Properties1.ShowHint, ctlPane_Tips_Delay1.ShowHint, CtlPane_CommentingTools_StandardComments1.ShowHint, CtlPane_About_LD1.ShowHint, CtlPane_SolutionExplorer_Sorting1.ShowHint, ctlPane_Interface_ToolWindowRestore1.ShowHint, CtlPane_SolutionExplorer_Behavior1.ShowHint, CtlPane_Interface_Toolbar1.ShowHint, ctlPane_Interface_DialogPos1.ShowHint, CtlPane_General_ErrorReporting1.ShowHint, CtlPane_DesignerTools_NewControl1.ShowHint, CtlPane_CommentingTools_XMLComments1.ShowHint, CtlPane_CodingTools_StandardParameters1.ShowHint, ctlPane_CodingTools_AutoBrackets1.ShowHint, ctlPane_CVA_Availability1.ShowHint, ctlPane_CVA_Features1.ShowHint, ctlPane_DesignerTools_Assistant1.ShowHint, ctlPane_ExceptionH_Settings1.ShowHint
        lblHint.Text = HintMsg
    End Sub

    ''' <summary>
    ''' Rerunning the filter when no filter text is set, or the search tree selection while
    ''' filtering, restores the right tree and pane labels. The handler ignores its arguments, so
    ''' Nothing is passed.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        Try
            MyBase.OnActivated(e)
        Catch
        End Try

        ' This makes the description field show the actually selected items potential description.
        If Trim(txtSearch.Text).Length > 0 Then
            If Not tvwSearch.SelectedNode Is Nothing Then tvwSearch_AfterSelect(Nothing, Nothing)
        Else
            txtSearch_TextChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub ctlOptionsSelector1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOptionsSelector1.Enter
        lblHint.Text = sHintctlOptionsSelector1
    End Sub

    ''' <summary>
    ''' The CodeDB pane is the only source wired to the restart warning in this class.
    ''' </summary>
    Private Sub CtlPane_General_CodeDB1_RestartInfoChanged(ByVal NeedRestart As Boolean) Handles CtlPane_General_CodeDB1.RestartInfoChanged
        TestCounter(NeedRestart)
    End Sub

    ''' <summary>
    ''' Errors are skipped so a failing step does not stop the rest. The hint strings are filled
    ''' before any handler needs them. ClearDescription(-1, -1) schedules the default explanation
    ''' about 500 ms after loading.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next

        MyBase.OnLoad(e)

        Call SetControlFont(Me.tvwSearch, g_dteMain)
        Call SetControlFont(Me.txtSearch, g_dteMain)
        Call SetControlFont(Me.lblNodeSearch, g_dteMain)

        SetHintVariables()

        ClearDescription(-1, -1)
    End Sub

    Private Sub txtSearch_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.Leave
        If Len(txtSearch.Text) = 0 Then
            lblNodeSearch.Visible = True
        End If
    End Sub

    Private Sub lblNodeSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNodeSearch.Click
        txtSearch.Focus()
    End Sub

    ''' <summary>
    ''' These texts are shown immediately by the Enter handlers and after the delay by the matching
    ''' MouseMove handlers.
    ''' </summary>
    Private Sub SetHintVariables()

        sHinttxtSearch = "Enter here the string to filter the option categories on. Completely clear this text box in order to have all option categories displayed in the tree."
        sHinttvwSearch = "Use this tree to edit and configure CodeSMART's functionality and appearance."
        sHintcmdOK = "Click to save changes and close this dialog."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintctlOptionsSelector1 = "Use this tree to edit and configure CodeSMART's functionality and appearance."

    End Sub

    ''' <summary>
    ''' e.X and e.Y are relative to the control that raised the event, and ShowDescription compares
    ''' them with the last point whichever control it came from.
    ''' </summary>
    Private Sub txtSearch_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSearch.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtSearch)
    End Sub

    Private Sub tvwSearch_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwSearch.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttvwSearch)
    End Sub

    Private Sub cmdOK_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdOK.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdOK)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdCancel)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub

    Private Sub ctlOptionsSelector1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ctlOptionsSelector1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintctlOptionsSelector1)
    End Sub

    ''' <summary>
    ''' Passing no hint means the empty string, for which the timer later shows the default
    ''' explanation.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Ignores repeated MouseMove at the same point with the same hint. Moving within one control
    ''' keeps the same hint and does not restart the 500 ms wait. Moving onto the form background
    ''' schedules the default text.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' VB string comparison treats Nothing as equal to "", so the unset sDelayedHint is tested
        ' on its own and the empty hint passed from OnLoad starts the timer. The timer is only
        ' restarted when the hint text actually changes.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint

            ' The timer is created once. SynchronizingObject = Me makes Elapsed run on the form's
            ' UI thread, so the handler can set lblHint.
            If Not Me.oTmrDelayedHint Is Nothing Then
            Else
                Me.oTmrDelayedHint = New Timers.Timer
                Me.oTmrDelayedHint.Interval = 500
                Me.oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop followed by Start makes the 500 ms count from this moment, replacing any delay
            ' still pending for an older hint.
            Me.oTmrDelayedHint.Stop()
            Me.oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped first because it would otherwise keep firing every 500 ms. sDelayedHint
    ''' is always assigned before the timer is started, and an empty hint shows the default
    ''' explanation.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        Me.oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            Me.lblHint.Text = sDelayedHint
        Else
            Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    ''' <summary>
    ''' The last mouse point, starting at (0,0). Because coordinates come from different controls,
    ''' (5,5) over txtSearch followed by (5,5) over cmdOK counts as the same point. SetDelayedHint
    ''' still goes on there because the hint text differs.
    ''' </summary>
    Dim m_iLastX As Integer
    Dim m_iLastY As Integer

    ''' <summary>
    ''' (-1, -1) always returns True and does not record the point. Any other point returns True and
    ''' is recorded only when it differs from the last one. For example, (10,4) then (10,4) gives
    ''' False, and then (11,4) gives True.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            If m_iLastX = X And m_iLastY = Y Then
                ShowDescription = False
            Else
                m_iLastX = X
                m_iLastY = Y
                ShowDescription = True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Raised again as soon as the behavior pane reports an auto-sync change, before and without
    ''' OK.
    ''' </summary>
    Public Event AutoSyncChanged()

    Private Sub CtlPane_SolutionExplorer_Behavior1_AutoSyncChanged() Handles CtlPane_SolutionExplorer_Behavior1.AutoSyncChanged
        RaiseEvent AutoSyncChanged()
    End Sub

    ''' <summary>
    ''' Raised again whenever the analyzer settings pane asks for its options, so the owner can act
    ''' on the request.
    ''' </summary>
    Public Event ShowCAOptions()

    Private Sub ctlPane_CA_Settings1_ShowCAOptions() Handles ctlPane_CA_Settings1.ShowCAOptions
        RaiseEvent ShowCAOptions()
    End Sub

    ''' <summary>
    ''' Passes the keyboard pane's request on through this form's own ResetCommandShortcuts event.
    ''' </summary>
    Private Sub ctlPane_Keyboard_Shortcuts1_ResetCommandShortcuts() Handles ctlPane_Keyboard_Shortcuts1.ResetCommandShortcuts
        RaiseEvent ResetCommandShortcuts()
    End Sub

End Class
