' Hooks the editor's selection popup buttons up to the add-in's commands. The constructor asks the
' IDE for the selection popup events service, calls its Initialize method and subscribes to six
' click events. Each handler passes a fixed command name to one of the two command objects it was
' given. Any failure while finding or wiring the service is traced and swallowed, so the popup
' just stays unhooked.
Imports System.ComponentModel.Design
Imports Microsoft.VisualStudio.Shell

Namespace AppCommandbars
    Class SelectionPopupHandler
        ''' <summary>
        ''' Stays Nothing if any lookup step fails, and then no handlers are attached.
        ''' </summary>
        Private _selectionPopupEvents As VS10X.SelectionPopup.ISelectionPopupEventsService = Nothing
        ''' <summary>
        ''' Both command objects are used by the handlers without a null check, so they must be real
        ''' objects whenever a popup event can fire.
        ''' </summary>
        Private _oCbrExtendedFind As CbrExtendedFind
        Private _oCbrManagers As CbrManagers

        Public Sub New(ByVal oCbrExtendedFind As CbrExtendedFind, ByVal oCbrManagers As CbrManagers)
            _oCbrExtendedFind = oCbrExtendedFind
            _oCbrManagers = oCbrManagers

            Dim sp As IServiceProvider = Nothing
            Dim osp As Microsoft.VisualStudio.OLE.Interop.IServiceProvider = Nothing
            Try
                ' The DTE global is cast to the OLE service provider interface and wrapped in the
                ' managed ServiceProvider so GetService can take a Type; if the global is still
                ' Nothing the cast yields Nothing and the "osp is null" branch is taken.
                osp = CType(Connector.GlobalTypes.g_dteMain, Microsoft.VisualStudio.OLE.Interop.IServiceProvider)
                If osp IsNot Nothing Then
                    sp = New ServiceProvider(osp)
                    If sp IsNot Nothing Then
                        ' A service object that does not implement the interface makes the cast
                        ' throw, which the Catch below turns into a trace line.
                        _selectionPopupEvents = CType(sp.GetService(GetType(VS10X.SelectionPopup.SID_SelectionPopupEventsService)), VS10X.SelectionPopup.ISelectionPopupEventsService)
                        If _selectionPopupEvents Is Nothing Then
                            Trace.Write("CS10: SelectionPopupHandler - _selectionPopupEvents is null")
                        End If
                    Else
                        Trace.Write("CS10: SelectionPopupHandler - sp is null")
                    End If
                Else
                    Trace.Write("CS10: SelectionPopupHandler - osp is null")
                End If
            Catch ex As Exception
                Trace.Write("CS10: SelectionPopupHandler - EXCEPTION1 - " & ex.Message)
                'exception: if something goes wrong the handler will not be able to be created, but the rest of the app will continue to be fully operational
            End Try

            ' Initialize runs before any AddHandler, so if it throws no events are subscribed at
            ' all.
            Try
                If _selectionPopupEvents IsNot Nothing Then
                    _selectionPopupEvents.Initialize()
                    AddHandler _selectionPopupEvents.FindExtendedClicked, AddressOf _selectionPopupEvents_FindExtendedClicked
                    AddHandler _selectionPopupEvents.FindLocallyClicked, AddressOf _selectionPopupEvents_FindLocallyClicked
                    AddHandler _selectionPopupEvents.FindLocally2Clicked, AddressOf _selectionPopupEvents_FindLocally2Clicked
                    AddHandler _selectionPopupEvents.FindLocallySolClicked, AddressOf _selectionPopupEvents_FindLocallySolClicked
                    AddHandler _selectionPopupEvents.FindRefsClicked, AddressOf _selectionPopupEvents_FindRefsClicked
                    AddHandler _selectionPopupEvents.AddAutoTextItemClicked, AddressOf _selectionPopupEvents_AddAutoTextItemClicked
                End If
            Catch ex As Exception
                Trace.Write("CS10: SelectionPopupHandler - EXCEPTION2 - " & ex.Message)
                'exception: if something goes wrong the handler will not be able to be created, but the rest of the app will continue to be fully operational
            End Try
        End Sub

        ''' <summary>
        ''' The event name differs from the command string: the extended find button runs
        ''' "FindAndReplace".
        ''' </summary>
        Private Sub _selectionPopupEvents_FindExtendedClicked(ByVal Sender As Object, ByVal e As System.EventArgs)
            _oCbrExtendedFind.HandleCommand("FindAndReplace")
        End Sub
        Private Sub _selectionPopupEvents_FindLocallyClicked(ByVal Sender As Object, ByVal e As System.EventArgs)
            _oCbrExtendedFind.HandleCommand("FindLocally")
        End Sub
        Private Sub _selectionPopupEvents_FindLocally2Clicked(ByVal Sender As Object, ByVal e As System.EventArgs)
            _oCbrExtendedFind.HandleCommand("FindLocally2")
        End Sub
        Private Sub _selectionPopupEvents_FindLocallySolClicked(ByVal Sender As Object, ByVal e As System.EventArgs)
            _oCbrExtendedFind.HandleCommand("FindLocallySol")
        End Sub
        ''' <summary>
        ''' The references button maps to the "FindReferences" command.
        ''' </summary>
        Private Sub _selectionPopupEvents_FindRefsClicked(ByVal Sender As Object, ByVal e As System.EventArgs)
            _oCbrExtendedFind.HandleCommand("FindReferences")
        End Sub
        ''' <summary>
        ''' This is the only popup action sent to the managers command object instead of the
        ''' extended-find one.
        ''' </summary>
        Private Sub _selectionPopupEvents_AddAutoTextItemClicked(ByVal Sender As Object, ByVal e As System.EventArgs)
            _oCbrManagers.HandleCommand("AutoTextCreateFromSel")
        End Sub
    End Class
End Namespace
