Option Strict Off
Option Explicit On
Imports EnvDTE
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports CyvaTor.aEnumsAndConstants
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports aAppInterfaces = CyvaTor.aAppInterfaces
Imports AxCsNamingStandardsNet2K5.aEnumsAndConstants_AX

Imports VSLangProj
Imports SyvoRix.CodeSMART2008_2K5.Standards

Partial Friend Class StronglyTypedCollection
    Inherits Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblLabel4 As System.Windows.Forms.Label
    Friend WithEvents cmbModifiers As System.Windows.Forms.ComboBox
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblCollectionclasssettings As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkOnValidate As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnClear As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnRemove As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnInsert As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnSet As System.Windows.Forms.CheckBox
    Friend WithEvents chkEncloseTheInsertedTextInARegion As System.Windows.Forms.CheckBox
    Friend WithEvents txtBaseName As System.Windows.Forms.TextBox
    Friend WithEvents chkSerializable As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerateComments As System.Windows.Forms.CheckBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents chkImplementValidations As System.Windows.Forms.CheckBox
    Friend WithEvents chkNestedEnumerator As System.Windows.Forms.CheckBox
    Friend WithEvents txtCollectionName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbBaseClass As System.Windows.Forms.ComboBox
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents btnStandards As System.Windows.Forms.Button
    Friend WithEvents chkNewFile As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnGet As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' The CrLf puts the question on its own line, and it is phrased for a Yes/No answer.
    ''' </summary>
    Const S_ASK_PARENT As String = "You cannot insert a collection class into a method." & ControlChars.CrLf & _
                                    "Do you want to insert it at the end of the method's parent?"

    'Const      - S_REG_KEY
    'Path relative to HKCU and HKLM to access the flags and
    'settings for this tool.

    Private m_DteMain As DTE
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
    Private m_oAppSettings_HKLM As CyvaTor.CAppSettings
    Private m_oDBServer As DbServer
    Private m_Workspace As DAO.Workspace
    Private m_oFormRestore As FormRestore

    Private m_bCollectionNameEdited As Boolean  'Indicates the user typed in the Element Name text box

    'Indicates whether the form should attempt to insert a class member
    Private m_bAskForParent As Boolean      'Indicates this Builder should use any Member lines and not just a File to insert code. 
    Private m_bDocumentOK As Boolean        'Indicates there is a valid TextDocument to process
    Private m_bReadOnly As Boolean          'Indicates the TextDocument is ReadOnly and contains no code.
    Private m_line As Integer
    Private m_tdX As TextDocument
    Private m_eLanguageType As ELanguageType

    ''' <summary>
    ''' Starting with an empty string keeps string operations from meeting Nothing before any code
    ''' has been generated.
    ''' </summary>
    Private m_sCode As String = "" 'The code generated

    Private m_oStdNames As AxCsNamingStandardsNet2K5.CNameBuilder   'Naming Standards object

    Private m_CodeType As EnvDTE.CodeType               'VS object containing the information about the Code Class/Module/Enums to add the data collection to.
    Private m_CodeNamespace As EnvDTE.CodeNamespace     'Namespace of the code item.

    Private m_iTimes As Integer

    Private sDelayedHint As String
    Private m_LastX As Integer
    Private m_LastY As Integer

    Private sHinttxtCollectionName As String
    Private sHinttxtBaseName As String
    Private sHintcmbModifiers As String
    Private sHintcmbBaseClass As String
    Private sHintchkNestedEnumerator As String
    Private sHintchkImplementValidations As String
    Private sHintchkOnValidationMethods As String
    Private sHintchkSerializable As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintcmdClose As String
    Private sHintcmdHelp As String
    Private sHintcmdInsert As String
    Private sHintbtnStandards As String
    Private sHintchkNew As String

    ''' <summary>
    ''' The WithEvents controls are Nothing until InitializeComponent returns, so any setup that
    ''' reads or wires them must come after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from the finalizer, and the managed components
        ' must not be touched. The field is also Nothing when the designer created nothing that
        ' needs disposing.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This runs in every case, so the form's own window handle and controls are released even
        ' when there is no component container.
        MyBase.Dispose(disposing)
    End Sub

End Class
