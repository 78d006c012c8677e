' Registers the naming-standards command with the host IDE, puts a button for it on a parent
' command bar, and opens the manager when the host dispatches that command name. HandleCommand
' matches the name and calls StandardsManager, which builds a StandardsManager from the shared
' globals and shows it. ShowHideObsoleteCommands separately shows or hides the button from a
' per-user toolbar setting. The command name string must be the same in AddCommand, AddButton,
' HandleCommand and the visibility lookup, or the button and its handler fall out of step.
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Standards

Imports EnvDTE
Imports EnvDTE80

Imports Microsoft.VisualStudio.CommandBars


Namespace AppCommandbars
Friend Class CbrStandardNames

    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "NamingStandardsManager", _
            "&Naming Standards Manager...", _
            "Opens the 'Naming Standards Manager' window", _
            EResImage.eciStandardsManager, "AXCS112", False)

    End Sub

    Public Sub UISetup_AddCommands()

        CmbUtils.AddCommand(g_dteMain, g_addinMain, "NamingStandardsManager", _
            "&Naming Standards Manager...", _
            "Opens the 'Naming Standards Manager' window", _
            EResImage.eciStandardsManager)

    End Sub

    Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

    End Sub

    Public Sub SetToolbarButtonsVisibility()

        With g_oAppSettings_HKCU
        End With

    End Sub

    ''' <summary>
    ''' Returns True only when CmdName is the single name this class owns; any other name comes back
    ''' False with no work done.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

        Dim bHandled As Boolean = True

        Select Case CmdName
            Case "NamingStandardsManager" : StandardsManager()

            Case Else : bHandled = False
        End Select

        Return bHandled

    End Function

    Private Sub StandardsManager()

        Dim Manager As StandardsManager

        ' Re-entry guard: a second request while the manager is still running returns here, and
        ' because the check sits outside the Try, this early exit does not clear the flag that the
        ' running call owns.
        If m_bExecuting_Cbr_StandardsManager Then Exit Sub

        Try

            m_bExecuting_Cbr_StandardsManager = True

            g_dteMain.StatusBar.Text = "Loading the Naming Standards Manager..."

            Manager = New StandardsManager(g_dteMain, g_addinMain, _
                                           g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                           g_oDbServer, g_oWorkspace)
            Manager.ShowManager()

        Catch axException As Utility.SyvoRixException
            ' Product exceptions pass up unchanged, while the Finally still clears the guard; any
            ' other exception is reported through Utils.ExceptionMessage and not rethrown.
            Throw

        Catch exception As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrStandardNames.StandardsManager", exception)
        Finally
            m_bExecuting_Cbr_StandardsManager = False
        End Try

    End Sub


    Private m_bExecuting_Cbr_StandardsManager As Boolean

    Public Sub ShowHideObsoleteCommands(ByVal oDTE As DTE, _
                                      ByVal oAddin As AddIn, ByVal cbMain As CommandBar)

        ' Any error resumes at the next statement, so a failed setting read leaves bShowToolbar
        ' False and a failing control is passed over instead of ending the loop.
        On Error Resume Next

        Dim oCmbControl As CommandBarControl
        Dim bShowToolbar As Boolean

        If cbMain Is Nothing Then Exit Sub

        ' The default passed is 0, which converts to False and hides the button; a nonzero stored
        ' value converts to True and shows it.
        bShowToolbar = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "ShowNSM", CType(0, Object))

        For Each oCmbControl In cbMain.Controls
            Select Case CmbUtils.GetCommandNameFromControl(oDTE, oAddin, oCmbControl)
                Case "NamingStandardsManager" : oCmbControl.Visible = bShowToolbar
                    Exit For
            End Select
        Next

    End Sub

End Class
End Namespace
