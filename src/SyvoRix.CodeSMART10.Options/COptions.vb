' Hosts the options dialog for the add-in and reports back what the user changed. Init must run
' first: it stores the environment, add-in, registry settings and database objects in shared
' globals, and GetOptions passes g_dteMain to the form. GetOptions builds a fresh form, shows it,
' copies the form's change flags into fields, then drops the form. The caller reads those flags
' through the properties afterward.
Imports EnvDTE
Imports EnvDTE80
Imports SyvoRix.CodeSMART10.Globals

Imports DraraRen

Imports DAO

Public Class COptions

    ''' <summary>
    ''' Each of these flags is False until GetOptions copies it from the form, and each reflects
    ''' only the most recent dialog session.
    ''' </summary>
    Private m_bDatabasesModified As Boolean
    Private m_bUpdateModeChanged As Boolean
    Private m_bHighlightModeChanged As Boolean = False
    Private m_bColorExtFind As Boolean = False
    Private m_bDesignerExplorerChanged As Boolean = False
    Private m_bAutoSyncChanged As Boolean = False
    Private m_bShowCAOptions As Boolean = False
    Private m_bNameMarkerSettingsChanged As Boolean = False
    Private m_sInfo As String = ""

    'Reference to the main form of the option UI
    Private WithEvents frmOptions As FOptions

    Public Event ShowCAOptions()

    ''' <summary>
    ''' The form reads these shared globals, so this must be called before GetOptions.
    ''' </summary>
    Public Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddInObject As EnvDTE.AddIn, _
                    ByVal oAppSettings_HKCU As CAppSettings, ByVal oAppSettings_HKLM As CAppSettings, _
                    ByVal DBServerObject As Globals.DbServer, ByVal WorkspaceObject As DAO.Workspace)
        'save references to DTE/AddIn objects for later use
        g_dteMain = DTEObject
        g_addinMain = AddInObject

        'save reference to the app settings objects for later use
        g_oAppSettings_HKCU = oAppSettings_HKCU
        g_oAppSettings_HKLM = oAppSettings_HKLM

        'save reference to the DB connection
        g_oDbServer = DBServerObject
        g_oWorkspace = WorkspaceObject
    End Sub

    Public Function GetOptions() As Boolean
        'Prepare the form, UserControls data for later use
        Cursor.Current = Cursors.WaitCursor

        ' A new form is built on each call, so nothing carries over from an earlier session.
        frmOptions = New FOptions
        frmOptions.FormLoadHelper(g_dteMain)
        ' The cursor is restored before the dialog is shown.
        Cursor.Current = Cursors.Arrow

        'Show the options form to the user
        Dim bReturnValue As Boolean = frmOptions.GetOption()

        ' The flags are read before the form reference is cleared below.
        m_bDatabasesModified = frmOptions.DatabasesModified
        m_bUpdateModeChanged = frmOptions.UpdateModeChanged
        m_bHighlightModeChanged = frmOptions.HighlightModeChange
        m_bColorExtFind = frmOptions.ColorExtFindChanged
        m_bDesignerExplorerChanged = frmOptions.DesignerExplorerSettingsChanged
        m_bNameMarkerSettingsChanged = frmOptions.NameMarkerSettingsChanged

        ' Clearing the WithEvents field unhooks the handlers below.
        frmOptions = Nothing

        Return bReturnValue
    End Function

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

    ''' <summary>
    ''' GetOptions never resets this flag. Only the form event sets it, and it stays True until the
    ''' caller writes False.
    ''' </summary>
    Public Property AutoSyncChanged() As Boolean
        Get
            Return m_bAutoSyncChanged
        End Get
        Set(Value As Boolean)
            m_bAutoSyncChanged = Value
        End Set
    End Property

    Private Sub frmOptions_AutoSyncChanged() Handles frmOptions.AutoSyncChanged
        AutoSyncChanged = True
    End Sub

    ''' <summary>
    ''' Relays the form's event to whoever holds this object.
    ''' </summary>
    Private Sub frmOptions_ShowCAOptions() Handles frmOptions.ShowCAOptions
        RaiseEvent ShowCAOptions()
    End Sub
End Class
