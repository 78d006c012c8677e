' Provides one shared settings instance, created lazily on the first read of Value and returned to
' every later caller.
Option Strict On
Option Explicit On

Friend NotInheritable Class MySettings
    Inherits System.Configuration.ApplicationSettingsBase

    Private Shared m_Value As MySettings

    Private Shared m_SyncObject As New Object

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Shared ReadOnly Property Value() As MySettings
        Get
            If m_Value Is Nothing Then
                System.Threading.Monitor.Enter(m_SyncObject)
                Try
                    ' Checked again under the lock because another thread may have created the
                    ' instance between the first check and the Enter.
                    If m_Value Is Nothing Then
                        m_Value = New MySettings
                    End If
                Finally
                    System.Threading.Monitor.Exit(m_SyncObject)
                End Try
            End If
            Return m_Value
        End Get
    End Property
End Class
