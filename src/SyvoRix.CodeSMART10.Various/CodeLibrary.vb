' Hosts a Code Library manager COM object (WelmeVia.CCodeLibraryManager) inside the add-in and
' creates it lazily, the first time a command, show request or insertion needs it. Commands,
' content refreshes and code insertions are forwarded to it. Its InsertIterativeCodeAsked event is
' re-raised to callers. Its MenuPopupAsked event sets which items of the explorer popup are
' visible, and their captions, before the popup is shown. Only the six-argument constructor
' supplies the settings and database objects that CreateWindow and RefreshContents pass on; the
' two-argument form is enough for the UISetup methods.
#Region " Imports "

Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars

Imports SyvoRix.CodeSMART10.Globals

#End Region
#Region " CodeLibrary "

Public Class CodeLibrary

#Region " Class Declarations "

   ''' <summary>
   ''' Becomes True after the first CreateWindow attempt, even a failed one, so creation is never
   ''' retried; after a failure or Shutdown, ShowWindow and InsertInCode still call CreateWindow,
   ''' which then does nothing, and they exit.
   ''' </summary>
   Public WindowCreated As Boolean = False

#End Region
#Region " Events "

   ''' <summary>
   ''' Re-raised unchanged from the COM manager's event of the same name, carrying the key of the
   ''' node it concerns.
   ''' </summary>
   Public Event InsertIterativeCodeAsked(ByVal NodeKey As String)
#End Region
#Region " Private Declarations "

   Private m_dteMain As DTE2
   Private m_addinMain As AddIn

   ''' <summary>
   ''' Handed to the manager's Init; these four stay Nothing when the two-argument constructor is
   ''' used.
   ''' </summary>
   Private m_oAppSettings_HKCU As DraraRen.CAppSettings
   Private m_oAppSettings_HKLM As DraraRen.CAppSettings
   Private m_oDbServer As DbServer
   Private m_oWorkspace As DAO.Workspace

   ''' <summary>
   ''' Obtained from the manager after Create and cleared by Shutdown; the visibility, caption and
   ''' auto-hide members act on it and do nothing while it is Nothing.
   ''' </summary>
   Private m_wndCodeLibrary As Window = Nothing
   ''' <summary>
   ''' Declared WithEvents so the two handlers at the end of the class receive the manager's events.
   ''' </summary>
   Private WithEvents m_oCodeLibCOM As WelmeVia.CCodeLibraryManager = Nothing

   Private Declare Sub ODS Lib "kernel32" _
     Alias "OutputDebugStringA" (ByVal lpOutputString As String)

#End Region
#Region " Public Interface "

#Region " Constructors "

   Public Sub New(ByVal DteObject As DTE2, _
                  ByVal AddinObject As AddIn, _
                  ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, _
                  ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, _
                  ByVal DbServerObject As DbServer, _
                  ByVal WorkspaceObject As DAO.Workspace)
      m_dteMain = DteObject
      m_addinMain = AddinObject
      m_oAppSettings_HKCU = AppSettingsObject_HKCU
      m_oAppSettings_HKLM = AppSettingsObject_HKLM
      m_oDbServer = DbServerObject
      m_oWorkspace = WorkspaceObject
   End Sub

   ''' <summary>
   ''' Sets only the DTE and add-in, which is all the UISetup methods use.
   ''' </summary>
   Public Sub New(ByVal DteObject As DTE2, _
                  ByVal AddinObject As AddIn)
      m_dteMain = DteObject
      m_addinMain = AddinObject
   End Sub

#End Region
#Region " Installation (UI Commands) "

   ''' <summary>
   ''' Both UISetup methods build a short-lived CodeLibraryCommandbars helper and shut it down
   ''' straight after its single call.
   ''' </summary>
   Public Sub UISetup_AddCommands()
      Dim oCllCmdbars As New CodeLibraryCommandbars(m_dteMain, m_addinMain)

      oCllCmdbars.UISetup_AddCommands()
      oCllCmdbars.Shutdown()
   End Sub

   Public Sub UISetup_AddCommandbars()
      Dim oCllCmdbars As New CodeLibraryCommandbars(m_dteMain, m_addinMain)

      oCllCmdbars.UISetup_AddCommandbars()
      oCllCmdbars.Shutdown()
   End Sub

#End Region
#Region " Window Management "

   ''' <summary>
   ''' Returns False without creating anything for names lacking the "CodeLibrary_" prefix, so other
   ''' handlers can claim them; for example "CodeLibrary_Rename" creates the manager if needed and
   ''' returns the manager's own result.
   ''' </summary>
   Public Function HandleCommand(ByVal CommandName As String) _
              As Boolean
      If CommandName.StartsWith("CodeLibrary_") = False Then
         Return False
      End If

      If WindowCreated = False Then
         Me.CreateWindow()
      End If
      If m_oCodeLibCOM Is Nothing Then Return False

      Return m_oCodeLibCOM.HandleCommand(CommandName)
   End Function

   ''' <summary>
   ''' Setting this replaces only the reference used by CloseWindow, IsVisible, AutoHides and
   ''' ResetCaptions; the manager is untouched.
   ''' </summary>
   Public Property Window() As EnvDTE.Window
      Get
         Window = m_wndCodeLibrary
      End Get
      Set(ByVal Value As EnvDTE.Window)
         m_wndCodeLibrary = Value
      End Set
   End Property

   ''' <summary>
   ''' Init must precede Create, and the window can only be fetched after Create. A failure setting
   ''' the tab image is reported but keeps the manager; any other failure clears m_oCodeLibCOM so
   ''' IsCreated reports False.
   ''' </summary>
   Public Sub CreateWindow()
      If WindowCreated = False Then
         Try
            m_oCodeLibCOM = New WelmeVia.CCodeLibraryManager
            m_oCodeLibCOM.Init(m_dteMain, _
                               m_addinMain, _
                               m_oAppSettings_HKCU, _
                               m_oAppSettings_HKLM, _
                               m_oDbServer.gDbCode, _
                               m_oDbServer.gDbTeam, _
                               m_oWorkspace)
            m_oCodeLibCOM.Create()

            m_wndCodeLibrary = m_oCodeLibCOM.WindowObject()
            If m_wndCodeLibrary Is Nothing = False Then
               Try
                  m_wndCodeLibrary.SetTabPicture(GetResourceBitmap(EResImage.eciCodeLibraryManager, m_dteMain))

               Catch ex As Exception
                  ExceptionMessage("Exception while setting the " & _
                                   "'Code Library Explorer' tab image.", _
                                   ex)
               End Try
            End If

         Catch ex As Exception
            m_oCodeLibCOM = Nothing
            ExceptionMessage("Exception while creating the " & _
                             "'Code Library Explorer' objects.", _
                             ex)

         End Try

         WindowCreated = True
      End If
   End Sub

   ''' <summary>
   ''' The second test covers a failed or skipped creation, which leaves the manager Nothing.
   ''' </summary>
   Public Sub ShowWindow()
      If m_oCodeLibCOM Is Nothing Then _
         Me.CreateWindow()
      If m_oCodeLibCOM Is Nothing Then Exit Sub

      m_oCodeLibCOM.ShowToolWindow()
   End Sub

   ''' <summary>
   ''' WindowCreated is not reset here, so after Shutdown the manager is not recreated by any member
   ''' of this class.
   ''' </summary>
   Public Sub Shutdown()
      If Not m_oCodeLibCOM Is Nothing Then
         m_oCodeLibCOM.Shutdown()
         m_oCodeLibCOM = Nothing
      End If
      m_wndCodeLibrary = Nothing
   End Sub

   ''' <summary>
   ''' Closes with changes saved, then hides; the reference is kept, so IsVisible still reads it.
   ''' </summary>
   Public Sub CloseWindow()
      If m_wndCodeLibrary Is Nothing Then Exit Sub

      m_wndCodeLibrary.Close(vsSaveChanges.vsSaveChangesYes)
      m_wndCodeLibrary.Visible = False
   End Sub

   ''' <summary>
   ''' The server's databases are refreshed first so the manager receives gDbCode and gDbTeam as
   ''' they stand after the refresh.
   ''' </summary>
   Public Sub RefreshContents()
      If m_oCodeLibCOM Is Nothing Then Exit Sub

      m_oDbServer.RefreshDatabases
      m_oCodeLibCOM.RefreshContents(m_oDbServer.gDbCode, _
                                    m_oDbServer.gDbTeam, _
                                    m_oWorkspace)
   End Sub

   Public Sub ResetCaptions()
      If m_wndCodeLibrary Is Nothing Then Exit Sub

      m_wndCodeLibrary.Caption = "Code Library Explorer"
   End Sub

   ''' <summary>
   ''' Reflects whether the manager exists, not the WindowCreated flag, which stays True after a
   ''' failure.
   ''' </summary>
   Public Function IsCreated() As Boolean
      IsCreated = (Not m_oCodeLibCOM Is Nothing)
   End Function

   Public Function IsVisible() As Boolean
      If m_wndCodeLibrary Is Nothing = False Then
         IsVisible = m_wndCodeLibrary.Visible
      Else
         Return False
      End If
   End Function

   Public Property AutoHides() As Boolean
      Get
         If m_wndCodeLibrary Is Nothing = False Then
            Return m_wndCodeLibrary.AutoHides
         Else
            Return False
         End If
      End Get
      Set(ByVal Value As Boolean)
         If m_wndCodeLibrary Is Nothing = False Then
            m_wndCodeLibrary.AutoHides = Value
         End If
      End Set
   End Property

   Public Sub InsertInCode(ByVal Name As String, _
                           ByVal Text As String)
      If m_oCodeLibCOM Is Nothing Then Me.CreateWindow
      If m_oCodeLibCOM Is Nothing Then Exit Sub

      m_oCodeLibCOM.InsertInCode(Name, Text)
   End Sub

#End Region
#End Region
#Region " COM Wrapper Events "

   Private Sub m_oCodeLibCOM_InsertIterativeCodeAsked(ByRef NodeKey As String) _
           Handles m_oCodeLibCOM.InsertIterativeCodeAsked
      RaiseEvent InsertIterativeCodeAsked(NodeKey)
   End Sub

   ''' <summary>
   ''' The flags come from the manager for the selected node. Each control of the named popup is
   ''' matched by command name, and any control not listed is always shown. For IsCCBranch and
   ''' IsCodeNode both True, InsertInCode is hidden, InsertIterativeCode is shown and NewItem reads
   ''' "New Iterative Code Item". The popup is shown only after every control has been set.
   ''' </summary>
   Private Sub m_oCodeLibCOM_MenuPopupAsked(IsCodeNode As Boolean, IsCCBranch As Boolean, IsMCPNode As Boolean, IsTest1 As Boolean, IsTest2 As Boolean, IsTest3 As Boolean) _
           Handles m_oCodeLibCOM.MenuPopupAsked
      '
      'Set menu state(s) based on the currently selected Code Library
      'item.
      '
      Dim oCmdbar As CommandBar
      oCmdbar = GetCommandbar(m_dteMain, "Code Library Explorer - by CodeSMART", vsCommandBarType.vsCommandBarTypePopup, True)
      If oCmdbar Is Nothing Then Exit Sub

      For Each oCmlCmdbarCtrl As CommandBarControl In oCmdbar.Controls
         Select Case GetCommandNameFromControl(m_dteMain, _
                                               m_addinMain, _
                                               oCmlCmdbarCtrl)
            Case "CodeLibrary_NewFolder"
               'Test 3: Not Code or MCP node
               oCmlCmdbarCtrl.Visible = IsTest3

            Case "CodeLibrary_NewItem"
               'Test 2: selected item
               oCmlCmdbarCtrl.Visible = IsTest2
               If IsCCBranch Then
                  oCmlCmdbarCtrl.Caption = "New Iterative Code Item"
               Else
                  oCmlCmdbarCtrl.Caption = "New item"
               End If

            Case "CodeLibrary_CopyToClipboard"
               'Is Code or MCP node
               oCmlCmdbarCtrl.Visible = IsCodeNode

            Case "CodeLibrary_Rename"
               'Test 1
               oCmlCmdbarCtrl.Visible = IsTest1

            Case "CodeLibrary_Delete"
               'Test 1
               oCmlCmdbarCtrl.Visible = IsTest1

            ' In the iterative branch this entry gives way to InsertIterativeCode; elsewhere the
            ' caption depends on whether the node is an MCP node.
            Case "CodeLibrary_InsertInCode"
               If IsCCBranch Then
                  oCmlCmdbarCtrl.Visible = False
               Else
                  oCmlCmdbarCtrl.Visible = IsCodeNode
                  If IsMCPNode Then
                     oCmlCmdbarCtrl.Caption = "Insert Buffer in Code"
                  Else
                     oCmlCmdbarCtrl.Caption = "Insert Item in Code"
                  End If
               End If

            Case "CodeLibrary_InsertIterativeCode"
               'In ICM
               If IsCCBranch Then
                  oCmlCmdbarCtrl.Visible = IsCodeNode
               Else
                  oCmlCmdbarCtrl.Visible = False
               End If

            Case Else
               oCmlCmdbarCtrl.Visible = True

         End Select
      Next

      oCmdbar.ShowPopup()
   End Sub

#End Region

End Class

#End Region
