' Adds outlining commands to the IDE's command model, main menu, toolbar and code-window menus,
' and runs them when invoked: collapsing definitions, regions and zones, and wrapping the current
' selection in a new region or zone. The setup methods register commands and attach buttons under
' five command names that HandleCommand dispatches on, so each name must be spelled identically in
' every place. Each handler first checks shared global state: an open project, an active text
' editor and a Visual Basic document. It then builds a fresh COutliningClass, initialises it from
' the shared globals and calls one operation on it. The two create handlers also require the
' document to be modifiable, since they change its text.
Option Explicit On
Option Strict On

Imports EnvDTE
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Connector.GlobalTypes

Namespace AppCommandbars


''' <summary>
''' Holds no state of its own; every method works through shared globals such as g_dteMain,
''' g_addinMain and the settings objects, which must already be set before any setup or command
''' method here is called.
''' </summary>
Friend Class CbrOutlining

'Do not remove the constructor
Sub New()
End Sub

'====================================================================
'UI Setup - Commandbars
'====================================================================

Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
'Add the commandbar controls
Dim cbrMenu As CommandBar

' Menu variant: the popup is created under the given parent bar, and the five buttons are then
' added inside it in the order they should appear.
cbrMenu = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "Code O&utlining", _
    "AXCS075", False, 0)

CmbUtils.AddButton(g_dteMain, g_addinMain, cbrMenu, "CollapseDefinitions", _
    "Collapse &Definitions", "Collapses Definitions", EResImage.eciNone, "", False, _
    MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
CmbUtils.AddButton(g_dteMain, g_addinMain, cbrMenu, "CollapseRegions", _
    "Collapse R&egions", "Collapses all 'Region' definitions in the current document", EResImage.eciNone, "", False, _
    MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
CmbUtils.AddButton(g_dteMain, g_addinMain, cbrMenu, "CollapseZones", _
    "Collapse Z&ones", "Collapses all 'Zone' definitions in the current document", EResImage.eciNone, "", False, _
    MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
' Unlike the collapse buttons, the two create buttons carry their own images, and these match the
' images used by the commands registered in UISetup_AddCommands.
CmbUtils.AddButton(g_dteMain, g_addinMain, cbrMenu, "CreateRegionFromSelection", _
    "Create &Region From Selection...", "Creates a new 'Region' based on the current selection", EResImage.eciCreateRegion, "", True, _
    MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
CmbUtils.AddButton(g_dteMain, g_addinMain, cbrMenu, "CreateZoneFromSelection", _
    "Create &Zone From Selection...", "Creates a new 'Zone' based on the current selection", EResImage.eciCreateZone, "", False, _
    MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

End Sub

''' <summary>
''' Registers the five commands with the IDE on their own, apart from any bar. Names, captions,
''' tooltips and images repeat those of the menu and toolbar buttons, so HandleCommand receives the
''' same name whichever control the user clicks.
''' </summary>
Public Sub UISetup_AddCommands()
CmbUtils.AddCommand(g_dteMain, g_addinMain, "CollapseDefinitions", _
    "Collapse &Definitions", "Collapses Definitions", EResImage.eciNone, "")
CmbUtils.AddCommand(g_dteMain, g_addinMain, "CollapseRegions", _
    "Collapse R&egions", "Collapses all 'Region' definitions in the current document", EResImage.eciNone, "")
CmbUtils.AddCommand(g_dteMain, g_addinMain, "CollapseZones", _
    "Collapse Z&ones", "Collapses all 'Zone' definitions in the current document", EResImage.eciNone, "")
CmbUtils.AddCommand(g_dteMain, g_addinMain, "CreateRegionFromSelection", _
    "Create &Region From Selection...", "Creates a new 'Region' based on the current selection", EResImage.eciCreateRegion, "")
CmbUtils.AddCommand(g_dteMain, g_addinMain, "CreateZoneFromSelection", _
    "Create &Zone From Selection...", "Creates a new 'Zone' based on the current selection", EResImage.eciCreateZone, "")
End Sub

''' <summary>
''' Toolbar variant: the same five buttons are placed under a popup with a shorter caption, so a
''' change to a command's name or caption must be made here as well as in the menu variant.
''' </summary>
Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)
' Add the commandbar controls
Dim cbrMenu As CommandBar

cbrMenu = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "Outlining", _
    "A_7", True, 0)

CmbUtils.AddButton(g_dteMain, g_addinMain, cbrMenu, "CollapseDefinitions", _
    "Collapse &Definitions", "Collapses Definitions", EResImage.eciNone, "", False, _
    MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
CmbUtils.AddButton(g_dteMain, g_addinMain, cbrMenu, "CollapseRegions", _
    "Collapse R&egions", "Collapses all 'Region' definitions in the current document", EResImage.eciNone, "", False, _
    MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
CmbUtils.AddButton(g_dteMain, g_addinMain, cbrMenu, "CollapseZones", _
    "Collapse Z&ones", "Collapses all 'Zone' definitions in the current document", EResImage.eciNone, "", False, _
    MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
'BEGIN Create new Zones From Selection
CmbUtils.AddButton(g_dteMain, g_addinMain, cbrMenu, "CreateRegionFromSelection", _
    "Create &Region From Selection...", "Creates a new 'Region' based on the current selection", EResImage.eciCreateRegion, "", True, _
    MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
CmbUtils.AddButton(g_dteMain, g_addinMain, cbrMenu, "CreateZoneFromSelection", _
    "Create &Zone From Selection...", "Creates a new 'Zone' based on the current selection", EResImage.eciCreateZone, "", False, _
    MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
'   END
End Sub

Public Sub SetToolbarButtonsVisibility()
Dim oAppSettings As SolvaRen.CAppSettings

oAppSettings = g_oAppSettings_HKCU
oAppSettings = Nothing
End Sub

''' <summary>
''' Runs the command whose name matches and reports whether the name was one of these five. For
''' example, "CollapseZones" calls CollapseZones and returns True, while "Format" runs nothing and
''' returns False.
''' </summary>
Function HandleCommand(ByVal CmdName As String) As Boolean
' Defaults to handled; only the final Else branch sets it back to False.
HandleCommand = True

Select Case CmdName
  Case "CollapseDefinitions"
    CollapseDefinitions_m()
  Case "CollapseRegions"
    CollapseRegions()
  Case "CollapseZones"
    CollapseZones()
  Case "CreateRegionFromSelection"
    CreateRegion()
  Case Else
    ' The last outlining command is matched inside Case Else, and any other name falls through to
    ' False.
    If (CmdName = "CreateZoneFromSelection") Then
      CreateZone()
    Else
      HandleCommand = False
    End If
End Select
End Function

''' <summary>
''' Either bar may be Nothing, since the private overload skips a missing bar, so callers can pass
''' whichever code-window bars exist.
''' </summary>
Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, ByVal PopupCommandbar As CommandBar)
  UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
  UISetup_AddToCodeWindowMenu(PopupCommandbar)
End Sub

Private Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)
' Returns without error when the bar is absent, which the public overload relies on.
If ParentCommandbar Is Nothing Then Exit Sub

'   BEGIN Create new Zones From Selection
  CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CreateRegionFromSelection", _
                                "Create &Region From Selection", _
                                "Create a new 'Region' based on the current selection", EResImage.eciCreateRegion, _
                                "CodeSMART_D_3", True, _
                                MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
  ' Only the two create commands are offered in code-window menus; the collapse commands stay in
  ' the main menu and the toolbar.
  CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CreateZoneFromSelection", _
                                "Create &Zone From Selection", _
                                "Create a new 'Zone' based on the current selection", EResImage.eciCreateZone, _
                                "CodeSMART_D_4", False, _
                                MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
'   END

End Sub

Public Sub SetEditCommandButtonsVisibility()
Dim oAppSettings As SolvaRen.CAppSettings

oAppSettings = g_oAppSettings_HKCU
oAppSettings = Nothing
End Sub

Private Sub CollapseDefinitions_m()
Dim COutliningV As AxCsOutliningNet2K3.COutlining

' Closing the suggestion popup is best effort: any failure is swallowed, so the outlining command
' still runs.
Try
  If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
Catch
End Try

' The inner handler reports failures of the outlining work with a specific message. The outer
' handler lets a SyvoRixException through and reports anything else, such as a failure inside
' ExceptionMessage itself.
Try
  Try
    ' With no open project the command simply ends, without a message.
    If IsProjectOpen(g_dteMain, False) = False Then
      Exit Try
    End If

    ' Only text editor windows are handled; designers and other windows get the standard
    ' no-document message.
    If g_WindowHandler.ActiveEditorWindowType() <> SyvoRix.Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
      StdNoDocActiveMessage(False)
      Exit Try
    End If

    ' Outlining is offered only for Visual Basic documents; other languages get the same message
    ' as a missing document.
    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
      StdNoDocActiveMessage(False)
      Exit Try
    End If
    ' A new outlining object is made for each command, and Init must run before the operation so
    ' it has the IDE, settings, database and workspace objects it works with.
    COutliningV = New AxCsOutliningNet2K3.COutliningClass
    With COutliningV
      .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
      .CollapseDefinitions()
    End With
    ' The reference is dropped right after use; no outlining object is kept between commands.
    COutliningV = Nothing

  Catch Excep As Exception
    ExceptionMessage("Exception while collapsing definitions.", Excep)
  End Try

Catch Excep As SyvoRix.Utility.SyvoRixException
  Throw
Catch ThrowExcep As Exception
  ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrOutlining.CollapseDefinitions_m", ThrowExcep)
End Try
Exit Sub

End Sub

''' <summary>
''' Same guard sequence as CollapseDefinitions_m, but it collapses the regions and reports failures
''' with its own message.
''' </summary>
Private Sub CollapseRegions()
Dim COutliningV As AxCsOutliningNet2K3.COutlining

Try
  If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
Catch
End Try

Try
  Try
    If IsProjectOpen(g_dteMain, False) = False Then
      Exit Try
    End If

    If g_WindowHandler.ActiveEditorWindowType() <> SyvoRix.Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
      StdNoDocActiveMessage(False)
      Exit Try
    End If

    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
      StdNoDocActiveMessage(False)
      Exit Try
    End If
    COutliningV = New AxCsOutliningNet2K3.COutliningClass
    With COutliningV
      .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
      .CollapseAllRegions()
    End With
    COutliningV = Nothing

  Catch Excep As Exception
   ExceptionMessage("Exception while collapsing all the regions.", Excep)
  End Try

Catch Excep As SyvoRix.Utility.SyvoRixException
  Throw
Catch ThrowExcep As Exception
  ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrOutlining.CollapseRegions", ThrowExcep)
End Try
Exit Sub

End Sub

''' <summary>
''' Same checks as the other collapse handlers, collapsing zones instead of regions.
''' </summary>
Private Sub CollapseZones()
Dim COutliningV As AxCsOutliningNet2K3.COutlining

Try
  Try
    If IsProjectOpen(g_dteMain, False) = False Then
      Exit Try
    End If

    If g_WindowHandler.ActiveEditorWindowType() <> SyvoRix.Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
      StdNoDocActiveMessage(False)
      Exit Try
    End If

    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
      StdNoDocActiveMessage(False)
      Exit Try
    End If
    COutliningV = New AxCsOutliningNet2K3.COutliningClass

    With COutliningV
      .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
      ' Zones are handled by the outlining object's XRegion operations, and regions by its Region
      ' operations.
      .CollapseAllXRegions()
    End With
    COutliningV = Nothing

  Catch Excep As Exception
    ExceptionMessage("Exception while collapsing all the zones.", Excep)
  End Try

Catch Excep As SyvoRix.Utility.SyvoRixException
  Throw
Catch ThrowExcep As Exception
  ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrOutlining.CollapseZones", ThrowExcep)
End Try
Exit Sub

End Sub

''' <summary>
''' Uses a single Try, unlike the collapse handlers, so every failure other than a SyvoRixException
''' is reported with the generic message naming this procedure.
''' </summary>
Private Sub CreateRegion()
Dim COutliningV As AxCsOutliningNet2K3.COutlining

Try
  If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
Catch
End Try

Try
  If IsProjectOpen(g_dteMain, False) = False Then
    Exit Try
  End If

  If g_WindowHandler.ActiveEditorWindowType() <> SyvoRix.Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
    StdNoDocActiveMessage(False)
    Exit Try
  End If

  If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
    StdNoDocActiveMessage(False)
    Exit Try
  End If

  ' Creating a region edits the text, so the document must first be made modifiable. If that
  ' fails, the shared STANDARD_SCC_MESSAGE text is shown and nothing is changed.
  If Not SyvoRix.Utility.IdeSupport.InsureDocumentIsModifiable(g_dteMain, g_dteMain.ActiveDocument) Then
    MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
    Exit Try
  End If

  COutliningV = New AxCsOutliningNet2K3.COutliningClass
  With COutliningV
    .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
    ' Works on the editor's current selection, so the checks above must have confirmed that a text
    ' document is active.
    .CreateRegionFromSelection()
  End With
  COutliningV = Nothing

Catch Excep As SyvoRix.Utility.SyvoRixException  'Do not comment and remove this catch
  ' This catch must stay before the general Exception catch, because Visual Basic uses the first
  ' Catch whose type matches. Without it, a SyvoRixException would be reported here and never
  ' reach the caller.
  Throw
Catch ThrowExcep As Exception
  ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                 "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrOutlining.CreateRegion", ThrowExcep)
End Try
Exit Sub

End Sub

''' <summary>
''' Mirrors CreateRegion step by step, differing only in the zone operation it calls and the
''' procedure name in its error message.
''' </summary>
Private Sub CreateZone()
Dim COutliningV As AxCsOutliningNet2K3.COutlining

Try
  If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
Catch
End Try

Try
  If IsProjectOpen(g_dteMain, False) = False Then
    Exit Try
  End If

  If g_WindowHandler.ActiveEditorWindowType() <> SyvoRix.Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
    StdNoDocActiveMessage(False)
    Exit Try
  End If

  If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
    StdNoDocActiveMessage(False)
    Exit Try
  End If

  ' Same modifiability check as CreateRegion, because inserting a zone also edits the document.
  If Not SyvoRix.Utility.IdeSupport.InsureDocumentIsModifiable(g_dteMain, g_dteMain.ActiveDocument) Then
    MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
    Exit Try
  End If

  COutliningV = New AxCsOutliningNet2K3.COutliningClass
  With COutliningV
    .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
    ' The new zone wraps the current selection, in the same way as CreateRegionFromSelection does
    ' for regions.
    .CreateXRegionFromSelection()
  End With
  COutliningV = Nothing

Catch Excep As SyvoRix.Utility.SyvoRixException  'Do not comment and remove this catch
  ' As in CreateRegion, this catch must stay ahead of the general one, so that SyvoRixException
  ' reaches the caller.
  Throw
Catch ThrowExcep As Exception
  ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrOutlining.CreateZone", ThrowExcep)
End Try
Exit Sub

End Sub

End Class

End Namespace
