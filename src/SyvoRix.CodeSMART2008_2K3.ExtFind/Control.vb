' The names of the add-in's commands that ExtendedFind handles (as 016's command bars name them), written from its
' callers (Control.<name>.ToString()); not in the repository.
Friend Enum Control
    FindAndReplace1
    FindAndReplace2
    ResultPane_BrowseInCode
    ResultPane_Clear
    ResultPane_GroupBy
    ResultPane_GrouByBox
    ResultPane_GroupByField
    ResultPane_Hide
    ResultPane_LoadFile
    ResultPane_Print
    ResultPane_Refresh
    ResultPane_SaveFile
    ResultPane_ShowFields
    ResultPane_SortBy
    ResultPane_OpenAll
End Enum
