''' <summary>
''' Gives each command a fixed string identifier as a public constant, grouped by feature: markers,
''' bookmarks, collapsing, find and replace, code generation, try/catch blocks, comment insertion,
''' numbered copy and paste buffers, review tools, designers and result-pane actions. Nearly every
''' value spells its constant's name exactly. A Const is copied into each compiled caller as a
''' literal. Changing a value therefore means rebuilding every assembly that uses it. Any copy of
''' the old value stored outside the code would also stop matching.
''' </summary>
Public Module CsCommandNames

    ''' <summary>
    ''' Stands apart from the feature groups below.
    ''' </summary>
    Public Const SendFeedback As String = "SendFeedback"

    ''' <summary>
    ''' Explorer, definition-highlight and comment-extender commands; like all values here, these
    ''' hold no spaces or punctuation.
    ''' </summary>
    Public Const CodeExplorer As String = "CodeExplorer"
    Public Const DesignerExplorer As String = "DesignerExplorer"
    Public Const DefinitionsHighlight As String = "DefinitionsHighlight"
    Public Const CommentExtender As String = "CommentExtender"

    ''' <summary>
    ''' Five code-marker values, one per colour plus None, differing only after the CodeMarker
    ''' prefix. For example, "CodeMarker" &amp; "Cyan" gives exactly the value of CodeMarkerCyan.
    ''' </summary>
    Public Const CodeMarkerYellow As String = "CodeMarkerYellow"
    Public Const CodeMarkerGreen As String = "CodeMarkerGreen"
    Public Const CodeMarkerCyan As String = "CodeMarkerCyan"
    Public Const CodeMarkerMagenta As String = "CodeMarkerMagenta"
    Public Const CodeMarkerNone As String = "CodeMarkerNone"
    ''' <summary>
    ''' Method-block markers repeat the same four colours and None under the prefix
    ''' MethodBlockMarker, so the two sets stay parallel member for member.
    ''' </summary>
    Public Const MethodBlockMarkerYellow As String = "MethodBlockMarkerYellow"
    Public Const MethodBlockMarkerGreen As String = "MethodBlockMarkerGreen"
    Public Const MethodBlockMarkerCyan As String = "MethodBlockMarkerCyan"
    Public Const MethodBlockMarkerMagenta As String = "MethodBlockMarkerMagenta"
    Public Const MethodBlockMarkerNone As String = "MethodBlockMarkerNone"

    ''' <summary>
    ''' ShowCodeFlowWindow and ParseMethodInCodeFlowExplorer share the code-flow wording by name
    ''' only; nothing in this module links them.
    ''' </summary>
    Public Const ScrollMap As String = "ScrollMap"
    Public Const InsertDebugNames As String = "InsertDebugNames"
    Public Const SelectionPopup As String = "SelectionPopup"
    Public Const SuperCopyPaste As String = "SuperCopyPaste"
    Public Const ShowCodeFlowWindow As String = "ShowCodeFlowWindow"
    Public Const ParseMethodInCodeFlowExplorer As String = "ParseMethodInCodeFlowExplorer"

    ''' <summary>
    ''' FindBookmarksPane is FindBookmarks with Pane appended, the same pattern used by the
    ''' references pane and the review-tool panes further down.
    ''' </summary>
    Public Const InsertBookmark As String = "InsertBookmark"
    Public Const InsertCSBookmarks As String = "InsertCSBookmarks"
    Public Const RemoveCSBookmarks As String = "RemoveCSBookmarks"
    Public Const FindBookmarks As String = "FindBookmarks"
    Public Const FindBookmarksPane As String = "FindBookmarksPane"

    ''' <summary>
    ''' Regions and zones appear both in these collapse commands and in the two
    ''' create-from-selection commands that follow.
    ''' </summary>
    Public Const CollapseDefinitions As String = "CollapseDefinitions"
    Public Const CollapseRegions As String = "CollapseRegions"
    Public Const CollapseZones As String = "CollapseZones"

    Public Const CreateRegionFromSelection As String = "CreateRegionFromSelection"
    Public Const CreateZoneFromSelection As String = "CreateZoneFromSelection"

    ''' <summary>
    ''' FindAndReplace has siblings numbered 1 and 2. Their panes, FindReplace1Pane and
    ''' FindReplace2Pane, drop the word And, so a pane value can't be built by appending Pane to the
    ''' command value.
    ''' </summary>
    Public Const FindAndReplace As String = "FindAndReplace"
    Public Const FindAndReplace1 As String = "FindAndReplace1"
    Public Const FindAndReplace2 As String = "FindAndReplace2"

    ''' <summary>
    ''' A plain and a Sol form, each with a variant ending in 2, give four combinations.
    ''' </summary>
    Public Const FindLocally As String = "FindLocally"
    Public Const FindLocally2 As String = "FindLocally2"
    Public Const FindLocallySol As String = "FindLocallySol"
    Public Const FindLocallySol2 As String = "FindLocallySol2"

    Public Const FindReplace1Pane As String = "FindReplace1Pane"
    Public Const FindReplace2Pane As String = "FindReplace2Pane"

    ''' <summary>
    ''' A base value, a CW form and a Pane form. The CW suffix recurs on the try/catch member-block
    ''' commands and on CodeFormatter.
    ''' </summary>
    Public Const FindReferences As String = "FindReferences"
    Public Const FindReferencesCW As String = "FindReferencesCW"
    Public Const FindReferencesPane As String = "FindReferencesPane"

    Public Const ShowDifferences As String = "ShowDifferences"

    ''' <summary>
    ''' AutoTextCreateFromSel shortens Selection to Sel in both name and value, unlike
    ''' CreateRegionFromSelection and CreateZoneFromSelection.
    ''' </summary>
    Public Const AutoTextManager As String = "AutoTextManager"
    Public Const AutoTextCreateFromSel As String = "AutoTextCreateFromSel"

    Public Const CodeLibraryManager As String = "CodeLibraryManager"

    Public Const UIStdPropsManager As String = "UIStdPropsManager"
    Public Const NamingStandardsManager As String = "NamingStandardsManager"

    Public Const InsertNewClass As String = "InsertNewClass"

    Public Const AddNewProperty As String = "AddNewProperty"
    Public Const AddNewMethod As String = "AddNewMethod"
    Public Const SwitchAssignmentValues As String = "SwitchAssignmentValues"

    Public Const InsertCustomAttributeClass As String = "InsertCustomAttributeClass"
    Public Const InsertCustomExceptionClass As String = "InsertCustomExceptionClass"
    Public Const InsertCustomFormatterClass As String = "InsertCustomFormatterClass"
    Public Const InsertStronglyTypedCollectionClass As String = "InsertStronglyTypedCollectionClass"

    Public Const ImplementInterface As String = "ImplementInterface"
    Public Const ImplementObjectConstructionAndDestruction As String = "ImplementObjectConstructionAndDestruction"
    Public Const ImplementCommonObjectOperations As String = "ImplementCommonObjectOperations"
    Public Const ImplementMemberOverride As String = "ImplementMemberOverride"
    Public Const ImplementObjectSerializationAndDeserialization As String = "ImplementObjectSerializationAndDeserialization"
    Public Const ImplementCSharpEventDefinitionCode As String = "ImplementCSharpEventDefinitionCode"

    ''' <summary>
    ''' In this group, the try/catch member-block group and the line-number group, an Insert command
    ''' and a Remove command share the same stem.
    ''' </summary>
    Public Const InsertIterativeCode As String = "InsertIterativeCode"
    Public Const RemoveIterativeCode As String = "RemoveIterativeCode"

    ''' <summary>
    ''' The four Enclose values cover two choices, selection versus each line and default versus
    ''' specific; every combination is present.
    ''' </summary>
    Public Const EncloseSelectionInDefaultTryCatch As String = "EncloseSelectionInDefaultTryCatch"
    Public Const EncloseSelectionInSpecificTryCatch As String = "EncloseSelectionInSpecificTryCatch"
    Public Const EncloseEachLineInDefaultTryCatch As String = "EncloseEachLineInDefaultTryCatch"
    Public Const EncloseEachLineInSpecificTryCatch As String = "EncloseEachLineInSpecificTryCatch"
    Public Const InsertTryCatchMemberBlocks As String = "InsertTryCatchMemberBlocks"
    Public Const InsertTryCatchMemberBlocksCW As String = "InsertTryCatchMemberBlocksCW"
    Public Const RemoveTryCatchMemberBlocks As String = "RemoveTryCatchMemberBlocks"
    Public Const RemoveTryCatchMemberBlocksCW As String = "RemoveTryCatchMemberBlocksCW"
    Public Const CustomizeTryCatchTemplates As String = "CustomizeTryCatchTemplates"

    Public Const InsertLineNumbers As String = "InsertLineNumbers"
    Public Const RemoveLineNumbers As String = "RemoveLineNumbers"

    ''' <summary>
    ''' The display texts for these three actions are in GlobalTypes as S_INSERT_DOCUMENT_HEADER,
    ''' S_INSERT_CLASS_HEADER and S_INSERT_MEMBER_HEADER.
    ''' </summary>
    Public Const InsertDocumentHeader As String = "InsertDocumentHeader"
    Public Const InsertClassHeader As String = "InsertClassHeader"
    Public Const InsertMemberHeader As String = "InsertMemberHeader"

    ''' <summary>
    ''' GlobalTypes holds display texts for Addedby, Modifiedby and Removedby as S_EMBRACE_ADDED_BY
    ''' and its siblings, but none for Custom.
    ''' </summary>
    Public Const InsertEmbraceCommentAddedby As String = "InsertEmbraceCommentAddedby"
    Public Const InsertEmbraceCommentModifiedby As String = "InsertEmbraceCommentModifiedby"
    Public Const InsertEmbraceCommentRemovedby As String = "InsertEmbraceCommentRemovedby"
    Public Const InsertEmbraceCommentCustom As String = "InsertEmbraceCommentCustom"

    Public Const AddInlineComment As String = "AddInlineComment"
    Public Const CommentBlock As String = "CommentBlock"
    Public Const UncommentBlock As String = "UncommentBlock"
    Public Const CustomizeStandardCommentTemplates As String = "CustomizeStandardCommentTemplates"

    ''' <summary>
    ''' Ten copy slots numbered 0 to 9, with ten paste slots of matching digits below. The digit is
    ''' the slot, so "CopyBuffer" &amp; n gives a defined value only for n from 0 to 9. For example,
    ''' n = 4 gives CopyBuffer4, while n = 10 gives a string that no constant holds.
    ''' </summary>
    Public Const CopyBuffer0 As String = "CopyBuffer0"
    Public Const CopyBuffer1 As String = "CopyBuffer1"
    Public Const CopyBuffer2 As String = "CopyBuffer2"
    Public Const CopyBuffer3 As String = "CopyBuffer3"
    Public Const CopyBuffer4 As String = "CopyBuffer4"
    Public Const CopyBuffer5 As String = "CopyBuffer5"
    Public Const CopyBuffer6 As String = "CopyBuffer6"
    Public Const CopyBuffer7 As String = "CopyBuffer7"
    Public Const CopyBuffer8 As String = "CopyBuffer8"
    Public Const CopyBuffer9 As String = "CopyBuffer9"
    Public Const PasteBuffer0 As String = "PasteBuffer0"
    Public Const PasteBuffer1 As String = "PasteBuffer1"
    Public Const PasteBuffer2 As String = "PasteBuffer2"
    Public Const PasteBuffer3 As String = "PasteBuffer3"
    Public Const PasteBuffer4 As String = "PasteBuffer4"
    Public Const PasteBuffer5 As String = "PasteBuffer5"
    Public Const PasteBuffer6 As String = "PasteBuffer6"
    Public Const PasteBuffer7 As String = "PasteBuffer7"
    Public Const PasteBuffer8 As String = "PasteBuffer8"
    Public Const PasteBuffer9 As String = "PasteBuffer9"
    Public Const ViewMultipleCopyAndPasteBuffers As String = "ViewMultipleCopyAndPasteBuffers"

    Public Const CodeFormatter As String = "CodeFormatter"
    Public Const CodeFormatterCW As String = "CodeFormatterCW"
    Public Const SortProcedures As String = "SortProcedures"

    ''' <summary>
    ''' Each review tool in this group has a Pane value further down that is its own value with Pane
    ''' appended, e.g. ReviewStrings and ReviewStringsPane.
    ''' </summary>
    Public Const CodeAnalyzer As String = "CodeAnalyzer"
    Public Const DesignerAnalyzer As String = "DesignerAnalyzer"
    Public Const SpellingChecker As String = "SpellingChecker"
    Public Const ReviewStrings As String = "ReviewStrings"
    ''' <summary>
    ''' The member name is shorter than its value, CodeCommentingAnalyzer. Its Pane counterpart has
    ''' the same mismatch, so both values must be read from the string, not the name.
    ''' </summary>
    Public Const CodeCommAnalyzer As String = "CodeCommentingAnalyzer"

    Public Const XMLPreview As String = "XMLPreview"
    Public Const Statistics As String = "Statistics"

    Public Const TabOrderDesigner As String = "TabOrderDesigner"
    Public Const HotKeyDesigner As String = "HotKeyDesigner"

    Public Const BulkControlsRenamer As String = "BulkControlsRenamer"
    Public Const ChangeNameAndTextProperties As String = "ChangeNameAndTextProperties"

    ''' <summary>
    ''' CustomizeXMLCommentTemplates joins CustomizeTryCatchTemplates and
    ''' CustomizeStandardCommentTemplates in the Customize prefix.
    ''' </summary>
    Public Const InsertXMLComment As String = "InsertXMLComment"
    Public Const BuildWebCommentPages As String = "BuildWebCommentPages"
    Public Const CustomizeXMLCommentTemplates As String = "CustomizeXMLCommentTemplates"

    Public Const CloseAllCodeWindows As String = "CloseAllCodeWindows"
    Public Const CloseAllDesignerWindows As String = "CloseAllDesignerWindows"
    Public Const WindowLayoutsManager As String = "WindowLayoutsManager"

    Public Const ControlPanel As String = "ControlPanel"
    Public Const OnlineDocumentation As String = "OnlineDocumentation"

    Public Const CodeAnalyzerPane As String = "CodeAnalyzerPane"
    Public Const DesignerAnalyzerPane As String = "DesignerAnalyzerPane"
    Public Const SpellingCheckerPane As String = "SpellingCheckerPane"
    Public Const ReviewStringsPane As String = "ReviewStringsPane"
    Public Const CodeCommAnalyzerPane As String = "CodeCommentingAnalyzerPane"

    ''' <summary>
    ''' Result-pane actions are the only values here with an underscore. A prefix test on
    ''' "ResultPane_" picks out all thirteen and nothing else.
    ''' </summary>
    Public Const ResultPane_BrowseInCode As String = "ResultPane_BrowseInCode"
    Public Const ResultPane_LoadFile As String = "ResultPane_LoadFile"
    Public Const ResultPane_SaveFile As String = "ResultPane_SaveFile"
    Public Const ResultPane_Refresh As String = "ResultPane_Refresh"
    Public Const ResultPane_Clear As String = "ResultPane_Clear"
    Public Const ResultPane_Print As String = "ResultPane_Print"
    Public Const ResultPane_GroupByField As String = "ResultPane_GroupByField"
    Public Const ResultPane_GroupByBox As String = "ResultPane_GrouByBox"
    Public Const ResultPane_ShowFields As String = "ResultPane_ShowFields"
    ''' <summary>
    ''' "ResultPane_GroupBy" is also the start of "ResultPane_GroupByField", so a StartsWith test on
    ''' this value matches both.
    ''' </summary>
    Public Const ResultPane_GroupBy As String = "ResultPane_GroupBy"
    Public Const ResultPane_SortBy As String = "ResultPane_SortBy"
    Public Const ResultPane_Hide As String = "ResultPane_Hide"
    Public Const ResultPane_OpenAll As String = "ResultPane_OpenAll"

End Module
