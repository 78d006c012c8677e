' Manages the XML comments preview: a COM object that renders the preview and the IDE tool window
' that object supplies. InsureCreated builds the COM object lazily when ShowResults or
' ShowLastUsedPane is called. Shutdown or CloseWindows releases it, after which the next show
' builds it again. Update and Clear act only while the tool window is visible. Messages from the
' hooked code window are filtered to one mouse message and navigation keys, then forwarded to the
' COM object only while the preview is shown and neither the text suggestion list nor the other
' popup is open.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel.Design
Imports Microsoft.VisualBasic

Imports EnvDTE

Imports SolvaRen

Imports SyvoRix.CodeSMART2008_2K3.Globals.Utils
Imports SyvoRix.CodeSMART2008_2K3.Various.SubsystemTextSuggest.TextSuggest

Namespace SubsystemPreviewXML
Public Class PreviewXML
    ''' <summary>
    ''' Declared WithEvents so oCodeWindowHook_CodeWindowMessage receives the messages of the hook
    ''' passed to New.
    ''' </summary>
    Private WithEvents oCodeWindowHook As SolvaRen.CCodeWndHandler
    ''' <summary>
    ''' Nothing until InsureCreated runs and again after Shutdown; IsCreated and most methods test
    ''' it before use.
    ''' </summary>
    Private m_PreviewXMLCOM As AxCsPreviewXmlNet2K3.CPreviewXML = Nothing
    Private dteMain As EnvDTE.DTE
    Private addinMain As EnvDTE.AddIn
    Private oAppSettings_HKCU As SolvaRen.CAppSettings
    Private oAppSettings_HKLM As SolvaRen.CAppSettings
    ''' <summary>
    ''' Tool window obtained from the COM object; InsureCreated overwrites whatever the Window
    ''' property set earlier.
    ''' </summary>
    Private m_wndXML As EnvDTE.Window = Nothing

    Private m_oGotFocus As EnvDTE.Window

    ''' <summary>
    ''' Set from outside through the TextSuggest property; while its list is visible, code window
    ''' messages are not forwarded.
    ''' </summary>
    Private m_oTextSuggest As SubsystemTextSuggest.TextSuggest
    Private Const S_MUST_OPEN_VBCS_DOC As String = _
        "You must open a Visual Basic or C# code document before using this tool."

#Region " Win32 API declarations (GetFocus, GetParent) "
    Private Declare Function GetFocus Lib "user32" () As Integer
    Private Declare Function GetParent Lib "user32.dll" (ByVal hwnd As Integer) As Integer
    Private Declare Function SetFocus Lib "user32.dll" (ByVal hwnd As Integer) As Integer
    Private Declare Function GetClassName Lib "user32.dll" Alias "GetClassNameW" (ByVal hwnd As Integer, ByVal lpClassName As String, _
                            ByVal nMaxCount As Int32) As Int32

    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)
#End Region

    Public Sub New(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppObject_HKCU As SolvaRen.CAppSettings, ByVal AppObject_HKLM As SolvaRen.CAppSettings, ByVal CWHook As SolvaRen.CCodeWndHandler)
        MyBase.New()

        dteMain = DTEObject
        addinMain = AddInObject
        oAppSettings_HKCU = AppObject_HKCU
        oAppSettings_HKLM = AppObject_HKLM
        oCodeWindowHook = CWHook
    End Sub

    Public Property Window() As EnvDTE.Window
        Get
            Return (m_wndXML)
        End Get
        Set(ByVal Value As EnvDTE.Window)
            m_wndXML = Value
        End Set
    End Property

    ''' <summary>
    ''' Asks the COM object rather than the tool window, unlike IsVisible, and reports False before
    ''' creation.
    ''' </summary>
    Public ReadOnly Property Visible() As Boolean
        Get
            Visible = False
            If Not (m_PreviewXMLCOM Is Nothing) Then
                Visible = m_PreviewXMLCOM.Visible
            End If
        End Get
    End Property

    Public WriteOnly Property TextSuggest() As SubsystemTextSuggest.TextSuggest
        Set(ByVal Value As SubsystemTextSuggest.TextSuggest)
            m_oTextSuggest = Value
        End Set
    End Property

    ''' <summary>
    ''' After this call IsCreated returns False, and the next InsureCreated builds the object again.
    ''' </summary>
    Public Sub Shutdown()
        If Not (m_PreviewXMLCOM Is Nothing) Then
            m_PreviewXMLCOM.Shutdown()
            m_PreviewXMLCOM = Nothing
        End If
    End Sub

    Public Function IsCreated() As Boolean
        IsCreated = Not (m_PreviewXMLCOM Is Nothing)
    End Function

    ''' <summary>
    ''' Reads the tool window's own visibility; Update, Clear and message forwarding all depend on
    ''' this check.
    ''' </summary>
    Public Function IsVisible() As Boolean
        If Not m_wndXML Is Nothing Then
            IsVisible = m_wndXML.Visible
        Else
            IsVisible = False
        End If
    End Function

    ''' <summary>
    ''' Closes the window while saving changes, hides it, then releases the COM object; m_wndXML
    ''' keeps its reference.
    ''' </summary>
    Public Sub CloseWindows()
        If Not m_wndXML Is Nothing Then
            m_wndXML.Close(vsSaveChanges.vsSaveChangesYes)
            m_wndXML.Visible = False
        End If
        Shutdown()
    End Sub

    Public Sub ResetCaptions()
        If Not m_wndXML Is Nothing Then
            m_wndXML.Caption = "XML Comments Preview" & " - by CodeSMART"
        End If
    End Sub

    Public Sub ShowResults()
        InsureCreated()

        If Not (m_PreviewXMLCOM Is Nothing) Then
            m_PreviewXMLCOM.Show()
        End If
    End Sub

    ''' <summary>
    ''' The second InsureCreated inside ShowResults returns at once, because the first call already
    ''' set the static flag and the object exists.
    ''' </summary>
    Public Sub ShowLastUsedPane()
        InsureCreated()
        If Not (m_PreviewXMLCOM Is Nothing) Then
            ShowResults()
        End If
    End Sub

    Public Sub Update()
        If IsVisible() = False Then Exit Sub

        If Not (m_PreviewXMLCOM Is Nothing) Then
            m_PreviewXMLCOM.Update(Nothing)
        End If
    End Sub

    Public Sub Clear()
        If IsVisible() = False Then Exit Sub

        If Not (m_PreviewXMLCOM Is Nothing) Then
            m_PreviewXMLCOM.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Without a window, the getter leaves the Boolean default, so it reads False, and the setter
    ''' does nothing.
    ''' </summary>
    Public Property AutoHides() As Boolean
        Get
            If Not m_wndXML Is Nothing Then
                AutoHides = m_wndXML.AutoHides
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not m_wndXML Is Nothing Then
                m_wndXML.AutoHides = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Builds the preview COM object and its tool window. Later calls return at the guard below
    ''' while the object exists.
    ''' </summary>
    Private Sub InsureCreated()
        ' Static local, so its value persists between calls on this instance; it is set True at
        ' the end whether or not creation succeeded.
        Static bInCall As Boolean = False
        Dim oTabImages As AxCsTinyToolsNet2K3.CTabImages

        ' Both conditions are needed to skip. On the first call the flag is False, and after
        ' Shutdown the object is Nothing, so either case rebuilds it.
        If bInCall = True AndAlso Not m_PreviewXMLCOM Is Nothing Then Exit Sub

        Try
            'Create the xml comments preview com object
            m_PreviewXMLCOM = New AxCsPreviewXmlNet2K3.CPreviewXML
            m_PreviewXMLCOM.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM)

            'Set the tab icon
            oTabImages = New AxCsTinyToolsNet2K3.CTabImages
            ' The tool window comes from the COM object after Init; if none is returned, the tab
            ' image step is skipped.
            m_wndXML = m_PreviewXMLCOM.WindowObject()
            If Not (m_wndXML Is Nothing) Then
                ' A failure setting the tab image is reported on its own and does not undo the
                ' creation above.
                Try
                    m_wndXML.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpPreview))
                Catch E As Exception
                    ExceptionMessage("Exception while setting the 'XML Comments Preview' tab image.", E)
                End Try
            End If

            'Done with the image handler
            oTabImages = Nothing
        Catch E As Exception
            'Set the message string
            ExceptionMessage("Exception while creating the 'XML Comments Preview' objects.", E)
        End Try

        'Don't call this routine again
        bInCall = True
    End Sub

    ''' <summary>
    ''' Runs for every hooked code window message; lplRetVal is passed by reference so the COM
    ''' object can set the value returned for the message.
    ''' </summary>
    Private Sub oCodeWindowHook_CodeWindowMessage(ByVal MsgVal As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByRef lplRetVal As Integer) Handles oCodeWindowHook.CodeWindowMessage
        'Set up to watch for arrow keys being pressed
        Dim bProcessWindowsMessage As Boolean = False

        'If a left mouse click, process it
        If MsgVal = 514 Then
            ' This mouse message value is forwarded; any other message value that is not 256 or
            ' 257 is ignored.
            bProcessWindowsMessage = True

        ElseIf (MsgVal = 256) Or (MsgVal = 257) Then
            'Handle pressing arrow keys and other navigation keys

            'Process pressing the arrow and navigation keys
            bProcessWindowsMessage = (wParam = 40) Or (wParam = 37) Or (wParam = 34) Or (wParam = 33) Or (wParam = 39) Or (wParam = 38)
        End If

        'If processing this message, send it to the global events
        If bProcessWindowsMessage = True Then
            'If not visible, nothing more to do
            If IsVisible() = False Then Exit Sub

            'If the TextSuggest is up, nothing more to do
            If Not (m_oTextSuggest Is Nothing) Then
                ' Each filter here exits early, so the COM object sees a message only while the
                ' preview window is visible and no popup list is open.
                If m_oTextSuggest.Visible = True Then Exit Sub
            End If

            'If auto comments is up, nothing more to do
            If IsIntelliTypeVisible() = True Then Exit Sub

            'Now, try to set the window in the com object
            If Not (m_PreviewXMLCOM Is Nothing) Then
                ' Only message 514, or messages 256 and 257 carrying one of the six listed key
                ' codes, get this far.
                m_PreviewXMLCOM.CodeWindowMessage(MsgVal, wParam, lParam, lplRetVal)
            End If
        End If
    End Sub

    Public Sub NewWindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window)
    End Sub

    Private Sub oTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
    End Sub

End Class
End Namespace
