' Connects a keyboard hook object from CyvaTor to an EnvKeyboardEvents object and adds helpers
' that classify keys and name a document's language. InstallKeyboardHook replaces any existing
' pair of objects. After that, KeyDownEx and KeyUpEx forward each non-modifier key, with its
' modifier mask, to g_oEnvKeyboardEvents until RemoveKeyboardHook shuts it down. KeyAnalyzer tests
' a virtual-key code against a mask built from the KB_ constants.
Namespace KeyboardHook
Module KeyboardHook
    ''' <summary>
    ''' The masks combine as bits; for example, Ctrl+Shift is 3 and Alt+Shift is 5.
    ''' </summary>
    Public Const KB_SHIFT_MASK As Integer = &H1
    Public Const KB_CTRL_MASK As Integer = &H2
    Public Const KB_ALT_MASK As Integer = &H4
    Public WithEvents oKeyboardEvents As CyvaTor.CKeyboardEvents
    ''' <summary>
    ''' These are the Windows virtual-key codes for Shift, Ctrl and Alt.
    ''' </summary>
    Private Const VK_SHIFT As Integer = &H10
    Private Const VK_CONTROL As Integer = &H11
    Private Const VK_MENU As Integer = &H12
    Public g_oEnvKeyboardEvents As EnvKeyboardEvents
    Public Sub InstallKeyboardHook()
        ' The old hook object is released and the old EnvKeyboardEvents is shut down before new
        ' ones are made, so repeated installs leave only one forwarding pair.
        If oKeyboardEvents IsNot Nothing Then oKeyboardEvents = Nothing
        If g_oEnvKeyboardEvents IsNot Nothing Then g_oEnvKeyboardEvents.Shutdown()
        g_oEnvKeyboardEvents = New EnvKeyboardEvents
        oKeyboardEvents = New CyvaTor.CKeyboardEventsClass
    End Sub
    Public Sub RemoveKeyboardHook()
        oKeyboardEvents = Nothing
        If g_oEnvKeyboardEvents IsNot Nothing Then g_oEnvKeyboardEvents.Shutdown() : g_oEnvKeyboardEvents = Nothing
    End Sub
    Public Sub oKeyboardEvents_KeyDownEx(ByRef KeyCode As Short, ByRef Shift As Short) Handles oKeyboardEvents.KeyDownEx
        Try
            ' A press of a modifier key alone is dropped. Ctrl+S arrives as the S code with mask 2
            ' and is forwarded.
            If (KeyCode = VK_CONTROL Or KeyCode = VK_SHIFT Or KeyCode = VK_MENU) Then Exit Sub
            g_oEnvKeyboardEvents.OnKeyDown(KeyCode, Shift)
        Catch er As Utility.SyvoRixException
            ' SyvoRixException goes back to the caller unchanged. Any other exception is reported
            ' and swallowed, including a null reference after RemoveKeyboardHook.
            Throw
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.KeyboardHook.KeyboardHook.oKeyboardEvents_KeyDownEx (System.Int16, System.Int16)", ex)
        End Try
    End Sub
    Public Sub oKeyboardEvents_KeyUpEx(ByRef KeyCode As Short, ByRef Shift As Short) Handles oKeyboardEvents.KeyUpEx
        Try
            If (KeyCode = VK_CONTROL Or KeyCode = VK_SHIFT Or KeyCode = VK_MENU) Then Exit Sub
            g_oEnvKeyboardEvents.OnKeyUp(KeyCode, Shift)
        Catch er As Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.KeyboardHook.KeyboardHook.oKeyboardEvents_KeyUpEx (System.Int16, System.Int16)", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Matches the language name without regard to case and maps VB, C# and C++ to the GUID strings
    ''' listed below. Any other language falls back to the file extension.
    ''' </summary>
    Public Function DocumentLanguage(ByVal tdX As EnvDTE.TextDocument, Optional ByVal ExceptForCPP As Boolean = False) As String
        'returns  {B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}: vb 
        '         {B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}: cs
        '         {B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}: cpp
        'It clears all other cases
        Try
            DocumentLanguage = tdX.Parent.Language
            Select Case DocumentLanguage.ToLower
                Case "basic", "vb", "vb7"
                    DocumentLanguage = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                Case "csharp", "c#"
                    DocumentLanguage = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                Case "c/c++", "c++"
                    ' With ExceptForCPP set, C/C++ documents give an empty result, the same as
                    ' unknown languages.
                    If ExceptForCPP Then
                        DocumentLanguage = ""
                    Else
                        DocumentLanguage = "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
                    End If
                Case Else
                    Dim Point As Integer, strExtension As String
                    ' For "App.config", InStrRev gives 4 and Len gives 10, so Right takes 6
                    ' characters and gives "config", which maps to "xml". A name with no dot makes
                    ' Point 0, so the whole name is tested.
                    Point = InStrRev(tdX.Parent.ProjectItem.Name, ".")
                    strExtension = LCase$(Right$(tdX.Parent.ProjectItem.Name, Len(tdX.Parent.ProjectItem.Name) - Point))
                    Select Case strExtension
                        Case "sql" : DocumentLanguage = "sql"
                        Case "xml", "config" : DocumentLanguage = "xml"
                        Case Else : DocumentLanguage = ""
                    End Select
            End Select
        Catch
            ' Any failure, such as a document without a project item, returns an empty string.
            DocumentLanguage = ""
        End Try
    End Function
End Module

Friend Class KeyAnalyzer
    Public Shared Function KeyIsAlpha(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
        '** Returns true iff is on of {a..z, A..Z}
        If KeyCode < 65 OrElse KeyCode > 90 Then Return False 'reject codes out of range
        If Shift <> KB_SHIFT_MASK AndAlso Shift <> 0 Then Return False 'shift not included, neither down
        Return True
        '** end KeyIsAlpha
    End Function
    Public Shared Function KeyIsNumber(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
        '** Returns true iff is on of {0..9}
        If KeyCode < 48 OrElse KeyCode > 57 Then Return False 'reject codes out of range
        ' Any modifier rejects the key; for example, Shift+5 gives False.
        If Shift <> 0 Then Return False 'shift not needed, neither down
        Return True
        '** end KeyIsNumber
    End Function
    Public Shared Function KeyIsSpace(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
        '** Returns true iff is spacebar
        If KeyCode <> 32 OrElse Shift = KB_ALT_MASK Then Return False
        Return True
        '** end KeyIsSpace
    End Function
    Public Shared Function KeyIsDelBksp(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
        '** Returns true iff is Backspace or Delete key
        If KeyCode <> 8 AndAlso (KeyCode <> 46 OrElse Shift = KB_ALT_MASK) Then Return False
        Return True
        '** end KeyIsDelBksp
    End Function
    Public Shared Function KeyIsEnter(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
        '** Returns true iff is some Enter key
        If KeyCode <> 13 OrElse Shift = KB_ALT_MASK Then Return False
        Return True
        '** end KeyIsEnter
    End Function
End Class
End Namespace
