Imports AxCs = DraraRen
Imports AxTs = SyvoRix.CodeSMART10.Various
Imports AxTSd = SyvoRix.CodeSMART10.Various.SubsystemDesigner
Imports AxGl = SyvoRix.CodeSMART10.Globals

Namespace AppCommandbars

    ''' <summary>
    ''' Commands for the active designer window: Tab Order Designer, HotKey Designer, Bulk Controls
    ''' Renamer and Change Name and Text. Each name passed to AddButton or AddCommand must match a
    ''' case in HandleCommand.
    ''' </summary>
    Friend Class CbrDesignerTools

#Region "Fields"

        Private m_blnGridBusy As Boolean
        ''' <summary>
        ''' These handles are fields rather than locals, so they outlive a single invocation and are
        ''' handed to each new TabOrder, QuickControlsRenamer or HotKey instance.
        ''' </summary>
        Private m_intGridHelperHandle As Integer

        Private m_intQuickRenamerHandle As Integer

        Private m_blnChngNTBusy As Boolean
        Private m_blnHotKeyBusy As Boolean
        Private m_intHotKeyHelperHandle As Integer

#End Region

#Region "Setup"

        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

            ' Add Tab Order Designer.
            AxGl.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, _
                ParentCommandbar, "TabOrderDesigner", "&Tab Order Designer...", _
                "Open the 'Tab Order Designer' window", AxGl.EResImage.eciTabOrderDesigner, True, _
                Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' Add HotKey Designer.
            AxGl.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, _
                ParentCommandbar, "HotKeyDesigner", "&HotKey Designer...", _
                "Open the 'HotKey Designer' window", AxGl.EResImage.eciHotKeyDesigner, False, _
                Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' Add Bulk Controls Renamer.
            Dim cb As Microsoft.VisualStudio.CommandBars.CommandBarButton
            ' BulkControlsRenamer and ChangeNameAndTextProperties start hidden on this menu.
            ' ShowHideObsoleteCommands later shows them according to the user's toolbar settings.
            cb = AxGl.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, _
                ParentCommandbar, "BulkControlsRenamer", "&Bulk Controls Renamer...", _
                "Open the Bulk Controls Renamer dialog box", AxGl.EResImage.eciChangeNameAndText, True, _
                Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)
            If Not cb Is Nothing Then cb.Visible = False

            ' Add Change Name and Text dialog box.
            cb = AxGl.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, _
                ParentCommandbar, "ChangeNameAndTextProperties", "&Change Name and Text Properties...", _
                "Prompt for Name and Text properties of the selected control", _
                AxGl.EResImage.eciChangeNameAndText, True, _
                Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)
            If Not cb Is Nothing Then cb.Visible = False
        End Sub

        Public Sub UISetup_AddCommands()

            AxGl.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "TabOrderDesigner", "&Tab Order Designer...", _
                "Open the 'Tab Order Designer' window", AxGl.EResImage.eciTabOrderDesigner, "")

            AxGl.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "HotKeyDesigner", "&HotKey Designer...", _
                "Open the 'HotKey Designer' window", AxGl.EResImage.eciHotKeyDesigner, "")

            AxGl.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "BulkControlsRenamer", "&Bulk Controls Renamer...", _
                "Open the Bulk Controls Renamer dialog box", AxGl.EResImage.eciChangeNameAndText, "")

            AxGl.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "ChangeNameAndTextProperties", "&Change Name and Text Properties...", _
                "Prompt for Name and Text properties of the selected control", _
                AxGl.EResImage.eciChangeNameAndText, "")
        End Sub

        ''' <summary>
        ''' The toolbar gets icon-only buttons and has no Bulk Controls Renamer entry.
        ''' </summary>
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

            ' Add the Tab Order Designer.
            AxGl.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, _
                ParentCommandbar, "TabOrderDesigner", "&Tab Order Designer...", _
                "Open the 'Tab Order Designer' window", _
                AxGl.EResImage.eciTabOrderDesigner, True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIcon)

            ' Add the HotKey Designer.
            AxGl.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, _
                ParentCommandbar, "HotKeyDesigner", "&HotKey Designer...", _
                "Open the 'HotKey Designer' window", _
                AxGl.EResImage.eciHotKeyDesigner, False, _
                Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIcon)

            ' Add Change Name and Text dialog box.
            AxGl.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, _
                ParentCommandbar, "ChangeNameAndTextProperties", "&Change Name and Text Properties...", _
                "Open the 'Change Name and Text Properties' window", _
                AxGl.EResImage.eciChangeNameAndText, True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIcon)
        End Sub

#End Region

#Region "Commands"

        ''' <summary>
        ''' Returns False for names this class does not own. It also returns False when LastApiError
        ''' is 0, after showing a warning.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean

            ' Check AxTool's status.
            If g_oAppSettings_HKLM.LastApiError = 0 Then

                ' Show the warning.
                Dim oSprt As New AxCs.CSuppGlobalClass
                Dim s As String = "" : oSprt.ShowWarning(s)

                Return False
            End If

            Dim blnHandled As Boolean = True

            Select Case CmdName
                Case "TabOrderDesigner" : TabOrderDesigner()
                Case "HotKeyDesigner" : HotKeyDesigner()
                Case "BulkControlsRenamer" : BulkControlsRenamer()
                Case "ChangeNameAndTextProperties" : ChangeNameAndText()
                Case Else : blnHandled = False
            End Select

            Return blnHandled
        End Function

#End Region

#Region "Designer menu commands"

        ''' <summary>
        ''' This shares the ChangeNameAndTextProperties command name with the menu and toolbar
        ''' buttons, so it ends in ChangeNameAndText too, only with a different caption.
        ''' </summary>
        Public Sub UISetup_AddToDesignerMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

            AxGl.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, _
                ParentCommandbar, "ChangeNameAndTextProperties", "C&hange Name and/or Text...", _
                "Prompts for Name and Text properties of the selected control", _
                AxGl.EResImage.eciChangeNameAndText, True, _
                Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)
        End Sub

        Private Sub TabOrderDesigner()

            ' A repeat invocation while the Tab Order form is open returns at once.
            If m_blnGridBusy Then Exit Sub
            Try
                m_blnGridBusy = True

                ' Test project state.
                If Not AxGl.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                ' Test if the current window is a designer window.
                If Not g_WindowHandler.IsActiveWindowADesignerWindow() Then
                    AxGl.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                ' Stop the window selection change event handler.
                ' This prevents the Tab Order form from being closed if already open.
                If Not g_oDesignerExplorer Is Nothing Then
                    g_oDesignerExplorer.StopEventTriggers = True
                End If

                ' Do the Tab Order Designer setup.
                ' When the user clicks on the 'Apply and Close' button the form closes
                ' and the control is returned to this point.
                Dim oTabOrder As New AxTSd.TabOrder(g_dteMain, g_oAppSettings_HKCU, _
                    g_WindowHandler.ActiveWindow, m_intGridHelperHandle)

                ' Set proper tab order.
                oTabOrder.SetTabOrder()

                ' Restore the application settings of the TabOrderDesigner.
                ' This shuts down the Grid Position Helper form if opened by the user.
                oTabOrder.ShutDown()

                ' Start the window selection change event handler.
                ' This updates the Scroll Map (Document Outline).
                If Not g_oDesignerExplorer Is Nothing Then
                    g_oDesignerExplorer.StopEventTriggers = False
                    g_oDesignerExplorer.RefreshTree("")
                End If

            Catch SyvoRixEx As SyvoRix.CodeSMART10.Utility.SyvoRixException : Throw
            Catch Ex As Exception
                If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.StopEventTriggers = False
                AxGl.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrDesignerTools.TabOrderDesigner", Ex)
            Finally
                m_blnGridBusy = False
            End Try
        End Sub

        Private Sub BulkControlsRenamer()

            Try
                ' Test project state.
                If Not AxGl.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                ' Test if the current window is a designer window.
                If Not g_WindowHandler.IsActiveWindowADesignerWindow() Then
                    AxGl.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                ' Do the controls renamer setup.
                Dim oControlsRenamer As New AxTs.QuickControlsRenamer(g_dteMain, g_addinMain, _
                    g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, _
                    g_WindowHandler.ActiveWindow, m_intQuickRenamerHandle)

                ' Show controls and perform renaming.
                oControlsRenamer.RenameControls()

            Catch SyvoRixEx As SyvoRix.CodeSMART10.Utility.SyvoRixException : Throw
            Catch Ex As Exception : AxGl.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrDesignerTools.BulkControlsRenamer", Ex)
            End Try
        End Sub

        Private Sub ChangeNameAndText()

            If m_blnChngNTBusy Then Exit Sub
            Try
                m_blnChngNTBusy = True

                ' Test project state.
                If Not AxGl.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                ' Test if the current window is a designer window.
                If Not g_WindowHandler.IsActiveWindowADesignerWindow() Then
                    AxGl.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                ' Get the new name and text property of the selected control.
                Dim oNameAndText As New AxTs.NewControlSpy(g_dteMain, g_addinMain, _
                      g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, _
                      g_WindowHandler.ActiveWindow)

                ' Get the event that can notify us the updated control name that we can
                ' use to force to refresh the treeview.
                AddHandler oNameAndText.ApplyChanges, AddressOf OnApplyChanges

                ' Show the dialog.
                Try
                    oNameAndText.HandleSelectedControl(True)
                Finally
                    RemoveHandler oNameAndText.ApplyChanges, AddressOf OnApplyChanges

                    ' Shutdown.
                    oNameAndText.Shutdown()
                End Try

            Catch SyvoRixEx As SyvoRix.CodeSMART10.Utility.SyvoRixException : Throw
            Catch Ex As Exception : AxGl.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrDesignerTools.ChangeNameAndText", Ex)
            Finally
                m_blnChngNTBusy = False
            End Try
        End Sub

        Private Sub DesignerHelper_m()

            Try
                Dim oCoordinatesForm As New AxTs.ShowCoordinatesForm(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                oCoordinatesForm.GetOption()

            Catch SyvoRixEx As SyvoRix.CodeSMART10.Utility.SyvoRixException : Throw
            Catch Ex As Exception : AxGl.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrDesignerTools.DesignerHelper_m", Ex)
            End Try
        End Sub

        ' Update the treeview.
        Private Sub OnApplyChanges(ByVal ControlName As String)

            ' The Designer Explorer may not exist, and then there is no tree to refresh.
            If g_oDesignerExplorer Is Nothing Then Exit Sub
            g_oDesignerExplorer.RefreshTree(ControlName)
        End Sub

        ' Show the HotKey Designer.
        Private Sub HotKeyDesigner()

            If m_blnHotKeyBusy Then Exit Sub
            Try
                ' A repeat invocation while the HotKey dialog is open returns at once.
                m_blnHotKeyBusy = True

                ' Test project state.
                If Not AxGl.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                ' Test if the current window is a designer window.
                If Not g_WindowHandler.IsActiveWindowADesignerWindow() Then
                    AxGl.Utils.StdNoDesActiveMessage()
                    Exit Sub
                End If

                ' Stop the window selection change event handler.
                ' This prevents the HotKey dialog box from being closed if already open.
                If Not g_oDesignerExplorer Is Nothing Then
                    ' Triggers must be stopped before HotKey is created and restarted only after
                    ' ShutDown, since the dialog stays open until the user applies and closes it.
                    g_oDesignerExplorer.StopEventTriggers = True
                End If

                ' Do the HotKey Helper setup.
                ' When the user clicks on the 'Apply and Close' button the form closes
                ' and the control is returned to this point.
                Dim oHotKey As New AxTSd.HotKey(g_dteMain, g_oAppSettings_HKCU, _
                      g_WindowHandler.ActiveWindow, g_oDbServer, g_oWorkspace, m_intHotKeyHelperHandle)

                ' Set the hotkeys.
                oHotKey.SetHotKey()

                ' Restore the application settings of the HotKey Designer.
                oHotKey.ShutDown()

                ' Start the window selection change event handler.
                ' This updates the Scroll Map (Document Outline).
                If Not g_oDesignerExplorer Is Nothing Then
                    g_oDesignerExplorer.StopEventTriggers = False
                    g_oDesignerExplorer.RefreshTree("")
                End If

            Catch SyvoRixEx As SyvoRix.CodeSMART10.Utility.SyvoRixException : Throw
            Catch Ex As Exception
                If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.StopEventTriggers = False
                AxGl.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrDesignerTools.HotKeyDesigner", Ex)
            Finally
                m_blnHotKeyBusy = False
            End Try
        End Sub

        ' Shows/Hides Designer obsolete options.
        Public Sub ShowHideObsoleteCommands(ByVal oDTE As EnvDTE80.DTE2, _
            ByVal oAddin As EnvDTE.AddIn, ByVal cbMain As Microsoft.VisualStudio.CommandBars.CommandBar)

            ' Errors from the settings lookup or from a single control are ignored, so one failing
            ' control does not stop the rest of the loop.
            On Error Resume Next

            If cbMain Is Nothing Then Exit Sub

            ' Get items visibility.
            Dim blnChangeNT As Boolean = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "ShowChangeNT", 0)
            Dim blnBulkRN As Boolean = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "ShowBulkCR", 0)

            ' Controls are matched by command name, so only the ChangeNameAndTextProperties and
            ' BulkControlsRenamer buttons on cbMain change visibility. Every other control is left
            ' as it is.
            For Each cbcItem As Microsoft.VisualStudio.CommandBars.CommandBarControl In cbMain.Controls

                ' Get the command name.
                Select Case AxGl.CommandbarGlobals.GetCommandNameFromControl(oDTE, oAddin, cbcItem)

                    Case "ChangeNameAndTextProperties" : cbcItem.Visible = blnChangeNT
                    Case "BulkControlsRenamer" : cbcItem.Visible = blnBulkRN
                End Select
            Next
        End Sub

#End Region

    End Class

End Namespace
