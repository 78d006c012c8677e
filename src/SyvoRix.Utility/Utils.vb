Option Explicit On 
Option Strict On

Imports System.Runtime.InteropServices
Imports System

''' <summary>
''' Provides utility methods
''' </summary>
''' <remarks></remarks>
Public Class Utils

    '********************************************************************************
    '** External declarations
    '********************************************************************************

    '** API to get the computer name
    Private Declare Function APIGetComputerName Lib "kernel32" _
      Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer

    '** API to get the user name
    Private Declare Function APIGetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer


    '********************************************************************************
    '** Public interface
    '********************************************************************************

    '** Returns the computer name -------------------------------------------------
    ''' <summary>
    ''' Returns the computer name 
    ''' </summary>
    ''' <returns>Computer Name</returns>
    ''' <remarks></remarks>
    Public Function GetComputerName() As String
        ' The buffer holds 50 characters. nSize goes in as the capacity and comes back as the
        ' length written. A name that does not fit makes the call fail and the result is "".
        Dim sBuffer As String = ""
        Dim sComputerName As String = ""
        '** Allocates receiver string
        sBuffer = Space(50)
        ' Length of receiver string
        Dim nSize As Integer = 50
        '** Gets computer name
        If APIGetComputerName(sBuffer, nSize) > 0 Then
            ' The API writes the name and a Chr(0), and the rest of the padding spaces remain.
            ' Trimming and then cutting at the first Chr(0) leaves only the name.
            sComputerName = sBuffer
            ' Cut exceeding spaces
            sComputerName = RTrim(sComputerName)
            ' Strips the string terminator (Chr(0))
            sComputerName = StripStringTerminator(sComputerName)
        Else
            sComputerName = ""
        End If
        Return sComputerName
    End Function

    '** Returns the user name ----------------------------------------------------
    ''' <summary>
    '''  Returns the user name
    ''' </summary>
    ''' <returns>User name</returns>
    ''' <remarks><code>
    '''  Dim sUser As String = oUtils.GetUserName()
    ''' </code></remarks>
    Public Function GetUserName() As String
        ' Same buffer scheme as GetComputerName: 50 characters, and "" when the call fails.
        Dim sBuffer As String = ""
        Dim sUserName As String = ""
        '** Allocates receiver string
        sBuffer = Space(50)
        ' Length of receiver string
        Dim nSize As Integer = 50
        '** Gets user name
        If APIGetUserName(sBuffer, nSize) > 0 Then
            sUserName = sBuffer
            ' Cut exceeding spaces
            sUserName = RTrim(sUserName)
            ' Strips the string terminator (Chr(0))
            sUserName = StripStringTerminator(sUserName)
        Else
            sUserName = ""
        End If
        Return sUserName
    End Function

    '** Returns the string stripped of its string terminator (Chr(0)) -------------
    ''' <summary>
    '''  Returns the string stripped of its string terminator (Chr(0))
    ''' </summary>
    ''' <param name="sString">String to be stripped</param>
    ''' <returns>System.String</returns>
    ''' <remarks></remarks>
    Public Function StripStringTerminator(ByVal sString As String) As String
        ' Cuts at the first Chr(0), whatever follows: "ab" & Chr(0) & "cd" gives "ab". InStr is
        ' 1-based, hence nZeroPos - 1.
        Dim nZeroPos As Integer = InStr(sString, Chr(0))
        If nZeroPos > 0 Then
            '** Strips the first null in the string
            StripStringTerminator = Left(sString, nZeroPos - 1)
        Else
            '** No string terminator, returns the original string
            StripStringTerminator = sString
        End If
    End Function

    ''' <summary>
    '''  Returns just the file name for the given string
    ''' </summary>
    ''' <param name="sFileName">Full file name</param>
    ''' <returns>File name</returns>
    ''' <remarks><code>
    '''  Dim Name As String = oUtils.GetJustFileName(&quot;c:\atemp\pippo.txt&quot;)
    ''' </code></remarks>
    Public Function GetJustFileName(ByRef sFileName As String) As String
        ' Only backslash counts as a separator, so a path with forward slashes comes back whole.
        Return GetLastSubstring(sFileName, "\")
    End Function
    ''' <summary>
    ''' Returns the last substring after the sDelimitator
    ''' </summary>
    ''' <param name="sString">full String</param>
    ''' <param name="sDelimitator">key </param>
    ''' <returns>the last substring after the sDelimitator</returns>
    ''' <remarks>GetLastSubstring(&quot;c:\test\pippo.txt&quot;, &quot;\&quot;) return pippo.txt</remarks>
    Public Function GetLastSubstring(ByRef sString As String, ByRef sDelimitator As String) As String
        Dim ipos As Integer, prevpos As Integer
        ' Walks to the last occurrence. Example: "c:\test\pippo.txt" has "\" at 3 and 8, so
        ' Right(17 - 8) gives "pippo.txt". With no delimiter prevpos stays 0 and the whole string
        ' is returned.
        ipos = InStr(1, sString, sDelimitator)
        While ipos <> 0
            prevpos = ipos
            ipos = InStr(ipos + 1, sString, sDelimitator)
        End While
        Return Right(sString, sString.Length - prevpos)
    End Function
    ''' <summary>
    '''  Returns the first substring before the sDelimitator
    ''' </summary>
    ''' <param name="sString">full String</param>
    ''' <param name="sDelimitator">key</param>
    ''' <returns>the first substring before the sDelimitator</returns>
    ''' <remarks>GetFirstSubstring(&quot;c:\test\pippo.txt&quot;, &quot;\&quot;) return c:</remarks>
    Public Function GetFirstSubstring(ByRef sString As String, ByRef sDelimitator As String) As String
        On Error Resume Next
        Debug.Assert(False)
        ' With no delimiter the result is "". GetLastSubstring returns the whole string in that
        ' case.
        Dim ipos As Integer = InStr(1, sString, sDelimitator)
        If ipos <> 0 Then
            GetFirstSubstring = Left(sString, ipos - 1)
            Exit Function
        End If
        GetFirstSubstring = ""
    End Function

#Region "String .."
    ''' <summary>
    ''' Return the string stripping the CRLF at the end if present
    ''' </summary>
    ''' <param name="Text"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function StripCrLf(ByVal Text As String) As String
        StripCrLf = Text
        ' Removes one trailing CRLF only. A lone LF or CR stays, and "a" & vbCrLf & vbCrLf keeps
        ' one. Text must not be Nothing, or Length throws.
        If Text.Length >= 2 Then
            If Right(Text, 2).Equals(vbCrLf) = True Then
                StripCrLf = Left(Text, Text.Length - 2)
            End If
        End If
    End Function

#End Region

End Class ' End of class
