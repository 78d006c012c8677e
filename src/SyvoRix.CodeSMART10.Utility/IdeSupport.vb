''' <summary>
''' Shared helpers that query IDE state through the EnvDTE automation model. VLogger creates one
''' shared DraraRen.CSuppGlobalClass on first access and reuses it afterwards, while
''' InsureDocumentIsModifiable creates a fresh instance on every call. Most checks swallow
''' exceptions and fall back to False. A failed GetWindowLong call leaves the style at 0, so the
''' window reads as not modal, and a failed source-control query reads as needing no checkout.
''' IsSourceCodeSupported instead throws NoActiveDocumentException when no document is active, then
''' compares the file code model language against two fixed GUID strings. FirstProject returns
''' Nothing when the solution has no active projects.
''' </summary>
Public Class IdeSupport
    Inherits Object

    Private Shared m_SuppGlobal As DraraRen.CSuppGlobal
    Private dteMain As EnvDTE80.DTE2
    Private sAppName As String = ""
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer

    Public Shared ReadOnly Property VLogger() As AxVisualLogger.VisualLogger
        Get
            If m_SuppGlobal Is Nothing Then
                m_SuppGlobal = New DraraRen.CSuppGlobalClass
            End If
            Return m_SuppGlobal.VLogger
        End Get
    End Property

    Public Sub New(ByVal DteObject As EnvDTE80.DTE2, ByVal AppName As String)
        MyBase.New()
        dteMain = DteObject
        sAppName = AppName
    End Sub

    Public Shared Function IsModalWindowDisplayed(ByVal DteObject As EnvDTE80.DTE2) As Boolean
        Dim bIsModal As Boolean = False
        Dim nStyle As Integer
        Try
            nStyle = GetWindowLong(DteObject.MainWindow.HWnd, -16)
        Catch
        End Try
        If (nStyle And &H8000000) <> 0 Then
            bIsModal = True
        End If
        Return bIsModal
    End Function

    Public Shared Function IsComponentReadOnly(ByVal piX As EnvDTE.ProjectItem) As Boolean
        Dim bReadOnly As Boolean = False
        Try
            bReadOnly = piX.Document.ReadOnly
        Catch
        End Try
        Return bReadOnly
    End Function

    Public Shared Function NeedSCCCheckOutNet(ByVal DteObject As EnvDTE80.DTE2, ByVal ItemName As String) As Boolean
        Dim bNeedSCC As Boolean = False
        Try
            ' You are under source control?
            If DteObject.SourceControl.IsItemUnderSCC(ItemName) Then
                ' Is it checked out?
                bNeedSCC = Not DteObject.SourceControl.IsItemCheckedOut(ItemName)
            End If
        Catch
        End Try
        Return bNeedSCC
    End Function

    Public Shared Function IsSourceCodeSupported(ByVal DteObject As EnvDTE80.DTE2, ByVal esctX As ESourceCodeType) As Boolean
        Dim bSupported As Boolean = False
        Dim docX As EnvDTE.Document
        ' Get the active document
        docX = DteObject.ActiveDocument
        If Not docX Is Nothing Then

        Else
            Throw New NoActiveDocumentException()
        End If

        Try
            ' Validate document language
            bSupported = ((docX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") Or _
                        (docX.ProjectItem.FileCodeModel.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"))
        Catch
            bSupported = False
        End Try

        Return bSupported
    End Function

    Public Shared Function FirstProject(ByVal DteObject As EnvDTE80.DTE2) As EnvDTE.Project
        Dim projX As EnvDTE.Project = Nothing
        Dim projXs As System.Array

        projXs = CType(DteObject.ActiveSolutionProjects, System.Array)
        If projXs.Length > 0 Then
            projX = CType(projXs.GetValue(0), EnvDTE.Project)
        End If
        FirstProject = projX
    End Function

    Public Shared Function InsureDocumentIsModifiable(ByVal DteObject As EnvDTE80.DTE2, ByVal docX As EnvDTE.Document) As Boolean
        Dim csSupp As DraraRen.CSuppGlobal = New DraraRen.CSuppGlobalClass
        Return csSupp.InsureDocumentIsModifiable(DteObject, docX)
    End Function

    Public Enum ESourceCodeType
        esctOther = 0
        esctVBasicOrCSharp = 1
    End Enum

    Public Class NoActiveDocumentException
        Inherits SyvoRixException

        Public Sub New()
            MyBase.New("No active document")
        End Sub

        Public Sub New(ByVal e As Exception)
            MyBase.New("No active document", e)
        End Sub

    End Class

End Class
