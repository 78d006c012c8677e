Option Explicit On 
Option Strict On

Imports EnvDTE
Imports System.Diagnostics

''' <summary>
'''  IdeStatusBar is a helper class, manages safely the IDE StatusBar
''' </summary>
''' <remarks></remarks>
Public Class IdeStatusBar
    Private dteMain As DTE
    Private m_StatusValue As Integer, m_StatusMax As Integer

    '*****************************************************************************
    '** Public complete interface
    '*****************************************************************************


    '** Set status bar's text and initializes progress values ---------------------
	''' <summary>
    '''  Set status bar's text and initializes progress values
	''' </summary>
	''' <param name="DTEObject">DTE interface</param>
	''' <param name="Max">Max vlaue for Progress type statusbar</param>
	''' <param name="Label">Text to be shown</param>
	''' <remarks></remarks>
    Public Sub Init(ByVal DTEObject As DTE, ByVal Max As Integer, ByVal Label As String)
        ' Init or InitSimple must run first, because every other member reads dteMain.StatusBar
        ' and throws on a Nothing dteMain.
        dteMain = DTEObject
        ' A zero or negative Max is stored as 0, so later positive increments never show progress.
        If Max > 0 Then
            m_StatusMax = Max
        Else
            m_StatusMax = 0
        End If
        m_StatusValue = 0
        dteMain.StatusBar.Text = Label
    End Sub

    '*****************************************************************************
    '** Public simple interface
    '*****************************************************************************

    '** Initalize without progress ------------------------------------------------
	''' <summary>
	'''  Initialize, WITHOUT PROGRESS! 
    ''' </summary>
    ''' <param name="DTEObject">DTE Object Interface</param>
    ''' <remarks></remarks>
    Public Sub InitSimple(ByVal DTEObject As DTE)
        ' Progress counters keep their current values, 0 on a new instance, so Increment shows
        ' nothing until Init sets a maximum.
        dteMain = DTEObject
    End Sub

    '** Increments the status bar -------------------------------------------------
    Public Sub Increment(ByVal IncStep As Integer, ByVal Label As String)
        ' If there is no status bar there are no cookies for us
        If dteMain.StatusBar Is Nothing Then
            Exit Sub
        End If
        ' A step that would pass the maximum is dropped, not clamped: Max 10, value 8, step 3
        ' leaves 8 and draws nothing.
        If (m_StatusValue + IncStep) <= m_StatusMax Then
            m_StatusValue += IncStep
            dteMain.StatusBar.Progress(True, Label, m_StatusValue, m_StatusMax)
        End If
    End Sub
	''' <summary>
	''' Increment, manage the Text property from external
    ''' </summary>
    ''' <param name="IncStep">Increment Step</param>
    ''' <remarks></remarks>
    Public Sub IncrementOnly(ByVal IncStep As Integer)
        Dim sText As String = ""
        ' If there is no status bar there are no cookies for us
        If dteMain.StatusBar Is Nothing Then
            Exit Sub
        End If
        If (m_StatusValue + IncStep) <= m_StatusMax Then
            m_StatusValue += IncStep
            ' Reuses the current text so a label set elsewhere stays visible. A failing Progress
            ' call is ignored.
            sText = dteMain.StatusBar.Text
            If sText.Length = 0 Then
                ' Windows XP wants a non-empty label text
                sText = " "
            End If
            Try
                dteMain.StatusBar.Progress(True, sText, m_StatusValue, m_StatusMax)
            Catch
            End Try
        End If
    End Sub

    '** Set the given text --------------------------------------------------------
	''' <summary>
	''' Set the given test in the StatusBar
	''' </summary>
	''' <param name="Text">Text to be shown</param>
	''' <remarks></remarks>
    Public Sub SetText(ByVal Text As String)
        ' If there is no status bar there are no cookies for us
        If dteMain.StatusBar Is Nothing Then
            Exit Sub
        End If

        Try
            dteMain.StatusBar.Text = Text
        Catch ex As System.Exception
            Debug.Assert(False)
        End Try
    End Sub

    '** Resets fields -------------------------------------------------------------
	''' <summary>
	''' Reset Statusbar
	''' </summary>
	''' <remarks></remarks>
    Public Sub Clear()
        ' If there is no status bar there are no cookies for us
        If dteMain.StatusBar Is Nothing Then
            Exit Sub
        End If
        ' Clear the progress bar
        dteMain.StatusBar.Progress(False, "", 0, 0)
        dteMain.StatusBar.Clear()
        ' Counters reset, so increments do nothing until Init sets a new maximum.
        m_StatusMax = 0
        m_StatusValue = 0
    End Sub

End Class ' End of class
