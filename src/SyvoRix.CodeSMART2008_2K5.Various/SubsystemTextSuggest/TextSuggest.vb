' Wraps a COM text-suggest object: Init creates it and passes the DTE, add-in, both settings
' objects and the DAO database straight through, and ShowManager forwards only once the object
' exists.
Imports EnvDTE
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports DAO

Namespace SubsystemTextSuggest
Public Class TextSuggest
    Private m_TextSuggestCOM As AxCsTextSuggestNet2K5.CTextSuggest

    Public Sub New()
    End Sub

    Public Sub Init(ByVal DTEObject As DTE, _
                    ByVal AddInObject As AddIn, _
                    ByVal AppObject_HKCU As CyvaTor.CAppSettings, _
                    ByVal AppObject_HKLM As CyvaTor.CAppSettings, _
                    ByVal PersDBObject As DAO.Database)

        Me.m_TextSuggestCOM = New AxCsTextSuggestNet2K5.CTextSuggest
        Me.m_TextSuggestCOM.Init(DTEObject, AddInObject, AppObject_HKCU, AppObject_HKLM, PersDBObject)
    End Sub

    Public Sub ShowManager()
        If Not Me.m_TextSuggestCOM Is Nothing Then
            Me.m_TextSuggestCOM.ShowManager()
        End If
    End Sub


    ''' <summary>
    ''' Reads the COM object directly, so Init must have run first.
    ''' </summary>
    Public ReadOnly Property EnableSettingChanged() As Boolean
        Get
            Return Me.m_TextSuggestCOM.EnableSettingChanged
        End Get
    End Property
End Class
End Namespace
