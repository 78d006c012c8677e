Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports SyvoRix.CodeSMART2008_2K5.Connector.GlobalTypes

Namespace AppCommandbars

    ''' <summary>
    ''' This class provides the Custom Code related commandbars and commands.
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' </remarks>
    Friend Class CbrCustomCode

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' This creates SyvoRix related new menu items for the Custom Code module inside 
        ''' the calling (and parent) menu Visual Studio .Net menu (commandbar).
        ''' </summary>
        ''' 
        ''' <param name="ParentCommandbar">
        ''' The commandbar that represents the menu whose child sub-menu items represent
        ''' the newly created commands.
        ''' </param>
        ''' 
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
            ' The popup holds both iterative-code buttons. Command names passed to AddButton must
            ' match the names registered in UISetup_AddCommands and the cases in HandleCommand,
            ' because a command is dispatched only by its name.
            Dim oCbrIterativeCode As Microsoft.VisualStudio.CommandBars.CommandBar

            '--- Add commandbar(s).
            oCbrIterativeCode = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "&Iterative Code", "AXCS160", False, 0)

            '--- Add command buttons.
            CmbUtils.AddButton(g_dteMain, g_addinMain, oCbrIterativeCode, "InsertIterativeCode", "Iterative Code &Inserter...", "Opens the 'Insert Iterative Code' dialog box", EResImage.eciCustomCodeInsert, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
            CmbUtils.AddButton(g_dteMain, g_addinMain, oCbrIterativeCode, "RemoveIterativeCode", "Iterative Code &Remover...", "Opens the 'Remove Iterative Code' dialog box", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
        End Sub

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' This creates SyvoRix related new commands inside the Commands collection
        ''' of the Visual Studio .Net IDE of the actual instance. 
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' The commands that are attached to the menu and toolbar items are created here.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Public Sub UISetup_AddCommands()
            '--- Add commands to the Command collection.
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertIterativeCode", "Iterative Code &Inserter...", "Opens the 'Insert Iterative Code' dialog box", EResImage.eciCustomCodeInsert, "")
            ' Each name registered here needs a matching Case in HandleCommand. A name without one
            ' makes HandleCommand return False for it.
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "RemoveIterativeCode", "Iterative Code &Remover...", "Opens the 'Remove Iterative Code' dialog box", EResImage.eciNone, "")
        End Sub

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' This translates the incomming (passed) command names into calls to the appropriate
        ''' procedures. 
        ''' </summary>
        ''' 
        ''' <param name="CmdName">
        ''' The internal name that represent the selected command related to the invoking commandbar
        ''' element (control).
        ''' </param>
        ''' 
        ''' <returns>
        ''' If returns <see langword="True"/> as processing of command took place; otherwise <see langword="False"/>.
        ''' </returns>
        ''' 
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            '--- Assume that we know everything that comes in as command ;-)
            HandleCommand = True
            '--- This should be a sub(?) but will be called from a function.
            Select Case CmdName
                ' True means only that the name was recognised. Both handlers show ordinary
                ' exceptions themselves and then return normally, and they also return after an
                ' early exit. So True does not mean that code was inserted or removed.
                Case "InsertIterativeCode" : CustomCodeInsert()
                Case "RemoveIterativeCode" : CustomCodeRemove()
                Case Else
                    '--- We do not know this "command" here.
                    HandleCommand = False
            End Select
        End Function

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' This prepares the state of the Custom Code related Visual Studio .Net commandbar 
        ''' elements (commands).
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' This is a "fallback" procedure only.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Public Sub SetToolbarButtonsVisibility()

        End Sub

#Region " CodeBuilders command handlers "
        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Inserts custom code into the app.
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Dim m_InsertCC_InProcess As Boolean
        ''' <summary>
        ''' Opens the insert dialog through a new ErrorHandling object. The in-process flag stops a
        ''' second call that arrives while one is still running. A SyvoRixException passes on to
        ''' the caller. Any other exception is shown through Globals.Utils.ExceptionMessage and not
        ''' rethrown.
        ''' </summary>
        Private Sub CustomCodeInsert()
            Dim oErrHandler As CodeSMART2008_2K5.ErrorHandling.ErrorHandling

            If m_InsertCC_InProcess = True Then Exit Sub
            Try
                '--- Check if this procedure is IN process.
                If m_InsertCC_InProcess = True Then
                    Exit Sub
                Else
                    ' The flag is set inside the Try, so the Finally block clears it again after
                    ' the early returns below. Without that, one call with no open project would
                    ' lock this command for the rest of the session.
                    m_InsertCC_InProcess = True
                End If

                ' The command needs an open project and a supported project in the solution.
                ' Otherwise it returns before any timer is stopped or the dialog is opened.
                If Globals.Utils.IsProjectOpen(g_dteMain, False) = False Then
                    Exit Sub
                End If
                If Globals.Utils.IsSupportedProjectInSolution(g_dteMain, False) = False Then
                    Exit Sub
                End If

                '--- Suspend all timers and actual processings.
                Timers_FullStop(False, True, False)
                ' Background timers and code-window processing are suspended while code is
                ' inserted, and resumed in Finally with the same three flags. Change the stop and
                ' start calls together so the restart matches what was stopped.
                CodeWindowProcessings_Stop()

                '--- Create new error handling object.
                oErrHandler = New CodeSMART2008_2K5.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)

                oErrHandler.InsertCustomCode("")
                oErrHandler = Nothing

            Catch ex As SyvoRixException
                '--- Throw(n) a new exception to the (main) calling procedure 
                '--- handler. This allows to log information from this
                '--- point and provides the ability to dispose local variables
                '--- automatically due to the fact they are running of the scope 
                '--- until a (next) calling procedure handler will be reached.
                Throw

            Catch ex As Exception
                '--- Put some extended information in front of the exception itself.
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrCustomCode.CustomCodeInsert", ex)
            Finally
                '********************************************************
                '--- Take this line if this procecure runs directly under UI control/first level sub.
                m_InsertCC_InProcess = False
                '--- Take those lines if this procecure may run IN PARALLEL with _SCR_ or updater/_CC_ or _Widths_ or _VarDims_.
                Timers_StartIfNecessary(False, True, False)
                ' Resumed in Finally, so processing also restarts when the dialog throws,
                ' including the rethrown SyvoRixException.
                CodeWindowProcessings_Start()
                '********************************************************
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Removes custom code from the app.
        ''' </summary>
        ''' 
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------------------------
        Dim m_RemoveCC_InProcess As Boolean
        ''' <summary>
        ''' Same structure as CustomCodeInsert, but with its own flag. An insert and a remove are
        ''' guarded independently of each other. Keep the two methods in step when changing either
        ''' one.
        ''' </summary>
        Private Sub CustomCodeRemove()
            Dim oErrHandler As CodeSMART2008_2K5.ErrorHandling.ErrorHandling

            If m_RemoveCC_InProcess = True Then Exit Sub
            Try
                '--- Check if this procedure is IN process.
                If m_RemoveCC_InProcess = True Then
                    Exit Sub
                Else
                    ' Set inside the Try so the Finally block clears it after the project checks
                    ' return early.
                    m_RemoveCC_InProcess = True
                End If


                If Globals.Utils.IsProjectOpen(g_dteMain, False) = False Then
                    Exit Sub
                End If
                If Globals.Utils.IsSupportedProjectInSolution(g_dteMain, False) = False Then
                    Exit Sub
                End If

                '--- Suspend all timers and actual processings.
                Timers_FullStop(False, True, False)
                ' Suspended with the same flags that the Finally block passes when restarting.
                ' Keep both sets of flags identical.
                CodeWindowProcessings_Stop()

                '--- Create new error handling object.
                oErrHandler = New CodeSMART2008_2K5.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)

                oErrHandler.RemoveCustomCode()
                oErrHandler = Nothing

            Catch ex As SyvoRixException
                '--- Throw(n) a new exception to the (main) calling procedure 
                '--- handler. This allows to log information from this
                '--- point and provides the ability to dispose local variables
                '--- automatically due to the fact they are running of the scope 
                '--- until a (next) calling procedure handler will be reached.
                Throw

            Catch ex As Exception
                '--- Put some extended information in front of the exception itself.
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrCustomCode.CustomCodeRemove", ex)
            Finally
                '********************************************************
                '--- Take this line if this procecure runs directly under UI control/first level sub.
                m_RemoveCC_InProcess = False
                '--- Take those lines if this procecure may run IN PARALLEL with _SCR_ or updater/_CC_ or _Widths_ or _VarDims_.
                Timers_StartIfNecessary(False, True, False)
                ' Runs on every path through the Try, including a thrown exception, so processing
                ' is always resumed.
                CodeWindowProcessings_Start()
                '********************************************************
            End Try
        End Sub
#End Region

    End Class
End Namespace
