' Numeric identifiers for the designer tool's commands; values 10 and 11 are not assigned, so
' ExpandAll starts at 12.
Namespace SubsystemDesigner
Friend Enum ECommandID
    GoToControl = 1
    ShowPropertiesWindow = 2
    ChangeNameAndText = 3
    RefreshTree = 4
    BringToFront = 5
    SendToBack = 6
    Delete = 7
    Options = 8
    SelectOnly = 9
    ExpandAll = 12
    CollapseAll = 13
    SortAlphabetic = 14
    SortTabOrder = 15
    SortWeight = 16
    OptionsFromControlPanel = 17
    MenuPopupAsked = 18
End Enum
End Namespace
