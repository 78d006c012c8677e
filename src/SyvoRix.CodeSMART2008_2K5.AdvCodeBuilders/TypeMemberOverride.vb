' Declares a dialog form as a partial class: its WithEvents controls, fields for settings, naming,
' database, code-generation and layout state, and a set of hint strings, plus construction and
' disposal. The constructor calls InitializeComponent at once, and Dispose releases the components
' container before handing off to the base form.
Imports EnvDTE
Imports System.Timers

Imports CyvaTor
Imports AxCsNamingStandardsNet2K5
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports SyvoRix.CodeSMART2008_2K5.Standards

Imports VSLangProj
Imports VsWebSite

Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispose releases this container only when it is not Nothing, so a form built without
    ''' container-owned components still disposes cleanly.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents lets Handles clauses bind handlers to them, and assigning
    ''' a new control to one of these fields moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents pnlPanel1 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents imageList As System.Windows.Forms.ImageList
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkEncloseTheInsertedTextInARegion As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerateComments As System.Windows.Forms.CheckBox
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents chkUseFullName As System.Windows.Forms.CheckBox
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents llbAllOn As System.Windows.Forms.LinkLabel
    Friend WithEvents llbAllOff As System.Windows.Forms.LinkLabel
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label
    Friend WithEvents lblLabel4 As System.Windows.Forms.Label
    Friend WithEvents tvw As System.Windows.Forms.TreeView
    Friend WithEvents splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lst As System.Windows.Forms.ListView
    Friend WithEvents btnStandards As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader

#Region "Declarations"
    ''' <summary>
    ''' VB string literals have no escape sequences, so the backslash here is a literal path
    ''' separator between the two key segments.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\MemberOverride"
    Private m_dteMain As DTE
    Private m_addinMain As AddIn

    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings

    Private m_oNS As CNameBuilder
    Private m_oDBServer As DbServer
    Private m_Workspace As DAO.Workspace
    Private m_oFormRestore As FormRestore
    Private m_SplitterRatio As Single

    Private m_bOK As Boolean
    Private m_iTimes As Integer
    Private m_eLanguageType As ELanguageType

    Private m_oSupp As CSuppGlobal
    Private m_TextDoc As TextDocument
    Private m_CodeType As CodeType

    Private m_GenCode As CGenerateCode
#End Region

#Region "Form Events"

    Private sDelayedHint As String

    ''' <summary>
    ''' Each hint string stays Nothing until something assigns it, so code that reads one must allow
    ''' for Nothing.
    ''' </summary>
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

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The components container is released only when disposing is True, meaning Dispose was called
    ''' explicitly rather than by the finalizer. MyBase.Dispose runs in every case, so the base
    ''' form's cleanup always happens.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
