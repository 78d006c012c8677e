' Attaches a system keyboard hook and forwards key-down and key-up events for non-modifier keys to
' a shared EnvKeyboardEvents instance, with the modifier state passed in Shift.
' InstallKeyboardHook and RemoveKeyboardHook manage both objects and are meant to pair up, and
' install first releases any earlier instances. KeyAnalyzer classifies virtual key codes against
' exact modifier masks, and DocumentLanguage maps a text document's language to an identifier
' string.
Imports SyvoRix.CodeSMART10.Globals

Namespace KeyboardHook
  Public Module KeyboardHook
    ''' <summary>
    ''' Bit flags that combine in Shift; the KeyAnalyzer tests compare against exact values, so
    ''' Shift plus Ctrl (3) matches neither single mask.
    ''' </summary>
    Public Const KB_SHIFT_MASK = 1
    Public Const KB_CTRL_MASK = 2
    Public Const KB_ALT_MASK = 4

    Private Const VK_SHIFT As Integer = &H10
    Private Const VK_CONTROL As Integer = &H11
    Private Const VK_MENU As Integer = &H12

    Friend g_oEnvKeyboardEvents As EnvKeyboardEvents

    Public WithEvents oKeyboardEvents As DraraRen.CKeyboardEvents

    Public Sub InstallKeyboardHook()
      ' Releasing the earlier hook object and shutting down the earlier dispatcher keeps a second
      ' install from leaving two hooks that both forward each key.
      If Not oKeyboardEvents Is Nothing Then
        oKeyboardEvents = Nothing
      End If
      If Not g_oEnvKeyboardEvents Is Nothing Then
        g_oEnvKeyboardEvents.Shutdown()
      End If

      g_oEnvKeyboardEvents = New EnvKeyboardEvents
      oKeyboardEvents = New DraraRen.CKeyboardEventsClass ' Installs a system keyboard hook
    End Sub

    Public Sub RemoveKeyboardHook()
      oKeyboardEvents = Nothing ' Removes the system keyboard hook

      If Not g_oEnvKeyboardEvents Is Nothing Then
        g_oEnvKeyboardEvents.Shutdown()
        g_oEnvKeyboardEvents = Nothing
      End If
    End Sub

    Public Sub oKeyboardEvents_KeyDownEx(ByRef KeyCode As Short, ByRef Shift As Short) Handles oKeyboardEvents.KeyDownEx
      Try
        ' A modifier pressed alone is not forwarded; its state reaches the dispatcher through
        ' Shift with the next key. A Nothing dispatcher throws here and is reported by the generic
        ' handler.
        If KeyCode <> VK_CONTROL And KeyCode <> VK_SHIFT And KeyCode <> VK_MENU Then
          g_oEnvKeyboardEvents.OnKeyDown(KeyCode, Shift)
        End If
      Catch Ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
        Throw 'critical, don't display msg to user
      Catch Ex As Exception
        Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.KeyboardHook.KeyboardHook.oKeyboardEvents_KeyDownEx (System.Int16, System.Int16)", Ex)
      End Try
    End Sub

    Public Sub oKeyboardEvents_KeyUpEx(ByRef KeyCode As Short, ByRef Shift As Short) Handles oKeyboardEvents.KeyUpEx
      Try
        If KeyCode <> VK_CONTROL And KeyCode <> VK_SHIFT And KeyCode <> VK_MENU Then
          g_oEnvKeyboardEvents.OnKeyUp(KeyCode, Shift)
        End If
      Catch Ex As SyvoRix.CodeSMART10.Utility.SyvoRixException
        Throw 'critical, don't display msg to user
      Catch Ex As Exception
        Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.KeyboardHook.KeyboardHook.oKeyboardEvents_KeyUpEx (System.Int16, System.Int16)", Ex)
      End Try
    End Sub

    Public Function DocumentLanguage(ByVal tdX As EnvDTE.TextDocument, Optional ByVal ExceptForCPP As Boolean = False) As String
      Try
        DocumentLanguage = tdX.Parent.Language

        Select Case DocumentLanguage.ToLower()
          Case "basic", "vb", "vb7"
            DocumentLanguage = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"

          Case "csharp", "c#"
            DocumentLanguage = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"

          Case "c/c++", "c++"
            If ExceptForCPP Then
              DocumentLanguage = ""
            Else
              DocumentLanguage = "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
            End If

          Case Else
            'try the path
            Dim nDot As Integer = InStrRev(tdX.Parent.ProjectItem.Name, ".")
            ' Falls back to the file extension, and InStrRev gives 0 when there is no dot, so the
            ' whole name is then used. For example, "web.config" has its dot at 4, so Right takes
            ' 10 - 4 = 6 characters, "config", which gives "xml".
            Select Case LCase(Right$(tdX.Parent.ProjectItem.Name, Len(tdX.Parent.ProjectItem.Name) - nDot))
              Case "sql"
                DocumentLanguage = "sql"
              Case "xml", "config"
                DocumentLanguage = "xml"
              Case Else
                DocumentLanguage = ""
            End Select
        End Select

      Catch
        ' Any failure, such as a document with no project item, yields an empty string, the same
        ' value as an unrecognised language.
        DocumentLanguage = ""
      End Try
    End Function
  End Module


  Friend Class KeyAnalyzer
    Public Shared Function KeyIsAlpha(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
      ' Codes 65 to 90 are the letter keys; only no modifier or Shift alone qualifies.
      Return (KeyCode >= 65 AndAlso KeyCode <= 90) AndAlso (Shift = 0 OrElse Shift = KB_SHIFT_MASK)
    End Function

    Public Shared Function KeyIsNumber(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
      Return (KeyCode >= 48 AndAlso KeyCode <= 57) AndAlso Shift = 0
    End Function

    Public Shared Function KeyIsSpace(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
      ' Only Alt alone is rejected, so Ctrl+Space (Shift 2) still counts.
      Return KeyCode = 32 AndAlso Not (Shift = KB_ALT_MASK)
    End Function

    Public Shared Function KeyIsDelBksp(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
      ' Backspace (8) counts with any modifiers, while Delete (46) is rejected only with Alt
      ' alone.
      Return KeyCode = 8 OrElse (KeyCode = 46 AndAlso Not (Shift = KB_ALT_MASK))
    End Function

    Public Shared Function KeyIsEnter(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
      Return KeyCode = 13 AndAlso Not (Shift = KB_ALT_MASK)
    End Function

  End Class

End Namespace
