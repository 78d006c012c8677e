' Holds one character-to-key entry for KeyMapCollection. It pairs the key and shift that produce a
' character on the active layout with the key and shift for that character on the US layout. The
' class has no logic, and KeyMapCollection sets all of its fields.
Namespace KeyboardHook

    Friend Class KeyData
        ''' <summary>
        ''' Hashtable key built as KeyCode + Shift * 256. For example, KeyCode 49 with Shift 1 gives
        ''' "305".
        ''' </summary>
        Private m_strKey As String
        Private m_shtKeyCode As Short
        Private m_shtShift As Short
        ''' <summary>
        ''' US layout key and shift for sChar, taken from the fixed table. Shift is 0 or 1 there,
        ''' and these values are never changed afterwards.
        ''' </summary>
        Private m_shtUSKBKeyCode As Short
        Private m_shtUSKBShift As Short
        ''' <summary>
        ''' The character itself, also the key under which it sits in the character table.
        ''' </summary>
        Private m_strsChar As String

        Public Sub New()
            MyBase.New()
        End Sub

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
