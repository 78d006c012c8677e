' Options pane for keyboard shortcuts. Its only behaviour is a link that opens the matching help
' topic, and any failure while starting help or showing the topic is reported through
' Utils.ExceptionMessage.
Imports System.Windows.Forms
Imports CyvaTor
Imports SyvoRix.CodeSMART2008_2K5.Globals

Friend Class ctlPane_Keyboard_Shortcuts

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ClickHere1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ClickHere1.LinkClicked
        Dim oCommon As New CyvaTor.CSuppGlobal
        Try
            oCommon.InitHtmlHelp()
            oCommon.htmlhelp.ShowTopic("htm/Configuring_KeyboardShortcuts.htm")
        Catch exp As Exception
            Utils.ExceptionMessage("Exception while looking for help.", exp)
        End Try
        oCommon = Nothing
    End Sub
End Class
