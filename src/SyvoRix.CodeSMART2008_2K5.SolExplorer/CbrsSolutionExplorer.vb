' Registers the Code Explorer's named commands with the IDE through the DTE automation model,
' builds the popup command bars that use them, and shows those bars as context menus. The IDE and
' add-in objects given to the constructor are passed to every helper. UISetup_AddCommands
' registers the command names that the builders called by UISetup_AddCommandbars bind buttons to,
' and each builder works on one bar fetched by a name constant. Create and Shutdown separately add
' and remove hidden buttons on the IDE's own Solution and Solution Folder context menus, keeping
' the bars, popups and buttons in fields between the two calls. The Show methods set each button's
' Visible, Enabled or caption from the current state and then pop the bar up.
Option Strict Off
Option Explicit On

Imports EnvDTE
Imports Microsoft.VisualStudio.CommandBars

Imports AxCsSolExplorerNet.AxtIop
Imports AxCsSupportNet.AxtIop
Imports SyvoRix.CodeSMART2008_2K5.Globals


Partial Friend Class CbrsSolutionExplorer

#Region " VARIABLES "

    ''' <summary>
    ''' Win32 OutputDebugStringA, which sends an ANSI string to an attached debugger's output;
    ''' VBByRefStr marshals the String by reference in the Visual Basic style.
    ''' </summary>
    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" ( _
                    <System.Runtime.InteropServices.MarshalAs( _
                            System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> _
                            ByRef lpOutputString As String)

    ''' <summary>
    ''' IDE automation root and this add-in's instance; set once by the constructor and passed as
    ''' the first two arguments to every command, commandbar and button helper in this class.
    ''' </summary>
    Private m_dteMain As DTE
    Private m_addInMain As AddIn

#End Region

#Region " CONSTS "

    ''' <summary>
    ''' Names passed to GetCommandbar to fetch each of the explorer's popup bars; the builder of a
    ''' bar and the method that shows it must pass the same constant, as CreateEmptySpaceCommandbars
    ''' and ShowEmptyAreaPopup both do with CMB_CodeExplorerArea.
    ''' </summary>
    Private Const CMB_CodeExplorerTree As String = "Code Explorer - by CodeSMART"
    Private Const CMB_CodeExplorerArea As String = "Code Explorer Area - by CodeSMART"
    Private Const CMB_NaviPanes As String = "Code Explorer Lower Panes - by CodeSMART"

    ''' <summary>
    ''' Bar for a selection of several files; both CreateFileMultiSelectionCommandbars and
    ''' CodeSMART2007Beta2Update add buttons to it.
    ''' </summary>
    Private Const CMB_FileMultiSelection As String = _
            "Code Explorer File MultiSelection - by CodeSMART"

#End Region

#Region " CONSTRUCTOR "

    ''' <summary>
    ''' Only stores the two IDE objects; no command or bar is registered here, so
    ''' UISetup_AddCommands, UISetup_AddCommandbars and Create must be called before anything
    ''' appears in the IDE.
    ''' </summary>
    Public Sub New(ByVal DteObject As DTE, ByVal AddInObject As AddIn)
        MyBase.New()

        'Initializations

        m_dteMain = DteObject
        m_addInMain = AddInObject

    End Sub

#End Region

#Region " UI SETUP: COMMANDS "

    ' Adds all commands
    Public Sub UISetup_AddCommands()

        ' Common
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_GotoStart", _
                   "Go To &Start Point", _
                   "Go the code element's start point", _
                   EResImage.eciGoToCodeStartPoint)
        ' Each command name registered here is the key that the matching AddButton call in the bar
        ' builders uses, so renaming one side alone breaks the link between a button and its
        ' command.
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_GotoEnd", _
                   "Go To &End Point", _
                   "Go the code element's end point", _
                   EResImage.eciGoToCodeEndPoint)
        ' No image is passed here, so AddCommand gets its default for the optional image argument.
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_GotoDeclaration", _
                   "Go To &Declaration", _
                   "Go the code element's declaration")
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_GotoImplementation", _
                   "Go To &Implementation", _
                   "Go the code element's implementation")
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_SelectInCode", _
                   "Se&lect In Code", _
                   "Select the code element's code")

        ' Insert Class
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_InsertClass", _
                   "Insert Simple &Class...", _
                   "Insert simple class", _
                   EResImage.eciInsertClass)
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_InsertAttributeClass", _
                   "Insert Custom &Attribute Class...", _
                   "Insert custom attribute class")
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_InsertExceptionClass", _
                   "Insert Custom &Exception Class...", _
                   "Insert custom exception class", _
                   EResImage.eciInsertCustomExceptionClass)

        ' Implement
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_ImplementInterface", _
                   "Implement &Interface...", _
                   "Implement interface", _
                   EResImage.eciImplementInterface)
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_ImplementObjectConstruction", _
                   "Implement Object &Construction and Destruction...", _
                   "Implement object construction and destruction")
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_ImplementCommonOps", _
                   "Implement Common Object &Operations...", _
                   "Implement common object operations")
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_ImplementMemberOverride", _
                   "Implement Member O&verride...", _
                   "Implement member override")

        ' Insert Property/Method
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_InsertProperty", _
                   "Add New &Property...", _
                   "Insert property", _
                   EResImage.eciNewProp)
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_InsertMethod", _
                   "Add New &Method...", _
                   "Insert method", _
                   EResImage.eciNewMeth)

        ' Code operations
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_Cut", _
                   "Cu&t", _
                   "Cut the code element's code")
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_Copy", _
                   "C&opy", _
                   "Copy the code element's code", _
                    EResImage.eciCopyToClipboard)
        ' CodeExp_Delete, CodeExp_DeleteFiles and CodeExp_DeleteNavi share the eciDelete image and
        ' similar captions but are separate commands, each placed on a different bar: the tree
        ' bar, the multi-selection bar and the lower-pane bar.
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_Delete", _
                   "&Delete", _
                   "Delete the code element's code", _
                   EResImage.eciDelete)

        ' Add to Workbench
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_AddToWorkbench", _
                   "Add to &Workbench", _
                   "Add to workbench")

        ' Code Flow
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_ClearHighlightedNode", _
                   "Unh&ighlight this node", _
                   "Unhighlight the current node")
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_ClearHighlightedBranch", _
                   "Unh&ighlight all nodes in this branch", _
                   "Unhighlight all nodes in this branch")
        ' The three code-flow commands are put on the tree node's bar by
        ' CreateSpecificCommandbars.
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_BuildCodeFlowNodes", _
                   "Build 'Code &Flow' nodes", _
                   "Build 'Code Flow' nodes for the current method")

        ' Others
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_Refresh", _
                   "&Refresh", _
                   "&Refresh", _
                   EResImage.eciRefresh)

        ' Open files
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_OpenFiles", _
                   "&Open", _
                   "Open selected files", _
                   EResImage.eciOpenItem)

        ' Exclude files
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_ExcludeFiles", _
                   "&Exclude From Project", _
                   "Exclude selected files from their containing projects")
        ' Delete files
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_DeleteFiles", _
                   "&Remove", _
                   "Remove selected files", _
                   EResImage.eciDelete)

        ' Rebuild All
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_RebuildAll", _
                   "&Rebuild All", _
                   "Rebuild All")


        ' Close solution
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_CloseSolution", _
                   "&Close Solution", _
                   "Close Solution")

        ' View code
        AddCommand(m_dteMain, m_addInMain, _
                    "CodeExp_ViewCode", _
                    "&View Code", _
                    "View the item's code", _
                    EResImage.eciViewCode)

        ' Node related
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_SelectInTree", _
                   "Select &Node in Code Explorer", _
                   "Go to correspondent node in Code Explorer")
        ' The lower-pane commands from ViewCode down to AddToWorkbenchNavi are the ones
        ' ShowNaviPanePopup identifies by command name to show, hide or enable before it pops up
        ' that bar.
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_MarkNode", _
                   "&Mark Node", _
                   "Marks the selected node")
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_UnmarkNode", _
                   "&Unmark Node", _
                   "Unmarks the selected node")
        AddCommand(m_dteMain, m_addInMain, _
                    "CodeExp_DeleteNavi", _
                    "&Delete", _
                    "Delete the selected node", _
                    EResImage.eciDelete)
        AddCommand(m_dteMain, m_addInMain, _
                    "CodeExp_ClearNavi", _
                    "&Clear Pane", _
                    "Delete All Nodes")
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_AddToWorkbenchNavi", _
                   "Add To &Workbench", _
                   "Adds the selected node to Workbench", _
                   EResImage.eciWorkbench)

        ' Add to workbench
        AddCommand(m_dteMain, m_addInMain, _
                   "CodeExp_AddToWorkbenchCW", _
                   "&Add Code Element to Workbench", _
                   "Adds the current code element to Workbench", _
                   EResImage.eciWorkbench)


    End Sub

    ' Adds all commandbars
    Public Sub UISetup_AddCommandbars()

        ' Each builder fetches its bar by name and returns quietly when GetCommandbar yields
        ' Nothing, so one missing bar does not stop the others from being filled.
        CreateSpecificCommandbars()
        ' Unlike the other builders, this one first removes every control already on its bar.
        CreateEmptySpaceCommandbars()
        CreateLowerPanesCommandbars()

        ' CodeSMART2007Beta2Update adds the same three buttons to this bar.
        CreateFileMultiSelectionCommandbars()

    End Sub

#End Region

#Region " UI SETUP: COMMANDBARS - SPECIFIC  "

    ''' <summary>
    ''' Fills the tree node's context bar with buttons bound to command names registered by
    ''' UISetup_AddCommands; this method removes nothing already on the bar.
    ''' </summary>
    Private Sub CreateSpecificCommandbars()
        Dim cbMain As CommandBar

        cbMain = GetCommandbar(m_dteMain, CMB_CodeExplorerTree, True)
        ' Without the bar nothing can be added, so the method ends without raising.
        If cbMain Is Nothing Then
            Return
        End If

        ' Common
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_GotoStart", _
                  "Go To &Start Point", _
                  "Go the code element's start point", _
                  EResImage.eciGoToCodeStartPoint, _
                  , _
                  False)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_GotoEnd", _
                  "Go To &End Point", _
                  "Go the code element's end point", _
                  EResImage.eciGoToCodeEndPoint, _
                  , _
                  False)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_GotoDeclaration", _
                  "Go To &Declaration", _
                  "Go the code element's declaration", _
                  , , _
                  True)

        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_GotoImplementation", _
                  "Go To &Implementation", _
                  "Go the code element's implementation", _
                  , , _
                  True)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_SelectInCode", _
                  "Se&lect In Code", _
                  "Select the code element's code", _
                  , , _
                  True)

        ' Code Flow
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_ClearHighlightedNode", _
                  "Unh&ighlight this node", _
                  "Unhighlight the current node", _
                  , , _
                  True)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_ClearHighlightedBranch", _
                  "Unh&ighlight all nodes in this branch", _
                  "Unhighlight all nodes in this branch", _
                  , , _
                  True)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_BuildCodeFlowNodes", _
                  "Build 'Code &Flow' nodes", _
                  "Build 'Code Flow' nodes for the current method", _
                  , , _
                  True)

        ' Insert Class
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_InsertClass", _
                  "Insert Simple &Class...", _
                  "Insert simple class", _
                  EResImage.eciInsertClass, _
                  , _
                  True)
        ' Calls that stop after the tooltip, as here and for ExceptionClass, the three Implement
        ' buttons after Interface, InsertMethod, Copy and Delete, rely on AddButton's defaults for
        ' the omitted optional arguments.
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_InsertAttributeClass", _
                  "Insert Custom &Attribute Class...", _
                  "Insert custom attribute class")
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_InsertExceptionClass", _
                  "Insert Custom &Exception Class...", _
                  "Insert custom exception class", _
                  EResImage.eciInsertCustomExceptionClass)

        ' Implement
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_ImplementInterface", _
                  "Implement &Interface...", _
                  "Implement interface", _
                  EResImage.eciImplementInterface, _
                  , _
                  True)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_ImplementObjectConstruction", _
                  "Implement Object &Construction and Destruction...", _
                  "Implement object construction and destruction")
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_ImplementCommonOps", _
                  "Implement Common Object &Operations...", _
                  "Implement common object operations")
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_ImplementMemberOverride", _
                  "Implement Member O&verride...", _
                  "Implement member override" _
                  )

        ' Insert Property/Method
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_InsertProperty", _
                  "Add New &Property...", _
                  "Insert property", _
                  EResImage.eciNewProp, _
                  , _
                  True)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_InsertMethod", _
                  "Add New &Method...", _
                  "Insert method", _
                  EResImage.eciNewMeth)

        ' Code operations
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_Cut", _
                  "Cu&t", _
                  "Cut the code element's code", _
                  , , _
                  True)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_Copy", _
                  "C&opy", _
                  "Copy the code element's code", _
                   EResImage.eciCopyToClipboard)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_Delete", _
                  "&Delete", _
                  "Delete the code element's code", _
                  EResImage.eciDelete)

        ' Add to workbench
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_AddToWorkbench", _
                  "Add to &Workbench", _
                  "Add to workbench", _
                  , , _
                  True)

        ' Others
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_Refresh", _
                  "&Refresh", _
                  "&Refresh", _
                  EResImage.eciRefresh, , _
                  True)

    End Sub

#End Region

#Region " UI SETUP: COMMANDBARS - LOWER PANES  "

    ''' <summary>
    ''' Fills the lower-pane bar; ShowNaviPanePopup changes the Visible or Enabled state of all
    ''' seven of these buttons, and the caption of one, each time before it shows the bar.
    ''' </summary>
    Private Sub CreateLowerPanesCommandbars()
        Dim cbMain As CommandBar

        cbMain = GetCommandbar(m_dteMain, CMB_NaviPanes, True)
        If cbMain Is Nothing Then
            Return
        End If

        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_ViewCode", _
                  "&View Code", _
                  "View the item's code", _
                  EResImage.eciViewCode, , _
                  False)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_SelectInTree", _
                  "Select &Node in Code Explorer", _
                  "Go to correspondent node in Code Explorer", _
                  , , _
                  False)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_MarkNode", _
                  "&Mark Node", _
                  "Marks the selected node", _
                  , , _
                  True)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_UnmarkNode", _
                  "&Unmark Node", _
                  "Unmarks the selected node", _
                  , , _
                  False)
        ' ShowNaviPanePopup rewrites this caption per node, which is why that method finds the
        ' button by command name rather than by caption.
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_DeleteNavi", _
                  "&Delete", _
                  "Delete the selected node", _
                  EResImage.eciDelete, , _
                  True)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_ClearNavi", _
                  "&Clear Pane", _
                  "Delete All Nodes", _
                  , , _
                  False)
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_AddToWorkbenchNavi", _
                  "Add To &Workbench", _
                  "Adds the selected node to Workbench", _
                  EResImage.eciWorkbench, _
                  , _
                  True)
    End Sub

#End Region

#Region " UI SETUP: COMMANDBARS - EMPTY SPACE  "

    ''' <summary>
    ''' Fills the empty-space bar: it removes every control already on it, then adds Rebuild All,
    ''' copies of File-menu popups and Close Solution, in that order.
    ''' </summary>
    Private Sub CreateEmptySpaceCommandbars()
        Dim cbMain As CommandBar

        cbMain = GetCommandbar(m_dteMain, CMB_CodeExplorerArea, True)
        If cbMain Is Nothing Then
            Return
        End If

        ' Delete defaults
        Try
            ' Any error stops the clearing, is swallowed by the empty Catch, and building goes on
            ' with whatever controls remain.
            Dim inci As Integer
            ' Deletes from the last index down to 1 because each Delete shifts later controls
            ' down; with 3 controls the order is 3, 2, 1, whereas a forward loop would delete 1,
            ' then the old 3, and then index past the end.
            For inci = cbMain.Controls.Count To 1 Step -1
                cbMain.Controls.Item(inci).Delete()
            Next inci
        Catch
        End Try

        ' Regular stuff
        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_RebuildAll", _
                  "&Rebuild All", _
                  "Rebuild All", _
                  , , _
                  False)

        ' Called between the two AddButton calls so the copied popups land between Rebuild All and
        ' Close Solution.
        LoadRecentPopups(cbMain)

        AddButton(m_dteMain, m_addInMain, _
                  cbMain, _
                  "CodeExp_CloseSolution", _
                  "&Close Solution", _
                  "Close Solution", _
                  , , _
                  True)

    End Sub

    ''' <summary>
    ''' Copies to the end of cbParent the New, Open, Recent Files and Recent Projects popups of the
    ''' IDE's File menu that it doesn't hold yet; the first one copied opens a group.
    ''' </summary>
    Private Sub LoadRecentPopups(ByVal cbParent As CommandBar)
        Dim cbpFile As CommandBarPopup
        Try
            ' Goes through the IDE's main menu bar by the names "MenuBar" and "File"; if either
            ' lookup or the cast to a popup fails, nothing is copied and the bar keeps only its
            ' own buttons.
            cbpFile = CType(CType(m_dteMain.CommandBars, CommandBars).Item("MenuBar").Controls.Item("File"), CommandBarPopup)
        Catch
            Return
        End Try

        ' Stays True until the first copy, so only that copy begins a group, even when "New" is
        ' absent and "Open" is the first popup found.
        Dim bFirst As Boolean = True
        ' The order of this array is the order in which the popups are appended.
        For Each sName As String In New String() {"New", "Open", "Recent Files", "Recent Projects"}
            Dim bPresent As Boolean = False
            For Each cbc As CommandBarControl In cbParent.Controls
                ' Captions are compared with the "&" accelerator markers removed, so "&Open" and
                ' "Open" both match "Open"; the check reads the target bar as it is before this
                ' name's copy is made.
                bPresent = bPresent OrElse cbc.Caption.Replace("&", "").Equals(sName)
            Next
            ' bPresent is computed once per name, so if the File menu held two popups with the
            ' same caption, both would be copied.
            For Each cbc As CommandBarControl In cbpFile.Controls
                ' Only popup controls are copied; a plain button captioned "New" or "Open" is
                ' skipped.
                If Not bPresent AndAlso cbc.Type = MsoControlType.msoControlPopup AndAlso cbc.Caption.Replace("&", "").Equals(sName) Then
                    ' Copy appends a new control to cbParent and returns it, so BeginGroup is set
                    ' on the copy and the File menu itself is left unchanged.
                    cbc.Copy(cbParent).BeginGroup = bFirst
                    bFirst = False
                End If
            Next
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Fills the bar for several selected files with Open, Exclude From Project and Remove.
    ''' </summary>
    Private Sub CreateFileMultiSelectionCommandbars()
        Dim cb As CommandBar

        cb = GetCommandbar(m_dteMain, CMB_FileMultiSelection, True)
        If cb Is Nothing Then
            Return
        End If

        AddButton(m_dteMain, m_addInMain, _
                  cb, _
                  "CodeExp_OpenFiles", _
                  "&Open", _
                  "Open selected files", _
                  EResImage.eciOpenItem, , _
                  False)
        AddButton(m_dteMain, m_addInMain, _
                  cb, _
                  "CodeExp_ExcludeFiles", _
                  "&Exclude From Project", _
                  "Exclude selected files from their containing projects", _
                  , , _
                  True)
        AddButton(m_dteMain, m_addInMain, _
                  cb, _
                  "CodeExp_DeleteFiles", _
                  "&Remove", _
                  "Remove selected files", _
                  EResImage.eciDelete, , _
                  True)
    End Sub

#Region " UI SETUP: ADD/REMOVE "

    ''' <summary>
    ''' Adds the hidden buttons to the IDE's Solution and Solution Folder context menus; each step
    ''' looks up its own menu, skips silently if it is missing, and replaces the buttons from an
    ''' earlier call.
    ''' </summary>
    Public Sub Create()
        AddToSolutionCmdbar()
        AddToSolutionFolderCmdbar()
    End Sub

    ''' <summary>
    ''' Removes those buttons in the reverse order of Create and, by passing True, also drops the
    ''' held references to the IDE bars and their Add popups.
    ''' </summary>
    Public Sub Shutdown()
        RemoveFromSolutionFolderCmdbar(True)
        RemoveFromSolutionCmdbar(True)
    End Sub

#Region " Solution, Project "

    ''' <summary>
    ''' Reassigned on each AddToSolutionCmdbar call and set to Nothing only through
    ''' RemoveFromSolutionCmdbar(True).
    ''' </summary>
    Private cbSolution As CommandBar 'This is the commandbar that owns
    ' this object... We keep a reference around here, 
    ' so we can access this CommandBar object directly later...

    Private WithEvents cbeRename As CommandBarEvents
    ''' <summary>
    ''' Each button pairs a control field with a WithEvents CommandBarEvents field; both are passed
    ''' to InitCommandBarButtonEx, and the control field is used afterwards to hide or delete the
    ''' button.
    ''' </summary>
    Private cbcRename As CommandBarButton

    Private WithEvents cbeUnhideFolders As CommandBarEvents
    Private cbcUnhideFolders As CommandBarButton


    ''' <summary>
    ''' The Solution menu's own Add popup: it sets where the folder button goes and is the parent of
    ''' New Item and Existing Item.
    ''' </summary>
    Private cbpAdd As CommandBarPopup
    Private WithEvents cbeAddNewItem As CommandBarEvents ' This object is the 
    ' one that receives the events that indicated that a
    ' control was clicked...
    Private cbcAddNewItem As CommandBarButton ' This object represents an
    ' actual control on VSºs interface that were adding to
    ' the commandbar

    Private WithEvents cbeAddExistingItem As CommandBarEvents ' This object is the 
    ' one that receives the events that indicated that a
    ' control was clicked...
    Private cbcAddExistingItem As CommandBarButton ' This object represents an
    ' actual control on VSºs interface that were adding to
    ' the commandbar

    Private WithEvents cbeAddNewSolutionFolder As CommandBarEvents ' This object is the 
    ' one that receives the events that indicated that a
    ' control was clicked...
    Private cbcAddNewSolutionFolder As CommandBarButton ' This object represents an
    ' actual control on VSºs interface that were adding to
    ' the commandbar

    ''' <summary>
    ''' Puts the explorer's hidden buttons on the Solution context menu: Add New Solution Folder after
    ''' its Add popup, Rename, and New Item and Existing Item in that popup; a second call first
    ''' deletes those the first made.
    ''' </summary>
    Private Sub AddToSolutionCmdbar()
        Try
            ' A failed lookup, or an "Add" control that is not a popup, ends the method before any
            ' removal, so buttons from an earlier call stay in place.
            cbSolution = CType(m_dteMain.CommandBars, CommandBars).Item("Solution")
            cbpAdd = CType(cbSolution.Controls.Item("Add"), CommandBarPopup)
        Catch
            Return
        End Try
        ' Runs with the default False, so the bar references just fetched are kept.
        RemoveFromSolutionCmdbar()

        ' The position argument is cbpAdd.Index + 1, the slot just after the Add popup; for
        ' example 4 when Add is the third control.
        CbrButtonInitializer.InitCommandBarButtonEx(m_dteMain, m_addInMain, cbSolution, cbcAddNewSolutionFolder, cbeAddNewSolutionFolder, _
            "Add New Solution Fol&der", "Adds a new solution folder", EResImage.eciAddNewSolFolder, MsoButtonStyle.msoButtonIconAndCaption, False, , cbpAdd.Index + 1, "CodeExp")
        ' Count - 1 is read after the folder button call has returned, so that button is already
        ' included in the count.
        CbrButtonInitializer.InitCommandBarButtonEx(m_dteMain, m_addInMain, cbSolution, cbcRename, cbeRename, _
            "Rena&me", "Rename solution", EResImage.eciNone, MsoButtonStyle.msoButtonIconAndCaption, False, , cbSolution.Controls.Count - 1, "CodeExp")
        CbrButtonInitializer.InitCommandBarButtonEx(m_dteMain, m_addInMain, cbpAdd, cbcAddNewItem, cbeAddNewItem, _
            "Ne&w Item...", "Adds a new item", EResImage.eciAddNewItem, MsoButtonStyle.msoButtonIconAndCaption, True, , , "CodeExp")
        CbrButtonInitializer.InitCommandBarButtonEx(m_dteMain, m_addInMain, cbpAdd, cbcAddExistingItem, cbeAddExistingItem, _
            "Existin&g Item...", "Adds an existing item", EResImage.eciAddExistingItem, MsoButtonStyle.msoButtonIconAndCaption, False, , , "CodeExp")
        cbcAddNewSolutionFolder.Visible = False
        cbcRename.Visible = False
        cbcAddNewItem.Visible = False
        cbcAddExistingItem.Visible = False
    End Sub

    ''' <summary>
    ''' Deletes each button whose field is set, but leaves the fields themselves assigned; the bar
    ''' and Add popup references are cleared only when DeleteCmdbarVariable is True, which is what
    ''' Shutdown passes.
    ''' </summary>
    Private Sub RemoveFromSolutionCmdbar(Optional ByVal DeleteCmdbarVariable As Boolean = False)
        ' Lets every Delete be tried even if an earlier one raises, so one failed removal does not
        ' leave the others on the IDE menus.
        On Error Resume Next

        If Not (cbcAddNewSolutionFolder Is Nothing) Then
            cbcAddNewSolutionFolder.Delete()
        End If

        If Not (cbcRename Is Nothing) Then
            cbcRename.Delete()
        End If

        If Not (cbcUnhideFolders Is Nothing) Then
            cbcUnhideFolders.Delete()
        End If

        If DeleteCmdbarVariable Then
            If Not (cbSolution Is Nothing) Then
                cbSolution = Nothing
            End If
        End If

        ' These controls are reached through their own fields, so clearing cbSolution above does
        ' not affect their removal.
        If Not (cbcAddNewItem Is Nothing) Then
            cbcAddNewItem.Delete()
        End If

        If Not (cbcAddExistingItem Is Nothing) Then
            cbcAddExistingItem.Delete()
        End If

        If DeleteCmdbarVariable Then
            If Not (cbpAdd Is Nothing) Then
                cbpAdd = Nothing
            End If
        End If

    End Sub

#End Region

#Region " Solution Folder "

    ''' <summary>
    ''' The Solution Folder menu's Add popup, used only to place the folder button right after it.
    ''' </summary>
    Private cbpAdd2 As CommandBarPopup
    ''' <summary>
    ''' Counterpart of cbSolution for the Solution Folder menu; set to Nothing only through
    ''' RemoveFromSolutionFolderCmdbar(True).
    ''' </summary>
    Private cbSolutionFolder As CommandBar 'This is the commandbar that owns
    ' this object... We keep a reference around here, 
    ' so we can access this CommandBar object directly later...

    Private WithEvents cbeAddNewSolutionFolder2 As CommandBarEvents ' This object is the 
    ' one that receives the events that indicated that a
    ' control was clicked...
    Private cbcAddNewSolutionFolder2 As CommandBarButton ' This object represents an
    ' actual control on VSºs interface that were adding to
    ' the commandbar

    ''' <summary>
    ''' Puts a hidden "Add New Solution Folder" button after the Add popup of the Solution Folder
    ''' context menu; a second call first deletes the one the first made.
    ''' </summary>
    Private Sub AddToSolutionFolderCmdbar()
        Try
            ' Same lookup as AddToSolutionCmdbar but on the "Solution Folder" menu; its fields are
            ' separate, so the two menus' buttons are created and removed independently.
            cbSolutionFolder = CType(m_dteMain.CommandBars, CommandBars).Item("Solution Folder")
            cbpAdd2 = CType(cbSolutionFolder.Controls.Item("Add"), CommandBarPopup)
        Catch
            Return
        End Try
        RemoveFromSolutionFolderCmdbar()

        ' Positioned as in AddToSolutionCmdbar, at cbpAdd2.Index + 1, just after this menu's Add
        ' popup.
        CbrButtonInitializer.InitCommandBarButtonEx(m_dteMain, m_addInMain, cbSolutionFolder, cbcAddNewSolutionFolder2, cbeAddNewSolutionFolder2, _
            "Add New Solution Fol&der", "Adds a new solution folder", EResImage.eciAddNewSolFolder, MsoButtonStyle.msoButtonIconAndCaption, False, , cbpAdd2.Index + 1, "CodeExp")
        cbcAddNewSolutionFolder2.Visible = False
    End Sub

    ''' <summary>
    ''' Deletes the folder button and, when DeleteCmdbarVariable is True, drops the menu and popup
    ''' references; On Error Resume Next keeps a failed Delete from raising to Shutdown or
    ''' AddToSolutionFolderCmdbar.
    ''' </summary>
    Private Sub RemoveFromSolutionFolderCmdbar(Optional ByVal DeleteCmdbarVariable As Boolean = False)
        On Error Resume Next

        If Not (cbcAddNewSolutionFolder2 Is Nothing) Then
            cbcAddNewSolutionFolder2.Delete()
        End If

        If DeleteCmdbarVariable Then
            If Not (cbpAdd2 Is Nothing) Then
                cbpAdd2 = Nothing
            End If

            If Not (cbSolutionFolder Is Nothing) Then
                cbSolutionFolder = Nothing
            End If
        End If
    End Sub

#End Region

#End Region

#Region " SHOW "

    ''' <summary>
    ''' Sets the Enabled state of the bar's two own buttons from the IDE's built-in commands, then
    ''' pops up the empty-space bar; the copied File-menu popups are left as they are.
    ''' </summary>
    Public Sub ShowEmptyAreaPopup()

        Dim cb As CommandBar
        cb = GetCommandbar(m_dteMain, CMB_CodeExplorerArea, True)
        If cb Is Nothing Then
            Return
        End If

        ' IsAvailable on these built-in commands tells whether the IDE can run them in its current
        ' state.
        Dim cmdCloseSolution As Command = _
            m_dteMain.Commands.Item("File.CloseSolution")

        Dim cmdRebuildAll As Command = _
            m_dteMain.Commands.Item("Build.RebuildSolution")

        Dim cbc As CommandBarControl
        For Each cbc In cb.Controls
            ' Matched by exact caption, including the "&" marker, so these literals must stay
            ' equal to the captions passed in CreateEmptySpaceCommandbars; otherwise that button's
            ' Enabled state is never updated here.
            If cbc.Caption.Equals("&Close Solution") Then
                cbc.Enabled = cmdCloseSolution.IsAvailable
            ElseIf cbc.Caption.Equals("&Rebuild All") Then
                cbc.Enabled = cmdRebuildAll.IsAvailable
            End If
        Next

        ' ShowPopup without coordinates shows the bar as a context menu at the mouse position.
        cb.ShowPopup()

    End Sub

    ''' <summary>
    ''' Pane 1 hides Delete and Pane 2 hides Add To Workbench; controls whose command matches none
    ''' of the seven cases below keep whatever state they had.
    ''' </summary>
    Public Sub ShowNaviPanePopup(ByVal bIsNode As Boolean, _
                                 ByVal Pane As Short, _
                                 ByVal NodeType As Short, _
                                 ByVal IsNodeMarked As Boolean, _
                                 ByVal PaneNodes As Short)
        Dim cb As CommandBar
        cb = GetCommandbar(m_dteMain, CMB_NaviPanes, True)
        If cb Is Nothing Then
            Return
        End If

        Dim cbc As CommandBarControl
        Dim strCommand As String
        ' Example: bIsNode True, Pane 1, an unmarked code-element node, PaneNodes 3. View Code,
        ' Select Node and Add To Workbench are shown; Delete is hidden because Pane is 1; Clear
        ' Pane and Mark Node are enabled; Unmark Node is disabled.
        For Each cbc In cb.Controls
            ' Controls are identified by their bound command name rather than by caption, because
            ' DeleteNavi's caption is rewritten below.
            strCommand = GetCommandNameFromControl(m_dteMain, m_addInMain, cbc)

            Select Case strCommand
                Case "CodeExp_ViewCode"
                    ' Uses And, so the button shows only for a non-project node. SelectInTree
                    ' below uses the same rule and needs both conditions.
                    cbc.Visible = bIsNode And (NodeType <> ECodeNodeType.VSNODETYPE_PROJECT)
                Case "CodeExp_SelectInTree"
                    cbc.Visible = bIsNode And (NodeType <> ECodeNodeType.VSNODETYPE_PROJECT)
                Case "CodeExp_ClearNavi"
                    ' Disabled when the pane holds no nodes, whether or not a node was clicked.
                    cbc.Enabled = (PaneNodes > 0)
                Case "CodeExp_DeleteNavi"
                    ' Shown only for a clicked code-element or project node outside pane 1; the
                    ' parentheses keep the Or inside the last condition.
                    cbc.Visible = bIsNode And Pane <> 1 _
                            And (NodeType = ECodeNodeType.VSNODETYPE_CODEELEMENT Or NodeType = ECodeNodeType.VSNODETYPE_PROJECT)
                    cbc.Enabled = (PaneNodes > 0)

                    ' The caption is set on every call in both directions, so a project caption
                    ' from an earlier popup does not stay on a later code-element popup.
                    If NodeType = ECodeNodeType.VSNODETYPE_PROJECT Then
                        cbc.Caption = "&Delete Project"
                    Else
                        cbc.Caption = "&Delete"
                    End If
                ' Mark and Unmark are only enabled or disabled, never hidden; exactly one of them
                ' is enabled when bIsNode is True, and neither when it is False.
                Case "CodeExp_MarkNode"
                    cbc.Enabled = bIsNode And Not IsNodeMarked
                Case "CodeExp_UnmarkNode"
                    cbc.Enabled = bIsNode And IsNodeMarked
                Case "CodeExp_AddToWorkbenchNavi"
                    ' Shown for a code-element node in any pane except 2.
                    cbc.Visible = bIsNode And _
                            NodeType = ECodeNodeType.VSNODETYPE_CODEELEMENT And _
                            Not (Pane = 2)
            End Select

        Next
        cb.ShowPopup()
    End Sub

    ''' <summary>
    ''' Registers the three multi-file commands and fills the multi-selection bar with the same
    ''' buttons CreateFileMultiSelectionCommandbars adds, so an edit to one list needs the same edit
    ''' in the other.
    ''' </summary>
    Public Sub CodeSMART2007Beta2Update(ByVal cbMain As CommandBar)
        ' The whole sequence sits in one Try, so a failure in any call skips the remaining ones
        ' and is swallowed.
        Try
            AddCommand(m_dteMain, m_addInMain, _
                       "CodeExp_OpenFiles", _
                       "&Open", _
                       "Open selected files", _
                       EResImage.eciOpenItem)

            AddCommand(m_dteMain, m_addInMain, _
                       "CodeExp_ExcludeFiles", _
                       "&Exclude From Project", _
                       "Exclude selected files from their containing projects")
            AddCommand(m_dteMain, m_addInMain, _
                       "CodeExp_DeleteFiles", _
                       "&Remove", _
                       "Remove selected files", _
                       EResImage.eciDelete)

            Dim cb As CommandBar
            ' If the bar cannot be fetched, the commands above stay registered but no buttons are
            ' added.
            cb = GetCommandbar(m_dteMain, CMB_FileMultiSelection, True)
            If cb Is Nothing Then
                Return
            End If

            AddButton(m_dteMain, m_addInMain, _
                      cb, _
                      "CodeExp_OpenFiles", _
                      "&Open", _
                      "Open selected files", _
                      EResImage.eciOpenItem, , _
                      False)
            AddButton(m_dteMain, m_addInMain, _
                      cb, _
                      "CodeExp_ExcludeFiles", _
                      "&Exclude From Project", _
                      "Exclude selected files from their containing projects", _
                      , , _
                      True)
            AddButton(m_dteMain, m_addInMain, _
                      cb, _
                      "CodeExp_DeleteFiles", _
                      "&Remove", _
                      "Remove selected files", _
                      EResImage.eciDelete, , _
                      True)
        Catch ex As Exception
            '*** Needed in case there were breakpoints on those commands
        End Try
    End Sub

#End Region

End Class
