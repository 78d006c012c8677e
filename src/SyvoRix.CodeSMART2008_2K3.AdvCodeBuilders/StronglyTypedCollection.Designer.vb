Partial Class StronglyTypedCollection
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents lblCollectionclasssettings As System.Windows.Forms.Label
    Friend WithEvents chkOnValidate As System.Windows.Forms.CheckBox
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents chkOnClear As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnRemove As System.Windows.Forms.CheckBox
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Friend WithEvents chkOnInsert As System.Windows.Forms.CheckBox
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents chkOnSet As System.Windows.Forms.CheckBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtBaseName As System.Windows.Forms.TextBox
    Friend WithEvents lblLabel4 As System.Windows.Forms.Label
    Friend WithEvents chkSerializable As System.Windows.Forms.CheckBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents chkImplementValidations As System.Windows.Forms.CheckBox
    Friend WithEvents chkNestedEnumerator As System.Windows.Forms.CheckBox
    Friend WithEvents txtCollectionName As System.Windows.Forms.TextBox
    Friend WithEvents cmbBaseClass As System.Windows.Forms.ComboBox
    Friend WithEvents chkOnGet As System.Windows.Forms.CheckBox
    Friend WithEvents chkNewFile As System.Windows.Forms.CheckBox
    Friend WithEvents cmbModifiers As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnStandards As System.Windows.Forms.Button
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents chkEncloseTheInsertedTextInARegion As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerateComments As System.Windows.Forms.CheckBox

    Private components As System.ComponentModel.IContainer

    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CollectionClass"
    Private Const S_ASK_PARENT As String = "You cannot insert a collection class into a method." & vbCrLf & "Do you want to insert it at the end of the method's parent?"
    Private Const S_SUFFIX As String = "Collection"

    Private m_DteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Private m_oAppSettings_HKLM As SolvaRen.CAppSettings
    Private m_oFormRestore As SyvoRix.CodeSMART2008_2K3.Globals.FormRestore
    Private Shared m_DBPers As DAO.Database
    Private Shared m_DBTeam As DAO.Database
    Private Shared m_Workspace As DAO.Workspace
    Private m_bCollectionNameEdited As Boolean
    Private m_bAskForParent As Boolean
    Private m_bDocumentOK As Boolean
    Private m_bReadOnly As Boolean
    Private m_line As Integer
    Private m_tdX As EnvDTE.TextDocument
    Private m_eLanguageType As SyvoRix.CodeSMART2008_2K3.Globals.ELanguageType
    Private m_oStdNames As AxCsNamingStandardsNet2K3.CNameBuilder
    Private m_CodeType As EnvDTE.CodeType
    Private m_CodeNamespace As EnvDTE.CodeNamespace
    Private m_iTimes As Integer
    Private sDelayedHint As String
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
End Class
