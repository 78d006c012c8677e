' Translates a keystroke reported on the active keyboard layout back to where the same character
' sits on a US English layout. Init reads the layout name, then LoadVKKeyCodeCollection feeds a
' fixed list of punctuation, digits, Enter and space through AddItem. AddItem asks VkKeyScan for
' each character's virtual-key code and shift state on the current layout, and stores a KeyData
' under a string key built by MakeKey. The getters look entries up by that same key and return -1
' when nothing matches. CheckKeyDataExistence moves an entry when an observed keystroke disagrees
' with VkKeyScan, and RebuildCollectionIfKbLayoutChanged reruns Init after a layout switch.
Imports System.Runtime.InteropServices

Namespace KeyboardHook
Friend Class KeyMapCollection

	Private Declare Function VkKeyScan Lib "user32" Alias "VkKeyScanA" (ByVal iChar As Integer) As Short
	Private Declare Function GetKeyboardLayoutName Lib "user32" Alias "GetKeyboardLayoutNameA" (ByVal pwszKLID As String) As Long
	''' <summary>
	''' Raw buffer returned by ActiveKbLayoutName, padding included;
	''' RebuildCollectionIfKbLayoutChanged compares against this exact string.
	''' </summary>
	Private m_sActiveKBLayoutName As String
	''' <summary>
	''' Set only as a side effect of ActiveKbLayoutName; while True, CheckKeyDataExistence does
	''' nothing.
	''' </summary>
	Private m_bActiveKBIsEnglishUS As Boolean
	Private Const S_ENGLISH_US_KB_LAYOUT_NAME As String = "00000409"

	''' <summary>
	''' Maps MakeKey strings for the active layout to KeyData objects.
	''' </summary>
	Private m_KeyCollection As Hashtable
	''' <summary>
	''' Holds each loaded character keyed by itself; used only to ask whether a character is one
	''' this class tracks.
	''' </summary>
	Private m_CharCollection As Hashtable
	'' ============================================================================================
	Public Sub Init()
		' Reading the layout first also refreshes m_bActiveKBIsEnglishUS before any table is
		' filled.
		m_sActiveKBLayoutName = ActiveKbLayoutName()
		m_KeyCollection = New Hashtable
		m_CharCollection = New Hashtable
		LoadVKKeyCodeCollection()
	End Sub

	Public Sub ShutDown()
		m_KeyCollection = Nothing
		m_CharCollection = Nothing
	End Sub

	Private Sub LoadVKKeyCodeCollection()

		' Each row is a character plus its US-layout virtual-key code and shift flag (0 unshifted,
		' 1 Shift). The active layout's own code is looked up per character in AddItem, so these
		' US numbers are what the getters hand back.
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
		LoadVKKeyCodeCollection_AddItem(" ", 32, 0)
	End Sub

	''' <summary>
	''' Clears the high byte by XOR-ing it away, leaving the virtual-key code: 445 (&amp;H1BD) gives
	''' 189 (&amp;HBD).
	''' </summary>
	Private Function LoByte(ByVal Value As Short) As Short
		Try
			Return (Value Xor (Value And &HFF00))
		Catch
			Throw
		End Try
	End Function

	''' <summary>
	''' Masks off the high byte and divides it down, giving VkKeyScan's shift state: 445 gives 1.
	''' </summary>
	Private Function HiByte(ByVal Value As Short) As Short
		Try
			Return ((Value And &HFF00) \ 256)
		Catch
			Throw
		End Try
	End Function

	''' <summary>
	''' VkKeyScan is called with the character's Asc code for the active layout, and MakeKey of its
	''' result becomes the table key. If that key is already present, Add throws and the Catch drops
	''' the character from both tables, since the second Add is never reached.
	''' </summary>
	Private Sub LoadVKKeyCodeCollection_AddItem(ByVal sChar As String, ByVal iUSKBKeyValue As Short, ByVal iUSKBShiftValue As Short)

		Try
			Dim KD As New KeyData
			With KD
				.sChar = sChar
				.USKBKeyCode = iUSKBKeyValue
				.USKBShift = iUSKBShiftValue
				.KeyCode = LoByte(VkKeyScan(Asc(sChar)))
				.Shift = HiByte(VkKeyScan(Asc(sChar)))
				.Key = MakeKey(.KeyCode, .Shift)
			End With
			m_KeyCollection.Add(KD.Key, KD)
			m_CharCollection.Add(sChar, sChar)
		Catch
		End Try

	End Sub

	''' <summary>
	''' Packs the pair the way VkKeyScan does, code in the low byte and shift above it, as a decimal
	''' string: code 189 with shift 1 gives "445".
	''' </summary>
	Private Function MakeKey(ByVal iKeyCode As Short, ByVal iShift As Short) As String
		MakeKey = (iKeyCode + iShift * 256).ToString
	End Function
	'' --------------------------------------------------------------------------------------------
	''	GETTER
	'' ============================================================================================
	Public Sub USKBCharKeyCodeAndShift(ByVal iKeyCode As Short, ByVal iShift As Short, _
									   ByRef sUSKBChar As String, ByRef iUSKBKeyCode As Short, ByRef iUSKBShift As Short)

		Try
			' Hashtable.Item returns Nothing for an unknown key, so reading KD's members throws
			' and the Catch reports -1, -1 and an empty string.
			Dim KD As KeyData = m_KeyCollection.Item(MakeKey(iKeyCode, iShift))
			iUSKBKeyCode = KD.USKBKeyCode
			iUSKBShift = KD.USKBShift
			sUSKBChar = KD.sChar
		Catch
			iUSKBKeyCode = -1
			iUSKBShift = -1
			sUSKBChar = ""
		End Try

	End Sub

	Public Function USKBKeyCode(ByVal iKeyCode As Short, ByVal iShift As Short) As Short

		Dim KD As KeyData = Nothing
		Try
			KD = CType(m_KeyCollection.Item(MakeKey(iKeyCode, iShift)), KeyData)
		Catch
		End Try

		' A missing key leaves KD as Nothing, which maps to -1; USKBShift below follows the same
		' pattern.
		If KD IsNot Nothing Then
			Return KD.USKBKeyCode
		Else
			Return -1
		End If
	End Function

	Public Function USKBShift(ByVal iKeyCode As Short, ByVal iShift As Short) As Short

		Dim KD As KeyData = Nothing
		Try
			KD = CType(m_KeyCollection.Item(MakeKey(iKeyCode, iShift)), KeyData)
		Catch
		End Try

		If KD IsNot Nothing Then
			Return KD.USKBShift
		Else
			Return -1
		End If
	End Function
	'' --------------------------------------------------------------------------------------------
	''	 Function    : CheckKeyDataExistence
	'' --------------------------------------------------------------------------------------------
	Public Sub CheckKeyDataExistence(ByVal iAscii As Short, ByVal KeyCode As Short, ByVal Shift As Short)

		Dim _KD As KeyData = Nothing
		Dim sChar As String = ""
		Dim KeyIsDifferent As Boolean = False

		Try
			' Corrections apply only to non-US layouts; the flag comes from the last
			' ActiveKbLayoutName call.
			If m_bActiveKBIsEnglishUS Then Exit Sub
			' Only unmodified, Shift (1) and Ctrl+Alt (6) keystrokes are considered, following
			' VkKeyScan's shift bits where 2 is Ctrl and 4 is Alt.
			If ((Shift <> 0) AndAlso (Shift <> 1) AndAlso (Shift <> 6)) Then Exit Sub

			sChar = Chr(iAscii)

			' Characters outside the loaded list are ignored, because Hashtable.Item gives Nothing
			' for them.
			If CStr(m_CharCollection.Item(sChar)) Is Nothing Then Exit Sub

			Try
				' If the observed key already maps to this character, the table is right. A
				' missing entry makes _KD Nothing, so the member access throws and the search
				' below runs.
				_KD = CType(m_KeyCollection.Item(MakeKey(KeyCode, Shift)), KeyData)
				If _KD.sChar.Equals(sChar) Then Exit Sub
			Catch
			End Try

			' Finds the entry holding this character and checks whether it sits under a different
			' key than the one just observed.
			For Each _KD In m_KeyCollection.Values
				If _KD.sChar.Equals(sChar) Then
					KeyIsDifferent = Not _KD.Key.Equals(MakeKey(KeyCode, Shift))
					If KeyIsDifferent Then Exit For
				End If
			Next

			' The same KeyData object is stored under the observed key, so later lookups with that
			' code and shift return its US values. Its old key still points at the same, now
			' updated, object.
			If KeyIsDifferent Then
				_KD.KeyCode = KeyCode
				_KD.Shift = Shift
				_KD.Key = MakeKey(KeyCode, Shift)
				m_KeyCollection.Item(_KD.Key) = _KD
			End If
		Catch
		End Try


	End Sub
	'' --------------------------------------------------------------------------------------------
	''	 Function    : ActiveKbLayoutName
	'' --------------------------------------------------------------------------------------------
	Private Function ActiveKbLayoutName() As String

		' 256-space buffer for the API to fill. The layout identifier comes back null-terminated,
		' so Trim and TrimEnd of Chr(0) are needed before comparing it with "00000409".
		Dim kbn As String = Space(256)

		Try
			m_bActiveKBIsEnglishUS = False
			Call GetKeyboardLayoutName(kbn)
			If Trim(kbn).TrimEnd(Chr(0)) = S_ENGLISH_US_KB_LAYOUT_NAME Then
				m_bActiveKBIsEnglishUS = True
			End If
		Catch
		End Try
		' Returns the untrimmed buffer even when the call failed; callers only compare it with an
		' earlier result of this same function.
		ActiveKbLayoutName = kbn


	End Function
	'' --------------------------------------------------------------------------------------------
	''	 Function    : RebuildCollectionIfKbLayoutChanged
	'' --------------------------------------------------------------------------------------------
	Public Sub RebuildCollectionIfKbLayoutChanged()
		' Init must have run first, since m_sActiveKBLayoutName is Nothing until then. Calling
		' ActiveKbLayoutName here also refreshes m_bActiveKBIsEnglishUS even when nothing changed.
		If Not m_sActiveKBLayoutName.Equals(ActiveKbLayoutName()) Then
			Init()
		End If
	End Sub

End Class

''' <summary>
''' Holds one tracked character with its key on the active layout (KeyCode, Shift and the combined
''' Key string) and on the US layout (USKBKeyCode, USKBShift).
''' </summary>
Friend Class KeyData

	Private m_strKey As String
	Private m_shtKeyCode As Short
	Private m_shtShift As Short
	Private m_shtUSKBKeyCode As Short
	Private m_shtUSKBShift As Short
	Private m_strsChar As String

	''' <summary>
	''' Not computed from KeyCode and Shift; callers set it with MakeKey and must keep the three in
	''' step.
	''' </summary>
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
