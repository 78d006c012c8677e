''' <summary>
''' Options pane with a help link and a reset button: the link opens the keyboard-shortcuts help
''' topic, and the button raises ResetCommandShortcuts so that code handling the event performs the
''' reset.
''' </summary>
Friend Class ctlPane_Keyboard_Shortcuts
    Public Sub New()
        MyBase.New()
        'This call must be in New due to Visual Studio's designer:
        InitializeComponent()
    End Sub

    Private Sub llbClickhere_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles llbClickhere.LinkClicked
        Dim csMiscSupport As New SolvaRen.CSuppGlobal       'Misc html help (AxCsSupport)

        Try
            csMiscSupport.InitHtmlHelp()
            csMiscSupport.htmlhelp.ShowTopic("htm/Configuring_KeyboardShortcuts.htm")

        Catch ex As Exception
            ' If setting up help or showing the topic fails, the user sees a message and the
            ' exception goes no further.
            Globals.Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
        csMiscSupport = Nothing


    End Sub

#Region "Reset Button"

    Public Event ResetCommandShortcuts()

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The pane itself changes no shortcuts; only subscribers to this event act on it.
        RaiseEvent ResetCommandShortcuts()

    End Sub

#End Region

End Class
