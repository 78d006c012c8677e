' String and environment helpers. GetComputerName and GetUserName call the ANSI Win32 functions
' with a 50-character buffer filled with spaces, then trim trailing spaces and cut at the first
' null, so only the returned name remains. Either one yields an empty string when the call fails.
' The substring helpers split on a delimiter using one-based InStr positions.
Option Strict On

Imports Microsoft.VisualBasic

Imports System
Imports System.Runtime.InteropServices

Public Class Utils

    Public Sub New()
        MyBase.New()
    End Sub

    Private Declare Function APIGetComputerName Lib "kernel32" Alias "GetComputerNameA" ( _
        ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    Private Declare Function APIGetUserName Lib "advapi32.dll" Alias "GetUserNameA" ( _
        ByVal lpBuffer As String, ByRef nSize As Integer) As Integer

    Public Function GetComputerName() As String
        Dim sBuffer As String = ""
        Dim sComputerNameX As String = ""
        Dim nSizeX As Integer

        sBuffer = Space(50)
        nSizeX = 50

        If APIGetComputerName(sBuffer, nSizeX) > 0 Then
            sComputerNameX = sBuffer
            sComputerNameX = RTrim(sComputerNameX)
            sComputerNameX = StripStringTerminator(sComputerNameX)
        Else
            sComputerNameX = ""
        End If

        GetComputerName = sComputerNameX
    End Function

    Public Function GetUserName() As String
        Dim sBuffer As String = ""
        Dim sUserNameX As String = ""
        Dim nCount As Integer

        sBuffer = Space(50)
        nCount = 50

        If APIGetUserName(sBuffer, nCount) > 0 Then
            sUserNameX = sBuffer
            sUserNameX = RTrim(sUserNameX)
            sUserNameX = StripStringTerminator(sUserNameX)
        Else
            sUserNameX = ""
        End If

        GetUserName = sUserNameX
    End Function

    Public Function StripStringTerminator(ByVal sString As String) As String
        Dim intZeroPos As Integer

        ' Look for a null char 
        intZeroPos = InStr(sString, vbNullChar)

        ' If found...
        If intZeroPos > 0 Then
            ' use LEFT$ to strip the string 
            StripStringTerminator = Left$(sString, intZeroPos - 1)
        Else
            ' use as is 
            StripStringTerminator = sString
        End If
    End Function

    Public Function GetJustFileName(ByRef sFileName As String) As String
        GetJustFileName = GetLastSubstring(sFileName, "\")
    End Function


    Public Function GetLastSubstring(ByRef sString As String, ByRef sDelimitator As String) As String
        Dim nPos As Integer
        Dim nLastPos As Integer

        nPos = InStr(1, sString, sDelimitator)
        Do While nPos <> 0
            nLastPos = nPos
            nPos = InStr(nPos + 1, sString, sDelimitator)
        Loop

        ' nLastPos stays 0 when the delimiter is absent, so the whole string is returned; for
        ' "C:\a\b.txt" the last backslash is at 5, giving the 5 rightmost characters "b.txt".
        GetLastSubstring = Right(sString, sString.Length - nLastPos)
    End Function

    Public Function GetFirstSubstring(ByRef sString As String, ByRef sDelimitator As String) As String
        On Error Resume Next
        Dim nPos As Integer

        nPos = InStr(1, sString, sDelimitator)

        ' Unlike GetLastSubstring, a missing delimiter returns an empty string, and so does a
        ' delimiter at position 1.
        If nPos <> 0 Then
            GetFirstSubstring = Left(sString, nPos - 1)
            Exit Function
        End If

        GetFirstSubstring = ""
    End Function

    Public Function StripCrLf(ByVal Text As String) As String
        StripCrLf = Text
        ' Only one trailing CR LF pair is removed; text ending in a bare LF is returned unchanged,
        ' and text ending in two pairs keeps the first.
        If Text.Length >= 2 Then
            If Right(Text, 2).Equals(Microsoft.VisualBasic.vbCrLf) Then
                Text = Left(Text, Text.Length - 2)
                StripCrLf = Text
            End If
        End If
    End Function

End Class
