' Manages a CPreviewXML COM object, created on demand, and the tool window it supplies.
' ShowResults and ShowLastUsedPane create the object through InsureCreated, store its window and
' set the window's tab picture. Update, Clear and filtered code-window messages are passed on only
' while that window is visible. Shutdown releases only the COM object. CloseWindows closes the
' window first and then calls Shutdown.
Option Explicit On
Option Strict On
Imports System.Web
Imports System.Runtime.InteropServices

Imports AxCsPreviewXmlNet2K5
Imports CyvaTor

Namespace SubsystemPreviewXML
Public Class PreviewXML

    ' Base interface
    Private m_PreviewXMLCOM As CPreviewXML = Nothing
    Private dteMain As EnvDTE.DTE
    Private addinMain As EnvDTE.AddIn
    Private oAppSettings_HKCU As CyvaTor.CAppSettings
    Private oAppSettings_HKLM As CyvaTor.CAppSettings
    ' XML-CR window:
    Private WithEvents oCodeWindowHook As CCodeWndHandler

    ''' <summary>
    ''' Tool window taken from the COM object. IsVisible, and through it Update, Clear and message
    ''' forwarding, depend on it.
    ''' </summary>
    Private m_wndXML As EnvDTE.Window = Nothing
    Private m_oGotFocus As EnvDTE.Window

    Private m_oCodeEngine As CyvaTor.CCodeEngine
    Private Shadows Const S_MUST_OPEN_VBCS_DOC As String = "You must open a Visual Basic or C# code document before using this tool."

    Private Declare Function GetFocus Lib "user32" () As Integer
    Private Declare Function GetParent Lib "user32.dll" (ByVal hwnd As Integer) As Integer
    Private Declare Function SetFocus Lib "user32.dll" (ByVal hwnd As Integer) As Integer
    Private Declare Function GetClassName Lib "user32.dll" Alias "GetClassNameW" (ByVal hwnd As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpClassName As String, ByVal nMaxCount As Integer) As Integer

    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

    Public Sub New(ByVal DTEObject As EnvDTE.DTE, _
                   ByVal AddInObject As EnvDTE.AddIn, _
                   ByVal AppObject_HKCU As CyvaTor.CAppSettings, _
                   ByVal AppObject_HKLM As CyvaTor.CAppSettings, _
                   ByVal CWHook As CyvaTor.CCodeWndHandler, _
                   ByVal oCodeEngine As CyvaTor.CCodeEngine)

        dteMain = DTEObject
        addinMain = AddInObject
        oAppSettings_HKCU = AppObject_HKCU
        oAppSettings_HKLM = AppObject_HKLM
        oCodeWindowHook = CWHook
        m_oCodeEngine = oCodeEngine
    End Sub

    ''' <summary>
    ''' The setter can replace the window, but the next creation in InsureCreated overwrites it with
    ''' the COM object's window.
    ''' </summary>
    Public Property Window() As EnvDTE.Window
        Get
            Window = Me.m_wndXML
        End Get
        Set(ByVal wndXML As EnvDTE.Window)
            Me.m_wndXML = wndXML
        End Set
    End Property

    ''' <summary>
    ''' Reports the COM object's own Visible flag, and False before creation. IsVisible checks the
    ''' tool window instead.
    ''' </summary>
    Public ReadOnly Property Visible() As Boolean
        Get
            Dim bRetVal As Boolean = False

            If Me.m_PreviewXMLCOM Is Nothing = False Then
                bRetVal = Me.m_PreviewXMLCOM.Visible

            End If

            Visible = bRetVal
        End Get
    End Property

    ''' <summary>
    ''' Releases the COM object but keeps m_wndXML, so IsVisible and AutoHides still refer to the
    ''' old window.
    ''' </summary>
    Public Sub Shutdown()

        If Me.m_PreviewXMLCOM Is Nothing = False Then
            Me.m_PreviewXMLCOM.Shutdown()
            Me.m_PreviewXMLCOM = Nothing
        End If

    End Sub

    ''' <summary>
    ''' True only while the COM object exists, meaning between a successful InsureCreated and the
    ''' next Shutdown.
    ''' </summary>
    Public Function IsCreated() As Boolean
        Dim bX As Boolean

        bX = Me.m_PreviewXMLCOM Is Nothing = False

        Return bX

    End Function

    ''' <summary>
    ''' False when no window has been obtained yet.
    ''' </summary>
    Public Function IsVisible() As Boolean
        Dim bX As Boolean

        If Me.m_wndXML Is Nothing = False Then
            bX = Me.m_wndXML.Visible
        Else
            bX = False
        End If

        Return bX
    End Function

    ''' <summary>
    ''' Closes the window, saving changes, and hides it. Then it releases the COM object through
    ''' Shutdown.
    ''' </summary>
    Public Sub CloseWindows()

        If Me.m_wndXML Is Nothing = False Then
            Me.m_wndXML.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
            Me.m_wndXML.Visible = False

        End If
        Me.Shutdown()
    End Sub

    Public Sub ResetCaptions()

        If Me.m_wndXML Is Nothing = False Then
            Me.m_wndXML.Caption = "XML Comments Preview - by CodeSMART"
        End If

    End Sub

    ''' <summary>
    ''' Creates the objects if they are missing. Show is skipped when creation left no COM object.
    ''' </summary>
    Public Sub ShowResults()

        Me.InsureCreated()

        If Me.m_PreviewXMLCOM Is Nothing = False Then
            Me.m_PreviewXMLCOM.Show()
        End If

    End Sub

    ''' <summary>
    ''' Does the same as ShowResults. ShowResults calls InsureCreated again, which returns at once
    ''' because the object now exists.
    ''' </summary>
    Public Sub ShowLastUsedPane()

        Me.InsureCreated()

        If Me.m_PreviewXMLCOM Is Nothing = False Then
            Me.ShowResults()
        End If

    End Sub

    ''' <summary>
    ''' Does nothing while the window is hidden or absent, or before creation. Otherwise it asks the
    ''' COM object to update with a Nothing argument.
    ''' </summary>
    Public Sub Update()
        If Me.IsVisible = False Then
            Exit Sub
        End If

        If Me.m_PreviewXMLCOM Is Nothing = False Then
            Me.m_PreviewXMLCOM.Update(Nothing)
        End If

    End Sub

    Public Sub Clear()
        If Me.IsVisible = False Then
            Exit Sub
        End If

        If Me.m_PreviewXMLCOM Is Nothing = False Then
            Me.m_PreviewXMLCOM.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The getter returns False, the Boolean default, when there is no window.
    ''' </summary>
    Public Property AutoHides() As Boolean
        Get
            If Me.m_wndXML Is Nothing = False Then
                AutoHides = Me.m_wndXML.AutoHides
            End If

        End Get
        Set(ByVal Value As Boolean)

            If Me.m_wndXML Is Nothing = False Then
                Me.m_wndXML.AutoHides = Value
            End If

        End Set
    End Property

    ' --- Private subs
    Private Sub InsureCreated()
        ' A Static local keeps its value per instance across calls, so later calls create the
        ' objects again only when no preview object exists, as after Shutdown.
        Static Shared_bHasBeenCreated As Boolean

        ' On the first call the flag is False, so the objects are created. After Shutdown sets the
        ' object to Nothing, the next call creates them again even though the flag is True.
        If Shared_bHasBeenCreated = True AndAlso Me.m_PreviewXMLCOM Is Nothing = False Then
            Exit Sub
        End If

        Try
            Me.m_PreviewXMLCOM = New CPreviewXML
            ' Initialize the COM manager
            m_PreviewXMLCOM.Init(Me.dteMain, Me.addinMain, Me.oAppSettings_HKCU, Me.oAppSettings_HKLM, Me.m_oCodeEngine)
            ' The tab picture is set only when the COM object supplied a window. A failure there
            ' is reported without undoing creation.
            Me.m_wndXML = m_PreviewXMLCOM.WindowObject

            If Me.m_wndXML Is Nothing = False Then
                Try
                    Globals.CbrButtonInitializer.SetWindowTabPicture(Me.m_wndXML, Globals.EResImage.eciPreviewXML)

                Catch eX As Exception
                    Globals.Utils.ExceptionMessage("Exception while setting the 'XML Comments Preview' tab image.", eX)
                End Try
            End If

        Catch eX As Exception
            Globals.Utils.ExceptionMessage("Exception while creating the 'XML Comments Preview' objects.", eX)

        End Try

        ' Set even after a failed creation; only a missing preview object makes it try again.
        Shared_bHasBeenCreated = True
    End Sub

    ''' <summary>
    ''' Passes on message 514, and messages 256 or 257 whose wParam is one of 33, 34, 37, 38, 39 or
    ''' 40. For example, 256 with wParam 40 is passed on, while 256 with wParam 65 is not.
    ''' </summary>
    Private Sub oCodeWindowHook_CodeWindowMessage(ByVal MsgVal As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByRef lplRetVal As Integer) Handles oCodeWindowHook.CodeWindowMessage
        Dim bX As Boolean = False

        If MsgVal = 514 Then
            bX = True
        ElseIf MsgVal = 256 Or MsgVal = 257 Then
            bX = wParam = 40 Or wParam = 37 Or wParam = 34 Or wParam = 33 Or wParam = 39 Or wParam = 38
        End If

        If bX = True Then
            If Me.IsVisible = False Then
                Exit Sub
            End If

            ' Messages are held back while IntelliType is visible, even when the preview window is
            ' showing.
            If Globals.Utils.IsIntelliTypeVisible = True Then
                Exit Sub
            End If

            If Me.m_PreviewXMLCOM Is Nothing = False Then
                Me.m_PreviewXMLCOM.CodeWindowMessage(MsgVal, wParam, lParam, lplRetVal)
            End If
        End If
    End Sub

    Public Sub NewWindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window)

    End Sub

    ' --- Event handlers
    Private Sub oTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
    End Sub

End Class

End Namespace
