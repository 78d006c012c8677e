#Region " Option statements "

Option Explicit On
Option Strict On

#End Region

Imports System.Runtime.InteropServices
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Standards
Imports CyvaTor
Imports BelveTor

''' <summary>
''' Wrapper for class CCodeLibraryManager.
'''   It also provides additional functionality.
''' </summary>
Public Class CodeLibrary

#Region " Used APIs for ODS "

	Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

#End Region

#Region " Events "

	Public Event InsertIterativeCodeAsked(ByVal NodeKey As String)

#End Region

#Region " Class level Variables "

	Private m_dteMain As EnvDTE.DTE
	Private m_addinMain As EnvDTE.AddIn

	' Registry access
	Private m_oAppSettings_HKCU As CAppSettings
	Private m_oAppSettings_HKLM As CAppSettings
	' Database objects
	Private m_oDbServer As DbServer
	Private m_oWorkspace As DAO.Workspace

	Private m_wndCodeLibrary As EnvDTE.Window = Nothing
	Private WithEvents m_oCodeLibCOM As CCodeLibraryManager = Nothing

#End Region

#Region " Class Properties "

	Public WindowCreated As Boolean = False

#End Region

#Region " Constructor "

	''' <summary>
	''' The constructor just saves the object references that the addin provided.
	''' </summary>
	Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, _
					ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings, _
					ByVal DbServerObject As DbServer, _
			ByVal WorkspaceObject As DAO.Workspace)

		' Save references
		m_dteMain = DteObject
		m_addinMain = AddinObject

		m_oAppSettings_HKCU = AppSettingsObject_HKCU
		m_oAppSettings_HKLM = AppSettingsObject_HKLM

		m_oDbServer = DbServerObject
		m_oWorkspace = WorkspaceObject

	End Sub

	Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn)

		' Save references
		m_dteMain = DteObject
		m_addinMain = AddinObject

	End Sub

#End Region

#Region " UI Setup related "

	''' <summary>
	''' Builds a short-lived command bar helper for this one call and shuts it down before
	''' returning, so no helper outlives the setup step.
	''' </summary>
	Public Sub UISetup_AddCommands()
		Dim oCbs As CodeLibraryCommandbars

		oCbs = New CodeLibraryCommandbars(m_dteMain, m_addinMain)
		oCbs.UISetup_AddCommands()
		oCbs.Shutdown()
		oCbs = Nothing
	End Sub

	Public Sub UISetup_AddCommandbars()
		Dim oCbs As CodeLibraryCommandbars

		oCbs = New CodeLibraryCommandbars(m_dteMain, m_addinMain)
		oCbs.UISetup_AddCommandbars()
		oCbs.Shutdown()
		oCbs = Nothing
	End Sub

#End Region

#Region " Menu and Commandbar Commands handling "

	''' <summary>
	''' This method must handle all commands that can be triggered from our 
	'''   toolbar, buttons and menu.
	''' </summary>
	''' <param name="CommandName">
	''' String with the full name (including the Addin name in front) of 
	'''   the command to execute.
	''' </param>
	''' <returns>
	''' Boolean indicating if it has handled the command or not.
	''' </returns>
	Public Function HandleCommand(ByVal CommandName As String) As Boolean

		' Commands without the "CodeLibrary_" prefix belong to other handlers, so returning
		' False lets the caller pass them on.
		If CommandName.StartsWith("CodeLibrary_") = False Then
			Return False
		Else
			' Create the Toolwindow if necessary
			If Me.WindowCreated = False Then
				CreateWindow()
			End If
			If IsNothing(m_oCodeLibCOM) = True Then
				Return False
			End If
			Return m_oCodeLibCOM.HandleCommand(CommandName)
		End If

	End Function

	''' <summary>
	''' Shows or hides each known command for the selected node and then opens the popup; the
	''' flags decide visibility and caption only.
	''' </summary>
	Private Sub m_oCodeLibCOM_MenuPopupAsked(ByVal IsCodeNode As Boolean, ByVal IsCCBranch As Boolean, ByVal IsMCPNode As Boolean, ByVal IsTest1 As Boolean, ByVal IsTest2 As Boolean, ByVal IsTest3 As Boolean) Handles m_oCodeLibCOM.MenuPopupAsked
		Dim oCmb As Microsoft.VisualStudio.CommandBars.CommandBar
		Dim oCmdbarCtl As Microsoft.VisualStudio.CommandBars.CommandBarControl
		Dim CmdName As String

		' Without this command bar there is nothing to show, so the popup request is dropped.
		oCmb = CmbUtils.GetCommandbar(m_dteMain, _
			"Code Library Explorer - by CodeSMART", True)

		If IsNothing(oCmb) = True Then
			Return
		End If

		For Each oCmdbarCtl In oCmb.Controls
			CmdName = CmbUtils.GetCommandNameFromControl(m_dteMain, m_addinMain, oCmdbarCtl)
			Select Case CmdName
				Case "CodeLibrary_NewFolder"
					oCmdbarCtl.Visible = IsTest3
				Case "CodeLibrary_NewItem"
					oCmdbarCtl.Visible = IsTest2
					If IsCCBranch = True Then
						oCmdbarCtl.Caption = "New Iterative Code Item"
					Else
						oCmdbarCtl.Caption = "New item"
					End If
				Case "CodeLibrary_CopyToClipboard"
					oCmdbarCtl.Visible = IsCodeNode
				Case "CodeLibrary_Rename"
					oCmdbarCtl.Visible = IsTest1
				Case "CodeLibrary_Delete"
					oCmdbarCtl.Visible = IsTest1
				Case "CodeLibrary_InsertInCode"
					' Iterative code branches use the InsertIterativeCode command instead, so
					' InsertInCode is always hidden there and the two never show together.
					If IsCCBranch = True Then
						oCmdbarCtl.Visible = False
					Else
						oCmdbarCtl.Visible = IsCodeNode
						If IsMCPNode = True Then
							oCmdbarCtl.Caption = "Insert Buffer in Code"
						Else
							oCmdbarCtl.Caption = "Insert Item in Code"
						End If
					End If
				Case "CodeLibrary_InsertIterativeCode"
					If IsCCBranch = True Then
						oCmdbarCtl.Visible = IsCodeNode
					Else
						oCmdbarCtl.Visible = False
					End If
				' Controls not named above stay visible whatever node is selected.
				Case Else ' Default
					oCmdbarCtl.Visible = True
			End Select
		Next oCmdbarCtl

		' Passing Missing for both coordinates leaves the popup position to the command bar's
		' default.
		oCmb.ShowPopup(System.Reflection.Missing.Value, System.Reflection.Missing.Value)
	End Sub

#End Region

#Region " Methods "

	Public Property Window() As EnvDTE.Window
		Get
			Return m_wndCodeLibrary
		End Get
		Set(ByVal Value As EnvDTE.Window)
			m_wndCodeLibrary = Value
		End Set
	End Property

	''' <summary>
	''' Runs at most once per WindowCreated flag, and a failure is reported, not thrown.
	''' </summary>
	Public Sub CreateWindow()
		If WindowCreated = True Then
			Return
		End If

		' Create everything needed for the 'Code Library' window.
		Try
			' Invoke the methods of the CodeLibrary object.
			m_oCodeLibCOM = New CCodeLibraryManager
			' The database server and workspace must be set here; the two-argument constructor
			' leaves them unset, so creation then fails into the outer Catch.
			m_oCodeLibCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, _
			                   m_oAppSettings_HKLM, m_oDbServer.gDbCode, _
			                   m_oDbServer.gDbTeam, m_oWorkspace)
			m_oCodeLibCOM.Create()

			m_wndCodeLibrary = m_oCodeLibCOM.WindowObject

			' A failing tab image is reported on its own, so it does not discard a manager
			' that was created.
			If IsNothing(m_wndCodeLibrary) = False Then
				Try
					CbrButtonInitializer.SetWindowTabPicture(m_wndCodeLibrary, EResImage.eciCodeLibraryManager)
				Catch exCbr As Exception
					Utils.ExceptionMessage("Exception while setting the 'Code Library Explorer' tab image.", exCbr)
				End Try
			End If
		Catch exTbw As Exception
			m_oCodeLibCOM = Nothing
			Utils.ExceptionMessage("Exception while creating the 'Code Library Explorer' objects.", exTbw)
		End Try

		' Window creation try has been done.
		WindowCreated = True
	End Sub

	''' <summary>
	''' Tests the manager itself rather than WindowCreated, and only forwards when the manager
	''' exists.
	''' </summary>
	Public Sub ShowWindow()
		If IsNothing(m_oCodeLibCOM) = True Then
			CreateWindow()
		End If

		If IsNothing(m_oCodeLibCOM) = False Then
			m_oCodeLibCOM.ShowToolWindow()
		End If

	End Sub

	''' <summary>
	''' WindowCreated is left True, so CreateWindow returns early afterwards and the manager is
	''' not rebuilt after a shutdown.
	''' </summary>
	Public Sub Shutdown()
		If IsNothing(m_oCodeLibCOM) = False Then
			m_oCodeLibCOM.Shutdown()
			m_oCodeLibCOM = Nothing
		End If
		m_wndCodeLibrary = Nothing
	End Sub

	''' <summary>
	''' Closes the 'Code Library' window.
	''' </summary>
	Public Sub CloseWindow()
		If IsNothing(m_wndCodeLibrary) = False Then
			' Pending changes are saved on close; the window is then also hidden.
			m_wndCodeLibrary.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
			m_wndCodeLibrary.Visible = False
		End If
	End Sub

	''' <summary>
	''' Updates the  'Code Library' contents.
	''' </summary>
	Public Sub RefreshContents()
		If IsNothing(m_oCodeLibCOM) = False Then
			' The databases are refreshed first so the manager receives the current code and
			' team database objects.
			m_oDbServer.RefreshDatabases()
			m_oCodeLibCOM.RefreshContents(m_oDbServer.gDbCode, m_oDbServer.gDbTeam, m_oWorkspace)
		End If
	End Sub

	Public Sub ResetCaptions()
		If IsNothing(m_wndCodeLibrary) = False Then
			m_wndCodeLibrary.Caption = "Code Library Explorer - by CodeSMART"
		End If
	End Sub

	''' <summary>
	''' True only while the manager exists, unlike WindowCreated, which only records that
	''' creation was tried.
	''' </summary>
	Public Function IsCreated() As Boolean
		Return IsNothing(m_oCodeLibCOM) = False
	End Function

	Public Function IsVisible() As Boolean
		If IsNothing(m_wndCodeLibrary) = False Then
			Return m_wndCodeLibrary.Visible
		Else
			Return False
		End If
	End Function

	Public Property AutoHides() As Boolean
		Get
			' With no window the getter falls through and returns False.
			If IsNothing(m_wndCodeLibrary) = False Then
				Return m_wndCodeLibrary.AutoHides
			End If
		End Get
		Set(ByVal Value As Boolean)
			If IsNothing(m_wndCodeLibrary) = False Then
				m_wndCodeLibrary.AutoHides = Value
			End If
		End Set
	End Property

	''' <summary>
	''' Given Name and Text, asks the Code Library manager to insert Text 
	'''   in the active code window.
	''' </summary>
	''' <param name="Name">
	''' Name (title) of the Text to be inserted in the CodeWindow.
	''' </param>
	''' <param name="Text"> 
	''' Text of the code to be inserted.
	''' </param>
	Public Sub InsertInCode(ByVal Name As String, ByVal Text As String)
		' Creates the tool window on demand; if creation fails, the insert is silently
		' skipped.
		If IsNothing(m_oCodeLibCOM) = True Then
			' Create the Toolwindow if necessary
			CreateWindow()
		End If


		If IsNothing(m_oCodeLibCOM) = False Then
			m_oCodeLibCOM.InsertInCode(Name, Text)
		End If
	End Sub

	''' <summary>
	''' Forwards the request of the CodeLibrary window to insert/move to a 
	'''   node with Key NodeKey under the CodeBehindSMART branch.
	''' </summary>
	''' <param name="NodeKey">
	''' Key of the node to be inserted in CodeBehindSMART tree.
	''' </param>
	Private Sub m_oCodeLibCOM_InsertIterativeCodeAsked(ByRef NodeKey As String) Handles m_oCodeLibCOM.InsertIterativeCodeAsked
		' The handler takes the key ByRef but the outer event passes it ByVal, so subscribers
		' cannot change the manager's value.
		RaiseEvent InsertIterativeCodeAsked(NodeKey)
	End Sub

#End Region

End Class
