Option Strict On
Option Explicit On 

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' -----------------------------------------------------------------------------
''' <summary>
'''     Default keyboard shortcuts of the add-in commands, their display strings
''' and their assignment to the environment commands.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class KeyboardShortcuts

#Region "Constants"
    ''' <summary>
    ''' Upper bound of m_Shortcuts and the highest index IsCsKeyboardShortcut accepts. It must
    ''' equal the last value of CommandsWithShortcuts.
    ''' </summary>
    Private Const I_Shortcuts As Integer = 32 'change this when commands change

    'Following three constants indicate whether Control, Alt or Shift were used
    'in conjunction with the main virtual keycode. The main keycode is ANDed
    'with one of the shift masks to determine if a certain modifier key
    'was pressed
    Private Const KB_SHIFT_MASK As Integer = &H1
    Private Const KB_CTRL_MASK As Integer = &H2
    Private Const KB_ALT_MASK As Integer = &H4

#End Region

#Region "Enums"
    ''' <summary>
    ''' Values are indexes into m_Shortcuts and the number in the "S&lt;n&gt;" setting names.
    ''' None lies outside the array, so it never has a shortcut.
    ''' </summary>
    Public Enum CommandsWithShortcuts
        None = -1
        ''' <summary>
        ''' Starts at 1 so that index 0 of m_Shortcuts stays unused.
        ''' </summary>
        CodeExplorer = 1
        FindAndReplace
        OpenLastFindAndReplace
        CodeLibraryManager
        AddNewProperty
        AddNewMethod
        EncloseSelectionInDefaultTryCatch
        EncloseSelectionInSpecificTryCatch
        SelectInCodeExplorer
        EncloseEachLineInDefaultTryCatch
        EncloseEachLineInSpecificTryCatch
        FindLocally
        CopyBuffer0
        CopyBuffer1
        CopyBuffer2
        CopyBuffer3
        CopyBuffer4
        CopyBuffer5
        CopyBuffer6
        CopyBuffer7
        CopyBuffer8
        CopyBuffer9
        PasteBuffer0
        PasteBuffer1
        PasteBuffer2
        PasteBuffer3
        PasteBuffer4
        PasteBuffer5
        PasteBuffer6
        PasteBuffer7
        PasteBuffer8
        PasteBuffer9
    End Enum
#End Region

#Region "Member level variables"
    'Array stores all shortcuts for commands. If you add new command,
    'make sure to modify the Private Const I_Shortcuts declared earlier
    'and add the new command to the enum CommandsWithShortcuts
    Private m_Shortcuts(I_Shortcuts) As Integer

    'reference to app objects
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings

    ''' <summary>
    ''' One helper per instance, so the scheme prompt it shows once covers every assignment made
    ''' through this object.
    ''' </summary>
    Private m_kbHelper As KeyboardShortcutsHelper
#End Region

#Region "Constructors and Destructors"
    Public Sub New(ByVal oDTE As EnvDTE.DTE, _
                    ByVal oAddin As EnvDTE.AddIn, _
                    ByVal oAppSettings_HKCU As SolvaRen.CAppSettings)
        'fill obj vars
        m_dteMain = oDTE
        m_addinMain = oAddin
        m_oAppSettings_HKCU = oAppSettings_HKCU

        m_kbHelper = New KeyboardShortcutsHelper(m_dteMain, m_oAppSettings_HKCU)
    End Sub
#End Region

#Region "Public Methods (including event handlers)"
    '*******************************************************************************
    '** [name]
    '**	LoadShortcuts
    '** [description]
    '**	Load keyboard shortcuts collection with values stored in settings
    '*******************************************************************************
    Public Sub LoadShortcuts()
        ' Each stored value is the key code plus the modifier bits times 256, with Shift = 1,
        ' Ctrl = 2 and Alt = 4. A missing setting falls back to the default given here. Fills
        ' indexes 1 to 32; index 0 is never set and stays 0.
        Dim vDefault As Object
        Dim sKeyName, sValueName As String

        sKeyName = "Keyboard Shortcuts"
        'load shortcuts from settings into m_Shortcuts array
        'default value = key code + modifiers * 256
        With Me.m_oAppSettings_HKCU
            'Code Explorer: Ctrl+Q
            sValueName = "S1"
            ' Ctrl+Q: &H51 (81) + 2 * 256 = 593.
            vDefault = &H51 + &H2 * 256
            Me.m_Shortcuts(1) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Find and Replace: Ctrl+Shift+F
            sValueName = "S2"
            ' Ctrl+Shift is modifiers 3 = 1 + 2, so &H46 (70) + 768 = 838.
            vDefault = &H46 + &H3 * 256
            Me.m_Shortcuts(2) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Open last Find and Replace: Ctrl+U
            sValueName = "S3"
            vDefault = &H55 + &H2 * 256
            Me.m_Shortcuts(3) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Code Library Manager: Ctrl+Shift+Space
            sValueName = "S4"
            vDefault = &H20 + &H3 * 256
            Me.m_Shortcuts(4) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Add New Property: Ctrl+Shift+P
            sValueName = "S5"
            vDefault = &H50 + &H3 * 256
            Me.m_Shortcuts(5) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Add New Method: Ctrl+Shift+M
            sValueName = "S6"
            vDefault = &H4D + &H3 * 256
            Me.m_Shortcuts(6) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Enclose selection in default try catch: Ctrl+F11
            sValueName = "S7"
            ' &H7A is the key code that GetShortcutString shows as F11.
            vDefault = &H7A + &H2 * 256
            Me.m_Shortcuts(7) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Enclose selection in specific try catch: Shift+F11
            sValueName = "S8"
            vDefault = &H7A + &H1 * 256
            Me.m_Shortcuts(8) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Select in code explorer: Ctrl+Alt+M
            sValueName = "S9"
            ' Ctrl+Alt is modifiers 6 = 2 + 4.
            vDefault = &H4D + &H6 * 256
            Me.m_Shortcuts(9) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Enclose each line in default try catch: Ctrl+F12
            sValueName = "S10"
            vDefault = &H7B + &H2 * 256
            Me.m_Shortcuts(10) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Enclose each line in specific try catch: Shift+F12
            sValueName = "S11"
            vDefault = &H7B + &H1 * 256
            Me.m_Shortcuts(11) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Find locally: Ctrl+Shift+G
            sValueName = "S12"
            vDefault = &H47 + &H3 * 256
            Me.m_Shortcuts(12) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'clipboard buffer commands
            'Copy buffer 0 to 9: Ctrl+Shift+0 to Ctrl+Shift+9
            sValueName = "S13"
            ' Digit keys use their character codes &H30 to &H39.
            vDefault = &H30 + &H3 * 256
            Me.m_Shortcuts(13) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S14"
            vDefault = &H31 + &H3 * 256
            Me.m_Shortcuts(14) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S15"
            vDefault = &H32 + &H3 * 256
            Me.m_Shortcuts(15) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S16"
            vDefault = &H33 + &H3 * 256
            Me.m_Shortcuts(16) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S17"
            vDefault = &H34 + &H3 * 256
            Me.m_Shortcuts(17) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S18"
            vDefault = &H35 + &H3 * 256
            Me.m_Shortcuts(18) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S19"
            vDefault = &H36 + &H3 * 256
            Me.m_Shortcuts(19) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S20"
            vDefault = &H37 + &H3 * 256
            Me.m_Shortcuts(20) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S21"
            vDefault = &H38 + &H3 * 256
            Me.m_Shortcuts(21) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S22"
            vDefault = &H39 + &H3 * 256
            Me.m_Shortcuts(22) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            'Paste buffer 0 to 9: Ctrl+0 to Ctrl+9
            sValueName = "S23"
            vDefault = &H30 + &H2 * 256
            Me.m_Shortcuts(23) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S24"
            vDefault = &H31 + &H2 * 256
            Me.m_Shortcuts(24) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S25"
            vDefault = &H32 + &H2 * 256
            Me.m_Shortcuts(25) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S26"
            vDefault = &H33 + &H2 * 256
            Me.m_Shortcuts(26) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S27"
            vDefault = &H34 + &H2 * 256
            Me.m_Shortcuts(27) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S28"
            vDefault = &H35 + &H2 * 256
            Me.m_Shortcuts(28) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S29"
            vDefault = &H36 + &H2 * 256
            Me.m_Shortcuts(29) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S30"
            vDefault = &H37 + &H2 * 256
            Me.m_Shortcuts(30) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S31"
            vDefault = &H38 + &H2 * 256
            Me.m_Shortcuts(31) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

            sValueName = "S32"
            vDefault = &H39 + &H2 * 256
            Me.m_Shortcuts(32) = CInt(.GetSetting(sKeyName, sValueName, vDefault))

        End With
    End Sub
    '*******************************************************************************
    '** [name]
    '**	GetShortcutString
    '** [description]
    '**	If no shortcut is found for the specified command, return empty string
    '*******************************************************************************
    Public Function GetShortcutString(ByVal Command As CommandsWithShortcuts) As String
        'If no shortcut is found for the specified command, return empty string
        Dim iKeyCode, iModifiers As Integer
        ' Reverses the stored encoding. For example, 838 gives key code 838 Mod 256 = 70 ("F")
        ' and modifiers 3, shown as "Ctrl+Shift+F". Modifiers always appear in the order Ctrl,
        ' Shift, Alt.
        Dim sModifiers As String = ""

        ' A command outside the array, such as None, lands in the Catch and leaves iModifiers
        ' at 0, so the result is "".
        Try
            iModifiers = Me.m_Shortcuts(CInt(Command))
        Catch ex As Exception

        End Try

        ' Zero or negative values mean no shortcut and return "".
        If iModifiers > 0 Then
            iKeyCode = iModifiers Mod &H100 'Mod 256
            iModifiers = iModifiers \ &H100 'divide by 256
            If (iModifiers And Me.KB_CTRL_MASK) = Me.KB_CTRL_MASK Then
                sModifiers = "Ctrl+"
            End If
            If (iModifiers And Me.KB_SHIFT_MASK) = Me.KB_SHIFT_MASK Then
                sModifiers += "Shift+"
            End If
            If (iModifiers And Me.KB_ALT_MASK) = Me.KB_ALT_MASK Then
                sModifiers += "Alt+"
            End If

            If iKeyCode = 32 Then 'Space
                sModifiers += "Space"
            ElseIf iKeyCode >= 48 And iKeyCode <= 57 Then
                sModifiers += CStr(iKeyCode - 48).Trim()
            ElseIf iKeyCode >= 65 And iKeyCode <= 90 Then
                sModifiers = sModifiers & Chr(iKeyCode)
            ElseIf iKeyCode >= &H70 And iKeyCode <= &H7B Then 'F1 through F12
                ' F1 is &H70, so subtracting &H6F gives the function key number. For example,
                ' &H7B gives F12.
                sModifiers = sModifiers & "F" & CStr(iKeyCode - &H6F).Trim()
            Else
                ' A key this method cannot display clears the command's entry in memory only.
                ' IsCsKeyboardShortcut then no longer matches it until LoadShortcuts runs
                ' again.
                m_Shortcuts(CInt(Command)) = 0
                Return ""
            End If
        End If
        Return sModifiers

    End Function
    '*******************************************************************************
    '** [name]
    '**	IsCsKeyboardShortcut
    '** [description]
    '**	Returns the command whose shortcut matches the key code and modifiers
    '*******************************************************************************
    Public Function IsCsKeyboardShortcut(ByRef KeyCode As Short, ByRef Shift As Short) As CommandsWithShortcuts
        ' Shift must use the same bit layout as the stored values (Shift = 1, Ctrl = 2, Alt =
        ' 4). The ByRef arguments are not changed.
        Dim iIndex, iModifiers As Integer

        'Check modifiers argument
        iModifiers = (CInt(Shift) * 256) + CInt(KeyCode)
        ' IndexOf returns the first match, so when two commands share an encoding the
        ' lower-numbered one wins.
        iIndex = Array.IndexOf(Me.m_Shortcuts, iModifiers)
        ' Index 0 is always 0, so a zero input or any cleared entry matches it first and
        ' yields None.
        If iIndex > 0 And iIndex <= I_Shortcuts Then
            Return CType(iIndex, CommandsWithShortcuts)
        End If

        'No match for the command
        Return CommandsWithShortcuts.None

    End Function
    '*******************************************************************************
    '** [name]
    '**	AssignShortcut
    '** [description]
    '**	Assigns the shortcut to the add-in command with the specified name
    '*******************************************************************************
    Public Sub AssignShortcut(ByVal cmdName As String, _
                                ByVal sShortcut As String)
        ' The full command name is the add-in ProgID, a dot and cmdName. A lookup failure is
        ' swallowed and nothing is assigned.
        Dim cmdX As EnvDTE.Command

        cmdX = Nothing
        Try
            cmdX = Me.m_dteMain.Commands.Item(Me.m_addinMain.ProgID & "." & cmdName, -1)
        Catch
            'Command not found
        End Try

        If Not cmdX Is Nothing Then
            Me.AssignShortcut(cmdX, sShortcut)
        End If
    End Sub
    '*******************************************************************************
    '** [name]
    '**	AssignShortcut
    '** [description]
    '**	Use this method to assign shortcut with no reference to any VB specific personality.
    '*******************************************************************************
    Public Sub AssignShortcut(ByVal cmd As EnvDTE.Command, _
                                ByVal sShortcut As String)
        ' Passes the command straight to the helper, which adds the "Global::" scope and
        ' handles read-only schemes.
        m_kbHelper.AssignShortcut(cmd, sShortcut)
    End Sub

#End Region
End Class


''' -----------------------------------------------------------------------------
''' <summary>
'''     This class works with the KeyboardShortcuts class (special helper class).
'''     Idiosynchratic aspects of the Keyboard Shortcuts can be encapsulated
''' here, such as OLE errors generated by the DTE object or modifying the 
''' scheme.
''' </summary>
''' -----------------------------------------------------------------------------
Class KeyboardShortcutsHelper

#Region "Member level variables"
    Private m_dteMain As EnvDTE.DTE
    Private m_oAppHKCU As SolvaRen.CAppSettings
    ''' <summary>
    ''' Set once the copy-scheme prompt has been shown, whatever the answer. Later binding
    ''' failures then return without prompting or assigning.
    ''' </summary>
    Private m_bRaised As Boolean
#End Region

#Region "Constructors and Destructors"
    Public Sub New(ByVal oDTE As EnvDTE.DTE, ByVal oAPP As SolvaRen.CAppSettings)
        'fill member level variables
        m_dteMain = oDTE
        m_oAppHKCU = oAPP
        m_bRaised = False
    End Sub
#End Region

#Region "Public Methods (including event handlers)"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Assign a shortcut to the specified command object. Handles all the "extras"
    ''' associated with assigning a shortcut to the specified scheme.
    ''' </summary>
    ''' <param name="cmdX"></param>
    ''' <param name="sShortcut"></param>
    ''' -----------------------------------------------------------------------------
    Public Sub AssignShortcut(ByVal cmdX As EnvDTE.Command, _
                                ByVal sShortcut As String)
        ' Nothing or a blank shortcut leaves the current bindings untouched.
        If Not (sShortcut Is Nothing) Then
            If sShortcut.Trim.Length = 0 Then
                Exit Sub
            End If

            Try
                'Without "Global::" the assignment does not work
                cmdX.Bindings = "Global::" & sShortcut

            Catch ex As COMException
                ' A COMException on binding is taken to mean the active scheme is a read-only
                ' built-in one.
                If m_bRaised Then Exit Sub
                Dim result As DialogResult
                Dim oldScheme As String = GetDefaultScheme(m_dteMain)

                ' Without a recognised built-in scheme, the COM error goes to the caller and
                ' no prompt is shown.
                If oldScheme.Length = 0 Then
                    'if no default scheme, throw the error to be handled by code below
                    Throw ex
                End If
                ' Set before the prompt, so a Cancel also suppresses all later prompts.
                m_bRaised = True
                result = MessageBox.Show("It appears that the active keyboard mapping scheme is one of the Visual Studio default schemes (which do not allow customizations). CodeSMART needs to customize the keyboard mapping scheme in order to set keyboard shortcuts to its commands." & Environment.NewLine & Environment.NewLine & "HIGHLY RECOMMENDED: Please press OK to allow CodeSMART to create a copy of the active keyboard mapping scheme so that it will be able to set keyboard shortcuts.", "CodeSMART", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                ' On Cancel the shortcut is not assigned.
                If result = DialogResult.Cancel Then Exit Sub
                CopyDefaultScheme(m_dteMain, oldScheme)

                ' Retried once after the copy. A failure here is not caught by this Try and
                ' reaches the caller.
                cmdX.Bindings = "Global::" & sShortcut

            Catch ex As Exception
                Throw ex
            End Try
        End If
    End Sub
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Returns the default scheme if one is loaded.
    ''' </summary>
    ''' <param name="oDTE"></param>
    ''' <returns></returns>
    ''' -----------------------------------------------------------------------------
    Private Function GetDefaultScheme(ByVal oDTE As EnvDTE.DTE) As String
        ' "[Default Settings]" is returned as is. Any other scheme counts as built-in only
        ' when its path starts with the IDE install folder, compared without case. Any error
        ' gives "", which callers treat as no built-in scheme.
        Dim s As String
        Dim sInstallDir As String
        Try
            With oDTE.Properties("Environment", "Keyboard").Item("Scheme")
                s = CStr(.Value)
                If s = "[Default Settings]" Then Return s
                'vs2003: "Microsoft Visual C# Developer 2003 Keyboard Mapping Scheme"
                'vs2005: "JSharp Additional Defaults Set"
                sInstallDir = oDTE.FullName.Replace("devenv.exe", "")
                ' For example, FullName "C:\VS\IDE\devenv.exe" gives the install folder
                ' "C:\VS\IDE\".
                If s.ToLower.StartsWith(sInstallDir.ToLower) Then
                    Return s
                End If
            End With
        Catch
        End Try
        Return ""
    End Function
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Copies the default scheme with copy followed by version name.
    '''
    ''' Notes:
    '''     HKCU\Software\Microsoft\VisualStudio\7.x\General
    '''     value: UserCustomizationSchemePath -- this does in fact contain the path
    '''         to the loaded scheme (it's full path to the file).
    ''' </summary>
    ''' <param name="oDTE"></param>
    ''' <param name="sDefaultScheme"> is the full path to the default scheme </param>
    ''' -----------------------------------------------------------------------------
    Private Sub CopyDefaultScheme(ByVal oDTE As EnvDTE.DTE, _
                ByVal sDefaultScheme As String)
        ' Points the active scheme at "<AppData>\Microsoft\VisualStudio\<version>\Copy of
        ' <name>.vsk". For example, a scheme "...\Foo.vsk" under version 7.1 gives
        ' "...\VisualStudio\7.1\Copy of Foo.vsk".
        Dim d, s As String

        s = GetDefaultSchemeName(sDefaultScheme)
        d = "Copy of " & s
        s = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        If Not s.EndsWith("\") Then s = s & "\"
        Dim oldVers As String = oDTE.Version
        ' Only "7.00" and "7.0" map to 7.0; every other version string uses the 7.1 folder.
        If oldVers = "7.00" Or oldVers = "7.0" Then
            oldVers = "7.0"
        Else 'assume 7.1
            oldVers = "7.1"
        End If
        s = s & "Microsoft\VisualStudio\" & oldVers 'works for vs70 and vs71
        d = s & "\" & d & ".vsk"

        oDTE.Properties("Environment", "Keyboard").Item("Scheme").Value = d
    End Sub
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Returns the Scheme's name given the full path to the scheme. Returns
    ''' the name of the scheme.
    ''' </summary>
    ''' <param name="sDefaultScheme"></param>
    ''' <returns></returns>
    ''' -----------------------------------------------------------------------------
    Private Function GetDefaultSchemeName(ByVal sDefaultScheme As String) As String
        ' "[Default Settings]" has no backslash, so it is returned whole and the copy is named
        ' "Copy of [Default Settings].vsk".
        Dim i As Integer
        i = sDefaultScheme.LastIndexOf("\")
        ' A backslash at position 0 also returns the whole string.
        If i > 0 Then
            ' Every ".vsk" is removed, matching case. For example, "C:\Dir\Scheme.vsk" gives
            ' "Scheme".
            Return sDefaultScheme.Substring(i).Replace("\", "").Replace(".vsk", "")
        Else
            Return sDefaultScheme
        End If
    End Function

#End Region
End Class
