Option Explicit On 
Option Strict On

Imports EnvDTE
Imports AxVisualLogger
Imports SolvaRen
Imports System.Diagnostics

''' <summary>
'''  IdeSupport is an helper class. Contains utilities to handle VS.NET specific stuff
''' </summary>
''' <remarks></remarks>
Public Class IdeSupport

    ''' <summary>
    ''' Shared by all instances. It is created on first VLogger access and reused afterwards.
    ''' </summary>
    Private Shared m_SuppGlobal As CSuppGlobal 
    ''' <summary>
	''' get the VisualLogger interface
	''' </summary>
    Public Shared ReadOnly Property VLogger() As VisualLogger
        Get
            If m_SuppGlobal Is Nothing Then
                m_SuppGlobal = New CSuppGlobal
            End If
            Return m_SuppGlobal.VLogger
        End Get
    End Property


    Private dteMain As DTE
    Private sAppName As String = ""

    '** API to read a window's attributes
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Integer) As Integer

    Public Sub New(ByVal DteObject As DTE, ByVal AppName As String)
        Debug.Assert(Not DteObject Is Nothing)
        dteMain = DteObject
        sAppName = AppName
    End Sub

    '*****************************************************************************
    '** Public shared interface
    '*****************************************************************************

    '** Returns TRUE if a modal window is displayed -------------------------------
    ''' <summary>
    '''  Returns TRUE if a modal window is displayed
    ''' </summary>
    ''' <param name="DteObject">DTE Object reference</param>
    ''' <returns>True if modal window</returns>
    ''' <remarks></remarks>
    Public Shared Function IsModalWindowDisplayed(ByVal DteObject As DTE) As Boolean
        Dim bModalWindowDisplayed As Boolean = False
        Dim nStyle As Integer
        '** Reads main IDE window's style
        Try
            ' -16 is GWL_STYLE. If the main window cannot be read, nStyle stays 0 and the function
            ' reports no modal window.
            nStyle = GetWindowLong(DteObject.MainWindow.HWnd, -16)    ' GWL_STYLE
        Catch ex As Exception
        End Try

        '** Checks if disabled
        If (nStyle And &H8000000) <> 0 Then
            ' The bit tested above is WS_DISABLED. The IDE main window is disabled while a modal
            ' dialog it owns is open.
            bModalWindowDisplayed = True
        End If
        IsModalWindowDisplayed = bModalWindowDisplayed
    End Function

    ''' <summary>
    '''  Checks if read only
    ''' </summary>
    ''' <param name="piX">ProjectItem element</param>
    ''' <returns>True if read only</returns>
    ''' <remarks></remarks>
    Public Shared Function IsComponentReadOnly(ByVal piX As ProjectItem) As Boolean
        ' Any exception from Document leaves the result False, so the item is treated as writable.
        Dim bReadOnly As Boolean = False
        Try
            '** In some weird cases Document throws exceptions
            bReadOnly = piX.Document.ReadOnly
        Catch ex As Exception
        End Try
        Return bReadOnly
    End Function

    ''' <summary>
    ''' Checks if a SCC check out is needed:
    ''' the given item is under SCC and not checked out
    ''' </summary>
    ''' <param name="DteObject">Dte object</param>
    ''' <param name="ItemName">.Net Item name to be checked</param>
    ''' <returns>True if SCC acquisition needed</returns>
    ''' <remarks></remarks>
    Public Shared Function NeedSCCCheckOutNet(ByVal DteObject As EnvDTE.DTE, ByVal ItemName As String) As Boolean
        Dim bNeeded As Boolean = False
        Try
            ' Items not under source control never need a checkout. Any source control error also
            ' yields False.
            If DteObject.SourceControl.IsItemUnderSCC(ItemName) Then
                bNeeded = Not DteObject.SourceControl.IsItemCheckedOut(ItemName)
            End If
        Catch ex As Exception
        End Try
        Return bNeeded
    End Function

    ''' <summary>
    '''  Source code types
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ESourceCodeType
        esctOther               ' Other language (IDL, Html, Xml, Bmp)
        esctVBasicOrCSharp      ' Visual Basic or CSharp code
    End Enum
    ''' <summary>
    ''' Checks if the language of the active document is supported; Returns true for VBasic and CSharp
    ''' </summary>
    ''' <param name="DteObject"></param>
    ''' <param name="esctX">Items to be checked</param>
    ''' <returns>True if the active document's language is supported</returns>
    ''' <remarks></remarks>
    Public Shared Function IsSourceCodeSupported( _
        ByVal DteObject As DTE, ByVal esctX As ESourceCodeType) As Boolean
        Dim bSupported As Boolean = False
        ' Throws NoActiveDocumentException when nothing is open. Any failure reading the code
        ' model, such as a document without one, only returns False.
        Dim docX As Document = DteObject.ActiveDocument
        If docX Is Nothing Then
            Throw New NoActiveDocumentException
        End If
        Try
            ' Accepts exactly the two language GUIDs compared here. Any other
            ' FileCodeModel.Language gives False.
            bSupported = _
            (docX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Or docX.ProjectItem.FileCodeModel.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
        Catch ex As System.Exception
            bSupported = False
        End Try
        Return bSupported
    End Function

    ''' <summary>
    '''  Returns the first available project in the solution
    ''' </summary>
    ''' <param name="DteObject">Actual Dte Object</param>
    ''' <returns>The first available project in the selected solution</returns>
    ''' <remarks></remarks>
    Public Shared Function FirstProject(ByVal DteObject As DTE) As EnvDTE.Project
        Dim projX As EnvDTE.Project = Nothing
        ' return the first available project in the solution
        Dim oProjects As Array = CType(DteObject.ActiveSolutionProjects, Array)
        If oProjects.Length > 0 Then
            projX = CType(oProjects.GetValue(0), EnvDTE.Project)
        End If
        Return projX
    End Function

    ''' <summary>
    ''' Check if document source control status, the possibility to modifing and try to checkout is file is not under SourceControl
    ''' </summary>
    ''' <param name="DteObject">Dte Object</param>
    ''' <param name="docX">Document to be checked</param>
    ''' <returns>TRUE if document is ready to be modified</returns>
    ''' <remarks></remarks>
    Public Shared Function InsureDocumentIsModifiable(ByVal DteObject As DTE, ByVal docX As Document) As Boolean
        ' Uses a new CSuppGlobal per call, separate from the shared instance behind VLogger.
        Dim oSupp As New CSuppGlobal
        InsureDocumentIsModifiable = oSupp.InsureDocumentIsModifiable(DteObject, docX)
        oSupp = Nothing
    End Function

#Region "Exceptions"

    '** Thrown when no active document is found
    Public Class NoActiveDocumentException : Inherits SyvoRixException
        Public Sub New()
            ' Fixed message. The overload below keeps the cause as InnerException.
            MyBase.New("No active document")
        End Sub
        Public Sub New(ByVal e As Exception)
            MyBase.New("No active document", e)
        End Sub
    End Class

#End Region

End Class ' End of class
