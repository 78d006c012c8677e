' Wraps a COM results browser that finds and lists code references inside the Visual Studio
' environment, and connects it to the add-in's command bar commands and text markers. The
' constructor only stores the environment objects, hooks solution events and prepares a marker
' engine. The browser and its tool window are built on demand by CreateWindow, which ShowResults,
' ShowLastUsedPane, BrowseRefs and CheckClassForDead call whenever the browser is Nothing. Most
' other public members do nothing until that has happened. Events from the browser are passed on:
' popup requests go to ResultPanes, and SelectInCode is raised again by this class.
Imports EnvDTE
Imports System.ComponentModel.Design
Imports Microsoft.VisualBasic.ControlChars
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.CvaServer
Imports SyvoRix.CodeSMART2008_2K5.MarkerServer

Public Class CrossReferences
	Private m_markerServer As MarkerServer.Engine
	Private _textDocumentAssist As TextDocumentAssist

	Private Enum ELastOp
		eloTypeRefs = 1
		eloFunctionRefs = 2
		eloFieldRefs = 3
		eloParameterRefs = 4
		eloVariableRefs = 5
	End Enum
	''' <summary>
	''' Numeric codes handed to the browser's ExecuteCommand. GroupByThisField and RemoveGroup are
	''' bases; HandleCommand adds a column number to them.
	''' </summary>
	Private Enum EXRefCommands
		BrowseInCode = 1
		ReplaceInThisPane = 2
		NewSearch = 3
		Refresh = 4
		Clear = 5
		LoadFile = 6
		SaveFile = 7
		PrintPreview = 8
		GroupByThisField = 100
		RemoveGroup = 200
		GroupByBox = 9
		ShowFileds = 10
		GroupBy = 11
		Sort = 12
		Hide = 13
	End Enum

	''' <summary>
	''' Holds the browser's LastSearchedScope after each BrowseRefs call.
	''' </summary>
	Private m_LastOp As Short
	Private Const S_XREF_REG_KEY As String = "CrossReferencesBrowser"

	''' <summary>
	''' Set from the browser's WindowObject in CreateWindow, or through the Window property.
	''' </summary>
	Private m_wndXRef As EnvDTE.Window = Nothing
	Private m_dteMain As EnvDTE.DTE
	Private m_addinMain As EnvDTE.AddIn
	Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
	Private m_oAppSettings_HKLM As CyvaTor.CAppSettings
	Private m_oWorkspace As DAO.Workspace
	Private WithEvents m_oXRefCOM As BrisaRa.CBrowser = Nothing
	Private WithEvents m_evtSol As SolutionEvents

	Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, _
	   ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, ByVal WorkspaceObject As DAO.Workspace, _
	   ByVal TextDocumentAssistObject As TextDocumentAssist)
		m_dteMain = DteObject
		m_addinMain = AddinObject
		m_oAppSettings_HKCU = AppSettingsObject_HKCU
		m_oAppSettings_HKLM = AppSettingsObject_HKLM
		m_oWorkspace = WorkspaceObject
		m_evtSol = m_dteMain.Events.SolutionEvents
		_textDocumentAssist = TextDocumentAssistObject
		' The marker engine is created here and later given to CBrowser.Init, so every browser
		' built by CreateWindow shares this one engine.
		m_markerServer = New MarkerServer.Engine

		m_markerServer.Init(DteObject, TextDocumentAssistObject, _
			CsMarkerType.CsMarkerTypeFindReferences)
	End Sub
	''' <summary>
	''' Handles the commands comming from a command handler. 
	''' </summary>
	''' <param name="CmdName"></param>
	''' <returns>True if the commmand could be identified by the implementation of the class, 
	''' and false otherwise. So, if the command was not recognised, false is returned 
	''' and the parent command handler can then try to see what to do.
	''' </returns>
	Public Function HandleCommand(ByVal CmdName As String) As Boolean
		' Every branch except Refresh and Case Else calls m_oXRefCOM directly, so the browser must
		' already exist before these commands arrive.
		Select Case CmdName
			Case "FindReferences" '  use the command 'FindReferences' in order to avoid VS to ask what to do with that icon button
				m_oXRefCOM.ExecuteCommand(EXRefCommands.NewSearch)

			Case "ResultPane_BrowseInCode"
				m_oXRefCOM.ExecuteCommand(EXRefCommands.BrowseInCode)

			Case "ResultPane_Clear"
				m_oXRefCOM.ExecuteCommand(EXRefCommands.Clear)

			Case "ResultPane_GroupBy"
				m_oXRefCOM.ExecuteCommand(EXRefCommands.GroupBy)

			Case "ResultPane_GrouByBox"
				m_oXRefCOM.ExecuteCommand(EXRefCommands.GroupByBox)

			Case "ResultPane_GroupByField"
				' ax.ResultPanes.GroupByField is bound to a label control with dynamic input
				' If item name starts with 'C' - group by column
				'                        'L' - un-group by column
				Dim cmd As Integer
				Dim sTag As String = ResultPanes.GroupByFieldTag

				If sTag.ToUpper.StartsWith("C") Then
					cmd = EXRefCommands.GroupByThisField
				Else
					cmd = EXRefCommands.RemoveGroup
				End If
				' The tag is one letter followed by a number, and that number is added to the
				' base. For example, "C3" gives 100 + 3 = 103 and "L2" gives 200 + 2 = 202. Any
				' first letter other than C or c counts as un-group. Substring or CInt throws if
				' nothing numeric follows the letter.
				cmd += CInt(sTag.Substring(1))
				m_oXRefCOM.ExecuteCommand(cmd)
			Case "ResultPane_Hide"
				m_oXRefCOM.ExecuteCommand(EXRefCommands.Hide)

			Case "ResultPane_LoadFile"
				m_oXRefCOM.ExecuteCommand(EXRefCommands.LoadFile)

			Case "ResultPane_Print"
				m_oXRefCOM.ExecuteCommand(EXRefCommands.PrintPreview)

			Case "ResultPane_Refresh"
				Dim vsgCS As New CyvaTor.CSuppGlobal
				' Refresh never reaches the browser; it only shows a warning and still returns
				' True.
				vsgCS.ShowWarning("The 'Refresh' function is not available " & _
					"in the evaluation version. Please re-execute the operation manually.")

			Case "ResultPane_SaveFile"
				m_oXRefCOM.ExecuteCommand(EXRefCommands.SaveFile)

			Case "ResultPane_ShowFields"
				m_oXRefCOM.ExecuteCommand(EXRefCommands.ShowFileds)

			Case "ResultPane_SortBy"
				m_oXRefCOM.ExecuteCommand(EXRefCommands.Sort)

			Case Else
				Return False
		End Select
		Return True
	End Function

	Private Sub CreateCommandbars()
	End Sub

	''' <summary>
	''' EmptyGrid is forwarded to CBrowser.Init. This is the only place where the browser and
	''' m_wndXRef are assigned.
	''' </summary>
	Public Sub CreateWindow(Optional ByVal EmptyGrid As Boolean = False)
		CreateCommandbars()
		Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

		Try
			m_oXRefCOM = New BrisaRa.CBrowser

			m_oXRefCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oWorkspace, _
			   EmptyGrid, m_markerServer)

			m_wndXRef = m_oXRefCOM.WindowObject
			If Not (m_wndXRef Is Nothing) Then
				Try
					' If setting the tab picture fails, the error is reported but the browser and
					' window are kept.
					CbrButtonInitializer.SetWindowTabPicture(m_wndXRef, EResImage.eciFindTypeRefs)

				Catch exc As Exception
					Utils.ExceptionMessage("Exception while setting the 'Find References' tab image.", exc)

				End Try
			End If
		Catch exc As Exception
			' Resetting to Nothing makes the callers' Nothing checks treat the failed creation as
			' "not created", and a later call will try again.
			m_oXRefCOM = Nothing
			Utils.ExceptionMessage("Exception while creating the 'Find References'" & _
				   " objects.", exc)
		End Try
	End Sub

	Public Sub CloseWindows()
		If m_wndXRef IsNot Nothing Then
			' The window reference and the browser are both kept, so later calls still find them
			' non-Nothing.
			m_wndXRef.Close(vsSaveChanges.vsSaveChangesYes)
			m_wndXRef.Visible = False
		End If
	End Sub

	Public Sub ResetHighlightSettings(ByVal bMarkersFindRefs As Boolean)
		If Not (m_oXRefCOM Is Nothing) Then
			m_oXRefCOM.ResetHighlightSettings(bMarkersFindRefs)
		End If
	End Sub

	Public Sub Clear()
		If Not (m_oXRefCOM Is Nothing) Then
			m_oXRefCOM.ExecuteCommand(CrossReferences.EXRefCommands.Clear)
		End If
	End Sub

	Public Sub ResetCaptions()
		If Not (m_wndXRef Is Nothing) Then
			m_wndXRef.Caption = "Find References - by CodeSMART"
		End If
	End Sub
	''' <summary>
	''' Fills the Xref Pane with guids for the last seach (if available)
	''' </summary>
	''' <remarks></remarks>
	Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
		If m_oXRefCOM Is Nothing Then
			CreateWindow(EmptyGrid)
		End If

		If Not (m_oXRefCOM Is Nothing) Then
			m_oXRefCOM.ShowResults()
		End If
	End Sub

	''' <summary>
	''' Returns False, the default for Boolean, when no window exists.
	''' </summary>
	Public Property AutoHides() As Boolean
		Get
			If m_wndXRef IsNot Nothing Then
				Return m_wndXRef.AutoHides
			End If
		End Get

		Set(ByVal Value As Boolean)
			If m_wndXRef IsNot Nothing Then
				m_wndXRef.AutoHides = Value
			End If
		End Set
	End Property

	''' <summary>
	''' Clears the find references makers inside a text document (the search results
	''' will remain untouched).
	''' </summary>
	Public Sub ClearMarkers(ByVal tdX As TextDocument)
		' A Nothing document is ignored, as it is in MarkAllInTextDocument.
		If tdX Is Nothing Then
			Exit Sub
		End If

		' Update '3.3'
		If m_oXRefCOM IsNot Nothing Then
			m_oXRefCOM.ClearMarkers(tdX)
		End If
	End Sub

	Public Sub MarkAllInActiveTextDocument()
		' Refresh the file markers in theactive TextDocument
		' Update '3.3'
		If m_oXRefCOM IsNot Nothing Then
			m_oXRefCOM.MarkAllInActiveTextDocument()
		End If
	End Sub

	Public Sub MarkAllInTextDocument(ByVal tdX As TextDocument)
		' Refresh the file markers in the specified TextDocument
		' Update '3.3'
		If tdX Is Nothing Then
			Exit Sub
		End If

		If m_oXRefCOM IsNot Nothing Then
			m_oXRefCOM.MarkAllInTextDocument(tdX)
		End If
	End Sub

	Public Sub ShowLastUsedPane()
		' CreateWindow is called without EmptyGrid. ShowResults then skips creation because the
		' browser now exists, unless creation failed.
		If m_oXRefCOM Is Nothing Then
			CreateWindow()
		End If

		If Not (m_oXRefCOM Is Nothing) Then
			ShowResults()
		End If
	End Sub

	Public Sub Shutdown()
		' The browser is shut down and then released, so IsCreated returns False afterwards.
		If Not (m_oXRefCOM Is Nothing) Then
			m_oXRefCOM.Shutdown()
			m_oXRefCOM = Nothing
		End If
		Try
			m_evtSol = Nothing
		Catch
		End Try
	End Sub

	Public Sub BrowseRefs(Optional ByVal bUnattended As Boolean = False)
		' Nothing happens unless a project is open; in that case the window is not created either.
		If Not Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub

		' For a workspace change, creation of the window is deferred in order to
		' avoid delays
		If m_oXRefCOM Is Nothing Then
			CreateWindow()
		End If

		If Not (m_oXRefCOM Is Nothing) Then
			Dim bIsDesigner As Boolean = False
			If Not bUnattended Then
				Try
					' The active window counts as a designer when the type name of its Object
					' contains "Designer". Any exception, such as having no active document,
					' leaves the search in code mode. Unattended searches skip this check.
					bIsDesigner = InStr(TypeName(m_dteMain.ActiveDocument.ActiveWindow.Object), "Designer") > 0
				Catch
				End Try
			End If

			If Not bIsDesigner Then
				m_oXRefCOM.BrowseRefs(Nothing, -1, "", -1, bUnattended)
			Else
				' In designer mode, the search target is the site name of the root component
				' together with the site name of the selected control. Either name may be "".
				Dim sComponentName As String = GetComponentName()
				Dim sControlName As String = GetControlName()
				m_oXRefCOM.BrowseRefsDesigner(sComponentName, sControlName)
			End If
			' Runs after both search paths, so m_LastOp follows whichever scope the browser
			' reports last.
			m_LastOp = m_oXRefCOM.LastSearchedScope
		End If
	End Sub

	Private Function GetComponentName() As String
		' With Resume Next, a failed cast or a component with no Site skips the failing statement,
		' so the function returns "" instead of throwing.
		On Error Resume Next

		Dim idh As IDesignerHost
		Dim sName As String

		sName = ""
		idh = Nothing

		idh = CType(m_dteMain.ActiveDocument.ActiveWindow.Object, IDesignerHost)
		If Not idh Is Nothing Then
			Dim comp As IComponent

			comp = idh.RootComponent
			If Not comp Is Nothing Then
				sName = comp.Site.Name
			End If
		End If
		Return sName
	End Function
	''' <summary>
	''' Searches 
	''' </summary>
	Private Function GetControlName() As String
		On Error Resume Next

		Dim idh As IDesignerHost
		Dim comp As IComponent
		Dim sName As String

		sName = ""
		idh = Nothing

		idh = CType(m_dteMain.ActiveDocument.ActiveWindow.Object, IDesignerHost)
		If Not idh Is Nothing Then
			Dim iss As ISelectionService = Nothing
			' The selection service is looked up through the designer host by its
			' assembly-qualified type name. Its PrimarySelection supplies the selected control.
			iss = CType(idh.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)

			If Not iss Is Nothing Then
				comp = Nothing
				comp = CType(iss.PrimarySelection, IComponent)
				If Not comp Is Nothing Then
					sName = comp.Site.Name
				End If
			End If
		End If
		Return sName
	End Function

	Public Sub CheckClassForDead(Optional ByVal ACodeClass As CodeClass = Nothing)
		If m_oXRefCOM Is Nothing Then
			CreateWindow()
		End If

		If Not (m_oXRefCOM Is Nothing) Then
			' A Nothing ACodeClass is passed on to the browser unchanged.
			m_oXRefCOM.CheckClassForDead(ACodeClass)
		End If
	End Sub

	Function IsCreated() As Boolean
		Return Not (m_oXRefCOM Is Nothing)
	End Function

	''' <summary>
	''' Returns False when the window has not been created.
	''' </summary>
	Function IsVisible() As Boolean
		If Not (m_wndXRef Is Nothing) Then
			Return m_wndXRef.Visible
		End If
	End Function

	''' <summary>
	''' The ByRef hit-test and pane-state values from the grid are passed straight to
	''' ResultPanes.ShowPopup. Exceptions are reported here rather than returned to the COM event
	''' source.
	''' </summary>
	Private Sub oXRefCOM_FindMenuPopupAsked(ByRef iHitTest As GridEX20.jgexHitTestConstants, ByRef Docked As Boolean, _
	   ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, _
	   ByRef HitExtraInfo As String) Handles m_oXRefCOM.FindMenuPopupAsked
		Try
			ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "FindReferences")
			ResultPanes.ShowPopup(m_dteMain, m_addinMain, iHitTest, Docked, GroupByBoxVisible, RowCount, _
			   IsRowSelected, CanRefresh, HitExtraInfo)
		Catch exc As Exception
			Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", exc)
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
	''' When a solution opens, the browser reloads its combo history, but only if the browser was
	''' already created.
	''' </summary>
	Private Sub m_evtSol_Opened() Handles m_evtSol.Opened
		If Not (m_oXRefCOM Is Nothing) Then
			m_oXRefCOM.LoadAllInComboHistory()
		End If
	End Sub

	Public Event SelectInCode(ByVal Line As Integer)
	''' <summary>
	''' The browser's line number is raised again unchanged, so code using this class can handle
	''' navigation without referring to the COM browser.
	''' </summary>
	Private Sub m_oXRefCOM_SelectInCode(ByVal Line As Integer) Handles m_oXRefCOM.SelectInCode
		RaiseEvent SelectInCode(Line)
	End Sub
End Class
