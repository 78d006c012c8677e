' Opens the add-in's two DAO code databases, Personal.mdb and Team.mdb, into the shared DbServer
' and keeps their folders in the user settings. InitCodeAutomation opens the personal database
' first and then the team one. Each follows the same steps: take a folder from the settings, or a
' default under the documents folder; fall back to the FCodeDbPathInit form when the file is
' missing; open the file; then make sure its Languages table has a 'Visual C++' row. The offline
' mode chosen in that form is held in m_bIsInOfflineMode and stops the folder from being saved.
Imports SyvoRix.CodeSMART2008_2K5.Utility

Public Class CodeAutomation

	''' <summary>
	''' Set only after both databases have opened, so later calls can skip the work.
	''' </summary>
	Private m_bInitialized As Boolean
	''' <summary>
	''' Written only by ResolveCodeDbPath and read by both Init methods, so it keeps the value from
	''' the last form shown, even across calls.
	''' </summary>
	Private m_bIsInOfflineMode As Boolean
	Private m_dteMain As EnvDTE.DTE
	Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
	Private m_oDbServer As DbServer
	Private m_oWorkspace As DAO.Workspace

	Private Declare Ansi Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

	Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal DbServerObject As DbServer, ByVal WorkspaceObject As DAO.Workspace)
		m_dteMain = DteObject
		m_oAppSettings_HKCU = AppSettingsObject_HKCU
		m_oDbServer = DbServerObject
		m_oWorkspace = WorkspaceObject
		m_bInitialized = False

		' Both offline flags are reset to 0 on construction, so each new instance starts by
		' looking for the online databases.
		m_oAppSettings_HKCU.SaveSetting("Databases\Offline", "PersIsInOfflineMode", 0)
		m_oAppSettings_HKCU.SaveSetting("Databases\Offline", "TeamIsInOfflineMode", 0)
	End Sub

	Public Function InitCodeAutomation(Optional ByVal Force As Boolean = False) As Boolean
		InitCodeAutomation = False

		' When already initialized and not forced, True is returned at once. A failed step returns
		' False and leaves the flag unset, so the next call retries both databases.
		If m_bInitialized And Force = False Then
			Return m_bInitialized
		End If

		If InitPersonalDB() = False Then
			Exit Function
		End If
		If InitTeamDB() = False Then
			Exit Function
		End If

		m_bInitialized = True
		Return True
	End Function

	Public Sub UpdateOfflineDatabases()
		' Creates a one-off updater, hands it the IDE and the settings, and runs the update.
		Dim oOfflineUpdate As AxCsTinyToolsNet2K5.COfflineUpdate = New AxCsTinyToolsNet2K5.COfflineUpdate
		oOfflineUpdate.Init(m_dteMain, Nothing, m_oAppSettings_HKCU, Nothing)
		oOfflineUpdate.UpdateOfflineDatabases()
		oOfflineUpdate = Nothing
	End Sub

	Private Function InitTeamDB() As Boolean
		Dim IsInOfflineMode As Boolean

		InitTeamDB = False
		If m_oWorkspace Is Nothing Then Exit Function

		Dim DbPath As String = ""
		Try
			Dim oGlobal As CyvaTor.CSuppGlobal = New CyvaTor.CSuppGlobal
			IsInOfflineMode = m_oAppSettings_HKCU.GetSetting("Databases\Offline", "TeamIsInOfflineMode", 0)
			' Online mode uses TeamDbPath and offline mode uses OfflineDbPath, each defaulting to
			' a folder under the documents folder; paths must end in a separator because the file
			' name is appended directly.
			If IsInOfflineMode = False Then
				DbPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases", "TeamDbPath", "")).Trim
				If (DbPath.Length = 0) Then
					DbPath = oGlobal.MyCsDocsFolder + "Databases\"
				End If
			Else
				DbPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDbPath", "")).Trim
				If (DbPath.Length = 0) Then
					DbPath = oGlobal.MyCsDocsFolder + "Databases\Offline\"
				End If
			End If
			' If Team.mdb is not in that folder, the path form resolves one; an empty result means
			' failure.
			If DbPath.Length > 0 Then
				If System.IO.File.Exists(DbPath + "Team.mdb") = False Then
					DbPath = ResolveCodeDbPath(DbPath, True)
				End If
			Else
				DbPath = ResolveCodeDbPath(DbPath, True)
			End If

			If DbPath.Length > 0 Then
				Try
					m_oDbServer.gDbTeam = m_oWorkspace.OpenDatabase(DbPath + "Team.mdb")
				Catch ex As Exception
					Utils.ExceptionMessage("Exception while opening the team database '" + DbPath + "Team.mdb'.", ex)
					Return False
				End Try

				If m_oDbServer.gDbTeam IsNot Nothing Then
					CheckLanguages(m_oDbServer.gDbTeam)

					' The path is saved only when the last form run did not pick offline mode, so
					' an offline path never replaces the online one.
					If m_bIsInOfflineMode = False Then
						m_oAppSettings_HKCU.SaveSetting("Databases", "TeamDbPath", DbPath)
					End If
				Else
					Return False
				End If
			Else
				Return False
			End If

		Catch ex As Exception
			Utils.ExceptionMessage("Exception while initializing the 'Team.mdb' database.", ex)
			Return False
		End Try

		Return True
	End Function

	Private Function InitPersonalDB() As Boolean
		Dim IsInOfflineMode As Boolean

		InitPersonalDB = False
		If m_oWorkspace Is Nothing Then Exit Function

		Dim DbPath As String = ""
		Try
			Dim oGlobal As CyvaTor.CSuppGlobal = New CyvaTor.CSuppGlobal
			IsInOfflineMode = m_oAppSettings_HKCU.GetSetting("Databases\Offline", "PersIsInOfflineMode", 0)
			If IsInOfflineMode = False Then
				' First, user can specify a DB folder in Settings
				DbPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases", "PersonalDbPath", "")).Trim
				If (DbPath.Length = 0) Then
					DbPath = oGlobal.MyCsDocsFolder + "Databases\"
				End If
			Else
				' Try personal offline database
				DbPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDbPath", "")).Trim
				If (DbPath.Length = 0) Then
					DbPath = oGlobal.MyCsDocsFolder + "Databases\Offline\"
				End If
			End If
			If DbPath.Length > 0 Then
				If System.IO.File.Exists(DbPath + "Personal.mdb") = False Then
					DbPath = ResolveCodeDbPath(DbPath, False)
				End If
			Else
				DbPath = ResolveCodeDbPath(DbPath, False)
			End If

			If DbPath.Length > 0 Then
				' Databases opened by an earlier call are closed first, so no handle or file lock
				' is left open.
				m_oDbServer.Release()
				Try
					m_oDbServer.gDbCode = m_oWorkspace.OpenDatabase(DbPath + "Personal.mdb")
				Catch ex As Exception
					Utils.ExceptionMessage("Exception while opening the personal database '" + DbPath + "Personal.mdb'.", ex)
					Return False
				End Try

				If m_oDbServer.gDbCode IsNot Nothing Then
					CheckLanguages(m_oDbServer.gDbCode)

					If m_bIsInOfflineMode = False Then
						m_oAppSettings_HKCU.SaveSetting("Databases", "PersonalDbPath", DbPath)
					End If
				Else
					Return False
				End If
			Else
				Return False
			End If

		Catch ex As Exception
			Utils.ExceptionMessage("Exception while initializing the 'Personal.mdb' database.", ex)
			Return False
		End Try

		Return True
	End Function

	Private Sub CheckLanguages(ByVal dbX As DAO.Database)
		Dim sName As String = ""
		Dim bVisualCPPExists As Boolean
		Dim oRS As DAO.Recordset

		' Nothing is checked unless the DbServer reports its databases as open.
		If m_oDbServer.InsureDbOpened(False) = False Then Exit Sub

		oRS = dbX.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
		If oRS IsNot Nothing Then
			bVisualCPPExists = False
			With oRS
				While Not .EOF
					If (Not IsDBNull(.Fields("Name").Value)) Then
						sName = CType(.Fields("Name").Value, String)
						' The match ignores case and surrounding spaces, so ' visual C++ ' counts.
						If sName.Trim.ToLower.Equals("visual c++") Then
							bVisualCPPExists = True
						End If
					End If
					.MoveNext()
				End While

				' A missing row is appended with LangType 3; errors while adding are ignored by On
				' Error Resume Next, which stays in effect for the rest of the method.
				If (Not bVisualCPPExists) Then
					' Won't throw the error box if this occurs
					On Error Resume Next
					.MoveFirst()
					.MoveLast(0)
					.AddNew()
					.Fields("Name").Value = "Visual C++"
					.Fields("LangType").Value = 3
					.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
				End If
			End With
			oRS.Close()
			oRS = Nothing
		End If
	End Sub

	Private Function ResolveCodeDbPath(ByVal StartPath As String, ByVal IsTeamDb As Boolean) As String
		Dim Path As String = ""
		Dim oForm As FCodeDbPathInit

		oForm = New FCodeDbPathInit
		oForm.Init(m_oAppSettings_HKCU, m_dteMain)
		' The form picks a folder starting from StartPath and records whether the user chose
		' offline mode; the result is trimmed and may be empty.
		Path = oForm.ResolvePath(StartPath, IsTeamDb)
		m_bIsInOfflineMode = oForm.IsInOfflineMode
		oForm = Nothing
		Return Path.Trim
	End Function

End Class
