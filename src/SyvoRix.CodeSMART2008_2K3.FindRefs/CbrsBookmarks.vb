' Builds a right-click popup menu for a bookmarks results grid on the host's command bars, and
' passes each button click on to the owner as a simple event. The owner constructs it with the DTE
' and add-in objects and calls Create once. It then calls ShowPopup on each right-click, passing
' the grid's current state, and calls Shutdown to remove the buttons and the bar. Create hands
' each button field and its event field to the shared initializer, and ShowPopup and DeleteMenuBar
' then work on those button fields. The group-by-this-field click handler reads back the Tag that
' ShowPopup stored on its button.
Option Strict On
Option Explicit On
Imports GridEX20
Imports SyvoRix.Utility

Friend Class CbrsBookmarks

    ''' <summary>
    ''' Create uses this host object for its CommandBars collection, and ShowPopup uses it for the
    ''' Solution's project count.
    ''' </summary>
    Private dteMain As EnvDTE.DTE
    Private addInMain As EnvDTE.AddIn

    ''' <summary>
    ''' Stays Nothing until Create succeeds. Create and ShowPopup both check it, so Create runs only
    ''' once and ShowPopup does nothing before Create.
    ''' </summary>
    Public cbMain As CommandBar
    ''' <summary>
    ''' Each of these is passed to the initializer together with its button. The Handles clauses
    ''' below tie its Click to a handler that raises the matching public event.
    ''' </summary>
    Private WithEvents cbeRefresh As EnvDTE.CommandBarEvents
    Private WithEvents cbeSelect As EnvDTE.CommandBarEvents
    Private WithEvents cbeClear As EnvDTE.CommandBarEvents
    Private WithEvents cbeNew As EnvDTE.CommandBarEvents
    Private WithEvents cbeLoadFile As EnvDTE.CommandBarEvents
    Private WithEvents cbeSaveFile As EnvDTE.CommandBarEvents
    Private WithEvents cbePrint As EnvDTE.CommandBarEvents
    Private WithEvents cbeGroupByThisFiled As EnvDTE.CommandBarEvents
    Private WithEvents cbeGroupByBox As EnvDTE.CommandBarEvents
    Private WithEvents cbeShowFields As EnvDTE.CommandBarEvents
    Private WithEvents cbeGroupBy As EnvDTE.CommandBarEvents
    Private WithEvents cbeSort As EnvDTE.CommandBarEvents
    Private WithEvents cbeHide As EnvDTE.CommandBarEvents

    ''' <summary>
    ''' ShowPopup rewrites the Enabled state of these buttons before every display, so any change
    ''' made to them from outside lasts only until the next popup.
    ''' </summary>
    Public cbcSelect As CommandBarButton
    Public cbcRefresh As CommandBarButton
    Public cbcClear As CommandBarButton
    Public cbcNew As CommandBarButton
    Public cbcLoadFile As CommandBarButton
    Public cbcSaveFile As CommandBarButton
    Public cbcGroupByThisFiled As CommandBarButton
    Public cbcGroupByBox As CommandBarButton
    Public cbcShowFields As CommandBarButton
    Public cbcGroupBy As CommandBarButton
    Public cbcSort As CommandBarButton
    Public cbcPrint As CommandBarButton
    Public cbcHide As CommandBarButton

    Public Event ClickedRefresh()
    Public Event ClickedBrowseInCode()
    Public Event ClickedClear()
    Public Event ClickedNew()
    Public Event ClickedLoadFile()
    Public Event ClickedSaveFile()
    ''' <summary>
    ''' The argument is the hit-info string that ShowPopup stored in the button's Tag, passed on
    ''' unchanged.
    ''' </summary>
    Public Event GroupByThisField(ByVal HitInfo As String)
    Public Event ClickedGroupByBox()
    Public Event ClickedShowFileds()
    Public Event ClickedGroupBy()
    Public Event ClickedSort()
    Public Event ClickedHide()
    Public Event ClickedPrintPreview()

    ''' <summary>
    ''' Only stores the host objects. No command bar exists until Create is called.
    ''' </summary>
    Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn)
        dteMain = DteObject
        addInMain = AddInObject
    End Sub

    Public Sub Create()
        If Not (cbMain Is Nothing) Then Exit Sub
        ' The bar is added as a popup and marked temporary (the fourth argument of
        ' CommandBars.Add). The host therefore does not keep it between sessions, and Create must
        ' run again on each load.
        cbMain = CType(dteMain.CommandBars, CommandBars).Add("Bookmarks CommandBar", MsoBarPosition.msoBarPopup, , True)
        If Not (cbMain Is Nothing) Then
            ' The order of these calls sets the order of the items on the popup.
            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcSelect, cbeSelect, "Bro&wse In Code", "Bro&wse In Code", Globals.EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcNew, cbeNew, "&New Find Bookmarks...", "&New Find Bookmarks", CType(263, Globals.EResImage), MsoButtonStyle.msoButtonIconAndCaption, True, "", 0, "")
            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcLoadFile, cbeLoadFile, "&Load File", "&Load File", Globals.EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcSaveFile, cbeSaveFile, "Save &As...", "Save &As...", Globals.EResImage.eciNone, MsoButtonStyle.msoButtonIconAndCaption, False, "", 0, "")
            ' Set after initialization, so this built-in face replaces whatever face the
            ' initializer left on the button, because no resource image is passed for it.
            cbcSaveFile.FaceId = 3

            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcRefresh, cbeRefresh, "&Refresh", "&Refresh", Globals.EResImage.eciRefresh, MsoButtonStyle.msoButtonIconAndCaption, True, "", 0, "")
            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcClear, cbeClear, "&Clear Results", "&Clear Results", Globals.EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcPrint, cbePrint, "&Print", "&Print", Globals.EResImage.eciPrint, MsoButtonStyle.msoButtonIconAndCaption, True, "", 0, "")

            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcGroupByThisFiled, cbeGroupByThisFiled, "&Group By This Field", "&Group By This Field", Globals.EResImage.eciGroupByThisField, MsoButtonStyle.msoButtonIconAndCaption, True, "", 0, "")
            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcGroupByBox, cbeGroupByBox, "Group &By Box", "Group &By Box", Globals.EResImage.eciGroupByBox, MsoButtonStyle.msoButtonIconAndCaption, False, "", 0, "")

            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcShowFields, cbeShowFields, "Show &Fields...", "Show &Fields...", Globals.EResImage.eciNone, MsoButtonStyle.msoButtonCaption, True, "", 0, "")
            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcGroupBy, cbeGroupBy, "Gr&oup By...", "Gr&oup By...", Globals.EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcSort, cbeSort, "Sor&t By...", "Sor&t By...", Globals.EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
            Globals.CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcHide, cbeHide, "&Hide", "&Hide", Globals.EResImage.eciNone, MsoButtonStyle.msoButtonCaption, True, "", 0, "")
        End If
    End Sub

    ''' <summary>
    ''' Sets each button's enabled state, the caption and Tag of the group-by-this-field button, and
    ''' the pressed state of the group-by-box toggle from the grid state passed in, then shows the
    ''' bar. HitExtraInfo must not be Nothing, because its Length is read.
    ''' </summary>
    Public Sub ShowPopup(ByVal iHitTest As jgexHitTestConstants, _
                        ByVal Docked As Boolean, _
                        ByVal GroupByBoxVisible As Boolean, _
                        ByVal RowCount As Integer, _
                        ByVal IsRowSelected As Boolean, _
                        ByVal CanRefresh As Boolean, _
                        ByVal HitExtraInfo As String)

        If cbMain Is Nothing Then Exit Sub

        ' With no solution loaded, or with an empty one, the count is 0 and every
        ' project-dependent item is disabled. Refresh depends only on CanRefresh.
        Dim hasProjects As Boolean = dteMain.Solution.Projects.Count > 0

        cbcSelect.Enabled = hasProjects And IsRowSelected
        cbcNew.Enabled = hasProjects
        cbcRefresh.Enabled = CanRefresh
        ' For example, with two projects loaded and RowCount 0, Clear is disabled, and so are Save
        ' As and Print below. Browse In Code also needs a selected row.
        cbcClear.Enabled = hasProjects And RowCount > 0
        cbcLoadFile.Enabled = hasProjects
        ' Copies Clear's result, so this must come after the assignment to cbcClear.Enabled.
        cbcSaveFile.Enabled = cbcClear.Enabled
        cbcPrint.Enabled = cbcClear.Enabled

        ' An empty hit string disables the item and leaves its Tag untouched, so an older Tag may
        ' remain, but the button can't be clicked.
        If HitExtraInfo.Length = 0 Then
            cbcGroupByThisFiled.Caption = "&Group By This Field"
            cbcGroupByThisFiled.Enabled = False
        Else
            ' The check is case-insensitive on the first character: "c..." or "C..." gives the
            ' group-by caption, and any other first character gives the "Don't" caption. The same
            ' string goes out in the event, so the receiver can make the same choice.
            If HitExtraInfo.ToUpper.StartsWith("C") Then
                cbcGroupByThisFiled.Caption = "&Group By This Field"
            Else
                cbcGroupByThisFiled.Caption = "Don't &Group By This Field"
            End If
            cbcGroupByThisFiled.Enabled = True
            cbcGroupByThisFiled.Tag = HitExtraInfo
        End If

        ' Under Option Strict On, the CType is needed because IIf returns Object. Down shows the
        ' toggle as pressed while the group-by box is visible.
        cbcGroupByBox.State = CType(IIf(GroupByBoxVisible, MsoButtonState.msoButtonDown, MsoButtonState.msoButtonUp), MsoButtonState)

        cbMain.ShowPopup()
    End Sub

    ''' <summary>
    ''' Removes all popup controls and the bar. The owner calls it when unloading.
    ''' </summary>
    Public Sub Shutdown()
        DeleteMenuBar()
    End Sub

    Private Sub DeleteMenuBar()
        ' Lets each Delete still run when an earlier Delete, or the bar removal, raises an error.
        On Error Resume Next
        If Not (cbcSelect Is Nothing) Then cbcSelect.Delete()
        If Not (cbcNew Is Nothing) Then cbcNew.Delete()
        If Not (cbcRefresh Is Nothing) Then cbcRefresh.Delete()
        If Not (cbcClear Is Nothing) Then cbcClear.Delete()
        If Not (cbcLoadFile Is Nothing) Then cbcLoadFile.Delete()
        If Not (cbcSaveFile Is Nothing) Then cbcSaveFile.Delete()
        If Not (cbcGroupByThisFiled Is Nothing) Then cbcGroupByThisFiled.Delete()
        If Not (cbcGroupByBox Is Nothing) Then cbcGroupByBox.Delete()
        If Not (cbcShowFields Is Nothing) Then cbcShowFields.Delete()
        If Not (cbcGroupBy Is Nothing) Then cbcGroupBy.Delete()
        If Not (cbcSort Is Nothing) Then cbcSort.Delete()
        If Not (cbcPrint Is Nothing) Then cbcPrint.Delete()
        If Not (cbcHide Is Nothing) Then cbcHide.Delete()

        ' The bar is deleted last, after its buttons.
        If Not (cbMain Is Nothing) Then cbMain.Delete()
    End Sub

    ''' <summary>
    ''' Each click handler ignores handled and CancelDefault and only re-raises the click as the
    ''' matching public event.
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

    ''' <summary>
    ''' The Print item raises ClickedPrintPreview, and what happens next is up to the owner.
    ''' </summary>
    Private Sub cbePrint_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbePrint.Click
        RaiseEvent ClickedPrintPreview()
    End Sub

    Private Sub cbeGroupByThisFiled_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeGroupByThisFiled.Click
        ' The control passed in is the clicked button, so its Tag holds the hit string that
        ' ShowPopup set on it.
        Dim button As CommandBarButton = CType(CommandBarControl, CommandBarButton)
        ' An empty Tag raises no event, so the owner never receives an empty field string.
        If button.Tag.Length > 0 Then
            RaiseEvent GroupByThisField(button.Tag)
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

    Private Sub cbeHide_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeHide.Click
        RaiseEvent ClickedHide()
    End Sub

    ''' <summary>
    ''' Raises ClickedNew, which the owner handles to start a new find-bookmarks run.
    ''' </summary>
    Private Sub cbeNew_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeNew.Click
        RaiseEvent ClickedNew()
    End Sub
End Class
