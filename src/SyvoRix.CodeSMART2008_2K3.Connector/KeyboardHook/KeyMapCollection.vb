Option Strict On
Imports System.Collections
Imports System.Type

'Manages a collection of 'KeyData' objects representing
'the key codes for America-English Keyboard Layout,
'and the key codes for other keyboards layouts, if
'different.

'Also provides methods for translating a pair of base key-codes
'(delivered by VBA/IDE KeyDown and KeyUp events) into a pair
'corresponding to United States Keyboard Layout, taking Shift, CapsLock,
'Ctrl and Alt state into account.

'CAPSLOCK NOTE: In English/United States the  CapsLock key toggles
'the interpretation of only the 26 letters of the alphabet: For the
'alphabet letter keys, Capslock has the same effect as if 'Shift' was
'pressed; whereas CapsLock has no effect for other (non-alphabet) keys.

'But, we would like to remain compatible with other languages and not
'unique to the United States and/or the English language, so the method
'used here maps the alphabet keys to their US equivalents
'along with other printable keys mapped from their own language.
'(The toggle state of Caps Lock is maintained by the Windows API, so we
'do not need to track that state here.)


Namespace KeyboardHook

    ''' <summary>
    ''' Lookup tables are Nothing until Init runs and again after ShutDown. Lookups made then return
    ''' -1 or "" instead of failing.
    ''' </summary>
    Friend Class KeyMapCollection

        Private m_sActiveKBLayoutName As String
        Private m_bActiveKBIsEnglishUS As Boolean

        Private Const S_ENGLISH_US_KB_LAYOUT_NAME As String = "00000409" ' "English (United States) Additional Keys

        ''' <summary>
        ''' Keys are MakeKey strings built from the active layout's code and shift, not the US ones.
        ''' </summary>
        Private m_KeyCollection As Hashtable 'Keys are the 'KeyCode'set to VBA/IDE AND 'Shift' values for 'USKBKeyCode' and 'USKBShift'
        Private m_CharCollection As Hashtable 'Translates Ascii values into printable characters.

        Private Declare Function VkKeyScan Lib "user32" Alias "VkKeyScanA" (ByVal iChar As Integer) As Short
        Private Declare Function GetKeyboardState Lib "user32" (ByVal aKeyState As Byte) As Long
        Private Declare Function ToAscii Lib "user32" (ByVal uVirtKey As Integer, ByVal uScanCode As Integer, ByVal aKeyState As Byte, ByVal lpwTransKey As Integer, ByVal fuState As Integer) As Integer
        Private Declare Function GetKeyboardLayoutName Lib "user32" Alias "GetKeyboardLayoutNameA" (ByVal pwszKLID As String) As Long
        Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Init replaces both tables, so entries re-keyed by CheckKeyDataExistence are lost.
        ''' Calling ActiveKbLayoutName also refreshes m_bActiveKBIsEnglishUS.
        ''' </summary>
        Public Sub Init()
            m_sActiveKBLayoutName = ActiveKbLayoutName() 'Public String
            m_KeyCollection = New Hashtable
            m_CharCollection = New Hashtable
            LoadVKKeyCodeCollection()
        End Sub

        Public Sub ShutDown()
            m_KeyCollection = Nothing
            m_CharCollection = Nothing
        End Sub

        ''' <summary>
        ''' Each call passes the US virtual key and US shift (0 or 1) for a character, e.g. "~" is
        ''' 192 with shift 1, the same key as "`". When two characters land on one local key, the
        ''' earlier call keeps it.
        ''' </summary>
        Private Sub LoadVKKeyCodeCollection()
            'This call adds one item to the collection, matching the properties
            'needed, namely calculating the VK codes for the current
            'keyboard layout.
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
            LoadVKKeyCodeCollection_AddItem("""", 222, 1)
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
            LoadVKKeyCodeCollection_AddItem(vbCr, 13, 0)
            LoadVKKeyCodeCollection_AddItem(" ", 32, 0) 'Space must be an asc char
        End Sub

        Private Function LoByte(ByVal Value As Short) As Short
            Try
                ' Clears the high byte, e.g. 442 (&H1BA) gives 186 (&HBA).
                LoByte = CShort(Value Xor (Value And &HFF00))
            Catch
                Throw
            End Try
        End Function

        Private Function HiByte(ByVal Value As Short) As Short
            Try
                ' Keeps the high byte, which holds VkKeyScan's shift state, e.g. 442 gives 1.
                HiByte = CShort((Value And &HFF00) \ &H100)
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The US values come from the caller, while KeyCode and Shift come from VkKeyScan on the
        ''' active layout. Any failure, such as a conversion error or a duplicate key, drops this
        ''' character silently.
        ''' </summary>
        Private Sub LoadVKKeyCodeCollection_AddItem(ByVal sChar As String, ByVal iUSKBKeyValue As Short, ByVal iUSKBShiftValue As Short)
            'sChar is the lower and uppercase character associated with a key code and shift.
            Try
                Dim TempKeyData As New KeyData

                With TempKeyData
                    .sChar = sChar
                    .USKBKeyCode = iUSKBKeyValue
                    .USKBShift = iUSKBShiftValue 'This value used Only on creation (from Keyboard_Loookup, NOT windows API calls).
                    .KeyCode = LoByte(VkKeyScan(Asc(sChar)))
                    .Shift = HiByte(VkKeyScan(Asc(sChar)))
                    .Key = MakeKey(.KeyCode, .Shift)
                End With

                ' Hashtable.Add throws on an existing key. That happens before the character table
                ' add, so a dropped character is missing from both tables.
                m_KeyCollection.Add(TempKeyData.Key, TempKeyData)

                m_CharCollection.Add(sChar, sChar)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' For example, KeyCode 186 with Shift 1 gives "442". Pairs stay distinct only while
        ''' KeyCode is below 256.
        ''' </summary>
        Private Function MakeKey(ByVal iKeyCode As Short, ByVal iShift As Short) As String
            MakeKey = (iKeyCode + iShift * 256).ToString
        End Function

        Public Sub USKBCharKeyCodeAndShift(ByVal iKeyCode As Short, ByVal iShift As Short, ByRef sUSKBChar As String, ByRef iUSKBKeyCode As Short, ByRef iUSKBShift As Short)
            Try
                ' A missing key yields Nothing, so the property read throws and the Catch returns
                ' -1, -1 and "".
                Dim TempKeyData As KeyData = CType(m_KeyCollection(MakeKey(iKeyCode, iShift)), KeyData)
                iUSKBKeyCode = TempKeyData.USKBKeyCode
                iUSKBShift = TempKeyData.USKBShift
                sUSKBChar = TempKeyData.sChar
            Catch
                iUSKBKeyCode = -1
                iUSKBShift = -1
                sUSKBChar = ""
            End Try
        End Sub

        Public Function USKBKeyCode(ByVal iKeyCode As Short, ByVal iShift As Short) As Short
            Dim TempKeyData As KeyData
            Try
                TempKeyData = CType(m_KeyCollection(MakeKey(iKeyCode, iShift)), KeyData)
            Catch

            End Try
            ' -1 means no entry for this code and shift on the active layout.
            If Not TempKeyData Is Nothing Then
                Return TempKeyData.USKBKeyCode
            End If
            Return -1
        End Function

        Public Function USKBShift(ByVal iKeyCode As Short, ByVal iShift As Short) As Short
            Dim TempKeyData As KeyData
            Try
                TempKeyData = CType(m_KeyCollection(MakeKey(iKeyCode, iShift)), KeyData)
            Catch

            End Try
            If Not TempKeyData Is Nothing Then
                Return TempKeyData.USKBShift
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Only entries for characters loaded at Init are touched, and never on the US layout. When
        ''' the character is filed under a different key, that entry is re-keyed to KeyCode and
        ''' Shift.
        ''' </summary>
        Public Sub CheckKeyDataExistence(ByVal iAscii As Short, ByVal KeyCode As Short, ByVal Shift As Short)
            Dim oKeyData As KeyData
            Dim bAddit As Boolean = False
            Try

                ' This flag is set as a side effect of ActiveKbLayoutName.
                If Me.m_bActiveKBIsEnglishUS Then Exit Sub

                'Look for Key Data entry for Ascii/KeyCode/Shift when KB Mapping is disabled.
                If Shift <> 0 AndAlso Shift <> 1 AndAlso Shift <> 6 Then Exit Sub 'Not available, but possible, here.
                'with Caps Lock toggle off is simple.
                '(In this module Shift = 1 implies Shift or Caps Lock each) 
                Dim sChar As String = Chr(iAscii)
                If m_CharCollection(sChar) Is Nothing Then Exit Sub

                'With Caps BC probably not
                Try
                    ' A missing key makes oKeyData Nothing, so sChar throws and the search below runs.
                    oKeyData = CType(m_KeyCollection(MakeKey(KeyCode, Shift)), KeyData)
                    If oKeyData.sChar.Equals(sChar) Then
                        Exit Sub 'Yes, we're done.
                    End If
                Catch
                End Try

                'It wasn't with the current KB Code/Shift.  Ok time to look for it, how many Key Data enties could there be with Ascii?
                'Note that this entry might be worth adding if the Ascii char is NOT on the current KB Layout.
                'With Caps BC probably not

                'Is the Ascii char we want on the current keyboard layout?
                For Each oKeyData In m_KeyCollection.Values()
                    ' The first entry with this character under a different key ends the search.
                    ' oKeyData keeps that entry after the jump.
                    If oKeyData.sChar.Equals(sChar) Then
                        'Well, we have it, let's see if its not because of something specific (and plausible) to the language.
                        'Maybe we just haven't found what we want, but found something else with iAscii in it???
                        bAddit = Not oKeyData.Key.Equals(MakeKey(KeyCode, Shift))
                        If bAddit Then
                            GoTo AddIt
                        End If
                    End If
                Next
AddIt:
                If Not bAddit Then
                    Exit Sub 'No need to add the entry, or fiddle with what is already there.
                End If
                If m_KeyCollection.ContainsKey(MakeKey(KeyCode, Shift)) Then Exit Sub
                'When we get here we have a current KeyData object that has the same sChar as iAscii, but not
                'the same key.  This didn't initially seem to be a problem with additional mapped characters
                'like '{', '}' ,':' and '|', but now it seems correcting the KeyData entry in such cases results
                'in cross pollination of entries, and not only does S/R + shift + ctrl + alt subroutine triggers
                'no longer work with '{', only '?' remains, and the characters that had cross polinated with it.

                '(Before, ALL incommensuable chars would work for rename, but ':', '|' and '}' have become bogus
                'characters now. I haven't figured out why the changes to the associated KeyCode in the KeyData
                'objects causes that.)

                'With Caps BC: Doesn't exist.

                oKeyData.KeyCode = KeyCode
                oKeyData.Shift = Shift
                oKeyData.Key = MakeKey(KeyCode, Shift)
                ' The same KeyData object stays under its old key too, so both keys resolve to it
                ' with the new codes.
                m_KeyCollection.Add(oKeyData.Key, oKeyData)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Always resets the US flag first, so it is False whenever the API call throws. The padded
        ''' buffer is trimmed before comparing with the US layout name.
        ''' </summary>
        Private Function ActiveKbLayoutName() As String
            Dim sKBLayoutName As String = Space(256) '256 = admin docs specs
            Try
                m_bActiveKBIsEnglishUS = False
                GetKeyboardLayoutName(sKBLayoutName)
                If StrComp(Trim(Split(sKBLayoutName, vbNullChar)(0)), S_ENGLISH_US_KB_LAYOUT_NAME) = 0 Then
                    m_bActiveKBIsEnglishUS = True
                End If
            Catch
            End Try
            Return sKBLayoutName
        End Function

        Public Sub RebuildCollectionIfKbLayoutChanged()
            'Rebuild collection if necessary.
            'ActiveKbLayoutName changed.
            If Not m_sActiveKBLayoutName.Equals(ActiveKbLayoutName) Then
                Init()
            End If
        End Sub
    End Class

End Namespace
