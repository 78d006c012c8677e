' Pane whose construction only runs InitializeComponent and adds no behavior of its own.
Option Explicit On
Partial Friend Class ctlPane_About_SignUp

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
