Option Strict On
Option Explicit On
Option Infer Off

Imports SyvoRix.CodeSMART10.Connector.AppCommandbars


' The following declares all the SubSystems commandbar classes.
'  Each subsystem is a CodeSMART functional feature.

Friend Structure SubsystemCommandbars

#Region "Commandbar objects declarations"

  '  Project SyvoRix.CodeSMART10.Connector'
  '  -------------------------------------'
  '  'SubSystemCommandbars.vb'

  '// 'Managers.' commandbar.
  Public oCbrManagers As CbrManagers

  '// CodeWindowNames.vb'

  '// 'Extended Find.' commandbar.
  Public oCbrExtendedFind As CbrExtendedFind

  '  'CodeWindow/ErrorHandling/ErrHandlingCbrs.vb'

  '// 'Error Handling.' commandbar.
  Public oCbrErrorHandling As CbrErrorHandling

  '  'CodeWindow/WindowLayouts/WindowLayoutsCbrs.vb'

  '// 'Window layout.' commandbar.
  Public oCbrWindowLayouts As CbrWindowLayouts

  '  'CodeWindow/McpBuffers/McpBuffersCbrs.vb'

  '// 'FIFO/LIFO Buffers.' commandbar.
  Public oCbrMcpBuffers As CbrMcpBuffers

  '  'CodeWindow/Comments/CommentingToolsCbrs.vb'

  '// 'Commenting.' commandbar.
  Public oCbrCommentingTools As CbrCommentingTools

  '// 'XmlComments.' commandbar.
  Public oCbrXMLComments As CbrXMLComments

  '  'CodeWindow/Outlining/OutliningCbrs.vb'

  '// 'Outlining.' commandbar.
  Public oCbrOutlining As CbrOutlining

  '  'CodeWindow/CodeBuilders/CodeBuildersCbrs.vb'

  '// 'Code Builders.' commandbar.
  Public oCbrCodeBuilders As CbrCodeBuilders

  '  'CodeWindow/CodeBuilders/AdvCodeBuildersCbrs.vb'

  '// 'Advanced Code Builders.' commandbar.
  Public oCbrAdvCodeBuilders As CbrAdvCodeBuilders

  '  'CodeWindow/CloseWindows/CloseWindowsCbrs.vb'

  '// 'Close Windows.' commandbar.
  Public oCbrCloseWindows As CbrCloseWindows

  '  'Designer/DesignerTools.vb'

  '// 'Designer Tools.' commandbar.
  Public oCbrDesignerTools As CbrDesignerTools

  '  'Options/CustomCode/CustomCodeLayouts.vb'

  '// 'Customizations.' commandbar.
  Public oCbrCustomCode As CbrCustomCode

  '  'Options/Standards/StandardsCbrs.vb'

  '// 'Standard names.' commandbar.
  Public oCbrStandards As CbrStandardNames

  '  'CodeWindow/Bookmarks/BookmarksCbrs.vb'

  '// 'Enhanced Bookmarks.' commandbar.
  Public oCbrBookmarks As CbrBookmarks

  '  'CodeWindow/CodeFlow/CodeFlowCbrs.vb'

  '// 'Code Flow.' commandbar.
  Public oCbrCodeFlow As CbrCodeFlow

#End Region ' Commandbar objects declarations

#Region " Methods "

  '  Procedure SubsystemCommandbars.Init
  '********
  '  DESCRIPTION: CodeSMART Subsystem Commandbars initialization.
  '********
  Public Sub Init()

    '  'SubSystemCommandbars.vb'
    oCbrManagers = New CbrManagers()

    '  'SubSystemCommandbars.vb'
    oCbrExtendedFind = New CbrExtendedFind()

    '// 'Error Handling.' commandbar.
    oCbrErrorHandling = New CbrErrorHandling()

    '// 'Window layout.' commandbar.
    oCbrWindowLayouts = New CbrWindowLayouts()

    '  'FIFO/LIFO Buffers.' commandbar.
    oCbrMcpBuffers = New CbrMcpBuffers()

    '  'Commenting.' commandbar.
    oCbrCommentingTools = New CbrCommentingTools()

    '// 'XmlComments.' commandbar.
    oCbrXMLComments = New CbrXMLComments()

    '// 'Outlining.' commandbar.
    oCbrOutlining = New CbrOutlining()

    '  'Code Builders.' commandbar.
    oCbrCodeBuilders = New CbrCodeBuilders()

    '  'Advanced Code Builders.' commandbar.
    oCbrAdvCodeBuilders = New CbrAdvCodeBuilders()

    '  'Close Windows.' commandbar.
    oCbrCloseWindows = New CbrCloseWindows()

    '// 'Designer Tools.' commandbar.
    oCbrDesignerTools = New CbrDesignerTools()

    '// 'Customizations.' commandbar.
    oCbrCustomCode = New CbrCustomCode()

    '// 'Standard names.' commandbar.
    oCbrStandards = New CbrStandardNames()

    '  'Enhanced Bookmarks.' commandbar.
    oCbrBookmarks = New CbrBookmarks()

    '  'Code Flow.' commandbar.
    oCbrCodeFlow = New CbrCodeFlow()

    End Sub ' SubsystemCommandbars.Init

  '  Procedure SubsystemCommandbars.Destroy
  '********
  '  DESCRIPTION: CodeSMART Subsystem Commandbars destroy.
  '********
  Public Sub Destroy()

    '  'SubSystemCommandbars.vb'
    oCbrManagers = Nothing

    '  'SubSystemCommandbars.vb'
    oCbrExtendedFind = Nothing

    '// 'Error Handling.' commandbar.
    oCbrErrorHandling = Nothing

    '// 'Window layout.' commandbar.
    oCbrWindowLayouts = Nothing

    '  'FIFO/LIFO Buffers.' commandbar.
    oCbrMcpBuffers = Nothing

    '  'Commenting.' commandbar.
    oCbrCommentingTools = Nothing

    '// 'XmlComments.' commandbar.
    oCbrXMLComments = Nothing

    '// 'Outlining.' commandbar.
    oCbrOutlining = Nothing

    '  'Code Builders.' commandbar.
    oCbrCodeBuilders = Nothing

    '  'Advanced Code Builders.' commandbar.
    oCbrAdvCodeBuilders = Nothing

    '  'Close Windows.' commandbar.
    oCbrCloseWindows = Nothing

    '// 'Designer Tools.' commandbar.
    oCbrDesignerTools = Nothing

    '// 'Customizations.' commandbar.
    oCbrCustomCode = Nothing

    '// 'Standard names.' commandbar.
    oCbrStandards = Nothing

    '  'Enhanced Bookmarks.' commandbar.
    oCbrBookmarks = Nothing

    '  'Code Flow.' commandbar.
    oCbrCodeFlow = Nothing

    End Sub ' SubsystemCommandbars.Destroy

#End Region ' Methods

End Structure ' SubsystemCommandbars
