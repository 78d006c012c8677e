Partial Friend NotInheritable Class MySettings
	Inherits Global.System.Configuration.ApplicationSettingsBase

	Private Shared m_Value As MySettings

	Private Shared m_SyncObject As Object = New Object

	Public Sub New()
	End Sub

	<Global.System.Diagnostics.DebuggerNonUserCode()> _
	Public Shared ReadOnly Property Value() As MySettings
		Get
			If (m_Value Is Nothing) Then
				SyncLock (m_SyncObject)
					If (m_Value Is Nothing) Then
						m_Value = New MySettings()
					End If
				End SyncLock
			End If
			Return m_Value
		End Get
	End Property
End Class
