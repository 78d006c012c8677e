' Launches code-generation builders inside the IDE, each of which inserts a particular kind of
' code into the active document. Init copies the IDE, add-in, settings, database and window
' references into fields. Each public Insert or Implement method then creates one builder and
' hands it those references. The builder's Init result decides whether it proceeds: most builders
' then generate code for the active document's language, while the collection builder shows a
' dialog. Init must run before any builder method, because each one reads the fields it sets.
' SyvoRixException passes through to the caller; any other exception is reported to the user and
' swallowed.
Option Strict On
Option Explicit On 

#Region "Imports Statements"
Imports SyvoRix.Utility
#End Region

#Region "Namespace"
#End Region

#Region "Advanced Code Builders Engine"
''' <summary>
''' Keeps only the state that Init copies in, and creates a new builder object on every call instead
''' of caching one.
''' </summary>
Public Class AdvCodeBuildersEngine
    ''' <summary>
    ''' Used in two ways: it is passed to every builder's Init, and
    ''' Globals.Utils.GetActiveDocumentLanguageType uses it to find the active document's language.
    ''' </summary>
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    ''' <summary>
    ''' Both settings objects go to every builder in the same order, HKCU first and HKLM second, so
    ''' the order of these two arguments must be kept when a call is added or changed.
    ''' </summary>
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Private m_oAppSettings_HKLM As SolvaRen.CAppSettings
    ''' <summary>
    ''' Only the gDbCode and gDbTeam members are used; each builder receives them as two separate
    ''' arguments rather than the server object itself.
    ''' </summary>
    Private m_oDbServer As Globals.DbServer
    Private m_Workspace As DAO.Workspace
    ''' <summary>
    ''' Stored by Init and released by Shutdown; the builder methods shown do not pass it on.
    ''' </summary>
    Private m_WindowHandler As WindowHandler
    ''' <summary>
    ''' Forwarded unchanged to every builder's Init, but not to the CNameBuilder's Init, which takes
    ''' one argument fewer.
    ''' </summary>
    Private m_iTimes As Integer

    ''' <summary>
    ''' Stores each argument without checking it. A second call replaces all eight fields, and
    ''' builders created afterwards see the new values.
    ''' </summary>
    Public Sub Init(ByVal oDTE As EnvDTE.DTE, _
                    ByVal oAddIn As EnvDTE.AddIn, _
                    ByVal oAppSettings_HKCU As SolvaRen.CAppSettings, _
                    ByVal oAppSettings_HKLM As SolvaRen.CAppSettings, _
                    ByVal oDbServer As Globals.DbServer, _
                    ByVal oWorkspace As DAO.Workspace, _
                    ByVal oWindowHandler As WindowHandler, _
                    ByVal iTimes As Integer)

        m_dteMain = oDTE
        m_addinMain = oAddIn
        m_oAppSettings_HKCU = oAppSettings_HKCU
        m_oAppSettings_HKLM = oAppSettings_HKLM
        m_oDbServer = oDbServer
        m_Workspace = oWorkspace
        m_WindowHandler = oWindowHandler
        m_iTimes = iTimes
    End Sub

    ''' <summary>
    ''' The pattern here repeats in the other builder methods: create the builder, call Init with
    ''' the stored fields, and generate code only when Init returns True. When Init returns False,
    ''' nothing is inserted and this method shows no message.
    ''' </summary>
    Public Sub InsertCustomExceptionClass()
        Try

            Dim objFCustomException As FCustomException
            objFCustomException = New FCustomException()

            If (objFCustomException.Init(Me.m_dteMain, _
                                         Me.m_addinMain, _
                                         Me.m_oAppSettings_HKCU, _
                                         Me.m_oAppSettings_HKLM, _
                                         Me.m_oDbServer.gDbCode, _
                                         Me.m_oDbServer.gDbTeam, _
                                         Me.m_Workspace, _
                                         Me.m_iTimes)) Then
                ' The language is looked up only after Init succeeds, from whichever document is
                ' active at that moment, and it decides what form of code the builder emits.
                objFCustomException.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(Me.m_dteMain))
            End If

            objFCustomException = Nothing
        Catch oEx As SyvoRixException
            ' This catch must stay above the generic one. VB tests Catch clauses in order, so
            ' placing it below Catch Exception would turn a SyvoRixException into a user
            ' message instead of passing it on to the caller.
            Throw
        Catch oGenEx As Exception
            ' The message names this method, so the user can see which builder failed. The
            ' exception is not rethrown, so the caller sees a normal return.
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " + _
                                           "SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.AdvCodeBuilders.InsertCustomExceptionClass", _
                                           oGenEx)
        End Try
    End Sub

    Public Sub InsertCustomAttributeClass()
        Try

            Dim objFCustomAttribute As FCustomAttribute
            objFCustomAttribute = New FCustomAttribute()

            If (objFCustomAttribute.Init(Me.m_dteMain, _
                                         Me.m_addinMain, _
                                         Me.m_oAppSettings_HKCU, _
                                         Me.m_oAppSettings_HKLM, _
                                         Me.m_oDbServer.gDbCode, _
                                         Me.m_oDbServer.gDbTeam, _
                                         Me.m_Workspace, _
                                         Me.m_iTimes)) Then
                objFCustomAttribute.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(Me.m_dteMain))
            End If

            objFCustomAttribute = Nothing
        Catch oEx As SyvoRixException
            ' A bare Throw rethrows the same exception object with its original stack trace. Throw
            ' oEx would reset the trace to this line.
            Throw
        Catch oGenEx As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " + _
                                           "SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.AdvCodeBuilders.InsertCustomAttributeClass", _
                                           oGenEx)
        End Try
    End Sub

    Public Sub InsertCustomFormatterClass()
        Try

            Dim objFormatter As FCustomFormatter
            objFormatter = New FCustomFormatter()

            If (objFormatter.Init(Me.m_dteMain, _
                                  Me.m_addinMain, _
                                  Me.m_oAppSettings_HKCU, _
                                  Me.m_oAppSettings_HKLM, _
                                  Me.m_oDbServer.gDbCode, _
                                  Me.m_oDbServer.gDbTeam, _
                                  Me.m_Workspace, _
                                  Me.m_iTimes)) Then
                objFormatter.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(Me.m_dteMain))
            End If

            objFormatter = Nothing
        Catch oEx As SyvoRixException
            Throw
        Catch oGenEx As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " + _
                                           "SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.AdvCodeBuilders.InsertCustomFormatterClass", _
                                           oGenEx)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other builders, this one also needs a name builder, and it runs as a modal dialog
    ''' rather than through GenerateCode.
    ''' </summary>
    Public Sub InsertCollectionClass()
        Try
            ' A fresh CNameBuilder is created and initialised for each call. Its Init takes the
            ' same references as the builders apart from m_iTimes, and its result is not checked.
            Dim oNameBuilder As AxCsNamingStandardsNet2K3.CNameBuilder
            oNameBuilder = New AxCsNamingStandardsNet2K3.CNameBuilderClass()
            oNameBuilder.Init(Me.m_dteMain, _
                              Me.m_addinMain, _
                              Me.m_oAppSettings_HKCU, _
                              Me.m_oAppSettings_HKLM, _
                              Me.m_oDbServer.gDbCode, _
                              Me.m_oDbServer.gDbTeam, _
                              Me.m_Workspace)

            Dim objFCollection As StronglyTypedCollection
            objFCollection = New StronglyTypedCollection()

            ' The name builder goes in fifth position, between the HKLM settings and gDbCode. The
            ' same order is used in ImplementMemberOverride.
            If (objFCollection.Init(Me.m_dteMain, _
                                    Me.m_addinMain, _
                                    Me.m_oAppSettings_HKCU, _
                                    Me.m_oAppSettings_HKLM, _
                                    oNameBuilder, _
                                    Me.m_oDbServer.gDbCode, _
                                    Me.m_oDbServer.gDbTeam, _
                                    Me.m_Workspace, _
                                    Me.m_iTimes)) Then
                ' ShowDialog blocks until the dialog closes, so Dispose runs only afterwards. If
                ' ShowDialog throws, Dispose is skipped and control goes to the Catch clauses.
                objFCollection.ShowDialog()
                objFCollection.Dispose()
            End If

            objFCollection = Nothing
            oNameBuilder = Nothing
        Catch oEx As SyvoRixException
            Throw
        Catch oGenEx As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " + _
                                           "SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.AdvCodeBuilders.InsertCollectionClass", _
                                           oGenEx)
        End Try
    End Sub

    ''' <summary>
    ''' The only builder called without a language argument: GenerateCode takes no parameters here,
    ''' so the active document's language is never looked up.
    ''' </summary>
    Public Sub ImplementCSharpEventDefinition()
        Try

            Dim objEventHandlerForm As EventDefinitionForm
            objEventHandlerForm = New EventDefinitionForm()

            If (objEventHandlerForm.Init(Me.m_dteMain, _
                                         Me.m_addinMain, _
                                         Me.m_oAppSettings_HKCU, _
                                         Me.m_oAppSettings_HKLM, _
                                         Me.m_oDbServer.gDbCode, _
                                         Me.m_oDbServer.gDbTeam, _
                                         Me.m_Workspace, _
                                         Me.m_iTimes)) Then
                objEventHandlerForm.GenerateCode()
            End If

            objEventHandlerForm = Nothing
        Catch oEx As SyvoRixException
            Throw
        Catch oGenEx As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " + _
                                           "SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.AdvCodeBuilders.ImplementCSharpEventDefinition", _
                                           oGenEx)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same create, Init, then GenerateCode sequence as InsertCustomExceptionClass.
    ''' </summary>
    Public Sub ImplementCommonObjectOps()
        Try
            Dim objComObjOps As FCommonObjOps
            objComObjOps = New FCommonObjOps()

            If (objComObjOps.Init(Me.m_dteMain, _
                                  Me.m_addinMain, _
                                  Me.m_oAppSettings_HKCU, _
                                  Me.m_oAppSettings_HKLM, _
                                  Me.m_oDbServer.gDbCode, _
                                  Me.m_oDbServer.gDbTeam, _
                                  Me.m_Workspace, _
                                  Me.m_iTimes)) Then
                objComObjOps.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(Me.m_dteMain))
            End If

            objComObjOps = Nothing
        Catch oEx As SyvoRixException
            Throw
        Catch oGenEx As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " + _
                                           "SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.AdvCodeBuilders.ImplementCommonObjectOps", _
                                           oGenEx)
        End Try
    End Sub

    ''' <summary>
    ''' Like InsertCollectionClass, it builds and initialises a CNameBuilder first, but it finishes
    ''' with GenerateCode instead of a dialog.
    ''' </summary>
    Public Sub ImplementMemberOverride()
        Try
            Dim oNameBuilder As AxCsNamingStandardsNet2K3.CNameBuilder
            oNameBuilder = New AxCsNamingStandardsNet2K3.CNameBuilderClass()
            oNameBuilder.Init(Me.m_dteMain, _
                              Me.m_addinMain, _
                              Me.m_oAppSettings_HKCU, _
                              Me.m_oAppSettings_HKLM, _
                              Me.m_oDbServer.gDbCode, _
                              Me.m_oDbServer.gDbTeam, _
                              Me.m_Workspace)

            Dim objMemberOverride As TypeMemberOverride
            objMemberOverride = New TypeMemberOverride()

            ' Init receives the name builder in the same fifth position used by the collection
            ' builder.
            If (objMemberOverride.Init(Me.m_dteMain, _
                                       Me.m_addinMain, _
                                       Me.m_oAppSettings_HKCU, _
                                       Me.m_oAppSettings_HKLM, _
                                       oNameBuilder, _
                                       Me.m_oDbServer.gDbCode, _
                                       Me.m_oDbServer.gDbTeam, _
                                       Me.m_Workspace, _
                                       Me.m_iTimes)) Then
                objMemberOverride.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(Me.m_dteMain))
            End If

            objMemberOverride = Nothing
            oNameBuilder = Nothing
        Catch oEx As SyvoRixException
            Throw
        Catch oGenEx As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " + _
                                           "SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.AdvCodeBuilders.ImplementMemberOverride", _
                                           oGenEx)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the other GenerateCode builders; only the builder type and the method name
    ''' in the error message differ.
    ''' </summary>
    Public Sub ImplementObjectSerialization()
        Try

            Dim objSerialization As FObjectSerialization
            objSerialization = New FObjectSerialization()

            If (objSerialization.Init(Me.m_dteMain, _
                                      Me.m_addinMain, _
                                      Me.m_oAppSettings_HKCU, _
                                      Me.m_oAppSettings_HKLM, _
                                      Me.m_oDbServer.gDbCode, _
                                      Me.m_oDbServer.gDbTeam, _
                                      Me.m_Workspace, _
                                      Me.m_iTimes)) Then
                objSerialization.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(Me.m_dteMain))
            End If

            objSerialization = Nothing
        Catch oEx As SyvoRixException
            Throw
        Catch oGenEx As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " + _
                                           "SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.AdvCodeBuilders.ImplementObjectSerialization", _
                                           oGenEx)
        End Try
    End Sub

    ''' <summary>
    ''' Because the method and the builder type share a name, the As and New clauses below refer to
    ''' the builder type, not to this method.
    ''' </summary>
    Public Sub ImplementInterface()
        Try

            Dim objInterfaceProvider As ImplementInterface
            objInterfaceProvider = New ImplementInterface()

            If (objInterfaceProvider.Init(Me.m_dteMain, _
                                          Me.m_addinMain, _
                                          Me.m_oAppSettings_HKCU, _
                                          Me.m_oAppSettings_HKLM, _
                                          Me.m_oDbServer.gDbCode, _
                                          Me.m_oDbServer.gDbTeam, _
                                          Me.m_Workspace, _
                                          Me.m_iTimes)) Then
                objInterfaceProvider.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(Me.m_dteMain))
            End If

            objInterfaceProvider = Nothing
        Catch oEx As SyvoRixException
            Throw
        Catch oGenEx As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " + _
                                           "SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.AdvCodeBuilders.ImplementInterface", _
                                           oGenEx)
        End Try
    End Sub

    ''' <summary>
    ''' Same create, Init, then GenerateCode sequence; the builder object is dropped whether or not
    ''' Init succeeded.
    ''' </summary>
    Public Sub ImplementObjectConstruction()
        Try

            Dim objConstructors As ObjConstrDestr
            objConstructors = New ObjConstrDestr()

            If (objConstructors.Init(Me.m_dteMain, _
                                     Me.m_addinMain, _
                                     Me.m_oAppSettings_HKCU, _
                                     Me.m_oAppSettings_HKLM, _
                                     Me.m_oDbServer.gDbCode, _
                                     Me.m_oDbServer.gDbTeam, _
                                     Me.m_Workspace, _
                                     Me.m_iTimes)) Then
                objConstructors.GenerateCode(Globals.Utils.GetActiveDocumentLanguageType(Me.m_dteMain))
            End If

            objConstructors = Nothing
        Catch oEx As SyvoRixException
            Throw
        Catch oGenEx As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " + _
                                           "SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.AdvCodeBuilders.ImplementObjectConstruction", _
                                           oGenEx)
        End Try
    End Sub

    ''' <summary>
    ''' Releases the references set by Init so the IDE and database objects are no longer held here.
    ''' m_iTimes is left as it is. Init must be called again before any builder method is used.
    ''' </summary>
    Public Sub Shutdown()
        'Parameters
        Me.m_dteMain = Nothing
        Me.m_addinMain = Nothing
        Me.m_oAppSettings_HKCU = Nothing
        Me.m_oAppSettings_HKLM = Nothing
        ' Every builder method reads gDbCode and gDbTeam through this field, so it must be set
        ' again before the next builder call.
        Me.m_oDbServer = Nothing
        Me.m_Workspace = Nothing
        'Property Window
        Me.m_WindowHandler = Nothing
    End Sub
End Class

#End Region
