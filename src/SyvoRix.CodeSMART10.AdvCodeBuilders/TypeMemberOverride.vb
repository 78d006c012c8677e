' Holds the fields and lifetime code of a Windows Forms form that shows a tree view and a list
' view divided by a splitter, with Insert, Cancel, Help and Standards buttons, option check boxes
' and all-on/all-off links. The remaining fields keep host, settings, database and code-generation
' objects, plus one hint string per control.
Imports DAO
Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports DraraRen.CSuppGlobalClass
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility.Utils
Imports SyvoRix.CodeSMART10.Utility
Imports SyvoRix.CodeSMART10.Standards

Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Owns designer-created components that need disposal; Dispose releases it only when it was
    ''' created.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new instance to a
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents pnlPanel1 As Panel
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnInsert As Button
    Friend WithEvents imageList As ImageList
    Friend WithEvents btnHelp As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents chkEncloseTheInsertedTextInARegion As CheckBox
    Friend WithEvents chkGenerateComments As CheckBox
    Friend WithEvents frameTitle As GroupBox
    Friend WithEvents lblStatic As Label
    Friend WithEvents lblHint As Label
    Friend WithEvents chkUseFullName As CheckBox
    Friend WithEvents lblExplanation As Label
    Friend WithEvents lblLabel2 As Label
    Friend WithEvents llbAllOn As LinkLabel
    Friend WithEvents llbAllOff As LinkLabel
    Friend WithEvents lblLabel1 As Label
    Friend WithEvents lblLabel3 As Label
    Friend WithEvents lblLabel4 As Label
    Friend WithEvents tvw As TreeView
    Friend WithEvents splitter1 As Splitter
    Friend WithEvents lst As ListView
    Friend WithEvents btnStandards As Button
    Friend WithEvents ColumnHeader1 As ColumnHeader

    ''' <summary>
    ''' Relative key path with two levels separated by a backslash.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\MemberOverride"
    Private m_dteMain As EnvDTE80.DTE2
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As DraraRen.CAppSettings
    Private m_oAppSettings_HKLM As DraraRen.CAppSettings
    Private m_oNS As AxCsNamingStandardsNet10.CNameBuilder
    Private m_oDBServer As SyvoRix.CodeSMART10.Globals.DbServer
    Private m_Workspace As DAO.Workspace
    Private m_oFormRestore As SyvoRix.CodeSMART10.Globals.FormRestore
    Private m_SplitterRatio As Single
    Private m_bOK As Boolean
    Private m_iTimes As Integer
    Private m_eLanguageType As SyvoRix.CodeSMART10.Globals.ELanguageType
    Private m_oSupp As DraraRen.CSuppGlobal
    Private m_TextDoc As EnvDTE.TextDocument
    Private m_CodeType As EnvDTE.CodeType
    Private m_GenCode As CGenerateCode
    ''' <summary>
    ''' Each sHint field is paired by name with one control; sDelayedHint has no such pair.
    ''' </summary>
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

    ''' <summary>
    ''' Only InitializeComponent runs here; the WithEvents control fields start as Nothing until
    ''' something assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False, the call comes from finalization, so managed objects are left
        ' alone and only the base cleanup runs.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Always runs, whatever the flag or the state of components.
        MyBase.Dispose(disposing)
    End Sub
End Class
