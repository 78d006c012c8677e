' Shows a modal dialog that collects a field name and a data type, and returns them through ByRef
' arguments. GetData fills the type list for the requested language, preloads the incoming name
' and type, shows the form, and copies the trimmed values back only when the dialog was accepted.
' The OK handler validates the name and, when a list box has been assigned through lstFields,
' rejects a name already in that list. bOK carries the result from the button handlers back to
' GetData, and the window position is restored on construction and saved on closing.
Option Explicit On 
Option Strict On
Imports SolvaRen

Friend Class FAddFields
	Inherits System.Windows.Forms.Form

#Region "Constants"
    Const S_RESULT As String = "Result: "
#End Region

#Region "Members"
    Private m_AppSettings As CAppSettings
    Private m_oFormRestore As Globals.FormRestore
    ''' <summary>
    ''' Reset to False on Load and set True only by the OK handler after both checks pass, so
    ''' closing any other way reports cancellation.
    ''' </summary>
    Private bOK As Boolean
    Private m_lstFields As ListBox
    ''' <summary>
    ''' Changed only by the lstFields setter: True exactly when a non-null list box is assigned,
    ''' which switches on the duplicate check.
    ''' </summary>
    Private m_CheckRequired As Boolean
    Private m_SmartCombo As Globals.SmartComboBox
#End Region

#Region "Constructors/Destructors"
    'Required by the Windows Form Designer
    'Do not modify the initialize component call
    '--------------------------------------------------------------------------------
    ' Method:       New
    ' Purpose:      Initiaization.
    '--------------------------------------------------------------------------------
    '
    Public Sub New(ByVal oAppSettingsObject As CAppSettings, ByVal oDteMain As EnvDTE.DTE)
        MyBase.New()
        Me.InitializeComponent()
        m_AppSettings = oAppSettingsObject
        m_oFormRestore = New Globals.FormRestore(oAppSettingsObject, oDteMain)
        m_oFormRestore.GetPosition(CType(Me, Form))
        m_lstFields = New ListBox
        m_lstFields = Nothing
        m_SmartCombo = New Globals.SmartComboBox(Me.cmbDataType, True, True, m_AppSettings, "SmartComboBox", 10)
        m_CheckRequired = False    ' Do NOT check for duplicate entries
        m_sName = ""
    End Sub
#End Region

#Region "Public Functions"
    '--------------------------------------------------------------------------------
    ' Method:   GetData
    '--------------------------------------------------------------------------------
    '
    Public Function GetData(ByVal eeLanguageType As Globals.ELanguageType, _
                            ByRef sName As String, _
                            ByRef sType As String) As Boolean
        Dim colItems As Windows.Forms.ComboBox.ObjectCollection

        ' For eltOther the items are left as they are, so the combo box keeps whatever list it
        ' already held.
        Select Case (eeLanguageType)

            Case Globals.ELanguageType.eltVBasic
                With cmbDataType.Items
                    .Clear()
                    .Add("Boolean")
                    .Add("Byte")
                    .Add("Char")
                    .Add("Decimal")
                    .Add("Double")
                    .Add("Integer")
                    .Add("Long")
                    .Add("Object")
                    .Add("Single")
                    .Add("Short")
                    .Add("String")
                    ' The VB and C# lists each default to the object type when no type is passed
                    ' in.
                    cmbDataType.SelectedIndex = .IndexOf("Object")
                End With

            Case Globals.ELanguageType.eltCSharp
                With cmbDataType.Items
                    .Clear()
                    .Add("bool")
                    .Add("byte")
                    .Add("char")
                    .Add("decimal")
                    .Add("double")
                    .Add("float")
                    .Add("int")
                    .Add("long")
                    .Add("object")
                    .Add("sbyte")
                    .Add("short")
                    .Add("string")
                    .Add("uint")
                    .Add("ulong")
                    .Add("ushort")
                    cmbDataType.SelectedIndex = .IndexOf("object")
                End With

            Case Globals.ELanguageType.eltOther
        End Select

        ' If assigning the incoming name fails, the box is left empty instead of the exception
        ' escaping.
        Try
            txtName.Text = sName

        Catch
            txtName.Text = ""
        End Try
        ' Remembers the starting name so IsDuplicate can let a rename keep its own name.
        m_sName = txtName.Text

        Try
            ' A null sType throws on Length and is ignored. A type not in the list gives IndexOf
            ' -1, which clears the selection.
            If (sType.Length > 0) Then cmbDataType.SelectedIndex = cmbDataType.Items.IndexOf(sType)

        Catch
        End Try

        ' Blocks until one of the handlers calls Close. bOK then decides whether the ByRef
        ' arguments are overwritten.
        ShowDialog()
        If (bOK) Then
            sName = txtName.Text.Trim()
            sType = cmbDataType.Text.Trim()
        End If

        Return bOK
    End Function
#End Region

#Region "Event Handlers"
    '--------------------------------------------------------------------------------
    ' Method:   cmbOK_Click
    '--------------------------------------------------------------------------------
    '
    Private Sub cmbOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Validate name
        Try
            ' An invalid name keeps the dialog open with focus on the box. An exception from the
            ' validator is swallowed, and the duplicate check still runs.
            If (Not Globals_Local.ControlTextIsValid(txtName.Text, True)) Then
                txtName.Focus()
                Exit Sub
            End If

        Catch
        End Try
        If IsDuplicate() Then
            MsgBox(("The current class already contains a definition for """ & txtName.Text.Trim() & """." & _
                    Environment.NewLine() & "You must use a different name."), MsgBoxStyle.Exclamation)
            txtName.SelectAll()
            txtName.Focus()
        Else
            bOK = True
            Me.Close()
        End If
    End Sub

    '--------------------------------------------------------------------------------
    ' Method:   cmdCancel_Click
    '--------------------------------------------------------------------------------
    '
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        bOK = False
        Me.Close()
    End Sub

    '--------------------------------------------------------------------------------
    ' Method:   FAddFields_Load
    '--------------------------------------------------------------------------------
    '
    Private Sub FAddFields_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bOK = False
    End Sub

    '--------------------------------------------------------------------------------
    ' Method:       txtName_TextChanged
    ' Purpose:      Update the state of the OK button.
    '--------------------------------------------------------------------------------
    '
    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        UpdateOKButton()
    End Sub
#End Region

#Region "Private Functions"
    '--------------------------------------------------------------------------------
    ' Method:       UpdateOKButton
    ' Purpose:      Updates the state of the OK button.
    '--------------------------------------------------------------------------------
    '
    Private Sub UpdateOKButton()
        ' OK is enabled only when both the name and the type are non-blank after trimming.
        cmdOK.Enabled = ((txtName.Text.Trim().Length > 0) And _
                         (cmbDataType.Text.Trim().Length > 0))
    End Sub
#End Region

#Region "Public Properties"
    Public Property lstFields() As ListBox
        Get
            Return (m_lstFields)
        End Get
        Set(ByVal Value As ListBox)
            ' Assigning Nothing turns duplicate checking off. Any list box turns it on.
            If (Value Is Nothing) Then
                m_CheckRequired = False
                m_lstFields = Nothing

            Else
                m_CheckRequired = True
                m_lstFields = Value

            End If
        End Set
    End Property

    Private Function IsDuplicate() As Boolean
        Dim bResult As Boolean = False
        If (m_CheckRequired) Then
            Dim arsItems(1) As String
            ' Skips the check when the caption contains "rename" in any case and the trimmed name
            ' is unchanged, for example caption "Rename Field" with m_sName "Count" and text
            ' "Count ", so the item is not flagged against itself.
            If Not (InStr(1, Me.Text.ToLower, "Rename".ToLower) > 0 AndAlso txtName.Text.Trim = m_sName.Trim) Then
                For iIndex As Integer = 0 To m_lstFields.Items.Count - 1
                    ' Each entry is split on ':' and only the trimmed part before it is compared,
                    ' case-sensitively. For example, the entry "Count : Integer" matches the name
                    ' "Count" but not "count".
                    arsItems = CType(m_lstFields.Items(iIndex), String).Split(New Char() {":"c})
                    If (txtName.Text.Trim = arsItems(0).Trim()) Then
                        bResult = True
                        Exit For
                    End If
                Next
            End If
        End If
        Return (bResult)
    End Function
#End Region

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        m_SmartCombo = Nothing
        ' A failure while saving the position is ignored so that closing still goes ahead.
        Try : m_oFormRestore.SavePosition(CType(Me, Form)) : Catch : End Try
        m_oFormRestore = Nothing
        ' The base OnClosing still runs and raises Closing for any listeners. An exception from it
        ' is swallowed.
        Try : MyBase.OnClosing(e) : Catch : End Try
    End Sub

    ''' <summary>
    ''' Starts empty and is set from the text box each time GetData runs.
    ''' </summary>
    Private m_sName As String = ""
    ''' <summary>
    ''' Typing or selecting a type re-evaluates the OK button, just as editing the name does.
    ''' </summary>
    Private Sub cmbDataType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDataType.TextChanged
        UpdateOKButton()
    End Sub
End Class
