''' <summary>
''' The results pane of the extended find whose highlighting ResetHighlightSettings sets: the last search's results
''' are in pane 1, the search before it in pane 2.
''' </summary>
Public Enum SearchResMarker As Short
    ctSearchResLastResult = 1
    ctSearchResPreviousResult = 2
End Enum

''' <summary>
''' The commands that the code explorer (SolExplorer.SolutionExplorer.ExecuteCommand) runs on a project node:
''' 7 selects the node of the project item handed with it, as its SyncronizeWithCodeWindow sends it.
''' </summary>
Public Enum ProjectNodeCmdID As Short
    eLocateProjectItem = 7
End Enum
