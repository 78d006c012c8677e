' Opens the keyboard-shortcuts help topic when the link label is clicked, calling InitHtmlHelp on
' a new CSuppGlobal first; any exception is reported through Utils.ExceptionMessage rather than
' propagating.
Imports SyvoRix.CodeSMART10.Globals

Friend Class ctlPane_Keyboard_Shortcuts

    Private Sub ClickHere1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ClickHere1.LinkClicked

        Dim fso As New DraraRen.CSuppGlobal
        Try
            fso.InitHtmlHelp()
            fso.htmlhelp.ShowTopic("htm/Configuring_KeyboardShortcuts.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
        fso = Nothing

    End Sub
    
End Class
