' Entry point that parses the command line and starts a Process in unattended or interactive mode.
' With no arguments, it opens the interactive form. With exactly two valid arguments, a version
' switch and an action, it runs unattended. Any other input shows a syntax message. m_sArgs is
' shared with Process, which reads and writes slot 2 as the action.
Option Explicit On
Option Strict On

Imports Microsoft.Win32


Module Start

    Private Const MAXNOPARAM As Integer = 6
    ''' <summary>
    ''' Win32 OutputDebugStringA, which sends a string to an attached debugger.
    ''' </summary>
    Public Declare Sub ODS Lib "kernel32" _
         Alias "OutputDebugStringA" _
         (ByVal lpOutputString As String)

    ''' <summary>
    ''' Slots 1 to 6 hold arguments by their 1-based position. Slot 0 stays unused.
    ''' </summary>
    Public m_sArgs(MAXNOPARAM) As String
    Private m_bDevEnv70 As Boolean = False
    Private m_bDevEnv71 As Boolean = False

    <STAThread()> Public Sub Main(ByVal CmdArgs() As String)

        Dim i As Integer
        Dim iCount As Integer

        Dim oP As Process = Nothing

        Try
            ' GetLength(0) is the array's length. CmdArgs is always non-null in Main, so an empty
            ' command line gives 0.
            iCount = CmdArgs.GetLength(0)

            For i = 0 To iCount - 1
                Try
                    ' A seventh argument would index past slot 6 and throw, which shows the help
                    ' text and ends the run.
                    m_sArgs(i + 1) = CmdArgs(i)
                Catch ex As Exception
                    Call ShowHelp("Exception while processing parameter. " & ex.Message)
                    Exit Sub
                End Try
            Next

        Catch ex As Exception
            Call ShowHelp("Exception while processing the parameters. " & ex.Message)
            Exit Sub
        End Try

        If iCount = 0 Then
            oP = New Process(False)
            oP.Go()
        Else
            ' ParametersAreOK also sets the module's version flags, so it must run before they are
            ' passed to Process.
            If ParametersAreOK(iCount) Then
                oP = New Process(True, m_bDevEnv71, m_bDevEnv70)
                oP.Go()
            End If
        End If

        If Not oP Is Nothing Then
            oP = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Accepts exactly two arguments: a version switch matched case-insensitively, then "/repair"
    ''' or "/remove". Any error shows help and returns False.
    ''' </summary>
    Private Function ParametersAreOK(ByVal iCount As Integer) As Boolean

        If iCount > 2 Then
            Call ShowHelp("Incorrect number of parameters.")
            Return False
        ElseIf iCount = 1 Then
            Call ShowHelp("Incorrect number of parameters.")
            Return False
        End If

        Select Case m_sArgs(1).ToLower()
            Case "/devenv71"
                m_bDevEnv71 = True
            Case "/devenv70"
                m_bDevEnv70 = True
            Case Else
                Call ShowHelp("Please enter only 'devenv70' or 'devenv71' as first parameter.")
                Return False
        End Select

        If Not (m_sArgs(2).ToLower().Equals("/repair") Or m_sArgs(2).ToLower().Equals("/remove")) Then
            Call ShowHelp("Please enter only 'repair' or 'remove' as second parameter.")
            Return False
        End If

        ' Storing the lowercased action lets Process compare it with "/repair" case-sensitively.
        ' For example, "/REPAIR" becomes "/repair".
        m_sArgs(2) = m_sArgs(2).ToLower()

        Return True

    End Function

    Private Sub ShowHelp(Optional ByVal PrecedeWithThisText As String = "")
        ' Separates the caller's message from the syntax text with a blank line. An empty message
        ' adds nothing.
        If PrecedeWithThisText.Length > 0 Then PrecedeWithThisText &= vbCrLf & vbCrLf

        MsgBox(PrecedeWithThisText & _
                "Syntax: CommandAssist2k5 /<vsName> /<action>" & Environment.NewLine & Environment.NewLine & _
                "<vsName> can be any of the following:" & Environment.NewLine & _
                "      devenv70" & Environment.NewLine & _
                "      devenv71" & Environment.NewLine & _
                Environment.NewLine & _
                "<action> can be any of the following:" & Environment.NewLine & _
                "      repair" & Environment.NewLine & _
                "      remove" _
            , MsgBoxStyle.Information, "CodeSMART Command Assist")

    End Sub

    ''' <summary>
    ''' Shared error reporter used by Process. It shows the caller's message followed by the
    ''' exception's message and stack trace.
    ''' </summary>
    Public Sub ExceptionMessage(ByVal Msg As String, ByVal oE As Exception)
        System.Windows.Forms.MessageBox.Show(Msg & ControlChars.NewLine & ControlChars.NewLine & "Details: " & oE.Message & ControlChars.NewLine & oE.StackTrace, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Module
