' A modal dialog that asks for a field name and a data type. GetData fills the type list for
' Visual Basic or C#, preloads the name and type passed in, shows the form, and writes the trimmed
' values back through its ByRef arguments only if OK was accepted. Assigning a list through
' lstFields turns on a check that rejects names already in that list. The OK button stays disabled
' until both the name and the type have non-blank text.
Imports Microsoft.VisualBasic.Constants
Imports VB = Microsoft.VisualBasic
Imports ENV = EnvDTE
Imports VS = EnvDTE80

Friend Class FAddFields : Inherits System.Windows.Forms.Form

'*****************************************************************
'*      CLASS-LEVEL DECLARATIONS
'*****************************************************************
    Private Const S_RESULT As String = "Result: "
    Private m_AppSettings As DraraRen.CAppSettings
    ''' <summary>
    ''' Reset on load and set only when the OK handler passes both checks; GetData returns it after
    ''' the dialog closes.
    ''' </summary>
    Private bOK As Boolean
    Private m_lstFields As System.Windows.Forms.ListBox
    ''' <summary>
    ''' True only while lstFields holds a list; when false, IsDuplicate skips the scan.
    ''' </summary>
    Private m_CheckRequired As Boolean
    'ComboBox that allows the value to be stored or saved
    Private m_SmartCombo As SyvoRix.CodeSMART10.Globals.SmartComboBox

    ''' <summary>
    ''' Name shown when the dialog opened, so a rename that keeps the same name is not reported as a
    ''' duplicate.
    ''' </summary>
    Private m_sName As String = ""
'*****************************************************************
'*      CONSTRUCTOR
'*****************************************************************
    Public Sub New(ByVal oAppSettingsObject As DraraRen.CAppSettings, ByVal odteMain As VS.DTE2)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        Call InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        m_AppSettings = oAppSettingsObject
        m_lstFields = New System.Windows.Forms.ListBox
        ' The duplicate check starts off until a list is assigned through lstFields.
        m_lstFields = Nothing
        m_SmartCombo = New SyvoRix.CodeSMART10.Globals.SmartComboBox(cmbDataType, True, True, m_AppSettings, "SmartComboBox", 10)
        m_CheckRequired = False
        m_sName = ""
    End Sub

    Public Function GetData( _
            ByVal eeLanguageType As SyvoRix.CodeSMART10.Globals.ELanguageType, _
            ByRef sName As String, _
            ByRef sType As String) As Boolean

        ' Any other language type leaves the combo items as they were.
        Select Case eeLanguageType

            Case SyvoRix.CodeSMART10.Globals.ELanguageType.eltVBasic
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
                    cmbDataType.SelectedIndex = .IndexOf("Object")
                End With

            Case SyvoRix.CodeSMART10.Globals.ELanguageType.eltCSharp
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
        End Select

        Try
            txtName.Text = sName
        Catch
            txtName.Text = ""
        End Try
        ' Read after the assignment, so it holds the starting name, or empty text if the
        ' assignment failed.
        m_sName = txtName.Text
        Try
            ' A Nothing type throws here and is caught, keeping the default selection; a type not
            ' in the list gives an index of -1, which clears the selection.
            If sType.Length > 0 Then
                cmbDataType.SelectedIndex = cmbDataType.Items.IndexOf(sType)
            End If
        Catch
        End Try

        ' Blocks until one of the button handlers closes the form.
        ShowDialog()

        ' On cancel, the caller's name and type arguments keep the values they came in with.
        If bOK Then
            sName = txtName.Text.Trim
            sType = cmbDataType.Text.Trim
        End If
        Return bOK

    End Function

    Private Sub cmbOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'Do not continue unless all fields are completed
        Try
            ' A false result keeps the dialog open with focus on the name; an exception from the
            ' check is ignored and processing goes on.
            If ControlTextIsValid(txtName.Text, True) = False Then
                txtName.Focus()
                Exit Sub
            End If
        Catch
        End Try
        ' Set before the duplicate check and cleared again if a duplicate is found.
        bOK = True
        If IsDuplicate() Then
            MsgBox("The current class already contains a definition for """ & txtName.Text.Trim & """." & Environment.NewLine & _
                "You must use a different name.", MsgBoxStyle.Exclamation)
            txtName.SelectAll()
            txtName.Focus()
            bOK = False
            Exit Sub
        Else
            Me.Close()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        bOK = False
        Me.Close()
    End Sub

    Private Sub FAddFields_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bOK = False
    End Sub


    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        UpdateOKButton()
    End Sub

#Region "HELPERS"

    Private Sub UpdateOKButton()
        cmdOK.Enabled = txtName.Text.Trim.Length > 0 And cmbDataType.Text.Trim.Length > 0
    End Sub

#End Region
'*****************************************************************
'*      PROPERTIES
'*****************************************************************
    Public Property lstFields() As System.Windows.Forms.ListBox
        Get
            Return m_lstFields
        End Get
        Set(ByVal value As System.Windows.Forms.ListBox)
            If value Is Nothing Then
                m_CheckRequired = False
                m_lstFields = Nothing
            Else
                m_CheckRequired = True
                m_lstFields = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Compares the trimmed name, case-sensitively, with the text before the first colon of each
    ''' list item; for example, the item "Count : Integer" yields "Count" after trimming, so the
    ''' name "Count" is a duplicate.
    ''' </summary>
    Private Function IsDuplicate() As Boolean

        Dim bResult As Boolean = False

        If m_CheckRequired = False Then
            bResult = False
        ElseIf InStr(1, Me.Text.ToLower(), "Rename".ToLower) > 0 AndAlso txtName.Text.Trim = m_sName.Trim Then
            bResult = False
        Else
            Dim i As Integer
            Dim arrValues(1) As String
            For i = 0 To m_lstFields.Items.Count - 1
                ' An item with no colon is compared using its whole text.
                arrValues = CStr(m_lstFields.Items.Item(i)).Split(":"c)
                If txtName.Text.Trim = arrValues(0).Trim Then
                    bResult = True
                    Exit For
                End If
            Next
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Drops the SmartComboBox reference before the base close runs; any exception from the base
    ''' call is swallowed.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        m_SmartCombo = Nothing
        Try
            MyBase.OnClosing(e)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Typing or picking a type re-checks whether OK can be enabled.
    ''' </summary>
    Private Sub cmbDataType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDataType.TextChanged
        UpdateOKButton()
    End Sub

End Class
