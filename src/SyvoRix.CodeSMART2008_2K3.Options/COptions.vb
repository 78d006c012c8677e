' Wraps the options dialog and reports what changed in it. Init copies the host objects, both
' settings stores, the database server and the DAO workspace into shared globals, so it must run
' before GetOptions. GetOptions opens a fresh form, takes its result and change flags, then
' releases it. The form's shortcut-reset and show requests are passed on to this class's own
' events while the form exists.
Option Explicit On

Imports System.Windows.Forms
Imports EnvDTE
Imports DAO
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards
Imports SolvaRen
Imports stdole

Public Class COptions
    Private WithEvents frmOptions As FOptions
    Private m_bDatabasesModified As Boolean
    Private m_bUpdateModeChanged As Boolean
    Private m_bColorExtFind As Boolean
    Private m_bDesignerExplorerChanged As Boolean = False
    Private m_bautoSyncChanged As Boolean = False
    Private m_sInfo As String = ""
    Public Event ResetCommandShortcuts()
    Public Event ShowCAOprions()


    Sub Init(ByVal DTEObject As DTE, _
                    ByVal AddInObject As AddIn, _
                    ByVal oAppSettings_HKCU As CAppSettings, _
                    ByVal oAppSettings_HKLM As CAppSettings, _
                    ByVal DBServerObject As Globals.DbServer, _
                    ByVal WorkspaceObject As DAO.Workspace)
        g_dteMain = DTEObject
        g_addinMain = AddInObject
        g_oAppSettings_HKCU = oAppSettings_HKCU
        g_oAppSettings_HKLM = oAppSettings_HKLM
        g_oDbServer = DBServerObject
        g_oWorkspace = WorkspaceObject
    End Sub

    Function GetOptions() As Boolean
        Cursor.Current = Cursors.WaitCursor
        ' A new form for each call means the copied flags describe only the latest session.
        frmOptions = New FOptions
        frmOptions.FormLoadHelper(g_dteMain)
        ' The wait cursor covers only the form's loading.
        Cursor.Current = Cursors.Arrow
        GetOptions = frmOptions.GetOption
        m_bDatabasesModified = frmOptions.DatabasesModified
        m_bUpdateModeChanged = frmOptions.UpdateModeChanged
        m_bColorExtFind = frmOptions.ColorExtFindChanged
        m_bDesignerExplorerChanged = frmOptions.DesignerExplorerSettingsChanged
        ' Clearing the WithEvents field detaches its handlers, so later form events are not
        ' relayed.
        frmOptions = Nothing
    End Function

    ReadOnly Property DatabasesModified() As Boolean
        Get
            DatabasesModified = m_bDatabasesModified
        End Get
    End Property

    ReadOnly Property DesignerExplorerSettingsChanged() As Boolean
        Get
            DesignerExplorerSettingsChanged = m_bDesignerExplorerChanged
        End Get
    End Property

    ReadOnly Property UpdateModeChanged() As Boolean
        Get
            UpdateModeChanged = m_bUpdateModeChanged
        End Get
    End Property

    ReadOnly Property ColorExtFindChanged() As Boolean
        Get
            ColorExtFindChanged = m_bColorExtFind
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other flags, this one is not copied in GetOptions. It is set when the form raises
    ''' its event and is never cleared here, so callers reset it through the setter.
    ''' </summary>
    Private Sub frmOptions_AutoSyncChanged() Handles frmOptions.AutoSyncChanged
        AutoSyncChanged = True
    End Sub

    Public Property AutoSyncChanged() As Boolean
        Get
            AutoSyncChanged = m_bautoSyncChanged
        End Get
        Set(ByVal Value As Boolean)
            m_bautoSyncChanged = Value
        End Set
    End Property

    Private Sub frmOptions_ShowCAOptions() Handles frmOptions.ShowCAOptions
        RaiseEvent ShowCAOprions()
    End Sub

    Private Sub frmOptions_ResetCommandShortcuts() Handles frmOptions.ResetCommandShortcuts
        RaiseEvent ResetCommandShortcuts()
    End Sub
End Class
