' Registers Visual Studio add-in commands for three feature groups, places buttons for them on
' menus and toolbars, and routes an incoming command name to the handler that runs it. Each class
' keeps the same command name strings across UISetup_AddCommands, its button setup and
' HandleCommand, and that shared string is what links a button to its handler. Every handler first
' hides the text suggestion window, then runs one action using the shared globals for the
' environment, add-in, settings and database server. SyvoRixException is rethrown to the caller,
' and any other exception is reported through Globals.Utils.ExceptionMessage. The window layouts
' and standards manager handlers use a per-instance flag, cleared in Finally, so that a second
' request cannot start while one is still running, and ShowHideObsoleteCommands shows or hides
' their buttons from an HKCU setting.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Imports Statements"

Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Connector.GlobalTypes
Imports SyvoRix.CodeSMART2008_2K3.XmlComments

Imports VSLangProj

#End Region

Namespace AppCommandbars

#Region "XML Comments Class"

    ''' <summary>
    ''' Groups the XML comment commands; a name string added or renamed here must be changed in
    ''' UISetup_AddCommands, the button calls and HandleCommand together.
    ''' </summary>
    Friend Class CbrXMLComments

        'XML Comments for Generic code elements...
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
            ' All menu buttons go into this new popup submenu, not straight into ParentCommandbar.
            Dim cbrNew As CommandBar = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "&XML Comments", "AXCS170b", False)
            ' The second argument is the command name registered in UISetup_AddCommands, which
            ' ties this button to that command.
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbrNew, "InsertXMLComment", "Insert &XML Comment", "Inserts an XML comment for the current item")
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbrNew, "GenerateXMLCommentsFileForProject", "Generate XML Comments File for the Current &Project", "Generates XML comments file for the current project", , "", True)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbrNew, "GenerateXMLCommentsFileForSolution", "Generate XML Comments File for the Entire &Solution", "Generates XML comments file for the entire solution")
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbrNew, "BuildCommentWebPages", "&Build Comment Web Pages...", "Build Comment Web Pages", , "", True)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbrNew, "XMLPreview", "XML Comments &Preview Window", "XML Preview comment for the current code element", EResImage.eciPreviewXML, "", True)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbrNew, "CustomizeXMLCommentTemplates", "Customize the XML Comment &Templates...", "Opens the 'XML Comment Templates Manager'", EResImage.eciCommentTemplates, "", True)
        End Sub

        ''' <summary>
        ''' Registers the six XML comment commands with the add-in by name; HandleCommand later
        ''' matches these same strings.
        ''' </summary>
        Public Sub UISetup_AddCommands()
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertXMLComment", "Insert &XML Comment", "Inserts an XML comment for the current item")
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "GenerateXMLCommentsFileForProject", "Generate XML Comments File for the Current &Project", "Generates XML comments file for the current project")
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "GenerateXMLCommentsFileForSolution", "Generate XML Comments File for the Entire &Solution", "Generates XML comments file for the entire solution")
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "BuildCommentWebPages", "&Build Comment Web Pages...", "Build Comment Web Pages")
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "XMLPreview", "XML Comments &Preview Window", "XML Preview comment for the current code element", EResImage.eciPreviewXML)
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "CustomizeXMLCommentTemplates", "Customize the XML Comment &Templates...", "Opens the 'XML Comment Templates Manager'", EResImage.eciCommentTemplates)
        End Sub

        ''' <summary>
        ''' The toolbar gets only three of the commands, placed directly on ParentCommandbar with no
        ''' submenu.
        ''' </summary>
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "InsertXMLComment", "Insert &XML comment", "Inserts an XML Comment")
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "XMLPreview", "XML Comments &Preview Window", "XML Preview comment for the current code element", EResImage.eciPreviewXML)
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CustomizeXMLCommentTemplates", "Customize the XML Comment &Templates...", "Opens the 'XML Comment Templates Manager'", EResImage.eciCommentTemplates, "", True)
        End Sub

        'Hub Method
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            ' Stays True for every matched case and is cleared only by Case Else; for example,
            ' "WindowLayoutsManager" passed here falls to Case Else and returns False.
            Dim bHandled As Boolean = True 'Assume the command was "caught"

            Select Case CmdName
                ' Each handler runs synchronously, and the True result only means the name was
                ' recognised, because handlers report most exceptions themselves and do not return
                ' a status.
                Case "InsertXMLComment" : InsertXmlComment()
                Case "CustomizeXMLCommentTemplates" : m_ConfigureXmlCommentTemplates_Menu()
                Case "GenerateXMLCommentsFileForProject" : GenerateXmlComments()
                Case "GenerateXMLCommentsFileForSolution" : GenerateXmlCommentsSol()
                Case "BuildCommentWebPages" : m_CreateWebComments_Menu()
                Case Else : bHandled = False
            End Select

            Return bHandled
        End Function

        ''' <summary>
        ''' Inserts an XML comment for the current item through a fresh XMLCommentsCommands instance
        ''' that lives only for this call.
        ''' </summary>
        Private Sub InsertXmlComment()
            'Hide the Text Suggestions
            Try
                ' The empty Catch ignores any failure here, including g_oTextSuggest being
                ' Nothing, so the command still runs.
                If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
            Catch
            End Try

            Try
                'Insert the comment...
                Dim oC As New XmlComments.XMLCommentsCommands
                oC.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oC.InsertXmlComment()
                oC.ShutDown()
                oC = Nothing

            Catch ex As SyvoRixException
                ' Throw with no argument passes the SyvoRixException up unchanged and keeps its
                ' original stack trace.
                Throw
            Catch ex As Exception
                ' Any other exception is shown to the user here and not rethrown, so HandleCommand
                ' still returns True.
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrXMLComments.InsertXmlComment (System.Object, System.Boolean, System.Boolean)", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Runs the project-level XML comments file generation, using the same create, Init,
        ''' action, ShutDown order as InsertXmlComment.
        ''' </summary>
        Private Sub GenerateXmlComments()
            'Hide the Text Suggestions
            Try
                If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
            Catch
            End Try

            Try
                Dim oC As New XmlComments.XMLCommentsCommands
                oC.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                ' Works on the current project only; GenerateXmlCommentsSol is the whole-solution
                ' counterpart.
                oC.GenerateXmlCommentsInProject()
                oC.ShutDown()
                oC = Nothing

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrXMLComments.GenerateXmlComments (System.Object, System.Boolean, System.Boolean)", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Runs the solution-wide generation with the same lifecycle as the project version.
        ''' </summary>
        Private Sub GenerateXmlCommentsSol()
            'Hide the Text Suggestions
            Try
                If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
            Catch
            End Try

            Try
                Dim oC As New XmlComments.XMLCommentsCommands
                oC.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oC.GenerateXmlCommentsInSolution()
                oC.ShutDown()
                oC = Nothing

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrXMLComments.GenerateXmlCommentsSol (System.Object, System.Boolean, System.Boolean)", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the comment web pages through a short-lived XMLCommentsCommands instance.
        ''' </summary>
        Private Sub m_CreateWebComments_Menu()
            'Hide the Text Suggestions
            Try
                If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
            Catch
            End Try

            Try
                Dim oC As New XmlComments.XMLCommentsCommands
                oC.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oC.CreateWebComments()
                oC.ShutDown()
                oC = Nothing

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrXMLComments.m_CreateWebComments_Menu (System.Object, System.Boolean, System.Boolean)", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the XML comment templates manager through a short-lived XMLCommentsCommands
        ''' instance.
        ''' </summary>
        Private Sub m_ConfigureXmlCommentTemplates_Menu()
            'Hide the Text Suggestions
            Try
                If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
            Catch
            End Try

            Try
                Dim oC As New XmlComments.XMLCommentsCommands
                oC.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oC.ConfigureXmlCommentTemplates()
                oC.ShutDown()
                oC = Nothing

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrXMLComments.m_ConfigureXmlCommentTemplates_Menu (System.Object, System.Boolean, System.Boolean)", ex)
            End Try
        End Sub

    End Class

#End Region

#Region "Window Layouts Class"

    ''' <summary>
    ''' Handles the single window layouts manager command: registration, a menu button and a dialog
    ''' guarded against re-entry.
    ''' </summary>
    Friend Class CbrWindowLayouts

        'Window Layouts
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
            Dim cbrButton As CommandBarButton
            ' The button is added to the menu and hidden at once; ShowHideObsoleteCommands decides
            ' later whether it becomes visible.
            cbrButton = CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "WindowLayoutsManager", "Window Layouts &Manager...", "Opens the 'Window Layouts Manager' dialog box", , "", True)
            ' The Visible change is applied only when AddButton returned a button.
            If Not cbrButton Is Nothing Then
                cbrButton.Visible = False
            End If
        End Sub

        Public Sub UISetup_AddCommands()
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "WindowLayoutsManager", "Window Layouts &Manager...", "Opens the 'Window Layouts Manager' dialog box")
        End Sub

        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            Dim bHandled As Boolean = True 'Assume the command was "caught"

            Select Case CmdName
                Case "WindowLayoutsManager" : WindowLayoutsManager()
                Case Else : bHandled = False
            End Select

            Return bHandled
        End Function

        ''' <summary>
        ''' True while WindowLayoutsManager is running; it belongs to this instance, so it guards
        ''' only calls made through the same CbrWindowLayouts object.
        ''' </summary>
        Private m_bIsWindowLayoutsLoaded As Boolean
        Private Sub WindowLayoutsManager()
            'Hide the Text Suggestions
            Try
                If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
            Catch
            End Try

            ' A call that arrives while an earlier one is still inside ShowManager finds the flag
            ' True and returns without opening a second manager.
            If m_bIsWindowLayoutsLoaded Then Exit Sub Else m_bIsWindowLayoutsLoaded = True
            Try

                Dim strMsgGen As String = ""
                Dim objWindowLayouts As AxCsWindowLayoutsNet2K3.CWindowLayouts = New AxCsWindowLayoutsNet2K3.CWindowLayoutsClass
                ' Init must receive the environment and HKCU settings before ShowManager is
                ' called.
                objWindowLayouts.Init(g_dteMain, g_oAppSettings_HKCU)
                objWindowLayouts.ShowManager()
                'Eliminate any object references
                objWindowLayouts = Nothing

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrWindowLayouts.WindowLayoutsManager", ex)
            Finally
                ' Finally clears the flag on success, on a reported exception and on a rethrown
                ' SyvoRixException alike, so the manager can be opened again.
                m_bIsWindowLayoutsLoaded = False
            End Try
        End Sub

        Public Sub SetToolbarButtonsVisibility()
        End Sub

        Public Sub ShowHideObsoleteCommands(ByVal oDTE As EnvDTE.DTE, _
                                            ByVal oAddin As EnvDTE.AddIn, _
                                            ByVal cbMain As CommandBar)

            ' On Error Resume Next makes a failed settings read or COM control access continue
            ' with the next statement instead of raising.
            On Error Resume Next
            If Not cbMain Is Nothing Then
                ' 0 is passed as the default, and CBool(0) is False, so the button stays hidden
                ' unless the stored value is nonzero.
                Dim bState As Boolean = CBool(g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "ShowWindows", 0))

                For Each cbr As CommandBarControl In cbMain.Controls
                    ' And evaluates both conditions without short-circuiting. Only top-level
                    ' popups whose accName is "Windows" are searched.
                    If cbr.accName = "Windows" And cbr.Type = MsoControlType.msoControlPopup Then
                        With CType(cbr, CommandBarPopup)
                            For Each oControl As CommandBarControl In .Controls
                                ' Each child control is mapped back to its command name, and only
                                ' the WindowLayoutsManager control has its visibility changed.
                                Select Case CmbUtils.GetCommandNameFromControl(oDTE, oAddin, oControl)
                                    Case "WindowLayoutsManager" : oControl.Visible = bState
                                End Select
                            Next
                        End With
                        ' Stops after the first matching "Windows" popup, so any later popup with
                        ' the same name is left as it is.
                        Exit For
                    End If
                Next cbr
            End If

        End Sub

    End Class

#End Region

#Region "Standard Names Class"

    ''' <summary>
    ''' Handles the naming standards manager command: one menu button, no toolbar buttons and a
    ''' dialog guarded against re-entry.
    ''' </summary>
    Friend Class CbrStandardNames

        'Standard Names...
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
            ' Unlike the XML comments menu, the button goes directly onto ParentCommandbar, with
            ' an image and the extra "AXCS112" argument.
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "NamingStandardsManager", "&Naming Standards Manager...", "Opens the 'Naming Standards Manager' window", EResImage.eciStandardsManager, "AXCS112")
        End Sub

        Public Sub UISetup_AddCommands()
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "NamingStandardsManager", "&Naming Standards Manager...", "Opens the 'Naming Standards Manager' window", EResImage.eciStandardsManager)
        End Sub

        ''' <summary>
        ''' Adds nothing; the only control for this command is the menu button, whose visibility
        ''' ShowHideObsoleteCommands controls.
        ''' </summary>
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)
        End Sub

        ''' <summary>
        ''' Only assigns the settings object to a local and then clears it, so calling this changes
        ''' no button state.
        ''' </summary>
        Public Sub SetToolbarButtonsVisibility()
            Dim oSettings As SolvaRen.CAppSettings = g_oAppSettings_HKCU
            oSettings = Nothing
        End Sub

        'Hub Method
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            Dim bHandled As Boolean = True 'Assume the command was "caught"

            Select Case CmdName
                Case "NamingStandardsManager" : StandardsManager()
                Case Else : bHandled = False
            End Select

            Return bHandled
        End Function

        Private m_bIsStandardsManagerLoaded As Boolean
        ''' <summary>
        ''' Opens the naming standards manager, with the same hide-suggestions step and re-entry
        ''' flag as WindowLayoutsManager.
        ''' </summary>
        Private Sub StandardsManager()
            'Hide the Text Suggestions
            Try
                If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
            Catch
            End Try

            ' Returns at once while a previous call through this instance has not yet reached its
            ' Finally block.
            If m_bIsStandardsManagerLoaded Then Exit Sub Else m_bIsStandardsManagerLoaded = True
            Try

                ' The status bar text is set before the manager is built and is not cleared in
                ' this method.
                g_dteMain.StatusBar.Text = "Loading the Naming Standards Manager..."

                ' Unlike the XML comment commands, this manager also receives g_oWorkspace and
                ' takes all its dependencies through the constructor, with no separate Init call.
                Dim StdMgr As New SyvoRix.CodeSMART2008_2K3.Standards.StandardsManager( _
                    g_dteMain, _
                    g_addinMain, _
                    g_oAppSettings_HKCU, _
                    g_oAppSettings_HKLM, _
                    g_oDbServer, _
                    g_oWorkspace)

                StdMgr.ShowManager()

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrStandardNames.StandardsManager", ex)
            Finally
                ' Clears the flag however the Try block ends, so a failed load does not block
                ' later attempts.
                m_bIsStandardsManagerLoaded = False
            End Try
        End Sub

        ''' <summary>
        ''' Toggles the standards manager button from the HKCU "ShowNSM" setting, where 0 is the
        ''' default and hides it.
        ''' </summary>
        Public Sub ShowHideObsoleteCommands(ByVal oDTE As EnvDTE.DTE, _
                                            ByVal oAddin As EnvDTE.AddIn, _
                                            ByVal cbMain As CommandBar)

            On Error Resume Next
            If Not cbMain Is Nothing Then
                Dim bState As Boolean = CBool(g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "ShowNSM", 0))

                ' Only the direct controls of cbMain are scanned; unlike the window layouts
                ' version, no popup is searched.
                For Each oControl As CommandBarControl In cbMain.Controls
                    Select Case CmbUtils.GetCommandNameFromControl(oDTE, oAddin, oControl)
                        Case "NamingStandardsManager" : oControl.Visible = bState
                    End Select
                Next

            End If

        End Sub

    End Class

#End Region

End Namespace
