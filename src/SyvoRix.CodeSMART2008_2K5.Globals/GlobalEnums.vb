''' <summary>
''' The languages a document can be written in. Bits, so eltVbNetCBoth holds both .NET languages
''' and Utils.IsActiveDocumentLanguageSupported tests a language against a set of them.
''' </summary>
Public Enum ELanguageType
    eltUnknown = 0
    eltOther = 1
    eltVBasic = 2
    eltCSharp = 4
    eltVbNetCBoth = eltVBasic Or eltCSharp
End Enum

''' <summary>
''' The image of a command: CmbUtils and CbrButtonInitializer hand the number on as the bitmap ID
''' of a named command and pick the picture and mask by it. Numbers as in the 2003 edition's
''' Globals; the images that edition lacks follow from 322 on.
''' </summary>
Public Enum EResImage
    eciNone = -1
    eciAutoTextManager = 200
    eciCodeLibraryManager = 201
    eciChangeNameAndText = 202
    eciCustomCodeInsert = 203
    eciGoToControl = 206
    eciCommentTemplates = 208
    eciCodeReformatter = 210
    eciExtendedFind = 211
    eciExtendedFind1 = 212
    eciExtendedFind2 = 213
    eciTabOrderDesigner = 217
    eciSpellingChecker = 222
    eciCodeStatistics = 224
    eciOptions = 225
    eciCloseDesignerWindows = 227
    eciCloseAllButActive = 228
    eciNewProp = 230
    eciNewMeth = 231
    eciNewCClass = 232
    eciSwitchAssignmentValues = 234
    eciCodeCommentingConformity = 240
    eciCreateRegion = 312
    eciCreateZone = 311
    eciCodeExplorer = 242
    eciWorkbench = 267
    eciProcedureSorter = 243
    eciStandardsManager = 244
    eciDefTryCatch = 247
    eciTryCatchBulk = 266
    eciTryCatchManager = 249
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
    eciGroupByThisField = 262
    eciOpenItem = 263
    eciFindTypeRefs = 264
    eciReviewStrings = 269
    eciImplementInterface = 271
    eciImplementCSharpEventDefinition = 272
    eciInsertCustomExceptionClass = 273
    eciInsertBookmark = 275
    eciFindBookmarks = 276
    eciCodeFlow = 302
    eciDesignerExplorer = 303
    eciCodeLibraryFolder = 304
    eciCodeLibraryItem = 305
    eciTextSuggest = 306
    eciCodeViewAssistant = 307
    eciHotKeyDesigner = 309
    eciShowDifferences = 310
    eciGoToCodeStartPoint = 313
    eciGoToCodeEndPoint = 314
    eciPreviewXML = 315
    eciXMLAnalyzer = 316
    eciCodeAnalyzer = 318
    eciDesignerAnalyzer = 320
    eciMultipleCopyAndPaste = 321
    eciAddExistingItem = 322
    eciAddNewItem = 323
    eciAddNewSolFolder = 324
    eciBringToFront = 325
    eciControlsTree = 326
    eciExtendedFindLocally = 327
    eciProperties = 328
    eciSendToBack = 329
    eciUnhideFolders = 330
End Enum
