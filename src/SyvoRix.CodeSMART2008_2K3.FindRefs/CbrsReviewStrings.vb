' Builds a popup command bar in the IDE for a string-review results grid, refreshes which of its
' buttons are usable each time it is shown, and turns each button click into a .NET event for the
' owning window. Create must run before ShowPopup, which does nothing while the bar is Nothing.
' Create hands each button field and its WithEvents CommandBarEvents field to
' CbrButtonInitializer.InitCommandBarButtonEx, and the Handles clauses below forward clicks on
' those event objects. Shutdown removes the buttons first and then the bar itself.
Option Strict On 
Option Explicit On 

Imports EnvDTE
Imports Microsoft.Office.Core
Imports System.Reflection
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports GridEX20
Imports System.Runtime.InteropServices

Friend Class CbrsReviewStrings
  ''' <summary>
  ''' The popup bar. It stays Nothing until Create runs, and both Create and ShowPopup test it
  ''' before doing anything.
  ''' </summary>
  Public cbMain As CommandBar
  Public cbcSelect As CommandBarButton
  Public cbcReplace As CommandBarButton
  Public cbcNew As CommandBarButton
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

  ''' <summary>
  ''' Gives access to the IDE's CommandBars collection in Create and to the open solution's project
  ''' count in ShowPopup.
  ''' </summary>
  Private dteMain As DTE
  Private addInMain As AddIn

#Region " Command Bar Events MUST BE declared WithEvents, AND members of the same level as the Commandbars "
  ''' <summary>
  ''' Raised from the click handlers below. Only GroupByThisField carries data: the hit string that
  ''' ShowPopup last stored in the button's Tag.
  ''' </summary>
  Public Event ClickedReplaceInCode()
  Public Event ClickedBrowseInCode()
  Public Event ClickedNew()
  Public Event ClickedRefresh()
  Public Event ClickedClear()
  Public Event ClickedLoadFile()
  Public Event ClickedSaveFile()
  Public Event ClickedPrintPreview()
  Public Event GroupByThisField(ByVal HitInfo As String)
  Public Event ClickedGroupByBox()
  Public Event ClickedShowFileds()
  Public Event ClickedGroupBy()
  Public Event ClickedSort()
  Public Event ClickedHide()

  ''' <summary>
  ''' A Handles clause only fires while its field refers to an event object, so a handler runs only
  ''' if its field was filled during Create.
  ''' </summary>
  Private WithEvents cbeReplace As CommandBarEvents
  Private WithEvents cbeSelect As CommandBarEvents
  Private WithEvents cbeNew As CommandBarEvents
  Private WithEvents cbeRefresh As CommandBarEvents
  Private WithEvents cbeClear As CommandBarEvents
  Private WithEvents cbeLoadFile As CommandBarEvents
  Private WithEvents cbeSaveFile As CommandBarEvents
  Private WithEvents cbePrint As CommandBarEvents
  Private WithEvents cbeGroupByThisFiled As CommandBarEvents
  Private WithEvents cbeGroupByBox As CommandBarEvents
  Private WithEvents cbeShowFields As CommandBarEvents
  Private WithEvents cbeGroupBy As CommandBarEvents
  Private WithEvents cbeSort As CommandBarEvents
  Private WithEvents cbeHide As CommandBarEvents
#End Region

  ''' <summary>
  ''' Only stores the IDE and add-in objects. Nothing is built until Create is called.
  ''' </summary>
  Public Sub New(ByVal DteObject As DTE, ByVal AddInObject As AddIn)
    MyBase.New()
    dteMain = DteObject
    addInMain = AddInObject
  End Sub

  ''' <summary>
  ''' Calling Create more than once is harmless: once cbMain is set, later calls skip the whole
  ''' block and no duplicate buttons are made.
  ''' </summary>
  Public Sub Create()
    If cbMain Is Nothing Then
      ' The bar is added as msoBarPopup so that cbMain.ShowPopup can open it as a context menu.
      ' The final True is the Office Temporary flag.
      cbMain = CType(CType(dteMain.CommandBars, CommandBars).Add("Strings Review CommandBar", MsoBarPosition.msoBarPopup, Type.Missing, True), CommandBar)
      If (Not cbMain Is Nothing) Then
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcSelect, cbeSelect, "Bro&wse In Code", "Bro&wse In Code", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, True, "", 0, "")
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcNew, cbeNew, "&New Search", "&New Search", EResImage.eciReviewStrings, MsoButtonStyle.msoButtonIconAndCaption, True, "", 0, "")
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcLoadFile, cbeLoadFile, "&Load File", "&Load File", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcSaveFile, cbeSaveFile, "Save &As...", "Save &As...", EResImage.eciNone, MsoButtonStyle.msoButtonIconAndCaption, False, "", 0, "")
        ' Save As is given no resource image, yet its style shows an icon, so a built-in Office
        ' face is assigned here after the button exists.
        cbcSaveFile.FaceId = 3
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcRefresh, cbeRefresh, "&Refresh", "&Refresh", EResImage.eciRefresh, MsoButtonStyle.msoButtonIconAndCaption, True, "", 0, "")
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcClear, cbeClear, "&Clear Results", "&Clear Results", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcPrint, cbePrint, "&Print", "&Print", EResImage.eciPrint, MsoButtonStyle.msoButtonIconAndCaption, True, "", 0, "")
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcGroupByThisFiled, cbeGroupByThisFiled, "&Group By This Field", "&Group By This Field", EResImage.eciGroupByThisField, MsoButtonStyle.msoButtonIconAndCaption, True, "", 0, "")
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcGroupByBox, cbeGroupByBox, "Group &By Box", "Group &By Box", EResImage.eciGroupByBox, MsoButtonStyle.msoButtonIconAndCaption, False, "", 0, "")
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcShowFields, cbeShowFields, "Show &Fields...", "Show &Fields...", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, True, "", 0, "")
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcGroupBy, cbeGroupBy, "Gr&oup By...", "Gr&oup By...", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcSort, cbeSort, "Sor&t By...", "Sor&t By...", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, False, "", 0, "")
        CbrButtonInitializer.InitCommandBarButtonEx(dteMain, addInMain, cbMain, cbcHide, cbeHide, "&Hide", "&Hide", EResImage.eciNone, MsoButtonStyle.msoButtonCaption, True, "", 0, "")
      End If
    End If
  End Sub

  ''' <summary>
  ''' Enabled states are worked out again on every call from the values passed in. Example: with
  ''' projects loaded, RowCount 0 and no row selected, New and Load are enabled, while Browse,
  ''' Clear, Save and Print are disabled.
  ''' </summary>
  Public Sub ShowPopup(ByVal iHitTest As jgexHitTestConstants, ByVal Docked As Boolean, ByVal GroupByBoxVisible As Boolean, ByVal RowCount As Integer, ByVal IsRowSelected As Boolean, ByVal CanRefresh As Boolean, ByVal HitExtraInfo As String)
    If (Not cbMain Is Nothing) Then
      ' Every project-dependent button uses this flag, so with an empty solution only Refresh
      ' (following CanRefresh) and the buttons not set here stay usable.
      Dim hasProjects As Boolean = dteMain.Solution.Projects.Count > 0
      cbcSelect.Enabled = (hasProjects And IsRowSelected)
      cbcNew.Enabled = hasProjects
      cbcRefresh.Enabled = CanRefresh
      cbcClear.Enabled = (hasProjects And RowCount > 0)
      cbcLoadFile.Enabled = hasProjects
      ' Save and Print copy Clear's state, so this must come after the Clear line: both need
      ' projects and at least one row.
      cbcSaveFile.Enabled = cbcClear.Enabled
      cbcPrint.Enabled = cbcClear.Enabled
      ' HitExtraInfo is read through .Length, so callers must pass an empty string rather than
      ' Nothing when the click hit no field.
      If HitExtraInfo.Length = 0 Then
        cbcGroupByThisFiled.Caption = "&Group By This Field"
        cbcGroupByThisFiled.Enabled = False
      Else
        ' The first letter, in either case, picks the caption: "c…" or "C…" gives "Group By This
        ' Field", and any other non-empty string gives "Don't Group By This Field".
        If HitExtraInfo.ToUpper.StartsWith("C") Then
          cbcGroupByThisFiled.Caption = "&Group By This Field"
        Else
          cbcGroupByThisFiled.Caption = "Don't &Group By This Field"
        End If
        cbcGroupByThisFiled.Enabled = True
        ' The click handler reads this Tag back. On the empty-hit branch the Tag is left
        ' unchanged, but the button is disabled there.
        cbcGroupByThisFiled.Tag = HitExtraInfo
      End If
      ' IIf returns Object, so the CType is required under Option Strict to assign the
      ' MsoButtonState.
      cbcGroupByBox.State = CType(IIf(GroupByBoxVisible, MsoButtonState.msoButtonDown, MsoButtonState.msoButtonUp), MsoButtonState)
      cbMain.ShowPopup()
    End If
  End Sub

  ''' <summary>
  ''' Nothing is reset after deletion, so a Create call after Shutdown finds cbMain still set and
  ''' does not rebuild the bar.
  ''' </summary>
  Public Sub Shutdown()
    DeleteMenuBar()
  End Sub

#Region " Called From Function Shutdown "
  Private Sub DeleteMenuBar()
    ' Resume Next lets every remaining Delete run even if one control was already removed or
    ' fails. The controls are deleted before their parent bar.
    On Error Resume Next
    If (Not cbcSelect Is Nothing) Then cbcSelect.Delete()
    If (Not cbcNew Is Nothing) Then cbcNew.Delete()
    If (Not cbcRefresh Is Nothing) Then cbcRefresh.Delete()
    If (Not cbcClear Is Nothing) Then cbcClear.Delete()
    If (Not cbcLoadFile Is Nothing) Then cbcLoadFile.Delete()
    If (Not cbcSaveFile Is Nothing) Then cbcSaveFile.Delete()
    If (Not cbcGroupByThisFiled Is Nothing) Then cbcGroupByThisFiled.Delete()
    If (Not cbcGroupByBox Is Nothing) Then cbcGroupByBox.Delete()
    If (Not cbcShowFields Is Nothing) Then cbcShowFields.Delete()
    If (Not cbcGroupBy Is Nothing) Then cbcGroupBy.Delete()
    If (Not cbcSort Is Nothing) Then cbcSort.Delete()
    If (Not cbcPrint Is Nothing) Then cbcPrint.Delete()
    If (Not cbcHide Is Nothing) Then cbcHide.Delete()

    If (cbMain IsNot Nothing) Then cbMain.Delete()
  End Sub
#End Region

#Region " Command Bar Events "
  ''' <summary>
  ''' Each handler ignores handled and CancelDefault and simply raises the matching public event.
  ''' </summary>
  Private Sub cbeSelect_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeSelect.Click
    RaiseEvent ClickedBrowseInCode()
  End Sub
  Private Sub cbeNew_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeNew.Click
    RaiseEvent ClickedNew()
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
    ' The Print button raises the print-preview event rather than a direct print event.
    RaiseEvent ClickedPrintPreview()
  End Sub
  ''' <summary>
  ''' The field to group by comes from the clicked control's Tag, set in ShowPopup. An empty Tag
  ''' raises nothing.
  ''' </summary>
  Private Sub cbeGroupByThisFiled_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeGroupByThisFiled.Click
    Dim cbc As CommandBarButton = CType(CommandBarControl, CommandBarButton)
    If (cbc.Tag.Length > 0) Then
      RaiseEvent GroupByThisField(cbc.Tag)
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
  Private Sub cbeReplace_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles cbeReplace.Click
    RaiseEvent ClickedReplaceInCode()
  End Sub
#End Region

End Class
