' Wraps a WinForms ComboBox so that it keeps a history of its recent entries in a CAppSettings key
' and completes typed text from its items. AddCurrentItem moves the current text to the end of the
' list and trims the oldest entries down to MaxCount. Save writes the list as the values Hist0,
' Hist1 and so on under KeyName, and Load reads them back. These three calls need persistent mode
' and the settings object that the constructor checks for it. KeyDown and TextChanged share
' m_bKeyOk, so completion runs only after a key that adds text.
Option Strict On
' The 2K5 Globals' SmartComboBox (026), over this edition's DraraRen.CAppSettings: the code builders (008) make one for their type combos.
Imports DraraRen

' Smart ComboBox component; implements persistent history
' and predictive text for ComboBox suggestions
Public Class SmartComboBox
    Private Const S_ERR_InvalidAppSettings As String = "Invalid AppSettings object"
    Private Const S_ERR_InvalidComboBox As String = "Invalid ComboBox object"
    Private Const S_ERR_NoPersistence As String = "The object was not configured for persistence"
    Private Const S_ERR_InvalidKeyName As String = "Invalid KeyName value"
    Private Const S_ERR_InvalidMaxCount As String = "Invalid MaxCount value"
    Private Const S_ERR_ComponentFailure As String = "SmartComboBox component failure"
    Private m_bPersistent As Boolean = False
    Private m_bPredictiveText As Boolean = True
    ''' <summary>
    ''' Upper bound on history entries, and also the number of HistN slots that Load reads and Save
    ''' fills.
    ''' </summary>
    Private m_iMaxCount As Integer = 10
    Private m_sKeyName As String = "SmartComboBox"
    Private m_oAppSettings As CAppSettings
    Private WithEvents m_oComboBox As ComboBox
    ''' <summary>
    ''' KeyDown sets this to whether the last key may trigger completion. It is False at start and
    ''' after AddCurrentItem, so text set from code before any key press is not completed.
    ''' </summary>
    Private m_bKeyOk As Boolean
    ' Constructor
    Public Sub New _
    ( _
        ByVal ComboBox As ComboBox, _
        ByVal Persistent As Boolean, _
        ByVal PredictiveText As Boolean, _
        Optional ByVal AppSettings As CAppSettings = Nothing, _
        Optional ByVal KeyName As String = "SmartComboBox", _
        Optional ByVal MaxCount As Integer = 10 _
    )
        ' The combo box is required in every mode. The settings object, key name and count are
        ' checked and stored only when Persistent is True; otherwise the defaults stay.
        If ComboBox Is Nothing Then _
        Throw New SmartComboBoxException(S_ERR_InvalidComboBox)
        m_oComboBox = ComboBox
        m_bPersistent = Persistent
        m_bPredictiveText = PredictiveText
        If Persistent Then
            If AppSettings Is Nothing Then _
            Throw New SmartComboBoxException(S_ERR_InvalidAppSettings)
            m_oAppSettings = AppSettings
            If KeyName.Length = 0 Then _
            Throw New SmartComboBoxException(S_ERR_InvalidKeyName)
            m_sKeyName = KeyName
            If MaxCount <= 0 Then _
            Throw New SmartComboBoxException(S_ERR_InvalidMaxCount)
            m_iMaxCount = MaxCount
        End If
    End Sub
    ' Properties
    Public Property AppSettings() As CAppSettings
        Get
            Return m_oAppSettings
        End Get
        Set( _
            ByVal Value As CAppSettings _
        )
            If Value Is Nothing Then _
            Throw New SmartComboBoxException(S_ERR_InvalidAppSettings)
            m_oAppSettings = Value
        End Set
    End Property
    Public Property ComboBox() As ComboBox
        Get
            Return m_oComboBox
        End Get
        Set( _
            ByVal Value As ComboBox _
        )
            If Value Is Nothing Then _
            Throw New SmartComboBoxException(S_ERR_InvalidComboBox)
            m_oComboBox = Value
        End Set
    End Property
    Public Property KeyName() As String
        Get
            Return m_sKeyName
        End Get
        Set( _
            ByVal Value As String _
        )
            If Value.Length = 0 Then _
            Throw New SmartComboBoxException(S_ERR_InvalidKeyName)
            m_sKeyName = Value
        End Set
    End Property
    Public Property MaxCount() As Integer
        Get
            Return m_iMaxCount
        End Get
        Set( _
            ByVal Value As Integer _
        )
            If Value <= 0 Then _
            Throw New SmartComboBoxException(S_ERR_InvalidMaxCount)
            m_iMaxCount = Value
        End Set
    End Property
    Public Property Persistent() As Boolean
        Get
            Return m_bPersistent
        End Get
        Set( _
            ByVal Value As Boolean _
        )
            m_bPersistent = Value
        End Set
    End Property
    Public Property PredictiveText() As Boolean
        Get
            Return m_bPredictiveText
        End Get
        Set( _
            ByVal Value As Boolean _
        )
            m_bPredictiveText = Value
        End Set
    End Property
    ' Add current item to the list
    Public Sub AddCurrentItem()
        Dim iIndex As Integer
        Dim sItem As String = ""
        If m_bPersistent = False Then _
        Throw New SmartComboBoxException(S_ERR_NoPersistence)
        ' Cleared first so that any TextChanged raised by the list edits, or by restoring Text
        ' below, does not run completion.
        m_bKeyOk = False
        With m_oComboBox
            sItem = .Text
            If sItem.Length > 0 Then
                ' FindStringExact ignores case, so an entry that differs only in case is replaced,
                ' and the item moves to the end with the newest last. With MaxCount 3 and items A,
                ' B, C, the text D gives A, B, C, D and then B, C, D; the text B gives A, C, B.
                iIndex = m_oComboBox.FindStringExact(sItem)
                If iIndex <> -1 Then .Items.RemoveAt(iIndex)
                .Items.Add(sItem)
                Do While .Items.Count > m_iMaxCount
                    .Items.RemoveAt(0)
                Loop
            End If
            ' Puts the current text back after the list edits.
            .Text = sItem
        End With
    End Sub
    ' Load Settings
    Public Sub Load()
        Dim i As Integer
        Dim s As String = ""
        If m_bPersistent = False Then _
        Throw New SmartComboBoxException(S_ERR_NoPersistence)
        With m_oComboBox
            ' Reads the slots Hist0 to Hist(MaxCount-1), skips empty ones, and appends them to
            ' whatever the list already holds.
            For i = 0 To m_iMaxCount - 1
                s = CStr(m_oAppSettings.GetSetting( _
                    m_sKeyName, _
                    "Hist" & CStr(i).Trim, _
                    "" _
                ))
                If s.Length > 0 Then .Items.Add(s)
            Next i
            ' Index 0 holds the first stored slot, which is the oldest entry in the order
            ' AddCurrentItem keeps.
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With
    End Sub
    ' Save Settings
    Public Sub Save()
        Dim i As Integer
        Dim s As String
        Dim v As Object
        If m_bPersistent = False Then _
        Throw New SmartComboBoxException(S_ERR_NoPersistence)
        With m_oComboBox
            For i = 0 To .Items.Count - 1
                s = "Hist" & CStr(i).Trim
                v = CStr(.Items(i))
                m_oAppSettings.SaveSetting(m_sKeyName, s, v)
            Next i
            ' Blanks the remaining slots up to MaxCount so that a shorter list leaves no older
            ' entries behind for Load. For example, two items with MaxCount 4 write Hist0 and
            ' Hist1, then clear Hist2 and Hist3.
            For i = .Items.Count To m_iMaxCount - 1
                s = "Hist" & CStr(i).Trim
                v = ""
                m_oAppSettings.SaveSetting(m_sKeyName, s, v)
            Next i
        End With
    End Sub
    ' Handle ComboBox user input
    Private Sub m_oComboBox_TextChanged _
    ( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles m_oComboBox.TextChanged
        Dim i As Integer
        Dim sItem As String = ""
        If m_bPredictiveText And m_bKeyOk Then
            sItem = m_oComboBox.Text
            If sItem.Length > 0 Then
                ' FindString returns the first item that starts with the typed text, ignoring
                ' case, or -1 when none does.
                i = m_oComboBox.FindString(sItem)
                If i >= 0 Then
                    ' Setting SelectedIndex raises TextChanged again. Turning prediction off for
                    ' that moment keeps this handler from acting on its own change.
                    m_bPredictiveText = False
                    m_oComboBox.SelectedIndex = i
                    m_bPredictiveText = True
                    ' Selects the completed tail after the typed characters, so the next key typed
                    ' replaces it. Typing ab against the item abcde leaves cde selected.
                    m_oComboBox.Select( _
                        sItem.Length, _
                        m_oComboBox.Text.Length _
                    )
                End If
            End If
        End If
    End Sub
    Private Sub m_oComboBox_KeyDown _
    ( _
        ByVal sender As Object, _
        ByVal e As KeyEventArgs _
    ) Handles m_oComboBox.KeyDown
        ' Backspace and Delete turn completion off for the change they cause, so removed
        ' characters are not put back at once. The flag is updated only while prediction is on.
        If m_bPredictiveText Then _
        m_bKeyOk = (e.KeyCode <> Keys.Back And e.KeyCode <> Keys.Delete)
    End Sub
    ' Smart ComboBox exception object
    <Serializable()> Public Class SmartComboBoxException
        Inherits System.Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Public Sub New(ByVal Message As String, ByVal e As Exception)
            MyBase.New(Message, e)
        End Sub
    End Class
End Class
