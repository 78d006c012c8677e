' Runs code-building commands against the IDE using automation objects, two settings stores, a
' database server and a DAO workspace that are all handed in at construction. Each public command
' creates a fresh CCodeBuildersNet, initialises it with those shared objects plus the server's
' code and team databases, calls one operation on it, then drops the reference. Any exception is
' reported through Utils.ExceptionMessage and not passed on to the caller. The constructor must
' run first, because every command reads oDbServer's gDbCode and gDbTeam. Two private reflection
' helpers test whether a method is an accessor of a property or of an event, optionally using a
' member list that the caller supplies.
Option Strict On
Option Explicit On

Imports DAO
Imports EnvDTE
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SolvaRen
Imports AxCsCodeBuildersNet2K3

Public Class CodeBuilders

#Region " constants "

  Const S_APP_NAME = "CodeSMART"
  Const S_REGKEY = "CodeBuilders"

#End Region

#Region " Member Variables "

  Private dteMain As EnvDTE.DTE
  Private addinMain As EnvDTE.AddIn
  Private oAppSettings_HKCU As CAppSettings
  Private oAppSettings_HKLM As CAppSettings
  Private oDbServer As Globals.DbServer

  Private oWorkspace As Workspace

#End Region

#Region " Constructor "

  ''' <summary>
  ''' Stores references only and validates nothing, so a Nothing argument surfaces later inside a
  ''' command's Init call, where the command's Try block reports it.
  ''' </summary>
  Public Sub New(ByVal DteObject As DTE, ByVal AddinObject As EnvDTE.AddIn, _
                ByVal AppSettingsObject_HKCU As CAppSettings, _
                ByVal AppSettingsObject_HKLM As CAppSettings, _
                ByVal DbServerObject As Globals.DbServer, ByVal WorkspaceObject As Workspace)
    dteMain = DteObject
    addinMain = AddinObject
    oAppSettings_HKCU = AppSettingsObject_HKCU
    oAppSettings_HKLM = AppSettingsObject_HKLM
    oDbServer = DbServerObject

    oWorkspace = WorkspaceObject
  End Sub

#End Region

#Region " CodeBuilder methods "

  Public Sub AddProperty()
    Try
      Dim objCodeBuildersNet As New CCodeBuildersNet
      With objCodeBuildersNet
        ' gDbCode and gDbTeam are read from oDbServer on every call, so each command sees the
        ' server's current databases and not a snapshot taken by the constructor.
        .Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam, oWorkspace)
        ' AddProperty, AddMethod and InsertClass differ only in the ENewItem value passed here.
        .NewItem(Nothing, ENewItem.PlaintextProperty)
      End With
      objCodeBuildersNet = Nothing
    Catch excp As Exception
      ' The error is shown and swallowed, so callers of these commands never see a failure.
      Utils.ExceptionMessage("Exception while processing the Add New Property command.", excp)
    End Try
  End Sub

  Public Sub AddMethod()
    Try
      Dim objCodeBuildersNet As New CCodeBuildersNet
      With objCodeBuildersNet
        .Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam, oWorkspace)

        .NewItem(Nothing, ENewItem.PlaintextMethod)
      End With
      objCodeBuildersNet = Nothing
    Catch excp As Exception
      Utils.ExceptionMessage("Exception while processing the Add New Method command.", excp)
    End Try
  End Sub

  Public Sub InsertClass()
    Try
      Dim objCodeBuildersNet As New CCodeBuildersNet
      With objCodeBuildersNet
        .Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam, oWorkspace)
        .NewItem(Nothing, ENewItem.InsertClass)
      End With
      objCodeBuildersNet = Nothing
    Catch excp As Exception
      Utils.ExceptionMessage("Exception while processing the Insert New Class command.", excp)
    End Try
  End Sub

  Public Sub NewLongOrSQLString()
    Try
      Dim objCodeBuildersNet As New CCodeBuildersNet
      With objCodeBuildersNet
        .Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam, oWorkspace)
        ' Uses a dedicated operation instead of NewItem, but the creation and Init steps match the
        ' other commands.
        .NewSQLLongString()
      End With
      objCodeBuildersNet = Nothing
    Catch excp As Exception
      Utils.ExceptionMessage("Exception while processing the New SQL Long String command.", excp)
    End Try
  End Sub

  Public Sub SwitchAssignmentValues()
    Try
      Dim objCodeBuildersNet As New CCodeBuildersNet
      With objCodeBuildersNet
        .Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam, oWorkspace)
        .SwitchAssignmentValues()
      End With
      If Not objCodeBuildersNet Is Nothing Then objCodeBuildersNet = Nothing
    Catch excp As Exception
      Utils.ExceptionMessage("Exception while processing the Switch Assignment Values command.", excp)
    End Try
  End Sub

#End Region

  ''' <summary>
  ''' Matches by reference identity (Is) against each property's getter and setter, including
  ''' non-public accessors. When properties is Nothing, it scans every instance and static, public
  ''' and non-public property of the method's declaring type. A method with no declaring type yields
  ''' False. Passing a precomputed array lets callers avoid repeating the reflection call when they
  ''' test many methods of one type.
  ''' </summary>
  Private Function IsPropertyMethod(ByVal methodInfo As System.Reflection.MethodInfo, _
                                    ByVal properties() As System.Reflection.PropertyInfo) As Boolean
    Dim intCnt As Integer
    Dim objGetMethodInfo As System.Reflection.MethodInfo
    Dim objSetMethodInfo As System.Reflection.MethodInfo
    Dim objProperties() As System.Reflection.PropertyInfo
    Dim objPropertyInfo As System.Reflection.PropertyInfo
    Dim objType As System.Type

    If properties Is Nothing Then
      If methodInfo.DeclaringType Is Nothing Then Return (False)
      objType = Nothing
      objProperties = Nothing

      objType = methodInfo.DeclaringType
      objProperties = objType.GetProperties(System.Reflection.BindingFlags.Instance Or _
          System.Reflection.BindingFlags.Static Or _
          System.Reflection.BindingFlags.Public Or _
          System.Reflection.BindingFlags.NonPublic)

    Else
      objProperties = properties
    End If

    intCnt = 0

    For intCnt = 0 To objProperties.Length - 1
      objPropertyInfo = objProperties(intCnt)
      ' For a read-only or write-only property one accessor is Nothing. Comparing Nothing with
      ' methodInfo by Is gives False, so the missing side simply never matches.
      objGetMethodInfo = objPropertyInfo.GetGetMethod(True)
      objSetMethodInfo = objPropertyInfo.GetSetMethod(True)

      If objGetMethodInfo Is methodInfo Or objSetMethodInfo Is methodInfo Then
        Return (True)
      End If
    Next intCnt

    ' Reached when the array is empty or no accessor matched.
    Return (False)
  End Function

  ''' <summary>
  ''' Follows the same pattern as IsPropertyMethod, but compares against event accessors retrieved
  ''' with non-public access allowed.
  ''' </summary>
  Private Function IsEventMethod(ByVal methodInfo As System.Reflection.MethodInfo, _
                                    ByVal events() As System.Reflection.EventInfo) As Boolean
    Dim intCnt As Integer
    Dim objEvents() As System.Reflection.EventInfo
    Dim objEventInfo As System.Reflection.EventInfo
    Dim objType As System.Type

    If events Is Nothing Then
      If methodInfo.DeclaringType Is Nothing Then Return (False)
      objType = Nothing
      objEvents = Nothing

      objType = methodInfo.DeclaringType
      objEvents = objType.GetEvents(System.Reflection.BindingFlags.Instance Or _
          System.Reflection.BindingFlags.Static Or _
          System.Reflection.BindingFlags.Public Or _
          System.Reflection.BindingFlags.NonPublic)

    Else
      objEvents = events
    End If

    intCnt = 0

    ' An empty events array skips the loop and returns False.
    For intCnt = 0 To objEvents.Length - 1
      objEventInfo = objEvents(intCnt)

      If objEventInfo.GetAddMethod(True) Is methodInfo Or _
          objEventInfo.GetRemoveMethod(True) Is methodInfo Or _
          objEventInfo.GetRemoveMethod(True) Is methodInfo Then
        Return (True)
      End If
    Next intCnt

    Return (False)
  End Function

End Class
