''' ----------------------------------------------------------------------------------------------------
''' <summary>
''' Container that defines the specific command ID strings for this CodeSMART assembly.
''' </summary>
''' ----------------------------------------------------------------------------------------------------
Friend Module SpecificCommands
#Region "Navigate Menu"
	''' <summary>
	''' Each ID is its constant's name with a CodeExp_ prefix, and no two values in this module are
	''' equal, so any code that tells commands apart by comparing these strings can rely on that.
	''' </summary>
	Public Const GotoStart As String = "CodeExp_GotoStart"
	Public Const GotoEnd As String = "CodeExp_GotoEnd"
	Public Const GotoDeclaration As String = "CodeExp_GotoDeclaration"
	Public Const GotoImplementation As String = "CodeExp_GotoImplementation"
	Public Const SelectInCode As String = "CodeExp_SelectInCode"
	Public Const InsertClass As String = "CodeExp_InsertClass"
	Public Const InsertAttributeClass As String = "CodeExp_InsertAttributeClass"
	Public Const InsertExceptionClass As String = "CodeExp_InsertExceptionClass"
	Public Const ImplementInterface As String = "CodeExp_ImplementInterface"
	Public Const ImplementObjectConstruction As String = "CodeExp_ImplementObjectConstruction"
	Public Const ImplementCommonOps As String = "CodeExp_ImplementCommonOps"
	Public Const ImplementMemberOverride As String = "CodeExp_ImplementMemberOverride"
	Public Const InsertProperty As String = "CodeExp_InsertProperty"
	Public Const InsertMethod As String = "CodeExp_InsertMethod"

#End Region
#Region "Cmd Menu"

	''' <summary>
	''' Like the rest of the module, these constants are declared Friend, so only code in this
	''' assembly can refer to them by name.
	''' </summary>
	Public Const Cut As String = "CodeExp_Cut"
	Public Const Copy As String = "CodeExp_Copy"
	Public Const Delete As String = "CodeExp_Delete"
	Public Const AddToWorkbench As String = "CodeExp_AddToWorkbench"
	''' <summary>
	''' This value differs from AddToWorkbench only by its CW suffix, so removing the suffix would
	''' make the two IDs equal.
	''' </summary>
	Public Const AddToWorkbenchCW As String = "CodeExp_AddToWorkbenchCW"
	Public Const Refresh As String = "CodeExp_Refresh"
	Public Const BuildCodeFlowNodes As String = "CodeExp_BuildCodeFlowNodes"
	Public Const OpenFiles As String = "CodeExp_OpenFiles"
	Public Const ExcludeFiles As String = "CodeExp_ExcludeFiles"
	Public Const DeleteFiles As String = "CodeExp_DeleteFiles"
	Public Const RebuildAll As String = "CodeExp_RebuildAll"
	Public Const CloseSolution As String = "CodeExp_CloseSolution"
	Public Const ViewCode As String = "CodeExp_ViewCode"
	Public Const SelectInTree As String = "CodeExp_SelectInTree"

#End Region
#Region "Cmd Menu for Navigation"
	''' <summary>
	''' AddToWorkbenchNavi and DeleteNavi stay distinct from AddToWorkbench and Delete only through
	''' their Navi suffix.
	''' </summary>
	Public Const MarkNode As String = "CodeExp_MarkNode"
	Public Const UnmarkNode As String = "CodeExp_UnmarkNode"
	Public Const DeleteNavi As String = "CodeExp_DeleteNavi"
	Public Const ClearNavi As String = "CodeExp_ClearNavi"
	Public Const AddToWorkbenchNavi As String = "CodeExp_AddToWorkbenchNavi"

#End Region
End Module
