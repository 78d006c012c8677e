' Copies the command-line arguments into the shared m_sArgs array from index 1 and chooses between
' the interactive form and an unattended run. With no arguments it starts Process in GUI mode.
' With exactly two valid ones, a version switch then /repair or /remove, it starts Process
' unattended with the chosen version flag. Invalid input ends in a help message box, and the
' module also supplies the error dialog Process uses.
Imports System.Runtime.InteropServices

Module Start
    ''' <summary>
    ''' m_sArgs gets upper bound MAXNOPARAM, so its indexes run from 0 to 6, and index 0 stays
    ''' unused.
    ''' </summary>
    Private Const MAXNOPARAM As Integer = 6  ' Simply increase this whenever new Params are added
    Private m_bDevEnv80 As Boolean = False
    Private m_bDevEnv90 As Boolean = False
    Public S_EXCEPTION_CAPTION = "Exception in Command Assist"
    ''' <summary>
    ''' Shared with Process: index 2 holds the lowercased action that Process compares against
    ''' /repair.
    ''' </summary>
    Public m_sArgs(MAXNOPARAM) As String   ' Array to store the parameters

    Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" _
        (ByVal lpOutputString As String)


    Public Sub Main(ByVal CmdArgs() As String)

        Dim iNoParams As Integer
        Dim MyProcess As Process = Nothing

        Try

            ' Get number of params passed to program
            iNoParams = CmdArgs.GetLength(0)

            ' Get all the params from the command line command and store in array
            For i As Integer = 0 To iNoParams - 1
                Try
                    ' Argument i lands at index i + 1. A seventh argument would need index 7,
                    ' which throws and ends in the help box.
                    m_sArgs(i + 1) = CmdArgs(i)
                Catch ex As Exception
                    ShowHelp("Exception while processing parameter. " & ex.Message)
                    Exit Sub
                End Try
            Next

        Catch ex As Exception
            ShowHelp("Exception while processing the parameters. " & ex.Message)
            Exit Sub
        End Try

        ' Any count other than 0 or 2 is rejected inside ParametersAreOK.
        If iNoParams = 0 Then 'show GUI

            MyProcess = New Process(False)
            MyProcess.Start()

        ElseIf ParametersAreOK(iNoParams) Then 'process as chosen by user

            MyProcess = New Process(True, m_bDevEnv90, m_bDevEnv80)
            MyProcess.Start()

        End If

        If Not MyProcess Is Nothing Then
            MyProcess = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The first argument is compared case-insensitively and sets one version flag. The second is
    ''' lowercased so later Equals checks match: /DevEnv80 /Repair sets m_bDevEnv80 and stores
    ''' /repair.
    ''' </summary>
    Private Function ParametersAreOK(ByVal iCount As Integer) As Boolean

        If iCount > 2 OrElse iCount = 1 Then
            ShowHelp("Incorrect number of parameters.")
            Return False
        End If

        Select Case m_sArgs(1).ToLower()
            Case "/devenv90"
                m_bDevEnv90 = True
            Case "/devenv80"
                m_bDevEnv80 = True
            Case Else
                ShowHelp("Please enter only 'devenv80' or 'devenv90' as first parameter.")
                Return False
        End Select

        If Not (m_sArgs(2).ToLower().Equals("/repair") Or m_sArgs(2).ToLower().Equals("/remove")) Then
            ShowHelp("Please enter only 'repair' or 'remove' as second parameter.")
            Return False
        End If
        m_sArgs(2) = m_sArgs(2).ToLower()

        Return True

    End Function

    Private Sub ShowHelp(Optional ByVal PrecedeWithThisText As String = "")
        ' A non-empty prefix gets a blank line before the syntax text.
        If PrecedeWithThisText.Length > 0 Then PrecedeWithThisText &= vbCrLf & vbCrLf
        MsgBox(PrecedeWithThisText & _
               "Syntax: CommandAssist2k5 /<vsName> /<action>" & _
               Environment.NewLine & Environment.NewLine & _
               "<vsName> can be any of the following:" & _
               Environment.NewLine & "      devenv80" & _
               Environment.NewLine & "      devenv90" & _
               Environment.NewLine & Environment.NewLine & _
               "<action> can be any of the following:" & _
               Environment.NewLine & "      repair" & _
               Environment.NewLine & "      remove" _
               , MsgBoxStyle.Information, "CodeSMART Command Assist")
    End Sub

    ''' <summary>
    ''' Shows the message, the exception text and its stack trace in a modal error box.
    ''' </summary>
    Public Sub ExceptionMessage(ByVal Msg As String, ByVal oE As Exception)
        MessageBox.Show(Msg & vbCrLf & vbCrLf & "Details: " & _
                        oE.Message & vbCrLf & oE.StackTrace, _
                        "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub


End Module
