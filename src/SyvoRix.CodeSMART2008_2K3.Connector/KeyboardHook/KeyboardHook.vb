' Receives key events from a CKeyboardEvents source and forwards every key except Shift, Ctrl and
' Alt to a shared EnvKeyboardEvents object built around a CCommandsSpy. InstallKeyboardHook has to
' run before key events arrive, because the handlers forward straight to g_oEnvKeyoardEvents.
' RemoveKeyboardHook shuts that object down and clears both references. A separate helper maps a
' document's language to a fixed identifier string.
#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer On

#End Region

#Region " Imports "

Imports EnvDTE
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.Utility
Imports SolvaRen
Imports CyreDex

#End Region

Namespace KeyboardHook

    Module KeyboardHook

#Region " Declarations "

#Region " Constants And Messages "

        ''' <summary>
        ''' Distinct bits that can be OR-ed into a modifier mask, e.g. Shift plus Ctrl gives 3.
        ''' </summary>
        Public Const KB_SHIFT_MASK As Integer = 1
        Public Const KB_CTRL_MASK As Integer = 2
        Public Const KB_ALT_MASK As Integer = 4

        ''' <summary>
        ''' Windows virtual-key codes for Shift, Ctrl and Alt; a press or release of one of these
        ''' alone is never forwarded.
        ''' </summary>
        Private Const VK_SHIFT As Integer = &H10
        Private Const VK_CONTROL As Integer = &H11
        Private Const VK_MENU As Integer = &H12

#End Region

#Region " Public Members "

        ''' <summary>
        ''' Replaced on each install and set to Nothing on removal.
        ''' </summary>
        Public g_oEnvKeyoardEvents As EnvKeyboardEvents

#End Region

#Region " Private Members "

        ''' <summary>
        ''' Declared WithEvents so the Handles clauses attach to whatever instance is assigned;
        ''' assigning Nothing detaches them.
        ''' </summary>
        Public WithEvents oKeyboardEvents As CKeyboardEvents

#End Region

#End Region

#Region " Public Methods "

        Public Sub InstallKeyboardHook(ByVal oCmdSpy As CCommandsSpy)
            If oKeyboardEvents IsNot Nothing Then
                oKeyboardEvents = Nothing
            End If
            ' Any previous environment handler is shut down before a new one replaces it, so
            ' repeated installs leave one active handler.
            If g_oEnvKeyoardEvents IsNot Nothing Then g_oEnvKeyoardEvents.Shutdown()
            oKeyboardEvents = New CKeyboardEvents()
            g_oEnvKeyoardEvents = New EnvKeyboardEvents(oCmdSpy)
        End Sub

        Public Sub RemoveKeyboardHook()
            oKeyboardEvents = Nothing
            If g_oEnvKeyoardEvents IsNot Nothing Then
                g_oEnvKeyoardEvents.Shutdown()
                g_oEnvKeyoardEvents = Nothing
            End If
        End Sub

        Public Sub oKeyboardEvents_KeyDownEx( _
        ByRef KeyCode As Short, _
            ByRef Shift As Short) Handles oKeyboardEvents.KeyDownEx

            Try
                ' A KeyCode of &H11 (Ctrl) skips forwarding, while any other code is passed on
                ' with its Shift value.
                If Not (KeyCode = VK_CONTROL Or KeyCode = VK_SHIFT Or _
                KeyCode = VK_MENU) Then
                    g_oEnvKeyoardEvents.OnKeyDown(KeyCode, Shift)
                End If
            Catch ex As SyvoRixException
                ' SyvoRixException propagates unchanged; any other exception is reported and
                ' swallowed, so one failed key does not stop later key events.
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                "Exception caught by the generic procedure handler in: " & _
                "SyvoRix.CodeSMART2008_2K3.Connector.KeyboardHook.KeyboardHook.oKeyboardEvents_KeyDownEx (System.Int16, System.Int16)", ex)
            End Try

        End Sub

        Public Sub oKeyboardEvents_KeyUpEx( _
        ByRef KeyCode As Short, _
            ByRef Shift As Short) Handles oKeyboardEvents.KeyUpEx

            Try
                If Not (KeyCode = VK_CONTROL Or KeyCode = VK_SHIFT Or _
                KeyCode = VK_MENU) Then
                    ' Same filter as the key-down handler, so modifier releases are not forwarded
                    ' either.
                    g_oEnvKeyoardEvents.OnKeyUp(KeyCode, Shift)
                End If
            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                "Exception caught by the generic procedure handler in: " & _
                "SyvoRix.CodeSMART2008_2K3.Connector.KeyboardHook.KeyboardHook.oKeyboardEvents_KeyUpEx (System.Int16, System.Int16)", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Returns an empty string for unknown languages, for C/C++ when ExceptForCPP is True, or
        ''' when reading the language fails. The match ignores case, e.g. "CSharp" matches "csharp".
        ''' </summary>
        Public Function DocumentLanguage(ByVal tdX As TextDocument, Optional ByVal ExceptForCPP As Boolean = False) As String

            Dim sLanguage As String = ""
            Dim sRes As String = ""

            Try

                ' A Nothing tdX or parent throws here, and the catch then yields "".
                sLanguage = tdX.Parent.Language


                Select Case sLanguage.ToLower

                    Case "basic", "vb", "vb7"
                        sRes = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"

                    Case "csharp", "c#"
                        sRes = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"

                    Case "c/c++", "c++"

                        If ExceptForCPP Then
                            sRes = ""
                        Else
                            sRes = "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
                        End If

                    Case Else
                        sRes = ""
                End Select

            Catch ex As Exception
                sRes = ""
            Finally
                ' Assigning the result in Finally returns sRes on both the normal and the
                ' exception path.
                DocumentLanguage = sRes
            End Try

        End Function


#End Region

    End Module

End Namespace
