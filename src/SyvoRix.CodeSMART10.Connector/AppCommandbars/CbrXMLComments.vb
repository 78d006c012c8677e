Option Strict Off
Option Explicit On
Option Infer Off

Imports EnvDTE

Imports Microsoft.VisualStudio.CommandBars

Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility
Imports SyvoRix.CodeSMART10.XmlComments


Namespace AppCommandbars

  '''
  ''' Handle CodeSmart XML Comments commandbars.
  '''

  Friend Class CbrXMLComments

#Region " 'XML Comments' Add-in menu creation "

    '  Procedure CbrXMLComments.UISetup_AddToMenu
    '********
    '  DESCRIPTION: Creates the 'XML Comments' popup menu and its entries.
    '********
    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

      '  Before adding any code to this sub, keep this
      '  in mind: this line simply adds a commandbar entry
      '  *in memory*, to the visual studio editor window.

      ' Create the 'Comments.' commandbar.
      Dim cbrXMLComments As CommandBar

      ' The four buttons below are placed in this popup, in the order they are added.
      cbrXMLComments = CommandbarGlobals.AddPopupMenu(g_dteMain, ParentCommandbar, "&XML Comments", False, 0)

      '// 'Insert XMLComment' commandbar button.

      CommandbarGlobals.AddButton(g_dteMain, g_addinMain,
            cbrXMLComments, "InsertXMLComment", "Insert &XML Comment",
                "Insert an XML comment for the current item", EResImage.eciNone, False, MsoButtonStyle.msoButtonIconAndCaption)

      '// 'Live XML Preview Window' commandbar button.

      CommandbarGlobals.AddButton(g_dteMain, g_addinMain,
            cbrXMLComments, "XMLPreview", "XML Comments &Preview Window",
                "XML Preview comment for the current code element", EResImage.eciPreviewXML, True, MsoButtonStyle.msoButtonIconAndCaption)

      '// 'Build Web Comment Page' commandbar button.

      CommandbarGlobals.AddButton(g_dteMain, g_addinMain,
            cbrXMLComments, "BuildWebCommentPages", "Build &Web Comment Pages",
                "Build solution web pages containing XML comments", EResImage.eciNone, False, MsoButtonStyle.msoButtonIconAndCaption)

      '// 'Customize the XML Comment Templates' lauch commandbar button.

      CommandbarGlobals.AddButton(g_dteMain, g_addinMain,
            cbrXMLComments, "CustomizeXMLCommentTemplates", "Customize the XML Comment &Templates...",
                "Open the 'XML Comment Templates Manager'", EResImage.eciCommentTemplates, True, MsoButtonStyle.msoButtonIconAndCaption)

      End Sub ' CbrXMLComments.UISetup_AddToMenu

    '  Procedure CbrXMLComments.UISetup_AddCommands
    '********
    '  DESCRIPTION: Ensures commands identifiers are set at the IDE level. 
    '    Note: this method must be called once for every new commandbar
    '    entry added to the 'XML Comments' add-in child popup menu.
    '********
    Public Sub UISetup_AddCommands()

      ' Each name here must match the name given to AddButton in both the menu and the toolbar
      ' setup. Three of them must also match a Case in HandleCommand.
      CommandbarGlobals.AddCommand(g_dteMain, g_addinMain,
                "InsertXMLComment", "Insert &XML Comment", "Insert an XML comment for the current item", EResImage.eciNone, "")
      CommandbarGlobals.AddCommand(g_dteMain, g_addinMain,
                "XMLPreview", "XML Comments &Preview Window", "XML Preview comment for the current code element", EResImage.eciPreviewXML, "")
      CommandbarGlobals.AddCommand(g_dteMain, g_addinMain,
                "BuildWebCommentPages", "Build &Web Comment Pages", "Build solution web pages containing XML comments", EResImage.eciNone, "")
      CommandbarGlobals.AddCommand(g_dteMain, g_addinMain,
                "CustomizeXMLCommentTemplates", "Customize the XML Comment &Templates...", "Open the 'XML Comment Templates Manager'", EResImage.eciCommentTemplates, "")

      End Sub ' CbrXMLComments.UISetup_AddCommands

#End Region ' 'XML Comments' Add-in menu creation

#Region " 'XML comments toolbars' creation "

    '  Procedure CbrXMLComments.UISetup_AddToToolbar
    '********
    '  DESCRIPTION: Create the 'XML Comments' toolbars.
    '********
    Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

      '// 'Insert XMLComment' toolbar button.

      CommandbarGlobals.AddButton(g_dteMain, g_addinMain,
            ParentCommandbar, "InsertXMLComment", "Insert &XML comment",
                "Insert an XML Comment", EResImage.eciNone, False, MsoButtonStyle.msoButtonIconAndCaption)

      ' Toolbar buttons reuse the menu command names, so a click from either place reaches the
      ' same Case in HandleCommand.
      CommandbarGlobals.AddButton(g_dteMain, g_addinMain,
            ParentCommandbar, "XMLPreview", "XML Comments &Preview Window",
                "XML Preview comment for the current code element", EResImage.eciPreviewXML, True, MsoButtonStyle.msoButtonIconAndCaption)

      CommandbarGlobals.AddButton(g_dteMain, g_addinMain,
            ParentCommandbar, "BuildWebCommentPages", "Build &Web Comment Pages",
                "Build solution web pages containing XML comments", EResImage.eciNone, False, MsoButtonStyle.msoButtonIconAndCaption)

      CommandbarGlobals.AddButton(g_dteMain, g_addinMain,
            ParentCommandbar, "CustomizeXMLCommentTemplates", "Customize the XML Comment &Templates...",
                "Open the 'XML Comment Templates Manager'", EResImage.eciCommentTemplates, True, MsoButtonStyle.msoButtonIconAndCaption)

      End Sub ' CbrXMLComments.UISetup_AddToToolbar

#End Region ' 'XML comments toolbars' creation

#Region " 'XmlComments.' commands processing "

    '  Procedure CbrXMLComments.HandleCommand
    '********
    '  DESCRIPTION: Dispatches the current add-in commands (feature commands *here* version 10.0).
    '  INPUT: CmdName: the command identifier.
    '  OUTPUT:
    '         Commands not handled by this method (not handled *here*) are
    '         handled either by the OnCommandExec method when they are external tools
    '         called by this add-in, or by Visual Studio.
    '********
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

      ' This object is only created when the warning has to be shown.
      Dim oAppSuppG As DraraRen.CSuppGlobal

      '// Handle an invalid Regcode.

      If g_oAppSettings_HKLM.LastApiError = 0 Then
        ' When LastApiError is 0, the warning is shown and no command runs. Returning False
        ' reports the command as not handled.
        oAppSuppG = New DraraRen.CSuppGlobal()
        oAppSuppG.ShowWarning("")
        Return False
      End If

      ' True is the default result. Only Case Else sets it back to False.
      HandleCommand = True

      ' Matching is on the exact command name string, as registered by UISetup_AddCommands.
      Select Case CmdName

        '//****
        Case "InsertXMLComment"
          InsertXmlComment()

          '//****
        Case "CustomizeXMLCommentTemplates"
          m_ConfigureXmlCommentTemplates_Menu()

          '//****
        Case "BuildWebCommentPages"
          m_CreateWebComments_Menu()

          '  External add-in call made by the command above. Not handled here.
        Case Else
          ' Any other name, including "XMLPreview", returns False so the caller can pass it on.
          HandleCommand = False

      End Select

      End Function ' CbrXMLComments.HandleCommand

    '  Sub InsertXmlComment
    '*********
    '  DESCRIPTION: Insert an XML comment for the current item.
    '*********
    Private Sub InsertXmlComment()

      ' Each command builds its own XMLCommentsCommands object, and nothing is kept between calls.
      Dim oXmlCommentsCommands As XMLCommentsCommands

      Try

        oXmlCommentsCommands = New XMLCommentsCommands()

        ' Init must run before any command method. It hands over the shared IDE, add-in, settings,
        ' database and window handler objects.
        oXmlCommentsCommands.Init(g_dteMain, g_addinMain,
                    g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)

        ' Acts on the item at the current position in the active code window.
        oXmlCommentsCommands.InsertXmlComment()

        ' ShutDown is called right after the command returns, before this method exits.
        oXmlCommentsCommands.ShutDown()

      Catch ax As SyvoRixException
        ' A SyvoRixException goes up to the caller unchanged. Other exceptions are shown here and
        ' swallowed, so HandleCommand still returns True.
        Throw
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " &
              "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrXMLComments.InsertXmlComment (System.Object, System.Boolean, System.Boolean)", ex)
      Finally
        '  Add any required cleanup code here.
      End Try

      End Sub ' InsertXmlComment

    '  Sub GenerateXmlComments
    '*********
    '  DESCRIPTION: Generate all missing XML comments for the
    '    current project code items.
    '*********
    Private Sub GenerateXmlComments()

      Dim oXmlCommentsCommands As XMLCommentsCommands

      Try

        oXmlCommentsCommands = New XMLCommentsCommands()

        oXmlCommentsCommands.Init(g_dteMain, g_addinMain,
                    g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)

        oXmlCommentsCommands.GenerateXmlCommentsInProject()

        oXmlCommentsCommands.ShutDown()

      Catch ax As SyvoRixException
        Throw
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " &
              "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrXMLComments.GenerateXmlComments (System.Object, System.Boolean, System.Boolean)", ex)
      Finally
        '  Add any required cleanup code here.
      End Try

      End Sub ' GenerateXmlComments

    '  Sub GenerateXmlCommentsSol
    '*********
    '  DESCRIPTION: Generate all missing XML comments for the
    '    current solution code items.
    '*********
    Private Sub GenerateXmlCommentsSol()

      Dim oXmlCommentsCommands As XMLCommentsCommands

      Try

        oXmlCommentsCommands = New XMLCommentsCommands()

        oXmlCommentsCommands.Init(g_dteMain, g_addinMain,
                    g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)

        oXmlCommentsCommands.GenerateXmlCommentsInSolution()

        oXmlCommentsCommands.ShutDown()

      Catch ax As SyvoRixException
        Throw
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " &
              "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrXMLComments.GenerateXmlCommentsSol (System.Object, System.Boolean, System.Boolean)", ex)
      Finally
        '  Add any required cleanup code here.
      End Try

      End Sub ' GenerateXmlCommentsSol

    '  Sub m_CreateWebComments_Menu
    '*********
    '  DESCRIPTION: Create web solution comment pages.
    '*********
    Private Sub m_CreateWebComments_Menu()

      Dim oXmlCommentsCommands As XMLCommentsCommands

      Try

        ' Same order as the other commands: create, Init, run the command, ShutDown.
        oXmlCommentsCommands = New XMLCommentsCommands()

        oXmlCommentsCommands.Init(g_dteMain, g_addinMain,
                    g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)

        ' Builds the web comment pages for the whole solution, as the menu caption describes.
        oXmlCommentsCommands.CreateWebComments()

        oXmlCommentsCommands.ShutDown()

      Catch ax As SyvoRixException
        Throw
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " &
              "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrXMLComments.m_CreateWebComments_Menu (System.Object, System.Boolean, System.Boolean)", ex)
      Finally
        '  Add any required cleanup code here.
      End Try

      End Sub ' m_CreateWebComments_Menu

    '  Sub m_ConfigureXmlCommentTemplates_Menu
    '*********
    '  DESCRIPTION: Configure XML comment templates.
    '*********
    Private Sub m_ConfigureXmlCommentTemplates_Menu()

      Dim oXmlCommentsCommands As XMLCommentsCommands

      Try

        ' A new object is used here as well, so template changes are not held by this class.
        oXmlCommentsCommands = New XMLCommentsCommands()

        oXmlCommentsCommands.Init(g_dteMain, g_addinMain,
                    g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)

        oXmlCommentsCommands.ConfigureXmlCommentTemplates()

        oXmlCommentsCommands.ShutDown()

      Catch ax As SyvoRixException
        ' As in the other commands, only a SyvoRixException leaves this method.
        Throw
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " &
              "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrXMLComments.m_ConfigureXmlCommentTemplates_Menu (System.Object, System.Boolean, System.Boolean)", ex)
      Finally
        '  Add any required cleanup code here.
      End Try

      End Sub ' m_ConfigureXmlCommentTemplates_Menu

#End Region ' 'XmlComments.' commands processing

  End Class ' CbrXMLComments
End Namespace
