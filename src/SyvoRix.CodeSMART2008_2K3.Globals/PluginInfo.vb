' Holds a plugin's name and file name with load flags; each new instance is marked to load but not
' yet loaded.
Option Strict On
Option Explicit On 
Public Class PluginInfo
    Public PluginName As String = ""
    Public PluginFileName As String = ""
    Public MustLoad As Boolean
    Public Loaded As Boolean

    Public Sub New(ByVal Name As String, ByVal FileName As String)
        PluginName = Name
        PluginFileName = FileName
        MustLoad = True
        Loaded = False
    End Sub

End Class
