' Provides the options dialog, which hosts many settings panes in pnlControls and shows only the
' pane whose name matches the node selected in the category tree. FormLoadHelper has each pane
' load its current settings. GetOption then shows the form modally and returns True only when OK
' closed it; cmdOK_Click saves every pane and copies each pane's change flags into fields that the
' read-only properties expose afterwards. Typing in txtSearch builds a filtered copy of the
' category tree in tvwSearch, and selections made there are mirrored back into ctlOptionsSelector1
' and routed through ctlOptionsSelector_NodeSelected, which tracks the shown pane in
' m_sLastNodeTag. Hints reach lblHint in three ways: directly from the panes' ShowHint events,
' from focus handlers, and through a 500 ms timer restarted by mouse moves whenever the hint text
' changes.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports CyvaTor
Imports System.ComponentModel


Partial Class FOptions
    Inherits Windows.Forms.Form

    ''' <summary>
    ''' Created in FOptions_Load to restore the window position, used in OnClosing to save it, then
    ''' released.
    ''' </summary>
    Private m_oFormRestore As Globals.FormRestore
    'Form that displays and gets the option for the CodeSMART.
    Dim bOK As Boolean

    ''' <summary>
    ''' Tag of the node whose pane is shown; it lets a repeated selection be skipped, and
    ''' cmdHelp_Click uses it to choose a help topic. Empty means no pane has been shown yet or the
    ''' last search found nothing.
    ''' </summary>
    Private m_sLastNodeTag As String = ""

    ''' <summary>
    ''' Node in tvwSearch that is currently drawn bold, so the next selection can set it back to the
    ''' normal font.
    ''' </summary>
    Private m_LastFolderSelectedNode As TreeNode

    ''' <summary>
    ''' Both fonts are built from tvwSearch's font in FormLoadHelper, applied to search-tree nodes
    ''' in tvwSearch_AfterSelect, and disposed in FOptions_Disposed.
    ''' </summary>
    Private oFont_Normal As Font
    Private oFont_Bold As Font

    ''' <summary>
    ''' The change flags below are assigned only in cmdOK_Click, from the panes' own flags after
    ''' their settings are saved, so they keep the values from the last OK.
    ''' </summary>
    Private m_bDatabasesModified As Boolean
    Private m_bUpdateModeChanged As Boolean
    Private m_bHighlightModeChanged As Boolean = False
    Private m_bCVAModeChanged As Boolean = False
    Private m_bColorExtFindChanged As Boolean = False
    Private m_bDesignerExplorerChanged As Boolean = False
    Private m_bEnableSmartCompleteChanged As Boolean = False
    Private m_bNameMarkerSettingsChanged As Boolean = False

    ''' <summary>
    ''' Net count of pending restart requests reported by the database pane; the attention label and
    ''' picture show while it is above zero.
    ''' </summary>
    Private m_iRestartCounter As Integer

    ''' <summary>
    ''' Both events relay pane events to the form's owner unchanged.
    ''' </summary>
    Public Event AutoSyncChanged()
    Public Event ShowCAOptions()

#Region "read/write properties"

    ''' <summary>
    ''' Read after GetOption returns; reports the database pane's flag as captured when OK was
    ''' pressed.
    ''' </summary>
    Public ReadOnly Property DatabasesModified() As Boolean
        Get
            Return m_bDatabasesModified
        End Get
    End Property

    Public ReadOnly Property UpdateModeChanged() As Boolean
        Get
            Return m_bUpdateModeChanged
        End Get
    End Property

    Public ReadOnly Property HighlightModeChange() As Boolean
        Get
            Return m_bHighlightModeChanged
        End Get
    End Property

    Public ReadOnly Property NameMarkerSettingsChanged() As Boolean
        Get
            Return m_bNameMarkerSettingsChanged
        End Get
    End Property

    Public ReadOnly Property CVAModeChanged() As Boolean
        Get
            Return m_bCVAModeChanged
        End Get
    End Property

    Public ReadOnly Property ColorExtFindChanged() As Boolean
        Get
            Return m_bColorExtFindChanged
        End Get
    End Property

    Public ReadOnly Property DesignerExplorerSettingsChanged() As Boolean
        Get
            Return m_bDesignerExplorerChanged
        End Get
    End Property

#End Region

#Region "public methods"

    ''' <summary>
    ''' Reads the radio button's current state directly, so it reflects the pane as it is now,
    ''' whether or not OK was pressed.
    ''' </summary>
    Public Function BoldMemebers() As Boolean
        'Will booldace the finds members.

        Return CtlPane_SolutionExplorer_Behavior1.radBoldPublic.Checked
    End Function


    ''' <summary>
    ''' Each True adds one and each False takes one away, so True, True, False leaves the counter at
    ''' 1 and the attention label stays visible; only a return to 0 or below hides it.
    ''' </summary>
    Private Sub TestCounter(ByVal NeedRestart As Boolean)
        'Adds or removes 1 from the restart counter.
        If NeedRestart = True Then
            m_iRestartCounter = m_iRestartCounter + 1
        Else
            m_iRestartCounter = m_iRestartCounter - 1
        End If

        Dim bShow As Boolean = (m_iRestartCounter > 0)
        lblAttention.Visible = bShow
        picAttention.Visible = bShow
    End Sub

#End Region

#Region "private methods"

    ''' <summary>
    ''' Shared by the category tree, the search tree and OnActivated, so all of them show panes the
    ''' same way. Tags beginning with "#" mark folder nodes, which show Label1 instead of a pane;
    ''' any other tag names a pane control.
    ''' </summary>
    Private Sub ctlOptionsSelector_NodeSelected(ByVal Node As System.Windows.Forms.TreeNode) Handles ctlOptionsSelector1.NodeSelected
        On Error Resume Next
        Dim sTag As String

        sTag = Node.Tag

        ' Skipping a repeated tag avoids relabelling and re-hiding panes when the search tree or
        ' OnActivated re-sends the same selection.
        If m_sLastNodeTag.Equals(sTag) Then
            Exit Sub
        End If

        If sTag.StartsWith("#") = False Then
            ' Pane nodes always sit under a folder, so Parent is used to show "Folder - Pane" in
            ' the caption.
            lblExplanation.Text = Trim(Node.Parent.Text) & " - " & Node.Text
            lblHint.Text = "'" & Node.Text & "' options pane."
        Else
            lblExplanation.Text = Node.Text
            lblHint.Text = "Please select a more specific option category."
        End If

        ' Only controls whose names start with "ctlPa" (case-insensitive) are treated as panes,
        ' and a pane is shown when its name equals the tag plus "1"; for example, a tag of
        ' CtlPane_General_CodeDB makes CtlPane_General_CodeDB1 the only visible pane.
        For Each ctlControl As Control In pnlControls.Controls
            If ctlControl.Name.Substring(0, 5).ToLower.Equals("ctlPa".ToLower) = True Then
                If ctlControl.Name.ToLower.Equals((sTag.ToLower & "1")) = True Then
                    ctlControl.Visible = True
                Else
                    ctlControl.Visible = False
                End If
            End If
        Next

        Label1.Visible = sTag.Substring(0, 1) = "#"
        pnlControls.Visible = Not Label1.Visible

        ' Recorded last, so the skip test at the top compares against the pane that is actually
        ' shown.
        m_sLastNodeTag = sTag

    End Sub


    ''' <summary>
    ''' Saves every pane in turn, then captures the change flags the owner reads through the
    ''' properties, then closes with bOK True so GetOption reports success.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' With Resume Next, a pane whose save fails does not stop the remaining panes from saving
        ' or the dialog from closing.
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor

        'General
        CtlPane_General_CodeDB1.SaveOptions()
        CtlPane_General_Offline1.SaveOptions()
        CtlPane_General_ID1.SaveOptions()
        CtlPane_General_ErrorReporting1.SaveOptions()
        CtlPane_General_Update1.SaveOptions()

        'Interface
        CtlPane_Interface_Toolbar1.SaveOptions()
        CtlPane_Interface_Messages1.SaveOptions()
        ctlPane_Interface_DialogPos1.SaveOptions()
        ctlPane_Interface_ToolWindowRestore1.SaveOptions()
        ctlPane_Interface_Font1.SaveOptions()

        'Solution Explorer
        CtlPane_SolutionExplorer_Behavior1.SaveOptions()
        CtlPane_SolutionExplorer_Sorting1.SaveOptions()
        ctlPane_SolutionExplorer_Filter1.SaveOptions()
        ctlPane_SolutionExplorer_View1.SaveOptions()
        ctlPane_SolutionExplorer_ResultPanes1.SaveOptions()

        'Code View Assistant
        ctlPane_CVA_Availability1.SaveOptions()
        ctlPane_CVA_Features1.SaveOptions()

        'Code Highlighter
        ctlPane_CH_Results1.SaveOptions()
        ctlPane_CH_TypeName1.SaveOptions()

        'Coding Tools
        ctlPane_CodingTools_AutoBrackets1.SaveOptions()
        CtlPane_CodingTools_AutoText1.NeedMessage()
        CtlPane_CodingTools_AutoText1.SaveOptions()
        CtlPane_CodingTools_StandardParameters1.SaveOptions()
        CtlPane_CodingTools_TextSuggest1.SaveOptions()

        'Commenting Tools
        CtlPane_CommentingTools_XMLComments1.SaveOptions()
        CtlPane_CommentingTools_StandardComments1.SaveOptions()
        
        'Designer Explorer
        ctlPane_DesignerExplorer_Settings1.SaveOptions()

        'Designer Tools
        CtlPane_DesignerTools_NewControl1.SaveOptions()

        'Exception Handling
        ctlPane_ExceptionH_Settings1.SaveOptions()

        'Extended Find and Replace
        ctlPane_ExtendedFind_Color1.SaveOptions()

        'Tips
        ctlPane_Tips_Status1.SaveOptions()
        ctlPane_Tips_Properties1.SaveOptions()
        ctlPane_Tips_Delay1.SaveOptions()

        'Spell Checker
        CtlPane_SP_Languages1.SaveOptions()
        CtlPane_SP_Paths1.SaveOptions()
        CtlPane_SP_Settings1.SaveOptions()

        'Team Foundation Server
        ctlPane_TFS_Lockup1.SaveOptions()


        ' The flags are read only after all SaveOptions calls, so they reflect what each pane
        ' found while saving. The CVA flag is set if either of its two panes reports a change.
        m_bDatabasesModified = CtlPane_General_CodeDB1.DatabasesModified
        m_bUpdateModeChanged = CtlPane_General_Offline1.UpdateModeChanged
        m_bHighlightModeChanged = ctlPane_CH_Results1.HighlightModeChanged
        m_bNameMarkerSettingsChanged = ctlPane_CH_TypeName1.HighlightModeChanged

        m_bCVAModeChanged = (ctlPane_CVA_Features1.ModeChanged Or _
                             ctlPane_CVA_Availability1.EnableChanged)
        m_bColorExtFindChanged = ctlPane_ExtendedFind_Color1.SettingsChanged

        m_bDesignerExplorerChanged = (ctlPane_DesignerExplorer_Settings1.SettingsChanged)

        m_bEnableSmartCompleteChanged = CtlPane_CodingTools_TextSuggest1.EnableChanged

        bOK = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Uses the VB Like operator with wildcards on both sides, case-insensitively; "high" becomes
    ''' "*high*" and matches any text containing it. Characters such as "?" or "#" in the search act
    ''' as Like wildcards. A pattern Like rejects, such as an unclosed "[", throws and falls back to
    ''' a plain substring test.
    ''' </summary>
    Private Function MatchesSearch(ByVal sText As String, ByVal sSearch As String) As Boolean
        Try
            Return sText.ToLower Like "*" & sSearch.ToLower & "*"
        Catch
            Return sText.ToLower.Contains(sSearch.ToLower)
        End Try
    End Function

#End Region

#Region "public methods"
    ''' <summary>
    ''' Modal entry point: ShowDialog blocks until the form closes, and bOK is only True if
    ''' cmdOK_Click ran, so Cancel or the window's close box both return False.
    ''' </summary>
    Public Function GetOption() As Boolean

        'Get the option options
        bOK = False

        g_dteMain.StatusBar.Text = ""
        ' Restarts the restart-request count for this showing of the dialog; the attention label
        ' is then driven by TestCounter alone.
        m_iRestartCounter = 0

        Me.ShowDialog()

        Return bOK

    End Function


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'Cancel button clicked
        bOK = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' Saves which category node was selected, whatever button closed the form; a failure is
    ''' reported rather than rethrown.
    ''' </summary>
    Private Sub FOptions_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            ctlOptionsSelector1.SaveLastSelectedNode()
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while saving the settings.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' The two search-tree fonts belong to this form, so they are disposed with it.
    ''' </summary>
    Private Sub FOptions_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not (oFont_Normal Is Nothing) Then oFont_Normal.Dispose()
        If Not (oFont_Bold Is Nothing) Then oFont_Bold.Dispose()
        oFont_Normal = Nothing
        oFont_Bold = Nothing
    End Sub

    ''' <summary>
    ''' Creates the search-tree fonts and has every pane load its current settings into its
    ''' controls; the dte argument is not used here.
    ''' </summary>
    Public Sub FormLoadHelper(ByVal oDteMain As EnvDTE.DTE)

        oFont_Normal = New Font(tvwSearch.Font, FontStyle.Regular)
        oFont_Bold = New Font(tvwSearch.Font, FontStyle.Bold)

        Me.Cursor = Cursors.WaitCursor

        'First step is to call the Init... function for each settings pane
        CtlPane_General_CodeDB1.InitOptions()
        CtlPane_General_Offline1.InitOptions()
        CtlPane_General_ID1.InitOptions()
        CtlPane_General_ErrorReporting1.InitOptions()
        CtlPane_General_Update1.InitOptions()

        CtlPane_Interface_Toolbar1.InitOptions()
        CtlPane_Interface_Messages1.InitOptions()
        ctlPane_Interface_DialogPos1.InitOptions()
        ctlPane_Interface_ToolWindowRestore1.InitOptions()
        ctlPane_Interface_Font1.InitOptions()

        CtlPane_SolutionExplorer_Behavior1.InitOptions()
        CtlPane_SolutionExplorer_Sorting1.InitOptions()
        ctlPane_SolutionExplorer_View1.InitOptions()
        ctlPane_SolutionExplorer_Filter1.InitOption()
        ctlPane_SolutionExplorer_ResultPanes1.InitOptions()

        ctlPane_CVA_Availability1.InitOptions()
        ctlPane_CVA_Features1.InitOptions()

        ctlPane_CH_Results1.InitOptions()
        ctlPane_CH_TypeName1.InitOptions()

        ctlPane_CodingTools_AutoBrackets1.InitOptions()
        CtlPane_CodingTools_AutoText1.InitOptions()
        CtlPane_CodingTools_StandardParameters1.InitOptions()
        CtlPane_CodingTools_TextSuggest1.InitOptions()

        CtlPane_CommentingTools_XMLComments1.InitOptions()
        CtlPane_CommentingTools_StandardComments1.InitOptions()

        ctlPane_DesignerExplorer_Settings1.InitOptions()
        CtlPane_DesignerTools_NewControl1.InitOptions()

        ctlPane_ExceptionH_Settings1.InitOptions()

        ctlPane_ExtendedFind_Color1.InitOptions()

        ctlPane_Tips_Status1.InitOptions()
        ctlPane_Tips_Properties1.InitOptions()
        ctlPane_Tips_Delay1.InitOptions()

        CtlPane_SP_Languages1.InitOptions()
        ' The flag is set only after InitOptions has run.
        CtlPane_SP_Languages1.bInitDone = True

        ' Reading Me.Handle creates the form's window if needed, so the paths pane gets a valid
        ' owner window handle before it initialises.
        CtlPane_SP_Paths1.hWndParent = Me.Handle.ToInt32()
        CtlPane_SP_Paths1.InitOptions()

        CtlPane_SP_Settings1.InitOptions()

        ctlPane_TFS_Lockup1.InitOptions()

        CtlPane_About_FV1.LoadFileList()
        CtlPane_About_LD1.InitOptions()

        ' The three shapes are sent behind the other controls; txtSearch_TextChanged repeats this
        ' after each filter change.
        ctlShape1.SendToBack()
        ctlShape2.SendToBack()
        ctlShape3.SendToBack()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Opens a help topic chosen by substring tests against the shown pane's control name and the
    ''' last node tag; any exception is reported in a message box.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim oCtRichCommenting As Control
        Dim oCSupp As CSuppGlobal

        oCSupp = New CSuppGlobal
        Dim bFound As Boolean = False
        Dim sName As String = ""

        Try

            oCSupp.InitHtmlHelp()

            ' Visible on a child control reads False while pnlControls is hidden, so when a folder
            ' node is selected no pane is found here and the folder branch below is used.
            For Each oCtRichCommenting In Me.pnlControls.Controls
                If oCtRichCommenting.Visible = True Then
                    sName = oCtRichCommenting.Name
                    bFound = True
                    Exit For
                End If
            Next

            ' Folder branch: the tag is tested against each keyword in turn, ignoring case, and
            ' the first one found picks the anchor; a tag of "#Databases", for example, goes to
            ' the database section before any later test is reached.
            If bFound = False Then
                'Use the default help
                If InStr(m_sLastNodeTag, "Databases", CompareMethod.Text) > 0 Then
                    'Database
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Database")
                ElseIf InStr(m_sLastNodeTag, "General", CompareMethod.Text) > 0 Then
                    'General
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#General")
                ElseIf InStr(m_sLastNodeTag, "Interface", CompareMethod.Text) > 0 Then
                    'Interface
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Interface")
                ElseIf InStr(m_sLastNodeTag, "Keyboard", CompareMethod.Text) > 0 Then
                    'Keyboard
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Keyboard")
                ElseIf InStr(m_sLastNodeTag, "About", CompareMethod.Text) > 0 Then
                    'About
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#About")
                ElseIf InStr(m_sLastNodeTag, "CA", CompareMethod.Text) > 0 Then
                    'Code Analyser
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code Analyzer")
                ElseIf InStr(m_sLastNodeTag, "Code Explorer", CompareMethod.Text) > 0 Then
                    'Code Explorer
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodeExplorer")
                ElseIf InStr(m_sLastNodeTag, "Code Highlighting", CompareMethod.Text) > 0 Then
                    'Code Highlighter
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code Highlighting")
                ElseIf InStr(m_sLastNodeTag, "Code View Assistant", CompareMethod.Text) > 0 Then
                    'CVA
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code View Assistant")
                ElseIf InStr(m_sLastNodeTag, "Coding Tools", CompareMethod.Text) > 0 Then
                    'Coding Tools
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodingTools")
                ElseIf InStr(m_sLastNodeTag, "Commenting Tools", CompareMethod.Text) > 0 Then
                    'Commenting Tools
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CommentingTools")
                ElseIf InStr(m_sLastNodeTag, "Designer Analyzer", CompareMethod.Text) > 0 Then
                    'Designer Analyzer
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Analyzer")
                ElseIf InStr(m_sLastNodeTag, "Designer Explorer", CompareMethod.Text) > 0 Then
                    'Designer Eplorer
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Explorer")
                ElseIf InStr(m_sLastNodeTag, "Designer Tools", CompareMethod.Text) > 0 Then
                    'Designer Tools
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#DesignerTools")
                ElseIf InStr(m_sLastNodeTag, "Exception", CompareMethod.Text) > 0 Then
                    'Exception
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#ExceptionHandling")
                ElseIf InStr(m_sLastNodeTag, "Find and Replace", CompareMethod.Text) > 0 Then
                    'Find and Replace
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Find and Replace")
                ElseIf InStr(m_sLastNodeTag, "Property Tips", CompareMethod.Text) > 0 Then
                    'Property Tips
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#PropertyTips")
                ElseIf InStr(m_sLastNodeTag, "Spelling Checker", CompareMethod.Text) > 0 Then
                    'Spelling Checker
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#SpellingChecker")
                ElseIf InStr(m_sLastNodeTag, "Standards", CompareMethod.Text) > 0 Then
                    'Standards
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Standards")
                ElseIf InStr(m_sLastNodeTag, "TFS", CompareMethod.Text) > 0 Then
                    'TFS
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#TFS")
                Else
                    ' Tags that match none of the keywords open the top of the help page.
                    oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm")
                End If

                ' Exit Try skips the pane chain below. That chain first tests the tag for the
                ' database panes, so a pane named CtlPane_General_CodeDB1 opens the database
                ' section rather than the General one. After that it mostly tests the pane name,
                ' such as "SP_", "CH_" or "CVA_", with the first match winning.
                Exit Try

            End If

            'Get a more specific page
            If InStr(m_sLastNodeTag, "CodeDB", CompareMethod.Text) > 0 Then
                'Database
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Database")
            ElseIf InStr(m_sLastNodeTag, "Offline", CompareMethod.Text) > 0 Then
                'Database
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Database")
            ElseIf InStr(sName, "General", CompareMethod.Text) > 0 Then
                'General
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#General")
            ElseIf InStr(sName, "Interface", CompareMethod.Text) > 0 Then
                'Interface
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Interface")
            ElseIf InStr(sName, "Keyboard", CompareMethod.Text) > 0 Then
                'Keyboard
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Keyboard")
            ElseIf InStr(sName, "SolutionExplorer", CompareMethod.Text) > 0 Then
                'Code Eplorer
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodeExplorer")
            ElseIf InStr(sName, "CodingTools", CompareMethod.Text) > 0 Then
                'Coding Tools
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodingTools")
            ElseIf InStr(sName, "CommentingTools", CompareMethod.Text) > 0 Then
                'Commenting Tools
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CommentingTools")
            ElseIf InStr(sName, "DesignerTools", CompareMethod.Text) > 0 Then
                'Designer Tools
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#DesignerTools")
            ElseIf InStr(m_sLastNodeTag, "Exception", CompareMethod.Text) > 0 Then
                'Exception
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#ExceptionHandling")
            ElseIf InStr(sName, "SP_", CompareMethod.Text) > 0 Then
                'Spell
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#SpellingChecker")
            ElseIf InStr(sName, "DA_Settings", CompareMethod.Text) > 0 Then
                'Designer Analyzer
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Analyzer")
            ElseIf InStr(sName, "CH_", CompareMethod.Text) > 0 Then
                'Code Highlighter
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code Highlighting")
            ElseIf InStr(sName, "CA_", CompareMethod.Text) > 0 Then
                'Code Analyzer
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code Analyzer")
            ElseIf InStr(sName, "CVA_", CompareMethod.Text) > 0 Then
                'Code View Assistant
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code View Assistant")
            ElseIf InStr(sName, "DesignerExplorer", CompareMethod.Text) > 0 Then
                'Designer Explorer
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Explorer")
            ElseIf InStr(sName, "ExtendedFind", CompareMethod.Text) > 0 Then
                'Find and Replace
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Find and Replace")
            ElseIf InStr(sName, "Naming", CompareMethod.Text) > 0 Then
                'Standards
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Standards")
            ElseIf InStr(sName, "TFS_", CompareMethod.Text) > 0 Then
                'TFS
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#TFS")
            ElseIf InStr(sName, "Tips", CompareMethod.Text) > 0 Then
                'Tips
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#PropertyTips")
            ElseIf InStr(sName, "About", CompareMethod.Text) > 0 Then
                'About
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#About")
            Else
                'Use the default help
                oCSupp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm")
            End If

           
        Catch ex As Exception

            Globals.Utils.ExceptionMessage("Exception while looking for help.", ex)

        End Try

        ' Only the wrapper reference is released here; nothing is done with its help object.
        oCSupp = Nothing

    End Sub

    ''' <summary>
    ''' Stops the delayed-hint timer first so no Elapsed event updates lblHint while the form is
    ''' closing. It then saves the window position and releases the restore helper; each step
    ''' swallows its own errors so closing always goes ahead.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not (oTmrDelayedHint Is Nothing) Then
            Try
                oTmrDelayedHint.Stop()
            Catch
                ' Ignore
            End Try
            oTmrDelayedHint = Nothing
        End If


        Try
            ' If the helper is already Nothing, this call throws and the empty Catch ignores it.
            m_oFormRestore.SavePosition(Me)
        Catch

        End Try

        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch ex As Exception
            'Ignore
        End Try

    End Sub

    ''' <summary>
    ''' Brings back the placeholder label over an empty search box once focus leaves it;
    ''' txtSearch_Enter hides it again.
    ''' </summary>
    Private Sub txtSearch_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.Leave

        If Len(txtSearch.Text) = 0 Then
            lblNodeSearch1.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds tvwSearch from the category tree on each change, two levels deep. A root whose text
    ''' matches is copied with all its children. Otherwise a copy of the root holding only its
    ''' matching children is added, but only once the first child matches, so a root with three
    ''' children of which one matches appears with that one child. An empty or blank filter hides
    ''' the search tree and shows the full category tree again.
    ''' </summary>
    Private Sub txtSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        Dim oNode As TreeNode
        Dim oChildNode As TreeNode
        Dim oNewParent As TreeNode
        Dim sText As String = ""
        Dim oNewChild As TreeNode

        Try

            'Enters here when user types or when dialog box gains focus
            sText = txtSearch.Text
            If Trim(sText).Length > 0 Then 'Disable the tree view, enable the search results tree
                'Make sure both trees are in sync

                Dim tv As TreeView = ctlOptionsSelector1.TreeV
                ' Cleared first, so the result reflects only the current text and nodes from
                ' earlier searches do not pile up.
                tvwSearch.Nodes.Clear()

                For Each oNode In tv.Nodes
                    If MatchesSearch(oNode.Text, sText) Then
                        'Add root if root level text matches expression

                        oNewParent = oNode.Clone
                        ' TreeNode.Clone copies the node together with its whole subtree, so all
                        ' children of a matching root appear.
                        tvwSearch.Nodes.Add(oNewParent)

                    ElseIf oNode.GetNodeCount(True) > 0 Then

                        oNewParent = New TreeNode

                        With oNewParent
                            .NodeFont = oNode.NodeFont
                            .Text = oNode.Text
                            .Tag = oNode.Tag
                        End With

                        For Each oChildNode In oNode.Nodes

                            If MatchesSearch(oChildNode.Text, sText) Then

                                ' The parent copy is added to tvwSearch only once, when the first
                                ' matching child is found.
                                If tvwSearch.Nodes.Contains(oNewParent) = True Then
                                    oNewChild = New TreeNode

                                    With oNewChild
                                        .NodeFont = oChildNode.NodeFont
                                        .Text = oChildNode.Text
                                        .Tag = oChildNode.Tag
                                    End With

                                    oNewParent.Nodes.Add(oNewChild)
                                Else  'Add the parent
                                    tvwSearch.Nodes.Add(oNewParent)

                                    oNewChild = New TreeNode

                                    With oNewChild
                                        .NodeFont = oChildNode.NodeFont
                                        .Text = oChildNode.Text
                                        .Tag = oChildNode.Tag
                                    End With

                                    oNewParent.Nodes.Add(oNewChild)

                                End If

                            End If

                        Next

                    End If

                Next

                tvwSearch.ExpandAll()

                If tvwSearch.GetNodeCount(True) > 0 Then
                    Label1.Text = "Please select a more specific category."

                    ' The first result is selected in both trees, and its pane is shown through
                    ' the same handler the category tree uses.
                    tvwSearch.SelectedNode = tvwSearch.Nodes.Item(0)

                    ctlOptionsSelector1.MakeSelectedNode(tvwSearch.Nodes.Item(0).Tag)
                    Me.ctlOptionsSelector_NodeSelected(ctlOptionsSelector1.TreeV.SelectedNode)

                    tvwSearch.Nodes(0).EnsureVisible()
                Else
                    'Search found nothing
                    pnlControls.Visible = False
                    Label1.Text = ""
                    ' Clearing the last tag lets the next selection, even of the same node, pass
                    ' the repeat check in ctlOptionsSelector_NodeSelected and show its pane again.
                    m_sLastNodeTag = ""
                End If

                ' Only one tree is visible and enabled at a time while a filter is active.
                ctlOptionsSelector1.Visible = False
                ctlOptionsSelector1.Enabled = False
                tvwSearch.Enabled = True
                tvwSearch.Visible = True

            Else
                Label1.Text = "Please select a more specific category."
                tvwSearch.Visible = False
                tvwSearch.Enabled = False
                ctlOptionsSelector1.Visible = True
                ctlOptionsSelector1.Enabled = True
                ' Restores the pane for the category tree's own selection after the filter is
                ' cleared.
                Me.ctlOptionsSelector_NodeSelected(ctlOptionsSelector1.TreeV.SelectedNode)
            End If

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while searching categories.", ex)
        End Try

        ' Runs after both branches and after any caught exception, so the shapes stay behind the
        ' trees.
        ctlShape1.SendToBack()
        ctlShape2.SendToBack()
        ctlShape3.SendToBack()

    End Sub

    ''' <summary>
    ''' Reads tvwSearch.SelectedNode rather than the event arguments, which is why OnActivated can
    ''' call it with Nothing. It bolds the folder that holds the selection, restoring the previously
    ''' bolded node to the normal font, then mirrors the selection into the category tree by tag and
    ''' shows the pane through the shared handler.
    ''' </summary>
    Private Sub tvwSearch_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwSearch.AfterSelect
        Dim oOptionNode As TreeNode
        Dim sName As String

        Try

            oOptionNode = tvwSearch.SelectedNode

            sName = oOptionNode.Tag

            ' A tag without "#" is a pane node, so the bold goes on its parent folder.
            If sName.StartsWith("#") = False Then
                'Folder selected

                If Not m_LastFolderSelectedNode Is Nothing Then
                    If Not m_LastFolderSelectedNode Is oOptionNode.Parent Then
                        'Different folder selected
                        m_LastFolderSelectedNode.NodeFont = oFont_Normal
                        m_LastFolderSelectedNode = oOptionNode.Parent
                    End If
                Else
                    m_LastFolderSelectedNode = oOptionNode.Parent
                End If

                ' Also applied when the same folder stays selected, so the bold is kept after a
                ' rebuild of the search tree.
                m_LastFolderSelectedNode.NodeFont = oFont_Bold
                lblExplanation.Text = oOptionNode.Parent.Text & " - " & oOptionNode.Text
                lblHint.Text = "'" & oOptionNode.Text & "' options pane."

            Else
                ' A "#" tag is a folder node: it is bolded itself and expanded so its panes show.
                If Not m_LastFolderSelectedNode Is Nothing Then
                    If Not m_LastFolderSelectedNode Is oOptionNode Then
                        'Different subsystem selected 
                        m_LastFolderSelectedNode.NodeFont = oFont_Normal
                        m_LastFolderSelectedNode = oOptionNode
                    End If
                Else
                    m_LastFolderSelectedNode = oOptionNode
                End If

                If oOptionNode.IsExpanded = False Then
                    oOptionNode.Expand()
                End If

                oOptionNode.NodeFont = oFont_Bold
                lblExplanation.Text = oOptionNode.Text
                lblHint.Text = "Please select a more specific option category."

            End If


            ' Keeps the category tree's selection in step, so clearing the filter later returns to
            ' the same pane.
            ctlOptionsSelector1.MakeSelectedNode(oOptionNode.Tag)
            Me.ctlOptionsSelector_NodeSelected(ctlOptionsSelector1.TreeV.SelectedNode)

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception after selecting a category.", ex)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Focus hides the placeholder and shows the box's hint at once, without the mouse delay. All
    ''' text is selected unless part of it already is, so typing replaces the old filter.
    ''' </summary>
    Private Sub txtSearch_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.Enter
        lblHint.Text = sHinttxtSearch
        lblNodeSearch1.Visible = False
        If txtSearch.SelectionLength = 0 Then
            txtSearch.SelectAll()
        End If
    End Sub

    Private Sub tvwSearch_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvwSearch.Enter
        lblHint.Text = sHinttvwSearch
    End Sub

    Private Sub cmdOK_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Enter
        lblHint.Text = sHintcmdOK
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    ''' <summary>
    ''' Relays the solution explorer pane's auto-sync change to the dialog's owner straight away,
    ''' before OK or Cancel.
    ''' </summary>
    Private Sub CtlPane_SolutionExplorer_Behavior1_AutosyncChanged() Handles CtlPane_SolutionExplorer_Behavior1.AutosyncChanged
        RaiseEvent AutoSyncChanged()
    End Sub


    ''' <summary>
    ''' One handler serves the ShowHint events of all the panes listed, writing the message straight
    ''' to lblHint with no delay.
    ''' </summary>
    Private Sub ctlAll_ShowHint(ByVal HintMsg As String) Handles _
    CtlPane_About_FV1.ShowHint, _
    CtlPane_CodingTools_StandardParameters1.ShowHint, _
    CtlPane_CodingTools_AutoText1.ShowHint, _
    CtlPane_CodingTools_TextSuggest1.ShowHint, _
    CtlPane_CommentingTools_StandardComments1.ShowHint, _
    CtlPane_CommentingTools_XMLComments1.ShowHint, _
    CtlPane_General_CodeDB1.ShowHint, _
    CtlPane_General_Offline1.ShowHint, _
    CtlPane_General_ID1.ShowHint, _
    CtlPane_General_ErrorReporting1.ShowHint, _
    CtlPane_General_Update1.ShowHint, _
    CtlPane_Interface_Toolbar1.ShowHint, _
    CtlPane_Interface_Messages1.ShowHint, _
    CtlPane_SolutionExplorer_Sorting1.ShowHint, _
    CtlPane_SolutionExplorer_Behavior1.ShowHint, _
    CtlPane_SP_Languages1.ShowHint, _
    CtlPane_SP_Paths1.ShowHint, _
    CtlPane_SP_Settings1.ShowHint, _
    CtlPane_About_LD1.ShowHint, _
    CtlPane_DesignerTools_NewControl1.ShowHint, _
    ctlPane_CVA_Availability1.ShowHint, _
    ctlPane_CVA_Features1.ShowHint, _
    ctlPane_DA_Settings1.ShowHint, _
    ctlPane_CodingTools_AutoBrackets1.ShowHint, _
    ctlPane_CA_Settings1.ShowHint, _
    ctlPane_CH_TypeName1.ShowHint, _
    ctlPane_CH_Results1.ShowHint, _
    ctlPane_Tips_Status1.ShowHint, _
    ctlPane_Tips_Properties1.ShowHint, _
    ctlPane_Tips_Delay1.ShowHint, _
    ctlPane_Interface_ToolWindowRestore1.ShowHint, _
    ctlPane_SolutionExplorer_View1.ShowHint, _
    ctlPane_ExceptionH_Settings1.ShowHint, _
    ctlPane_TFS_Lockup1.ShowHint, _
    ctlPane_Naming_Standards1.ShowHint, _
    ctlPane_Interface_DialogPos1.ShowHint, _
    ctlPane_ExtendedFind_Color1.ShowHint, _
    ctlPane_SolutionExplorer_Filter1.ShowHint, _
    ctlPane_DesignerExplorer_Settings1.ShowHint, _
    ctlPane_SolutionExplorer_ResultPanes1.ShowHint

        ' This bypasses the delay timer, so a delayed hint still pending can overwrite this
        ' message when the timer elapses.
        lblHint.Text = HintMsg

    End Sub


    ''' <summary>
    ''' Re-applies the current selection each time the dialog is activated, so the shown pane
    ''' matches the visible tree after focus returns.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        Try
            MyBase.OnActivated(e)
        Catch
            ' Ignore
        End Try

        ' Without a filter every activation reruns it; with one, the search tree's own selection
        ' is applied again, so returning to the dialog keeps the chosen pane.
        If Trim(txtSearch.Text).Length > 0 Then
            ' The check avoids running the handler when the filtered tree has no selected node,
            ' such as after a search with no results.
            If Not tvwSearch.SelectedNode Is Nothing Then tvwSearch_AfterSelect(Nothing, Nothing)
        Else
            txtSearch_TextChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub ctlOptionsSelector1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlOptionsSelector1.Enter
        lblHint.Text = sHintctlOptionsSelector1
    End Sub


    ''' <summary>
    ''' Only the database pane reports restart needs here; each report moves the counter by one.
    ''' </summary>
    Private Sub CtlPane_General_CodeDB1_RestartInfoChanged(ByVal NeedRestart As Boolean) Handles CtlPane_General_CodeDB1.RestartInfoChanged

        TestCounter(NeedRestart)

    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises Load, so FOptions_Load restores the position before the fonts and hints
    ''' below are set. Resume Next keeps a failure in one step from stopping the others.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)

        ' The search controls take their font from the IDE through the shared helper.
        SetControlFont(tvwSearch, g_dteMain)
        SetControlFont(txtSearch, g_dteMain)
        SetControlFont(lblNodeSearch1, g_dteMain)

        ' Must run before any hint is shown, since the focus and mouse handlers read these
        ' strings.
        SetHintVariables()
        ' sDelayedHint is still Nothing here, and VB string comparison treats Nothing as "", so
        ' SetDelayedHint lets this first call through explicitly to start the timer.
        ClearDescription(-1, -1)

    End Sub

    Private Sub lblNodeSearch1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNodeSearch1.Click
        txtSearch.Focus()
    End Sub

    ''' <summary>
    ''' Timer that shows sDelayedHint once the pointer has rested for its interval; it is created on
    ''' first use in SetDelayedHint.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ''' <summary>
    ''' The hint waiting for the timer; Nothing until the first SetDelayedHint call, and empty means
    ''' the default prompt.
    ''' </summary>
    Private sDelayedHint As String
    Private sHinttxtSearch As String
    Private sHinttvwSearch As String
    Private sHintcmdOK As String
    Private sHintcmdCancel As String
    Private sHintcmdHelp As String
    Private sHintctlOptionsSelector1 As String


    ''' <summary>
    ''' Fills the fixed hint texts used by the focus and mouse-move handlers.
    ''' </summary>
    Private Sub SetHintVariables()

        sHinttxtSearch = "Enter here the string to filter the option categories on. Completely clear this text box " & _
            "in order to have all option categories displayed in the tree."
        sHinttvwSearch = "Use this tree to edit and configure CodeSMART's functionality and appearance."
        sHintcmdOK = "Click to save changes and close this dialog."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintcmdHelp = "Click to open this subsystem's online documentation."

        sHintctlOptionsSelector1 = "Use this tree to edit and configure CodeSMART's functionality and appearance."

    End Sub

    ''' <summary>
    ''' Each control's mouse-move handler passes its own hint, so moving onto another control
    ''' restarts the delay with a new text.
    ''' </summary>
    Private Sub txtSearch_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSearch.MouseMove

        'Mark the focused control as the hint is already being shown.
        SetDelayedHint(e.X, e.Y, sHinttxtSearch)


    End Sub

    Private Sub tvwSearch_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwSearch.MouseMove

        SetDelayedHint(e.X, e.Y, sHinttvwSearch)

    End Sub

    Private Sub cmdOK_MouseMove(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdOK.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdOK)

    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdCancel)

    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdHelp)

    End Sub

    Private Sub ctlOptionsSelector1_MouseMove(ByVal sender As Object, _
                                              ByVal e As System.Windows.Forms.MouseEventArgs) Handles ctlOptionsSelector1.MouseMove


        SetDelayedHint(e.X, e.Y, sHintctlOptionsSelector1)


    End Sub


    ''' <summary>
    ''' Queues an empty hint, which the timer turns into the default prompt; (-1, -1) skips the
    ''' position check.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, _
                                 ByVal Y As Integer)

        SetDelayedHint(X, Y)

    End Sub


    ''' <summary>
    ''' Restarts the timer only when the hint text changes, so moving the mouse within one control
    ''' leaves the current countdown running. For example, moving from cmdOK onto the form's
    ''' background changes the hint to "", and 500 ms later the default prompt appears.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' A mouse move that reports the same point as last time, with the same hint, neither
        ' changes nor restarts the hint.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then

            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then

                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' SynchronizingObject makes this System.Timers.Timer raise Elapsed on the form's
                ' UI thread, which is what allows the handler to write to lblHint.
                oTmrDelayedHint.SynchronizingObject = Me

            End If

            ' Stop then Start resets the countdown, so the full 500 ms is measured from the last
            ' hint change.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()

        End If

    End Sub

    ''' <summary>
    ''' Stopped first so each hint change shows at most once; a non-empty hint is shown as is and an
    ''' empty one shows the general prompt.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub

    'Keep the last mouse position and only report a change when it moves.
    Private Function ShowDescription(Optional ByVal X As Integer = -1, _
                                     Optional ByVal Y As Integer = -1) As Boolean
        ' Static locals keep the last reported point between calls. They start at 0, so a first
        ' move at (0, 0) counts as no change. Coordinates come from each control's own client
        ' area, so equal numbers on two controls count as the same point.
        Static X_Last As Integer
        Static Y_Last As Integer

        ' (-1, -1) always reports a change and does not overwrite the stored point; a move to (10,
        ' 5) returns True, and a second report of (10, 5) returns False.
        If X = -1 And Y = -1 Then
            Return True

        ElseIf (X_Last = X And Y_Last = Y) Then
            Return False

        End If

        X_Last = X
        Y_Last = Y
        Return True

    End Function

    ''' <summary>
    ''' Creates the helper from the user settings store and the IDE object, and restores the saved
    ''' window position; OnClosing writes it back.
    ''' </summary>
    Private Sub FOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        m_oFormRestore = New Globals.FormRestore(g_oAppSettings_HKCU, g_dteMain)

        m_oFormRestore.GetPosition(Me)

    End Sub

    ''' <summary>
    ''' Moving over the form's bare surface queues an empty hint, which the timer shows as the
    ''' general prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, _
                           ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        'Mark the focused control as the hint is already being shown.
        ClearDescription(e.X, e.Y)

    End Sub

    ''' <summary>
    ''' The category tree's hints are shown at once, like the panes' hints.
    ''' </summary>
    Private Sub ctlOptionsSelector1_ShowHint(ByVal HintMsg As String) Handles ctlOptionsSelector1.ShowHint
        lblHint.Text = HintMsg
    End Sub

#End Region

#Region "public properties"

    ''' <summary>
    ''' Set from the text-suggest pane when OK is pressed; like the other flags it is not reset by
    ''' GetOption.
    ''' </summary>
    Public ReadOnly Property EnableSmartCompleteChanged() As Boolean
        Get
            Return m_bEnableSmartCompleteChanged
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Relays the request from the code analysis pane to the dialog's owner unchanged.
    ''' </summary>
    Private Sub ctlPane_CA_Settings1_ShowCAOptions() Handles ctlPane_CA_Settings1.ShowCAOptions
        RaiseEvent ShowCAOptions()
    End Sub

    ''' <summary>
    ''' The font pane has its own handler, but it does the same as ctlAll_ShowHint.
    ''' </summary>
    Private Sub ctlPane_Interface_Font1_ShowHint(ByVal HintMsg As String) Handles ctlPane_Interface_Font1.ShowHint
        lblHint.Text = HintMsg
    End Sub

  
End Class 'FOptions
