' Maps keys pressed on the active keyboard layout back to the key code, shift flag and character
' they have on a US English layout. Init reads the layout name and builds two Hashtables from a
' fixed list of punctuation, digits, Enter and space, so it must run before any lookup; ShutDown
' drops the tables, and RebuildCollectionIfKbLayoutChanged reruns Init when the layout name
' differs. All lookups go through the string from MakeKey, so callers must pass key code and shift
' in the same encoding as VkKeyScan's low and high bytes. CheckKeyDataExistence can add further
' keys for seeded characters at run time.
Namespace KeyboardHook
Friend Class KeyMapCollection

    ''' <summary>
    ''' Whole 256-character buffer returned by ActiveKbLayoutName, compared as it is by
    ''' RebuildCollectionIfKbLayoutChanged.
    ''' </summary>
    Private m_sActiveKBLayoutName As String
    ''' <summary>
    ''' Set again by each ActiveKbLayoutName call; while True, CheckKeyDataExistence adds nothing.
    ''' </summary>
    Private m_bActiveKBIsEnglishUS As Boolean
    Private Const S_ENGLISH_US_KB_LAYOUT_NAME As String = "00000409"
    ''' <summary>
    ''' MakeKey string of the active layout's key code and shift, mapped to KeyData; after
    ''' CheckKeyDataExistence one KeyData can sit under several keys.
    ''' </summary>
    Private m_KeyCollection As Hashtable
    ''' <summary>
    ''' Set of seeded characters, each stored as both key and value, used only to test membership.
    ''' </summary>
    Private m_CharCollection As Hashtable

    'This function returns a key code for a character based on the layout of the active keyboard
    'If the key is unavailable, then it returns -1
    Private Declare Function VkKeyScan Lib "user32" Alias "VkKeyScanA" (ByVal iChar As Integer) As Short

    'This function returns the name of the current keyboard layout
    Private Declare Function GetKeyboardLayoutName Lib "user32" Alias "GetKeyboardLayoutNameA" (ByVal pwszKLID As String) As Long


    Public Sub New()

    End Sub


    Public Sub Init()
        ' Read first, since it also resets m_bActiveKBIsEnglishUS for the new build.
        m_sActiveKBLayoutName = ActiveKbLayoutName()
        ' Fresh tables, so a rebuild also discards keys learned by CheckKeyDataExistence.
        m_KeyCollection = New Hashtable
        m_CharCollection = New Hashtable

        LoadVKKeyCodeCollection()

    End Sub

    Public Sub ShutDown()
        m_KeyCollection = Nothing
        m_CharCollection = Nothing

    End Sub

    ''' <summary>
    ''' Each row gives a character with its key code and shift flag (0 or 1) on a US layout, and
    ''' AddItem asks where the active layout puts the same character; on a US layout both pairs
    ''' match, e.g. "!" stays 49 with shift 1.
    ''' </summary>
    Private Sub LoadVKKeyCodeCollection()
        'Load the collection
        LoadVKKeyCodeCollection_AddItem("`", 192, 0)
        LoadVKKeyCodeCollection_AddItem("-", 189, 0)
        LoadVKKeyCodeCollection_AddItem("=", 187, 0)
        LoadVKKeyCodeCollection_AddItem("[", 219, 0)
        LoadVKKeyCodeCollection_AddItem("]", 221, 0)
        LoadVKKeyCodeCollection_AddItem(";", 186, 0)
        LoadVKKeyCodeCollection_AddItem("'", 222, 0)
        LoadVKKeyCodeCollection_AddItem("\", 220, 0)
        LoadVKKeyCodeCollection_AddItem(",", 188, 0)
        LoadVKKeyCodeCollection_AddItem(".", 190, 0)
        LoadVKKeyCodeCollection_AddItem("/", 191, 0)

        ' Shifted characters share key codes with the unshifted rows, e.g. "~" and "`" are both
        ' 192 and are told apart only by the shift flag 1.
        LoadVKKeyCodeCollection_AddItem("~", 192, 1)
        LoadVKKeyCodeCollection_AddItem("!", 49, 1)
        LoadVKKeyCodeCollection_AddItem("@", 50, 1)
        LoadVKKeyCodeCollection_AddItem("#", 51, 1)
        LoadVKKeyCodeCollection_AddItem("$", 52, 1)
        LoadVKKeyCodeCollection_AddItem("%", 53, 1)
        LoadVKKeyCodeCollection_AddItem("^", 54, 1)
        LoadVKKeyCodeCollection_AddItem("&", 55, 1)
        LoadVKKeyCodeCollection_AddItem("*", 56, 1)
        LoadVKKeyCodeCollection_AddItem("(", 57, 1)
        LoadVKKeyCodeCollection_AddItem(")", 48, 1)
        LoadVKKeyCodeCollection_AddItem("_", 189, 1)
        LoadVKKeyCodeCollection_AddItem("+", 187, 1)
        LoadVKKeyCodeCollection_AddItem("{", 219, 1)
        LoadVKKeyCodeCollection_AddItem("}", 221, 1)
        LoadVKKeyCodeCollection_AddItem(":", 186, 1)
        LoadVKKeyCodeCollection_AddItem(Chr(34), 222, 1)
        LoadVKKeyCodeCollection_AddItem("|", 220, 1)
        LoadVKKeyCodeCollection_AddItem("<", 188, 1)
        LoadVKKeyCodeCollection_AddItem(">", 190, 1)
        LoadVKKeyCodeCollection_AddItem("?", 191, 1)

        LoadVKKeyCodeCollection_AddItem("1", 49, 0)
        LoadVKKeyCodeCollection_AddItem("2", 50, 0)
        LoadVKKeyCodeCollection_AddItem("3", 51, 0)
        LoadVKKeyCodeCollection_AddItem("4", 52, 0)
        LoadVKKeyCodeCollection_AddItem("5", 53, 0)
        LoadVKKeyCodeCollection_AddItem("6", 54, 0)
        LoadVKKeyCodeCollection_AddItem("7", 55, 0)
        LoadVKKeyCodeCollection_AddItem("8", 56, 0)
        LoadVKKeyCodeCollection_AddItem("9", 57, 0)
        LoadVKKeyCodeCollection_AddItem("0", 48, 0)

        ' Enter and space are seeded as 13 and 32 with no shift.
        LoadVKKeyCodeCollection_AddItem(Chr(13), 13, 0)
        LoadVKKeyCodeCollection_AddItem(" ", 32, 0)
    End Sub

    ''' <summary>
    ''' Keeps the low 8 bits by clearing the high byte with Xor: 0x0131 Xor 0x0100 gives 0x31 = 49.
    ''' </summary>
    Private Function LoByte(ByVal Value As Short) As Short
        Try
            LoByte = CShort(Value Xor (Value And &HFF00))
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Moves the high byte down: 0x0131 And &amp;HFF00 is 0x0100, and \ &amp;H100 gives 1.
    ''' </summary>
    Private Function HiByte(ByVal Value As Short) As Short
        Try
            HiByte = CShort(((Value And &HFF00) \ &H100))
        Catch

            Throw
        End Try
    End Function

    Private Sub LoadVKKeyCodeCollection_AddItem(ByVal sChar As String, ByVal iUSKBKeyValue As Short, ByVal iUSKBShiftValue As Short)
        Try
            Dim ntsKeyData As New KeyData
            With ntsKeyData
                .sChar = sChar
                .USKBKeyCode = iUSKBKeyValue
                .USKBShift = iUSKBShiftValue
                ' VkKeyScan puts the virtual-key code in the low byte and the shift state (1
                ' Shift, 2 Ctrl, 4 Alt) in the high byte; each byte comes from its own call for
                ' the same character.
                .KeyCode = LoByte(VkKeyScan(Asc(sChar)))
                .Shift = HiByte(VkKeyScan(Asc(sChar)))
                .Key = MakeKey(.KeyCode, .Shift)
            End With
            ' Hashtable.Add throws on a key already present, e.g. two characters on one key and
            ' shift of the active layout; the empty Catch then skips the character, and because
            ' the throw comes first it is not added to m_CharCollection either.
            m_KeyCollection.Add(ntsKeyData.Key, (ntsKeyData))
            m_CharCollection.Add(sChar, sChar)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Packs both values into one decimal string: key code 49 with shift 1 gives 49 + 256 = "305".
    ''' </summary>
    Private Function MakeKey(ByVal iKeyCode As Short, ByVal iShift As Short) As String
        Dim sKey As String

        sKey = (iKeyCode + iShift * 256).ToString

        Return sKey
    End Function

    Public Sub USKBCharKeyCodeAndShift(ByVal iKeyCode As Short, ByVal iShift As Short, ByRef sUSKBChar As String, ByRef iUSKBKeyCode As Short, ByRef iUSKBShift As Short)
        'This function will return the USKB keycode and shift that SHOULD be in the MarMode table for this keycode to work
        'When ActiveKB is English(US) then this function should ALWAYS retrun the value passes back to it.
        Try
            Dim ntsKeyData As KeyData
            ' An unknown key makes Item return Nothing, so reading its fields throws and the Catch
            ' returns -1, -1 and ""; the same happens before Init or after ShutDown, when the
            ' table is Nothing.
            ntsKeyData = m_KeyCollection.Item(MakeKey(iKeyCode, iShift))
            iUSKBKeyCode = ntsKeyData.USKBKeyCode
            iUSKBShift = ntsKeyData.USKBShift
            sUSKBChar = ntsKeyData.sChar
        Catch
            iUSKBKeyCode = -1
            iUSKBShift = -1
            sUSKBChar = ""
        End Try
    End Sub

    Public Function USKBKeyCode(ByVal iKeyCode As Short, ByVal iShift As Short) As Short
        'This function will return the USKB keycode that SHOULD be in the MarMode table for this keycode to work
        'When ActiveKB is English(US) then this function should ALWAYS retrun the value passes back to it.

        Dim ntsKeyData As KeyData = Nothing

        Try
            ' Item gives Nothing for an unknown key, and a missing table throws into the empty
            ' Catch; both leave ntsKeyData Nothing and the result -1.
            ntsKeyData = m_KeyCollection.Item(MakeKey(iKeyCode, iShift))
        Catch
        End Try

        If Not ntsKeyData Is Nothing Then
            Return ntsKeyData.USKBKeyCode
        Else
            Return -1
        End If
    End Function

    Public Function USKBShift(ByVal iKeyCode As Short, ByVal iShift As Short) As Short
        'This function will return the USKB keycode and shift that SHOULD be in the MarMode table for this keycode to work
        'When ActiveKB is English(US) then this function should ALWAYS retrun the value passes back to it.

        Dim ntsKeyData As KeyData = Nothing

        Try
            ' Same lookup as USKBKeyCode, returning the US shift flag or -1.
            ntsKeyData = m_KeyCollection.Item(MakeKey(iKeyCode, iShift))
        Catch
        End Try

        If Not ntsKeyData Is Nothing Then
            Return ntsKeyData.USKBShift
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Learns an extra key for a seeded character: when the active layout reports iAscii at KeyCode
    ''' and Shift but the table holds that character under another key, the found entry is also
    ''' stored under the new key. Any failure ends the call silently.
    ''' </summary>
    Public Sub CheckKeyDataExistence(ByVal iAscii As Short, ByVal KeyCode As Short, ByVal Shift As Short)
        Dim ntsKeyData As KeyData = Nothing
        Dim sChar As String = ""
        Dim blDifferent As Boolean = False

        Try
            If m_bActiveKBIsEnglishUS Then Exit Sub
            ' Only shift states 0, 1 and 6 are learned; in VkKeyScan's encoding 6 is Ctrl+Alt.
            If Shift <> 0 AndAlso Shift <> 1 AndAlso Shift <> 6 Then Exit Sub
            sChar = Chr(iAscii)
            ' Hashtable.Item gives Nothing for a character LoadVKKeyCodeCollection did not seed,
            ' so only seeded characters are learned.
            If CStr(m_CharCollection.Item(sChar)) Is Nothing Then Exit Sub

            Try
                ' If the key already maps to this character there is nothing to learn; an unknown
                ' key leaves ntsKeyData Nothing, the Equals throws into the inner Catch, and the
                ' scan below still runs.
                ntsKeyData = m_KeyCollection.Item(MakeKey(KeyCode, Shift))
                If ntsKeyData.sChar.Equals(sChar) Then
                    Exit Sub
                End If
            Catch
            End Try

            ' Stops at the first entry for sChar stored under a different key, and ntsKeyData then
            ' still holds that entry; with no such entry, or an empty table, blDifferent stays
            ' False.
            For Each ntsKeyData In m_KeyCollection.Values
                If ntsKeyData.sChar.Equals(sChar) Then
                    blDifferent = Not ntsKeyData.Key.Equals(MakeKey(KeyCode, Shift))
                    If blDifferent Then Exit For
                End If
            Next
            If Not blDifferent Then Exit Sub
            ' A key already taken by another character is left as it is.
            If m_KeyCollection.ContainsKey(MakeKey(KeyCode, Shift)) Then Exit Sub

            ' KeyData is a class, so this changes the stored object itself: the entry under its
            ' old key also shows the new KeyCode, Shift and Key.
            ntsKeyData.KeyCode = KeyCode
            ntsKeyData.Shift = Shift
            ntsKeyData.Key = MakeKey(KeyCode, Shift)
            m_KeyCollection.Add(ntsKeyData.Key, (ntsKeyData))

        Catch
        End Try
    End Sub

    Private Function ActiveKbLayoutName() As String
        Dim sKLID As String

        ' Buffer the API writes the layout id into; only the text before the first Chr(0),
        ' trimmed, is compared with S_ENGLISH_US_KB_LAYOUT_NAME.
        sKLID = Space(256)
        Try
            m_bActiveKBIsEnglishUS = False
            Call GetKeyboardLayoutName(sKLID)
            If Trim(sKLID.Split(Chr(0))(0)) = S_ENGLISH_US_KB_LAYOUT_NAME Then
                m_bActiveKBIsEnglishUS = True
            End If
        Catch
        End Try

        Return sKLID
    End Function

    Public Sub RebuildCollectionIfKbLayoutChanged()
        ' Must follow Init, since before it m_sActiveKBLayoutName is Nothing and Equals throws;
        ' each call also refreshes m_bActiveKBIsEnglishUS even when no rebuild happens.
        If m_sActiveKBLayoutName.Equals(ActiveKbLayoutName()) = False Then Init()
    End Sub

End Class

'this class will be the data stored in the collection
Friend Class KeyData
    ''' <summary>
    ''' Key holds the MakeKey string; KeyCode and Shift are the active layout's values, USKBKeyCode
    ''' and USKBShift the US layout's, and sChar the character.
    ''' </summary>
    Private m_strKey As String
    Private m_shtKeyCode As Short
    Private m_shtShift As Short
    Private m_shtUSKBKeyCode As Short
    Private m_shtUSKBShift As Short
    Private m_strsChar As String

    Public Property Key() As String
        Get
            Return m_strKey
        End Get
        Set(ByVal Value As String)
            m_strKey = Value
        End Set
    End Property

    Public Property KeyCode() As Short
        Get
            Return m_shtKeyCode
        End Get
        Set(ByVal Value As Short)
            m_shtKeyCode = Value
        End Set
    End Property

    Public Property Shift() As Short
        Get
            Return m_shtShift
        End Get
        Set(ByVal Value As Short)
            m_shtShift = Value
        End Set
    End Property

    Public Property USKBKeyCode() As Short
        Get
            Return m_shtUSKBKeyCode
        End Get
        Set(ByVal Value As Short)
            m_shtUSKBKeyCode = Value
        End Set
    End Property

    Public Property USKBShift() As Short
        Get
            Return m_shtUSKBShift
        End Get
        Set(ByVal Value As Short)
            m_shtUSKBShift = Value
        End Set
    End Property

    Public Property sChar() As String
        Get
            Return m_strsChar
        End Get
        Set(ByVal Value As String)
            m_strsChar = Value
        End Set
    End Property

End Class

End Namespace
