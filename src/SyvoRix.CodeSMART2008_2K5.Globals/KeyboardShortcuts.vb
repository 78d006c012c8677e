Option Explicit On
Option Strict On

''' <summary>
''' The keyboard shortcuts of the add-in's commands, as the connector's command bars show them next to
''' each command. A shortcut is stored under HKCU "Keyboard Shortcuts\S&lt;n&gt;" as the key code plus
''' the modifiers times 256 (Shift = 1, Ctrl = 2, Alt = 4); a missing value falls back to its default.
''' </summary>
Public Class KeyboardShortcuts

    Private Const KB_SHIFT_MASK As Integer = &H1
    Private Const KB_CTRL_MASK As Integer = &H2
    Private Const KB_ALT_MASK As Integer = &H4

    ''' <summary>
    ''' Each value is the index into m_Shortcuts and the number of its "S" setting.
    ''' </summary>
    Public Enum CommandsWithShortcuts
        CodeExplorer = 1
        m_eExtFind
        OpenLastFindAndReplace
        csConn_CodeLibrary
        AddNewProperty
        AddNewMethod
        EncloseSelectionInDefaultTryCatch
        EncloseSelectionInSpecificTryCatch
        SelectInCodeExplorer
        EncloseEachLineInDefaultTryCatch
        EncloseEachLineInSpecificTryCatch
        m_eFindLoc
        CbrCopyMemoryBuffer0
        CbrCopyMemoryBuffer1
        CbrCopyMemoryBuffer2
        CbrCopyMemoryBuffer3
        CbrCopyMemoryBuffer4
        CbrCopyMemoryBuffer5
        CbrCopyMemoryBuffer6
        CbrCopyMemoryBuffer7
        CbrCopyMemoryBuffer8
        CbrCopyMemoryBuffer9
        CbrPasteMemoryBuffer0
        CbrPasteMemoryBuffer1
        CbrPasteMemoryBuffer2
        CbrPasteMemoryBuffer3
        CbrPasteMemoryBuffer4
        CbrPasteMemoryBuffer5
        CbrPasteMemoryBuffer6
        CbrPasteMemoryBuffer7
        CbrPasteMemoryBuffer8
        CbrPasteMemoryBuffer9
    End Enum

    ' Defaults of S1 to S12: Ctrl+Q, Ctrl+Shift+F, Ctrl+U, Ctrl+Shift+Space, Ctrl+Shift+P, Ctrl+Shift+M, Ctrl+F11,
    ' Shift+F11, Ctrl+Alt+M, Ctrl+F12, Shift+F12, Ctrl+Shift+G; the copy buffers are Ctrl+Shift+0 to 9, the paste
    ' buffers Ctrl+0 to 9.
    Private Shared ReadOnly s_Defaults As Integer() = {0, &H251, &H346, &H255, &H320, &H350, &H34D, &H27A, &H17A, &H64D, &H27B, &H17B, &H347}

    Private m_Shortcuts(CommandsWithShortcuts.CbrPasteMemoryBuffer9) As Integer
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings

    Public Sub New(ByVal oAppSettings_HKCU As CyvaTor.CAppSettings)
        m_oAppSettings_HKCU = oAppSettings_HKCU
    End Sub

    Public Sub LoadShortcuts()
        For i As Integer = 1 To m_Shortcuts.Length - 1
            Dim iDefault As Integer
            If i < s_Defaults.Length Then
                iDefault = s_Defaults(i)
            ElseIf i <= CommandsWithShortcuts.CbrCopyMemoryBuffer9 Then
                iDefault = &H30 + i - CommandsWithShortcuts.CbrCopyMemoryBuffer0 + &H300
            Else
                iDefault = &H30 + i - CommandsWithShortcuts.CbrPasteMemoryBuffer0 + &H200
            End If
            Dim vDefault As Object = iDefault
            m_Shortcuts(i) = CInt(m_oAppSettings_HKCU.GetSetting("Keyboard Shortcuts", "S" & i, vDefault))
        Next
    End Sub

    ''' <summary>
    ''' The shortcut as the menus show it ("Ctrl+Shift+F"), or "" when the command has none.
    ''' </summary>
    Public Function GetShortcutString(ByVal Command As CommandsWithShortcuts) As String
        If Command < 1 OrElse Command >= m_Shortcuts.Length OrElse m_Shortcuts(Command) <= 0 Then Return ""
        Dim iKeyCode As Integer = m_Shortcuts(Command) Mod &H100
        Dim iModifiers As Integer = m_Shortcuts(Command) \ &H100
        Dim sResult As String = ""
        If (iModifiers And KB_CTRL_MASK) = KB_CTRL_MASK Then sResult = "Ctrl+"
        If (iModifiers And KB_SHIFT_MASK) = KB_SHIFT_MASK Then sResult &= "Shift+"
        If (iModifiers And KB_ALT_MASK) = KB_ALT_MASK Then sResult &= "Alt+"
        If iKeyCode = 32 Then
            Return sResult & "Space"
        ElseIf (iKeyCode >= 48 AndAlso iKeyCode <= 57) OrElse (iKeyCode >= 65 AndAlso iKeyCode <= 90) Then
            Return sResult & Chr(iKeyCode)
        ElseIf iKeyCode >= &H70 AndAlso iKeyCode <= &H7B Then
            Return sResult & "F" & CStr(iKeyCode - &H6F)
        End If
        Return ""
    End Function

End Class
