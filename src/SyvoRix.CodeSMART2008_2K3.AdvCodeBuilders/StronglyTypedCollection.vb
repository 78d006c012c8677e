' Partial dialog form: the constructor builds the designer controls, and disposal releases the
' designer component container before the base form cleans up.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports SyvoRix.Utility
Imports SyvoRix.Utility.FileUtils
Imports SyvoRix.Utility.ResourceUtils
Imports SyvoRix.Utility.FileUtils.FilePath
Imports Constants = SyvoRix.Utility.Constants
Imports EnvDTE

Partial Friend Class StronglyTypedCollection
	Inherits System.Windows.Forms.Form
	
    Private m_sCode As String = ""
    Private LastX As Integer
    Private LastY As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components is Nothing when the designer added none, so this check skips disposal in
            ' that case.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whether or not disposing is True.
        MyBase.Dispose(disposing)
    End Sub

End Class
