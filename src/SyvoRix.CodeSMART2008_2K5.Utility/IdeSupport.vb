Imports EnvDTE


''' <summary>
''' Class containing some IDE-related methods and constants
''' </summary>
Public Class IdeSupport
	Inherits Object

	' ********* Collect all supported source code types here **********

	''' <summary>
	''' Enumeration representing code types expected to be passed as the
	''' parameter of the IsSourceCodeSupported() method
	''' </summary>
	Public Enum ESourceCodeType
		esctOther
		esctVBasicOrCSharp
	End Enum

	''' <summary>
	''' Created on first access to VLogger and then shared by every caller.
	''' </summary>
	Private Shared m_SuppGlobal As CyvaTor.CSuppGlobal

	' **************************************************************************

	Private Declare Function GetWindowLong Lib "user32" _
	   Alias "GetWindowLongA" (ByVal hwnd As Integer, _
	   ByVal nIndex As Integer) As Integer

	''' <summary>
	''' Declared read-only property. Only a getter is specified.
	''' In the property procedure the underlying invisible Backing object
	''' is checked before checking the contents of the property. 
	''' If the invisible Backing object is nothing, then the Backing object
	''' is initialized by setting it to an instance of the CSuppGlobal object. The
	''' Property procedure then returns the Backing object's VLogger property.
	''' </summary>
	Public Shared ReadOnly Property VLogger() As AxVisualLogger.VisualLogger
		Get
			If m_SuppGlobal Is Nothing Then
				m_SuppGlobal = New CyvaTor.CSuppGlobal
			End If
			Return m_SuppGlobal.VLogger

		End Get
	End Property

	''' <summary>
	''' Exception class thrown by the methods requiring an active/open 
	''' document but failing to find the source document
	''' </summary>
	Public Class NoActiveDocumentException
		Inherits SyvoRixException

		Public Sub New()
			MyBase.New("No active document")
		End Sub

		Public Sub New(ByVal e As Exception)
			MyBase.New("No active document", e)
		End Sub

	End Class

	Private dteMain As DTE
	Private sAppName As String = ""

	''' <summary>
	''' Overloaded constructor
	''' </summary>
	''' <param name="DteObject">DTE Object</param>
	''' <param name="AppName">Application name (used to access
	''' macro's persistent settings)</param>
	Public Sub New(ByVal DteObject As DTE, ByVal AppName As String)
		dteMain = DteObject
		sAppName = AppName
	End Sub

	''' <summary>
	''' IsModalWindowDisplayed function checks whether any modal
	''' windows/dialogs are currently opened
	''' </summary>
	''' <returns>Value indicating whether the IDE main window is disabled
	''' by a modal window</returns>
	''' <remarks>The function is necessary for macros triggered by
	''' keyboard shortcuts to check the IDE status before processing them
	''' <pre>
	''' Possible usage:
	''' Dim bModal As Boolean
	''' bModal = IsModalWindowDisplayed()
	''' </pre></remarks>
	Public Shared Function IsModalWindowDisplayed(ByVal DteObject As DTE) As Boolean
		Dim bRet As Boolean = False
		Dim nStyle As Integer

		Try
			' If the call fails, nStyle keeps its default of 0 and the function reports no modal
			' window.
			nStyle = GetWindowLong(DteObject.MainWindow.HWnd, (-16))
		Catch ex As Exception
			' keep quiet about any errors
		End Try

		If (nStyle And &H8000000) <> 0 Then
			bRet = True
		End If

		Return bRet
	End Function

	''' <summary>
	''' IsComponentReadOnly function checks whether the VB.NET component
	''' is read-only
	''' </summary>
	''' <returns>Indicates whether the component is read-only or not.</returns>
	''' <remarks>
	''' <pre>
	''' Possible usage:
	''' Dim bROnly As Boolean
	''' bROnly = IsComponentReadOnly(piX)
	''' </pre></remarks>
	Public Shared Function IsComponentReadOnly(ByVal piX As ProjectItem) As Boolean

		Dim bRet As Boolean = False
		Dim docX As Document

		Try
			' Any failure, such as a project item without a document, reads as not read-only.
			bRet = piX.Document.ReadOnly
		Catch ex As Exception
			' keep quiet
		End Try

		Return bRet

	End Function

	''' <summary>
	''' NeedSCCCheckOutNet
	''' <pre>
	''' Possible usage:
	''' Dim bNeedCheckout As Boolean
	''' bNeedCheckout = NeedSCCCheckOutNet(DteObject, ItemName)
	''' </pre></summary>
	''' <param name="DteObject">DTE Object</param>
	''' <param name="ItemName">Name of SCC item</param>
	''' <returns>Boolean type used as a function return code</returns>
	Public Shared Function NeedSCCCheckOutNet(ByVal DteObject As DTE, _
											  ByVal ItemName As String) As Boolean
		Dim bRet As Boolean = False

		Try
			' Only items under source control that are not checked out need a checkout; any
			' error answers False.
			If DteObject.SourceControl.IsItemUnderSCC(ItemName) Then
				bRet = Not DteObject.SourceControl.IsItemCheckedOut(ItemName)
			End If
		Catch ex As Exception
			' keep quiet
		End Try

		Return bRet

	End Function

	''' <summary>
	''' IsSourceCodeSupported checks whether the language of the active
	''' document is one of the known (supported) programming languages
	''' </summary>
	''' <param name="DteObject">DTE Object</param>
	''' <param name="esctX">Language (i.e. source code type) to check</param>
	''' <returns>Value indicating whether the document is supported or not
	''' </returns>
	Public Shared Function IsSourceCodeSupported(ByVal DteObject As DTE, _
		 ByVal esctX As IdeSupport.ESourceCodeType) As Boolean
		Dim bRet As Boolean = False
		Dim docX As Document

		docX = DteObject.ActiveDocument
		' Only a missing active document throws; any other failure, such as an item without a
		' code model, returns False.
		If docX Is Nothing Then
			Throw New NoActiveDocumentException
		End If

		Try
			bRet = _
			  docX.ProjectItem.FileCodeModel.Language =
			  "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Or _
			  docX.ProjectItem.FileCodeModel.Language =
			  "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
		Catch
			bRet = False
		End Try

		Return bRet
	End Function

	''' <summary>
	''' FirstProject function returns the DTE object representing the
	''' first project of the active solution.
	''' <pre>
	''' Possible usage:
	''' Dim pX As EnvDTE.Project
	''' pX = FirstProject()
	''' </pre></summary>
	''' <param name="DteObject">DTE object pointing to the active project</param>
	''' <returns> The first project of the active solution
	''' </returns>
	''' <remarks> This function requires an active project in order to
	''' complete successfully.
	''' </remarks>
	Public Shared Function FirstProject(ByVal DteObject As DTE) As Project

		Dim prjRet As Project = Nothing
		Dim activeProjects As Array = DteObject.ActiveSolutionProjects

		' Returns Nothing when the array is empty.
		If (activeProjects.Length > 0) Then
			prjRet = CType(activeProjects.GetValue(0), Project)
		End If

		Return prjRet
	End Function

	''' <summary>
	''' Creates its own CSuppGlobal for each call instead of using the shared m_SuppGlobal.
	''' </summary>
	Public Shared Function InsureDocumentIsModifiable( _
		ByVal DteObject As DTE, _
		ByVal docX As Document) As Boolean
		' Local variables
		Dim suppGlobal As New CyvaTor.CSuppGlobal
		Dim bRet As Boolean = False

		bRet = suppGlobal.InsureDocumentIsModifiable(DteObject, docX)
		suppGlobal = Nothing

		Return bRet

	End Function

End Class
