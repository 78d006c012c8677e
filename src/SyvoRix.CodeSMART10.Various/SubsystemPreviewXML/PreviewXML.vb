' Wraps an XML comments preview tool window provided by an AxCsPreviewXmlNet10.CPreviewXML object
' and keeps both that object and its window. The constructor only stores the environment, settings
' and code engine. InsureCreated, called from the show methods, passes them to Init, takes the
' tool window and sets its tab image. Update, Clear and the key and mouse hooks forward to the
' preview object only while the window is visible. Shutdown releases the preview object, and
' CloseWindows closes the window before calling it.
#Region " Imports "
Imports System.Xml
Imports System.Windows.Forms

Imports CSMSG = SyvoRix.CodeSMART10.Globals.UserMessages
Imports CSC = SyvoRix.CodeSMART10.Globals.Constants
Imports ELF = SyvoRix.CodeSMART10.Globals.ELogFiles
#End Region

#Region "PreviewXML"
Namespace SubsystemPreviewXML
Public Class PreviewXML

#Region " Declarations "

  ''' <summary>
  ''' Stays Nothing until InsureCreated succeeds and goes back to Nothing after Shutdown; each
  ''' member that uses it checks for Nothing first.
  ''' </summary>
  Private m_PreviewXMLCOM As AxCsPreviewXmlNet10.CPreviewXML = Nothing
	Private dteMain As EnvDTE80.DTE2
	Private addinMain As EnvDTE.AddIn
	Private oAppSettings_HKCU As DraraRen.CAppSettings
	Private oAppSettings_HKLM As DraraRen.CAppSettings
  ''' <summary>
  ''' Set by InsureCreated or through the Window property; Shutdown does not clear it, so IsVisible
  ''' and AutoHides keep reading this window after the preview object is released.
  ''' </summary>
  Private m_wndXML As EnvDTE.Window = Nothing
  Private m_oGotFocus As EnvDTE.Window
  Private m_oCodeEngine As DraraRen.CCodeEngine
  Private Const S_MUST_OPEN_VBCS_DOC As String = "You must open a Visual Basic or C# code document before using this tool."
#End Region


  Public Sub New(ByVal DTEObject As EnvDTE80.DTE2,  _
                 ByVal AddInObject As EnvDTE.AddIn, _
                 ByVal AppObject_HKCU As DraraRen.CAppSettings, _
                 ByVal AppObject_HKLM As DraraRen.CAppSettings, _
                 ByVal oCodeEngine As DraraRen.CCodeEngine)


    dteMain = DTEObject
    addinMain = AddInObject
    oAppSettings_HKCU = AppObject_HKCU
    oAppSettings_HKLM = AppObject_HKLM
    m_oCodeEngine = oCodeEngine

  End Sub

#Region "PreviewXML Window"
  Public Property Window() As EnvDTE.Window
    Get
      Window = m_wndXML
    End Get
    Set(ByVal Value As EnvDTE.Window)
      m_wndXML = Value
    End Set
  End Property

#Region " Property Visible "
  ''' <summary>
  ''' Reports the preview object's own visibility, and False before creation, whereas IsVisible asks
  ''' the tool window instead.
  ''' </summary>
  Public ReadOnly Property Visible() As Boolean
    Get
      Dim bRet As Boolean = False
      If Not m_PreviewXMLCOM Is Nothing Then
        bRet = m_PreviewXMLCOM.Visible
      End If
      Visible = bRet
    End Get
  End Property
#End Region
#Region " Sub Shutdown "
  Public Sub Shutdown()
    If Not (m_PreviewXMLCOM Is Nothing) Then
      m_PreviewXMLCOM.Shutdown()
      m_PreviewXMLCOM = Nothing
    End If
  End Sub
#End Region

  Public Function IsCreated() As Boolean
    IsCreated = Not (m_PreviewXMLCOM Is Nothing)
  End Function
  ''' <summary>
  ''' Update, Clear, OnKeyUp and OnMouseLButtonUp rely on this check, so they do nothing before a
  ''' window exists or while it is hidden.
  ''' </summary>
  Public Function IsVisible() As Boolean
    If Not m_wndXML Is Nothing Then
      IsVisible = m_wndXML.Visible
    Else
      IsVisible = False
    End If
  End Function

  ''' <summary>
  ''' Closes the tool window, saving changes, then releases the preview object; the window reference
  ''' itself is kept.
  ''' </summary>
  Public Sub CloseWindows()

    If Not m_wndXML Is Nothing Then
      m_wndXML.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
      m_wndXML.Visible = False
    End If
    Shutdown()

  End Sub

  Public Sub ResetCaptions()

    If Not m_wndXML Is Nothing Then
      m_wndXML.Caption = "XML Comments Preview"
    End If

  End Sub

  ''' <summary>
  ''' Creates the preview on first use; if creation failed the object is still Nothing and nothing
  ''' is shown.
  ''' </summary>
  Public Sub ShowResults()

    InsureCreated()
    If Not m_PreviewXMLCOM Is Nothing Then
      m_PreviewXMLCOM.Show()
    End If

  End Sub

  ''' <summary>
  ''' Ends up doing the same as ShowResults, whose own InsureCreated call finds the object already
  ''' made.
  ''' </summary>
  Public Sub ShowLastUsedPane()
    InsureCreated()
    If Not m_PreviewXMLCOM Is Nothing Then
      ShowResults()
    End If
  End Sub

	Public Sub Update()
		If IsVisible() Then
			If Not m_PreviewXMLCOM Is Nothing Then
        m_PreviewXMLCOM.Update( Nothing )
			End If
		End If
	End Sub

  Public Sub Clear()
    If IsVisible() Then
      If Not m_PreviewXMLCOM Is Nothing Then
        m_PreviewXMLCOM.Clear()
      End If
    End If
  End Sub


#Region " AutoHides Property "
  ''' <summary>
  ''' Reads False and ignores writes while there is no window reference.
  ''' </summary>
  Public Property AutoHides() As Boolean
    Get
      If Not m_wndXML Is Nothing Then
        AutoHides = m_wndXML.AutoHides
      Else
        AutoHides = False
      End If
    End Get
    Set(ByVal Value As Boolean)
      If Not m_wndXML Is Nothing Then
        m_wndXML.AutoHides = Value
      End If
    End Set
  End Property
#End Region

#End Region

#Region "InsureCreated"

  Private Sub InsureCreated()
    ' A Static local in an instance method keeps one flag per instance, so only the first call
    ' tries to create the objects. The flag is set even if creation threw, so later calls retry
    ' only when no preview object exists, as after Shutdown.
    Static bInsuring As Boolean
    If bInsuring = False OrElse m_PreviewXMLCOM Is Nothing Then
      Try
        m_PreviewXMLCOM = New AxCsPreviewXmlNet10.CPreviewXML
        m_PreviewXMLCOM.Init( dteMain,  _
                            addinMain,  _
                            oAppSettings_HKCU,  _
                            oAppSettings_HKLM, _
                            m_oCodeEngine )
        ' Replaces any window set earlier through the Window property.
        m_wndXML = m_PreviewXMLCOM.WindowObject()

        If Not m_wndXML Is Nothing Then
          ' A failure here is reported on its own and leaves the preview object already created in
          ' place.
          Try
            m_wndXML.SetTabPicture(Globals.CommandbarGlobals.GetResourceBitmap(Globals.EResImage.eciPreviewXML, dteMain))
          Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while setting the 'XML Comments Preview' tab image.", ex)
          End Try
        End If
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception while creating the 'XML Comments Preview' objects.", ex)
      End Try

      bInsuring = True
    End If

  End Sub

#End Region

#Region " OnKeyUp "
  ''' <summary>
  ''' Forwards a key-up message with zero parameters only when the window is visible and IntelliType
  ''' is not shown; OnMouseLButtonUp makes the same checks before sending a left-button-up message.
  ''' </summary>
  Public Sub OnKeyUp()
    If IsVisible() Then
      If Not Globals.Utils.IsIntelliTypeVisible() Then
        If Not (m_PreviewXMLCOM Is Nothing) Then
          m_PreviewXMLCOM.CodeWindowMessage(257, 0, 0, 0) ' WM_KEYUP
        End If
      End If
    End If
  End Sub
#End Region
#Region " OnMouseLButtonUp "
  Public Sub OnMouseLButtonUp()
    If IsVisible() Then
      If Not Globals.Utils.IsIntelliTypeVisible() Then
        If Not (m_PreviewXMLCOM Is Nothing) Then
          m_PreviewXMLCOM.CodeWindowMessage(514, 0, 0, 0) ' WM_LBUTTONUP
        End If
      End If
    End If
  End Sub
#End Region

End Class
End Namespace
#End Region
