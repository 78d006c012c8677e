' Command-line entry point that copies the arguments into the shared m_sArgs array, validates
' them, and runs a Process either interactively or unattended. Process reads the action from
' m_sArgs(2), and it gets the version flags set here through its constructor. ExceptionMessage is
' public because Process reports its errors through it.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Module Start

    Private Const MAXPARAMCOUNT As Integer = 6
    Public S_EXCEPTION_CAPTION = "Exception in Command Assist"
    ''' <summary>
    ''' Indexes run 0 to 6, but element 0 is never filled. CmdArgs(i) is stored at i + 1, so the
    ''' version switch is at 1 and the action at 2.
    ''' </summary>
    Public m_sArgs(MAXPARAMCOUNT) As String
    Private m_bDevEnv10 As Boolean = False
    Private m_bDevEnv11 As Boolean = False
    Private m_bDevEnv12 As Boolean = False

    <STAThread()>
    Public Sub Main(CmdArgs As String())
        Dim iCountCmdArgs As Integer

        Dim oPr As Process = Nothing

        Try
            iCountCmdArgs = CmdArgs.GetLength(0)
            For iInx As Integer = 0 To iCountCmdArgs - 1
                Try
                    ' More than six arguments would overrun the array. The exception that follows
                    ' shows help and ends the run.
                    m_sArgs(iInx + 1) = CmdArgs(iInx)
                Catch oEx As Exception
                    ShowHelp("Exception while processing parameter. " + oEx.Message)
                    Exit Sub
                End Try
            Next
        Catch oX As Exception
            ShowHelp("Exception while processing the parameters. " + oX.Message)
            Exit Sub
        End Try

        ' With no arguments, Process(False) shows the form modally, and the form's DoProcess event
        ' supplies the version and action. Otherwise, the flags set by ParametersAreOK drive an
        ' unattended run.
        If iCountCmdArgs = 0 Then
            oPr = New Process(False)
            oPr.Go()
        Else
            If ParametersAreOK(iCountCmdArgs) Then
                oPr = New Process(True, m_bDevEnv10, m_bDevEnv11, m_bDevEnv12)
                oPr.Go()
            End If
        End If

        If oPr Is Nothing = False Then
            oPr = Nothing
        End If

    End Sub

    Private Function ParametersAreOK(iCount As Integer) As Boolean
        ' Zero arguments never reach this check, so only exactly two arguments pass it.
        If iCount > 2 OrElse iCount = 1 Then
            ShowHelp("Incorrect number of parameters.")
            Return False
        End If

        Select Case m_sArgs(1).ToLower
            Case "/devenv10"
                m_bDevEnv10 = True
            Case "/devenv11"
                m_bDevEnv11 = True
            Case "/devenv12"
                m_bDevEnv12 = True
            Case Else
                ShowHelp("Please use only 'devenv10', 'devenv11' or 'devenv12' as the first parameter.")
                Return False
        End Select


        ' Checked case-insensitively.
        If Not (m_sArgs(2).ToLower.Equals("/repair") _
            Or m_sArgs(2).ToLower.Equals("/remove")) Then
            ShowHelp("You can enter only 'repair' or 'remove' as second parameter.")
            Return False
        End If
        ' The value is stored lowercased because Process compares m_sArgs(2) to "/repair"
        ' case-sensitively.
        m_sArgs(2) = m_sArgs(2).ToLower

        Return True
    End Function

    Public Declare Ansi Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

    Private Sub ShowHelp(Optional PrecedeWithThisText As String = "")
        If PrecedeWithThisText.Length > 0 Then
            PrecedeWithThisText &= vbCrLf & vbCrLf
        End If
        MsgBox(PrecedeWithThisText & _
               "Syntax: CommandAssist10 /<vsName> /<action>" & _
               Environment.NewLine & _
               Environment.NewLine & _
               "<vsName> can be any of the following:" & _
               Environment.NewLine & _
               "      devenv10" & _
               Environment.NewLine & _
               "      devenv11" & _
               Environment.NewLine & _
               "      devenv12" & _
               Environment.NewLine & _
               Environment.NewLine & _
               "<action> can be any of the following:" & _
               Environment.NewLine & _
               "      repair" & _
               Environment.NewLine & _
               "      remove", MsgBoxStyle.Information, "CodeSMART Command Assist")
    End Sub

    Public Sub ExceptionMessage(Msg As String, oE As Exception)
        ' The stack trace is appended so the dialog alone shows where the failure happened.
        MessageBox.Show(Msg & vbCrLf & vbCrLf & "Details: " & oE.Message & vbCrLf & oE.StackTrace, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
End Module
