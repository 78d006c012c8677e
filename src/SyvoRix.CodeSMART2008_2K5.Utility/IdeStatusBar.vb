Imports EnvDTE

''' <summary>
''' Class built to simplify IDE status bar programming
''' </summary>
Public Class IdeStatusBar
Inherits Object

	''' <summary>
	''' Set by Init or InitSimple; the other methods use it directly, so one of those must run
	''' first.
	''' </summary>
	Private dteMain As DTE
	Private m_StatusValue As Integer
	Private m_StatusMax As Integer

	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Initializes the status bar object
	''' </summary>
	''' <param name="DTEObject">DTE Object</param>
	''' <param name="Max">Maximum value</param>
	''' <param name="Label">Text label associated with the status bar</param>
	Public Sub Init(ByVal DTEObject As DTE, _
					ByVal Max As Integer, _
					ByVal Label As String)
		dteMain = DTEObject

		' A non-positive Max becomes 0, so every later positive step is ignored.
		If (Max > 0) Then
			m_StatusMax = Max
		Else
			m_StatusMax = 0
		End If

		m_StatusValue = 0

		Try
			dteMain.StatusBar.Text = Label
		Catch ex As Exception
			' keep quiet about any errors
		End Try
	End Sub

	''' <summary>
	''' Overloaded initializer
	''' </summary>
	''' <param name="DTEObject">DTE Object</param>
	''' <remarks>This version of the Init() method simply initializes
	''' the DTE Object in the object data</remarks>
	Public Sub InitSimple(ByVal DTEObject As DTE)
		dteMain = DTEObject
	End Sub

	''' <summary>
	''' Increments the status bar level
	''' </summary>
	''' <param name="IncStep">Increment step</param>
	''' <param name="Label">Status bar label</param>
	Public Sub Increment(ByVal IncStep As Integer, _
						 ByVal Label As String)
		Dim sStatusLabel As String

		' A step that would pass the maximum is dropped, not clamped: with Max 10 and value 8,
		' a step of 3 leaves the value at 8.
		If Not dteMain.StatusBar Is Nothing AndAlso _
		   (m_StatusValue + IncStep) <= m_StatusMax Then

			m_StatusValue = m_StatusValue + IncStep
			Try
				dteMain.StatusBar.Progress(True, Label, m_StatusValue, m_StatusMax)
			Catch ex As Exception
				' keep quiet about any errors
			End Try
		End If
	End Sub

	''' <summary>
	''' Increments the status bar level
	''' </summary>
	''' <param name="IncStep">Increment step</param>
	''' <remarks>Does not affect the label</remarks>
	Public Sub IncrementOnly(ByVal IncStep As Integer)
		Dim sStatusLabel As String

		sStatusLabel = ""

		If Not dteMain.StatusBar Is Nothing AndAlso _
		   (m_StatusValue + IncStep) <= m_StatusMax Then

			m_StatusValue = m_StatusValue + IncStep

			Try
				sStatusLabel = dteMain.StatusBar.Text
			Catch ex As Exception
				' keep quiet about any errors
			End Try

			' The label passed to Progress is never empty.
			If sStatusLabel.Length = 0 Then
				sStatusLabel = " "
			End If

			Try
				dteMain.StatusBar.Progress(True, sStatusLabel, _
										   m_StatusValue, m_StatusMax)
			Catch ex As Exception
				' keep quiet about any errors
			End Try
		End If
	End Sub

	''' <summary>
	''' Sets status bar text
	''' </summary>
	''' <param name="Text">Text to display in the status bar</param>
	Public Sub SetText(ByVal Text As String)
		If Not dteMain.StatusBar Is Nothing Then
			Try
				dteMain.StatusBar.Text = Text
			Catch ex As Exception
				' keep quiet about any errors
			End Try
		End If
	End Sub

	''' <summary>
	''' Clears and resets the Status bar
	''' </summary>
	Public Sub Clear()
		If Not dteMain.StatusBar Is Nothing Then
			Try
				dteMain.StatusBar.Progress(False, "", 0, 0)
				dteMain.StatusBar.Clear()
			Catch ex As Exception
				' keep quiet about any errors
			End Try

			' The counters are reset only when a status bar object is present.
			m_StatusMax = 0
			m_StatusValue = 0
		End If
	End Sub
End Class
