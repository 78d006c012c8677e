' Drives the IDE status bar's progress indicator through EnvDTE. Init, or InitSimple, must run
' before any other call, because every other method reads dteMain.StatusBar and fails while
' dteMain is Nothing. InitSimple only stores the DTE object and leaves the counters unchanged.
' Increment and IncrementOnly add to a running value that is capped by the maximum Init sets, and
' Clear hides the bar and zeroes both counters. Errors raised by the status bar itself are
' swallowed.
Option Strict Off
Option Explicit On

Imports EnvDTE
Imports EnvDTE80
Imports System

Public Class IdeStatusBar

    Private dteMain As DTE2
    Private m_StatusValue As Integer
    Private m_StatusMax As Integer

    Public Sub New()

    End Sub

    Public Sub Init(ByVal DTEObject As DTE2, ByVal Max As Integer, ByVal Label As String)
        dteMain = DTEObject
        ' A zero or negative Max becomes 0, so every later positive step overshoots and the bar
        ' never advances.
        If Max > 0 Then
            m_StatusMax = Max
        Else
            m_StatusMax = 0
        End If
        m_StatusValue = 0
        Try
            dteMain.StatusBar.Text = Label
        Catch
        End Try
    End Sub

    Public Sub InitSimple(ByVal DTEObject As DTE2)
        dteMain = DTEObject
    End Sub

    Public Sub Increment(ByVal IncStep As Integer, ByVal Label As String)
        If Not dteMain.StatusBar Is Nothing Then
            ' Still not complete
            If (m_StatusValue + IncStep) <= m_StatusMax Then
                ' Update the indicator
                m_StatusValue += IncStep
                Try
                    dteMain.StatusBar.Progress(True, Label, m_StatusValue, m_StatusMax)
                Catch
                End Try
            End If
        End If
    End Sub

    Public Sub IncrementOnly(ByVal IncStep As Integer)
        Dim szLabel As String = ""
        If Not dteMain.StatusBar Is Nothing Then
            ' Still not complete
            If (m_StatusValue + IncStep) <= m_StatusMax Then
                ' Update the indicator
                m_StatusValue += IncStep
                Try
                    szLabel = dteMain.StatusBar.Text
                Catch
                End Try
                If szLabel.Length = 0 Then
                    szLabel = " "
                End If
                Try
                    dteMain.StatusBar.Progress(True, szLabel, m_StatusValue, m_StatusMax)
                Catch
                End Try
            End If
        End If
    End Sub

    Public Sub SetText(ByVal Text As String)
        If Not dteMain.StatusBar Is Nothing Then
            Try
                dteMain.StatusBar.Text = Text
            Catch
            End Try
        End If
    End Sub

    Public Sub Clear()
        If Not dteMain.StatusBar Is Nothing Then
            Try
                dteMain.StatusBar.Progress(False, "", 0, 0)
                dteMain.StatusBar.Clear()
            Catch
            End Try
            m_StatusMax = 0
            m_StatusValue = 0
        End If
    End Sub


End Class
