Namespace SubsystemDesigner
''' <summary>
''' The command numbers that the controls tree component (GalvaVan CControlsTree) and DesignerExplorer
''' exchange through ExecuteCommandAsked and ExecuteCommand. Members carry explicit values.
''' </summary>
Friend Enum ECommandID
    GoToComponentOnDesigner = 1
    ShowPropertiesWindow = 2
    ChangeNameAndText = 3
    RefreshTree = 4
    BringToFront = 5
    SendToBack = 6
    DeleteComponent = 7
    SelectComponent = 9
    SortByName = 14
    SortByTabOrder = 15
    SortByLocation = 16
    PopupShow = 18
    PopulateCombo = 19
    ShowCombo = 20
    HideCombo = 21
End Enum
End Namespace
