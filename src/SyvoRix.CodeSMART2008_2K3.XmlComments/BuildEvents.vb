' Generates XML documentation comments for a Visual Basic project once that project builds
' successfully in the IDE. The constructor hooks the IDE's build events and stores a command spy.
' The spy's BeforeExecute handler records in m_bInDebug whether the latest command counts as a
' build. The build-done handler reads that flag before calling HandleXMLCommentsBuild, which
' checks a per-user setting and the project file name, finds the matching solution project and
' runs the output generator on it. The outcome for a finished build therefore depends on the
' command seen just before it.
Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports System.Xml
Imports System.IO

Friend Class BuildEvents

#Region "Member Variables"

       ''' <summary>
       ''' Both fields are declared WithEvents, so assigning an object attaches the Handles methods
       ''' below and assigning Nothing detaches them.
       ''' </summary>
       Private WithEvents m_BuildEvents As EnvDTE.BuildEvents
       Private WithEvents m_BuildCommandsSpy As CyreDex.CCommandsSpy

	Private m_bInDebug As Boolean					'Set to true when the last command was not a build command (debug session).
	Private m_dteMain As EnvDTE.DTE
	Private m_addinMain As EnvDTE.AddIn
	Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
	Private m_oAppSettings_HKLM As SolvaRen.CAppSettings
       Private m_oDBServer As SyvoRix.CodeSMART2008_2K3.Globals.DbServer
       ''' <summary>
       ''' Passed unchanged to every XmlCommentsOutputGenerator this class creates.
       ''' </summary>
       Private m_bFromCommandLine As Boolean


#End Region

#Region "Constructor"

       Sub New(ByVal DteObject As EnvDTE.DTE, _
               ByVal AddinObject As EnvDTE.AddIn, _
               ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
               ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, _
               ByVal oDBServer As SyvoRix.CodeSMART2008_2K3.Globals.DbServer, _
               ByVal bFromCommandLine As Boolean, _
               ByVal oCmdSpy As CyreDex.CCommandsSpy)

           m_dteMain = DteObject
           m_addinMain = AddinObject
           m_oAppSettings_HKCU = AppSettingsObject_HKCU
           m_oAppSettings_HKLM = AppSettingsObject_HKLM
           m_oDBServer = oDBServer
           m_bFromCommandLine = bFromCommandLine

           'Wire the events:

           m_BuildEvents = Nothing
           ' The assignment through the WithEvents field is what attaches
           ' m_BuildEvent_OnBuildProjConfigDone; clearing the field first detaches any earlier
           ' object.
           m_BuildEvents = m_dteMain.Events.BuildEvents

           'set commandspy object
           Me.m_BuildCommandsSpy = oCmdSpy

       End Sub

#End Region

	''' <summary>
	''' Detaches the build-event handler, then shuts down and releases the spy. A second call finds
	''' the spy already Nothing and only clears the build events again.
	''' </summary>
	Public Sub Shutdown()
           Me.m_BuildEvents = Nothing

           If Not Me.m_BuildCommandsSpy Is Nothing Then
               Me.m_BuildCommandsSpy.Shutdown()
               Me.m_BuildCommandsSpy = Nothing
           End If

	End Sub

       ''' <summary>
       ''' Runs once for each project configuration that finishes building. Nothing happens when the
       ''' last command did not count as a build, or when the build failed.
       ''' </summary>
       Private Sub m_BuildEvent_OnBuildProjConfigDone(ByVal Project As String, ByVal ProjectConfig As String, ByVal Platform As String, ByVal SolutionConfig As String, ByVal Success As Boolean) Handles m_BuildEvents.OnBuildProjConfigDone

           Try
               If m_bInDebug Then Exit Sub
               If Success = True Then
                   Try
                       ' Any exception from generation is discarded here, so it never reaches the
                       ' outer handlers.
                       Me.HandleXMLCommentsBuild(Project)
                   Catch ex As Exception
                   End Try
               End If
           Catch ex As SyvoRix.Utility.SyvoRixException
               ' SyvoRixException is rethrown to the caller; any other exception is reported
               ' through ExceptionMessage.
               Throw
           Catch ex As Exception
               Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.XmlComments.BuildEvents.m_BuildEvent_OnBuildProjConfigDone (System.String, System.String, System.String, System.String, System.Boolean)", ex)
           End Try

       End Sub

       ''' <summary>
       ''' Resolves the command name from Guid and ID. Names starting with "build." in any case,
       ''' such as "Build.BuildSolution", clear the flag. If the lookup throws, the flag is set and
       ''' generation is skipped.
       ''' </summary>
       Private Sub m_BuildCommandsSpy_BeforeExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object, ByRef CancelDefault As Boolean) Handles m_BuildCommandsSpy.BeforeExecute

           Dim cmdItem As EnvDTE.Command
           Dim sCmd As String = ""

           Try
               cmdItem = m_dteMain.Commands.Item(Guid, ID)
               If Not cmdItem Is Nothing Then
                   sCmd = cmdItem.Name
               End If
               ' Normalizing a Nothing name lets the ToLower call below run without a null check.
               If sCmd Is Nothing Then sCmd = ""

               If sCmd.ToLower().StartsWith("build.") Then
                   'This is the normal build proceedure, set debug to false and return.
                   m_bInDebug = False
                   Exit Sub
               End If

               'Here, we might be in a debug session.  But what actually counts is if we were building a particular solution config (from the Config Manager dlg)
               If Guid.ToLower().Equals("{5EFC7975-14BC-11CF-9B2B-00AA00573819}".ToLower()) AndAlso ID = 892 Then m_bInDebug = False Else m_bInDebug = True

           Catch ex As Exception
               m_bInDebug = True
           End Try


       End Sub

       Private Sub HandleXMLCommentsBuild(ByVal Project As String)

           Dim gen As XmlCommentsOutputGenerator

           'Check if to generate on build.
           Dim sTmp As String = ""
           Dim sPrjName As String = ""

           If Project Is Nothing Then Exit Sub
           If m_oAppSettings_HKCU.GetSetting("XML Comments", "GenerateOnBuildVB", 1) Then
               'we only care about vb build.  We are generating the comments during build so the output can be used by release.
               Dim bIsVbProj As Boolean
               ' This is a substring test anywhere in the string, so "C:\Src\App.vbproj" passes,
               ' as does a name containing ".vbdproj".
               bIsVbProj = Project.ToLower().IndexOf(".vbproj") > -1
               If Not bIsVbProj Then bIsVbProj = Project.ToLower().IndexOf(".vbdproj") > -1
               If bIsVbProj Then
                   Try
                       ' If the constructor throws, gen stays Nothing and the method does nothing
                       ' more.
                       gen = New XmlCommentsOutputGenerator(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_bFromCommandLine)
                   Catch ex As Exception
                       gen = Nothing
                   End Try
                   If Not gen Is Nothing Then
                       'Pass the selected project so we can get the right namespace\project level docs.
                       Try
                           ' Strips the directory so the name can be compared with the file names
                           ' of the solution's projects below.
                           sPrjName = System.IO.Path.GetFileName(Project)
                       Catch ex As Exception
                           sPrjName = ""
                       End Try
                       If Not sPrjName Is Nothing AndAlso sPrjName.Length > 0 Then
                           Dim bLookup As Boolean = False
                           Dim project2k3 As EnvDTE.Project
                           Dim prj As EnvDTE.Project
                           For Each prj In m_dteMain.Solution.Projects
                               Try
                                   sTmp = System.IO.Path.GetFileName(prj.FullName)
                               Catch ex As Exception
                                   sTmp = ""
                               End Try
                               ' Matching is by the whole file name, ignoring case, so
                               ' "C:\Src\App.vbproj" matches the project name "App.vbproj". When
                               ' several projects have that name, the first in solution order
                               ' wins.
                               If Not sTmp Is Nothing AndAlso sTmp.Length > 0 AndAlso sTmp.ToLower().Equals(sPrjName.ToLower()) Then
                                   bLookup = True
                                   project2k3 = prj
                                   Exit For
                               End If
                           Next prj

                           If bLookup Then
                               Try
                                   ' Only reached after a match, so project2k3 has been assigned.
                                   ' Exceptions from generation are discarded.
                                   gen.GenerateXMLComments(project2k3, False, True)
                               Catch ex As Exception
                               End Try
                           End If
                       End If
                       gen = Nothing
                   End If
               End If
           End If
       End Sub

       ''' <summary>
       ''' Left empty, so m_bInDebug depends only on BeforeExecute.
       ''' </summary>
       Private Sub m_BuildCommandsSpy_AfterExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object) Handles m_BuildCommandsSpy.AfterExecute

       End Sub

   End Class
