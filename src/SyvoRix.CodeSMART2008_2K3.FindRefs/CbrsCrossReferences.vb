' Builds and drives a temporary popup command bar in the development environment that acts as the
' context menu for a find-references results grid. A caller constructs the class with the
' environment and add-in objects, calls Create once, then calls ShowPopup on each right-click,
' passing the grid's current state so each item can be enabled or relabelled before the menu
' appears. Menu clicks arrive through the WithEvents CommandBarEvents fields and are re-raised as
' this class's own events, so the owner never handles command bar objects directly. Shutdown
' removes the buttons and then the bar.
Option Strict On
Option Explicit On

#Region " Imports "
Imports EnvDTE
Imports System.IO
Imports GridEX20
Imports SyvoRix.CodeSMART2008_2K3.Globals
#End Region

Friend Class CbrsCrossReferences

#Region " Members "

#Region " Declarations "

#Region "--CommandBars--"
    ''' <summary>
    ''' The popup bar itself; it stays Nothing until Create succeeds, and ShowPopup does nothing
    ''' while it is Nothing.
    ''' </summary>
    Public cbMain As CommandBar

    ''' <summary>
    ''' Menu items read and changed by ShowPopup on every display; ShowPopup uses them without null
    ''' checks, so it relies on Create having produced them.
    ''' </summary>
    Public cbcSelect As CommandBarButton
    Public cbcRefresh As CommandBarButton
    Public cbcClear As CommandBarButton
    Public cbcLoadFile As CommandBarButton
    Public cbcSaveFile As CommandBarButton
    Public cbcGroupByThisFiled As CommandBarButton
    Public cbcGroupByBox As CommandBarButton
    Public cbcShowFields As CommandBarButton
    Public cbcGroupBy As CommandBarButton
    Public cbcSort As CommandBarButton
    Public cbcPrint As CommandBarButton
    Public cbcHide As CommandBarButton
#End Region

#End Region

#Region " Events "
    ''' <summary>
    ''' One event per menu item, raised by the matching Click handler below; the owner subscribes to
    ''' these instead of to the command bar.
    ''' </summary>
    Public Event ClickedBrowseInCode() 'cbcSelect
    Public Event ClickedRefresh() 'cbcRefresh
    Public Event ClickedClear() 'cbcClear
    Public Event ClickedLoadFile() 'cbcLoadFile
    Public Event ClickedSaveFile() 'cbcSaveFile
    ''' <summary>
    ''' Carries the hit information that ShowPopup stored in the button's Tag when the menu was
    ''' opened.
    ''' </summary>
    Public Event GroupByThisField(ByVal HitInfo As String)
    Public Event ClickedGroupByBox() 'cbcGroupByBox
    Public Event ClickedShowFileds() 'cbcShowFields
    Public Event ClickedGroupBy() 'cbcGroupBy
    Public Event ClickedSort() 'cbcSort
    Public Event ClickedPrintPreview() 'cbcPrint
    Public Event ClickedHide() 'cbcHide
#End Region

    ''' <summary>
    ''' Click sources for the buttons, paired with the cbc fields in each InitCommandBarButtonEx
    ''' call in Create.
    ''' </summary>
    Private WithEvents cbeSelect As CommandBarEvents
    Private WithEvents cbeRefresh As CommandBarEvents
    Private WithEvents cbeClear As CommandBarEvents
    Private WithEvents cbeLoadFile As CommandBarEvents
    Private WithEvents cbeSaveFile As CommandBarEvents
    Private WithEvents cbeGroupBy As CommandBarEvents
    Private WithEvents cbeGroupByThisFiled As CommandBarEvents
    Private WithEvents cbeGroupByBox As CommandBarEvents
    Private WithEvents cbeShowFields As CommandBarEvents
    Private WithEvents cbeSort As CommandBarEvents
    Private WithEvents cbePrint As CommandBarEvents
    Private WithEvents cbeHide As CommandBarEvents

    ''' <summary>
    ''' Needed after construction for the CommandBars collection in Create and the solution's
    ''' project count in ShowPopup.
    ''' </summary>
    Private dteMain As EnvDTE.DTE
    Private addInMain As EnvDTE.AddIn
    ''' <summary>
    ''' Only stores the references; no bar exists until Create is called.
    ''' </summary>
    Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn)
        dteMain = DteObject
        addInMain = AddInObject
    End Sub

    Public Sub Create()
        ' Guard so repeated calls do not add a second bar.
        If (cbMain Is Nothing) Then
            ' Adds a popup-positioned bar with the temporary flag set, so the host does not keep
            ' it between sessions.
            cbMain = CType(dteMain.CommandBars, CommandBars).Add("Find References CommandBar", MsoBarPosition.msoBarPopup, , True)
            If Not cbMain Is Nothing Then
                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcSelect, cbeSelect, "Bro&wse In Code", "Bro&wse In Code", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")

                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcLoadFile, cbeLoadFile, "&Load File", "&Load File", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, True, "", 0, "")
                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcSaveFile, cbeSaveFile, "Save &As...", "Save &As...", EResImage.eciNone, MsoButtonStyle.msoButtonIconAndCaption, False, "", 0, "")
                ' No resource image is passed for this item, yet its style shows an icon, so the
                ' icon is set directly through FaceId.
                cbcSaveFile.FaceId = 3

                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcRefresh, cbeRefresh, "&Refresh", "&Refresh", EResImage.eciRefresh, MsoButtonStyle.msoButtonIconAndCaption, True, "", 0, "")
                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcClear, cbeClear, "&Clear Results", "&Clear Results", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcPrint, cbePrint, "&Print", "&Print", EResImage.eciPrint, MsoButtonStyle.msoButtonIconAndCaption, True, "", 0, "")

                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcGroupByThisFiled, cbeGroupByThisFiled, "&Group By This Field", "&Group By This Field", EResImage.eciGroupByThisField, MsoButtonStyle.msoButtonIconAndCaption, True, "", 0, "")
                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcGroupByBox, cbeGroupByBox, "Group &By Box", "Group &By Box", EResImage.eciGroupByBox, MsoButtonStyle.msoButtonIconAndCaption, False, "", 0, "")

                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcShowFields, cbeShowFields, "Show &Fields...", "Show &Fields...", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, True, "", 0, "")
                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcGroupBy, cbeGroupBy, "Gr&oup By...", "Gr&oup By...", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcSort, cbeSort, "Sor&t By...", "Sor&t By...", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
                Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcHide, cbeHide, "&Hide", "&Hide", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, True, "", 0, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recomputes every item's state from the arguments before showing the menu, so nothing carries
    ''' over from an earlier display except the group-by button's Tag. HitExtraInfo must not be
    ''' Nothing, because its Length is read.
    ''' </summary>
    Public Sub ShowPopup(ByVal iHitTest As jgexHitTestConstants, _
                         ByVal Docked As Boolean, _
                         ByVal GroupByBoxVisible As Boolean, _
                         ByVal RowCount As Integer, _
                         ByVal IsRowSelected As Boolean, _
                         ByVal CanRefresh As Boolean, _
                         ByVal HitExtraInfo As String)
        If (Not cbMain Is Nothing) Then
            ' Most items need at least one project in the open solution.
            Dim hasProjects As Boolean = (dteMain.Solution.Projects.Count > 0)
            cbcSelect.Enabled = (hasProjects And IsRowSelected)
            cbcRefresh.Enabled = CanRefresh
            ' Clear needs both a project and at least one row; for example one project with
            ' RowCount 0 leaves it disabled.
            cbcClear.Enabled = (hasProjects And RowCount > 0)

            cbcLoadFile.Enabled = hasProjects

            ' Save and Print copy Clear's state, so they must be set after it; with RowCount 0 all
            ' three are disabled.
            cbcSaveFile.Enabled = cbcClear.Enabled
            cbcPrint.Enabled = cbcClear.Enabled

            ' An empty hit string means the click was not on a field, so the item is disabled with
            ' its default caption.
            If HitExtraInfo.Length = 0 Then
                cbcGroupByThisFiled.Caption = "&Group By This Field"
                cbcGroupByThisFiled.Enabled = False
            Else
                ' The first character, compared case-insensitively, picks the wording: "Col1"
                ' gives "&Group By This Field" and "xyz" gives "Don't &Group By This Field".
                If HitExtraInfo.ToUpper.StartsWith("C") Then
                    cbcGroupByThisFiled.Caption = "&Group By This Field"
                Else
                    cbcGroupByThisFiled.Caption = "Don't &Group By This Field"
                End If
                cbcGroupByThisFiled.Enabled = True
                ' The Click handler reads this Tag back, since the click event carries only the
                ' control.
                cbcGroupByThisFiled.Tag = HitExtraInfo
            End If
            ' IIf returns Object, so under Option Strict On the result must be cast back to
            ' MsoButtonState; the button shows pressed while the group-by box is visible.
            cbcGroupByBox.State = CType(IIf(GroupByBoxVisible, MsoButtonState.msoButtonDown, MsoButtonState.msoButtonUp), MsoButtonState)
            ' Displays the bar as a context menu at the mouse pointer.
            cbMain.ShowPopup()
        End If
    End Sub

    ''' <summary>
    ''' Removes the user interface only; the fields keep their references, so a later Create sees
    ''' cbMain set and builds nothing.
    ''' </summary>
    Public Sub Shutdown()
        DeleteMenuBar()
    End Sub

#Region " CbrProxy Functions "

    Private Sub DeleteMenuBar()

        ' Errors are ignored so one failing Delete does not stop the remaining buttons and the bar
        ' from being removed.
        On Error Resume Next

        If Not cbcSelect Is Nothing Then cbcSelect.Delete()
        If Not cbcRefresh Is Nothing Then cbcRefresh.Delete()
        If Not cbcClear Is Nothing Then cbcClear.Delete()
        If Not cbcLoadFile Is Nothing Then cbcLoadFile.Delete()
        If Not cbcSaveFile Is Nothing Then cbcSaveFile.Delete()
        If Not cbcGroupByThisFiled Is Nothing Then cbcGroupByThisFiled.Delete()
        If Not cbcGroupByBox Is Nothing Then cbcGroupByBox.Delete()
        If Not cbcShowFields Is Nothing Then cbcShowFields.Delete()
        If Not cbcGroupBy Is Nothing Then cbcGroupBy.Delete()
        If Not cbcSort Is Nothing Then cbcSort.Delete()
        If Not cbcPrint Is Nothing Then cbcPrint.Delete()
        If Not cbcHide Is Nothing Then cbcHide.Delete()

        ' The bar is deleted last, after its buttons.
        If Not cbMain Is Nothing Then
            cbMain.Delete()
        End If
    End Sub

    ''' <summary>
    ''' Each handler only re-raises its event and leaves handled and CancelDefault unchanged.
    ''' </summary>
    Private Sub cbeSelect_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeSelect.Click
        RaiseEvent ClickedBrowseInCode()
    End Sub

    Private Sub cbeRefresh_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeRefresh.Click
        RaiseEvent ClickedRefresh()
    End Sub

    Private Sub cbeClear_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeClear.Click
        RaiseEvent ClickedClear()
    End Sub

    Private Sub cbeLoadFile_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeLoadFile.Click
        RaiseEvent ClickedLoadFile()
    End Sub

    Private Sub cbeSaveFile_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeSaveFile.Click
        RaiseEvent ClickedSaveFile()
    End Sub

    Private Sub cbePrint_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbePrint.Click
        RaiseEvent ClickedPrintPreview()
    End Sub

    Private Sub cbeGroupByThisFiled_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeGroupByThisFiled.Click
        ' The clicked control is cast back to a button to read the Tag stored by ShowPopup; with
        ' Tag "Col1" this raises GroupByThisField("Col1").
        Dim btn As CommandBarButton = CType(CommandBarControl, CommandBarButton)
        ' An empty Tag raises nothing.
        If btn.Tag.Length > 0 Then
            RaiseEvent GroupByThisField(btn.Tag)
        End If
    End Sub

    Private Sub cbeGroupByBox_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeGroupByBox.Click
        RaiseEvent ClickedGroupByBox()
    End Sub

    Private Sub cbeShowFields_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeShowFields.Click
        RaiseEvent ClickedShowFileds()
    End Sub

    Private Sub cbeGroupBy_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeGroupBy.Click
        RaiseEvent ClickedGroupBy()
    End Sub

    Private Sub cbeSort_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeSort.Click
        RaiseEvent ClickedSort()
    End Sub

    ''' <summary>
    ''' Hide is forwarded the same way; acting on it is left to the subscriber.
    ''' </summary>
    Private Sub cbeHide_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeHide.Click
        RaiseEvent ClickedHide()
    End Sub

#End Region

#End Region

End Class
