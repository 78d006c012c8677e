' Builds the Code Outlining menu, toolbar popup and code-window context-menu entries, and runs
' their commands through a new outlining object on each call. Command names are string keys shared
' by UISetup_AddCommands, the UISetup_AddTo methods and the Select Case in HandleCommand, so a
' renamed command must change in all of them or HandleCommand returns False for it. Each action
' first checks for an open project, an active text editor and a Visual Basic document. The two
' create commands also require the document to be modifiable. Each action then builds and Inits a
' COutliningClass from the shared global IDE, settings, database and workspace objects before
' calling it.
Imports Microsoft.VisualStudio.CommandBars
Imports EnvDTE
Imports EnvDTE80
Imports AxCsOutliningNet10
Imports DraraRen

Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility


Namespace AppCommandbars

''' <summary>
''' Holds no fields; every method reads the shared globals such as g_dteMain, g_addinMain and the
''' settings objects, so nothing is kept from one command to the next.
''' </summary>
Friend Class CbrOutlining

  '**********************************************************************
  '  Sub-menu of the CodeSMART menu. Create includes large and small 
  '  buttons displayed on the CodeSMART toolbar
  '

  Public Sub UISetup_AddToMenu(ParentCommandbar As CommandBar)
    Dim oSubCommandbar As CommandBar
    Dim sSubmenuCmd As String

    sSubmenuCmd = "Code O&utlining"

    ' The popup returned here is the parent of every button below; the toolbar variant builds its
    ' own popup with a different caption and an extra True argument.
    oSubCommandbar = CommandbarGlobals.AddPopupMenu(g_dteMain, ParentCommandbar, sSubmenuCmd)

    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, oSubCommandbar, _
      CommandName:="CollapseDefinitions", _
      Caption:="Collapse &Definitions", _
      ToolTip:="Collapses Definitions")

    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, oSubCommandbar, _
      CommandName:="CollapseRegions", _
      Caption:="Collapse R&egions", _
      ToolTip:="Collapses all 'Region' definitions in the current document")

    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, oSubCommandbar, _
      CommandName:="CollapseZones", _
      Caption:="Collapse Z&ones", _
      ToolTip:="Collapses all 'Zone' definitions in the current document")

    ' BeginGroup starts a new group on the bar, so the two create commands sit apart from the
    ' three collapse commands.
    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, oSubCommandbar, _
      CommandName:="CreateRegionFromSelection", _
      Caption:="Create &Region From Selection...", _
      ToolTip:="Creates a new 'Region' based on the current selection", _
      BeginGroup:=True)

    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, oSubCommandbar, _
      CommandName:="CreateZoneFromSelection", _
      Caption:="Create &Zone From Selection...", _
      ToolTip:="Creates a new 'Zone' based on the current selection")

  End Sub

  ''' <summary>
  ''' Registers the same five commands, apart from any bar; captions and tooltips repeat those given
  ''' to the buttons, so the two sets need to be kept in step.
  ''' </summary>
  Public Sub UISetup_AddCommands()

    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, CommandName:="CollapseDefinitions", Caption:="Collapse &Definitions", ToolTip:="Collapses Definitions")

    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, CommandName:="CollapseRegions", Caption:="Collapse R&egions", ToolTip:="Collapses all 'Region' definitions in the current document")

    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, CommandName:="CollapseZones", Caption:="Collapse Z&ones", ToolTip:="Collapses all 'Zone' definitions in the current document")

    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, CommandName:="CreateRegionFromSelection", Caption:="Create &Region From Selection...", ToolTip:="Creates a new 'Region' based on the current selection")

    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, CommandName:="CreateZoneFromSelection", Caption:="Create &Zone From Selection...", ToolTip:="Creates a new 'Zone' based on the current selection")

  End Sub

  ''' <summary>
  ''' Same five buttons as the menu, in the same order and grouping, under a popup captioned
  ''' "Outlining".
  ''' </summary>
  Public Sub UISetup_AddToToolbar(ParentCommandbar As CommandBar)
    Dim oSubCommandbar As CommandBar
    Dim sSubmenuCmd As String

    sSubmenuCmd = "Outlining"

    oSubCommandbar = CommandbarGlobals.AddPopupMenu(g_dteMain, ParentCommandbar, sSubmenuCmd, True)

    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, oSubCommandbar, _
      CommandName:="CollapseDefinitions", _
      Caption:="Collapse &Definitions", _
      ToolTip:="Collapses Definitions")

    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, oSubCommandbar, _
      CommandName:="CollapseRegions", _
      Caption:="Collapse R&egions", _
      ToolTip:="Collapses all 'Region' definitions in the current document")

    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, oSubCommandbar, _
      CommandName:="CollapseZones", _
      Caption:="Collapse Z&ones", _
      ToolTip:="Collapses all 'Zone' definitions in the current document")


    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, oSubCommandbar, _
      CommandName:="CreateRegionFromSelection", _
      Caption:="Create &Region From Selection...", _
      ToolTip:="Creates a new 'Region' based on the current selection", _
      BeginGroup:=True)

    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, oSubCommandbar, _
      CommandName:="CreateZoneFromSelection", _
      Caption:="Create &Zone From Selection...", _
      ToolTip:="Creates a new 'Zone' based on the current selection")

  End Sub

  ''' <summary>
  ''' A True result only means the name matched one of the five commands and its handler ran. The
  ''' handlers exit quietly or show their own message when a guard fails, and they report most
  ''' exceptions themselves.
  ''' </summary>
  Public Function HandleCommand(ByVal CmdName As String) As Boolean
    Dim bCommandSupported As Boolean

    ' When LastApiError is 0, a warning is shown and False is returned before any name is matched,
    ' so none of the commands in this class run in that state.
    If g_oAppSettings_HKLM.LastApiError = 0 Then
      Dim oCSUPP As New DraraRen.CSuppGlobalClass
      oCSUPP.ShowWarning("")
      Return False  ' this is the only case where the result is "not handled now"
    End If

    bCommandSupported = True

    Select Case CmdName
      Case "CollapseDefinitions"
        CollapseDefinitions_m()

      Case "CollapseRegions"
        CollapseRegions()

      Case "CollapseZones"
        CollapseZones()

      Case "CreateRegionFromSelection"
        CreateRegion()

      Case "CreateZoneFromSelection"
        CreateZone()

      Case Else
        bCommandSupported = False

    End Select

    Return bCommandSupported

  End Function

  '**********************************************************************
  '  Sub-menu of the "Code Window" context menu
  '
  Public Sub UISetup_AddToCodeWindowMenu(CodeWindowCommandbar As CommandBar, PopupCommandbar As CommandBar)

    ' Both bars get the same two create buttons; either argument may be Nothing, which the private
    ' overload skips.
    UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
    UISetup_AddToCodeWindowMenu(PopupCommandbar)

  End Sub

  Private Sub UISetup_AddToCodeWindowMenu(ParentCommandbar As CommandBar)

    If ParentCommandbar IsNot Nothing Then

      ' These captions drop the trailing ellipsis and the tooltips say "Create", so they differ
      ' from the menu and toolbar entries for the same commands.
      CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar,
        CommandName:="CreateRegionFromSelection",
        Caption:="Create &Region From Selection",
        ToolTip:="Create a new 'Region' based on the current selection",
        BeginGroup:=True)

      CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar,
        CommandName:="CreateZoneFromSelection",
        Caption:="Create &Zone From Selection",
        ToolTip:="Create a new 'Zone' based on the current selection")

    End If

  End Sub


  '**********************************************************************
  '  Collapses the various parts of code
  '

  Private Sub CollapseDefinitions_m()
    ' The inner handler reports any failure of the checks or of the outlining call, a
    ' SyvoRixException included, with a task-specific message. The outer handler only sees
    ' exceptions raised by that report: it rethrows a SyvoRixException and reports anything else
    ' generically.
    Try
      Try
        ' With no open project the command ends silently, while a wrong window type or language
        ' shows the standard no-document message.
        If IsProjectOpen(g_dteMain) = False Then Exit Sub

        If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
          StdNoDocActiveMessage()
          Exit Sub
        End If

        If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
          StdNoDocActiveMessage()
          Exit Sub
        End If

        ' A new outlining object is created on every call; Init hands it the IDE, the add-in, both
        ' settings stores, the two g_oDbServer objects and the workspace before the action runs,
        ' and nothing of it is kept afterwards.
        Dim oCollapse As New AxCsOutliningNet10.COutliningClass

        oCollapse.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

        oCollapse.CollapseDefinitions()

      Catch ex As Exception
        ExceptionMessage("Exception while collapsing definitions.", ex)

      End Try

    Catch ex As SyvoRixException
      Throw

    Catch ex As Exception
      ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrOutlining.CollapseDefinitions_m", ex)

    End Try

  End Sub

  ''' <summary>
  ''' Same guards and nested handlers as CollapseDefinitions_m; only the outlining call and the
  ''' message text differ.
  ''' </summary>
  Private Sub CollapseRegions()
    Try
      Try
        If IsProjectOpen(g_dteMain) = False Then Exit Sub

        If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
          StdNoDocActiveMessage()
          Exit Sub
        End If

        If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
          StdNoDocActiveMessage()
          Exit Sub
        End If

        Dim oCollapse As New AxCsOutliningNet10.COutliningClass
        oCollapse.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

        oCollapse.CollapseAllRegions()

      Catch ex As Exception
        ExceptionMessage("Exception while collapsing all the regions.", ex)

      End Try

    Catch ex As SyvoRixException
      Throw

    Catch ex As Exception
      ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrOutlining.CollapseRegions", ex)

    End Try

  End Sub

  ''' <summary>
  ''' Zones map to the X-region calls of the outlining object: CollapseAllXRegions here and
  ''' CreateXRegionFromSelection in CreateZone.
  ''' </summary>
  Private Sub CollapseZones()
    Try
      Try
        If IsProjectOpen(g_dteMain) = False Then Exit Sub

        If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
          StdNoDocActiveMessage()
          Exit Sub
        End If

        If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
          StdNoDocActiveMessage()
          Exit Sub
        End If

        Dim oCollapse As New AxCsOutliningNet10.COutliningClass

        oCollapse.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

        oCollapse.CollapseAllXRegions()

      Catch ex As Exception
        ExceptionMessage("Exception while collapsing all the zones.", ex)

      End Try

    Catch ex As SyvoRixException
      Throw

    Catch ex As Exception
      ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrOutlining.CollapseZones", ex)

    End Try

  End Sub

  ''' <summary>
  ''' Unlike the collapse commands there is no inner handler, so a SyvoRixException from the
  ''' outlining object reaches the caller of HandleCommand.
  ''' </summary>
  Private Sub CreateRegion()
    Try
      If IsProjectOpen(g_dteMain) = False Then Exit Sub

      If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
        StdNoDocActiveMessage()
        Exit Sub
      End If

      If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
        StdNoDocActiveMessage()
        Exit Sub
      End If

      ' Checked after the language test and before the outlining object is built, so when the
      ' document cannot be made modifiable the command ends with the standard source-control
      ' message and no region is created.
      If IdeSupport.InsureDocumentIsModifiable(g_dteMain, g_dteMain.ActiveDocument) = False Then
        MsgBox(STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CodeSMART")
        Exit Sub
      End If

      Dim oCollapse As New AxCsOutliningNet10.COutliningClass

      oCollapse.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

      oCollapse.CreateRegionFromSelection()

    Catch ex As SyvoRixException
      Throw

    Catch ex As Exception
      ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrOutlining.CreateRegion", ex)

    End Try

  End Sub

  ''' <summary>
  ''' Mirrors CreateRegion, with the same single handler that lets a SyvoRixException through, but
  ''' calls CreateXRegionFromSelection.
  ''' </summary>
  Private Sub CreateZone()
    Try
      If IsProjectOpen(g_dteMain) = False Then Exit Sub

      If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
        StdNoDocActiveMessage()
        Exit Sub
      End If

      If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
        StdNoDocActiveMessage()
        Exit Sub
      End If

      If IdeSupport.InsureDocumentIsModifiable(g_dteMain, g_dteMain.ActiveDocument) = False Then
        MsgBox(STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CodeSMART")
        Exit Sub
      End If

      Dim oCollapse As New AxCsOutliningNet10.COutliningClass

      oCollapse.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

      oCollapse.CreateXRegionFromSelection()

    Catch ex As SyvoRixException
      Throw

    Catch ex As Exception
      ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrOutlining.CreateZone", ex)

    End Try

  End Sub

End Class

End Namespace
