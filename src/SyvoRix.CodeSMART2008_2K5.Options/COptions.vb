' Shows the options dialog and keeps a record of which kinds of settings the user changed, as
' Boolean flags the caller reads afterwards. Init copies the host objects into shared globals, and
' GetOptions passes g_dteMain to the form, so Init must run first. GetOptions builds the form,
' shows it, copies its change flags into fields and then drops the form. While the dialog is open,
' two form events are handled: one sets the auto-sync flag and the other is passed on to this
' class's own listeners.
Option Strict On
Option Explicit On


Public Class COptions

#Region "Member Variables"
    ''' <summary>
    ''' These flags are overwritten on every GetOptions call, so they only describe the most recent
    ''' dialog session.
    ''' </summary>
    Private m_bDatabasesModified As Boolean
    Private m_bUpdateModeChanged As Boolean
    Private m_bHighlightModeChanged As Boolean = False
    Private m_bCVAModeChanged As Boolean = False
    Private m_bColorExtFind As Boolean = False
    Private m_bDesignerExplorerChanged As Boolean = False
    ''' <summary>
    ''' GetOptions never assigns this flag, so once set it stays True across later calls until a
    ''' caller clears it through the property.
    ''' </summary>
    Private m_bAutoSyncChanged As Boolean = False
    Private m_bSmartCompleteChanged As Boolean = False
    Private m_bShowCAOptions As Boolean = False
    Private m_bNameMarkerSettingsChanged As Boolean = False
    Private m_sInfo As String = ""
    Private WithEvents frmOptions As FOptions
#End Region

#Region "Events"
    Public Event ShowCAOprions()
#End Region

#Region "Initialize"

    ''' <summary>
    ''' Values go into shared globals rather than instance fields, so every COptions instance shares
    ''' the last objects passed in.
    ''' </summary>
    Public Sub Init(ByVal DTEObject As EnvDTE.DTE, _
                    ByVal AddInObject As EnvDTE.AddIn, _
                    ByVal oAppSettings_HKCU As CyvaTor.CAppSettings, _
                    ByVal oAppSettings_HKLM As CyvaTor.CAppSettings, _
                    ByVal DBServerObject As Globals.DbServer, _
                    ByVal WorkspaceObject As DAO.Workspace)
        g_dteMain = DTEObject
        g_addinMain = AddInObject
        g_oAppSettings_HKCU = oAppSettings_HKCU
        g_oAppSettings_HKLM = oAppSettings_HKLM
        g_oDbServer = DBServerObject
        g_oWorkspace = WorkspaceObject

    End Sub

#End Region

#Region "Methods"

    Public Function GetOptions() As Boolean


        ' The wait cursor covers only building and loading the form, and is restored before the
        ' dialog is shown.
        Cursor.Current = Cursors.WaitCursor
        frmOptions = New FOptions
        frmOptions.FormLoadHelper(g_dteMain)
        Cursor.Current = Cursors.Arrow

        'show the options dialog
        GetOptions = frmOptions.GetOption()

        'get the changes made in options
        m_bDatabasesModified = frmOptions.DatabasesModified
        ' The flags are copied whatever GetOption returned, so a cancelled session still reports
        ' what the form holds.
        m_bUpdateModeChanged = frmOptions.UpdateModeChanged
        m_bHighlightModeChanged = frmOptions.HighlightModeChange
        m_bColorExtFind = frmOptions.ColorExtFindChanged
        m_bCVAModeChanged = frmOptions.CVAModeChanged
        m_bDesignerExplorerChanged = frmOptions.DesignerExplorerSettingsChanged

        m_bSmartCompleteChanged = frmOptions.EnableSmartCompleteChanged
        m_bNameMarkerSettingsChanged = frmOptions.NameMarkerSettingsChanged
        'unload it from memory
        frmOptions = Nothing


    End Function

    Public ReadOnly Property SmartCompleteChanged() As Boolean
        Get
            Return m_bSmartCompleteChanged
        End Get
    End Property
    Public ReadOnly Property DatabasesModified() As Boolean
        Get
            Return m_bDatabasesModified
        End Get

    End Property

    Public ReadOnly Property UpdateModeChanged() As Boolean
        Get
            Return m_bUpdateModeChanged
        End Get

    End Property

    Public ReadOnly Property HighlightModeChanged() As Boolean
        Get
            Return m_bHighlightModeChanged
        End Get

    End Property

    Public ReadOnly Property NameMarkerSettingsChanged() As Boolean
        Get
            Return m_bNameMarkerSettingsChanged
        End Get
    End Property

    Public ReadOnly Property ColorExtFindChanged() As Boolean
        Get
            Return m_bColorExtFind
        End Get
    End Property
    Public ReadOnly Property DesignerExplorerSettingsChanged() As Boolean
        Get
            Return m_bDesignerExplorerChanged
        End Get
    End Property
    Public ReadOnly Property CVAModeChanged() As Boolean
        Get
            Return m_bCVAModeChanged
        End Get
    End Property

    ''' <summary>
    ''' This property is writable so the caller can reset the event-driven flag after acting on it.
    ''' </summary>
    Public Property AutoSyncChanged() As Boolean
        Get
            Return m_bAutoSyncChanged
        End Get
        Set(ByVal value As Boolean)
            m_bAutoSyncChanged = value
        End Set
    End Property
    ''' <summary>
    ''' This handler fires only while frmOptions references the form, which means during GetOptions.
    ''' </summary>
    Private Sub frmOptions_AutoSyncChanged() Handles frmOptions.AutoSyncChanged
        AutoSyncChanged = True
    End Sub

    ''' <summary>
    ''' Passes the form's request on to the owner through this class's ShowCAOprions event.
    ''' </summary>
    Private Sub frmOptions_ShowCAOptions() Handles frmOptions.ShowCAOptions

        RaiseEvent ShowCAOprions()


    End Sub

#End Region

End Class
