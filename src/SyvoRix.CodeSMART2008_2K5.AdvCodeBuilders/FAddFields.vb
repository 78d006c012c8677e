' Shows a modal dialog that collects a member name and a data type. GetData fills the type combo
' with the chosen language's built-in type names, preselects the passed name and type, shows the
' form, and hands back the trimmed values only when OK was accepted. The OK handler checks the
' name. If a list was assigned through lstFields, it also rejects names already in that list, so
' the list must be set before GetData for that check to run.
Option Strict Off
Option Explicit On

Friend Class FAddFields
    Inherits System.Windows.Forms.Form
    Const S_RESULT As String = "Result: "
    Private m_AppSettings As CyvaTor.CAppSettings
	Private bOK As Boolean
	Private m_lstFields As ListBox
    Private m_CheckRequired As Boolean
    Private m_SmartCombo As Globals.SmartComboBox

    Private m_sName As String = ""

    Sub New(ByVal oAppSettingsObject As CyvaTor.CAppSettings, ByVal oDteMain As EnvDTE.DTE)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        m_AppSettings = oAppSettingsObject

        ' Add any initialization after the InitializeComponent() call.

        m_lstFields = New ListBox
        ' The list is dropped at once, so m_lstFields stays Nothing and m_CheckRequired stays
        ' False until the lstFields setter supplies a list.
        m_lstFields = Nothing

        m_SmartCombo = New Globals.SmartComboBox(cmbDataType, True, True, m_AppSettings, "SmartComboBox", 10)

        m_CheckRequired = False

        m_sName = ""

	End Sub

    Public Function GetData(ByVal eeLanguageType As Globals.ELanguageType, ByRef sName As String, ByRef sType As String) As Boolean

        Select Case eeLanguageType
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
                    ' This default is used unless a non-empty sType found in the list replaces it
                    ' below.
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

            ' For this language the combo items are left as they are.
            Case Globals.ELanguageType.eltOther

        End Select

        Try
            txtName.Text = sName

        Catch
            txtName.Text = ""

        End Try
        ' Keeps the incoming name so IsDuplicate can let a rename keep its own name.
        m_sName = txtName.Text

        Try
            ' A type missing from the items gives IndexOf -1, which clears the selection. A
            ' Nothing sType throws on Length, and the empty Catch keeps the default.
            If sType.Length > 0 Then
                cmbDataType.SelectedIndex = cmbDataType.Items.IndexOf(sType)
            End If
        Catch
        End Try

        ' Blocks until an OK or Cancel handler closes the form. bOK was reset to False in Load.
        ShowDialog()

        If bOK Then
            sName = txtName.Text.Trim
            sType = cmbDataType.Text.Trim
        End If

        Return bOK

	End Function

    Private Sub cmbOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try
            ' An invalid name keeps the dialog open with focus on the text box. Any exception here
            ' is swallowed and the duplicate check still runs.
            If ControlTextIsValid(txtName.Text, True) = False Then
                txtName.Focus()
                Exit Sub
            End If

        Catch
        End Try

        If IsDuplicate() = True Then
            MsgBox("The current class already contains a definition for """ & txtName.Text.Trim & """." & Environment.NewLine & "You must use a different name.", MsgBoxStyle.Exclamation)
            txtName.SelectAll()
            txtName.Focus()
            bOK = False
        Else

            bOK = True
            Me.Close()
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        bOK = False
        Me.Close()

    End Sub

    Private Sub FAddFields_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        bOK = False
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        UpdateOKButton()
    End Sub

    Private Sub UpdateOKButton()
        ' OK is enabled only while both the name and the type contain non-blank text.
        cmdOK.Enabled = txtName.Text.Trim.Length > 0 And cmbDataType.Text.Trim.Length > 0
    End Sub

    Public Property lstFields() As ListBox
        Get
            Return m_lstFields
        End Get
        Set(ByVal Value As ListBox)
            ' Assigning Nothing turns the duplicate check off, and any list turns it on.
            If Value Is Nothing Then
                m_CheckRequired = False
                m_lstFields = Nothing
            Else
                m_CheckRequired = True
                m_lstFields = Value
            End If

        End Set
    End Property


    Private Function IsDuplicate() As Boolean
        IsDuplicate = False

        Dim i As Integer
        Dim sLine() As String

        If Not m_CheckRequired Then Exit Function
        ' With a caption containing "rename" in any case and an unchanged trimmed name, the check
        ' is skipped so the field's own entry is not reported. For example, original "count" and
        ' typed " count " pass.
        If InStr(1, Text.ToLower, "Rename".ToLower) > 0 AndAlso txtName.Text.Trim() = m_sName.Trim Then
            Exit Function
        End If

        sLine = New String(1) {}

        ' Each item is cast to String and split at ':'. The trimmed text before the first colon is
        ' compared case-sensitively with the trimmed name, so "Count : Integer" matches "Count"
        ' but not "count".
        For i = 0 To m_lstFields.Items.Count - 1
            sLine = CType(m_lstFields.Items(i), String).Split(New Char() {":"c})

            If txtName.Text.Trim = sLine(0).Trim Then
                IsDuplicate = True
                Exit For
            End If
        Next
    End Function

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Releases the combo helper before closing. Exceptions from the base handler are ignored.
        m_SmartCombo = Nothing
        Try : MyBase.OnClosing(e) : Catch : End Try
    End Sub

    Private Sub cmbDataType_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDataType.TextChanged
        UpdateOKButton()
    End Sub
End Class
