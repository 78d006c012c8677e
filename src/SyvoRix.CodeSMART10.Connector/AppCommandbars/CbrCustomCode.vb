Imports AxCs = DraraRen
Imports AxGl = SyvoRix.CodeSMART10.Globals

Namespace AppCommandbars

    ''' <summary>
    ''' Menu entries and command dispatch for the Iterative Code inserter and remover. The names
    ''' "InsertIterativeCode" and "RemoveIterativeCode" must be spelled the same in
    ''' UISetup_AddToMenu, UISetup_AddCommands and HandleCommand, or a button will not reach its
    ''' handler.
    ''' </summary>
    Friend Class CbrCustomCode

#Region "Fields"

        Private m_blnInsertBusy As Boolean
        Private m_blnRemoveBusy As Boolean

#End Region

#Region "Setup"

        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

            Dim cbMnu As Microsoft.VisualStudio.CommandBars.CommandBar

            ' Add popup.
            cbMnu = AxGl.CommandbarGlobals.AddPopupMenu(g_dteMain, ParentCommandbar, "&Iterative Code", False, 0)

            ' Add menu items.
            AxGl.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbMnu, _
                "InsertIterativeCode", "Iterative Code &Inserter...", _
                "Open the 'Insert Iterative Code' dialog box", _
                AxGl.EResImage.eciCustomCodeInsert, False, _
                Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)
            AxGl.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbMnu, _
                "RemoveIterativeCode", "Iterative Code &Remover...", _
                "Open the 'Remove Iterative Code' dialog box", _
                AxGl.EResImage.eciCustomCodeRemove, False, _
                Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)
        End Sub

        Public Sub UISetup_AddCommands()

            AxGl.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "InsertIterativeCode", "Iterative Code &Inserter...", _
                "Open the 'Insert Iterative Code' dialog box", _
                AxGl.EResImage.eciCustomCodeInsert, "")
            AxGl.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "RemoveIterativeCode", "Iterative Code &Remover...", _
                "Open the 'Remove Iterative Code' dialog box", _
                AxGl.EResImage.eciCustomCodeRemove, "")
        End Sub

#End Region

#Region "Commands"

        ''' <summary>
        ''' Returns True only when CmdName belongs to this class and the status check passes. When
        ''' LastApiError is 0, a warning is shown and neither command runs.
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
                Case "InsertIterativeCode" : CustomCodeInsert()
                Case "RemoveIterativeCode" : CustomCodeRemove()
                Case Else : blnHandled = False
            End Select

            Return blnHandled
        End Function

        Private Sub CustomCodeInsert()

            ' A repeat invocation while the inserter is still running returns at once.
            If m_blnInsertBusy Then Exit Sub

            Try
                m_blnInsertBusy = True

                ' Test project state.
                If Not AxGl.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                ' If the Solution contains different project types then prompt
                ' an ignore message and exit. If it contains ONLY unsupported 
                ' project types then continue (error message will be shown at 
                ' a later stage).
                If Not AxGl.Utils.IsSupportedProjectInSolution(g_dteMain, False) Then
                    Exit Sub
                End If

                ' Stop the timers and the code window processings.
                Timers_FullStop(False, True, False)
                ' Timers and code window processing are paused before the handler edits code
                ' across the solution. They are restarted in Finally.
                CodeWindowProcessings_Stop()

                ' Do insert custom code.
                Dim oHandler As New SyvoRix.CodeSMART10.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, _
                      g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oHandler.InsertCustomCode("")

            Catch SyvoRixEx As SyvoRix.CodeSMART10.Utility.SyvoRixException : Throw
            Catch Ex As Exception : AxGl.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCustomCode.CustomCodeInsert", Ex)
            Finally
                ' Finally also runs on the early Exit Sub paths. Timers and code window processing
                ' are therefore restarted even when the checks exited before they were stopped.
                m_blnInsertBusy = False

                ' Start the timers and the code window processings.
                Timers_StartIfNecessary(False, True, False)
                CodeWindowProcessings_Start()
            End Try
        End Sub

        Private Sub CustomCodeRemove()

            ' A repeat invocation while the remover is still running returns at once.
            If m_blnRemoveBusy Then Exit Sub

            Try
                m_blnRemoveBusy = True

                ' Test project state.
                If Not AxGl.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                ' If the Solution contains different project types then prompt
                ' an ignore message and exit. If it contains ONLY unsupported 
                ' project types then continue (error message will be shown at 
                ' a later stage).
                If Not AxGl.Utils.IsSupportedProjectInSolution(g_dteMain, False) Then
                    Exit Sub
                End If

                ' Stop the timers and the code window processings.
                Timers_FullStop(False, True, False)
                CodeWindowProcessings_Stop()

                ' Do remove custom code.
                Dim oHandler As New SyvoRix.CodeSMART10.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, _
                      g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oHandler.RemoveCustomCode()

            Catch SyvoRixEx As SyvoRix.CodeSMART10.Utility.SyvoRixException : Throw
            Catch Ex As Exception : AxGl.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCustomCode.CustomCodeRemove", Ex)
            Finally
                m_blnRemoveBusy = False

                ' Start the timers and the code window processings.
                Timers_StartIfNecessary(False, True, False)
                CodeWindowProcessings_Start()
            End Try
        End Sub

#End Region

    End Class

End Namespace
