' Launches the add-in's code-builder dialogs and passes them one shared context. Init stores the
' IDE, add-in, both settings stores, database server, workspace and a counter. Each of the ten
' command methods builds a dialog, hands that context to the dialog's own Init, and continues only
' if Init returns True. Most then call GenerateCode with the active document's language type; one
' shows its dialog modally instead. Init must run before any command, and Shutdown clears the
' references again. Each command rethrows SyvoRixException to its caller and reports any other
' exception through Globals.Utils.ExceptionMessage without rethrowing it.
Imports EnvDTE
Imports CyvaTor
Imports AxCsNamingStandardsNet2K5
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports SyvoRix.CodeSMART2008_2K5.Standards

Public Class AdvCodeBuildersEngine
	Private m_dteMain As DTE
	Private m_addinMain As AddIn
	Private m_oAppSettings_HKCU As CAppSettings
	Private m_oAppSettings_HKLM As CAppSettings
	Private m_oDbServer As Globals.DbServer
	Private m_Workspace As DAO.Workspace
	''' <summary>
	''' Stored by Init and cleared by Shutdown, but no command here passes it to a dialog.
	''' </summary>
	Private m_WindowHandler As WindowHandler
	''' <summary>
	''' Passed unchanged to every dialog's Init. Shutdown does not reset it, so it keeps its last
	''' value until Init runs again.
	''' </summary>
	Private m_iTimes As Integer

	Public Sub New()
	End Sub

	''' <summary>
	''' Each argument overwrites the previous reference and none is checked. Calling Init a second
	''' time simply replaces the context that later commands will use.
	''' </summary>
	Public Sub Init(ByVal oDTE As DTE, ByVal oAddIn As AddIn, ByVal oAppSettings_HKCU As CAppSettings, ByVal oAppSettings_HKLM As CAppSettings, ByVal oDbServer As Globals.DbServer, ByVal oWorkspace As DAO.Workspace, ByVal oWindowHandler As WindowHandler, ByVal iTimes As Integer)
		m_dteMain = oDTE
		m_addinMain = oAddIn
		m_oAppSettings_HKCU = oAppSettings_HKCU
		m_oAppSettings_HKLM = oAppSettings_HKLM
		m_oDbServer = oDbServer
		m_Workspace = oWorkspace
		m_WindowHandler = oWindowHandler
		m_iTimes = iTimes
	End Sub

	Public Sub InsertCustomExceptionClass()
		' The same pattern repeats in every command: create the dialog, let its Init decide
		' whether to go on, then generate. If Init returns False, nothing is generated and the
		' method ends quietly.
		Try
			Dim oDlg As New FCustomException
			If (oDlg.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)) Then
				' Every language-aware builder here makes the same call with eltVbNetCBoth as the
				' second argument, so they all get a language type worked out the same way.
				oDlg.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltVbNetCBoth))
			End If
			oDlg = Nothing
		Catch oEx As SyvoRixException
			' This catch must stay ahead of the general Exception catch. If the order were
			' swapped, the general handler would take SyvoRixException too, and it would no longer
			' reach the caller. A bare Throw rethrows with the original stack trace.
			Throw 'Used by the Release Tags Notification Tool to keep track of used features
		Catch oEx As Exception
			' The exception is shown and then swallowed, so the caller cannot tell a failed
			' command from one Init declined.
			Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.AdvCodeBuilders.InsertCustomExceptionClass", oEx)
		End Try
	End Sub

	Public Sub InsertCustomAttributeClass()
		Try
			Dim oDlg As New FCustomAttribute
			If (oDlg.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)) Then
				oDlg.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltVbNetCBoth))
			End If
			oDlg = Nothing
		Catch oEx As SyvoRixException
			Throw 'Used by the Release Tags Notification Tool to keep track of used features
		Catch oEx As Exception
			Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.AdvCodeBuilders.InsertCustomAttributeClass", oEx)
		End Try
	End Sub

	Public Sub InsertCustomFormatterClass()
		Try
			Dim oDlg As New FCustomFormatter
			If (oDlg.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)) Then
				oDlg.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltVbNetCBoth))
			End If
			oDlg = Nothing
		Catch oEx As SyvoRixException
			Throw 'Used by the Release Tags Notification Tool to keep track of used features
		Catch oEx As Exception
			Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.AdvCodeBuilders.InsertCustomFormatterClass", oEx)
		End Try
	End Sub

	Public Sub InsertCollectionClass()
		Try
			' This is the only command that shows a dialog modally instead of calling
			' GenerateCode.
			Dim oDlg As StronglyTypedCollection
			Dim oNameBuilder As CNameBuilder
			oNameBuilder = New CNameBuilder
			' The name builder gets only the gDbCode and gDbTeam members of the server, not the
			' whole object. It has to be set up before the dialog, because the dialog's Init takes
			' it as an argument.
			oNameBuilder.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer.gDbCode, m_oDbServer.gDbTeam, m_Workspace)
			oDlg = New StronglyTypedCollection
			If (oDlg.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, oNameBuilder, m_iTimes)) Then
				' ShowDialog blocks until the user closes the form, and Dispose runs only after
				' that. When Init returns False, the form is not disposed here.
				oDlg.ShowDialog()
				oDlg.Dispose()
			End If
			oDlg = Nothing
			oNameBuilder = Nothing
		Catch oEx As SyvoRixException
			Throw 'Used by the Release Tags Notification Tool to keep track of used features
		Catch oEx As Exception
			Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.AdvCodeBuilders.InsertCollectionClass", oEx)
		End Try
	End Sub

	Public Sub ImplementCSharpEventDefinition()
		Try
			Dim oDlg As New EventDefinitionForm
			If (oDlg.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)) Then
				' This builder's GenerateCode takes no language argument, unlike the other dialogs
				' here.
				oDlg.GenerateCode()
			End If
			oDlg = Nothing
		Catch oEx As SyvoRixException
			Throw 'Used by the Release Tags Notification Tool to keep track of used features
		Catch oEx As Exception
			Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.AdvCodeBuilders.ImplementCSharpEventDefinition", oEx)
		End Try
	End Sub

	Public Sub ImplementCommonObjectOps()
		Try
			Dim oDlg As New FCommonObjOps
			If (oDlg.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)) Then
				oDlg.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltVbNetCBoth))
			End If
			oDlg = Nothing
		Catch oEx As SyvoRixException
			Throw 'Used by the Release Tags Notification Tool to keep track of used features
		Catch oEx As Exception
			Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.AdvCodeBuilders.ImplementCommonObjectOps", oEx)
		End Try
	End Sub

	Public Sub ImplementMemberOverride()
		Try
			Dim oDlg As TypeMemberOverride
			Dim oNameBuilder As CNameBuilder
			oNameBuilder = New CNameBuilder
			' The name-builder setup matches InsertCollectionClass. This dialog, however,
			' generates code directly instead of showing itself.
			oNameBuilder.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer.gDbCode, m_oDbServer.gDbTeam, m_Workspace)
			oDlg = New TypeMemberOverride
			If (oDlg.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, oNameBuilder, m_iTimes)) Then
				oDlg.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltVbNetCBoth))
			End If
			oDlg = Nothing
			oNameBuilder = Nothing
		Catch oEx As SyvoRixException
			Throw 'Used by the Release Tags Notification Tool to keep track of used features
		Catch oEx As Exception
			Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.AdvCodeBuilders.ImplementMemberOverride", oEx)
		End Try
	End Sub

	Public Sub ImplementObjectSerialization()
		Try
			Dim oDlg As New FObjectSerialization
			If (oDlg.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)) Then
				oDlg.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltVbNetCBoth))
			End If
			oDlg = Nothing
		Catch oEx As SyvoRixException
			Throw 'Used by the Release Tags Notification Tool to keep track of used features
		Catch oEx As Exception
			Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.AdvCodeBuilders.ImplementObjectSerialization", oEx)
		End Try
	End Sub

	Public Sub ImplementInterface()
		Try
			Dim oDlg As New ImplementInterface
			If (oDlg.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)) Then
				oDlg.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltVbNetCBoth))
			End If
			oDlg = Nothing
		Catch oEx As SyvoRixException
			Throw 'Used by the Release Tags Notification Tool to keep track of used features
		Catch oEx As Exception
			Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.AdvCodeBuilders.ImplementInterface", oEx)
		End Try
	End Sub

	Public Sub ImplementObjectConstruction()
		Try
			Dim oDlg As New ObjConstrDestr
			If (oDlg.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)) Then
				oDlg.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltVbNetCBoth))
			End If
			oDlg = Nothing
		Catch oEx As SyvoRixException
			Throw 'Used by the Release Tags Notification Tool to keep track of used features
		Catch oEx As Exception
			Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.AdvCodeBuilders.ImplementObjectConstruction", oEx)
		End Try
	End Sub

	Public Sub Shutdown()
		' Shutdown releases every stored reference except the counter. A command called after
		' Shutdown but before a new Init would hand these cleared values to its dialog's Init.
		m_dteMain = Nothing
		m_addinMain = Nothing
		m_oAppSettings_HKCU = Nothing
		m_oAppSettings_HKLM = Nothing
		m_oDbServer = Nothing
		m_Workspace = Nothing
		m_WindowHandler = Nothing
	End Sub
End Class
