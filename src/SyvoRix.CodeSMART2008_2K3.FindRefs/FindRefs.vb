' Wraps two result panes shown in Visual Studio tool windows: a strings review pane around
' GarveRix.CRevStr and a find references pane around GarveRix.CBrowser. Both classes follow the
' same lifecycle. The constructor stores the DTE, the add-in, two settings objects and a DAO
' workspace. CreateWindow later builds the pane object, passes those references to Init and reads
' the host window from WindowObject. Named commands reach HandleCommand and are turned into
' integer codes for ExecuteCommand. The pane's FindMenuPopupAsked event is forwarded to
' ResultPanes.ShowPopup, and Shutdown releases the pane object. CrossReferences also listens for
' solutions being opened so it can reload the pane's combo history.
#Region "Options"

	Option Strict On
	Option Explicit On

#End Region

Imports SyvoRix.CodeSMART2008_2K3.Globals

''' <summary>
''' Holds one CRevStr pane object and the window that hosts it. Both stay Nothing until CreateWindow
''' succeeds, and Shutdown clears only the pane object, leaving m_wndRevStr set.
''' </summary>
Public Class ReviewStrings
	''' <summary>
	''' Serves both as the menu command name that starts a new search and as the key passed to
	''' ResultPanes.SetNewButtonsVisibility before the popup opens.
	''' </summary>
	Private Const S_REVSTR_REG_KEY As String = "ReviewStrings"
	Private m_wndRevStr As EnvDTE.Window = Nothing
	''' <summary>
	''' WithEvents routes the pane's popup requests to oRevStrCOM_FindMenuPopupAsked, and each new
	''' object assigned in CreateWindow is wired to that handler.
	''' </summary>
	Private WithEvents m_oRevStrCOM As GarveRix.CRevStr = Nothing
	Private m_dteMain As EnvDTE.DTE, m_addinMain As EnvDTE.AddIn
	Private m_oAppSettings_HKCU As SolvaRen.CAppSettings, m_oAppSettings_HKLM As SolvaRen.CAppSettings
	Private m_oWorkspace As DAO.Workspace

	''' <summary>
	''' Only stores its arguments, which CreateWindow later passes unchanged to the pane object's
	''' Init.
	''' </summary>
	Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, ByVal WorkspaceObject As DAO.Workspace)
		m_dteMain = DteObject : m_addinMain = AddinObject
		m_oAppSettings_HKCU = AppSettingsObject_HKCU
		m_oAppSettings_HKLM = AppSettingsObject_HKLM
		m_oWorkspace = WorkspaceObject
	End Sub

	'command handler
	Public Function HandleCommand(ByVal CmdName As String) As Boolean
		' The result pane commands require CreateWindow to have set m_oRevStrCOM; the menu
		' command creates it when missing. Returns False only for names this pane does not
		' handle, so the caller can offer them elsewhere.
		Select Case CmdName
			Case S_REVSTR_REG_KEY
				If m_oRevStrCOM Is Nothing Then CreateWindow()
				' CreateWindow swallows its exceptions and leaves m_oRevStrCOM as Nothing when
				' Init fails, so this second test is needed; in that case no search starts and the
				' function still returns True.
				If Not m_oRevStrCOM Is Nothing Then m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.NewSearch, Integer))
			Case "ResultPane_BrowseInCode" : m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.BrowseInCode, Integer))
			Case "ResultPane_Clear" : m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.Clear, Integer))
			Case "ResultPane_GroupBy" : m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.GroupBy, Integer))
			Case "ResultPane_GrouByBox" : m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.GroupByBox, Integer))
			Case "ResultPane_GroupByField"
				Dim sGroupByFieldTag As String = ResultPanes.GroupByFieldTag, lCmdNum As Integer

				' A tag starting with C or c picks the group-by base of 100, and any other first
				' character picks the remove-group base of 200; the rest of the tag is a number
				' added to that base. For example, C3 gives 100 + 3 = 103 and R2 gives 200 + 2 =
				' 202. The remainder must be numeric, or Substring or CInt throws, and offsets
				' must stay below 100 to keep the two ranges apart.
				If sGroupByFieldTag.ToUpper.StartsWith("C") Then
					lCmdNum = ERevStrCommands.GroupByThisField
				Else
					lCmdNum = ERevStrCommands.RemoveGroup
				End If
				lCmdNum += CInt(sGroupByFieldTag.Substring(1))
				Me.m_oRevStrCOM.ExecuteCommand(lCmdNum)
			Case "ResultPane_Hide" : m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.Hide, Integer))
			Case "ResultPane_LoadFile" : m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.LoadFile, Integer))
			Case "ResultPane_Print" : m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.PrintPreview, Integer))
			Case "ResultPane_Refresh"
				Dim nSuppGlobal As New SolvaRen.CSuppGlobal
				' No code is sent to the pane for this name; the user only sees a warning.
				nSuppGlobal.ShowWarning("The 'Refresh' function is not available in the evaluation version. Please re-execute the operation manually.")
			Case "ResultPane_SaveFile" : m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.SaveFile, Integer))
			Case "ResultPane_ShowFields" : m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.ShowFileds, Integer))
			Case "ResultPane_SortBy" : m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.Sort, Integer))
			Case Else : Return False
		End Select
		Return True
	End Function

	''' <summary>
	''' Codes passed to the pane object's ExecuteCommand. Implicit members count up from the one
	''' before, so BrowseInCode through PrintPreview are 1 to 8, GroupByBox restarts at 9 and
	''' ShowFileds through Hide are 10 to 13, and the group bases at 100 and 200 take per-field
	''' offsets.
	''' </summary>
	Private Enum ERevStrCommands As Integer
		BrowseInCode = 1
		ReplaceInThisPane
		NewSearch
		Refresh
		Clear
		LoadFile
		SaveFile
		PrintPreview

		GroupByThisField = 100
		RemoveGroup = 200
		GroupByBox = 9
		ShowFileds
		GroupBy
		Sort
		Hide
	End Enum

	Private Sub CreateCommandbars()
	End Sub

	Public Sub CreateWindow(Optional ByVal EmptyGrid As Boolean = False)
		CreateCommandbars()

		'call the shared command bar face copier
		CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

		Try
			' The object is assigned before Init runs; if Init throws, the Catch clears it, so
			' IsCreated returns False and a later call creates it again.
			m_oRevStrCOM = New GarveRix.CRevStr
			Me.m_oRevStrCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oWorkspace, EmptyGrid)

			'the line below offers access to the VS window which hosts the 'Strings Review' window
			m_wndRevStr = Me.m_oRevStrCOM.WindowObject
			' WindowObject may be Nothing, and then the tab image is skipped. Errors from the
			' image are caught separately, so a failed picture does not discard the pane object
			' created above.
			If Not m_wndRevStr Is Nothing Then
				Try
					CbrButtonInitializer.SetWindowTabPicture(m_wndRevStr, EResImage.eciReviewStrings)
				Catch SetTabPicEx As Exception
					Utils.ExceptionMessage("Exception while setting the 'Strings Review' tab image.", SetTabPicEx)
				End Try
			End If
		Catch ex As Exception
			m_oRevStrCOM = Nothing
			Utils.ExceptionMessage("Exception while creating the 'Strings Review' objects.", ex)
		End Try
	End Sub

	''' <summary>
	''' Does nothing while the pane object is Nothing.
	''' </summary>
	Public Sub Clear()
		If Not Me.m_oRevStrCOM Is Nothing Then
			Me.m_oRevStrCOM.ExecuteCommand(CType(ERevStrCommands.Clear, Integer))
		End If
	End Sub

	''' <summary>
	''' Closes the host window but keeps the reference, so ResetCaptions, AutoHides and IsVisible
	''' still act on it afterwards. m_oRevStrCOM is left unchanged.
	''' </summary>
	Public Sub CloseWindows()
		If Not m_wndRevStr Is Nothing Then
			m_wndRevStr.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
			m_wndRevStr.Visible = False
		End If
	End Sub

	Public Sub ResetCaptions()
		If Not m_wndRevStr Is Nothing Then
			m_wndRevStr.Caption = "Strings Review - by CodeSMART"
		End If
	End Sub

	''' <summary>
	''' EmptyGrid reaches Init only when this call is the one that creates the pane object; if the
	''' object already exists, the argument has no effect.
	''' </summary>
	Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
		If m_oRevStrCOM Is Nothing Then CreateWindow(EmptyGrid)
		If Not m_oRevStrCOM Is Nothing Then
			m_oRevStrCOM.ShowResults()
		End If
	End Sub

	'returns or sets the AutoHides property of the window which hosts the 'Strings Review' tool window
	Public Property AutoHides() As Boolean
		Get
			' With no host window, the getter falls through and returns the Boolean default,
			' False, and the setter does nothing.
			If Not Me.m_wndRevStr Is Nothing Then
				Return Me.m_wndRevStr.AutoHides
			End If
		End Get
		Set(ByVal Value As Boolean)
			If Not Me.m_wndRevStr Is Nothing Then
				Me.m_wndRevStr.AutoHides = Value
			End If
		End Set
	End Property

	Public Sub MarkAllInActiveTextDocument()
		If Not Me.m_oRevStrCOM Is Nothing Then
		End If
	End Sub

	Public Sub MarkAllInTextDocument(ByVal tdX As EnvDTE.TextDocument)
		If Not Me.m_oRevStrCOM Is Nothing Then
		End If
	End Sub

	''' <summary>
	''' ShowResults is called without an argument, so a pane created here gets EmptyGrid False.
	''' </summary>
	Public Sub ShowLastUsedPane()
		If Me.m_oRevStrCOM Is Nothing Then CreateWindow()
		If Not Me.m_oRevStrCOM Is Nothing Then ShowResults()
	End Sub

	''' <summary>
	''' Afterwards IsCreated returns False, and the next creating call builds a fresh pane object
	''' and calls Init again.
	''' </summary>
	Public Sub Shutdown()
		If Not Me.m_oRevStrCOM Is Nothing Then
			Me.m_oRevStrCOM.Shutdown() : Me.m_oRevStrCOM = Nothing
		End If
	End Sub

	''' <summary>
	''' Returns without creating anything when Utils.IsProjectOpen reports no open project.
	''' </summary>
	Public Sub BrowseStringConsts()
		If Utils.IsProjectOpen(Me.m_dteMain, False) = False Then Exit Sub
		If Me.m_oRevStrCOM Is Nothing Then CreateWindow()

		If Not Me.m_oRevStrCOM Is Nothing Then Me.m_oRevStrCOM.BrowseStrings()
	End Sub

	Public Function IsCreated() As Boolean
		Return (Not m_oRevStrCOM Is Nothing)
	End Function

	''' <summary>
	''' With no host window, the function falls through and returns False.
	''' </summary>
	Public Function IsVisible() As Boolean
		'only checks the top window, no matter which window is currently active
		If Not m_wndRevStr Is Nothing Then Return m_wndRevStr.Visible
	End Function

	''' <summary>
	''' The ByRef arguments describe the grid state at the click and go straight to
	''' ResultPanes.ShowPopup, with iHitTest converted to Integer. Button visibility is set first,
	''' so the menu is configured for this pane before it opens. Exceptions are reported and not
	''' rethrown, so the event returns normally to the pane.
	''' </summary>
	Private Sub oRevStrCOM_FindMenuPopupAsked(ByRef iHitTest As GridEX20.jgexHitTestConstants, ByRef Docked As Boolean, ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, ByRef HitExtraInfo As String) Handles m_oRevStrCOM.FindMenuPopupAsked
		Try
			ResultPanes.SetNewButtonsVisibility(Me.m_dteMain, Me.m_addinMain, S_REVSTR_REG_KEY)
			ResultPanes.ShowPopup(m_dteMain, m_addinMain, CInt(iHitTest), Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo)
		Catch ShowEx As Exception
			Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ShowEx)
		End Try
	End Sub

	''' <summary>
	''' The setter replaces the reference used by CloseWindows, ResetCaptions, AutoHides and
	''' IsVisible; a later CreateWindow overwrites it again from WindowObject.
	''' </summary>
	Public Property Window() As EnvDTE.Window
		Get
			Return m_wndRevStr
		End Get
		Set(ByVal Value As EnvDTE.Window)
			m_wndRevStr = Value
		End Set
	End Property

End Class


''' <summary>
''' Same lifecycle as ReviewStrings around a CBrowser pane. It adds a solution events subscription
''' and m_LastOp, which records the scope of the last BrowseRefs search.
''' </summary>
Public Class CrossReferences
	Private m_LastOp As Short
	Private Const S_XREF_REG_KEY As String = "CrossReferencesBrowser"
	Private m_wndXRef As EnvDTE.Window = Nothing
	Private WithEvents m_oXRefCOM As GarveRix.CBrowser = Nothing
	''' <summary>
	''' Keeping the SolutionEvents object in a field holds the subscription for m_evtSol_Opened;
	''' Shutdown clears it to stop the events.
	''' </summary>
	Private WithEvents m_evtSol As EnvDTE.SolutionEvents
	Private m_dteMain As EnvDTE.DTE, m_addinMain As EnvDTE.AddIn
	Private m_oAppSettings_HKCU As SolvaRen.CAppSettings, m_oAppSettings_HKLM As SolvaRen.CAppSettings
	Private m_oWorkspace As DAO.Workspace

	''' <summary>
	''' Besides storing its arguments, the constructor reads m_dteMain.Events, so DteObject must not
	''' be Nothing. The subscription starts before any pane exists.
	''' </summary>
	Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, ByVal WorkspaceObject As DAO.Workspace)
		m_dteMain = DteObject : m_addinMain = AddinObject
		m_oAppSettings_HKCU = AppSettingsObject_HKCU
		m_oAppSettings_HKLM = AppSettingsObject_HKLM
		m_oWorkspace = WorkspaceObject

		'events for combo history
		Me.m_evtSol = m_dteMain.Events.SolutionEvents
	End Sub

	'command handler
	Public Function HandleCommand(ByVal CmdName As String) As Boolean
		Select Case CmdName
			' Every branch except Refresh calls m_oXRefCOM directly, so CreateWindow must have
			' succeeded before these names arrive.
			Case "FindReferences" : m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.NewSearch, Integer))
			Case "ResultPane_BrowseInCode" : m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.BrowseInCode, Integer))
			Case "ResultPane_Clear" : m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.Clear, Integer))
			Case "ResultPane_GroupBy" : m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.GroupBy, Integer))
			Case "ResultPane_GrouByBox" : m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.GroupByBox, Integer))
			Case "ResultPane_GroupByField"
				Dim sGroupByFieldTag As String = ResultPanes.GroupByFieldTag, lCmdNum As Integer

				' Same encoding as in ReviewStrings: C plus an offset gives 100 plus the offset,
				' and any other letter gives 200 plus the offset.
				If sGroupByFieldTag.ToUpper.StartsWith("C") Then
					lCmdNum = EXRefCommands.GroupByThisField
				Else
					lCmdNum = EXRefCommands.RemoveGroup
				End If
				lCmdNum += CInt(sGroupByFieldTag.Substring(1))
				Me.m_oXRefCOM.ExecuteCommand(lCmdNum)
			Case "ResultPane_Hide" : m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.Hide, Integer))
			Case "ResultPane_LoadFile" : m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.LoadFile, Integer))
			Case "ResultPane_Print" : m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.PrintPreview, Integer))
			Case "ResultPane_Refresh"
				Dim nSuppGlobal As New SolvaRen.CSuppGlobal
				nSuppGlobal.ShowWarning("The 'Refresh' function is not available in the evaluation version. Please re-execute the operation manually.")
			Case "ResultPane_SaveFile" : m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.SaveFile, Integer))
			Case "ResultPane_ShowFields" : m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.ShowFileds, Integer))
			Case "ResultPane_SortBy" : m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.Sort, Integer))
			Case Else : Return False
		End Select
		Return True
	End Function
	''' <summary>
	''' Same numbering as ERevStrCommands: 1 to 8, then 9 to 13 from GroupByBox, with group bases at
	''' 100 and 200.
	''' </summary>
	Private Enum EXRefCommands As Integer
		BrowseInCode = 1
		ReplaceInThisPane
		NewSearch
		Refresh
		Clear
		LoadFile
		SaveFile
		PrintPreview

		GroupByThisField = 100
		RemoveGroup = 200
		GroupByBox = 9
		ShowFileds
		GroupBy
		Sort
		Hide
	End Enum

	''' <summary>
	''' Values run 1 to 5 in declaration order.
	''' </summary>
	Private Enum ELastOp As Integer
		eloTypeRefs = 1
		eloFunctionRefs
		eloFieldRefs
		eloParameterRefs
		eloVariableRefs
	End Enum


	Private Sub CreateCommandbars()
	End Sub

	Public Sub CreateWindow(Optional ByVal EmptyGrid As Boolean = False)
		CreateCommandbars()

		'call the shared command bar face copier
		CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

		Try
			' Same order as ReviewStrings: the object is assigned before Init, and the Catch
			' resets it so later calls try creation again.
			m_oXRefCOM = New GarveRix.CBrowser
			Me.m_oXRefCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oWorkspace, EmptyGrid)

			m_wndXRef = Me.m_oXRefCOM.WindowObject
			If Not m_wndXRef Is Nothing Then
				Try
					CbrButtonInitializer.SetWindowTabPicture(m_wndXRef, EResImage.eciFindMemberRefs)
				Catch SetTabPicEx As Exception
					Utils.ExceptionMessage("Exception while setting the 'Find References' tab image.", SetTabPicEx)
				End Try
			End If
		Catch ex As Exception
			m_oXRefCOM = Nothing
			Utils.ExceptionMessage("Exception while creating the 'Find References' objects.", ex)
		End Try
	End Sub

	Public Sub CloseWindows()
		If Not m_wndXRef Is Nothing Then
			m_wndXRef.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
			m_wndXRef.Visible = False
		End If
	End Sub

	Public Sub Clear()
		If Not Me.m_oXRefCOM Is Nothing Then
			Me.m_oXRefCOM.ExecuteCommand(CType(EXRefCommands.Clear, Integer))
		End If
	End Sub

	Public Sub ResetCaptions()
		If Not m_wndXRef Is Nothing Then
			m_wndXRef.Caption = "Find References - by CodeSMART"
		End If
	End Sub

	Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
		If m_oXRefCOM Is Nothing Then CreateWindow(EmptyGrid)
		If Not m_oXRefCOM Is Nothing Then
			m_oXRefCOM.ShowResults()
		End If
	End Sub

	'returns or sets the AutoHides property of the window which hosts the find references tool window
	Public Property AutoHides() As Boolean
		Get
			If Not Me.m_wndXRef Is Nothing Then
				Return Me.m_wndXRef.AutoHides
			End If
		End Get
		Set(ByVal Value As Boolean)
			If Not Me.m_wndXRef Is Nothing Then
				Me.m_wndXRef.AutoHides = Value
			End If
		End Set
	End Property

	Public Sub MarkAllInActiveTextDocument()
		If Not Me.m_oXRefCOM Is Nothing Then
		End If
	End Sub

	Public Sub MarkAllInTextDocument(ByVal tdX As EnvDTE.TextDocument)
		If Not Me.m_oXRefCOM Is Nothing Then
		End If
	End Sub

	Public Sub ShowLastUsedPane()
		If Me.m_oXRefCOM Is Nothing Then CreateWindow()
		If Not Me.m_oXRefCOM Is Nothing Then ShowResults()
	End Sub

	Public Sub Shutdown()
		If Not Me.m_oXRefCOM Is Nothing Then
			Me.m_oXRefCOM.Shutdown() : Me.m_oXRefCOM = Nothing
		End If
		' Setting the WithEvents field to Nothing detaches m_evtSol_Opened, and the empty Catch
		' ignores any error from that.
		Try
			m_evtSol = Nothing
		Catch : End Try
	End Sub

	Public Sub BrowseRefs(Optional ByVal bUnattended As Boolean = False)
		If Utils.IsProjectOpen(Me.m_dteMain, False) = False Then Exit Sub
		If Me.m_oXRefCOM Is Nothing Then CreateWindow()

		If Not Me.m_oXRefCOM Is Nothing Then
			If bUnattended = False Then
				Dim IsDesigner As Boolean = False
				' TypeName of the active window's object decides whether a designer is shown. Any
				' failure, such as no active document, leaves IsDesigner False and takes the code
				' path.
				Try : IsDesigner = (InStr(TypeName(Me.m_dteMain.ActiveDocument.ActiveWindow.Object), "Designer") > 0)
				Catch : End Try

				If Not IsDesigner Then
					Me.m_oXRefCOM.BrowseRefs(Nothing, -1, "", -1, bUnattended)
				Else
					' In a designer, the root component's site name and the primary selection's
					' site name are passed instead; either may be an empty string.
					Dim ComponentName As String = Me.GetComponentName
					Dim ControlName As String = Me.GetControlName()

					Me.m_oXRefCOM.BrowseRefsDesigner(ComponentName, ControlName)
				End If
			Else
				' Unattended calls skip the designer test and make the same call as a non-designer
				' window.
				Me.m_oXRefCOM.BrowseRefs(Nothing, -1, "", -1, bUnattended)
			End If
			' Read after either branch, so m_LastOp follows the most recent search.
			Me.m_LastOp = Me.m_oXRefCOM.LastSearchedScope
		End If
	End Sub

	''' <summary>
	''' On Error Resume Next skips each failing statement. A failed cast leaves oDesignerHost as
	''' Nothing, and a missing Site leaves the result empty, so callers get an empty string instead
	''' of an exception.
	''' </summary>
	Private Function GetComponentName() As String
		On Error Resume Next
		GetComponentName = ""
		Dim oDesignerHost As System.ComponentModel.Design.IDesignerHost = Nothing
		oDesignerHost = CType(Me.m_dteMain.ActiveDocument.ActiveWindow.Object, System.ComponentModel.Design.IDesignerHost)
		If Not oDesignerHost Is Nothing Then
			Dim oRootComponent As System.ComponentModel.IComponent = Nothing

			oRootComponent = oDesignerHost.RootComponent
			If Not oRootComponent Is Nothing Then GetComponentName = oRootComponent.Site.Name
		End If
	End Function
	Private Function GetControlName() As String
		On Error Resume Next
		GetControlName = ""
		Dim oDesignerHost As System.ComponentModel.Design.IDesignerHost = Nothing
		oDesignerHost = CType(Me.m_dteMain.ActiveDocument.ActiveWindow.Object, System.ComponentModel.Design.IDesignerHost)
		If Not oDesignerHost Is Nothing Then
			Dim oSelectionService As System.ComponentModel.Design.ISelectionService = Nothing

			' The service is requested through a Type resolved from its name in the System
			' assembly. Only PrimarySelection is used, so with several components selected just
			' one name comes back.
			oSelectionService = CType(oDesignerHost.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System")), System.ComponentModel.Design.ISelectionService)
			If Not oSelectionService Is Nothing Then
				Dim oSelectedComponent As System.ComponentModel.IComponent = Nothing

				oSelectedComponent = CType(oSelectionService.PrimarySelection, System.ComponentModel.IComponent)
				If Not oSelectedComponent Is Nothing Then GetControlName = oSelectedComponent.Site.Name
			End If
		End If
	End Function

	''' <summary>
	''' A Nothing argument is passed on unchanged to the pane object.
	''' </summary>
	Public Sub CheckClassForDead(Optional ByVal ACodeClass As EnvDTE.CodeClass = Nothing)
		If Me.m_oXRefCOM Is Nothing Then CreateWindow()
		If Not Me.m_oXRefCOM Is Nothing Then Me.m_oXRefCOM.CheckClassForDead(ACodeClass)
	End Sub

	Public Function IsCreated() As Boolean
		Return (Not m_oXRefCOM Is Nothing)
	End Function

	Public Function IsVisible() As Boolean
		'only checks the top window, no matter which window is currently active
		If Not m_wndXRef Is Nothing Then
			Return m_wndXRef.Visible
		End If
	End Function


	Private Sub oXRefCOM_FindMenuPopupAsked(ByRef iHitTest As GridEX20.jgexHitTestConstants, ByRef Docked As Boolean, ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, ByRef HitExtraInfo As String) Handles m_oXRefCOM.FindMenuPopupAsked
		Try
			' Uses the name that the Connect's result pane commands route, so the shared popup shows this pane's buttons.
			ResultPanes.SetNewButtonsVisibility(Me.m_dteMain, Me.m_addinMain, "FindReferences")
			ResultPanes.ShowPopup(m_dteMain, m_addinMain, CInt(iHitTest), Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo)
		Catch ShowEx As Exception
			Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ShowEx)
		End Try
	End Sub

	Public Property Window() As EnvDTE.Window
		Get
			Return m_wndXRef
		End Get
		Set(ByVal Value As EnvDTE.Window)
			m_wndXRef = Value
		End Set
	End Property

	''' <summary>
	''' `Is Nothing = False` evaluates left to right as IsNot Nothing, so the combo history is
	''' reloaded only when the pane object exists.
	''' </summary>
	Private Sub m_evtSol_Opened() Handles m_evtSol.Opened
		If Me.m_oXRefCOM Is Nothing = False Then Me.m_oXRefCOM.LoadAllInComboHistory()
	End Sub
End Class
