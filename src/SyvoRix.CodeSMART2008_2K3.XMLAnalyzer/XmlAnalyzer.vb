' Wraps a SolreLin.CXMLAnalyzer COM object that supplies the Code Commenting Analyzer result pane
' inside the DTE host. The host objects, both settings objects and the DAO workspace and databases
' come in through the constructor and are only forwarded to the analyzer's Init when CreateWindow
' builds it. Find, ShowResults and ShowLastUsedPane create the analyzer on first use, IsCreated
' reports whether it exists, and Shutdown releases it so that the next call builds a fresh one.
' HandleCommand turns host command names into numeric ExecuteCommand calls, and the analyzer's
' popup-menu event is passed on to the shared result-pane menu code.
Imports EnvDTE
Imports SolreLin

Public Class XmlAnalyzer
	'//=================================================================
	Private WithEvents m_oXMLAnalyzerCOM As SolreLin.CXMLAnalyzer = Nothing

	''' <summary>
	''' Taken from the analyzer's WindowObject after Init. The Window property can also replace it.
	''' </summary>
	Private m_wndXML As Window = Nothing

	Private m_dteMain As EnvDTE.DTE
	Private m_addinMain As EnvDTE.AddIn

	Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
	Private m_oAppSettings_HKLM As SolvaRen.CAppSettings

	Private m_oWorkspace As DAO.Workspace
	Private m_oTeamDb As DAO.Database
	Private m_oPersDb As DAO.Database

	Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

	'//=================================================================
	Private Enum EXMLAnalyzerCommands As Integer
		'	//=================================================================
		BrowseInCode = 1
		ReplaceInThisPane = 2
		NewSearch = 3
		Refresh = 4
		Clear = 5
		LoadFile = 6
		SaveFile = 7
		PrintPreview = 8
		''' <summary>
		''' GroupByThisField and RemoveGroup are base values: HandleCommand adds a field number to
		''' them, so grouping by field 5 sends 105 and removing that group sends 205.
		''' </summary>
		GroupByThisField = 100
		RemoveGroup = 200
		'	//=================================================================
		GroupByBox = 9
		ShowFileds = 10
		GroupBy = 11
		Sort = 12
		Hide = 13
	End Enum

	'//=================================================================
	Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn _
		, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings _
		, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings _
		, ByVal WorkspaceObject As DAO.Workspace _
		, ByVal TeamDb As DAO.Database _
		, ByVal PersDb As DAO.Database)

		m_dteMain = DteObject
		m_addinMain = AddinObject

		m_oAppSettings_HKCU = AppSettingsObject_HKCU
		m_oAppSettings_HKLM = AppSettingsObject_HKLM

		m_oWorkspace = WorkspaceObject
		m_oTeamDb = TeamDb
		m_oPersDb = PersDb
	End Sub

	'//=================================================================
	Public Function HandleCommand(ByVal CmdName As String) As Boolean
		Dim iCmdID As Integer

		' Returns False only for a name that is not listed, and True after dispatching any listed
		' name. Every case except "CodeCommentingAnalyzer" calls the analyzer directly, so for
		' those commands the analyzer must already have been created.
		Select Case CmdName
			Case "CodeCommentingAnalyzer"
				Find()

			Case "ResultPane_BrowseInCode"
				m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.BrowseInCode)

			Case "ResultPane_Clear"
				m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.Clear)

			Case "ResultPane_GroupBy"
				m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.GroupBy)

			Case "ResultPane_GrouByBox"
				m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.GroupByBox)

			Case "ResultPane_GroupByField"
				With Globals.ResultPanes.GroupByFieldTag
					' The tag's first letter picks the base, whatever its case: "C" or "c" picks
					' grouping, and any other letter picks removal. The rest of the tag is the
					' field number, so "c3" gives 103 and "R2" gives 202.
					If (.ToUpper.StartsWith("C")) Then iCmdID = EXMLAnalyzerCommands.GroupByThisField Else iCmdID = EXMLAnalyzerCommands.RemoveGroup
					iCmdID += CInt(.Substring(1))
				End With
				m_oXMLAnalyzerCOM.ExecuteCommand(iCmdID)

			Case "ResultPane_Hide"
				m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.Hide)

			Case "ResultPane_LoadFile"
				m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.LoadFile)

			Case "ResultPane_Print"
				m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.PrintPreview)

			Case "ResultPane_Refresh"
				m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.Refresh)

			Case "ResultPane_SaveFile"
				m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.SaveFile)

			Case "ResultPane_ShowFields"
				m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.ShowFileds)

			Case "ResultPane_SortBy"
				m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.Sort)

			Case Else
				Return False
		End Select

		Return True
	End Function

	'//=================================================================
	Private Sub CreateCommandbars()
	End Sub

	'//=================================================================
	Public Property Window() As Window
		Get
			Return m_wndXML
		End Get
		Set(ByVal Value As Window)
			m_wndXML = Value
		End Set
	End Property

	'//=================================================================
	Public Sub CreateWindow(Optional ByVal EmptyGrid As Boolean = False)
		' Runs before the analyzer is created, so the host command bar faces are copied again even
		' when creation then fails.
		CreateCommandbars()
		' re-call the copying, in case the host commandbars were not there at first call
		Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

		Try
			' The object is assigned before Init runs. If Init throws, the reference is cleared
			' again, and IsCreated then reports False.
			m_oXMLAnalyzerCOM = New SolreLin.CXMLAnalyzer
			m_oXMLAnalyzerCOM.Init(m_dteMain _
						, m_addinMain _
						, m_oAppSettings_HKCU _
						, m_oAppSettings_HKLM _
						, m_oWorkspace _
						, m_oTeamDb _
						, m_oPersDb _
						, EmptyGrid _
						)

			' Store the window object that holds our pane
			m_wndXML = m_oXMLAnalyzerCOM.WindowObject

			' The tab picture has its own Try, so an error here is reported without clearing the
			' analyzer that Init has already set up.
			If (Not (m_wndXML Is Nothing)) Then
				' set the tab icon
				Try
					Globals.CbrButtonInitializer.SetWindowTabPicture(m_wndXML, Globals.EResImage.eciXMLAnalyzer)
				Catch ex As Exception
					Globals.Utils.ExceptionMessage("Exception while setting the 'Code Commenting Analyzer' tab image.", ex)
				End Try
			End If
		Catch ex As Exception
			m_oXMLAnalyzerCOM = Nothing
			Globals.Utils.ExceptionMessage("Exception while creating the 'Code Commenting Analyzer' objects.", ex)
		End Try
	End Sub

	'//=================================================================
	Public Sub Clear()
		m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.Clear)
	End Sub

	'//=================================================================
	Public Sub CloseWindows()
		' close the window, if exists
		If (Not (m_wndXML Is Nothing)) Then
			' The window is closed but m_wndXML keeps its reference, so IsVisible and AutoHides go
			' on reading the same window object afterwards.
			m_wndXML.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
			m_wndXML.Visible = False
		End If
	End Sub


	'//=================================================================
	Public Sub ResetCaptions()
		' reset all captions
		If (Not (m_wndXML Is Nothing)) Then
			m_wndXML.Caption = "Code Commenting Analyzer - by CodeSMART"
		End If
	End Sub


	'//=================================================================
	Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
		' create it, if not created yet
		If (m_oXMLAnalyzerCOM Is Nothing) Then
			' If creation fails, CreateWindow has already shown the error and the analyzer is
			' still Nothing, so the check below skips ShowResults.
			CreateWindow(EmptyGrid)
		End If

		If (Not (m_oXMLAnalyzerCOM Is Nothing)) Then
			m_oXMLAnalyzerCOM.ShowResults()
		End If
	End Sub

	'//=================================================================
	Public Property AutoHides() As Boolean
		Get
			' With no window this reads False, and the setter below ignores the value.
			Return If((Not (m_wndXML Is Nothing)), m_wndXML.AutoHides, False)
		End Get
		Set(ByVal Value As Boolean)
			If Not (m_wndXML Is Nothing) Then m_wndXML.AutoHides = Value
		End Set
	End Property

	'//=================================================================
	Public Sub ShowLastUsedPane()
		' Creates the pane with EmptyGrid left at False. ShowResults then finds the analyzer
		' already built and does not create it a second time.
		If (m_oXMLAnalyzerCOM Is Nothing) Then CreateWindow()
		If (Not (m_oXMLAnalyzerCOM Is Nothing)) Then ShowResults()
	End Sub

	'//=================================================================
	Public Sub Shutdown()
		If (Not (m_oXMLAnalyzerCOM Is Nothing)) Then
			' just initiate shutdown do not worry about the messge boxes
			m_oXMLAnalyzerCOM.Shutdown()

			' Dropping the reference makes IsCreated return False, and the next Find or
			' ShowResults builds a new analyzer through CreateWindow.
			m_oXMLAnalyzerCOM = Nothing
		End If
	End Sub

	'//=================================================================
	Public Sub Find()
		' With no open project this returns without creating the pane or showing any message.
		If (Not (Globals.Utils.IsProjectOpen(m_dteMain, False))) Then Exit Sub
		If (m_oXMLAnalyzerCOM Is Nothing) Then CreateWindow(False)
		If (Not (m_oXMLAnalyzerCOM Is Nothing)) Then m_oXMLAnalyzerCOM.Find()
	End Sub

	'//=================================================================
	Public Function IsCreated() As Boolean
		Return (Not (m_oXMLAnalyzerCOM Is Nothing))
	End Function

	'//=================================================================
	Public Function IsVisible() As Boolean
		Return If((Not (m_wndXML Is Nothing)), m_wndXML.Visible, False)
	End Function

	'//=================================================================
	Private Sub oXMLAnalyzerCOM_FindMenuPopupAsked(ByRef iHitTest As GridEX20.jgexHitTestConstants, ByRef Docked As Boolean, ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, ByRef HitExtraInfo As String) Handles m_oXMLAnalyzerCOM.FindMenuPopupAsked
		Try
			' Button visibility is set for the "CodeCommentingAnalyzer" context before the menu
			' opens. The hit-test, grid and row values from the event are then passed unchanged to
			' the shared popup. Any exception is shown as a message here and is not passed back to
			' the COM event source.
			Globals.ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "CodeCommentingAnalyzer")
			Globals.ResultPanes.ShowPopup(m_dteMain, m_addinMain, iHitTest, Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo)
		Catch ex As Exception
			Globals.Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex)
		End Try
	End Sub
End Class
