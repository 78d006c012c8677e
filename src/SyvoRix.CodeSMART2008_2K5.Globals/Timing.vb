' Accumulates elapsed milliseconds over repeated sessions from Environment.TickCount. SetOn
' records a start and counts the session, SetOff adds the interval since then, and calling SetOn
' while running restarts the interval.
Option Explicit On
Option Strict On
Imports System.Environment
Imports CyvaTor

Public Class Timing
    Private _iEllapsed As Integer
    Private _iStart As Integer
    Private _iSessionCounter As Integer
    Private _bRunning As Boolean
    Public Sub New()
        Reset()
    End Sub
    ' Restore to uninitialized state
    Public Sub Reset()
        _iEllapsed = 0
        _iStart = 0
        _iSessionCounter = 0
        _bRunning = False
    End Sub
    ' Start timing session
    Public Sub SetOn()
        _iStart = TickCount
        _bRunning = True
        _iSessionCounter += 1
    End Sub
    ' Stop timing session
    Public Sub SetOff()
        If _bRunning Then
            ' Adding 2^32 and then taking Mod 2^32 survives the tick counter wrapping: a start of
            ' 2147483642 and an end of -2147483644 give 10.
            _iEllapsed += CInt((CLng(TickCount) - _iStart + &H100000000L) Mod &H100000000L)
            _iStart = 0
            _bRunning = False
        End If
    End Sub
    ' Expose elapsed time and sessions count
    Public ReadOnly Property Milliseconds() As Integer
        Get
            Return _iEllapsed
        End Get
    End Property
    Public ReadOnly Property TimesStarted() As Integer
        Get
            Return _iSessionCounter
        End Get
    End Property
End Class
