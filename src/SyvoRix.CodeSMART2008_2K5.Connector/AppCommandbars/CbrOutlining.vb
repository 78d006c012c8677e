' Adds five outlining commands to the IDE's main menu, a toolbar popup and the code-window menus,
' and sends their invocations to handlers that drive a COutlining object. The command name strings
' are the shared key between the parts. UISetup_AddCommands registers them, each UI setup method
' uses them as button identifiers, and HandleCommand matches them, so a rename has to be made in
' every place. Each handler checks that a project is open, that the active editor window is a text
' document and that its language is Visual Basic. It then builds a fresh COutlining, initialises
' it from global IDE, settings, database and workspace objects, and calls one operation. The two
' create commands also require the active document to be made modifiable first.
Imports CyvaTor
Imports AxCsOutliningNet2K5
Imports SyvoRix.CodeSMART2008_2K5.Utility.IdeSupport
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports EnvDTE
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART2008_2K5.Globals.Utils
Imports SyvoRix.CodeSMART2008_2K5.Globals.CmbUtils

Namespace AppCommandbars

    ''' <summary>
    ''' Keeps no state of its own. Every member works through shared globals such as g_dteMain,
    ''' g_addinMain, g_WindowHandler and g_oDbServer, so these must be assigned before any setup
    ''' method or command handler runs.
    ''' </summary>
    Friend Class CbrOutlining

        ''' <summary>
        ''' Builds the main-menu popup. The button identifiers passed here must match the cases in
        ''' HandleCommand, or clicks on these buttons are not routed to this class.
        ''' </summary>
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

            '-- Code Outlining (Popup)
            Dim oPopup As CommandBar

            ' The returned popup is the parent bar for every button added below, so it must be
            ' created first.
            oPopup = AddPopupMenu(g_dteMain, ParentCommandbar, "Code O&utlining", "AXCS075", False, 0)

            AddButton(g_dteMain, g_addinMain, oPopup, "CollapseDefinitions", "Collapse &Definitions", "Collapses Definitions", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            AddButton(g_dteMain, g_addinMain, oPopup, "CollapseRegions", "Collapse R&egions", "Collapses all 'Region' definitions in the current document", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
            AddButton(g_dteMain, g_addinMain, oPopup, "CollapseZones", "Collapse Z&ones", "Collapses all 'Zone' definitions in the current document", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            AddButton(g_dteMain, g_addinMain, oPopup, "CreateRegionFromSelection", "Create &Region From Selection...", "Creates a new 'Region' based on the current selection", EResImage.eciCreateRegion, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
            AddButton(g_dteMain, g_addinMain, oPopup, "CreateZoneFromSelection", "Create &Zone From Selection...", "Creates a new 'Zone' based on the current selection", EResImage.eciCreateZone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

        End Sub

        ''' <summary>
        ''' Registers the same five names, captions, tooltips and images that the menu and toolbar
        ''' buttons use. A caption or tooltip changed here should be changed in the AddButton calls
        ''' too, or the entries will disagree.
        ''' </summary>
        Public Sub UISetup_AddCommands()

            AddCommand(g_dteMain, g_addinMain, "CollapseDefinitions", "Collapse &Definitions", "Collapses Definitions", EResImage.eciNone, "")
            AddCommand(g_dteMain, g_addinMain, "CollapseRegions", "Collapse R&egions", "Collapses all 'Region' definitions in the current document", EResImage.eciNone, "")
            AddCommand(g_dteMain, g_addinMain, "CollapseZones", "Collapse Z&ones", "Collapses all 'Zone' definitions in the current document", EResImage.eciNone, "")
            AddCommand(g_dteMain, g_addinMain, "CreateRegionFromSelection", "Create &Region From Selection...", "Creates a new 'Region' based on the current selection", EResImage.eciCreateRegion, "")
            AddCommand(g_dteMain, g_addinMain, "CreateZoneFromSelection", "Create &Zone From Selection...", "Creates a new 'Zone' based on the current selection", EResImage.eciCreateZone, "")
        End Sub

        ''' <summary>
        ''' Builds the toolbar popup with the same five buttons as the main-menu popup. Only the
        ''' popup caption and the boolean passed to AddPopupMenu differ.
        ''' </summary>
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

            '-- Outlining (Popup)
            Dim oPopup As CommandBar

            oPopup = AddPopupMenu(g_dteMain, ParentCommandbar, "Outlining", "A_7", True, 0)

            AddButton(g_dteMain, g_addinMain, oPopup, "CollapseDefinitions", "Collapse &Definitions", "Collapses Definitions", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            AddButton(g_dteMain, g_addinMain, oPopup, "CollapseRegions", "Collapse R&egions", "Collapses all 'Region' definitions in the current document", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
            AddButton(g_dteMain, g_addinMain, oPopup, "CollapseZones", "Collapse Z&ones", "Collapses all 'Zone' definitions in the current document", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            AddButton(g_dteMain, g_addinMain, oPopup, "CreateRegionFromSelection", "Create &Region From Selection...", "Creates a new 'Region' based on the current selection", EResImage.eciCreateRegion, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
            AddButton(g_dteMain, g_addinMain, oPopup, "CreateZoneFromSelection", "Create &Zone From Selection...", "Creates a new 'Zone' based on the current selection", EResImage.eciCreateZone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

        End Sub

        Public Sub SetToolbarButtonsVisibility()
            With g_oAppSettings_HKCU
            End With
        End Sub

        ''' <summary>
        ''' The result depends only on CmdName, not on whether the handler did anything. For
        ''' example, "CollapseZones" returns True even when no project is open and CollapseZones
        ''' exits early. An unknown name such as "Foo" runs nothing and returns False, so the caller
        ''' can offer it to another command bar class.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean

            Dim bHandled As Boolean
            bHandled = True

            Select Case CmdName
                Case "CollapseDefinitions" : CollapseDefinitions_m()
                Case "CollapseRegions" : CollapseRegions()
                Case "CollapseZones" : CollapseZones()
                Case "CreateRegionFromSelection" : CreateRegion()
                Case "CreateZoneFromSelection" : CreateZone()
                Case Else
                    bHandled = False
            End Select

            HandleCommand = bHandled

        End Function

        ''' <summary>
        ''' Adds the two create commands to the code-window bar and to the popup bar by calling the
        ''' single-bar overload once for each. Either argument may be Nothing, and the overload then
        ''' skips that bar.
        ''' </summary>
        Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, ByVal PopupCommandbar As CommandBar)
            UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
            UISetup_AddToCodeWindowMenu(PopupCommandbar)
        End Sub

        Friend Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)

            ' Lets callers pass a command bar that was not found without raising an error; nothing
            ' is added in that case.
            If ParentCommandbar Is Nothing Then Exit Sub

            ' Only create commands appear in the code-window menus. Unlike the main-menu and
            ' toolbar buttons, these pass non-empty identifier strings in the sixth argument, and
            ' their captions drop the trailing ellipsis.
            AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CreateRegionFromSelection", "Create &Region From Selection", "Create a new 'Region' based on the current selection", EResImage.eciCreateRegion, "CodeSMART_D_3", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
            AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CreateZoneFromSelection", "Create &Zone From Selection", "Create a new 'Zone' based on the current selection", EResImage.eciCreateZone, "CodeSMART_D_4", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

        End Sub

        Public Sub SetEditCommandButtonsVisibility()
            With g_oAppSettings_HKCU
            End With
        End Sub

        ''' <summary>
        ''' Collapses definitions in the active Visual Basic text document. Failed checks end the
        ''' command early, and the command reports any failure itself instead of letting it reach
        ''' HandleCommand.
        ''' </summary>
        Private Sub CollapseDefinitions_m()

            Try

                ' The inner handler catches every exception from the checks and the outlining
                ' call, including SyvoRixException. Such errors are reported here and do not
                ' reach the outer handlers.
                Try

                    ' The project check runs first, so with no project open the method returns
                    ' without showing either of the no-document messages below.
                    If IsProjectOpen(g_dteMain, False) = False Then Exit Sub
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    ' A text window showing a file in another language gets the same message as
                    ' having no text window at all.
                    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    ' A new instance is created for each invocation, so no outlining state carries
                    ' over between commands. g_oDbServer must be set, because its gDbCode and
                    ' gDbTeam are read during Init.
                    Dim oOutline As COutlining
                    oOutline = New COutlining()
                    oOutline.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                    oOutline.CollapseDefinitions()
                    oOutline = Nothing

                Catch ex As Exception
                    ExceptionMessage("Exception while collapsing definitions.", ex)
                End Try

            Catch ex As SyvoRixException
                Throw

            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrOutlining.CollapseDefinitions_m", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Follows the same checks and the same nested error structure as CollapseDefinitions_m,
        ''' but calls CollapseAllRegions. Any exception, SyvoRixException included, is reported by
        ''' the inner handler with a regions-specific message.
        ''' </summary>
        Private Sub CollapseRegions()

            Try

                Try

                    If IsProjectOpen(g_dteMain, False) = False Then Exit Sub
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    Dim oOutline As COutlining
                    oOutline = New COutlining()
                    ' Init receives the same global objects in the same order as in the other
                    ' handlers. A change to Init's parameters has to be made in all five handlers.
                    oOutline.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                    oOutline.CollapseAllRegions()
                    oOutline = Nothing

                Catch ex As Exception
                    ExceptionMessage("Exception while collapsing all the regions.", ex)
                End Try

            Catch ex As SyvoRixException
                Throw

            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrOutlining.CollapseRegions", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Zones correspond to the XRegion operations of COutlining. This method calls
        ''' CollapseAllXRegions, just as CreateZone calls CreateXRegionFromSelection.
        ''' </summary>
        Private Sub CollapseZones()

            Try

                Try

                    If IsProjectOpen(g_dteMain, False) = False Then Exit Sub
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    Dim oOutline As COutlining
                    oOutline = New COutlining()
                    oOutline.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                    oOutline.CollapseAllXRegions()
                    oOutline = Nothing

                Catch ex As Exception
                    ' Being inside the inner handler, this message replaces any exception from the
                    ' zone collapse, so HandleCommand still returns True and the caller sees no
                    ' error.
                    ExceptionMessage("Exception while collapsing all the zones.", ex)
                End Try

            Catch ex As SyvoRixException
                Throw

            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrOutlining.CollapseZones", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Unlike the collapse commands, this has a single handler. A SyvoRixException raised by
        ''' CreateRegionFromSelection therefore reaches the caller instead of being reported here.
        ''' </summary>
        Private Sub CreateRegion()

            Try

                ' The checks run in the same order as in the collapse commands.
                ' InsureDocumentIsModifiable is therefore never asked to open up a document that
                ' is not a Visual Basic text document.
                If IsProjectOpen(g_dteMain, False) = False Then Exit Sub
                If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                    StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' Creating a region edits the text, so unlike the collapse commands this step asks
                ' for the active document to be made modifiable first. When that returns False,
                ' the STANDARD_SCC_MESSAGE text is shown in an exclamation box and COutlining is
                ' never created.
                Dim bDocIsModifiable As Boolean = InsureDocumentIsModifiable(g_dteMain, g_dteMain.ActiveDocument)
                If bDocIsModifiable = False Then
                    MsgBox(STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Sub
                End If

                Dim oOutline As COutlining
                oOutline = New COutlining()
                oOutline.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                ' Runs only after all four checks pass, so the outlining object can rely on an
                ' open, modifiable Visual Basic text document being active.
                oOutline.CreateRegionFromSelection()
                oOutline = Nothing

            Catch ex As SyvoRixException
                ' HandleCommand has no handler of its own, so a SyvoRixException from any step
                ' here goes on to whoever called HandleCommand.
                Throw

            Catch ex As Exception
                ' Every other exception is reported here and ends the command. HandleCommand still
                ' returns True because the name matched.
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrOutlining.CreateRegion", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Mirrors CreateRegion step for step, with the single handler and the modifiability check,
        ''' but creates a zone instead of a region.
        ''' </summary>
        Private Sub CreateZone()

            Try

                If IsProjectOpen(g_dteMain, False) = False Then Exit Sub
                If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                    StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' Without this check, CreateXRegionFromSelection would be asked to edit a document
                ' that may not accept changes.
                Dim bDocIsModifiable As Boolean = InsureDocumentIsModifiable(g_dteMain, g_dteMain.ActiveDocument)
                If bDocIsModifiable = False Then
                    MsgBox(STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Sub
                End If

                Dim oOutline As COutlining
                oOutline = New COutlining()
                oOutline.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                ' The zone is built from the current selection, so what is selected when the
                ' command runs determines what the zone covers.
                oOutline.CreateXRegionFromSelection()
                oOutline = Nothing

            Catch ex As SyvoRixException
                ' As in CreateRegion, a SyvoRixException is not reported here and reaches the
                ' caller of HandleCommand.
                Throw

            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrOutlining.CreateZone", ex)
            End Try

        End Sub

    End Class

End Namespace
