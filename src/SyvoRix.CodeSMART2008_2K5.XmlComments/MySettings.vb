' Lazily creates one shared settings instance on the first read of Value and returns it on later
' reads, locking only while it is still Nothing.
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared m_Value As MySettings = Nothing

    Private Shared m_SyncObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Shared ReadOnly Property [Value]() As MySettings
        Get
            If m_Value Is Nothing Then
                System.Threading.Monitor.Enter(m_SyncObject)
                Try
                    ' Checked again under the lock, because two threads can both pass the outer
                    ' test and only the first should create the instance.
                    If m_Value Is Nothing Then
                        m_Value = New MySettings
                    End If
                Finally
                    ' Released in Finally, so if the constructor throws, the lock is not left held
                    ' and the next read tries again.
                    System.Threading.Monitor.Exit(m_SyncObject)
                End Try
            End If
            Return m_Value
        End Get
    End Property
End Class
