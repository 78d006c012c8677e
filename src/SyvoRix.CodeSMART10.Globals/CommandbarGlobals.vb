' Shared helpers that build and inspect the add-in's command bars, popup menus, named commands and
' buttons through the Visual Studio automation model. AddButton calls AddCommand, which finds or
' creates a command named "<ProgID>.<CommandName>" with an image from GetResourceBitmap. AddButton
' then replaces any same-captioned control on the parent bar with a button for that command and
' hands the button to CommandBarObjectsHolder. AddPopupMenu and GetCommandbar use the same
' find-first, create-if-absent pattern. GetCommandFromControl and GetCommandNameFromControl map a
' control back to its command and filter by the add-in's ProgID prefix. Failures are mostly logged
' through Xout and turned into a Nothing or empty result instead of being rethrown.
Option Explicit On
Imports System.Windows.Forms
Imports SyvoRix.VS10X.Common
Imports System.Drawing
Imports System.Reflection
Imports EnvDTE
Imports Microsoft.VisualStudio.CommandBars
''' <summary>
''' All members are Shared, so the class keeps no instance state. Callers pass the DTE2 and AddIn
''' objects into each call.
''' </summary>
Public Class CommandbarGlobals

#Region " Basic Support Procs "
    ''' <summary>
    ''' Returns the popup's CommandBar, reusing an existing popup whose Tag equals PopupName and
    ''' creating one only when none is found. Position 0 means "append after the last control". The
    ''' result is Nothing when creation fails.
    ''' </summary>
    Shared Function AddPopupMenu(ByVal oDTE As EnvDTE80.DTE2, _
                ByVal ParentCommandbar As CommandBar, _
                ByVal PopupName As String, Optional ByVal BeginGroup As Boolean = False, _
                Optional ByVal Position As Integer = 0) As CommandBar
        Dim oPopupBar As CommandBar = Nothing
        Try
            Dim CommandBarControl As CommandBarPopup = Nothing
            ' A failing FindControl is swallowed so that it behaves like "not found" and control
            ' falls through to the creation block below.
            Try
                'If the command bar exists, there is no need to create it so just reference it and return it
                CommandBarControl = ParentCommandbar.FindControl( _
                    MsoControlType.msoControlPopup, Missing.Value, PopupName, _
                    Missing.Value, Missing.Value)
            Catch
            End Try
            If Not CommandBarControl Is Nothing Then
                oPopupBar = CommandBarControl.CommandBar
                ' An existing popup may have been disabled, so it is re-enabled before it is
                ' returned.
                If oPopupBar.Enabled = False Then
                    oPopupBar.Enabled = True
                End If
                Return oPopupBar 'item found/exists already, return found object
            End If
        Catch ex As Exception
            Xout.LogExc( _
                "Exception while retrieving popup menu '{1}' on commandbar '{2}'", _
                ex, PopupName, ParentCommandbar.Name)
        End Try

        'Popup does not exist... create it here.
        Try
            ' For example, a parent with 5 controls gets Position 6, which places the new popup
            ' after the current last control.
            If Position = 0 Then
                Position = ParentCommandbar.Controls.Count + 1
            End If
            Try
                ' The final False is the Temporary flag, so the popup is created as non-temporary.
                ' Position is passed as the Before index.
                Dim cbP As Object = ParentCommandbar.Controls.Add( _
                    MsoControlType.msoControlPopup, Missing.Value, _
                    Missing.Value, Position, False)
                If Not cbP Is Nothing Then
                    Dim cbPx As CommandBarPopup = CType(cbP, CommandBarPopup)
                    cbPx.Caption = PopupName
                    cbPx.BeginGroup = BeginGroup
                    ' Setting Tag to PopupName is what lets the FindControl lookup above find this
                    ' popup on the next call.
                    cbPx.Tag = PopupName
                    oPopupBar = cbPx.CommandBar
                    Return oPopupBar
                End If
            Catch
                'exception ignored because it happens when popup already exists
            End Try
        Catch ex As Exception
            Xout.LogExc( _
                "Exception while creating popup menu '{1}' on commandbar '{2}'", ex, _
                PopupName, ParentCommandbar.Name)
        End Try
        ' Reached when Controls.Add threw, returned Nothing, or the outer block logged an
        ' exception.
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a popup name by removing spaces and accelerator ampersands and then appending
    ''' "popup". For example, "&amp;Code Tools" becomes "CodeToolspopup".
    ''' </summary>
    Private Shared Function _GetPopupNameFromCaption(ByVal Caption As String) As String
        Return Caption.Replace(" ", "").Replace("&", "") & "popup"
    End Function
    ''' <summary>
    ''' Return command object from toolbar button
    ''' </summary>
    ''' <param name="dteX">DTE2 object</param>
    ''' <param name="addinX">AddIn object</param>
    ''' <param name="entryX">Commandbar control</param>
    ''' <returns>Command object or Nothing</returns>
    Shared Function GetCommandFromControl(ByVal dteX As EnvDTE80.DTE2, ByVal addinX As AddIn, _
                ByVal entryX As CommandBarControl) As EnvDTE.Command
        ' CommandInfo fills sGuid and intID by reference. Together they identify the command
        ' behind the control.
        Dim sGuid As String = ""
        Dim intID As Integer = 0 'Required as argument for retrieving/converting ordinal GUID strings
        Dim cmdX As EnvDTE.Command = Nothing
        Try
            'Guid returned is in ordinal format
            dteX.Commands.CommandInfo(entryX, sGuid, intID)
            ' Any failure in CommandInfo or Item is swallowed and leaves cmdX as Nothing, which
            ' the checks below turn into a Nothing result.
            cmdX = dteX.Commands.Item(sGuid, intID)
        Catch
        End Try
        If cmdX Is Nothing Then Return Nothing 'command start-string not detected: forget it
        ' Unlike GetCommandNameFromControl, a missing AddIn yields Nothing here rather than the
        ' raw command.
        If addinX Is Nothing Then Return Nothing
        ' Only commands whose full name begins with this add-in's ProgID are returned. For
        ' example, ProgID "MyAddin.Connect" accepts "MyAddin.Connect.CodeFlow" and rejects a
        ' built-in command such as "Edit.Copy".
        If Not cmdX.Name.StartsWith(addinX.ProgID) Then Return Nothing
        Return cmdX
    End Function
    ''' <summary>
    ''' Return command name from toolbar commmand control
    ''' </summary>
    ''' <returns>command name without addinname prefix; raw command name if no addin is given</returns>
    Shared Function GetCommandNameFromControl(ByVal dteX As EnvDTE80.DTE2, ByVal addinX As AddIn, _
                ByVal cbc As CommandBarControl) As String
        ' Uses the same CommandInfo-then-Item lookup as GetCommandFromControl, but returns a name
        ' string instead of the command.
        Dim sGuid As String = ""
        Dim intID As Integer = 0 'Required as argument for retrieving/converting ordinal GUID strings
        Dim cmdX As EnvDTE.Command = Nothing
        Try
            'Guid returned is in ordinal format
            dteX.Commands.CommandInfo(cbc, sGuid, intID)
            cmdX = dteX.Commands.Item(sGuid, intID)
        Catch
        End Try
        ' An empty string, not Nothing, signals "no command", so callers can compare the result
        ' without a null check.
        If cmdX Is Nothing Then Return String.Empty  'command start-string not detected: forget it; return empty string
        If addinX Is Nothing Then Return cmdX.Name 'return raw command name
        ' The prefix is removed together with its trailing dot. For example, ProgID
        ' "MyAddin.Connect" (15 characters) gives a prefix length of 16, so
        ' "MyAddin.Connect.CodeFlow" becomes "CodeFlow".
        If Not cmdX.Name.StartsWith(addinX.ProgID) Then Return String.Empty 'toolbar command name prefix not detected
        'Return command name, without the ProgID or dotname in front
        Return cmdX.Name.Substring((addinX.ProgID & ".").Length)
    End Function
    ''' <param name="ImageIndex">
    ''' One of the codeSMART enumeration settings</param>
    ''' <remarks>
    ''' Bitmaps available for commandbars only reside in the compiled Dll
    ''' </remarks>
    Public Shared Function GetResourceBitmap(ByVal ImageIndex As EResImage, ByVal dteX As EnvDTE80.DTE2) As Bitmap
        ' The DTE version string picks between the VS10_ image set and the general image set. An
        ' ImageIndex with no match in the chosen Select returns Nothing.
        If dteX.Version.Contains("10.0") Then
            Select Case ImageIndex
                Case EResImage.eciAutoTextManager : Return My.Resources.VS10_AutoText
                Case EResImage.eciAutoTextItemFromSel : Return My.Resources.VS10_AutoTextNewItem
                Case EResImage.eciBringToFront : Return My.Resources.VS10_BringToFront
                Case EResImage.eciChangeNameAndText : Return My.Resources.VS10_ChangeNameText
                Case EResImage.eciCodeAnalyzer : Return My.Resources.VS10_CodeAnalyzer
                Case EResImage.eciCodeCommentingConformity : Return My.Resources.VS10_CommentsReview
                Case EResImage.eciCodeExplorer : Return My.Resources.VS10_CodeExplorer
                Case EResImage.eciCodeFlow : Return My.Resources.VS10_CodeFlow
                Case EResImage.eciCodeLibraryFolder : Return My.Resources.VS10_NewCodeLibFolder
                Case EResImage.eciCodeLibraryItem : Return My.Resources.VS10_NewCodeLibItem
                Case EResImage.eciCodeLibraryManager : Return My.Resources.VS10_LibraryExplorer
                Case EResImage.eciCodeReformatter : Return My.Resources.VS10_CodeFormatter
                Case EResImage.eciCodeStatistics : Return My.Resources.VS10_Statistics
                Case EResImage.eciCommentBlock : Return My.Resources.VS10_CommentBlock
                ' Two menu entries share the Options image here, as they do in the other branch.
                Case EResImage.eciCommentTemplates, EResImage.eciTryCatchManager : Return My.Resources.VS10_Options 'no specific bmp for these items
                Case EResImage.eciControlsTree : Return My.Resources.VS10_DesignerExplorer
                Case EResImage.eciCloseAllButActive : Return My.Resources.VS10_CloseAllCode
                Case EResImage.eciCloseDesignerWindows : Return My.Resources.VS10_CloseAllDesigner
                Case EResImage.eciCopyToClipboard : Return My.Resources.VS10_Copy
                Case EResImage.eciCustomCodeInsert : Return My.Resources.VS10_InsertIterativeCode
                Case EResImage.eciDelete : Return My.Resources.VS10_Delete
                Case EResImage.eciDesignerAnalyzer : Return My.Resources.VS10_DesignerAnalyzer
                Case EResImage.eciDesignerExplorer : Return My.Resources.VS10_DesignerExplorer
                ' These find-related resources are converted with ToBitmap, while the other
                ' entries in this branch are returned as they are.
                Case EResImage.eciExtendedFind : Return My.Resources.VS10_Find.ToBitmap()
                Case EResImage.eciExtendedFind1 : Return My.Resources.VS10_FindResults1.ToBitmap()
                Case EResImage.eciExtendedFind2 : Return My.Resources.VS10_FindResults2.ToBitmap()
                Case EResImage.eciExtendedFindLocally : Return My.Resources.VS10_FindLocally2.ToBitmap()
                Case EResImage.eciExtendedFindLocally2 : Return My.Resources.VS10_FindLocally.ToBitmap()
                Case EResImage.eciExtendedFindLocallySol : Return My.Resources.VS10_FindLocallySol.ToBitmap()
                Case EResImage.eciFindBookmarks : Return My.Resources.VS10_FindBookmarks
                Case EResImage.eciFindTypeRefs : Return My.Resources.VS10_FindRefs.ToBitmap()
                Case EResImage.eciGoToControl : Return My.Resources.VS10_ViewDesigner
                Case EResImage.eciGroupByBox : Return My.Resources.VS10_GroupByBox
                Case EResImage.eciGroupByThisField : Return My.Resources.VS10_GroupByField
                Case EResImage.eciHelp : Return My.Resources.VS10_Help
                Case EResImage.eciHotKeyDesigner : Return My.Resources.VS10_HotKeyManager
                Case EResImage.eciInsertBookmark : Return My.Resources.VS10_InsertBookmark
                Case EResImage.eciMultipleCopyAndPaste : Return My.Resources.VS10_MCP
                Case EResImage.eciNewMeth : Return My.Resources.VS10_AddMethod
                Case EResImage.eciNewProp : Return My.Resources.VS10_AddProperty
                Case EResImage.eciOptions : Return My.Resources.VS10_Options
                Case EResImage.eciPreviewXML : Return My.Resources.VS10_XMLPreview
                Case EResImage.eciPrint : Return My.Resources.VS10_Print
                Case EResImage.eciProcedureSorter : Return My.Resources.VS10_SortProcedures
                Case EResImage.eciProperties : Return My.Resources.VS10_PropertiesWindow
                Case EResImage.eciRefresh : Return My.Resources.VS10_Refresh
                Case EResImage.eciReviewStrings : Return My.Resources.VS10_StringsReview
                Case EResImage.eciSendToBack : Return My.Resources.VS10_SendToBack
                Case EResImage.eciSpellingChecker : Return My.Resources.VS10_SpellingChecker
                Case EResImage.eciStandardsManager : Return My.Resources.VS10_NamingStandardsManager
                Case EResImage.eciTabOrderDesigner : Return My.Resources.VS10_TabOrderDesigner
                Case EResImage.eciUncommentBlock : Return My.Resources.VS10_UnCommentBlock
                ' eciNone and every other value not listed fall here. AddCommand passes the
                ' resulting Nothing straight to AddNamedCommand2 as the command's bitmap.
                Case Else : Return Nothing
            End Select
        End If
        ' Reached only when the version string does not contain "10.0". Every resource in this set
        ' is converted with ToBitmap.
        Select Case ImageIndex
            Case EResImage.eciAutoTextManager : Return My.Resources.AutoText.ToBitmap
            Case EResImage.eciAutoTextItemFromSel : Return My.Resources.AutoTextNewItem.ToBitmap
            Case EResImage.eciBringToFront : Return My.Resources.BringToFront.ToBitmap
            Case EResImage.eciChangeNameAndText : Return My.Resources.ChangeNameText.ToBitmap
            Case EResImage.eciCodeAnalyzer : Return My.Resources.CodeAnalyzer.ToBitmap
            Case EResImage.eciCodeCommentingConformity : Return My.Resources.CommentsReview.ToBitmap
            Case EResImage.eciCodeExplorer : Return My.Resources.CodeExplorer.ToBitmap
            Case EResImage.eciCodeFlow : Return My.Resources.CodeFlow.ToBitmap
            Case EResImage.eciCodeLibraryFolder : Return My.Resources.NewCodeLibFolder.ToBitmap
            Case EResImage.eciCodeLibraryItem : Return My.Resources.NewCodeLibItem.ToBitmap
            Case EResImage.eciCodeLibraryManager : Return My.Resources.LibraryExplorer.ToBitmap
            Case EResImage.eciCodeReformatter : Return My.Resources.CodeFormatter.ToBitmap
            Case EResImage.eciCodeStatistics : Return My.Resources.Statistics.ToBitmap
            Case EResImage.eciCommentBlock : Return My.Resources.CommentBlock.ToBitmap
            Case EResImage.eciCommentTemplates, EResImage.eciTryCatchManager : Return My.Resources.Options.ToBitmap 'no specific bmp for these items
            Case EResImage.eciControlsTree : Return My.Resources.DesignerExplorer.ToBitmap
            Case EResImage.eciCloseAllButActive : Return My.Resources.CloseAllCode.ToBitmap
            Case EResImage.eciCloseDesignerWindows : Return My.Resources.CloseAllDesigner.ToBitmap
            ' eciCustomCodeInsert has no case in this branch, so here it falls to Case Else and
            ' returns Nothing.
            Case EResImage.eciCopyToClipboard : Return My.Resources.Copy.ToBitmap
            Case EResImage.eciDelete : Return My.Resources.Delete.ToBitmap
            Case EResImage.eciDesignerAnalyzer : Return My.Resources.DesignerAnalyzer.ToBitmap
            Case EResImage.eciDesignerExplorer : Return My.Resources.DesignerExplorer.ToBitmap
            Case EResImage.eciExtendedFind : Return My.Resources.Find.ToBitmap()
            Case EResImage.eciExtendedFind1 : Return My.Resources.FindResults1.ToBitmap()
            Case EResImage.eciExtendedFind2 : Return My.Resources.FindResults2.ToBitmap()
            Case EResImage.eciExtendedFindLocally : Return My.Resources.FindLocally2.ToBitmap()
            Case EResImage.eciExtendedFindLocally2 : Return My.Resources.FindLocally.ToBitmap()
            Case EResImage.eciExtendedFindLocallySol : Return My.Resources.FindLocallySol.ToBitmap()
            Case EResImage.eciFindBookmarks : Return My.Resources.FindBookmarks.ToBitmap()
            Case EResImage.eciFindTypeRefs : Return My.Resources.FindRefs.ToBitmap()
            Case EResImage.eciGoToControl : Return My.Resources.ViewDesigner.ToBitmap()
            Case EResImage.eciGroupByBox : Return My.Resources.GroupByBox.ToBitmap()
            Case EResImage.eciGroupByThisField : Return My.Resources.GroupByField.ToBitmap
            Case EResImage.eciHelp : Return My.Resources.Help.ToBitmap()
            Case EResImage.eciHotKeyDesigner : Return My.Resources.HotKeyManager.ToBitmap
            Case EResImage.eciInsertBookmark : Return My.Resources.InsertBookmark.ToBitmap
            Case EResImage.eciMultipleCopyAndPaste : Return My.Resources.MCP.ToBitmap()
            Case EResImage.eciNewMeth : Return My.Resources.AddMethod.ToBitmap()
            Case EResImage.eciNewProp : Return My.Resources.AddProperty.ToBitmap()
            Case EResImage.eciOptions : Return My.Resources.Options.ToBitmap()
            Case EResImage.eciPreviewXML : Return My.Resources.XmlPreview.ToBitmap()
            Case EResImage.eciPrint : Return My.Resources.Print.ToBitmap()
            Case EResImage.eciProcedureSorter : Return My.Resources.SortProcedures.ToBitmap()
            Case EResImage.eciProperties : Return My.Resources.PropertiesWindow.ToBitmap()
            Case EResImage.eciRefresh : Return My.Resources.Refresh.ToBitmap()
            Case EResImage.eciReviewStrings : Return My.Resources.StringsReview.ToBitmap()
            Case EResImage.eciSendToBack : Return My.Resources.SendToBack.ToBitmap()
            Case EResImage.eciSpellingChecker : Return My.Resources.SpellingChecker.ToBitmap()
            Case EResImage.eciStandardsManager : Return My.Resources.NamingStandardsManager.ToBitmap()
            Case EResImage.eciTabOrderDesigner : Return My.Resources.TabOrderDesigner.ToBitmap()
            Case EResImage.eciUncommentBlock : Return My.Resources.UnCommentBlock.ToBitmap()
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Looks up a command bar by name and, when CreateIfMissing is True, creates it with CbrType if
    ''' the lookup finds nothing. Returns Nothing when the bar is absent and creation is not
    ''' requested, or when creation fails.
    ''' </summary>
    Shared Function GetCommandbar( _
                ByVal oDTE As EnvDTE80.DTE2, _
                ByVal Name As String, _
                ByVal CbrType As EnvDTE.vsCommandBarType, _
                ByVal CreateIfMissing As Boolean) As CommandBar
        ' Records which phase was running, so the log message in the Catch says whether retrieval
        ' or creation failed.
        Dim errPart As String = "retrieving"
        Try
            Dim cbrs As CommandBars = oDTE.CommandBars
            ' A missing collection is logged and ends the call early, so cbrs.Item is never called
            ' on Nothing.
            If cbrs Is Nothing Then
                Xout.LogExc( _
                    "Null commandbars collection returned...", Nothing)
                Return Nothing
            End If
            Dim cbr As CommandBar = Nothing
            ' CommandBars.Item throws for an unknown name. Swallowing the exception turns that
            ' into "not found" (cbr stays Nothing).
            Try
                cbr = cbrs.Item(Name)
            Catch
            End Try
            If cbr Is Nothing And CreateIfMissing Then
                errPart = "creating"
                ' The new bar is created through DTE.Commands rather than the CommandBars
                ' collection, using the requested bar type.
                cbr = oDTE.Commands.AddCommandBar(Name, CbrType)
            End If
            Return cbr
        Catch ex As Exception
            Xout.LogExc( _
                "Error while " & errPart & " commandbar: " & Name, ex)
            Return Nothing
        End Try
    End Function

#End Region
    ''' <summary>
    ''' Add new command
    ''' </summary>
    ''' <param name="CommandName">Must be unique and contain no dots or spaces</param>
    ''' <param name="ShortcutString">Keyboard shortcut in form of "Ctrl+Shift+D" or "Text Editor::Ctrl+Shift+D"</param>
    ''' <remarks>Tested with VB10, VB12, VB14, vs2013sp3
    ''' #ForMoreInfo: https://msdn.microsoft.com/en-us/library/envdte80.commands2.addnamedcommand2(v=vs.110).aspx
    ''' </remarks>
    Shared Function AddCommand(ByVal oDTE As EnvDTE80.DTE2, ByVal oAddin As AddIn, _
                ByVal CommandName As String, _
                ByVal Caption As String, ByVal ToolTip As String, _
                Optional ByVal ImageIndex As EResImage = EResImage.eciNone, Optional ByVal ShortcutString As String = "") As EnvDTE.Command
        ' Returns the existing or newly created command. The result is Nothing when both lookup
        ' and creation fail.
        Dim MyCommand As EnvDTE.Command = Nothing
        Try
            Try
                ' Commands are addressed by their full name "<ProgID>.<CommandName>", for example
                ' "MyAddin.Connect.CodeFlow". The -1 ID argument is passed together with that
                ' name, and a lookup failure is swallowed so that MyCommand stays Nothing.
                MyCommand = oDTE.Commands.Item(oAddin.ProgID & "." & CommandName, -1)
            Catch
            End Try
            ' An existing command is returned unchanged, so its caption, tooltip, image and key
            ' binding are not updated on later calls.
            If MyCommand Is Nothing Then 'Doesn't exist, I need to add the Command
                Try
                    ' The command is registered as supported and enabled, drawn as a picture-style
                    ' button, and given the bitmap for ImageIndex, which may be Nothing.
                    MyCommand = CType( _
                        oDTE.Commands, _
                        EnvDTE80.Commands2 _
                        ).AddNamedCommand2(oAddin, CommandName, Caption, ToolTip, False, _
                            GetResourceBitmap(ImageIndex, oDTE), Nothing, _
                            vsCommandStatus.vsCommandStatusSupported + _
                            vsCommandStatus.vsCommandStatusEnabled, _
                            EnvDTE80.vsCommandStyle.vsCommandStylePict, _
                            EnvDTE80.vsCommandControlType.vsCommandControlTypeButton)
                Catch ex As Exception
                    ' A creation failure is logged and execution continues with MyCommand still
                    ' Nothing.
                    Xout.LogExc( _
                        "CommandbarGlobals.AddCommand: Exception while adding command " & _
                            CommandName, ex)
                End Try
                ' A shortcut is applied only to a command created by this call, because this block
                ' sits inside the "does not exist" branch.
                If Not String.IsNullOrEmpty(ShortcutString) Then
                    Try
                        ' An unscoped binding is scoped globally by putting "Global::" in front
                        ' of ShortcutString; a scoped one is used as given. If creation failed,
                        ' MyCommand is Nothing and this assignment fails inside the Try.
                        If ShortcutString.Contains("::") Then
                            MyCommand.Bindings = ShortcutString
                        Else
                            MyCommand.Bindings = "Global::" & ShortcutString
                        End If
                    Catch
                    End Try
                End If
            End If 'command exists
        Catch ex As Exception
            ' Unlike the inner failures, which go to the Xout log, an exception reaching this
            ' handler is passed to Utils.ExceptionMessage.
            Utils.ExceptionMessage("CommandbarGlobals.AddCommand: Exception while adding command: " & _
                CommandName, ex)
        End Try
        ' Whatever MyCommand holds is returned, including a command whose binding assignment
        ' failed.
        Return MyCommand
    End Function

#Region " Command bar logic (Button and PopupCommandBar wrappers) "
    ''' <summary>
    ''' Create new button on parent commandbar
    ''' </summary>
    Shared Function AddButton(ByVal oDTE As EnvDTE80.DTE2, ByVal oAddin As AddIn, _
            ByVal ParentCommandbar As CommandBar, _
            ByVal CommandName As String, _
            ByVal Caption As String, ByVal ToolTip As String, _
            Optional ByVal ImageIndex As EResImage = EResImage.eciNone, Optional ByVal BeginGroup As Boolean = False, _
            Optional ByVal ButtonStyle As MsoButtonStyle = MsoButtonStyle.msoButtonIconAndCaption _
            ) As CommandBarButton
        ' Without a parent bar nothing can be placed, so the call logs and returns Nothing before
        ' any command is created.
        If ParentCommandbar Is Nothing Then
            Xout.LogInf("CommandbarGlobals.AddButton: ParentCommandbar is null, returning")
            Return Nothing
        End If
        Dim cmdX As EnvDTE.Command = Nothing
        Try
            ' The empty shortcut means no key binding is set for commands created through this
            ' path.
            cmdX = AddCommand(oDTE, oAddin, CommandName, Caption, ToolTip, ImageIndex, "")
        Catch 'Exception otherwise thrown if command already exists
        End Try
        ' A button cannot exist without its command, so the call stops here and logs both the
        ' caption and the command name.
        If cmdX Is Nothing Then
            Xout.LogInf("CommandbarGlobals.AddButton: cmdX is null, returning (button {0}, command {1})", Caption, CommandName)
            Return Nothing
        End If
        Dim xNewOrExistingButton As CommandBarButton = Nothing
        Try 'delete button if exists
            Dim cbc As CommandBarControl = Nothing
            ' Existing controls are found by caption. A control that is missing, or that cannot be
            ' cast to CommandBarButton, leaves xNewOrExistingButton as Nothing and is not deleted.
            cbc = ParentCommandbar.Controls.Item(Caption) 'Returns COMException if not found
            If Not cbc Is Nothing Then xNewOrExistingButton = CType(cbc, CommandBarButton)
        Catch
        End Try
        ' Deleting the earlier button with the same caption keeps repeated calls from stacking
        ' duplicate buttons on the parent bar.
        If Not xNewOrExistingButton Is Nothing Then xNewOrExistingButton.Delete() 'Delete the button if it exists
        Dim xNewButton As CommandBarButton = Nothing
        Try 'insert new button
            ' The count is read after any deletion, so the new button is always placed after the
            ' current last control. For example, 3 remaining controls give position 4.
            xNewButton = CType(cmdX.AddControl(ParentCommandbar, ParentCommandbar.Controls.Count + 1), Microsoft.VisualStudio.CommandBars.CommandBarButton)
        Catch ex As Exception
            Xout.LogExc("CommandbarGlobals.AddButton: Exception while adding button " & Caption & _
                " on commandbar " & ParentCommandbar.Name, ex)
        End Try
        If Not xNewButton Is Nothing Then
            ' The new button is handed to CommandBarObjectsHolder before its display properties
            ' are set.
            CommandBarObjectsHolder.AddNewButton(xNewButton)
            ' Setting Caption here is what lets the caption lookup above find and replace this
            ' button on a later call.
            xNewButton.Caption = Caption
            xNewButton.TooltipText = ToolTip
            xNewButton.Style = ButtonStyle
            xNewButton.BeginGroup = BeginGroup
        End If
        ' The result is Nothing when AddControl threw, and the failure has already been logged.
        Return xNewButton
    End Function
#End Region


End Class
