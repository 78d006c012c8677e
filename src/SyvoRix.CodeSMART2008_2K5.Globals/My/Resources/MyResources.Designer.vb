Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The images of the command bar buttons (CbrButtonInitializer.GetPictureAndMask), read from
    ''' MyResources.resx.
    ''' </summary>
    Friend Module MyResources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("SyvoRix.CodeSMART2008_2K5.Globals.MyResources", GetType(MyResources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property AutoText() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AutoText"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AutoTextMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AutoTextMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BringToFront() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BringToFront"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BringToFrontMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BringToFrontMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChangeNameAndText() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ChangeNameAndText"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChangeNameAndTextMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ChangeNameAndTextMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CloseAllCode() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CloseAllCode"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CloseAllCodeMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CloseAllCodeMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CloseAllDesigner() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CloseAllDesigner"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CloseAllDesignerMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CloseAllDesignerMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeAnalyzer() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeAnalyzer"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeAnalyzerMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeAnalyzerMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeCommConf() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeCommConf"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeCommConfMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeCommConfMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeExplorer() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeExplorer"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeExplorerMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeExplorerMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeFlow() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeFlow"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeFlowMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeFlowMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeFormatter() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeFormatter"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeFormatterMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeFormatterMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeLibrary() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeLibrary"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeLibraryMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeLibraryMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeViewAssistant() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeViewAssistant"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CodeViewAssistantMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeViewAssistantMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CommentBlock() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CommentBlock"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CommentBlockMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CommentBlockMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Copy() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Copy"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CopyMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CopyMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CreateRegion() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CreateRegion"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CreateRegionMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CreateRegionMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CreateZone() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CreateZone"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CreateZoneMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CreateZoneMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CsEvent() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CsEvent"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CsEventMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CsEventMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Customize() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Customize"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CustomizeMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CustomizeMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DesignerAnalyzer() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DesignerAnalyzer"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DesignerAnalyzerMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DesignerAnalyzerMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DesignerExplorer() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DesignerExplorer"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DesignerExplorerMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DesignerExplorerMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ExistingItem() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExistingItem"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ExistingItemMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExistingItemMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FileDifs() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FileDifs"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FileDifsMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FileDifsMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Find() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Find"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Find1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Find1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Find1Mask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Find1Mask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Find2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Find2"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Find2Mask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Find2Mask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FindBmks() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FindBmks"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FindBmksMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FindBmksMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FindLocally() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FindLocally"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FindLocallyMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FindLocallyMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FindMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FindMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FindRefs() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FindRefs"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FindRefsMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FindRefsMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GoToEndPoint() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GoToEndPoint"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GoToEndPointMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GoToEndPointMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GoToStartPoint() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GoToStartPoint"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GoToStartPointMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GoToStartPointMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GroupByBox() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GroupByBox"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GroupByBoxMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GroupByBoxMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GroupByField() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GroupByField"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GroupByFieldMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GroupByFieldMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Help() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Help"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hotkey() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Hotkey"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HotkeyMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HotkeyMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ImplementInterface() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ImplementInterface"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ImplementInterfaceMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ImplementInterfaceMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertBookmark() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertBookmark"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertBookmarkMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertBookmarkMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertCollectionClass() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertCollectionClass"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertCollectionClassMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertCollectionClassMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertExceptionClass() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertExceptionClass"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertExceptionClassMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertExceptionClassMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertIterativeCode() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertIterativeCode"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertIterativeCodeMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertIterativeCodeMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertNewClass() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertNewClass"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertNewClassMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertNewClassMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MCPB() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MCPB"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MCPBMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MCPBMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NamingStandards() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NamingStandards"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NamingStandardsMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NamingStandardsMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewCodeLibFolder() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewCodeLibFolder"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewCodeLibFolderMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewCodeLibFolderMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewCodeLibItem() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewCodeLibItem"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewCodeLibItemMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewCodeLibItemMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewItem() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewItem"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewItemMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewItemMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewMethod() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewMethod"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewMethodMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewMethodMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewProperty() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewProperty"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewPropertyMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewPropertyMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewSolutionFolder() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewSolutionFolder"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewSolutionFolderMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewSolutionFolderMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Open() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Open"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OpenComponent() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OpenComponent"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OpenComponentMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OpenComponentMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OpenMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OpenMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Print() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Print"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PrintMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PrintMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Properties() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Properties"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PropertiesMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PropertiesMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Refresh() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Refresh"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RefreshMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RefreshMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ReviewStrings() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ReviewStrings"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ReviewStringsMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ReviewStringsMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SendToBack() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SendToBack"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SendToBackMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SendToBackMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SmartComplete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SmartComplete"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SmartCompleteMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SmartCompleteMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SortProc() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SortProc"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SortProcMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SortProcMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Spelling() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Spelling"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SpellingMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SpellingMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Statistics() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Statistics"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StatisticsMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StatisticsMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SwitchAssignValues() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SwitchAssignValues"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SwitchAssignValuesMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SwitchAssignValuesMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TabOrder() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TabOrder"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TabOrderMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TabOrderMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TryCatchEncloseCode() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TryCatchEncloseCode"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TryCatchEncloseCodeMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TryCatchEncloseCodeMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TryCatchInsertBulk() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TryCatchInsertBulk"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TryCatchInsertBulkMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TryCatchInsertBulkMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UncommentBlock() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UncommentBlock"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UncommentBlockMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UncommentBlockMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UnhideFolders() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UnhideFolders"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UnhideFoldersMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UnhideFoldersMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Workbench() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Workbench"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WorkbenchMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WorkbenchMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property XMLAnalyzer() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("XMLAnalyzer"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property XMLPreview() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("XMLPreview"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property XmlAnalyzerMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("XmlAnalyzerMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property XmlPreviewMask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("XmlPreviewMask"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
