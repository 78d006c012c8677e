Namespace Global.SyvoRix.CodeSMART2008_2K3.Various.SubsystemAutoText
''' <summary>
''' The virtual-key codes of the keys that AutoBrackets.HandleBracket answers: 9 (with Shift, a round
''' bracket), the open-bracket key (a square bracket, with Shift a curly brace) and the quote key.
''' </summary>
Friend Enum KeyCodes As Short
    KEY_NINE = 57
    KEY_OPEN_BRACKET = 219
    KEY_QUOTE = 222
End Enum
End Namespace
