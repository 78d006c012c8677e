' Builds the XML comments submenu and toolbar buttons, registers their commands with the host IDE,
' and turns dispatched command names into calls on XMLCommentsCommands. Each handler follows the
' same lifetime: create a new XMLCommentsCommands, call Init with the shared globals (IDE, add-in,
' both settings stores, database server, window handler), run one operation, call ShutDown and
' drop the reference, so no instance outlives a single command. Registration and placement are
' separate steps: UISetup_AddCommands creates the named commands, and the other UISetup methods
' place buttons bound to those same names on a menu or toolbar.
Imports SyvoRix.CodeSMART2008_2K5.Globals

Namespace AppCommandbars
Friend Class CbrXMLComments


    ''' <summary>
    ''' Creates the XML Comments popup under ParentCommandbar and adds the buttons to the popup's
    ''' own command bar, not to ParentCommandbar itself.
    ''' </summary>
    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

        Dim cbMenu As Microsoft.VisualStudio.CommandBars.CommandBar

        ' This submenu holds four entries. BeginGroup:=True starts a new group before the Preview
        ' entry and before the Customize entry.
        cbMenu = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "&XML Comments", "AXCS170b")

        CmbUtils.AddButton(g_dteMain, g_addinMain, cbMenu, "InsertXMLComment", _
            "Insert &XML Comment", "Inserts an XML comment for the current item", _
            Globals.EResImage.eciNone, BeginGroup:=False)

        CmbUtils.AddButton(g_dteMain, g_addinMain, cbMenu, _
            "XMLPreview", "XML Comments &Preview Window", _
            "XML Preview comment for the current code element", _
            Globals.EResImage.eciPreviewXML, BeginGroup:=True)

        CmbUtils.AddButton(g_dteMain, g_addinMain, cbMenu, "BuildWebCommentPages", _
            "Build &Web Comment Pages", "Builds solution web pages containing XML comments", _
            Globals.EResImage.eciNone, BeginGroup:=False)

        CmbUtils.AddButton(g_dteMain, g_addinMain, cbMenu, _
            "CustomizeXMLCommentTemplates", "Customize the XML Comment &Templates...", _
            "Opens the 'XML Comment Templates Manager'", _
            Globals.EResImage.eciOptions, _
            BeginGroup:=True)

    End Sub

    Public Sub UISetup_AddCommands()

        ' Each name registered here is also the key HandleCommand switches on and the key the
        ' buttons are bound to, so renaming one means renaming it in every place.
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertXMLComment", _
            "Insert &XML Comment", "Inserts an XML comment for the current item", _
            Globals.EResImage.eciNone)

        CmbUtils.AddCommand(g_dteMain, g_addinMain, "XMLPreview", _
            "XML Comments &Preview Window", "XML Preview comment for the current code element", _
            Globals.EResImage.eciPreviewXML)

        CmbUtils.AddCommand(g_dteMain, g_addinMain, "BuildWebCommentPages", _
            "Build &Web Comment Pages", "Builds solution web pages containing XML comments", _
            Globals.EResImage.eciNone)

        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CustomizeXMLCommentTemplates", _
            "Customize the XML Comment &Templates...", "Opens the 'XML Comment Templates Manager'", _
            Globals.EResImage.eciOptions)


    End Sub

    Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)


        ' The toolbar gets the same four commands as the submenu, with group breaks before the
        ' preview and template buttons; the first button's caption and tooltip are worded
        ' differently from the menu entry.
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "InsertXMLComment", _
            "Insert &XML comment", "Inserts an XML Comment", Globals.EResImage.eciNone)

        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "XMLPreview", _
            "XML Comments &Preview Window", "XML Preview comment for the current code element", _
            Globals.EResImage.eciPreviewXML, BeginGroup:=True)

        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
            "BuildWebCommentPages", "Build &Web Comment Pages", _
            "Builds solution web pages containing XML comments", Globals.EResImage.eciNone)

        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
            "CustomizeXMLCommentTemplates", "Customize the XML Comment &Templates...", _
            "Opens the 'XML Comment Templates Manager'", _
            Globals.EResImage.eciOptions, BeginGroup:=True)

    End Sub



    ''' <summary>
    ''' Returns True only for the names dispatched below; any other name returns False with no work
    ''' done.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

        Dim bHandled As Boolean = True

        Select Case CmdName
            Case "InsertXMLComment" : Me.InsertXmlComment()

            Case "CustomizeXMLCommentTemplates" : Me.m_ConfigureXmlCommentTemplates_Menu()

            Case "BuildWebCommentPages" : Me.m_CreateWebComments_Menu()

            Case Else : bHandled = False
        End Select

        Return bHandled

    End Function

    ''' <summary>
    ''' Passes no position or selection of its own; XMLCommentsCommands works from the IDE object it
    ''' was given in Init.
    ''' </summary>
    Private Sub InsertXmlComment()

        Dim xmlCommands As XMLComments.XMLCommentsCommands

        Try

            xmlCommands = New XMLComments.XMLCommentsCommands
            xmlCommands.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, _
                           g_WindowHandler)
            xmlCommands.InsertXmlComment()
            xmlCommands.ShutDown()
            xmlCommands = Nothing

        Catch axException As Utility.SyvoRixException
            ' SyvoRixException goes back unchanged to whoever called HandleCommand; any other
            ' exception is shown by Utils.ExceptionMessage and swallowed, so HandleCommand still
            ' returns True for that command.
            Throw

        Catch exception As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrXMLComments.InsertXmlComment (System.Object, System.Boolean, System.Boolean)", _
                  exception)
        End Try

    End Sub

    Private Sub GenerateXmlComments()

        Dim xmlCommands As XMLComments.XMLCommentsCommands

        Try

            xmlCommands = New XMLComments.XMLCommentsCommands
            xmlCommands.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, _
                           g_WindowHandler)
            xmlCommands.GenerateXmlCommentsInProject()
            xmlCommands.ShutDown()
            xmlCommands = Nothing

        Catch axException As Utility.SyvoRixException
            Throw

        Catch exception As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrXMLComments.GenerateXmlComments (System.Object, System.Boolean, System.Boolean)", _
                  exception)
        End Try

    End Sub

    Private Sub GenerateXmlCommentsSol()

        Dim xmlCommands As XMLComments.XMLCommentsCommands

        Try

            xmlCommands = New XMLComments.XMLCommentsCommands
            xmlCommands.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, _
                           g_WindowHandler)
            xmlCommands.GenerateXmlCommentsInSolution()
            xmlCommands.ShutDown()
            xmlCommands = Nothing

        Catch axException As Utility.SyvoRixException
            Throw

        Catch exception As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrXMLComments.GenerateXmlCommentsSol (System.Object, System.Boolean, System.Boolean)", _
                  exception)
        End Try

    End Sub

    ''' <summary>
    ''' Handles BuildWebCommentPages with the same create, Init, run and ShutDown sequence as
    ''' InsertXmlComment, with CreateWebComments as the single operation.
    ''' </summary>
    Private Sub m_CreateWebComments_Menu()

        Dim xmlCommands As XMLComments.XMLCommentsCommands

        Try

            xmlCommands = New XMLComments.XMLCommentsCommands
            xmlCommands.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, _
                           g_WindowHandler)
            xmlCommands.CreateWebComments()
            xmlCommands.ShutDown()
            xmlCommands = Nothing

        Catch axException As Utility.SyvoRixException
            Throw

        Catch exception As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrXMLComments.m_CreateWebComments_Menu (System.Object, System.Boolean, System.Boolean)", _
                  exception)
        End Try

    End Sub

    ''' <summary>
    ''' Handles CustomizeXMLCommentTemplates with ConfigureXmlCommentTemplates as the one operation;
    ''' exceptions are split the same way as in InsertXmlComment.
    ''' </summary>
    Private Sub m_ConfigureXmlCommentTemplates_Menu()

        Dim xmlCommands As XMLComments.XMLCommentsCommands

        Try

            xmlCommands = New XMLComments.XMLCommentsCommands
            xmlCommands.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, _
                           g_WindowHandler)
            xmlCommands.ConfigureXmlCommentTemplates()
            xmlCommands.ShutDown()
            xmlCommands = Nothing

        Catch axException As Utility.SyvoRixException
            Throw

        Catch exception As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrXMLComments.m_ConfigureXmlCommentTemplates_Menu (System.Object, System.Boolean, System.Boolean)", _
                  exception)
        End Try

    End Sub


End Class
End Namespace
