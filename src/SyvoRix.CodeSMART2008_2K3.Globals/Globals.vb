' Declares two enumerations: a language kind whose members are separate bit values, and a set of
' named numeric image identifiers. The imports also set up aliases for the IO environment,
' registry and logger types of the helper libraries.
Imports System.Windows.Forms
Imports System
Imports CSEnvirIO = AxCsTinyToolsNet.AxtIop.TinyToolsNetIO.IoEnvironment
Imports CsEnvironment = AxCsTinyToolsNet.AxtIop.TinyToolsNetIO.IoEnvironment
Imports CSEnvir = AxCsTinyToolsNet.AxtIop.TinyToolsNetIO.IoEnvironment
Imports Microsoft.VisualBasic
Imports SyvoRix.Utility
Imports CSReg = AxCsTinyToolsNet.AxtIop.TinyToolsNetIO.IoRegistry
Imports CSReg2 = AxCsSupportNet.AxtIop.SupportNetIO.IoRegistry
Imports EnvDTE
Imports CSLogger = AxVisualLogger.AxtIop.VisualLoggerIO.IoLogger

''' <summary>
''' Each value is a distinct power of two, so members can be combined with Or and tested with And;
''' for example, eltVBasic Or eltCSharp = 6, and 6 And eltCSharp = 4.
''' </summary>
Public Enum ELanguageType
    eltOther = 1
    eltVBasic = 2
    eltCSharp = 4
End Enum

''' <summary>
''' Members carry explicit, non-contiguous numbers, so a value cannot be inferred from its position,
''' and a new member must take a number not already used.
''' </summary>
Public Enum EResImage
    ''' <summary>
    ''' -1 lies outside every other value here, so it can stand for no image.
    ''' </summary>
    eciNone = -1
    eciAutoTextManager = 200
    eciCodeLibraryManager = 201
    eciChangeNameAndText = 202
    eciCustomCodeInsert = 203
    eciCustomCodeRemove = 204
    eciSmartCopy = 205
    eciGoToControl = 206
    eciMemberHeader = 207
    eciCommentTemplates = 208
    eciCommentRemove = 209
    eciCodeReformatter = 210
    eciExtendedFind = 211
    eciExtendedFind1 = 212
    eciExtendedFind2 = 213
    eciControlStyleManager = 214
    eciCopyControlWithCode = 215
    eciPasteControlWithCode = 216
    eciTabOrderDesigner = 217
    eciTaskList = 218
    eciTaskListTeamMembers = 219
    eciTips = 220
    eciCodeAnalyzer2 = 221
    eciSpellingChecker = 222
    eciSpellingCheckerTab = 223
    eciCodeStatistics = 224
    eciOptions = 225
    eciCloseCodeWindows = 226
    eciCloseDesignerWindows = 227
    eciCloseAllButActive = 228
    eciWndLayoutManager = 229
    eciNewProp = 230
    eciNewMeth = 231
    eciNewCClass = 232
    eciNewSql = 233
    eciSwitchAssignmentValues = 234
    eciCollapseMember = 235
    eciCollapseClass = 236
    eciCollapseBlock = 237
    eciCollapseRegions = 238
    eciCollapseZones = 239
    eciCodeCommentingConformity = 240
    ''' <summary>
    ''' eciCreateRegion (312) and eciCreateZone (311) are declared out of numeric order, because
    ''' only the assigned numbers matter.
    ''' </summary>
    eciCreateRegion = 312
    eciCreateZone = 311
    eciCodeExplorer = 242
    eciWorkbench = 267
    eciProcedureSorter = 243
    eciStandardsManager = 244
    eciCollClass = 245
    eciEH = 246
    eciDefTryCatch = 247
    eciTryCatch = 248
    eciTryCatchBulk = 266
    eciTryCatchManager = 249
    eciAutoBackup = 250
    eciRefresh = 251
    eciPrint = 252
    eciHelp = 253
    eciGroupByBox = 254
    eciCommentBlock = 255
    eciUncommentBlock = 256
    eciCopyToClipboard = 257
    eciInsertClass = 258
    eciDelete = 259
    eciViewCode = 260
    eciViewDesigner = 261
    eciGroupByThisField = 262
    eciOpenItem = 263
    eciFindTypeRefs = 264
    eciFindMemberRefs = 265
    eciReviewStrings = 269
    eciImplementInterface = 271
    eciImplementCSharpEventDefinition = 272
    eciInsertCustomExceptionClass = 273
    eciInsertBookmark = 275
    eciFindBookmarks = 276
    eciFoo = 300
    eciCheckStandardsNow = 301
    eciCodeFlow = 302
    eciDesignerExplorer = 303
    eciCodeLibraryFolder = 304
    eciCodeLibraryItem = 305
    eciTextSuggest = 306
    eciCodeViewAssistant = 307
    eciDesignerAssistant = 308
    eciHotKeyDesigner = 309
    eciShowDifferences = 310
    eciGoToCodeStartPoint = 313
    eciGoToCodeEndPoint = 314
    eciPreviewXML = 315
    eciXMLAnalyzer = 316
    eciFindLocally = 317
    eciCodeAnalyzer = 318
    ''' <summary>
    ''' Numbering skips 319 between eciCodeAnalyzer and eciDesignerAnalyzer.
    ''' </summary>
    eciDesignerAnalyzer = 320
    eciMultipleCopyAndPaste = 321
End Enum
