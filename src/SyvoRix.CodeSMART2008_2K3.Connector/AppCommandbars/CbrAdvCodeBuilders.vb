' Registers the add-in's special-class and advanced-code commands with the host IDE, adds buttons
' for them to a menu and a toolbar, and runs the matching code builder when a command fires.
' UISetup_AddCommands, UISetup_AddToMenu and UISetup_AddToToolbar all go through CmbUtils with the
' shared g_dteMain and g_addinMain. HandleCommand maps each command name string back to a private
' handler. Each handler reached from HandleCommand hides the text suggestion window, checks
' g_oAppSettings_HKLM.LastApiError, counts the click, and checks for an open project and a
' supported text document. It then creates a fresh AdvCodeBuilders.AdvCodeBuildersEngine,
' initialises it with the global objects and a per-command priority, runs one operation and shuts
' it down. The only state kept between calls is the per-command click and priority fields.
Option Strict On
Option Explicit On 
Imports System.Windows.Forms
Imports Microsoft.Office.Core

Imports SolvaRen
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.Utility


Namespace AppCommandbars

Friend Class CbrAdvCodeBuilders

   ''' <summary>
   ''' Click counters, one per command handler, start at the Integer default of zero for each
   ''' CbrAdvCodeBuilders instance. Only the matching handler raises its counter, and it does so
   ''' after the LastApiError check passes but before the project and document checks. A click made
   ''' with no project open therefore still counts.
   ''' </summary>
   Private m_iImplInt_Clicks As Integer
   Private m_iImplCommonObjOps_Clicks As Integer
   Private m_iInsCustAttrib_Clicks As Integer
   Private m_iInsCustForm_Clicks As Integer
   Private m_iImplObjSerDeser_Clicks As Integer
   Private m_iImplObjConstrDestr_Clicks As Integer
   Private m_iInsCollClass_Clicks As Integer
   Private m_iInsCusExcep_Clicks As Integer
   Private m_iImplCsharpEvDef_Clicks As Integer
   Private m_iImplMemberOverride_Clicks As Integer
   ''' <summary>
   ''' Priority values passed as the last argument of AdvCodeBuildersEngine.Init, paired one-to-one
   ''' with the counters above. Worked example: clicks 1 and 2 leave the value at 0. Click 3 makes
   ''' it 10, click 4 makes 20 and click 5 makes 30. From click 6 on it stays at 30, because the
   ''' raise only happens while the value is below 30. The value is therefore always 0, 10, 20 or
   ''' 30.
   ''' </summary>
   Private m_iImplInt_BtnMsgPriority As Integer
   Private m_iImplCommonObjOps_BtnMsgPriority As Integer
   Private m_iInsCustAttrib_BtnMsgPriority As Integer
   Private m_iInsCustForm_BtnMsgPriority As Integer
   Private m_iImplObjSerDeser_BtnMsgPriority As Integer
   Private m_iImplObjConstrDestr_BtnMsgPriority As Integer
   Private m_iInsCollClass_BtnMsgPriority As Integer
   Private m_iInsCusExcep_BtnMsgPriority As Integer
   Private m_iImplCsharpEvDef_BtnMsgPriority As Integer
   Private m_iImplMemberOverride_BtnMsgPriority As Integer
   
   Public Sub New()
      MyBase.New()
   End Sub


#Region " UISetup() Methods "

   ' Name:        UISetup_AddToMenu
   ' Description: adds the language-specific commandbar buttons to the menu
   ' ------------------------------------------------------------------------------------------------
   Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
      Dim oNewPopupMenu As CommandBar

      ' Builds two popups under the given commandbar, each filled with buttons through
      ' CmbUtils.AddButton. The command name string in each call is the key that
      ' UISetup_AddCommands registers and HandleCommand switches on, so renaming a command means
      ' changing all three places together.
      oNewPopupMenu = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "Insert &Special Class", "AXCS135")

      ' Buttons without an EResImage argument are created without passing an image. The ones that
      ' pass EResImage values use the same images as the matching commands in UISetup_AddCommands.
      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "InsertCustomAttributeClass", "Insert Custom Attribute Class", _
                         "Opens the 'Insert Custom Attribute Class' wizard")

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "InsertCustomExceptionClass", "Insert Custom Exception Class", _
                         "Opens the 'Insert Custom Exception Class' wizard", _
                          EResImage.eciInsertCustomExceptionClass)

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "InsertCustomFormatterClass", "Insert Custom Formatter Class", _
                         "Opens the 'Insert Custom Formatter Class' wizard")

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "InsertStronglyTypedCollectionClass", "Insert Strongly Typed Collection Class", _
                         "Opens the 'Insert Strongly Typed Collection Class' wizard", _
                          EResImage.eciCollClass, , True)

      ' The second popup reuses the oNewPopupMenu variable, so every button added from here on
      ' goes into the "Implement Advanced Code" popup and not into the first one.
      oNewPopupMenu = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, _
                                            "Implement &Advanced Code", "AXCS138", False)

      ' add buttons to the commandbar AdvCodeBuilders
      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "ImplementInterface", "Implement Interface", _
                         "Opens the 'Implement Interface' wizard", _
                          EResImage.eciImplementInterface)

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _ 
                         "ImplementObjectConstructionAndDestruction", "Implement Object Construction and Destruction", _
                         "Opens the 'Implement Object Construction and Destruction' wizard", , , True)

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "ImplementCommonObjectOperations", "Implement Common Object Operations", _
                         "Opens the 'Implement Common Object Operations' wizard")

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "ImplementMemberOverride", "Implement Member Override", _
                         "Opens the 'Implement Member Override' wizard", , , True)

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "ImplementObjectSerializationAndDeserialization", "Implement Object Serialization and Deserialization", _
                         "Opens the 'Implement Object Serialization and Deserialization' wizard", , , True)

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "ImplementCSharpEventDefinitionCode", "Implement C# Event Definition Code", _
                         "Opens the 'Implement C# Event Definition Code' wizard", EResImage.eciImplementCSharpEventDefinition)

   End Sub

   ''' <summary>
   ''' Registers all ten command names that HandleCommand dispatches, each with its caption, tooltip
   ''' and, for four of them, an image. The menu and toolbar buttons refer to these names, so a
   ''' command added to HandleCommand needs a matching entry here to be reachable.
   ''' </summary>
   Public Sub UISetup_AddCommands()

      CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertCustomAttributeClass", "Insert Custom Attribute Class", _
                          "Opens the 'Insert Custom Attribute Class' wizard")

      CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertCustomExceptionClass", "Insert Custom Exception Class", _
                          "Opens the 'Insert Custom Exception Class' wizard", EResImage.eciInsertCustomExceptionClass)

      CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertCustomFormatterClass", "Insert Custom Formatter Class", _
                          "Opens the 'Insert Custom Formatter Class' wizard")

      CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertStronglyTypedCollectionClass", "Insert Strongly Typed Collection Class", _
                          "Opens the 'Insert Strongly Typed Collection Class' wizard", EResImage.eciCollClass)

      CmbUtils.AddCommand(g_dteMain, g_addinMain, "ImplementInterface", _
                          "Implement Interface", "Opens the 'Implement Interface' wizard", EResImage.eciImplementInterface)

      CmbUtils.AddCommand(g_dteMain, g_addinMain, "ImplementObjectConstructionAndDestruction", "Implement Object Construction and Destruction", _
                          "Opens the 'Implement Object Construction and Destruction' wizard")

      CmbUtils.AddCommand(g_dteMain, g_addinMain, "ImplementCommonObjectOperations", "Implement Common Object Operations", _
                          "Opens the 'Implement Common Object Operations' wizard")

      CmbUtils.AddCommand(g_dteMain, g_addinMain, "ImplementMemberOverride", "Implement Member Override", _
                          "Opens the 'Implement Member Override' wizard")

      CmbUtils.AddCommand(g_dteMain, g_addinMain, "ImplementObjectSerializationAndDeserialization", "Implement Object Serialization and Deserialization", _
                          "Opens the 'Implement Object Serialization and Deserialization' wizard")

      CmbUtils.AddCommand(g_dteMain, g_addinMain, "ImplementCSharpEventDefinitionCode", "Implement C# Event Definition Code", _
                          "Opens the 'Implement C# Event Definition Code' wizard", EResImage.eciImplementCSharpEventDefinition)


   End Sub

   ''' <summary>
   ''' Builds the toolbar version of the UI as two popups, "New Class" and "Implement". The captions
   ''' are shorter than in the menu, but the command names are the same strings.
   ''' </summary>
   Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)
      Dim oNewPopupMenu As CommandBar

      ' The first toolbar popup starts with an InsertNewClass button and then repeats the four
      ' insert-class commands that the menu shows under "Insert Special Class".
      oNewPopupMenu = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "New Class", "B_3", True)

      ' add buttons to the NewCodeModules Popup
      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "InsertNewClass", "Simple Class", _
                         "Opens the 'Insert New Class' wizard", _
                          EResImage.eciInsertClass)
      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "InsertCustomAttributeClass", "Custom Attribute Class", _
                         "Opens the 'Insert Custom Attribute Class' wizard", , , True)
      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "InsertCustomExceptionClass", "Custom Exception Class", _
                         "Opens the 'Insert Custom Exception Class' wizard", EResImage.eciInsertCustomExceptionClass)
      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "InsertCustomFormatterClass", "Custom Formatter Class", _
                         "Opens the 'Insert Custom Formatter Class' wizard")
      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "InsertStronglyTypedCollectionClass", "Strongly Typed Collection Class", _
                         "Opens the 'Insert Strongly Typed Collection Class' wizard", EResImage.eciCollClass, , True)

      ' As in UISetup_AddToMenu, oNewPopupMenu is reassigned, so the buttons that follow go into
      ' the "Implement" popup.
      oNewPopupMenu = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "Implement", "B_4")

      ' add buttons to the group implement popup
      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "ImplementInterface", "Interface", _
                         "Opens the 'Implement Interface' wizard", EResImage.eciImplementInterface)

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _ 
                         "ImplementObjectConstructionAndDestruction", "Object Construction and Destruction", _
                         "Opens the 'Implement Object Construction and Destruction' wizard", , , True)

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "ImplementCommonObjectOperations", "Common Object Operations", _
                         "Opens the 'Implement Common Object Operations' wizard")

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "ImplementMemberOverride", "Member Override", _
                         "Opens the 'Implement Member Override' wizard", , , True)

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
         "ImplementObjectSerializationAndDeserialization", "Object Serialization and Deserialization", _
         "Opens the 'Implement Object Serialization and Deserialization' wizard", , , True)

      CmbUtils.AddButton(g_dteMain, g_addinMain, oNewPopupMenu, _
                         "ImplementCSharpEventDefinitionCode", "C# Event Definition Code", _
                         "Opens the 'Implement C# Event Definition Code' wizard", EResImage.eciImplementCSharpEventDefinition)

   End Sub


   Public Sub SetToolbarButtonsVisibility()
      With g_oAppSettings_HKCU

      End With
   End Sub

#End Region


#Region " HandleCommand() Method "

   ' Name:        HandleCommand()
   ' Passed:      command name
   ' Returns:     True if the command was handled
   ' ------------------------------------------------------------------------------------------------
   Public Function HandleCommand(ByVal CmdName As String) As Boolean
      Dim bAdded As Boolean

      ' Starts as True and is cleared only in Case Else, so the return value reports whether the
      ' name matched one of the ten cases, not whether the handler succeeded. A handler that exits
      ' early on a failed check still counts as handled.
      bAdded = True

      ' Each case runs its handler synchronously. A SyvoRixException thrown inside a handler
      ' propagates out of HandleCommand, while other exceptions are reported inside the handler
      ' and HandleCommand still returns True.
      Select Case CmdName
         Case "ImplementInterface"
            ImplementInterface()
         Case "ImplementObjectConstructionAndDestruction"
            ImplementObjConstrDestr()

         Case "ImplementCommonObjectOperations"
            ImplementCommonObjOps()

         Case "ImplementMemberOverride"
            ImplementMemberOverride()

         Case "ImplementObjectSerializationAndDeserialization"
            ImplementObjSerDeser()

         Case "ImplementCSharpEventDefinitionCode"
            ImplementCsEventDefCode()

         Case "InsertCustomAttributeClass"
            InsertCustomAttributeClass()

         Case "InsertCustomExceptionClass"
            InsertCustomExceptionClass()

         Case "InsertCustomFormatterClass"
            InsertCustomFormatterClass()

         Case "InsertStronglyTypedCollectionClass"
            InsertCollClass()

         ' Any name not listed above is left to the caller, which receives False.
         Case Else
            bAdded = False

      End Select

      Return bAdded
   End Function

#End Region


#Region " Commandbar Button Procedures "

   ''' <summary>
   ''' Runs the Implement Interface builder for the active VB.NET or C# document. The steps are the
   ''' same as in every other handler reached from HandleCommand; only the counter and priority
   ''' fields and the engine method called differ.
   ''' </summary>
   Private Sub ImplementInterface()

      ' Hiding the suggestion window has its own empty Try/Catch, so a failure there is ignored
      ' and the command still goes ahead.
      Try
         If g_oTextSuggest.Visible Then  ' Hide the text suggestion window
            g_oTextSuggest.Hide()
         End If
      Catch
      End Try

      Try
         ' When LastApiError on the HKLM settings is zero, a CSuppGlobal warning with empty text
         ' is shown and the command stops. This happens before the click counter changes, so such
         ' clicks neither count nor raise the priority.
         If g_oAppSettings_HKLM.LastApiError = 0 Then
            Dim o As New CSuppGlobal
            o.ShowWarning("")
            Exit Sub
         End If

         ' Worked example: after the third accepted click, m_iImplInt_BtnMsgPriority becomes 10
         ' and reaches the engine through Init below on that same click.
         m_iImplInt_Clicks += 1
         If m_iImplInt_Clicks > 2 Then
            If m_iImplInt_BtnMsgPriority < 30 Then m_iImplInt_BtnMsgPriority += 10
         End If

         ' Without an open project the handler returns silently, with no message, unlike the
         ' document checks that follow.
         If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

         ' The same message covers both exits: an active editor window that isn't a text document,
         ' and a document whose language is neither C# nor VB.NET.
         If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            Globals.Utils.StdNoDocActiveMessage()
            Exit Sub
         Else
            If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp) Then
               Globals.Utils.StdNoDocActiveMessage()
               Exit Sub
            End If
         End If

         ' A new engine is created for every click and released after Shutdown, so nothing carries
         ' over between runs except the priority value passed in.
         Dim oImplInt As New AdvCodeBuilders.AdvCodeBuildersEngine
         ' Init gets the shared IDE, add-in, both settings objects, database server, workspace and
         ' window handler. It must run before the operation call, and Shutdown follows the
         ' operation.
         oImplInt.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                g_oDbServer, g_oWorkspace, g_WindowHandler, m_iImplInt_BtnMsgPriority)
         oImplInt.ImplementInterface()
         oImplInt.Shutdown()
         oImplInt = Nothing

      Catch ex As Utility.SyvoRixException
         ' SyvoRixException is rethrown unchanged to the caller of HandleCommand. Any other
         ' exception is shown by ExceptionMessage, with a text naming the full path of this
         ' method.
         Throw

      Catch ex As Exception
         Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementInterface", ex)
      End Try
   End Sub

#End Region


   ''' <summary>
   ''' Runs the Common Object Operations builder. The guards, click counting and engine lifecycle
   ''' are the same as in ImplementInterface, using the m_iImplCommonObjOps_ fields.
   ''' </summary>
   Private Sub ImplementCommonObjOps()

      Try
         If g_oTextSuggest.Visible Then  ' Hide the text suggestion window
            g_oTextSuggest.Hide()
         End If
      Catch
      End Try

      Try
         If g_oAppSettings_HKLM.LastApiError = 0 Then
            Dim o As New CSuppGlobal
            o.ShowWarning("")
            Exit Sub
         End If

         ' Counted only after the LastApiError check passes; the priority sent to Init reaches 10
         ' on the third counted click and stops at 30.
         m_iImplCommonObjOps_Clicks += 1
         If m_iImplCommonObjOps_Clicks > 2 Then
            If m_iImplCommonObjOps_BtnMsgPriority < 30 Then m_iImplCommonObjOps_BtnMsgPriority += 10
         End If

         If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

         ' Both the non-text-window case and the unsupported-language case end with the same
         ' StdNoDocActiveMessage call. Only VB.NET and C# documents get through.
         If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            Globals.Utils.StdNoDocActiveMessage()
            Exit Sub
         Else
            If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp) Then
               Globals.Utils.StdNoDocActiveMessage()
               Exit Sub
            End If
         End If

         Dim oImplCommonObjOps As New AdvCodeBuilders.AdvCodeBuildersEngine
         oImplCommonObjOps.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                g_oDbServer, g_oWorkspace, g_WindowHandler, m_iImplCommonObjOps_BtnMsgPriority)
                                                                  
         ' This is the only step that differs from the sibling handlers: the engine method
         ' ImplementCommonObjectOps.
         oImplCommonObjOps.ImplementCommonObjectOps()

         oImplCommonObjOps.Shutdown()
         oImplCommonObjOps = Nothing

      Catch ex As Utility.SyvoRixException
         Throw

      Catch ex As Exception
         Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementCommonObjOps", ex)
      End Try
   End Sub

   ''' <summary>
   ''' Runs the Custom Attribute Class builder with the m_iInsCustAttrib_ counter and priority. The
   ''' preconditions are the same as in the other handlers reached from HandleCommand.
   ''' </summary>
   Private Sub InsertCustomAttributeClass()

      Try
         If g_oTextSuggest.Visible Then  ' Hide the text suggestion window
            g_oTextSuggest.Hide()
         End If
      Catch
      End Try

      Try
         If g_oAppSettings_HKLM.LastApiError = 0 Then
            Dim o As New CSuppGlobal
            o.ShowWarning("")
            Exit Sub
         End If

         ' The third counted click sets m_iInsCustAttrib_BtnMsgPriority to 10, and it stops at 30
         ' from the fifth on.
         m_iInsCustAttrib_Clicks += 1
         If m_iInsCustAttrib_Clicks > 2 Then
            If m_iInsCustAttrib_BtnMsgPriority < 30 Then m_iInsCustAttrib_BtnMsgPriority += 10
         End If
         If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

         If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            Globals.Utils.StdNoDocActiveMessage()
            Exit Sub
         Else
            If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp) Then
               Globals.Utils.StdNoDocActiveMessage()
               Exit Sub
            End If
         End If

         ' A fresh engine runs InsertCustomAttributeClass and is shut down right after it returns.
         Dim oNewCustAtt As New AdvCodeBuilders.AdvCodeBuildersEngine
         oNewCustAtt.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                g_oDbServer, g_oWorkspace, g_WindowHandler, m_iInsCustAttrib_BtnMsgPriority)
         oNewCustAtt.InsertCustomAttributeClass()
         oNewCustAtt.Shutdown()
         oNewCustAtt = Nothing

      Catch ex As Utility.SyvoRixException
         Throw

      Catch ex As Exception
         Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCustomAttributeClass", ex)
      End Try
   End Sub

   ''' <summary>
   ''' Runs the Custom Formatter Class builder with the m_iInsCustForm_ fields. The guards and
   ''' engine lifecycle are the same as in the other handlers.
   ''' </summary>
   Private Sub InsertCustomFormatterClass()

      Try
         If g_oTextSuggest.Visible Then  ' Hide the text suggestion window
            g_oTextSuggest.Hide()
         End If
      Catch
      End Try

      Try
         If g_oAppSettings_HKLM.LastApiError = 0 Then
            Dim o As New CSuppGlobal
            o.ShowWarning("")
            Exit Sub
         End If

         ' The counter rises even if the project or document check below then rejects the click.
         m_iInsCustForm_Clicks += 1
         If m_iInsCustForm_Clicks > 2 Then
            If m_iInsCustForm_BtnMsgPriority < 30 Then m_iInsCustForm_BtnMsgPriority += 10
         End If
         If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

         If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            Globals.Utils.StdNoDocActiveMessage()
            Exit Sub
         Else
            If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp) Then
               Globals.Utils.StdNoDocActiveMessage()
               Exit Sub
            End If
         End If

         ' Init receives m_iInsCustForm_BtnMsgPriority after this click's update, so its value is
         ' 0, 10, 20 or 30.
         Dim oNewCustForm As New AdvCodeBuilders.AdvCodeBuildersEngine
         oNewCustForm.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                g_oDbServer, g_oWorkspace, g_WindowHandler, m_iInsCustForm_BtnMsgPriority)
         oNewCustForm.InsertCustomFormatterClass()
         oNewCustForm.Shutdown()
         oNewCustForm = Nothing

      Catch ex As Utility.SyvoRixException
         Throw

      Catch ex As Exception
         Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCustomFormatterClass", ex)
      End Try
   End Sub

   ''' <summary>
   ''' Runs the Object Serialization and Deserialization builder, tracked by the m_iImplObjSerDeser_
   ''' fields.
   ''' </summary>
   Private Sub ImplementObjSerDeser()

      Try
         If g_oTextSuggest.Visible Then  ' Hide the text suggestion window
            g_oTextSuggest.Hide()
         End If
      Catch
      End Try

      Try
         If g_oAppSettings_HKLM.LastApiError = 0 Then
            Dim o As New CSuppGlobal
            o.ShowWarning("")
            Exit Sub
         End If

         ' On the fourth counted click the priority goes from 10 to 20; after the fifth it stays
         ' at 30.
         m_iImplObjSerDeser_Clicks += 1
         If m_iImplObjSerDeser_Clicks > 2 Then
            If m_iImplObjSerDeser_BtnMsgPriority < 30 Then m_iImplObjSerDeser_BtnMsgPriority += 10
         End If
         If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

         If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            Globals.Utils.StdNoDocActiveMessage()
            Exit Sub
         Else
            If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp) Then
               Globals.Utils.StdNoDocActiveMessage()
               Exit Sub
            End If
         End If

         ' The engine method called here is ImplementObjectSerialization. The HandleCommand case
         ' name mentions deserialization too, but only this one method is called.
         Dim oImplObjSerDeser As New AdvCodeBuilders.AdvCodeBuildersEngine
         oImplObjSerDeser.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                g_oDbServer, g_oWorkspace, g_WindowHandler, m_iImplObjSerDeser_BtnMsgPriority)
         oImplObjSerDeser.ImplementObjectSerialization()
         oImplObjSerDeser.Shutdown()
         oImplObjSerDeser = Nothing

      Catch ex As Utility.SyvoRixException
         Throw

      Catch ex As Exception
         Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementObjSerDeser", ex)
      End Try
   End Sub

   ''' <summary>
   ''' Runs the Object Construction and Destruction builder, tracked by the m_iImplObjConstrDestr_
   ''' fields.
   ''' </summary>
   Private Sub ImplementObjConstrDestr()

      Try
         If g_oTextSuggest.Visible Then  ' Hide the text suggestion window
            g_oTextSuggest.Hide()
         End If
      Catch
      End Try

      Try
         If g_oAppSettings_HKLM.LastApiError = 0 Then
            Dim o As New CSuppGlobal
            o.ShowWarning("")
            Exit Sub
         End If

         ' Same counting rule: no change to the priority on the first two counted clicks, then +10
         ' per click up to 30.
         m_iImplObjConstrDestr_Clicks += 1
         If m_iImplObjConstrDestr_Clicks > 2 Then
            If m_iImplObjConstrDestr_BtnMsgPriority < 30 Then m_iImplObjConstrDestr_BtnMsgPriority += 10
         End If
         If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

         If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            Globals.Utils.StdNoDocActiveMessage()
            Exit Sub
         Else
            If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp) Then
               Globals.Utils.StdNoDocActiveMessage()
               Exit Sub
            End If
         End If

         ' Only ImplementObjectConstruction is called on the engine for this command before
         ' Shutdown.
         Dim oImplObjConstrDestr As New AdvCodeBuilders.AdvCodeBuildersEngine
         oImplObjConstrDestr.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                g_oDbServer, g_oWorkspace, g_WindowHandler, m_iImplObjConstrDestr_BtnMsgPriority)
         oImplObjConstrDestr.ImplementObjectConstruction()
         oImplObjConstrDestr.Shutdown()
         oImplObjConstrDestr = Nothing

      Catch ex As Utility.SyvoRixException
         Throw

      Catch ex As Exception
         Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementObjConstrDestr", ex)
      End Try
   End Sub

   ''' <summary>
   ''' Runs the Strongly Typed Collection Class builder, tracked by the m_iInsCollClass_ fields.
   ''' </summary>
   Private Sub InsertCollClass()

      Try
         If g_oTextSuggest.Visible Then  ' Hide the text suggestion window
            g_oTextSuggest.Hide()
         End If
      Catch
      End Try

      Try
         If g_oAppSettings_HKLM.LastApiError = 0 Then
            Dim o As New CSuppGlobal
            o.ShowWarning("")
            Exit Sub
         End If

         ' The counter keeps growing with every accepted click, but the priority is capped at 30.
         m_iInsCollClass_Clicks += 1
         If m_iInsCollClass_Clicks > 2 Then
            If m_iInsCollClass_BtnMsgPriority < 30 Then m_iInsCollClass_BtnMsgPriority += 10
         End If
         If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

         If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            Globals.Utils.StdNoDocActiveMessage()
            Exit Sub
         Else
            If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp) Then
               Globals.Utils.StdNoDocActiveMessage()
               Exit Sub
            End If
         End If
         ' The engine method for this command is InsertCollectionClass.
         Dim oNewCollClass As New AdvCodeBuilders.AdvCodeBuildersEngine
         oNewCollClass.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                g_oDbServer, g_oWorkspace, g_WindowHandler, m_iInsCollClass_BtnMsgPriority)
         oNewCollClass.InsertCollectionClass()
         oNewCollClass.Shutdown()
         oNewCollClass = Nothing

      Catch ex As Utility.SyvoRixException
         Throw

      Catch ex As Exception
         Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCollClass", ex)
      End Try
   End Sub

   ''' <summary>
   ''' Runs the Custom Exception Class builder, tracked by the m_iInsCusExcep_ fields.
   ''' </summary>
   Private Sub InsertCustomExceptionClass()

      Try
         If g_oTextSuggest.Visible Then  ' Hide the text suggestion window
            g_oTextSuggest.Hide()
         End If
      Catch
      End Try

      Try
         If g_oAppSettings_HKLM.LastApiError = 0 Then
            Dim o As New CSuppGlobal
            o.ShowWarning("")
            Exit Sub
         End If

         ' Counted only when LastApiError is non-zero; the priority reaches 10 on the third such
         ' click.
         m_iInsCusExcep_Clicks += 1
         If m_iInsCusExcep_Clicks > 2 Then
            If m_iInsCusExcep_BtnMsgPriority < 30 Then m_iInsCusExcep_BtnMsgPriority += 10
         End If
         If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

         If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            Globals.Utils.StdNoDocActiveMessage()
            Exit Sub
         Else
            If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp) Then
               Globals.Utils.StdNoDocActiveMessage()
               Exit Sub
            End If
         End If

         ' A fresh engine runs InsertCustomExceptionClass and is shut down right after it returns.
         Dim oCxExc As New AdvCodeBuilders.AdvCodeBuildersEngine
         oCxExc.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                g_oDbServer, g_oWorkspace, g_WindowHandler, m_iInsCusExcep_BtnMsgPriority)
         oCxExc.InsertCustomExceptionClass()
         oCxExc.Shutdown()
         oCxExc = Nothing

      Catch ex As Utility.SyvoRixException
         Throw

      Catch ex As Exception
         Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCustomExceptionClass", ex)
      End Try
   End Sub

#Region " C# CodeBuilders "

   ''' <summary>
   ''' Runs the C# Event Definition builder. Unlike the other handlers, it accepts only C#
   ''' documents.
   ''' </summary>
   Private Sub ImplementCsEventDefCode()

      Try
         If g_oTextSuggest.Visible Then  ' Hide the text suggestion window
            g_oTextSuggest.Hide()
         End If
      Catch
      End Try

      Try
         If g_oAppSettings_HKLM.LastApiError = 0 Then
            Dim o As New CSuppGlobal
            o.ShowWarning("")
            Exit Sub
         End If

         ' Counted like the other commands, with its own m_iImplCsharpEvDef_ pair.
         m_iImplCsharpEvDef_Clicks += 1
         If m_iImplCsharpEvDef_Clicks > 2 Then
            If m_iImplCsharpEvDef_BtnMsgPriority < 30 Then m_iImplCsharpEvDef_BtnMsgPriority += 10
         End If
         If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

         ' Both rejection paths pass True to StdNoDocActiveMessage, unlike the other handlers,
         ' which call it with no argument.
         If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            Globals.Utils.StdNoDocActiveMessage(True)
            Exit Sub
         Else
            ' Only ELanguageType.eltCSharp is passed here, so a VB.NET document that the other
            ' handlers accept is rejected.
            If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) Then
               Globals.Utils.StdNoDocActiveMessage(True)
               Exit Sub
            End If
         End If

         Dim oCsEventDef As New AdvCodeBuilders.AdvCodeBuildersEngine
         oCsEventDef.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                g_oDbServer, g_oWorkspace, g_WindowHandler, _
                                m_iImplCsharpEvDef_BtnMsgPriority)
         oCsEventDef.ImplementCSharpEventDefinition()
         oCsEventDef.Shutdown()
         oCsEventDef = Nothing

      Catch ex As Utility.SyvoRixException
         Throw

      Catch ex As Exception
         Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementCsEventDefCode", ex)
      End Try
   End Sub

   ''' <summary>
   ''' Runs the Member Override builder for VB.NET or C# documents, tracked by the
   ''' m_iImplMemberOverride_ fields.
   ''' </summary>
   Private Sub ImplementMemberOverride()

      Try
         If g_oTextSuggest.Visible Then  ' Hide the text suggestion window
            g_oTextSuggest.Hide()
         End If
      Catch
      End Try

      Try
         If g_oAppSettings_HKLM.LastApiError = 0 Then
            Dim o As New CSuppGlobal
            o.ShowWarning("")
            Exit Sub
         End If

         ' Same rule as the other counters: the priority reaches 10, 20 and 30 on counted clicks
         ' three, four and five, then stays at 30.
         m_iImplMemberOverride_Clicks += 1
         If m_iImplMemberOverride_Clicks > 2 Then
            If m_iImplMemberOverride_BtnMsgPriority < 30 Then m_iImplMemberOverride_BtnMsgPriority += 10
         End If

         If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

         If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            Globals.Utils.StdNoDocActiveMessage()
            Exit Sub
         Else
            If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp) Then
               Globals.Utils.StdNoDocActiveMessage()
               Exit Sub
            End If
         End If

         ' The engine is initialised with this command's priority and then runs
         ' ImplementMemberOverride.
         Dim oImplOvr As New AdvCodeBuilders.AdvCodeBuildersEngine
         oImplOvr.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                g_oDbServer, g_oWorkspace, g_WindowHandler, m_iImplMemberOverride_BtnMsgPriority)
         oImplOvr.ImplementMemberOverride()
         oImplOvr.Shutdown()
         oImplOvr = Nothing

      Catch ex As Utility.SyvoRixException
         Throw

      Catch ex As Exception
         Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementMemberOverride", ex)
      End Try
   End Sub

   ''' <summary>
   ''' Inserts a plain class through CodeBuilders.CodeBuilders instead of AdvCodeBuildersEngine. It
   ''' does not check LastApiError and does not count clicks.
   ''' </summary>
   Private Sub InsertSimpleClass_Toolbar()

      Try
         If g_oTextSuggest.Visible Then  ' Hide the text suggestion window
            g_oTextSuggest.Hide()
         End If
      Catch
      End Try

      Try
         ' The project and document checks are the same as in the other handlers: an open project,
         ' a text document, and VB.NET or C#.
         If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

         If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            Globals.Utils.StdNoDocActiveMessage()
            Exit Sub
         Else
            If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp) Then
               Globals.Utils.StdNoDocActiveMessage()
               Exit Sub
            End If
         End If

         ' toolbar button - call to the new class
         Dim oClassBuilder As New CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, _
                                                            g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
         ' This builder gets its dependencies through its constructor; no window handler or
         ' priority is passed, and no Shutdown is called.
         oClassBuilder.InsertClass()
         oClassBuilder = Nothing

      Catch ex As Utility.SyvoRixException
         Throw

      Catch ex As Exception
         Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertSimpleClass_Toolbar", ex)
      End Try

   End Sub
#End Region

End Class

End Namespace
