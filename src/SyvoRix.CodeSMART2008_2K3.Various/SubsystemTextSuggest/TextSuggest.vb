' Forwards text-suggestion work to a CTextSuggest object: Init creates and initializes it, then
' attaches the given code-window handler so its CodeWindowMessageEx events are relayed to that
' object. ShowManager, ProcessKey and the message relay do nothing before Init or after Shutdown
' has released the object, because each checks for Nothing first. Visible and Hide instead swallow
' any exception, so Visible reads False when no object exists.
Imports AxCsTextSuggestNet2K3

Namespace SubsystemTextSuggest
Public Class TextSuggest

    Private WithEvents oCodeWindowHook As SolvaRen.CCodeWndHandler

    Private m_TextSuggestCOM As CTextSuggest

#Region "Init"
    Public Sub Init(ByVal DTEObject As EnvDTE.DTE, _
                    ByVal AddInObject As EnvDTE.AddIn, _
                    ByVal AppObject_HKCU As SolvaRen.CAppSettings, _
                    ByVal AppObject_HKLM As SolvaRen.CAppSettings, _
                    ByVal PersDBObject As DAO.Database, _
                    ByVal CWHook As SolvaRen.CCodeWndHandler)


        m_TextSuggestCOM = New CTextSuggest
        m_TextSuggestCOM.Init(DTEObject, _
                              AddInObject, _
                              AppObject_HKCU, _
                              AppObject_HKLM, _
                              PersDBObject)

        ' Assigning the WithEvents field attaches the message handler, and this happens only after
        ' the object exists.
        Me.oCodeWindowHook = CWHook

    End Sub
#End Region

#Region "OpenManager"
    Public Sub ShowManager()

        If Not (m_TextSuggestCOM Is Nothing) Then

            m_TextSuggestCOM.ShowManager()

        End If

    End Sub
#End Region

    Public Sub ProcessKey(ByRef KeyCode As Short, _
                          ByRef Shift As Short, _
                          Optional ByVal AutoTextAlias As String = "", _
                          Optional ByVal AutoTextBody As String = "")

        If Not (m_TextSuggestCOM Is Nothing) Then

            m_TextSuggestCOM.ProcessKey(KeyCode, _
                                        Shift, _
                                        AutoTextAlias, _
                                        AutoTextBody)

        End If

    End Sub

#Region "Visible"
    Public ReadOnly Property Visible() As Boolean

        Get

            Dim bX As Boolean = False

            Try

                bX = m_TextSuggestCOM.Visible

            Catch

            End Try

            Return bX

        End Get

    End Property
#End Region

#Region "Hide"
    Public Sub Hide()

        Try

            m_TextSuggestCOM.Hide()

        Catch

        End Try

    End Sub
#End Region

#Region "Shutdown"
    Public Sub Shutdown()

        If Not (m_TextSuggestCOM Is Nothing) Then

            m_TextSuggestCOM.Shutdown()

            m_TextSuggestCOM = Nothing

        End If

    End Sub
#End Region

    Private Sub oCodeWindowHook_CodeWindowMessageEx(ByVal MsgVal As Integer, _
                                                    ByVal wParam As Integer, _
                                                    ByVal lParam As Integer, _
                                                    ByRef lplRetVal As Integer, _
                                                    ByRef msghkHwnd As Integer) Handles oCodeWindowHook.CodeWindowMessageEx


        If Not (m_TextSuggestCOM Is Nothing) Then

            m_TextSuggestCOM.CodeWindowMessageEx(MsgVal, _
                                                 wParam, _
                                                 lParam, _
                                                 lplRetVal, _
                                                 msghkHwnd)

        End If


    End Sub

End Class
End Namespace
