''' <summary>
''' The two Find &amp; Replace result panes, by the number that CExtFind takes for a pane and that the
''' settings key "P2" holds for the pane activated last.
''' </summary>
Public Enum ePanes As Short
    P1 = 1
    P2 = 2
End Enum
