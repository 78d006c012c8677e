''' <summary>
''' Wraps a COM-built code explorer tool window for a Visual Studio add-in, creates it lazily, and
''' forwards commands, visibility and selection sync to it. The constructors only store the DTE,
''' add-in, settings, DAO databases and command spy. InsureCreated builds the long-lived commandbar
''' helper and the COM object on first use, and most public operations call it or do nothing while
''' the COM object is absent. Events from the COM object either open popups through the commandbar
''' helper, run a control on the host's "Code Edit Tools - by CodeSMART" command bar and then resync
''' the tree, or are raised again to this class's own listeners. Work that needs a visible window is
''' put off by a flag until the next Show, and Shutdown releases both the helper and the COM object.
''' </summary>
Public Class SolutionExplorer

#Region "DLL Functions"
    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)
    Private Declare Function GetTickCount Lib "kernel32.dll" () As Integer
#End Region

#Region "Module-level data"
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to it. It is assigned only in
    ''' InsureCreated and cleared in Shutdown, and IsCreated reports on it.
    ''' </summary>
    Private WithEvents m_oSolExpCOM As RalbeVel.CSolutionExplorer = Nothing
    Private m_wndSolExp As EnvDTE.Window = Nothing
    ''' <summary>
    ''' Filled once, as the last step of InsureCreated, so it stays Nothing if any earlier creation
    ''' step throws.
    ''' </summary>
    Private m_ImageList As Object
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Private m_oAppSettings_HKLM As SolvaRen.CAppSettings
    Private m_oWorkspace As DAO.Workspace
    Private m_oPersonalDb As DAO.Database
    Private m_oTeamDb As DAO.Database
    Private m_oCmdSpy As CyreDex.CCommandsSpy
    ''' <summary>
    ''' Long-lived helper used by the popup handlers; the setup routines use their own short-lived
    ''' instances instead.
    ''' </summary>
    Private m_oSolExpCommandbars As CbrsSolutionExplorer
#End Region

#Region "Events"
    Public Event SolExpNodeClick(ByRef ceX As EnvDTE.CodeElement)
    Public Event OptionsChanged() 'change in the code explorer options
#End Region

#Region "Constructor"
    Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn)
        m_dteMain = DteObject
        m_addinMain = AddinObject
    End Sub
    ''' <summary>
    ''' DbServerObject is dereferenced at once, so it must not be Nothing. The two-argument
    ''' constructor leaves these settings, databases, workspace and spy as Nothing, and they are
    ''' passed to Init unchanged.
    ''' </summary>
    Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, ByVal DbServerObject As Globals.DbServer, ByVal WorkspaceObject As DAO.Workspace, ByVal oCmdSpy As CyreDex.CCommandsSpy)
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oPersonalDb = DbServerObject.gDbCode
        m_oTeamDb = DbServerObject.gDbTeam
        m_oWorkspace = WorkspaceObject
        m_oCmdSpy = oCmdSpy
    End Sub
#End Region

#Region "Setup routines"
    ''' <summary>
    ''' Uses a throwaway helper that is shut down right after the call, leaving m_oSolExpCommandbars
    ''' untouched.
    ''' </summary>
    Public Sub UISetup_AddCommandbars()
        Dim oSolExpCommandbars As New CbrsSolutionExplorer(m_dteMain, m_addinMain)

        oSolExpCommandbars.UISetup_AddCommandbars()

        oSolExpCommandbars.Shutdown()
        oSolExpCommandbars = Nothing
    End Sub
    Public Sub UISetup_AddCommands()
        Dim oSolExpCommandbars As New CbrsSolutionExplorer(m_dteMain, m_addinMain)

        oSolExpCommandbars.UISetup_AddCommands()

        oSolExpCommandbars.Shutdown()
        oSolExpCommandbars = Nothing
    End Sub
#End Region

#Region "Window + create um."
    Public Property Window() As EnvDTE.Window
        Set(ByVal Value As EnvDTE.Window)
            m_wndSolExp = Value
        End Set
        Get
            Return m_wndSolExp
        End Get
    End Property
    Public Sub InsureCreated()
        ' A Static local keeps its value between calls on the same instance, which makes creation
        ' a one-time step per SolutionExplorer.
        Static bCreated As Boolean
        If bCreated Then Exit Sub

        Try
            'create the commandbars
            m_oSolExpCommandbars = New CbrsSolutionExplorer(m_dteMain, m_addinMain)
            m_oSolExpCommandbars.Create()

            'create the com object
            m_oSolExpCOM = New RalbeVel.CSolutionExplorer
            m_oSolExpCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oPersonalDb, m_oTeamDb, m_oWorkspace, m_oCmdSpy)
            ' The window comes from the COM object and overwrites anything assigned earlier
            ' through the Window property.
            m_wndSolExp = m_oSolExpCOM.WindowObject

            ' load the tab image
            Try
                ' Has its own Try so that a failed tab image still lets options, the options event
                ' and the image list be set up.
                Globals.CbrButtonInitializer.SetWindowTabPicture(m_wndSolExp, Globals.EResImage.eciCodeExplorer)
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while initializing the 'Code Explorer' tab image.", ex)
            End Try

            'set the options (mostly colors and such...)
            m_oSolExpCOM.ExecuteCommand(2) 'set options

            'make sure the options are loaded, and implentations and what-not
            m_oSolExpCOM_OptionsChanged()

            'get the imagelist object
            m_ImageList = m_oSolExpCOM.ImageList()
        Catch ex As Exception
            ' An exception skips every later step. If it comes after the COM object is assigned,
            ' m_oSolExpCOM stays non-Nothing, so IsCreated returns True even though Init or later
            ' steps did not finish.
            Globals.Utils.ExceptionMessage("Exception while creating the extended solution explorer objects.", ex)
        End Try

        ' Sits outside the Try, so it is reached after failure too, and a failed creation is never
        ' retried. Shutdown does not clear it either, so once shut down the instance is not
        ' created again.
        bCreated = True
    End Sub
    Public Sub CloseWindow()
        If m_wndSolExp Is Nothing Then Exit Sub

        ' Closes the window and hides it, but keeps both fields, so a later Show reuses the same
        ' COM object.
        m_wndSolExp.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
        m_wndSolExp.Visible = False

    End Sub
    Public Sub ResetCaptions()
        If Not m_wndSolExp Is Nothing Then
            m_wndSolExp.Caption = "Code Explorer - by CodeSMART"
        End If
    End Sub
    ''' <summary>
    ''' Each release is guarded by a Nothing check, so calling this twice is harmless.
    ''' </summary>
    Public Sub Shutdown()
        If Not (m_oSolExpCommandbars Is Nothing) Then
            m_oSolExpCommandbars.Shutdown()
            m_oSolExpCommandbars = Nothing
        End If
        If Not m_oSolExpCOM Is Nothing Then
            m_oSolExpCOM.Shutdown()
            m_oSolExpCOM = Nothing
        End If
    End Sub
    Public Property AutoHides() As Boolean
        Set(ByVal Value As Boolean)
            If Not m_wndSolExp Is Nothing Then m_wndSolExp.AutoHides = Value
        End Set
        Get
            ' With no window, Get ends without a Return and yields False.
            If Not m_wndSolExp Is Nothing Then Return m_wndSolExp.AutoHides
        End Get
    End Property
    Public Function IsCreated() As Boolean
        IsCreated = Not m_oSolExpCOM Is Nothing
    End Function
#End Region

#Region "Public Operations"
    ''' <summary>
    ''' Set by FinalProcessing_NowOrOnFirstShow while the window is hidden, and read and cleared by
    ''' Show.
    ''' </summary>
    Private bMustDoFinalProcessingOnFirstShow As Boolean = False
    Public Sub Show()
        InsureCreated()
        If Not m_oSolExpCOM Is Nothing Then

            ' Make sure the window is visible
            m_oSolExpCOM.ShowWindow()

            ' Do some stuff that could NOT be done prior to making the window visible
            If bMustDoFinalProcessingOnFirstShow Then
                ' The flag is cleared, so only the first Show runs the final processing.
                bMustDoFinalProcessingOnFirstShow = False
                ' Runs only after ShowWindow, so IsVisible now returns True and the rebuild and
                ' sync take place instead of setting the flag again.
                FinalProcessing_NowOrOnFirstShow()
            End If

        End If
    End Sub
    Public Function HandleCommand(ByVal CommandName As String) As Boolean
        ' The prefix test is case-sensitive. "CodeExp_Sync" goes on to the COM object, while
        ' "Edit.Copy" returns False without creating anything.
        If Not CommandName.StartsWith("CodeExp_") Then Return False
        InsureCreated()
        If m_oSolExpCOM Is Nothing Then Return False
        Return m_oSolExpCOM.HandleCommand(CommandName)
    End Function
    Public Function IsVisible() As Boolean
        If Not m_wndSolExp Is Nothing Then
            ' Falls through to the default False when there is no window yet.
            Return m_wndSolExp.Visible
        End If
    End Function
    Public Sub Rebuild()
        If Not m_oSolExpCOM Is Nothing Then
            m_oSolExpCOM.Rebuild()
        End If
    End Sub
    ''' <summary>
    ''' If the window is showing, it rebuilds the tree and forces a sync now. Otherwise it sets the
    ''' flag, so the first later Show does this work.
    ''' </summary>
    Public Sub FinalProcessing_NowOrOnFirstShow()
        If IsVisible() Then
            Rebuild()
            Me.SyncSelection = True
            ForceSyncSelection()
        Else
            bMustDoFinalProcessingOnFirstShow = True
        End If
    End Sub
    Public Sub SynchronizeView()
        InsureCreated()
        If Not m_oSolExpCOM Is Nothing Then
            Call m_oSolExpCOM.ExecuteCommand(1) 'sync only
        End If
    End Sub
    ''' <summary>
    ''' Can return Nothing if creation failed before the image list was fetched.
    ''' </summary>
    Public Function ImageList() As Object
        InsureCreated()
        Return m_ImageList
    End Function
    ''' <summary>
    ''' The setter discards its value, so assigning True has no effect; the reported state always
    ''' comes from the COM object, or False before creation.
    ''' </summary>
    Public Property SyncSelection() As Boolean
        Get
            If m_oSolExpCOM Is Nothing Then Return False
            Return m_oSolExpCOM.SyncSelection
        End Get
        Set(ByVal Value As Boolean)
            'readonly property
        End Set
    End Property
    ''' <summary>
    ''' Does not call InsureCreated, so before creation this does nothing.
    ''' </summary>
    Public Sub SyncronizeWithCodeWindow(ByRef wndX As EnvDTE.Window)
        If Not m_oSolExpCOM Is Nothing Then
            m_oSolExpCOM.SyncronizeWithCodeWindow(wndX)
        End If
    End Sub
    Public Sub ForceSyncSelection()
        If Not m_oSolExpCOM Is Nothing Then
            m_oSolExpCOM.ForceSyncSelection()
        End If
    End Sub
    ''' <summary>
    ''' Unlike SynchronizeView, this does not create the explorer first.
    ''' </summary>
    Public Sub ExecuteCommand(ByVal CommandID As Short)
        If Not m_oSolExpCOM Is Nothing Then
            m_oSolExpCOM.ExecuteCommand(CommandID)
        End If
    End Sub
#End Region

#Region "Event Handlers for the COM Object"
    Private Sub m_oSolExpCOM_EmptyAreaMenuAsked() Handles m_oSolExpCOM.EmptyAreaMenuAsked
        ' If the helper is Nothing because creation failed part way, the resulting error is
        ' swallowed and no popup appears.
        On Error Resume Next
        m_oSolExpCommandbars.ShowEmptyAreaPopup()
    End Sub

    Private Sub m_oSolExpCOM_NaviAreaMenuAsked(ByVal bIsNode As Boolean, ByVal Pane As Short, ByVal NodeType As Short, ByVal IsNodeMarked As Boolean, ByVal PaneNodes As Short) Handles m_oSolExpCOM.NaviAreaMenuAsked
        On Error Resume Next
        m_oSolExpCommandbars.ShowNaviPanePopup(bIsNode, Pane, NodeType, IsNodeMarked, PaneNodes)
    End Sub
    Private Sub m_oSolExpCOM_ImplementCommonObjOps() Handles m_oSolExpCOM.ImplementCommonObjOps
        Try
            ' Finds the "Implement" popup on the host command bar and runs its named control. A
            ' missing bar or control, or a failed Execute, is caught silently, and then the resync
            ' on the next line is skipped as well.
            CType(m_dteMain.CommandBars("Code Edit Tools - by CodeSMART").Controls("Implement"), CommandBarPopup).Controls("Common Object Operations").Execute()
            m_oSolExpCOM.ExecuteCommand(3) 'resync the tree
        Catch
        End Try

    End Sub

    Private Sub m_oSolExpCOM_ImplementInterface() Handles m_oSolExpCOM.ImplementInterface
        Try
            CType(m_dteMain.CommandBars("Code Edit Tools - by CodeSMART").Controls("Implement"), CommandBarPopup).Controls("Interface").Execute()
            m_oSolExpCOM.ExecuteCommand(3) 'resync the tree
        Catch

        End Try

    End Sub

    Private Sub m_oSolExpCOM_ImplementObjConstrDestr() Handles m_oSolExpCOM.ImplementObjConstrDestr
        Try
            CType(m_dteMain.CommandBars("Code Edit Tools - by CodeSMART").Controls("Implement"), CommandBarPopup).Controls("Object Construction and Destruction").Execute()
            m_oSolExpCOM.ExecuteCommand(3) 'resync the tree
        Catch

        End Try

    End Sub

    Private Sub m_oSolExpCOM_InsertCustomAttrClass() Handles m_oSolExpCOM.InsertCustomAttrClass
        Try
            ' Same pattern as the Implement handlers, but through the "New Class" popup.
            CType(m_dteMain.CommandBars("Code Edit Tools - by CodeSMART").Controls("New Class"), CommandBarPopup).Controls("Custom Attribute Class").Execute()
            m_oSolExpCOM.ExecuteCommand(3) 'resync the tree
        Catch

        End Try

    End Sub

    Private Sub m_oSolExpCOM_InsertCustomExcClass() Handles m_oSolExpCOM.InsertCustomExcClass
        Try
            CType(m_dteMain.CommandBars("Code Edit Tools - by CodeSMART").Controls("New Class"), CommandBarPopup).Controls("Custom Exception Class").Execute()
            m_oSolExpCOM.ExecuteCommand(3) 'resync the tree
        Catch

        End Try

    End Sub

    Private Sub m_oSolExpCOM_ImplementMemberOverride() Handles m_oSolExpCOM.ImplementMemberOverride
        Try
            CType(m_dteMain.CommandBars("Code Edit Tools - by CodeSMART").Controls("Implement"), CommandBarPopup).Controls("Member Override").Execute()
            m_oSolExpCOM.ExecuteCommand(3) 'resync the tree
        Catch

        End Try

    End Sub

    Private Sub m_oSolExpCOM_SolExpNodeClick(ByRef ceX As EnvDTE.CodeElement) Handles m_oSolExpCOM.SolExpNodeClick
        RaiseEvent SolExpNodeClick(ceX)
    End Sub
    Private Sub m_oSolExpCOM_OptionsChanged() Handles m_oSolExpCOM.OptionsChanged
        ' InsureCreated also calls this handler directly, so listeners get one OptionsChanged at
        ' creation as well as each one the COM object raises.
        RaiseEvent OptionsChanged()
    End Sub

#End Region

#Region "DoubleTime enhancements"
    ''' <summary>
    ''' Same throwaway-helper pattern as the setup routines, passing the caller's command bar
    ''' through.
    ''' </summary>
    Public Sub CodeSMART2007Beta2Update(ByVal cbMain As CommandBar)
        Dim oSolExpCommandbars As New CbrsSolutionExplorer(m_dteMain, m_addinMain)

        oSolExpCommandbars.CodeSMART2007Beta2Update(cbMain)

        oSolExpCommandbars.Shutdown()
        oSolExpCommandbars = Nothing
    End Sub

#End Region

End Class
