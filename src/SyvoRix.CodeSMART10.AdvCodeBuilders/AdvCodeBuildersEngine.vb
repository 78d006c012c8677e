''' <summary>
''' Acts as the dispatch point for a set of code-builder forms: Init stores the host environment
''' objects, settings, database server, workspace and counter in fields, and each Insert/Implement
''' method later hands those same fields to a newly created form. Every builder follows one pattern:
''' create the form, call its Init, and only when Init returns True let the form generate code or
''' show itself. Init must therefore run before any builder method, and Shutdown releases the stored
''' references afterwards. A SyvoRixException passes through to the caller unchanged, while any
''' other exception is reported through Globals.Utils.ExceptionMessage and goes no further.
''' </summary>
Public Class AdvCodeBuildersEngine
	#Region " DECLARATION "
	''' <summary>
	''' Host environment and add-in objects supplied by Init; every builder form receives them, and
	''' Shutdown sets them back to Nothing.
	''' </summary>
	Private m_dteMain As EnvDTE80.DTE2
	Private m_addinMain As EnvDTE.AddIn
	Private m_oAppSettings_HKCU As DraraRen.CAppSettings
	Private m_oAppSettings_HKLM As DraraRen.CAppSettings
	''' <summary>
	''' Database server passed whole to the forms; the collection and member-override builders also
	''' read its gDbCode and gDbTeam members for the name builder.
	''' </summary>
	Private m_oDbServer As Globals.DbServer
	Private m_Workspace As DAO.Workspace
	Private m_WindowHandler As Utility.WindowHandler
	''' <summary>
	''' Counter forwarded unchanged to each form's Init; Shutdown leaves it alone, so it keeps the
	''' last value given to Init.
	''' </summary>
	Private m_iTimes As Integer
	#End Region	 ' DECLARATION

	#Region " IIntegrableEngine Interface "
	''' <summary>
	''' Only copies its arguments into the fields without checking them, so a Nothing argument is
	''' stored as Nothing and shows up only when a builder passes it on or dereferences it. Calling
	''' Init again replaces every stored reference.
	''' </summary>
	Public Sub Init(ByVal oDTE As EnvDTE80.DTE2, ByVal oAddIn As EnvDTE.AddIn, ByVal oAppSettings_HKCU As DraraRen.CAppSettings, ByVal oAppSettings_HKLM As DraraRen.CAppSettings, ByVal oDbServer As Globals.DbServer, ByVal oWorkspace As DAO.Workspace, ByVal oWindowHandler As Utility.WindowHandler, ByVal iTimes As Integer)
		' Assign all global application variables.
		m_dteMain = oDTE
		m_addinMain = oAddIn
		m_oAppSettings_HKCU = oAppSettings_HKCU
		m_oAppSettings_HKLM = oAppSettings_HKLM
		m_oDbServer = oDbServer
		m_Workspace = oWorkspace
		m_WindowHandler = oWindowHandler
		m_iTimes = iTimes
	End Sub
	#End Region	 ' IIntegrableEngine Interface

	#Region " IMPLEMENT ADVANCED CODE BUILDERS "
	''' <summary>
	''' Generates a custom exception class in the language of the active document, provided the
	''' form's Init accepts the current state.
	''' </summary>
	Public Sub InsertCustomExceptionClass()
		Try

			Dim bolActivo As Boolean
			Dim form As FCustomException

			form = New FCustomException
			bolActivo = form.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)
			' A False result from Init skips generation entirely and the method returns quietly.
			If bolActivo Then
				form.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltBoth)) 
			End If

			form = Nothing
		Catch ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
			Throw
		Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage ("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.AdvCodeBuilders.AdvCodeBuilders.InsertCustomExceptionClass", ex)
		End Try
	End Sub
	''' <summary>
	''' Same create, Init, generate sequence as the exception builder, using the custom attribute
	''' form.
	''' </summary>
	Public Sub InsertCustomAttributeClass()
		Try

			Dim bolActivo As Boolean
			Dim form As FCustomAttribute

			form = New FCustomAttribute
			bolActivo = form.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)
			If bolActivo Then
				form.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltBoth))
			End If

			form = Nothing
		Catch ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
			Throw
		Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage ("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.AdvCodeBuilders.AdvCodeBuilders.InsertCustomAttributeClass", ex)
		End Try
	End Sub
	''' <summary>
	''' Same sequence again, for the custom formatter form.
	''' </summary>
	Public Sub InsertCustomFormatterClass()
		Try

			Dim bolActivo As Boolean
			Dim form As FCustomFormatter

			form = New FCustomFormatter
			bolActivo = form.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)
			If bolActivo Then
				form.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltBoth)) 
			End If

			form = Nothing
		Catch ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
			Throw
		Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage ("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.AdvCodeBuilders.AdvCodeBuilders.InsertCustomFormatterClass", ex)
		End Try
	End Sub
	''' <summary>
	''' Unlike the other builders, this one shows its form as a modal dialog instead of calling
	''' GenerateCode, and disposes the form afterwards.
	''' </summary>
	Public Sub InsertCollectionClass()
		Try

			Dim bolActivo As Boolean
			Dim form As StronglyTypedCollection
			' A name builder is created for each call, initialised with the settings, the code and
			' team databases from the server object, and the workspace, then handed to the form.
			Dim oNameBuider As New AxCsNamingStandardsNet10.CNameBuilder

			' Reading gDbCode and gDbTeam dereferences m_oDbServer, so calling this before Init
			' raises an exception that ends up in the generic handler below.
			oNameBuider.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer.gDbCode, m_oDbServer.gDbTeam, m_Workspace)

			form = New StronglyTypedCollection
			bolActivo = form.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, oNameBuider, m_iTimes)
			If bolActivo Then
				' ShowDialog blocks until the user closes the form; Dispose then releases it, and
				' both run only when Init returned True.
				form.ShowDialog()
				form.Dispose()
			End If

			form = Nothing
			oNameBuider = Nothing
		Catch ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
			Throw
		Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage ("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.AdvCodeBuilders.AdvCodeBuilders.InsertCollectionClass", ex)
		End Try
	End Sub
	''' <summary>
	''' GenerateCode here takes no language argument, unlike the other builders, which pass the
	''' language type of the active document.
	''' </summary>
	Public Sub ImplementCSharpEventDefinition()
		Try

			Dim bolActivo As Boolean
			Dim form As EventDefinitionForm

			form = New EventDefinitionForm
			bolActivo = form.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)
			If bolActivo Then
				form.GenerateCode()
			End If

			form = Nothing
		Catch ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
			Throw
		Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage ("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.AdvCodeBuilders.AdvCodeBuilders.ImplementCSharpEventDefinition", ex)
		End Try
	End Sub
	Public Sub ImplementCommonObjectOps()
		Try

			Dim bolActivo As Boolean
			Dim form As FCommonObjOps

			form = New FCommonObjOps
			bolActivo = form.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)
			If bolActivo Then
				form.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltBoth)) 
			End If

			form = Nothing
		Catch ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
			Throw
		Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage ("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.AdvCodeBuilders.AdvCodeBuilders.ImplementCommonObjectOps", ex)
		End Try
	End Sub
	''' <summary>
	''' Like the collection builder, this one builds a name builder for its form, but then generates
	''' code directly rather than showing a dialog.
	''' </summary>
	Public Sub ImplementMemberOverride()
		Try

			Dim bolActivo As Boolean
			Dim form As TypeMemberOverride
			Dim oNameBuider As New AxCsNamingStandardsNet10.CNameBuilder

			oNameBuider.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer.gDbCode, m_oDbServer.gDbTeam, m_Workspace)

			form = New TypeMemberOverride
			bolActivo = form.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, oNameBuider, m_iTimes)
			If bolActivo Then
				form.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltBoth)) 
			End If

			form = Nothing
			oNameBuider = Nothing
		Catch ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
			Throw
		Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage ("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.AdvCodeBuilders.AdvCodeBuilders.ImplementMemberOverride", ex)
		End Try
	End Sub
	''' <summary>
	''' Object serialization builder, following the common create, Init, generate sequence.
	''' </summary>
	Public Sub ImplementObjectSerialization()
		Try

			Dim bolActivo As Boolean
			Dim form As FObjectSerialization

			form = New FObjectSerialization
			bolActivo = form.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)
			If bolActivo Then
				form.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltBoth)) 
			End If

			form = Nothing
		Catch ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
			Throw
		Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage ("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.AdvCodeBuilders.AdvCodeBuilders.ImplementObjectSerialization", ex)
		End Try
	End Sub
    ''' <summary>
    ''' Builds an interface implementation through the ImplementInterface form, which shares this
    ''' method's name, using the common sequence.
    ''' </summary>
    Public Sub ImplementInterface()
        Try

            Dim bolActivo As Boolean
            Dim form As ImplementInterface

            form = New ImplementInterface
            bolActivo = form.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)
            If bolActivo Then
                form.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltBoth))
            End If

            form = Nothing
        Catch ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.AdvCodeBuilders.AdvCodeBuilders.ImplementInterface", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Object construction builder through the ObjConstrDestr form, same sequence as the others.
    ''' </summary>
    Public Sub ImplementObjectConstruction()
        Try

            Dim bolActivo As Boolean
            Dim form As ObjConstrDestr

            form = New ObjConstrDestr
            bolActivo = form.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_Workspace, m_iTimes)
            If bolActivo Then
                form.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(m_dteMain, Globals.ELanguageType.eltBoth))
            End If

            form = Nothing
        Catch ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.AdvCodeBuilders.AdvCodeBuilders.ImplementObjectConstruction", ex)
        End Try
    End Sub
	#End Region	 ' IMPLEMENT ADVANCED CODE BUILDERS

	#Region " IIntegrableEngine INTERFACE "
	''' <summary>
	''' Releases the stored references so the engine no longer holds the host objects; any builder
	''' called after this passes Nothing to its form. m_iTimes is not reset.
	''' </summary>
	Public Sub Shutdown()
		m_dteMain = Nothing
		m_addinMain = Nothing
		m_oAppSettings_HKCU = Nothing
		m_oAppSettings_HKLM = Nothing
		m_oDbServer = Nothing
		m_Workspace = Nothing
		m_WindowHandler = Nothing
	End Sub
	#End Region	 ' IIntegrableEngine INTERFACE
End Class
