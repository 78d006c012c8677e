' Wraps two Win32 name lookups and provides small string helpers for paths and text.
' GetComputerName and GetUserName each pass a 50-space buffer to the ANSI API. They then trim
' trailing spaces and cut at the first null character via StripStringTerminator, and a failed call
' yields an empty string. The substring helpers search with 1-based InStr, where 0 means the
' delimiter was not found.
Imports System.Runtime.InteropServices
Imports EnvDTE


Public Class Utils
    Public Function GetComputerName() As String
        Dim lpBuffer As String
        Dim lpnSize As Integer
        Dim sRes As String
        lpBuffer = ""
        sRes = ""
        lpBuffer = Space(50)
        lpnSize = 50
        ' The API returns nonzero on success and reads the buffer capacity, 50 characters, from
        ' nSize.
        If APIGetComputerName(lpBuffer, lpnSize) > 0 Then
            sRes = lpBuffer
            sRes = RTrim(sRes)
            sRes = StripStringTerminator(sRes)
        Else
            sRes = ""
        End If
        GetComputerName = sRes
    End Function

    Public Function GetUserName() As String
        Dim lpBuffer As String
        Dim lpnSize As Integer
        Dim sRes As String
        lpBuffer = ""
        sRes = ""
        lpBuffer = Space(50)
        lpnSize = 50
        If APIGetUserName(lpBuffer, lpnSize) > 0 Then
            sRes = lpBuffer
            sRes = RTrim(sRes)
            sRes = StripStringTerminator(sRes)
        Else
            sRes = ""
        End If
        GetUserName = sRes
    End Function

    ''' <summary>
    ''' For "abc" &amp; Chr(0) &amp; "xyz", InStr gives 4, so Left keeps 3 characters, "abc"; a
    ''' string with no null comes back unchanged.
    ''' </summary>
    Public Function StripStringTerminator(ByVal sString As String) As String
        Dim lPos As Integer
        lPos = InStr(sString, Chr(0))
        If (lPos > 0) Then
            StripStringTerminator = Left(sString, lPos - 1)
        Else
            StripStringTerminator = sString
        End If
    End Function

    Public Function GetJustFileName(ByRef sFileName As String) As String
        GetJustFileName = GetLastSubstring(sFileName, "\")
    End Function

    ''' <summary>
    ''' Keeps the position of the last delimiter match; if there is none, pos2 stays 0 and the whole
    ''' string is returned. For "C:\a\b.txt" the last "\" is at 5, so Right takes 10-5=5 characters,
    ''' "b.txt".
    ''' </summary>
    Public Function GetLastSubstring(ByRef sString As String, ByRef sDelimitator As String) As String
        Dim pos As Integer
        Dim pos2 As Integer
        pos = InStr(1, sString, sDelimitator)
        Do While pos <> 0
            pos2 = pos
            pos = InStr(pos + 1, sString, sDelimitator)
        Loop
        GetLastSubstring = Right(sString, sString.Length - pos2)
    End Function

    Public Function GetFirstSubstring(ByRef sString As String, ByRef sDelimitator As String) As String
        On Error Resume Next
        Dim pos As Integer
        pos = InStr(1, sString, sDelimitator)
        ' For "key=value" and "=", pos is 4, giving "key"; with no delimiter the result is empty,
        ' unlike GetLastSubstring, which returns the whole string.
        If (pos <> 0) Then
            GetFirstSubstring = Left(sString, pos - 1)
        Else
            GetFirstSubstring = ""
        End If
    End Function

    Public Function StripCrLf(ByVal Text As String) As String
        StripCrLf = Text
        If Text.Length >= 2 Then
            ' Only one trailing CrLf is removed, and text shorter than two characters is returned
            ' as is.
            If Right(Text, 2).Equals(vbCrLf) Then Text = Left(Text, Text.Length - 2)
        End If
        StripCrLf = Text
    End Function

    ''' <summary>
    ''' ANSI variant: lpBuffer must already hold room for the name, and nSize carries that room in
    ''' and the written length out.
    ''' </summary>
    Private Declare Function APIGetComputerName Lib "kernel32" Alias "GetComputerNameA" _
                            (ByVal lpBuffer As String, _
                            ByRef nSize As Integer) _
                            As Integer

    Private Declare Function APIGetUserName Lib "advapi32.dll" Alias "GetUserNameA" _
                        (ByVal lpBuffer As String, _
                        ByRef nSize As Integer) _
                        As Integer
End Class
