' Builds and maintains the context menus of a code explorer tool window inside the IDE, using the
' EnvDTE automation model and Office CommandBars. UISetup_AddCommands registers named commands
' first, and then UISetup_AddCommandbars fills four popup bars with buttons bound to those names.
' The command-name strings link registration, buttons and the show-time checks, so each one must
' match in every place it appears. ShowEmptyAreaPopup and ShowNaviPanePopup set the enabled and
' visible state of items just before each popup opens, using either live IDE command state or
' flags passed by the caller. Buttons added to the IDE's own Solution and Solution Folder menus
' are kept in fields so that Shutdown can delete them later.
Option Strict On
Option Explicit On
#Const CODESMART_2008 = True


Imports EnvDTE
Imports Microsoft.Office.Core

Imports SyvoRix.CodeSMART2008_2K3.Globals


Friend Class CbrsSolutionExplorer

  ''' <summary>
  ''' IDE automation root and add-in instance from the constructor; every method passes both to the
  ''' helper calls and command lookups.
  ''' </summary>
  Private m_dteMain As EnvDTE.DTE
  Private m_addInMain As EnvDTE.AddIn

  ''' <summary>
  ''' Names of the add-in's popup bars, looked up through CmbUtils.GetCommandbar; if a bar under a
  ''' given name is not found, the method using it exits without adding anything.
  ''' </summary>
  Private Const CMB_CodeExplorerTree As String = "Code Explorer - by CodeSMART"
  Private Const CMB_CodeExplorerArea As String = "Code Explorer Area - by CodeSMART"
  Private Const CMB_NaviPanes As String = "Code Explorer Lower Panes - by CodeSMART"

  Private Const CMB_FileMultiSelection As String = "Code Explorer File MultiSelection - by CodeSMART"

  ''' <summary>
  ''' Controls placed on the IDE's built-in "Solution" bar and its "Add" popup. AddToSolutionCmdbar
  ''' fills them and RemoveFromSolutionCmdbar deletes them, so they must stay set for as long as the
  ''' buttons exist.
  ''' </summary>
  Private cbSolution As CommandBar
  Private cbcRename As CommandBarButton
  Private cbcUnhideFolders As CommandBarButton
  Private cbpAdd As CommandBarPopup
  Private cbcAddNewItem As CommandBarButton
  Private cbcAddExistingItem As CommandBarButton
  Private cbcAddNewSolutionFolder As CommandBarButton
  ''' <summary>
  ''' Event sources handed to InitCommandBarButtonEx together with their buttons, one for each added
  ''' IDE-menu button.
  ''' </summary>
  Private WithEvents cbeUnhideFolders As EnvDTE.CommandBarEvents
  Private WithEvents cbeAddExistingItem As EnvDTE.CommandBarEvents
  Private WithEvents cbeAddNewItem As EnvDTE.CommandBarEvents
  Private WithEvents cbeAddNewSolutionFolder As EnvDTE.CommandBarEvents
  Private WithEvents cbeRename As EnvDTE.CommandBarEvents

  ''' <summary>
  ''' Same role as the Solution fields above, but for the "Solution Folder" bar; these are only used
  ''' when CODESMART_2008 is defined.
  ''' </summary>
  Private cbSolutionFolder As CommandBar
  Private cbpAdd2 As CommandBarPopup
  Private cbcAddNewSolutionFolder2 As CommandBarButton
  Private WithEvents cbeAddNewSolutionFolder2 As EnvDTE.CommandBarEvents

  Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

  ''' <summary>
  ''' Only stores the two IDE objects; no UI is touched until the UISetup methods run.
  ''' </summary>
  Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn)
    MyBase.New()
    m_dteMain = DteObject
    m_addInMain = AddInObject
  End Sub

  ''' <summary>
  ''' Each name registered here is the same string passed to AddButton by the Create...Commandbars
  ''' methods and compared in ShowNaviPanePopup. Renaming a command means changing it in all of
  ''' those places.
  ''' </summary>
  Public Sub UISetup_AddCommands()

    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_GotoStart", "Go To &Start Point", "Go the code element's start point", EResImage.eciGoToCodeStartPoint)
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_GotoEnd", "Go To &End Point", "Go the code element's end point", EResImage.eciGoToCodeEndPoint)
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_GotoDeclaration", "Go To &Declaration", "Go the code element's declaration")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_GotoImplementation", "Go To &Implementation", "Go the code element's implementation")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_SelectInCode", "Se&lect In Code", "Select the code element's code")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_BuildCodeFlowNodes", "Build 'Code &Flow' nodes", "Build 'Code Flow' nodes for the current method")

    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_InsertClass", "Insert Simple &Class...", "Insert simple class", EResImage.eciInsertClass)
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_InsertAttributeClass", "Insert Custom &Attribute Class...", "Insert custom attribute class")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_InsertExceptionClass", "Insert Custom &Exception Class...", "Insert custom exception class", EResImage.eciInsertCustomExceptionClass)

    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_ImplementInterface", "Implement &Interface...", "Implement interface", EResImage.eciImplementInterface)
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_ImplementObjectConstruction", "Implement Object &Construction and Destruction...", "Implement object construction and destruction")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_ImplementCommonOps", "Implement Common Object &Operations...", "Implement common object operations")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_ImplementMemberOverride", "Implement Member O&verride...", "Implement member override")

    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_InsertProperty", "Add New &Property...", "Insert property", EResImage.eciNewProp)
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_InsertMethod", "Add New &Method...", "Insert method", EResImage.eciNewMeth)
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_Cut", "Cu&t", "Cut the code element's code")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_Copy", "C&opy", "Copy the code element's code", EResImage.eciCopyToClipboard)
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_Delete", "&Delete", "Delete the code element's code", EResImage.eciDelete)
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_AddToWorkbench", "Add to &Workbench", "Add to workbench")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_Refresh", "&Refresh", "&Refresh", EResImage.eciRefresh)

    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_OpenFiles", "&Open", "Open selected files", EResImage.eciOpenItem)
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_ExcludeFiles", "&Exclude From Project", "Exclude selected files from their containing projects")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_DeleteFiles", "&Remove", "Remove selected files", EResImage.eciDelete)

    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_RebuildAll", "&Rebuild All", "Rebuild All")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_CloseSolution", "&Close Solution", "Close Solution")

    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_ViewCode", "&View Code", "View the item's code", EResImage.eciViewCode)
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_SelectInTree", "Select &Node in Code Explorer", "Go to correspondent node in Code Explorer")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_MarkNode", "&Mark Node", "Marks the selected node")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_UnmarkNode", "&Unmark Node", "Unmarks the selected node")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_DeleteNavi", "&Delete", "Delete the selected node", EResImage.eciDelete)
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_ClearNavi", "&Clear Pane", "Delete All Nodes")
    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_AddToWorkbenchNavi", "Add To &Workbench", "Adds the selected node to Workbench", EResImage.eciWorkbench)

    CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_AddToWorkbenchCW", "&Add Code Element to Workbench", "Adds the current code element to Workbench", EResImage.eciWorkbench)

  End Sub

  ''' <summary>
  ''' Each builder exits on its own when its bar is missing, so one absent bar does not stop the
  ''' others from being filled.
  ''' </summary>
  Public Sub UISetup_AddCommandbars()
    CreateSpecificCommandbars()
    CreateEmptySpaceCommandbars()
    CreateLowerPanesCommandbars()
    CreateFileMultiSelectionCommandbars()
  End Sub

  ''' <summary>
  ''' Context menu for a multi-file selection; its three commands are also re-added by
  ''' CodeSMART2007Beta2Update.
  ''' </summary>
  Private Sub CreateFileMultiSelectionCommandbars()
    Dim cbCodeExp As CommandBar
    cbCodeExp = CmbUtils.GetCommandbar(m_dteMain, CMB_FileMultiSelection)
    If (cbCodeExp Is Nothing) Then Exit Sub

    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_OpenFiles", "&Open", "Open selected files", EResImage.eciOpenItem)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_ExcludeFiles", "&Exclude From Project", "Exclude selected files from their containing projects", , , True)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_DeleteFiles", "&Remove", "Remove selected files", EResImage.eciDelete, , True)
  End Sub

  ''' <summary>
  ''' Context menu for nodes in the code explorer tree; each button reuses the name, caption and
  ''' image given in UISetup_AddCommands.
  ''' </summary>
  Private Sub CreateSpecificCommandbars()
    Dim cbCodeExp As CommandBar
    cbCodeExp = CmbUtils.GetCommandbar(m_dteMain, CMB_CodeExplorerTree)
    If (cbCodeExp Is Nothing) Then Exit Sub

    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_GotoStart", "Go To &Start Point", "Go the code element's start point", EResImage.eciGoToCodeStartPoint)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_GotoEnd", "Go To &End Point", "Go the code element's end point", EResImage.eciGoToCodeEndPoint)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_GotoDeclaration", "Go To &Declaration", "Go the code element's declaration", , , True)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_GotoImplementation", "Go To &Implementation", "Go the code element's implementation", , , True)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_SelectInCode", "Se&lect In Code", "Select the code element's code", , , True)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_BuildCodeFlowNodes", "Build 'Code &Flow' nodes", "Build 'Code Flow' nodes for the current method", , , True)

    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_InsertClass", "Insert Simple &Class...", "Insert simple class", EResImage.eciInsertClass, , True)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_InsertAttributeClass", "Insert Custom &Attribute Class...", "Insert custom attribute class")
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_InsertExceptionClass", "Insert Custom &Exception Class...", "Insert custom exception class", EResImage.eciInsertCustomExceptionClass)

    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_ImplementInterface", "Implement &Interface...", "Implement interface", EResImage.eciImplementInterface, , True)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_ImplementObjectConstruction", "Implement Object &Construction and Destruction...", "Implement object construction and destruction")
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_ImplementCommonOps", "Implement Common Object &Operations...", "Implement common object operations")
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_ImplementMemberOverride", "Implement Member O&verride...", "Implement member override")

    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_InsertProperty", "Add New &Property...", "Insert property", EResImage.eciNewProp, , True)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_InsertMethod", "Add New &Method...", "Insert method", EResImage.eciNewMeth)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_Cut", "Cu&t", "Cut the code element's code", , , True)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_Copy", "C&opy", "Copy the code element's code", EResImage.eciCopyToClipboard)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_Delete", "&Delete", "Delete the code element's code", EResImage.eciDelete)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_AddToWorkbench", "Add to &Workbench", "Add to workbench", , , True)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_Refresh", "&Refresh", "&Refresh", EResImage.eciRefresh, , True)
  End Sub

  ''' <summary>
  ''' Context menu of the lower panes; ShowNaviPanePopup later shows, hides and enables these items
  ''' per node.
  ''' </summary>
  Private Sub CreateLowerPanesCommandbars()
    Dim cbCodeExp As CommandBar
    cbCodeExp = CmbUtils.GetCommandbar(m_dteMain, CMB_NaviPanes)
    If (cbCodeExp Is Nothing) Then Exit Sub

    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_ViewCode", "&View Code", "View the item's code", EResImage.eciViewCode)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_SelectInTree", "Select &Node in Code Explorer", "Go to correspondent node in Code Explorer")
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_MarkNode", "&Mark Node", "Marks the selected node", , , True)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_UnmarkNode", "&Unmark Node", "Unmarks the selected node")
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_DeleteNavi", "&Delete", "Delete the selected node", EResImage.eciDelete, , True)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_ClearNavi", "&Clear Pane", "Delete All Nodes")
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_AddToWorkbenchNavi", "Add To &Workbench", "Adds the selected node to Workbench", EResImage.eciWorkbench, , True)
  End Sub

  ''' <summary>
  ''' Rebuilds the empty-area menu from scratch on every call. The result is Rebuild All, then
  ''' copies of File-menu entries, then Close Solution.
  ''' </summary>
  Private Sub CreateEmptySpaceCommandbars()
    Dim cbCodeExp As CommandBar
    cbCodeExp = CmbUtils.GetCommandbar(m_dteMain, CMB_CodeExplorerArea)
    If (cbCodeExp Is Nothing) Then Exit Sub

    ' Existing controls are deleted from the last index down to 1, so the index being deleted is
    ' always still valid. With 3 controls it deletes items 3, 2 and then 1. An error stops the
    ' clearing and is swallowed, which leaves any remaining controls in place.
    Try
      Dim nCount As Integer = 0
      nCount = cbCodeExp.Controls.Count
      Do While (nCount >= 1)
        cbCodeExp.Controls.Item(nCount).Delete()
        nCount -= 1
      Loop
    Catch
    End Try

    ' This order decides the layout: LoadRecentPopups appends its copies after Rebuild All and
    ' before Close Solution.
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_RebuildAll", "&Rebuild All", "Rebuild All")
    LoadRecentPopups(cbCodeExp)
    CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_CloseSolution", "&Close Solution", "Close Solution", , , True)
  End Sub

  ''' <summary>
  ''' Copies the IDE File menu's New, Open, Recent Files and Recent Projects entries onto cbParent,
  ''' skipping any kind that the bar already contains.
  ''' </summary>
  Private Sub LoadRecentPopups(ByVal cbParent As CommandBar)
    Dim cbpFile As CommandBarPopup = Nothing
    Dim cbpRecentFiles As CommandBarPopup = Nothing
    Dim cbpRecentProjects As CommandBarPopup = Nothing
    Dim cbpNew As CommandBarPopup = Nothing
    Dim cbpOpen As CommandBarPopup = Nothing
    Dim bRecentFiles As Boolean = False
    Dim bRecentProjects As Boolean = False
    Dim bNew As Boolean = False
    Dim bOpen As Boolean = False

    Dim cb As CommandBar
    Dim cbpMenu As CommandBarPopup
    Dim cbcControl As CommandBarControl

    ' Detects entries already on the bar by accName prefix. Once a flag becomes true it stays
    ' true, so a later control cannot reset it. Copied fallback buttons also start with "New " or
    ' "Open ", so a later run still counts them as present.
    For Each cbcControl In cbParent.Controls
      If Not bRecentFiles Then bRecentFiles = cbcControl.accName.StartsWith("Recent Files")
      If Not bRecentProjects Then bRecentProjects = cbcControl.accName.StartsWith("Recent Projects")
      If Not bNew Then bNew = cbcControl.accName.StartsWith("New")
      If Not bOpen Then bOpen = cbcControl.accName.StartsWith("Open")
    Next cbcControl
    ' If all four kinds are already present, nothing is copied and the File menu is never
    ' searched.
    If bRecentFiles And bRecentProjects And bNew And bOpen Then Exit Sub

    Try
      ' The File popup is found by its accName in the IDE's "MenuBar". Any lookup failure is
      ' swallowed, and the Nothing check below then ends the method.
      cb = CType(m_dteMain.CommandBars, CommandBars).Item("MenuBar")
      For Each cbcControl In cb.Controls
        If cbcControl.accName = "File" Then
          cbpFile = CType(cbcControl, CommandBarPopup)
          Exit For
        End If
      Next cbcControl
    Catch
    End Try
    If cbpFile Is Nothing Then Exit Sub

    ' Only popup controls are examined here, matched by exact accName. A kind that is already
    ' present is skipped, so its popup variable stays Nothing.
    For Each cbcControl In cbpFile.Controls
      If cbcControl.Type = MsoControlType.msoControlPopup Then
        cbpMenu = CType(cbcControl, CommandBarPopup)
        If Not bRecentFiles AndAlso cbpMenu.accName.Equals("Recent Files") Then
          cbpRecentFiles = cbpMenu
        ElseIf Not bRecentProjects AndAlso cbpMenu.accName.Equals("Recent Projects") Then
          cbpRecentProjects = cbpMenu
        ElseIf Not bNew AndAlso cbpMenu.accName.Equals("New") Then
          cbpNew = cbpMenu
          ' A New popup with no children is treated as not found, so the fallback below copies
          ' individual "New ..." buttons instead.
          If cbpNew.Controls.Count = 0 Then cbpNew = Nothing
        ElseIf Not bOpen AndAlso cbpMenu.accName.Equals("Open") Then
          cbpOpen = cbpMenu
          If cbpOpen.Controls.Count = 0 Then cbpOpen = Nothing
        End If
      End If
    Next cbcControl

    ' Records whether a group start has already been placed among the New/Open copies, so only the
    ' first copied entry opens a group.
    Dim bFirstRefell As Boolean = False
    If Not bNew Then
      If Not cbpNew Is Nothing Then
        Try
          Dim cbcButton As CommandBarControl
          ' Copying the whole New popup keeps its submenu. BeginGroup starts a new group, and
          ' Enabled is forced true on the copy.
          cbcButton = cbpNew.Copy(cbParent)
          cbcButton.BeginGroup = True
          cbcButton.Enabled = True
          bFirstRefell = True
          cbcButton = Nothing
        Catch
        End Try
      Else
        Try
          bFirstRefell = False
          ' Fallback for when no usable New popup exists: each plain button on the File menu whose
          ' accName starts with "New " is copied. Each copy is tried separately, so one failing
          ' copy does not stop the rest.
          For Each cbcControl In cbpFile.Controls
            If (cbcControl.Type = MsoControlType.msoControlButton And cbcControl.accName.StartsWith("New ")) Then
              Try
                Dim cbcButton As CommandBarControl
                cbcButton = cbcControl.Copy(cbParent)
                ' Prefixes the caption with "New " when the copy's accName lacks it; for example,
                ' a caption "Project..." becomes "New Project...".
                If Not cbcButton.accName.StartsWith("New ") Then cbcButton.Caption = "New " & cbcButton.Caption
                ' Only the first copied button gets BeginGroup, so a run of three New buttons
                ' shows a single group start.
                If Not bFirstRefell Then
                  cbcButton.BeginGroup = True
                  bFirstRefell = True
                End If
                cbcButton = Nothing
              Catch
              End Try
            End If
          Next cbcControl
        Catch ex As Exception
        End Try
      End If
    End If
    If Not bOpen Then
      If Not cbpOpen Is Nothing Then
        Try
          Dim cbcButton As CommandBarControl
          ' The Open popup copy starts a group only when no New entry has already done so.
          cbcButton = cbpOpen.Copy(cbParent)
          If Not bFirstRefell Then
            cbcButton.BeginGroup = True
          End If
          cbcButton.Enabled = True
          cbcButton = Nothing
        Catch
        End Try
      Else
        Try
          ' The flag is cleared before the Open fallback loop, so the first copied "Open ..."
          ' button always starts its own group, even after New copies.
          bFirstRefell = False
          For Each cbcControl In cbpFile.Controls
            If (cbcControl.Type = MsoControlType.msoControlButton And cbcControl.accName.StartsWith("Open ")) Then
              Try
                Dim cbcButton As CommandBarControl
                cbcButton = cbcControl.Copy(cbParent)
                If Not cbcButton.accName.StartsWith("Open ") Then cbcButton.Caption = "Open " & cbcButton.Caption
                If Not bFirstRefell Then
                  cbcButton.BeginGroup = True
                  bFirstRefell = True
                End If
                cbcButton = Nothing
              Catch
              End Try
            End If
          Next cbcControl
        Catch ex As Exception
        End Try
      End If
    End If

    ' The Recent entries form their own group. Recent Files starts it, and Recent Projects starts
    ' one only when Recent Files was not copied.
    bFirstRefell = False
    If Not bRecentFiles AndAlso Not cbpRecentFiles Is Nothing Then
      Try
        Dim cbcButton As CommandBarControl
        cbcButton = cbpRecentFiles.Copy(cbParent)
        cbcButton.BeginGroup = True
        bFirstRefell = True
        cbcButton = Nothing
      Catch ex As Exception
      End Try
    End If
    If Not bRecentProjects AndAlso Not cbpRecentProjects Is Nothing Then
      Try
        Dim cbcButton As CommandBarControl
        cbcButton = cbpRecentProjects.Copy(cbParent)
        If Not bFirstRefell Then cbcButton.BeginGroup = True
        cbcButton = Nothing
      Catch ex As Exception
      End Try
    End If

  End Sub

  Public Sub Create()
  End Sub

  ''' <summary>
  ''' Deletes the buttons placed on the IDE's menus and, through the True argument, drops the stored
  ''' bar and popup references. The Solution Folder part is compiled only when CODESMART_2008 is
  ''' defined, which the #Const at the top sets.
  ''' </summary>
  Public Sub Shutdown()
#If CODESMART_2008 Then
    RemoveFromSolutionFolderCmdbar(True)
#End If
    RemoveFromSolutionCmdbar(True)
  End Sub

  Private Sub AddToSolutionFolderCmdbar()
#If CODESMART_2008 Then
    Try
      ' A missing "Solution Folder" bar raises an error here that is swallowed; the Nothing check
      ' below then skips the setup.
      cbSolutionFolder = CType(m_dteMain.CommandBars, CommandBars).Item("Solution Folder")
    Catch
    End Try
    If (cbSolutionFolder Is Nothing) Then Exit Sub
    Try
      cbpAdd2 = CType(cbSolutionFolder.Controls.Item("Add"), CommandBarPopup)
    Catch
    End Try
    If (cbpAdd2 Is Nothing) Then Exit Sub
    ' Deletes any previously added button before creating it again, so repeated calls do not leave
    ' duplicates on the menu. The bar references are kept because no True argument is passed.
    RemoveFromSolutionFolderCmdbar()

    ' The position argument is the Add popup's index plus 1; for example, an Add popup at index 4
    ' gives 5.
    CbrButtonInitializer.InitCommandBarButtonEx(m_dteMain, m_addInMain, cbSolutionFolder, cbcAddNewSolutionFolder2, cbeAddNewSolutionFolder2, _
      "Add New Solution Fol&der", "Adds a new solution folder", EResImage.eciCodeLibraryFolder, , , , cbpAdd2.Index + 1)
    ' The tag "CodeExp" marks the button, and it starts hidden.
    cbcAddNewSolutionFolder2.Tag = "CodeExp"

    cbcAddNewSolutionFolder2.Visible = False
#End If
  End Sub

  Private Sub AddToSolutionCmdbar()
    Try
      ' Same lookup pattern as the Solution Folder version: bar first, then its "Add" popup, with
      ' a silent exit if either is missing.
      cbSolution = CType(m_dteMain.CommandBars, CommandBars).Item("Solution")
    Catch
    End Try
    If (cbSolution Is Nothing) Then Exit Sub
    Try
      cbpAdd = CType(cbSolution.Controls.Item("Add"), CommandBarPopup)
    Catch
    End Try
    If (cbpAdd Is Nothing) Then Exit Sub
    ' Clears earlier copies of these buttons first, so that calling this method again does not
    ' stack duplicates.
    RemoveFromSolutionCmdbar()

    CbrButtonInitializer.InitCommandBarButtonEx(m_dteMain, m_addInMain, cbSolution, cbcAddNewSolutionFolder, cbeAddNewSolutionFolder, _
      "Add New Solution Fol&der", "Adds a new solution folder", EResImage.eciCodeLibraryFolder, , , , cbpAdd.Index + 1)
    cbcAddNewSolutionFolder.Tag = "CodeExp"

    cbcAddNewSolutionFolder.Visible = False

    ' The position argument is taken after the folder button was added; with 10 controls on the
    ' bar it is 9.
    CbrButtonInitializer.InitCommandBarButtonEx(m_dteMain, m_addInMain, cbSolution, cbcRename, cbeRename, _
      "Rena&me", "Rename solution", , , , , cbSolution.Controls.Count - 1)
    cbcRename.Tag = "CodeExp"
    cbcRename.Visible = False

    ' New Item and Existing Item go into the Add popup, not onto the Solution bar itself. Like the
    ' other buttons here they are tagged "CodeExp" and hidden.
    CbrButtonInitializer.InitCommandBarButtonEx(m_dteMain, m_addInMain, cbpAdd, cbcAddNewItem, cbeAddNewItem, _
      "Ne&w Item...", "Adds a new item", EResImage.eciCodeLibraryFolder, , True)
    cbcAddNewItem.Tag = "CodeExp"

    cbcAddNewItem.Visible = False
    CbrButtonInitializer.InitCommandBarButtonEx(m_dteMain, m_addInMain, cbpAdd, cbcAddExistingItem, cbeAddExistingItem, _
      "Existin&g Item...", "Adds an existing item", EResImage.eciCodeLibraryFolder)
    cbcAddExistingItem.Tag = "CodeExp"

    cbcAddExistingItem.Visible = False
  End Sub

  ''' <summary>
  ''' On Error Resume Next lets each Delete be attempted even when an earlier one fails, for example
  ''' because the control is already gone. The button fields keep their references after Delete;
  ''' only the bar and popup fields are cleared, and only when DeleteCmdbarVariable is True.
  ''' </summary>
  Private Sub RemoveFromSolutionCmdbar(Optional ByVal DeleteCmdbarVariable As Boolean = False)
    On Error Resume Next
    If (Not (cbcAddNewSolutionFolder Is Nothing)) Then cbcAddNewSolutionFolder.Delete()
    If (Not (cbcRename Is Nothing)) Then cbcRename.Delete()
    If (Not (cbcUnhideFolders Is Nothing)) Then cbcUnhideFolders.Delete()
    If DeleteCmdbarVariable Then
      If (Not (cbSolution Is Nothing)) Then
        cbSolution = Nothing
      End If
    End If

    If (Not (cbcAddNewItem Is Nothing)) Then cbcAddNewItem.Delete()
    If (Not (cbcAddExistingItem Is Nothing)) Then cbcAddExistingItem.Delete()
    If DeleteCmdbarVariable Then
      If (Not (cbpAdd Is Nothing)) Then
        cbpAdd = Nothing
      End If
    End If
  End Sub

  ''' <summary>
  ''' Same pattern for the single Solution Folder button, under On Error Resume Next. The popup and
  ''' bar references are dropped only at shutdown.
  ''' </summary>
  Private Sub RemoveFromSolutionFolderCmdbar(Optional ByVal DeleteCmdbarVariable As Boolean = False)
    On Error Resume Next
    If (Not (cbcAddNewSolutionFolder2 Is Nothing)) Then cbcAddNewSolutionFolder2.Delete()
    If DeleteCmdbarVariable Then
      If (Not (cbpAdd2 Is Nothing)) Then cbpAdd2 = Nothing
      If (Not (cbSolutionFolder Is Nothing)) Then cbSolutionFolder = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Updates the empty-area items from live IDE command availability and then shows the popup.
  ''' </summary>
  Public Sub ShowEmptyAreaPopup()

    Dim cbCodeExp As CommandBar
    cbCodeExp = CmbUtils.GetCommandbar(m_dteMain, CMB_CodeExplorerArea)
    If (cbCodeExp Is Nothing) Then Exit Sub

    Dim cmdClose As EnvDTE.Command
    Dim cmdRebuild As EnvDTE.Command
    Dim cbcControl As CommandBarControl
    ' Commands are looked up by their IDE names with ID -1. IsAvailable reflects the current
    ' solution state, so Close Solution is disabled when that command is unavailable.
    cmdClose = m_dteMain.Commands.Item("File.CloseSolution", -1)
    cmdRebuild = m_dteMain.Commands.Item("Build.RebuildSolution", -1)
    For Each cbcControl In cbCodeExp.Controls
      ' Items are matched by exact caption, which must equal the captions given in
      ' CreateEmptySpaceCommandbars. The copied File-menu entries match neither caption and are
      ' left as they are.
      If (cbcControl.Caption.Equals("&Close Solution")) Then
        cbcControl.Enabled = cmdClose.IsAvailable
      ElseIf (cbcControl.Caption.Equals("&Rebuild All")) Then
        cbcControl.Enabled = cmdRebuild.IsAvailable
      End If
    Next cbcControl
    cbCodeExp.ShowPopup()
  End Sub

  ''' <summary>
  ''' Sets each item's visibility and enabled state from caller flags, then shows the popup. Items
  ''' are identified by command name rather than caption, because the Delete caption changes here.
  ''' </summary>
  Public Sub ShowNaviPanePopup(ByVal bIsNode As Boolean, ByVal Pane As Short, ByVal NodeType As Short, ByVal IsNodeMarked As Boolean, ByVal PaneNodes As Short)
    Dim cbCodeExp As CommandBar
    cbCodeExp = CmbUtils.GetCommandbar(m_dteMain, CMB_NaviPanes)
    If (cbCodeExp Is Nothing) Then Exit Sub
    Dim cbcControl As CommandBarControl
    Dim strItem As String
    For Each cbcControl In cbCodeExp.Controls
      strItem = CmbUtils.GetCommandNameFromControl(m_dteMain, m_addInMain, cbcControl)
      ' Worked case: bIsNode True, Pane 1, NodeType 0, not marked, PaneNodes 3. View Code, Select
      ' Node and Add To Workbench are shown, Delete is hidden because Pane is 1, Clear is enabled,
      ' Mark is enabled and Unmark is disabled.
      Select Case (strItem)
        Case "CodeExp_ViewCode"
          ' View Code shows only for a node whose NodeType is not 2, as Select In Tree below.
          cbcControl.Visible = (bIsNode And (NodeType <> 2))
        Case "CodeExp_SelectInTree"
          cbcControl.Visible = (bIsNode And (NodeType <> 2))
        Case "CodeExp_ClearNavi"
          ' Clear Pane is disabled whenever the pane reports zero nodes, even if the click was on
          ' a node.
          cbcControl.Enabled = (PaneNodes > 0)
        Case "CodeExp_DeleteNavi"
          ' Delete appears only for NodeType 0 or 2 outside pane 1. Its caption becomes "&Delete
          ' Project" for NodeType 2, and is reset to "&Delete" for any other type, so a caption
          ' from an earlier call does not persist.
          cbcControl.Visible = (bIsNode And (Pane <> 1) And (NodeType = 0 Or NodeType = 2))
          cbcControl.Enabled = (PaneNodes > 0)
          If (NodeType = 2) Then
            cbcControl.Caption = "&Delete Project"
          Else
            cbcControl.Caption = "&Delete"
          End If
        Case "CodeExp_MarkNode"
          ' Mark and Unmark are exclusive for a node; when bIsNode is False, both are disabled.
          cbcControl.Enabled = (bIsNode And (Not IsNodeMarked))
        Case "CodeExp_UnmarkNode"
          cbcControl.Enabled = (bIsNode And IsNodeMarked)
        Case "CodeExp_AddToWorkbenchNavi"
          ' Add To Workbench is shown only for NodeType 0, and is hidden in pane 2.
          cbcControl.Visible = (bIsNode And (NodeType = 0) And (Pane <> 2))
      End Select
    Next cbcControl
    cbCodeExp.ShowPopup()
  End Sub

  ''' <summary>
  ''' Registers the three multi-selection commands and adds their buttons to the multi-selection
  ''' bar, the same as UISetup_AddCommands plus CreateFileMultiSelectionCommandbars do for these
  ''' items. Every failure is swallowed.
  ''' </summary>
  Public Sub CodeSMART2007Beta2Update(ByVal cbMain As CommandBar)
    Try

      CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_OpenFiles", "&Open", "Open selected files", EResImage.eciOpenItem)
      CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_ExcludeFiles", "&Exclude From Project", "Exclude selected files from their containing projects")
      CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeExp_DeleteFiles", "&Remove", "Remove selected files", EResImage.eciDelete)

      Dim cbCodeExp As CommandBar
      cbCodeExp = CmbUtils.GetCommandbar(m_dteMain, CMB_FileMultiSelection)
      ' If the multi-selection bar is missing, the commands stay registered but no buttons are
      ' added.
      If (cbCodeExp Is Nothing) Then Exit Sub
      CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_OpenFiles", "&Open", "Open selected files", EResImage.eciOpenItem)
      CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_ExcludeFiles", "&Exclude From Project", "Exclude selected files from their containing projects", , , True)
      CmbUtils.AddButton(m_dteMain, m_addInMain, cbCodeExp, "CodeExp_DeleteFiles", "&Remove", "Remove selected files", EResImage.eciDelete, , True)
    Catch ex As Exception
    End Try
  End Sub

End Class 'CbrsSolutionExplorer
