' Accepts exactly one /install or /uninstall switch, in any case, and passes it to ProcessWinVista
' on OS major version 6 or later, otherwise to ProcessWinXP; any other arguments exit silently.
Option Strict On
Option Explicit On

Module Main

    Public Sub Main()
        Dim bIsInstall As Boolean

        Dim args() As String = System.Environment.GetCommandLineArgs
        If args.Length <> 2 Then Exit Sub

        Select Case args(1).ToLower
            Case "/install"
                bIsInstall = True
            Case "/uninstall"
                bIsInstall = False
            Case Else
                Exit Sub
        End Select

        Dim proc As ProcessWindowsBase
        If System.Environment.OSVersion.Version.Major >= 6 Then
            proc = New ProcessWinVista

        Else
            proc = New ProcessWinXP

        End If

        proc.Go(bIsInstall)
    End Sub

End Module
