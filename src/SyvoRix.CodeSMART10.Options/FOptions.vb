' Shows a modal options dialog that hosts one pane user control per settings category and switches
' between them from a category tree. GetOption resets the result flag and the restart counter,
' then blocks in ShowDialog. FormLoadHelper has each pane load its settings and creates the fonts
' used to bold folders in the search tree. Selecting a node, in either the selector tree or the
' filtered search tree, ends in ctlOptionsSelector_NodeSelected, which shows the pane whose name
' matches the node's tag. OK calls SaveOptions on the panes and copies their change flags into
' read-only properties that the caller reads after GetOption returns, while pane hints, focus
' changes and a 500 ms hover timer all write to the same lblHint label.
Imports SyvoRix.CodeSMART10.Globals

Friend Class FOptions
  Inherits System.Windows.Forms.Form

  Public Event AutoSyncChanged()
  'Raised when the Code Analyzer settings pane asks for the Code Analyzer options to be shown
  Public Event ShowCAOptions()

#Region "Class attributes"

  ''' <summary>
  ''' Created in FOptions_Load from the settings object and the DTE, and released in OnClosing after
  ''' the window position has been saved through it.
  ''' </summary>
  Private m_oFormRestore As FormRestore
  'Identifies whether all settings were saved successfully (after clicking the OK button) or not
  Private bOK As Boolean
  ''' <summary>
  ''' Tag of the node whose pane is currently shown. NodeSelected compares against it to skip
  ''' reselecting the same node, and the search code resets it to empty when nothing matches, so the
  ''' next selection is not skipped.
  ''' </summary>
  Private m_sLastNodeTag As String = ""
  ''' <summary>
  ''' Folder node in the search tree that is currently drawn bold; tvwSearch_AfterSelect restores
  ''' its font to normal before bolding a different folder.
  ''' </summary>
  Private m_LastFolderSelectedNode As TreeNode
  ''' <summary>
  ''' Regular and bold copies of the search tree's font, created in FormLoadHelper and disposed in
  ''' FOptions_Disposed; they stay Nothing until FormLoadHelper runs.
  ''' </summary>
  Private oFont_Normal As System.Drawing.Font
  Private oFont_Bold As System.Drawing.Font
  'Set when any CodeDB setting was modified
  Private m_bDatabasesModified As Boolean
  'The Update pane settings have to be checked by the add-in once the form gets closed.
  Private m_bUpdateModeChanged As Boolean
  'Check to see if the user modified Code Highlighting settings
  Private m_bHighlightModeChanged As Boolean = False
  'Check to see if the user modified Extended Find&Replace colors
  Private m_bColorExtFindChanged As Boolean = False
  'Check to see if the user modified Designer Explorer tree settings
  Private m_bDesignerExplorerChanged As Boolean = False
  'Check to see if the user modified Type Name settings
  Private m_bNameMarkerSettingsChanged As Boolean = False
  'If any of the settings on this form cannot be set without restarting the add-in/VS,
  'the counter gets greater than zero.
  Private m_iRestartCounter As Integer

#End Region

#Region "Class properties"

  ''' <summary>
  ''' Each of these properties reports a flag copied from a pane in cmdOK_Click, so it is meaningful
  ''' after GetOption returns True; after Cancel it still holds whatever the last OK stored, which
  ''' is False if OK was never clicked.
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

  Public ReadOnly Property HighlightModeChange() As Boolean
    Get
      HighlightModeChange = m_bHighlightModeChanged
    End Get
  End Property

  Public ReadOnly Property NameMarkerSettingsChanged() As Boolean
    Get
      NameMarkerSettingsChanged = m_bNameMarkerSettingsChanged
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

  'Counts how many changed options need an add-in restart. The attention label
  'is only hidden when the counter reaches zero.
  Private Sub TestCounter(ByVal NeedRestart As Boolean)
    If NeedRestart Then
      m_iRestartCounter += 1
    Else
      m_iRestartCounter -= 1
    End If
    ' Example: notifications True, True, False leave the counter at 1, so the attention label and
    ' icon stay shown.
    lblAttention.Visible = (m_iRestartCounter > 0)
    picAttention.Visible = (m_iRestartCounter > 0)
  End Sub

  Private Sub ctlOptionsSelector_NodeSelected(ByVal Node As TreeNode) Handles ctlOptionsSelector1.NodeSelected
    ' Errors are ignored here, so a failing step, such as reading the parent of a node that has
    ' none, leaves the labels or pane visibility as they were and the method carries on.
    On Error Resume Next
    Dim CurrentControl As System.Windows.Forms.Control
    ' Tags that start with '#' mark category folders; any other tag names a pane control without
    ' its trailing '1'.
    Dim newNodeTag As String = Node.Tag

    'To avoid unnecessary screen flickers and processing
    If m_sLastNodeTag.Equals(newNodeTag) Then Return

      ' For a pane node the caption joins the trimmed parent folder text and the node text, e.g. a
      ' node 'Delay' under 'Tips' gives 'Tips - Delay'.
      If Not newNodeTag.StartsWith("#") Then
        lblExplanation.Text = Trim(Node.Parent.Text) & " - " & Node.Text
        lblHint.Text = "'" & Node.Text & "' options pane."
      Else
        lblExplanation.Text = Node.Text
        lblHint.Text = "Please select a more specific option category."
      End If

      ' Only children whose names start with 'ctlPa' in any case are treated as panes. Of these,
      ' the one named tag plus '1' becomes visible, so a tag 'ctlPane_Tips_Delay' shows
      ' ctlPane_Tips_Delay1 and hides every other pane. A folder tag starting with '#' matches no
      ' pane name, so all panes are hidden.
      For Each CurrentControl In pnlControls.Controls
        If CurrentControl.Name.Substring(0, 5).ToLower.Equals("ctlPa".ToLower) Then
          If CurrentControl.Name.ToLower.Equals(newNodeTag.ToLower & "1") Then
            CurrentControl.Visible = True
          Else
            CurrentControl.Visible = False
          End If
        End If
      Next

    ' For folder nodes Label1 takes the place of the pane area and asks the user to pick a more
    ' specific category.
    Label1.Visible = newNodeTag.Substring(0, 1) = "#"
    pnlControls.Visible = Not Label1.Visible
    m_sLastNodeTag = newNodeTag
  End Sub

  Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    ' An error in one pane's SaveOptions moves on to the next line, so the remaining panes still
    ' save; bOK is set only when no error occurred.
    On Error Resume Next

    Me.Cursor = Cursors.WaitCursor

    CtlPane_General_CodeDB1.SaveOptions()
    CtlPane_General_Offline1.SaveOptions()
    CtlPane_General_ID1.SaveOptions()
    CtlPane_General_ErrorReporting1.SaveOptions()
    CtlPane_General_Update1.SaveOptions()
    CtlPane_Interface_Toolbar1.SaveOptions()
    CtlPane_Interface_Messages1.SaveOptions()
    ctlPane_Interface_DialogPos1.SaveOptions()
    ctlPane_Interface_ToolWindowRestore1.SaveOptions()
    ctlPane_Interface_Font1.SaveOptions()
    ctlPane_CH_Results1.SaveOptions()
    ctlPane_CH_TypeName1.SaveOptions()
    ctlPane_CodingTools_AutoBrackets1.SaveOptions()
    CtlPane_CodingTools_AutoText1.NeedMessage()
    CtlPane_CodingTools_AutoText1.SaveOptions()
    CtlPane_CodingTools_StandardParameters1.SaveOptions()
    CtlPane_CommentingTools_XMLComments1.SaveOptions()
    CtlPane_CommentingTools_StandardComments1.SaveOptions()
    ctlPane_DesignerExplorer_Settings1.SaveOptions()
    CtlPane_DesignerTools_NewControl1.SaveOptions()
    ctlPane_ExceptionH_Settings1.SaveOptions()
    ctlPane_ExtendedFind_Color1.SaveOptions()
    ctlPane_Tips_Status1.SaveOptions()
    ctlPane_Tips_Properties1.SaveOptions()
    ctlPane_Tips_Delay1.SaveOptions()
    CtlPane_SP_Languages1.SaveOptions()
    CtlPane_SP_Paths1.SaveOptions()
    CtlPane_SP_Settings1.SaveOptions()
    ctlPane_TFS_Lockup1.SaveOptions()

    ' The change flags are read after all panes have saved, so they reflect the values just
    ' written. UpdateModeChanged comes from the Offline pane, and the type-name pane's
    ' HighlightModeChanged feeds NameMarkerSettingsChanged.
    m_bDatabasesModified = CtlPane_General_CodeDB1.DatabasesModified
    m_bUpdateModeChanged = CtlPane_General_Offline1.UpdateModeChanged
    m_bHighlightModeChanged = ctlPane_CH_Results1.HighlightModeChanged
    m_bNameMarkerSettingsChanged = ctlPane_CH_TypeName1.HighlightModeChanged
    m_bColorExtFindChanged = ctlPane_ExtendedFind_Color1.SettingsChanged
    m_bDesignerExplorerChanged = ctlPane_DesignerExplorer_Settings1.SettingsChanged

    bOK = (Err.Number = 0)

    ' Close ends ShowDialog in GetOption, which then returns bOK.
    Me.Close()
  End Sub

  'Returns True if user clicked the OK button and changes were saved succeessfully
  Public Function GetOption() As Boolean

    ' bOK starts False, so closing the dialog any way other than OK, such as Cancel or the
    ' title-bar close button, returns False.
    bOK = False

    g_dteMain.StatusBar.Text = ""
    ' The restart counter is reset so that the attention label reflects only changes made during
    ' this showing.
    m_iRestartCounter = 0

    ' ShowDialog blocks until cmdOK_Click, cmdCancel_Click or the user closes the form.
    Me.ShowDialog()
    GetOption = bOK
  End Function

  Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    bOK = False

    Me.Close()
  End Sub

  Private Sub FOptions_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed

    Try
      ' Runs after OnClosing, so the selector remembers the last chosen node whether the dialog
      ' was accepted or cancelled.
      ctlOptionsSelector1.SaveLastSelectedNode()
    Catch ex As Exception
      ExceptionMessage("Exception while saving the settings.", ex)
    End Try

  End Sub

  Private Sub FOptions_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    ' The Nothing checks cover a form that is disposed without FormLoadHelper having run.
    If Not (oFont_Normal Is Nothing) Then oFont_Normal.Dispose()
    If Not (oFont_Bold Is Nothing) Then oFont_Bold.Dispose()
    oFont_Normal = Nothing
    oFont_Bold = Nothing
  End Sub

  Public Sub FormLoadHelper(ByVal odteMain As EnvDTE80.DTE2)

    ' Both fonts derive from the font tvwSearch has when this runs, so bolding a folder keeps that
    ' family and size.
    oFont_Normal = New System.Drawing.Font(tvwSearch.Font, System.Drawing.FontStyle.Regular)
    oFont_Bold = New System.Drawing.Font(tvwSearch.Font, System.Drawing.FontStyle.Bold)

    Me.Cursor = Cursors.WaitCursor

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
    ctlPane_CH_Results1.InitOptions()
    ctlPane_CH_TypeName1.InitOptions()
    ctlPane_CodingTools_AutoBrackets1.InitOptions()
    CtlPane_CodingTools_AutoText1.InitOptions()
    CtlPane_CodingTools_StandardParameters1.InitOptions()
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
    ' bInitDone is set only after InitOptions has returned, so anything the pane does during
    ' InitOptions still sees it False.
    CtlPane_SP_Languages1.bInitDone = True
    ' The Paths pane receives the dialog's window handle as a 32-bit integer before its
    ' InitOptions, so the handle is already set during initialisation.
    CtlPane_SP_Paths1.hWndParent = Me.Handle.ToInt32
    CtlPane_SP_Paths1.InitOptions()
    CtlPane_SP_Settings1.InitOptions()
    ctlPane_TFS_Lockup1.InitOptions()
    ' The About panes are filled here but have no save step in cmdOK_Click.
    CtlPane_About_FV1.LoadFileList()
    CtlPane_About_LD1.InitOptions()
    ' Each SendToBack moves a shape beneath all its siblings, so after these three calls ctlShape3
    ' is lowest, then ctlShape2, then ctlShape1.
    ctlShape1.SendToBack()
    ctlShape2.SendToBack()
    ctlShape3.SendToBack()
    Me.Cursor = Cursors.Default

  End Sub

  Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

    Dim ctlControl2 As System.Windows.Forms.Control
    ' A new help helper is created on each click and released at the end of this handler.
    Dim htmlhelp As DraraRen.CSuppGlobal = New DraraRen.CSuppGlobalClass
    Dim bControlVisible As Boolean = False
    Dim sControlName As String = ""

    Try
      htmlhelp.InitHtmlHelp()
      'Get currently visible control name
      For Each ctlControl2 In pnlControls.Controls
        If ctlControl2.Visible Then
          sControlName = ctlControl2.Name
          bControlVisible = True
          Exit For
        End If
      Next

      If Not (bControlVisible) Then
        ' Folder case: the last node tag is matched against category words with case-insensitive
        ' InStr, which returns 0 when the word is absent. The first matching branch wins, so the
        ' order decides the topic for a tag that contains several words; a tag that matches none
        ' opens the page without an anchor.
        If InStr(m_sLastNodeTag, "Databases", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Database")
        ElseIf InStr(m_sLastNodeTag, "General", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#General")
        ElseIf InStr(m_sLastNodeTag, "Interface", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Interface")
        ElseIf InStr(m_sLastNodeTag, "Keyboard", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Keyboard")
        ElseIf InStr(m_sLastNodeTag, "About", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#About")
        ElseIf InStr(m_sLastNodeTag, "CA", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code Analyzer")
        ElseIf InStr(m_sLastNodeTag, "Code Explorer", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodeExplorer")
        ElseIf InStr(m_sLastNodeTag, "Code Highlighting", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code Highlighting")
        ElseIf InStr(m_sLastNodeTag, "Code View Assistant", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code View Assistant")
        ElseIf InStr(m_sLastNodeTag, "Coding Tools", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodingTools")
        ElseIf InStr(m_sLastNodeTag, "Commenting Tools", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CommentingTools")
        ElseIf InStr(m_sLastNodeTag, "Designer Analyzer", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Analyzer")
        ElseIf InStr(m_sLastNodeTag, "Designer Explorer", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Explorer")
        ElseIf InStr(m_sLastNodeTag, "Designer Tools", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#DesignerTools")
        ElseIf InStr(m_sLastNodeTag, "Exception", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#ExceptionHandling")
        ElseIf InStr(m_sLastNodeTag, "Find and Replace", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Find and Replace")
        ElseIf InStr(m_sLastNodeTag, "Property Tips", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#PropertyTips")
        ElseIf InStr(m_sLastNodeTag, "Spelling Checker", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#SpellingChecker")
        ElseIf InStr(m_sLastNodeTag, "Standards", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Standards")
        ElseIf InStr(m_sLastNodeTag, "TFS", CompareMethod.Text) > 0 Then
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#TFS")
        Else
          htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm")
        End If
        ' Exit Try jumps past the pane-based lookup to the line after End Try.
        Exit Try
      End If

      ' Pane case: CodeDB, Offline and Exception are tested on the node tag, and the other words
      ' on the visible control's name. Example: ctlPane_Tips_Delay1, with a tag naming neither
      ' CodeDB, Offline nor Exception, passes every earlier test and opens the PropertyTips topic.
      If InStr(m_sLastNodeTag, "CodeDB", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Database")
      ElseIf InStr(m_sLastNodeTag, "Offline", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Database")
      ElseIf InStr(sControlName, "General", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#General")
      ElseIf InStr(sControlName, "Interface", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Interface")
      ElseIf InStr(sControlName, "Keyboard", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Keyboard")
      ElseIf InStr(sControlName, "SolutionExplorer", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodeExplorer")
      ElseIf InStr(sControlName, "CodingTools", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CodingTools")
      ElseIf InStr(sControlName, "CommentingTools", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#CommentingTools")
      ElseIf InStr(sControlName, "DesignerTools", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#DesignerTools")
      ElseIf InStr(m_sLastNodeTag, "Exception", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#ExceptionHandling")
      ElseIf InStr(sControlName, "SP_", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#SpellingChecker")
      ElseIf InStr(sControlName, "DA_Settings", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Analyzer")
      ElseIf InStr(sControlName, "CH_", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code Highlighting")
      ElseIf InStr(sControlName, "CA_", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code Analyzer")
      ElseIf InStr(sControlName, "CVA_", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Code View Assistant")
      ElseIf InStr(sControlName, "DesignerExplorer", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Designer Explorer")
      ElseIf InStr(sControlName, "ExtendedFind", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Find and Replace")
      ElseIf InStr(sControlName, "Naming", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#Standards")
      ElseIf InStr(sControlName, "TFS_", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#TFS")
      ElseIf InStr(sControlName, "Tips", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#PropertyTips")
      ElseIf InStr(sControlName, "About", CompareMethod.Text) > 0 Then
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm#About")
      Else
        htmlhelp.htmlhelp.ShowTopic("htm/Configuring_ControlPanel.htm")
      End If

    Catch ex As Exception
      ExceptionMessage("Exception while looking for help.", ex)
    End Try

    htmlhelp = Nothing

  End Sub

  Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

    ' The hover timer is stopped before closing so that its Elapsed handler does not update a
    ' closing form; a failing Stop is ignored.
    If Not oTmrDelayedHint Is Nothing Then
      Try
        oTmrDelayedHint.Stop()
      Catch
      End Try
      oTmrDelayedHint = Nothing
    End If

    Try
      ' The position is saved on every close, OK or Cancel, and a failure here is swallowed so
      ' that the base class handling still runs.
      m_oFormRestore.SavePosition(Me)
    Catch
    End Try
    m_oFormRestore = Nothing

    Try
      MyBase.OnClosing(e)
    Catch
    End Try

  End Sub

  Private Sub txtSearch_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.Leave
    ' The search placeholder label reappears only when the box is left empty; txtSearch_Enter
    ' hides it again.
    If Len(txtSearch.Text) = 0 Then
      lblNodeSearch1.Visible = True
    End If
  End Sub

  Private Function MatchesSearch(ByVal sText As String, ByVal sSearch As String) As Boolean
    Try
      ' Like with '*' on both sides makes this a case-insensitive substring test, e.g. 'tip'
      ' matches 'Property Tips'. Characters that have a meaning to Like in the search text act as
      ' patterns, so '#' matches any digit, and an invalid pattern such as a lone '[' throws, in
      ' which case the Catch falls back to a plain Contains.
      Return sText.ToLower Like "*" & sSearch.ToLower & "*"
    Catch
      Return sText.ToLower.Contains(sSearch.ToLower)
    End Try
  End Function

  Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
    Dim oNode, oNode2, oTreeNode1, oTreeNode2 As TreeNode
    Dim oTreeView1 As TreeView
    Dim sFilter As String = ""

    Try
      ' The search tree is rebuilt from the selector's tree on every text change.
      sFilter = txtSearch.Text

      If Trim(sFilter).Length > 0 Then
        oTreeView1 = ctlOptionsSelector1.TreeV
        tvwSearch.Nodes.Clear()

        ' Only two levels are examined. A matching top-level node is cloned with all its children.
        ' A non-matching folder is copied without children, added only when at least one direct
        ' child matches, and given copies of just the matching children. Example: filter 'delay'
        ' against a folder 'Tips' with children 'Delay' and 'Status' gives 'Tips' holding only
        ' 'Delay'.
        For Each oNode In oTreeView1.Nodes
          If MatchesSearch(oNode.Text, sFilter) Then
            oNode2 = oNode.Clone
            tvwSearch.Nodes.Add(oNode2)

          ElseIf (oNode.GetNodeCount(True) > 0) Then
            oNode2 = New TreeNode
            With oNode2
              .NodeFont = oNode.NodeFont
              .Text = oNode.Text
              .Tag = oNode.Tag
            End With
            For Each oTreeNode1 In oNode.Nodes
              If MatchesSearch(oTreeNode1.Text, sFilter) Then
                ' The folder copy is added to the tree on its first matching child; later matches
                ' only append children to it.
                If tvwSearch.Nodes.Contains(oNode2) Then
                  oTreeNode2 = New TreeNode
                  oTreeNode2.NodeFont = oTreeNode1.NodeFont
                  oTreeNode2.Text = oTreeNode1.Text
                  oTreeNode2.Tag = oTreeNode1.Tag
                  oNode2.Nodes.Add(oTreeNode2)
                Else
                  tvwSearch.Nodes.Add(oNode2)
                  oTreeNode2 = New TreeNode
                  oTreeNode2.NodeFont = oTreeNode1.NodeFont
                  oTreeNode2.Text = oTreeNode1.Text
                  oTreeNode2.Tag = oTreeNode1.Tag
                  oNode2.Nodes.Add(oTreeNode2)
                End If
              End If
            Next
          End If
        Next

        tvwSearch.ExpandAll()

        ' The first result is selected, the selector tree is moved to the same tag, and
        ' NodeSelected is called with the selector's node so that the matching pane or the folder
        ' message is shown.
        If tvwSearch.GetNodeCount(True) > 0 Then
          Label1.Text = "Please select a more specific category."
          tvwSearch.SelectedNode = tvwSearch.Nodes.Item(0)
          ctlOptionsSelector1.MakeSelectedNode(tvwSearch.Nodes.Item(0).Tag)
          ctlOptionsSelector_NodeSelected(ctlOptionsSelector1.TreeV.SelectedNode)
          tvwSearch.Nodes.Item(0).EnsureVisible()
        Else
          ' With no result the pane area is hidden and m_sLastNodeTag is cleared, so that
          ' NodeSelected's same-tag check does not skip the next selection.
          pnlControls.Visible = False
          Label1.Text = ""
          m_sLastNodeTag = ""
        End If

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
          ' Showing the selector's current node again restores the pane it had selected; if that
          ' pane is already shown, the same-tag check makes this call do nothing.
          ctlOptionsSelector_NodeSelected(ctlOptionsSelector1.TreeV.SelectedNode)
      End If

    Catch ex As Exception
       ExceptionMessage("Exception while searching categories.", ex)
    End Try

    'Control shape 3 is the global shape and should be drawn below all others.
    ctlShape1.SendToBack()
    ctlShape2.SendToBack()
    ctlShape3.SendToBack()

  End Sub

  Private Sub tvwSearch_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwSearch.AfterSelect
  Dim oSelTv As TreeNode
    Try
      oSelTv = tvwSearch.SelectedNode

      ' A leaf node bolds its parent folder; a folder node, whose tag starts with '#', bolds
      ' itself and is expanded. In both cases the previously bolded folder, if different, goes
      ' back to oFont_Normal, so the bold mark moves with the selection.
      If Not (CStr(oSelTv.Tag).StartsWith("#")) Then
        If Not m_LastFolderSelectedNode Is Nothing Then
          If Not m_LastFolderSelectedNode Is oSelTv.Parent Then
            m_LastFolderSelectedNode.NodeFont = oFont_Normal
            m_LastFolderSelectedNode = oSelTv.Parent
          End If
        Else
          m_LastFolderSelectedNode = oSelTv.Parent
        End If
        m_LastFolderSelectedNode.NodeFont = oFont_Bold
        lblExplanation.Text = oSelTv.Parent.Text & " - " & oSelTv.Text
        lblHint.Text = "'" & oSelTv.Text & "' options pane."
      Else
        If Not m_LastFolderSelectedNode Is Nothing Then
          If Not m_LastFolderSelectedNode Is oSelTv Then
            m_LastFolderSelectedNode.NodeFont = oFont_Normal
            m_LastFolderSelectedNode = oSelTv
          End If
        Else
          m_LastFolderSelectedNode = oSelTv
        End If
        If Not oSelTv.IsExpanded Then
          oSelTv.Expand()
        End If
        oSelTv.NodeFont = oFont_Bold
        lblExplanation.Text = oSelTv.Text
        lblHint.Text = "Please select a more specific option category."
      End If
      ' Mirrors the selection into the hidden selector tree and shows its pane, keeping both trees
      ' on the same tag.
      ctlOptionsSelector1.MakeSelectedNode(oSelTv.Tag)
      ctlOptionsSelector_NodeSelected(ctlOptionsSelector1.TreeV.SelectedNode)
    Catch ex As Exception
      ExceptionMessage("Exception after selecting a category.", ex)
    End Try

  End Sub

  Private Sub txtSearch_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.Enter
    lblHint.Text = sHinttxtSearch
    lblNodeSearch1.Visible = False
    ' Everything is selected only when nothing is selected yet, so a selection that the user has
    ' already made is kept.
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

  Private Sub ctlAll_ShowHint(ByVal HintMsg As String) Handles CtlPane_CodingTools_AutoText1.ShowHint, CtlPane_General_Offline1.ShowHint, CtlPane_Interface_Messages1.ShowHint, CtlPane_General_ID1.ShowHint, CtlPane_SP_Languages1.ShowHint, CtlPane_SP_Paths1.ShowHint, CtlPane_SP_Settings1.ShowHint, CtlPane_General_CodeDB1.ShowHint, CtlPane_About_FV1.ShowHint, CtlPane_CommentingTools_StandardComments1.ShowHint, CtlPane_About_LD1.ShowHint, CtlPane_Interface_Toolbar1.ShowHint, CtlPane_General_ErrorReporting1.ShowHint, CtlPane_DesignerTools_NewControl1.ShowHint, CtlPane_CommentingTools_XMLComments1.ShowHint, ctlPane_DA_Settings1.ShowHint, CtlPane_CodingTools_StandardParameters1.ShowHint, ctlPane_CodingTools_AutoBrackets1.ShowHint, ctlPane_ExceptionH_Settings1.ShowHint, ctlPane_Tips_Delay1.ShowHint, ctlPane_Tips_Status1.ShowHint, ctlPane_Tips_Properties1.ShowHint, ctlPane_Interface_ToolWindowRestore1.ShowHint, ctlPane_TFS_Lockup1.ShowHint, ctlPane_Naming_Standards1.ShowHint, ctlPane_Interface_DialogPos1.ShowHint, ctlPane_CA_Settings1.ShowHint, ctlPane_CH_TypeName1.ShowHint, ctlPane_CH_Results1.ShowHint, ctlPane_ExtendedFind_Color1.ShowHint, ctlPane_DesignerExplorer_Settings1.ShowHint, CtlPane_General_Update1.ShowHint
    ' The pane hint is written straight into lblHint; a pending hover timer can still overwrite it
    ' when it elapses.
    lblHint.Text = HintMsg
  End Sub

  Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)

    Try
      ' The base call raises Activated; any error it throws is ignored so that the re-sync below
      ' still runs.
      MyBase.OnActivated(e)
    Catch

    End Try

    ' Without a filter each activation reruns it, which re-syncs the pane; with one, the search
    ' tree's own selection is applied again, so the chosen pane stays. The handlers do not use
    ' their arguments, so Nothing is passed.
    If Trim(txtSearch.Text).Length > 0 Then
      If Not tvwSearch.SelectedNode Is Nothing Then tvwSearch_AfterSelect(Nothing, Nothing)
    Else
      Me.txtSearch_TextChanged(Nothing, Nothing)
    End If

  End Sub

  Private Sub ctlOptionsSelector1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOptionsSelector1.Enter
    lblHint.Text = sHintctlOptionsSelector1
  End Sub

  Private Sub CtlPane_General_CodeDB1_RestartInfoChanged(ByVal NeedRestart As Boolean) Handles CtlPane_General_CodeDB1.RestartInfoChanged
    ' Only the CodeDB pane's restart notifications reach the counter in this form.
    TestCounter(NeedRestart)
  End Sub

  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    On Error Resume Next

    ' MyBase.OnLoad raises Load, so FOptions_Load has restored the window position before the
    ' fonts and hints are set up here.
    MyBase.OnLoad(e)

    SetControlFont(tvwSearch, g_dteMain)
    SetControlFont(txtSearch, g_dteMain)
    SetControlFont(lblNodeSearch1, g_dteMain)

    SetHintVariables()
    ' (-1, -1) makes ShowDescription return True. Because sDelayedHint is still Nothing and so
    ' differs from the empty hint, the timer starts, and 500 ms later the default 'Select or move
    ' your mouse...' text appears.
    ClearDescription(-1, -1)

  End Sub

  Private Sub lblNodeSearch1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNodeSearch1.Click
      txtSearch.Focus()
  End Sub

#Region "Instructions messages variables, subs and functions"

  'Instructions messages to be shown when cursor mouse enters hover of the control
  Private WithEvents oTmrDelayedHint As Timers.Timer
  Private sDelayedHint As String
  Private sHinttxtSearch As String
  Private sHinttvwSearch As String
  Private sHintcmdOK As String
  Private sHintcmdCancel As String
  Private sHintcmdHelp As String
  Private sHintctlOptionsSelector1 As String

  Private Sub SetHintVariables()

    sHinttxtSearch = "Enter here the string to filter the option categories on. Completely clear this text box in order to have all option categories displayed in the tree."
    sHinttvwSearch = "Use this tree to edit and configure CodeSMART's functionality and appearance."
    sHintcmdOK = "Click to save changes and close this dialog."
    sHintcmdCancel = "Click to cancel changes and close this dialog."
    sHintcmdHelp = "Click to open this subsystem's online documentation."
    sHintctlOptionsSelector1 = "Use this tree to edit and configure CodeSMART's functionality and appearance."

  End Sub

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

  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
    SetDelayedHint(X, Y, "")
  End Sub

  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

    ' Repeated MouseMove events at the same coordinates with the same hint do not restart the delay.
    If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
      ' Or does not short-circuit, so ShowDescription runs on every call and keeps its remembered
      ' position current. The timer restarts only when the hint text differs from the pending one:
      ' moving from cmdOK onto cmdHelp restarts it, while moving within cmdOK does not.
      If Not String.Equals(sHint, sDelayedHint) Then
        sDelayedHint = sHint
        ' The timer is created on first use. SynchronizingObject = Me marshals Elapsed onto the
        ' form's thread so that the handler can set lblHint, and the 500 ms Interval is the hover
        ' delay.
        If oTmrDelayedHint Is Nothing Then
          oTmrDelayedHint = New Timers.Timer
          oTmrDelayedHint.Interval = 500
          oTmrDelayedHint.SynchronizingObject = Me
        End If
        ' Stop then Start restarts the full wait, so the label changes 500 ms after the last
        ' change of hint; quickly crossing several controls shows only the last one's text.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
      End If
    End If

  End Sub

  Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

    On Error Resume Next

    ' Stopping here makes the auto-resetting timer fire once per Start.
    oTmrDelayedHint.Stop()

    ' An empty hint, such as ClearDescription sets when the pointer is over the form itself, shows
    ' the default instruction text.
    If sDelayedHint.Length > 0 Then
      lblHint.Text = sDelayedHint
    Else
      lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
    End If

  End Sub

  Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
    ' Static locals keep the last coordinates between calls and start at 0, so a first call at (0,
    ' 0) returns False.
    Static iLastX As Integer
    Static iLastY As Integer

    'Use 'True' in order to show or 'False' to cancel the description

    If (X = -1) And (Y = -1) Then
      ' (-1, -1) forces True without updating the remembered position.
      ShowDescription = True
    ElseIf (iLastX = X) And (iLastY = Y) Then
      ShowDescription = False
    Else
      ' Example: (10, 20) returns True and is stored, a second (10, 20) returns False, and (11,
      ' 20) returns True again.
      iLastX = X
      iLastY = Y
      ShowDescription = True
    End If

  End Function

#End Region

  Private Sub FOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    ' Restores the saved window position as soon as the form loads; OnClosing saves it back.
    m_oFormRestore = New FormRestore(g_oAppSettings_HKCU, g_dteMain)
    m_oFormRestore.GetPosition(Me)
  End Sub

  Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    ' Moving over the form's background sets an empty hint, which after the delay shows the
    ' default instruction text.
    ClearDescription(e.X, e.Y)
  End Sub

  Private Sub ctlOptionsSelector1_ShowHint(ByVal HintMsg As String) Handles ctlOptionsSelector1.ShowHint
    lblHint.Text = HintMsg
  End Sub

  Private Sub ctlPane_CA_Settings1_ShowCAOptions() Handles ctlPane_CA_Settings1.ShowCAOptions
    ' Relays the Code Analyzer pane's request to whatever handles this form's ShowCAOptions event.
    RaiseEvent ShowCAOptions()
  End Sub

  Private Sub ctlPane_Interface_Font1_ShowHint(ByVal HintMsg As String) Handles ctlPane_Interface_Font1.ShowHint
    lblHint.Text = HintMsg
  End Sub
End Class
