' Wraps a Windows Forms ComboBox to keep a recent-history list of entered text and to autocomplete
' typed text from its items. When persistence is on, Load reads up to MaxCount values named Hist0,
' Hist1 and so on under KeyName from the settings object. AddCurrentItem moves the current text to
' the end of the list and drops the oldest entries, and Save writes the list back. The KeyDown and
' TextChanged handlers share m_bKeyOk, so completion runs only after a key other than Backspace or
' Delete.
Option Strict On
Option Explicit On 

Imports System.Windows.Forms

Public Class SmartComboBox
#Region ":: PROPERTIES"

    Private WithEvents m_oComboBox As System.Windows.Forms.ComboBox
    Private Const S_ERR_InvalidAppSettings As String = "Invalid AppSettings object"
    Private Const S_ERR_InvalidComboBox As String = "Invalid ComboBox object"
    Private Const S_ERR_NoPersistence As String = "The object was not configured for persistence"
    Private Const S_ERR_InvalidKeyName As String = "Invalid KeyName value"
    Private Const S_ERR_InvalidMaxCount As String = "Invalid MaxCount value"
    Private Const S_ERR_ComponentFailure As String = "SmartComboBox component failure"
    ''' <summary>
    ''' Load, Save and AddCurrentItem all throw SmartComboBoxException while this is False.
    ''' </summary>
    Private m_bPersistent As Boolean = False
    Private m_bPredictiveText As Boolean = True
    Private m_iMaxCount As Integer = 10
    Private m_sKeyName As String = "SmartComboBox"
    Private m_oAppSettings As SolvaRen.CAppSettings
    ''' <summary>
    ''' Set by KeyDown; it is False after Backspace or Delete, and before any key is pressed, so
    ''' TextChanged leaves the text alone.
    ''' </summary>
    Private m_bKeyOk As Boolean
#End Region
#Region ":: CONSTRUCTORS/DESTRUCTORS"

    Sub New(ByVal ComboBox As System.Windows.Forms.ComboBox _
        , ByVal Persistent As Boolean _
        , ByVal PredictiveText As Boolean _
        , Optional ByVal AppSettings As SolvaRen.CAppSettings = Nothing _
        , Optional ByVal KeyName As String = "SmartComboBox" _
        , Optional ByVal MaxCount As Integer = 10 _
    )
        If ComboBox Is Nothing Then
            Throw New SmartComboBox.SmartComboBoxException(Me.S_ERR_InvalidComboBox)
        End If
        Me.m_oComboBox = ComboBox
        Me.m_bPersistent = Persistent
        Me.m_bPredictiveText = PredictiveText
        ' Without persistence, the AppSettings, KeyName and MaxCount arguments are neither checked
        ' nor stored, and the field defaults stay.
        If Persistent = True Then
            If AppSettings Is Nothing Then
                Throw New SmartComboBox.SmartComboBoxException(Me.S_ERR_InvalidAppSettings)
            End If
            Me.m_oAppSettings = AppSettings

            If KeyName.Length = 0 Then
                Throw New SmartComboBox.SmartComboBoxException(Me.S_ERR_InvalidKeyName)
            End If
            Me.m_sKeyName = KeyName

            If MaxCount <= 0 Then
                Throw New SmartComboBox.SmartComboBoxException(Me.S_ERR_InvalidMaxCount)
            End If
            Me.m_iMaxCount = MaxCount
        End If
    End Sub

#End Region
#Region ":: PUBLIC:: AppSettings  Property"

    Public Property AppSettings() As SolvaRen.CAppSettings
        Get
            Return Me.m_oAppSettings
        End Get
        Set(ByVal Value As SolvaRen.CAppSettings)
            ' The setters enforce the same checks as the constructor, whatever the value of
            ' Persistent.
            If Value Is Nothing Then
                Throw New SmartComboBox.SmartComboBoxException(Me.S_ERR_InvalidAppSettings)
            End If
            Me.m_oAppSettings = Value
        End Set
    End Property

#End Region
#Region ":: PUBLIC:: ComboBox  Property"

    Public Property ComboBox() As System.Windows.Forms.ComboBox
        Get
            Return Me.m_oComboBox
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            If Value Is Nothing Then
                Throw New SmartComboBox.SmartComboBoxException(Me.S_ERR_InvalidComboBox)
            End If
            Me.m_oComboBox = Value
        End Set
    End Property

#End Region
#Region ":: PUBLIC:: KeyName  Property"

    Public Property KeyName() As String
        Get
            Return Me.m_sKeyName
        End Get
        Set(ByVal Value As String)
            If Value.Length = 0 Then
                Throw New SmartComboBox.SmartComboBoxException(Me.S_ERR_InvalidKeyName)
            End If
            Me.m_sKeyName = Value
        End Set
    End Property

#End Region
#Region ":: PUBLIC:: MaxCount  Property"

    Public Property MaxCount() As Integer
        Get
            Return Me.m_iMaxCount
        End Get
        Set(ByVal Value As Integer)
            If Value <= 0 Then
                Throw New SmartComboBox.SmartComboBoxException(Me.S_ERR_InvalidMaxCount)
            End If
            Me.m_iMaxCount = Value
        End Set
    End Property

#End Region
#Region ":: PUBLIC:: Persistent  Property"

    Public Property Persistent() As Boolean
        Get
            Return Me.m_bPersistent
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bPersistent = Value
        End Set
    End Property

#End Region
#Region ":: PUBLIC:: PredictiveText  Property"

    Public Property PredictiveText() As Boolean
        Get
            Return Me.m_bPredictiveText
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bPredictiveText = Value
        End Set
    End Property

#End Region
#Region ":: PUBLIC:: AddCurrentItem Method"

    Public Sub AddCurrentItem()
        Dim iIndex As Integer
        Dim sValue As String = ""

        If Me.m_bPersistent = False Then
            Throw New SmartComboBox.SmartComboBoxException(Me.S_ERR_NoPersistence)
        End If
        ' Cleared so that the text changes below do not trigger autocompletion in TextChanged.
        Me.m_bKeyOk = False

        With Me.m_oComboBox
            sValue = .Text
            If sValue.Length > 0 Then
                ' An existing equal entry is removed first, so the value appears once, at the end
                ' of the list.
                iIndex = Me.m_oComboBox.FindStringExact(sValue)
                If iIndex <> -1 Then
                    .Items.RemoveAt(iIndex)
                End If
                .Items.Add(sValue)
                ' Oldest entries sit at index 0 and are dropped first; with MaxCount 3 and items
                ' a, c, b, adding d gives c, b, d.
                Do While .Items.Count > Me.m_iMaxCount
                    .Items.RemoveAt(0)
                Loop
            End If
            ' Reasserts the typed text after the item list has been changed.
            .Text = sValue
        End With

    End Sub

#End Region
#Region ":: PUBLIC:: Load Method"

    Public Sub Load()
        Dim i As Integer
        Dim sValue As String = ""

        If Me.m_bPersistent = False Then
            Throw New SmartComboBox.SmartComboBoxException(Me.S_ERR_NoPersistence)
        End If

        With Me.m_oComboBox
            ' Reads Hist0 to Hist(MaxCount-1) and skips empty values; items already in the list
            ' are kept, so loaded entries are appended to them.
            For i = 0 To Me.m_iMaxCount - 1
                sValue = CType(Me.m_oAppSettings.GetSetting(Me.m_sKeyName, "Hist" + CStr(i).Trim(), ""), String)
                If sValue.Length > 0 Then
                    .Items.Add(sValue)
                End If
            Next

            ' Selects the first loaded entry, which also fills the box text.
            If .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
        End With

    End Sub

#End Region
#Region ":: PUBLIC:: Save Method"

    Public Sub Save()
        Dim i As Integer
        Dim vValue As Object
        Dim sKey As String

        If Me.m_bPersistent = False Then
            Throw New SmartComboBox.SmartComboBoxException(Me.S_ERR_NoPersistence)
        End If

        With Me.m_oComboBox
            For i = 0 To .Items.Count - 1
                sKey = "Hist" + CStr(i).Trim()
                ' Entry i goes to Hist i in list order, so Load restores the same order.
                vValue = CStr(.Items.Item(i))
                Me.m_oAppSettings.SaveSetting(Me.m_sKeyName, sKey, vValue)
            Next

            ' Slots past the item count are blanked, since Load skips empty values; with MaxCount
            ' 10 and 3 items, Hist3 to Hist9 are set to empty.
            If .Items.Count < Me.m_iMaxCount Then
                For i = .Items.Count To Me.m_iMaxCount - 1
                    sKey = "Hist" + CStr(i).Trim()
                    vValue = ""
                    Me.m_oAppSettings.SaveSetting(Me.m_sKeyName, sKey, vValue)
                Next
            End If
        End With

    End Sub

#End Region
#Region ":: PRIVATE:: ComboBox Text Changed Event Handler"

    Private Sub m_oComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oComboBox.TextChanged
        Dim iIndex As Integer
        Dim sValue As String = ""

        ' Completion runs only when enabled and the last key was not Backspace or Delete, so
        ' deleted text is not immediately filled back in.
        If Me.m_bPredictiveText = True And Me.m_bKeyOk = True Then
            sValue = Me.m_oComboBox.Text
            If sValue.Length > 0 Then
                ' FindString returns the index of the first item starting with the typed text, or
                ' -1.
                iIndex = Me.m_oComboBox.FindString(sValue)
                If iIndex >= 0 Then
                    ' Setting SelectedIndex changes Text and raises this handler again; turning
                    ' completion off for that assignment keeps the nested call from acting.
                    Me.m_bPredictiveText = False
                    Me.m_oComboBox.SelectedIndex = iIndex
                    Me.m_bPredictiveText = True
                    ' Highlights the completed part after what was typed, so the next keystroke
                    ' replaces it; typing "ab" with an item "abc" leaves "c" selected.
                    Me.m_oComboBox.Select(sValue.Length, Me.m_oComboBox.Text.Length)
                End If
            End If
        End If
    End Sub

#End Region
#Region ":: PRIVATE:: ComboBox Key Down Event Handler"

    Private Sub m_oComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_oComboBox.KeyDown
        If Me.m_bPredictiveText = True Then
            ' Only updated while completion is enabled; any other key, arrows included, re-enables
            ' completion.
            Me.m_bKeyOk = Not (e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Raised by the constructor and property setters for invalid arguments, and by Load, Save and
    ''' AddCurrentItem when persistence is off.
    ''' </summary>
    <Serializable()> Public Class SmartComboBoxException : Inherits Exception

        Sub New()
            MyBase.New()
        End Sub
        Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Sub New(ByVal Message As String, ByVal e As Exception)
            MyBase.New(Message, e)
        End Sub
    End Class

End Class
