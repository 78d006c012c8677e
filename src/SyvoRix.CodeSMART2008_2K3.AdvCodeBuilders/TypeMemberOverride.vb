' Defines the designer-managed part of a Windows Forms dialog, together with the fields the rest
' of the class works with. The constructor builds the controls through InitializeComponent, and
' Dispose releases the component container. The fields keep per-instance state, such as the
' automation object, the settings objects and one hint string per control. The DAO database and
' workspace fields are Shared, so every instance of the form uses the same ones.
Option Strict Off
Option Explicit On
Imports EnvDTE
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Timers
Imports SolvaRen
Imports AxCsNamingStandardsNet2K3
Imports SyvoRix.CodeSMART2008_2K3.Globals

Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' The base Form constructor must run before InitializeComponent, which creates the controls.
    ''' Event handlers on WithEvents fields are attached when those fields are assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call, so only then are the managed
        ' components released. The base Dispose runs in either case.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnStandards As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents chkUseFullName As System.Windows.Forms.CheckBox
    Friend WithEvents tvw As System.Windows.Forms.TreeView
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents lst As System.Windows.Forms.ListView
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    ''' <summary>
    ''' This is a System.Timers.Timer, not a Windows Forms timer. Its Elapsed event is raised on a
    ''' thread-pool thread unless SynchronizingObject is set, so handlers that touch controls need
    ''' marshalling to the UI thread.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents chkGenerateComments As System.Windows.Forms.CheckBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents chkEncloseTheInsertedTextInARegion As System.Windows.Forms.CheckBox
    Friend WithEvents lblLabel4 As System.Windows.Forms.Label
    Friend WithEvents llbAllOff As System.Windows.Forms.LinkLabel
    Friend WithEvents llbAllOn As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlPanel1 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents imageList As System.Windows.Forms.ImageList
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label

#End Region

#Region " Member Variables "

    ''' <summary>
    ''' The constant has no As clause, so with Option Strict Off it is typed from its literal as
    ''' String.
    ''' </summary>
    Private Const S_REG_KEY = "AdvancedCodeBuilders\MemberOverride"
    Private m_dteMain As DTE
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    Private m_oNS As CNameBuilder
    ''' <summary>
    ''' These Shared fields are held by the class, not by each form, so opening or closing one
    ''' instance affects every other instance.
    ''' </summary>
    Private Shared m_DBPers As DAO.Database
    Private Shared m_DBTeam As DAO.Database
    Private Shared m_Workspace As DAO.Workspace
    Private m_oFormRestore As FormRestore
    Private m_SplitterRatio As Single
    Private m_bOK As Boolean
    Private m_iTimes As Integer
    Private m_eLanguageType As ELanguageType
    Private m_oSupp As CSuppGlobal
    Private m_TextDoc As TextDocument
    Private m_CodeType As CodeType
    Private m_GenCode As CGenerateCode

    Private sDelayedHint As String
    Private sHinttvw As String
    Private sHintlst As String
    Private sHintchkUseFullName As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintbtnHelp As String
    Private sHintbtnCancel As String
    Private sHintbtnInsert As String
    Private sHintllbAllOn As String
    Private sHintllbAllOff As String
    Private sHintbtnStandards As String
#End Region

End Class
