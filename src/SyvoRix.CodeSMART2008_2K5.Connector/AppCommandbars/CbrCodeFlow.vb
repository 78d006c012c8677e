' Registers two Code Flow Explorer commands and sends them to the shared g_oCodeFlow object.
' ShowCodeFlowWindow appears in the main menu and toolbar and only shows the window.
' ParseMethodInCodeFlowExplorer is placed on the code-window menus. It parses into the window
' after the same project, text-document and Visual Basic checks that the code-builder handlers
' use, creating the window first if needed.
Option Strict On
Option Explicit On

Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART2008_2K5.Globals

Namespace AppCommandbars
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    Friend Class CbrCodeFlow

        '*************************************************************************
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

            ' The command name must match the name registered in UISetup_AddCommands and the Case
            ' in HandleCommand for the click to reach ShowWindow_Click.
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, "ShowCodeFlowWindow", "Co&de Flow Explorer", _
                                                "Opens the 'Code Flow Explorer' window", EResImage.eciCodeFlow, "AXCS060")

        End Sub

        '*************************************************************************
        Public Sub UISetup_AddCommands()

            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, "ShowCodeFlowWindow", "Co&de Flow Explorer", "Opens the 'Code Flow Explorer' window", EResImage.eciCodeFlow)
            ' The parse command is registered without an image argument, like its code-window
            ' button below.
            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, "ParseMethodInCodeFlowExplorer", "&Parse Method in Code Flow Explorer", "Parses the current method in the Code Flow Explorer window")

        End Sub

        '*************************************************************************
        Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, ByVal PopupCommandbar As CommandBar)

            ' Adds the parse entry to both bars. The one-argument overload skips a bar that is
            ' Nothing, so either may be absent.
            UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
            UISetup_AddToCodeWindowMenu(PopupCommandbar)

        End Sub

        '*************************************************************************
        Friend Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)

            If ParentCommandbar Is Nothing Then
                Exit Sub
            End If

            ' The image argument is left out, so no image is supplied for this code-window entry.
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, "ParseMethodInCodeFlowExplorer", "&Parse Method in Code Flow Explorer", _
                                                "Parses the current method in the Code Flow Explorer window", , "CodeSMART_D_11", True)

        End Sub

        '*************************************************************************
        Public Sub SetToolbarButtonsVisibility()

            Dim cSettings As CyvaTor.CAppSettings = GlobalTypes.g_oAppSettings_HKCU
            cSettings = Nothing

        End Sub

        '*************************************************************************
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

            ' Uses the same ShowCodeFlowWindow command as the menu item, so both run
            ' ShowWindow_Click. The accelerator here is on F rather than d, and the button is
            ' shown as an icon only.
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, "ShowCodeFlowWindow", "Code &Flow Explorer", _
                                                "Opens the 'Code Flow Explorer' window", EResImage.eciCodeFlow, "A_12", , MsoButtonStyle.msoButtonIcon)

        End Sub

        '*************************************************************************
        Public Sub SetEditCommandButtonsVisibility()

            Dim cSettings As CyvaTor.CAppSettings = GlobalTypes.g_oAppSettings_HKCU
            cSettings = Nothing

        End Sub

        '***********************************************************************
        Public Function HandleCommand(ByVal CmdName As String) As Boolean

            ' Stays True only when CmdName is one of the two names below; any other string clears
            ' it in Case Else.
            Dim bHandled As Boolean = True

            Select Case CmdName

                Case "ShowCodeFlowWindow"
                    ShowWindow_Click()

                Case "ParseMethodInCodeFlowExplorer"
                    ParseMethod_Click()

                Case Else
                    bHandled = False

            End Select

            Return bHandled

        End Function

        '*************************************************************************
        '*************************************************************************

#Region "Specific Button Click Handlers"

        Private Sub ParseMethod_Click()

            Try

                If Utils.IsProjectOpen(GlobalTypes.g_dteMain, False) = False Then
                    Exit Sub
                End If

                If GlobalTypes.g_WindowHandler.ActiveEditorWindowType() <> Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                If Utils.IsActiveDocumentLanguageSupported(GlobalTypes.g_dteMain, ELanguageType.eltVBasic) = False Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' Parse works on the window that g_oCodeFlow owns, so the window is shown first if
                ' it has not been created yet. An existing window goes straight to Parse without
                ' another ShowWindow call.
                If GlobalTypes.g_oCodeFlow.IsCreated() = False Then
                    GlobalTypes.g_oCodeFlow.ShowWindow()
                End If

                GlobalTypes.g_oCodeFlow.Parse()

            Catch oAExc As Utility.SyvoRixException
                ' SyvoRixException goes to the caller unchanged. This Catch must stay before the
                ' generic one, which would otherwise take it.
                Throw

            Catch oExc As Exception
                ' Other exceptions are reported and not rethrown, so HandleCommand still returns
                ' True for this command.
                Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.CbrCodeFlow.cbeParseMethod_Click", oExc)
            End Try

        End Sub

        '*************************************************************************
        Private Sub ShowWindow_Click()

            Try

                ' This handler makes no project or document checks, unlike ParseMethod_Click, so
                ' the window can be opened before anything is loaded.
                GlobalTypes.g_oCodeFlow.ShowWindow()

            Catch oAExc As Utility.SyvoRixException
                Throw

            Catch oExc As Exception
                ' Reported and swallowed like the parse handler's exceptions; a SyvoRixException
                ' is still rethrown above.
                Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.CbrCodeFlow.cbeShowWindow_Click", oExc)
            End Try

        End Sub

#End Region

    End Class

End Namespace
