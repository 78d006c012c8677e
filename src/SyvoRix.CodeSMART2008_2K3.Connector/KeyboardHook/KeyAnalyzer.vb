' Classifies a key code and modifier value pair into letter, digit, space, delete or backspace,
' and enter keys. It uses the standard Windows virtual key numbers, and each check also limits
' which Shift values it accepts.
Namespace KeyboardHook

    Friend Class KeyAnalyzer
        Public Shared Function KeyIsAlpha(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
            ' Codes 65 to 90 are the A to Z keys. Only Shift 0 or exactly KB_SHIFT_MASK passes, so
            ' Ctrl or Alt combinations are rejected.
            If KeyCode < 65 OrElse KeyCode > 90 OrElse (Shift <> 0 AndAlso Shift <> KB_SHIFT_MASK) Then
                Return False
            End If
            Return True
        End Function

        Public Shared Function KeyIsNumber(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
            If KeyCode < 48 OrElse KeyCode > 57 OrElse Shift <> 0 Then
                Return False
            End If
            Return True
        End Function

        Public Shared Function KeyIsSpace(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
            ' Only a Shift equal to KB_ALT_MASK alone is rejected. Alt combined with other
            ' modifiers still passes.
            If KeyCode <> 32 OrElse Shift = KB_ALT_MASK Then
                Return False
            End If
            Return True
        End Function

        Public Shared Function KeyIsDelBksp(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
            ' Backspace (8) passes with any Shift. Delete (46) fails only when Shift equals
            ' KB_ALT_MASK.
            If KeyCode <> 8 AndAlso (KeyCode <> 46 OrElse Shift = KB_ALT_MASK) Then Return False
            Return True
        End Function

        Public Shared Function KeyIsEnter(ByVal KeyCode As Short, ByVal Shift As Short) As Boolean
            If KeyCode <> 13 OrElse Shift = KB_ALT_MASK Then
                Return False
            End If
            Return True
        End Function
    End Class

End Namespace
