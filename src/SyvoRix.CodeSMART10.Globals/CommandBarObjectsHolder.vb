' Tracks command bar buttons in one shared list so they can all be removed from the UI later; each
' added button is kept until DeleteAllFromUI deletes them and clears the list.
Imports Microsoft.VisualStudio.CommandBars

Public Class CommandBarObjectsHolder

    Private Shared _instance As New CommandBarObjectsHolder()
    Private _listButtons As List(Of CommandBarButton)

    Public Shared Sub AddNewButton(btn As CommandBarButton)
        If _instance._listButtons Is Nothing Then _instance._listButtons = New List(Of CommandBarButton)
        _instance._listButtons.Add(btn)
    End Sub

    Public Shared Sub DeleteAllFromUI()
        If _instance._listButtons Is Nothing Then _instance._listButtons = New List(Of CommandBarButton)
        For Each btn In _instance._listButtons
            Try
                ' A failed delete is logged and skipped, so later buttons are still tried.
                btn.Delete()
            Catch ex As Exception
                SyvoRix.VS10X.Common.Xout.LogExc("Problem deleting commandbarbutton", ex)
            End Try
        Next
        _instance._listButtons.Clear()
    End Sub
End Class
