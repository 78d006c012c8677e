' Declares types shared across the add-in: a language enumeration, a module of string constants
' with one shared toolbar field, a status-code enumeration and an enumeration of image indexes.
' The brace-wrapped S_ID_* strings are tokens, while the S_INSERT_* and S_EMBRACE_* strings are
' display texts. The CommandBar type used by oFakeToolbar comes from the imported namespace. Being
' Public members of a Public Module, all of these are reachable without qualification by any code
' that references the assembly.
Imports Microsoft.VisualStudio.CommandBars

''' <summary>
''' The values are not distinct bits. eltCPP = 5 equals eltCSharp Or eltOther, so (eltCPP And
''' eltCSharp) = eltCSharp, and a bit test for C# alone also accepts C++.
''' </summary>
Public Enum ELanguageType
    eltOther = 1
    eltVBasic = 2
    eltCSharp = 4
    eltCPP = 5
    ''' <summary>
    ''' 2 Or 4 gives 6, so both (eltBoth And eltVBasic) and (eltBoth And eltCSharp) are nonzero.
    ''' </summary>
    eltBoth = eltVBasic Or eltCSharp
End Enum

Public Module GlobalTypes

    ''' <summary>
    ''' The toolbar and menu captions in CsCommandbarNames all begin with this same text.
    ''' </summary>
    Public Const S_APP_NAME As String = "CodeSMART"

    ''' <summary>
    ''' Each token is wrapped in braces, so no token is a substring of another; for example,
    ''' {MemberType} does not occur inside {MemberReturnType}. Replacing them one by one therefore
    ''' gives the same result in any order.
    ''' </summary>
    Public Const S_ID_SOLUTION_NAME As String = "{SolutionName}"
    Public Const S_ID_PROJECT_NAME As String = "{ProjectName}"
    Public Const S_ID_DOCUMENT_NAME As String = "{DocumentName}"

    Public Const S_ID_CLASS_NAME As String = "{ClassName}"
    Public Const S_ID_MEMBER_NAME As String = "{MemberName}"
    Public Const S_ID_MEMBER_TYPE As String = "{MemberType}"
    Public Const S_ID_MEMBER_RETURN_TYPE As String = "{MemberReturnType}"
    Public Const S_ID_MEMBER_SCOPE As String = "{MemberScope}"
    Public Const S_ID_PARAMETER_NAME As String = "{ParameterName}"
    Public Const S_ID_PARAMETER_TYPE As String = "{ParameterType}"

    Public Const S_ID_COMPUTER_NAME As String = "{ComputerName}"
    Public Const S_ID_USER_NAME As String = "{UserName}"

    Public Const S_ID_DATE As String = "{Date}"
    Public Const S_ID_TIME As String = "{Time}"

    Public Const S_ID_PROMPT As String = "{Prompt}"

    Public Const S_INSERT_DOCUMENT_HEADER As String = "Insert document header..."
    Public Const S_INSERT_CLASS_HEADER As String = "Insert class header..."
    Public Const S_INSERT_MEMBER_HEADER As String = "Insert member header..."

    ''' <summary>
    ''' The angle-bracketed parts are literal text, not tokens like the S_ID_* values.
    ''' </summary>
    Public Const S_EMBRACE_ADDED_BY As String = "Embrace Comment <Added by... at... on...>"
    Public Const S_EMBRACE_MODIFIED_BY As String = "Embrace Comment <Modified by... at... on...>"
    Public Const S_EMBRACE_REMOVED_BY As String = "Embrace Comment <Removed by... at... on...>"

    ''' <summary>
    ''' A shared, writable reference with no initializer, so it is Nothing until some code assigns
    ''' it, and every reader sees the latest assignment.
    ''' </summary>
    Public oFakeToolbar As CommandBar

End Module

''' <summary>
''' Only eciNone has an explicit value; the rest count up in declaration order, e.g.
''' eciAutoTextManager = 1 and eciCodeLibraryManager = 3. Inserting or removing a member shifts
''' every later value, so add new ones at the end if these numbers are stored.
''' </summary>
''' <summary>The result code that the error handling component's unattended line numbering takes (049's callers).</summary>
Public Enum ESPCCodes
    ''' <summary>
    ''' This is the only member. Since 0 has no name, a default-initialized ESPCCodes variable is
    ''' not spccOK.
    ''' </summary>
    spccOK = 1
End Enum

''' <summary>
''' The values run without gaps from eciNone = 0 to eciSendToBack = 80, 81 members in all.
''' </summary>
Public Enum EResImage

    ''' <summary>
    ''' 0 is also the default of any unassigned EResImage field or variable, so an unset value reads
    ''' as eciNone.
    ''' </summary>
    eciNone = 0

    eciAutoTextManager
    eciAutoTextItemFromSel

    eciCodeLibraryManager

    eciChangeNameAndText

    eciCustomCodeInsert
    eciCustomCodeRemove

    eciSmartCopy

    eciGoToControl

    eciMemberHeader

    eciCommentTemplates
    eciCommentRemove

    eciCodeReformatter

    eciExtendedFind
    eciExtendedFind1
    eciExtendedFind2
    eciExtendedFindLocally
    eciExtendedFindLocally2
    eciExtendedFindLocallySol

    eciControlStyleManager
    eciCopyControlWithCode
    eciPasteControlWithCode

    eciTabOrderDesigner

    eciTaskList
    eciTaskListTeamMembers

    eciTips

    ''' <summary>
    ''' eciCodeAnalyzer2 is 26, while eciCodeAnalyzer, declared much later, is 74; the digit in a
    ''' name has no bearing on its value.
    ''' </summary>
    eciCodeAnalyzer2
    eciSpellingChecker
    eciCodeStatistics

    eciOptions

    eciCloseCodeWindows
    eciCloseDesignerWindows
    eciCloseAllButActive

    eciWndLayoutManager

    eciNewProp
    eciNewMeth
    eciNewSql

    eciCollapseMember
    eciCollapseClass
    eciCollapseBlock
    eciCollapseRegions
    eciCollapseZones

    eciCodeCommentingConformity

    eciCodeExplorer

    eciProcedureSorter

    eciStandardsManager

    eciCollClass
    eciEH
    eciTryCatchManager

    eciAutoBackup

    eciRefresh
    eciPrint
    eciHelp

    eciGroupByBox

    eciCommentBlock
    eciUncommentBlock
    eciCopyToClipboard
    eciDelete
    eciViewDesigner

    eciGroupByThisField
    eciFindTypeRefs
    eciFindMemberRefs

    eciReviewStrings

    eciInsertBookmark
    eciFindBookmarks

    eciFoo

    eciCheckStandardsNow

    eciCodeFlow

    eciControlsTree

    eciCodeLibraryFolder
    eciCodeLibraryItem

    eciDesignerAssistant

    eciHotKeyDesigner

    eciPreviewXML

    eciCodeAnalyzer

    eciDesignerExplorer

    eciDesignerAnalyzer

    eciMultipleCopyAndPaste

    eciProperties

    eciBringToFront
    eciSendToBack

End Enum
