' Adds three window-closing commands to the IDE's menus and toolbar and carries them out through
' the EnvDTE automation object. UISetup_AddCommands registers the commands, the UISetup_AddTo
' methods place buttons bound to the same command names, and HandleCommand routes an invoked name
' to one of three private closers. Each closer pauses Solution Explorer selection sync, the timers
' and the designer explorer's event triggers. It then walks g_dteMain.Windows, closing the
' document windows it selects with a save prompt, and restores the paused state in a Finally
' block. The active document's first window is left out of the loop, and two of the closers close
' it last if it qualifies.
Imports EnvDTE
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Globals.Utils

Namespace AppCommandbars
Friend Class CbrCloseWindows
#Region " Private constants "
    ''' <summary>
    ''' Compared with COMException.ErrorCode after a Close call; a match makes the closers stop
    ''' their loop instead of moving on to the next window.
    ''' </summary>
    Private Const ERROR_OPERATION_ABORTED As Long = &H80004004
#End Region

#Region " Public methods and properties "
    ''' <summary>
    ''' Adds menu buttons for all three commands; each name string must match a Case in
    ''' HandleCommand, or HandleCommand returns False for it.
    ''' </summary>
    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
        'Close All Code Windows
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CloseAllCodeWindows", "Close All &Code Windows", "Closes all open code windows", Globals.EResImage.eciCloseAllButActive, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
        'Close All Designer Windows
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CloseAllDesignerWindows", "Close All &Designer Windows", "Closes all open designer windows", Globals.EResImage.eciCloseDesignerWindows, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
        'Close All Document Windows Except the Active One
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CloseAllDocumentWindowsExceptActive", "Close All Document &Windows Except the Active One", "Closes all open document windows, except the active one", Globals.EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
    End Sub

    ''' <summary>
    ''' Registers the three named commands with the add-in; the names are the same strings
    ''' HandleCommand switches on and the buttons refer to.
    ''' </summary>
    Public Sub UISetup_AddCommands()
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CloseAllCodeWindows", "Close All &Code Windows", "Closes all open code windows", Globals.EResImage.eciCloseAllButActive, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CloseAllDesignerWindows", "Close All &Designer Windows", "Closes all open designer windows", Globals.EResImage.eciCloseDesignerWindows, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CloseAllDocumentWindowsExceptActive", "Close All Document &Windows Except the Active One", "Closes all open document windows, except the active one", Globals.EResImage.eciNone, "")
    End Sub

    ''' <summary>
    ''' This toolbar setup places icon buttons for the code and designer commands only; the third
    ''' command is added to the menu alone.
    ''' </summary>
    Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CloseAllCodeWindows", "Close All &Code Windows", "Closes all open code windows", Globals.EResImage.eciCloseAllButActive, "A_8", True, MsoButtonStyle.msoButtonIcon, "", 0, False, Nothing)
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CloseAllDesignerWindows", "Close All &Designer Windows", "Closes all open designer windows", Globals.EResImage.eciCloseDesignerWindows, "A_9", False, MsoButtonStyle.msoButtonIcon, "", 0, False, Nothing)
    End Sub

    Public Sub SetToolbarButtonsVisibility()
        Dim oAppSettings As CyvaTor.CAppSettings = g_oAppSettings_HKCU
        oAppSettings = Nothing
    End Sub

    ''' <summary>
    ''' Returns True when CmdName is one of the three registered names and its closer has run, and
    ''' False for any other name.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean
        HandleCommand = True
        Select Case CmdName
            Case "CloseAllCodeWindows"
                CloseCodeWindows()
            Case "CloseAllDesignerWindows"
                CloseDesignerWindows()
            Case "CloseAllDocumentWindowsExceptActive"
                CloseEditorWindowsExceptActiveOne()
            Case Else
                HandleCommand = False
        End Select
    End Function
#End Region

#Region " Private methods and properties "
    ''' <summary>
    ''' Closes every document window whose Object has the type name TextWindow, each with a save
    ''' prompt, leaving the active document's first window until after the others.
    ''' </summary>
    Private Sub CloseCodeWindows()
        Dim oDocument As EnvDTE.Window
        Dim sTextBeforeProjectNode As String
        Dim lCount As Integer
        Dim bStoppingCode As Boolean
        Dim oFirstWindow As EnvDTE.Window
        Try
            ' Turned off for the whole operation; the Finally block turns it back on and calls
            ' ForceSyncSelection once, so the selection syncs a single time after all closes.
            If (Not g_oSolExp Is Nothing) Then
                g_oSolExp.SyncSelection = False
            End If
            sTextBeforeProjectNode = ""
            lCount = 0
            bStoppingCode = False
            oFirstWindow = Nothing
            ' With no active document this throws and the empty Catch leaves oFirstWindow as
            ' Nothing, so the loop holds back no window and the final close step fails inside its
            ' own Try.
            Try
                oFirstWindow = g_dteMain.ActiveDocument.Windows.Item(1)
            Catch ex As Exception
            End Try
            ' Timers and designer explorer events stay paused while windows close; the Finally
            ' block restarts them with the same flags and refreshes the tree once.
            Timers_FullStop(False, True, False)
            If (Not g_oDesignerExplorer Is Nothing) Then
                g_oDesignerExplorer.StopEventTriggers = True
            End If
            lCount = g_dteMain.Windows.Count
            For Each oDocument In g_dteMain.Windows
                Try
                    If (Not oDocument Is oFirstWindow) Then
                        If (oDocument.Type = vsWindowType.vsWindowTypeDocument) Then
                            ' TypeName gives the class name of the window's object, and only an
                            ' exact TextWindow match is closed, so designer and other document
                            ' windows stay open.
                            sTextBeforeProjectNode = TypeName(oDocument.Object)
                            If (sTextBeforeProjectNode.Equals("TextWindow")) Then
                                oDocument.Close(vsSaveChanges.vsSaveChangesPrompt)
                            End If
                        End If
                    End If
                Catch ex As system.runtime.interopservices.comexception
                    ' An aborted close sets the flag that ends the loop and also stops the
                    ' held-back window from being closed; any other failure on a single window is
                    ' ignored and the loop goes on.
                    If ex.ErrorCode = ERROR_OPERATION_ABORTED Then
                        bStoppingCode = true
                    End If
                Catch ex As Exception
                End Try
                If (bStoppingCode) Then
                    Exit For
                End If
            Next oDocument
            Try
                ' Runs after the loop so the active window is closed last; AndAlso keeps it open
                ' when the loop was stopped by an aborted close.
                If (Not bStoppingCode AndAlso oFirstWindow.Type = vsWindowType.vsWindowTypeDocument) Then
                    sTextBeforeProjectNode = TypeName(oFirstWindow.Object)
                    If (sTextBeforeProjectNode.Equals("TextWindow")) Then
                        Try
                            oFirstWindow.Close(vsSaveChanges.vsSaveChangesPrompt)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ExceptionMessage("Exception while closing the code windows.", ex)
        Finally
            ' Runs even after an exception, so sync, timers and designer explorer triggers are
            ' restored whichever way the method leaves the Try.
            If (Not g_oSolExp Is Nothing) Then
                g_oSolExp.SyncSelection = True
                g_oSolExp.ForceSyncSelection(Nothing)
            End If
            Timers_StartIfNecessary(False, True, False)
            If (Not g_oDesignerExplorer Is Nothing) Then
                g_oDesignerExplorer.StopEventTriggers = False
                g_oDesignerExplorer.RefreshTree("")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Closes every document window of any kind except the active document's first window, each
    ''' with a save prompt.
    ''' </summary>
    Private Sub CloseEditorWindowsExceptActiveOne()
        Try
            Dim sTextBeforeProjectNode As String = ""
            Dim oFirstWindow As EnvDTE.Window
            Dim oDocument As EnvDTE.Window
            Try
                oFirstWindow = g_dteMain.ActiveDocument.Windows.Item(1)
            Catch ex As Exception
                ' Without an active document the method closes nothing and returns before any
                ' state is paused, so the Finally restore below is not needed.
                Exit Sub
            End Try
            Try
                If (Not g_oSolExp Is Nothing) Then
                    g_oSolExp.SyncSelection = False
                End If
                Timers_FullStop(False, True, False)
                If (Not g_oDesignerExplorer Is Nothing) Then
                    g_oDesignerExplorer.StopEventTriggers = True
                End If
                Dim lCount As Integer = 0
                Dim bSkipDocument As Boolean = False
                lCount = g_dteMain.Windows.Count
                For Each oDocument In g_dteMain.Windows
                    Try
                        ' Not (Type <> Document) is the same as Type = Document; a window is
                        ' closed only when it is a document window and not the held-back one.
                        If ( _
                            Not (oDocument.Type <> vsWindowType.vsWindowTypeDocument) AndAlso (Not oDocument Is oFirstWindow) _
                        ) Then
                            oDocument.Close(vsSaveChanges.vsSaveChangesPrompt)
                        End If
                    Catch ex As system.runtime.interopservices.comexception
                        ' Only COMException is caught per window here; an aborted close ends the
                        ' loop, and any other exception type leaves the loop for the
                        ' ExceptionMessage handler, after which Finally still restores the paused
                        ' state.
                        If ex.ErrorCode = ERROR_OPERATION_ABORTED Then
                            bSkipDocument = True
                        End If
                    End Try
                    If (bSkipDocument) Then
                        Exit For
                    End If
                Next oDocument
            Catch ex As Exception
                ExceptionMessage("Exception while closing the document windows.", ex)
            Finally
                If (Not g_oSolExp Is Nothing) Then
                    g_oSolExp.SyncSelection = True
                    g_oSolExp.ForceSyncSelection(Nothing)
                End If
                Timers_StartIfNecessary(False, True, False)
                If (Not g_oDesignerExplorer Is Nothing) Then
                    g_oDesignerExplorer.StopEventTriggers = False
                    g_oDesignerExplorer.RefreshTree("")
                End If
            End Try
        Catch ex As Utility.SyvoRixException
            ' SyvoRixException instances are rethrown unchanged to the caller; every other
            ' exception is reported here and not rethrown.
            Throw
        Catch ex As Exception
            ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrCloseWindows.CloseEditorWindowsExceptActiveOne", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes document windows whose object type name contains Designer, HTMLWindow or Nothing,
    ''' each with a save prompt, and keeps the active document's first window for last.
    ''' </summary>
    Private Sub CloseDesignerWindows()
        Try
            Dim oFirstWindow As EnvDTE.Window = Nothing
            Try
                oFirstWindow = g_dteMain.ActiveDocument.Windows.Item(1)
            Catch ex As Exception
            End Try
            Try
                If (Not g_oSolExp Is Nothing) Then
                    g_oSolExp.SyncSelection = False
                End If
                Dim sTextBeforeProjectNode As String = ""
                Dim lCount As Integer = 0
                Dim bStoppingCode As Boolean = False
                Timers_FullStop(False, True, False)
                If (Not g_oDesignerExplorer Is Nothing) Then
                    g_oDesignerExplorer.StopEventTriggers = True
                End If
                lCount = g_dteMain.Windows.Count
                For Each oDocument As EnvDTE.Window In g_dteMain.Windows
                    Try
                        ' Continue For skips the held-back window; when oFirstWindow is Nothing,
                        ' no window compares equal and none is skipped.
                        If (oDocument Is oFirstWindow) Then
                            Continue For
                        End If
                        If (oDocument.Type = vsWindowType.vsWindowTypeDocument) Then
                            sTextBeforeProjectNode = TypeName(oDocument.Object)
                            ' InStr matches substrings, so for example a name containing
                            ' HTMLWindow matches while TextWindow matches none of the three and
                            ' stays open; TypeName returns Nothing for a Nothing Object, so
                            ' windows without an automation object are closed too.
                            If (InStr(sTextBeforeProjectNode, "Designer") > 0 OrElse _
                                InStr(sTextBeforeProjectNode, "HTMLWindow") > 0 OrElse _
                                InStr(sTextBeforeProjectNode, "Nothing") > 0) Then
                                oDocument.Close(vsSaveChanges.vsSaveChangesPrompt)
                            End If
                        End If
                    Catch ex As system.runtime.interopservices.comexception
                        ' An aborted close stops the loop and keeps the held-back window from
                        ' being closed below; other exception types are not caught here and end
                        ' the loop through the outer handler.
                        If (ex.ErrorCode = ERROR_OPERATION_ABORTED) Then
                            bStoppingCode = true
                        End If
                    End Try
                    If (bStoppingCode) Then
                        Exit For
                    End If
                Next
                Try
                    ' When there was no active document, oFirstWindow is Nothing and this line
                    ' throws, and the empty Catch around it absorbs the exception.
                    If (Not bStoppingCode) AndAlso oFirstWindow.Type = vsWindowType.vsWindowTypeDocument Then
                        sTextBeforeProjectNode = TypeName(oFirstWindow.Object)
                        If (InStr(sTextBeforeProjectNode, "Designer") > 0 OrElse _
                            InStr(sTextBeforeProjectNode, "HTMLWindow") > 0 OrElse _
                            InStr(sTextBeforeProjectNode, "Nothing") > 0) Then
                            oFirstWindow.Close(vsSaveChanges.vsSaveChangesPrompt)
                        End If
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ExceptionMessage("Exception while closing the designer windows.", ex)
            Finally
                If (Not g_oSolExp Is Nothing) Then
                    g_oSolExp.SyncSelection = True
                    g_oSolExp.ForceSyncSelection(Nothing)
                End If
                Timers_StartIfNecessary(False, True, False)
                If (Not g_oDesignerExplorer Is Nothing) Then
                    g_oDesignerExplorer.StopEventTriggers = False
                    g_oDesignerExplorer.RefreshTree("")
                End If
            End Try
        Catch ex As Utility.SyvoRixException
            Throw
        Catch ex As Exception
            ' Reports any non-SyvoRix exception raised outside the inner handlers, such as one
            ' thrown from the Finally restore steps.
            ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrCloseWindows.CloseDesignerWindows", ex)
        End Try
    End Sub
#End Region
End Class
End Namespace
