''' <summary>
''' Declares the colors pane class, whose body adds no members or behavior.
''' </summary>
Friend Class ctlPane_CH_Colors
End Class
