Namespace SubsystemDesigner
''' <summary>
''' The command numbers that the controls tree component (AxCsControlsTreeNet2K3 CControlsTree) and DesignerExplorer
''' exchange through ExecuteCommandAsked and ExecuteCommand, numbered as in the other editions.
''' </summary>
Friend Enum ECommandID
    GoToControl = 1
    ShowProperties = 2
    ChangeNameAndText = 3
    Refresh = 4
    BringToFront = 5
    SendToBack = 6
    Delete = 7
    SelectComponent = 9
    ExpandToLevel1 = 10
    ExpandToLevel2 = 11
    ExpandAll = 12
    SortAlphabetic = 14
    SortTabOrder = 15
    SortWeight = 16
    ShowPopup = 18
End Enum
End Namespace
