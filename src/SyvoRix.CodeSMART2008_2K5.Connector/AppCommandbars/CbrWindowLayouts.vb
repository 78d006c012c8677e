' Registers the window-layouts manager command, adds a hidden menu button for it, and opens the
' manager when the host dispatches that command name. WindowLayoutsManager creates a
' CWindowLayoutsClass object, initializes it with the IDE and the per-user settings store, then
' shows it, with a flag so only one runs at a time. ShowHideObsoleteCommands finds the button
' under the Windows popup of a given command bar and sets its visibility from a stored toolbar
' setting.
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars

Namespace AppCommandbars
Friend Class CbrWindowLayouts

    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

        Dim oButton As CommandBarButton

        oButton = CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "WindowLayoutsManager", _
            "Window Layouts &Manager...", "Opens the 'Window Layouts Manager' dialog box", _
            Globals.EResImage.eciNone, _
            BeginGroup:=True)

        ' The menu button starts hidden, and ShowHideObsoleteCommands later decides its visibility
        ' from the user setting; if AddButton returns Nothing there is nothing to hide.
        If Not oButton Is Nothing Then oButton.Visible = False

    End Sub

    Public Sub UISetup_AddCommands()

        CmbUtils.AddCommand(g_dteMain, g_addinMain, "WindowLayoutsManager", _
            "Window Layouts &Manager...", "Opens the 'Window Layouts Manager' dialog box", _
            Globals.EResImage.eciNone)

    End Sub

    ''' <summary>
    ''' Returns True only for the one name dispatched below; any other name returns False with no
    ''' work done.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

        Dim bHandled As Boolean = True

        Select Case CmdName
            Case "WindowLayoutsManager" : WindowLayoutsManager()
            Case Else : bHandled = False
        End Select

        Return bHandled

    End Function

    Private Sub WindowLayoutsManager()

        Dim oWinLayouts As AxCsWindowLayoutsNet2K5.CWindowLayouts

        ' The guard works as in CbrStandardNames: an early exit here leaves the flag untouched,
        ' and the Finally below clears it only for the call that set it.
        If m_bExecuting_Cbr_WindowLayoutsManager Then Exit Sub
        Try

            m_bExecuting_Cbr_WindowLayoutsManager = True

            Dim oResult As String = ""

            oWinLayouts = New AxCsWindowLayoutsNet2K5.CWindowLayoutsClass
            ' Each invocation builds a fresh layouts object and calls Init on it before
            ' ShowManager, so no instance is reused between commands.
            oWinLayouts.Init(g_dteMain, g_oAppSettings_HKCU)
            oWinLayouts.ShowManager()

            oWinLayouts = Nothing

        Catch axException As Utility.SyvoRixException
            Throw

        Catch exception As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrWindowLayouts.WindowLayoutsManager", _
                  exception)

        Finally
            m_bExecuting_Cbr_WindowLayoutsManager = False
        End Try

    End Sub

    Private m_bExecuting_Cbr_WindowLayoutsManager As Boolean

    Public Sub SetToolbarButtonsVisibility()

    End Sub

    Public Sub ShowHideObsoleteCommands(ByVal oDTE As DTE, _
                                      ByVal oAddin As AddIn, ByVal cbMain As CommandBar)

        On Error Resume Next

        Dim oCmbControl As CommandBarControl
        Dim oCmbPopupWindows As CommandBarPopup
        Dim oCmbControlWin As CommandBarControl
        Dim bShowToolbar As Boolean

        If cbMain Is Nothing Then Exit Sub

        ' With the default of 0 the value converts to False and the button stays hidden; a nonzero
        ' stored value shows it.
        bShowToolbar = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "ShowWindows", CType(0, Object))

        For Each oCmbControl In cbMain.Controls
            ' Both the accessible name and the control type must match; And evaluates both sides,
            ' and only a control that passes both checks is cast to CommandBarPopup on the next
            ' line.
            If oCmbControl.accName = "Windows" And oCmbControl.Type = MsoControlType.msoControlPopup Then
                oCmbPopupWindows = oCmbControl

                For Each oCmbControlWin In oCmbPopupWindows.Controls
                    Select Case CmbUtils.GetCommandNameFromControl(oDTE, oAddin, oCmbControlWin)
                        Case "WindowLayoutsManager" : oCmbControlWin.Visible = bShowToolbar
                            Exit For
                    End Select
                Next
                ' Leaves after the first Windows popup whether or not the button was found in it,
                ' so a later popup with the same name is never searched.
                Exit For
            End If
        Next
    End Sub

End Class
End Namespace
