Option Strict Off
Option Explicit On
Imports EnvDTE
Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals

Namespace AppCommandbars

Friend Class CbrCommentingTools

    Dim oSupp As SolvaRen.CSuppGlobal
    ''' <summary>
    ''' oSupp is created once per instance and reused by InsertClassHeader to find the code element
    ''' of the active document.
    ''' </summary>
    Sub New()
        MyBase.New()
        oSupp = New SolvaRen.CSuppGlobal
    End Sub

    ''' <summary>
    ''' Builds a popup under ParentCommandbar and fills it with one button per command. Each button
    ''' name must match a command from UISetup_AddCommands and a case in HandleCommand.
    ''' </summary>
    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
        Dim oCmbContextMenu As CommandBar
        ' Every button below is added to this popup, not to ParentCommandbar. True is passed on
        ' the first button of each group (headers, embrace comments, inline comment, block
        ' commands, templates) and False on the rest; keep that pattern when adding a button.
        oCmbContextMenu = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "Regular Co&mments", "AXCS180", True)

        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbContextMenu, "InsertDocumentHeader", "Insert &Document Header", "Inserts a document header comment", , , True, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbContextMenu, "InsertClassHeader", "Insert &Type Header", "Inserts a class header comment", , , False, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbContextMenu, "InsertMemberHeader", "Insert M&ember Header", "Inserts a member comment", , , False, MsoButtonStyle.msoButtonIconAndCaption)
 
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbContextMenu, "InsertEmbraceCommentAddedby", "Embrace Comment <&Added by... at... on...>", "Inserts an 'Added by' comment", , , True, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbContextMenu, "InsertEmbraceCommentModifiedby", "Embrace Comment <&Modified by... at... on...>", "Inserts an 'Modified by' comment", , , False, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbContextMenu, "InsertEmbraceCommentRemovedby", "Embrace Comment <&Removed by... at... on...>", "Inserts an 'Removed by' comment", , , False, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbContextMenu, "InsertEmbraceCommentCustom", "Embrace Comment <Cust&om>", "Inserts a custom embrace comment", , , False, MsoButtonStyle.msoButtonIconAndCaption)
 
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbContextMenu, "AddInlineComment", "Add an &Inline Comment", "Adds an inline comment", , , True, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbContextMenu, "CommentBlock", "&Comment Block", "Comments the selected block", EResImage.eciCommentBlock, , True, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbContextMenu, "UncommentBlock", "&Uncomment Block", "Uncomments the selected block", EResImage.eciUncommentBlock, , False, MsoButtonStyle.msoButtonIconAndCaption)

        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbContextMenu, "CustomizeStandardCommentTemplates", "Customize the &Regular Comment Templates...", "Opens the 'Regular Comment Templates Manager'", EResImage.eciCommentTemplates, , True, MsoButtonStyle.msoButtonIconAndCaption)

    End Sub

    ''' <summary>
    ''' Registers the eleven commands under the same short names that HandleCommand dispatches. Only
    ''' the block and template commands get an image here, matching the buttons that carry one.
    ''' </summary>
    Public Sub UISetup_AddCommands()

        CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertDocumentHeader", "Insert &Document Header", "Inserts a document header comment")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertClassHeader", "Insert &Type Header", "Inserts a class header comment")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertMemberHeader", "Insert M&ember Header", "Inserts a member comment")

        CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertEmbraceCommentAddedby", "Embrace Comment <&Added by... at... on...>", "Inserts an 'Added by' comment")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertEmbraceCommentModifiedby", "Embrace Comment <&Modified by... at... on...>", "Inserts an 'Modified by' comment")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertEmbraceCommentRemovedby", "Embrace Comment <&Removed by... at... on...>", "Inserts an 'Removed by' comment")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertEmbraceCommentCustom", "Embrace Comment <Cust&om>", "Inserts a custom embrace comment")

        CmbUtils.AddCommand(g_dteMain, g_addinMain, "AddInlineComment", "Add an &Inline Comment", "Adds an inline comment")

        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CommentBlock", "&Comment Block", "Comments the selected block", EResImage.eciCommentBlock)
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "UncommentBlock", "&Uncomment Block", "Uncomments the selected block", EResImage.eciUncommentBlock)
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CustomizeStandardCommentTemplates", "Customize the &Regular Comment Templates...", "Opens the 'Regular Comment Templates Manager'", EResImage.eciCommentTemplates)

    End Sub
    ''' <summary>
    ''' Adds the same buttons straight onto ParentCommandbar with no popup, using the same grouping
    ''' flags as the menu. Names must stay in step with UISetup_AddToMenu and HandleCommand.
    ''' </summary>
    Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "InsertDocumentHeader", "Insert &Document Header", "Inserts a document header comment", , , True, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "InsertClassHeader", "Insert &Type Header", "Inserts a class header comment", , , False, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "InsertMemberHeader", "Insert M&ember Header", "Inserts a member comment", , , False, MsoButtonStyle.msoButtonIconAndCaption)

        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "InsertEmbraceCommentAddedby", "Embrace Comment <&Added by... at... on...>", "Embrace Comment <Added by... at... on...>", , , True, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "InsertEmbraceCommentModifiedby", "Embrace Comment <&Modified by... at... on...>", "Embrace Comment <Modified by... at... on...>", , , False, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "InsertEmbraceCommentRemovedby", "Embrace Comment <&Removed by... at... on...>", "Embrace Comment <Removed by... at... on...>", , , False, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "InsertEmbraceCommentCustom", "Embrace Comment <&Custom>", "Embrace Comment <Custom>", , , False, MsoButtonStyle.msoButtonIconAndCaption)

        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "AddInlineComment", "Add an &Inline Comment", "Add an Inline Comment", , , True, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CommentBlock", "&Comment Block", "Comment Block", EResImage.eciCommentBlock, , True, MsoButtonStyle.msoButtonIconAndCaption)
        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "UncommentBlock", "&Uncomment Block", "Uncomment Block", EResImage.eciUncommentBlock, , False, MsoButtonStyle.msoButtonIconAndCaption)

        'menu buttons:
        CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CustomizeStandardCommentTemplates", "Customize the &Regular Comment Templates...", "Opens the 'Regular Comment Templates Manager'", EResImage.eciCommentTemplates, , True, MsoButtonStyle.msoButtonIconAndCaption)

    End Sub

    Public Sub SetToolbarButtonsVisibility()
        Dim oMenuSetting As SolvaRen.CAppSettings
        oMenuSetting = g_oAppSettings_HKCU
        oMenuSetting = Nothing
    End Sub

    ''' <summary>
    ''' Dispatches on the short command names registered in UISetup_AddCommands and used by the menu
    ''' and toolbar buttons. A rename must be made in all three places, or the button stops reaching
    ''' its handler.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean
        Dim bHandled As Boolean = True

        Select Case CmdName

            Case "InsertDocumentHeader"
                InsertDocumentHeader()
            Case "InsertClassHeader"
                InsertClassHeader()
            Case "InsertMemberHeader"
                InsertMemberHeader()
            Case "InsertEmbraceCommentAddedby"
                EmbraceCommentAddedBy()
            Case "InsertEmbraceCommentModifiedby"
                EmbraceCommentModifiedBy()
            Case "InsertEmbraceCommentRemovedby"
                EmbraceCommentRemovedBy()
            Case "InsertEmbraceCommentCustom"
                EmbraceCommentCustom()
            Case "AddInlineComment"
                CommentInline()
            Case "CommentBlock"
                CommentBlock()
            Case "UncommentBlock"
                UnCommentBlock()
            Case "CustomizeStandardCommentTemplates"
                CustomizeCommentTemplatesBlock()
            ' Any name not listed returns False. Every matched name returns True, even when the
            ' command exits early at a guard or its work fails.
            Case Else
                bHandled = False

        End Select

        HandleCommand = bHandled

    End Function

    ''' <summary>
    ''' Guard order: with no project open the command ends silently. A non-code window or an
    ''' unsupported language shows the standard message. Only after both checks pass is a comments
    ''' component created.
    ''' </summary>
    Private Sub InsertDocumentHeader()

        ' Hiding the suggestion popup sits in its own Try with an empty Catch, so a failure there
        ' never blocks the command itself.
        Try
            'Filter out clicks while intellitext is displayed, intellitext popup ignores them otherwise this
            'method while continue always inserting the document header comment
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            Try
                Dim oComments As AxCsCommentsNet2K3.CComments

                If (IsProjectOpen(g_dteMain) = False) Then Exit Sub

                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                    StdNoDocActiveMessage()
                    Exit Sub
                End If

                'proceed if we are on a code window...:
                'the command and the related menu to be enabled if the code language type is VB, Cs or C/C++
                If (IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp Or ELanguageType.eltOther) = False) Then
                    'if the language is not supported, exit:
                    Call StdNoDocActiveMessage()
                    Exit Sub
                End If

                ' Each command creates a new comments component, initialises it with the shared
                ' settings, databases and workspace, uses it once and shuts it down. No instance
                ' is kept between clicks.
                oComments = New AxCsCommentsNet2K3.CCommentsClass()
                oComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                ' The argument selects the kind of comment. The other commands in this class pass
                ' 2 for member headers and 3, 4 and 5 for the added, modified and removed embrace
                ' comments.
                Try
                    Call oComments.InsertComment(0)     'see: "prjCommentsNet.h" for more info
                Finally
                    Call oComments.Shutdown()
                End Try
                oComments = Nothing

            Catch ex As Exception
                Call ExceptionMessage("Exception while inserting type header comment.", ex)
            End Try

        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCommentingTools.InsertTypeHeader", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Picks the header kind from the code element found for the active document: class or
    ''' interface in VB and C#, module in VB only.
    ''' </summary>
    Private Sub InsertClassHeader()

        Try
            'Filter out clicks while intellitext is displayed, intellitext popup ignores them otherwise this
            'method while continue always inserting the document header comment
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            Try
                Dim oCodeElement As CodeElement
                Dim oCommentsManager As AxCsCommentsNet2K3.CComments
                Dim sName As String
                Dim oCurrLanguage As ELanguageType
                Dim oTextDoc As TextDocument

                If (IsProjectOpen(g_dteMain) = False) Then Exit Sub

                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                    StdNoDocActiveMessage()
                    Exit Sub
                End If

                'proceed if we are on a code window...:
                'the command and the related menu to be enabled if the code language type is VB, Cs or C/C++
                If (IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp Or ELanguageType.eltOther) = False) Then
                    'if the language is not supported, exit:
                    Call StdNoDocActiveMessage()
                    Exit Sub
                End If

                oCommentsManager = New AxCsCommentsNet2K3.CCommentsClass()
                oCommentsManager.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                Try

                sName = ""

                Dim oDoc As Document
                oDoc = g_dteMain.ActiveDocument

                ' Object("TextDocument") gives the text view of the active document. If the
                ' document has no text model, the failure on this or the next line lands in the
                ' inner Catch and is reported as a type header error.
                oTextDoc = CType(oDoc.Object("TextDocument"), TextDocument)
                Dim oEditPoint As EditPoint
                oEditPoint = oTextDoc.StartPoint.CreateEditPoint

                oCurrLanguage = GetActiveDocumentLanguageType(g_dteMain)
                ' CEFP is given the document that owns the text buffer. When it returns Nothing,
                ' no header is inserted and no message is shown, though Init and Shutdown still
                ' run.
                oCodeElement = oSupp.CEFP(oTextDoc.Parent)
                ' Only VB and C# documents get a type header. Any other language that passed the
                ' support check above falls through both branches and inserts nothing.
                If (oCurrLanguage = ELanguageType.eltVBasic) Then

                    If (oCodeElement Is Nothing = False) Then
                        ' Kinds other than class, interface and module are ignored without a
                        ' message. Codes 1 and 7 are also used in the C# branch below, so a change
                        ' to either must be made in both places.
                        Select Case oCodeElement.Kind
                            Case vsCMElement.vsCMElementClass
                                Call oCommentsManager.InsertComment(1)         'see: "prjCommentsNet.h" for more info
                            Case vsCMElement.vsCMElementInterface
                                Call oCommentsManager.InsertComment(7)         'see: "prjCommentsNet.h" for more info
                            Case vsCMElement.vsCMElementModule
                                Call oCommentsManager.InsertComment(8)         'see: "prjCommentsNet.h" for more info
                        End Select
                    End If

                ElseIf (oCurrLanguage = ELanguageType.eltCSharp) Then

                    If (oCodeElement Is Nothing = False) Then
                        ' C# has no module case, so code 8 is only ever passed for VB documents.
                        Select Case oCodeElement.Kind
                            Case vsCMElement.vsCMElementClass
                                Call oCommentsManager.InsertComment(1)     'see: "prjCommentsNet.h" for more info
                            Case vsCMElement.vsCMElementInterface
                                Call oCommentsManager.InsertComment(7)     'see: "prjCommentsNet.h" for more info
                        End Select
                    End If

                End If

                Finally
                    Call oCommentsManager.Shutdown()
                End Try
                oCommentsManager = Nothing

            Catch ex As Exception
                Call ExceptionMessage("Exception while inserting type header comment.", ex)
            End Try

        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCommentingTools.InsertTypeHeader", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same guards and component lifecycle as InsertDocumentHeader, with comment kind 2.
    ''' </summary>
    Private Sub InsertMemberHeader()

        Try
            'Filter out clicks while intellitext is displayed, intellitext popup ignores them otherwise this
            'method while continue always inserting the document header comment
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            Try
                Dim oComments As AxCsCommentsNet2K3.CComments

                If (IsProjectOpen(g_dteMain) = False) Then Exit Sub

                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                    StdNoDocActiveMessage()
                    Exit Sub
                End If

                'proceed if we are on a code window...:
                'the command and the related menu to be enabled if the code language type is VB, Cs or C/C++
                If (IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp Or ELanguageType.eltOther) = False) Then
                    'if the language is not supported, exit:
                    Call StdNoDocActiveMessage()
                    Exit Sub
                End If

                oComments = New AxCsCommentsNet2K3.CCommentsClass()
                oComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                Try
                    Call oComments.InsertComment(2)     'see: "prjCommentsNet.h" for more info
                Finally
                    Call oComments.Shutdown()
                End Try
                oComments = Nothing

            Catch ex As Exception
                Call ExceptionMessage("Exception while inserting member header comment.", ex)
            End Try

        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCommentingTools.InsertMemberHeader", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same guards and component lifecycle as InsertDocumentHeader, with comment kind 3 for the
    ''' 'added by' embrace comment.
    ''' </summary>
    Private Sub EmbraceCommentAddedBy()

        Try
            'Filter out clicks while intellitext is displayed, intellitext popup ignores them otherwise this
            'method while continue always inserting the document header comment
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            Try
                Dim oComments As AxCsCommentsNet2K3.CComments

                If (IsProjectOpen(g_dteMain) = False) Then Exit Sub

                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                    StdNoDocActiveMessage()
                    Exit Sub
                End If

                'proceed if we are on a code window...:
                'the command and the related menu to be enabled if the code language type is VB, Cs or C/C++
                If (IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp Or ELanguageType.eltOther) = False) Then
                    'if the language is not supported, exit:
                    Call StdNoDocActiveMessage()
                    Exit Sub
                End If

                oComments = New AxCsCommentsNet2K3.CCommentsClass()
                oComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                Try
                    Call oComments.InsertComment(3)     'see: "prjCommentsNet.h" for more info
                Finally
                    Call oComments.Shutdown()
                End Try
                oComments = Nothing

            Catch ex As Exception
                Call ExceptionMessage("Exception while inserting 'added by' embrace comment.", ex)
            End Try

        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCommentingTools.EmbraceCommentAddedBy", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same guards and component lifecycle as InsertDocumentHeader, with comment kind 4 for the
    ''' 'modified by' embrace comment.
    ''' </summary>
    Private Sub EmbraceCommentModifiedBy()

        Try
            'Filter out clicks while intellitext is displayed, intellitext popup ignores them otherwise this
            'method while continue always inserting the document header comment
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            Try
                Dim oComments As AxCsCommentsNet2K3.CComments

                If (IsProjectOpen(g_dteMain) = False) Then Exit Sub

                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                    StdNoDocActiveMessage()
                    Exit Sub
                End If

                'proceed if we are on a code window...:
                'the command and the related menu to be enabled if the code language type is VB, Cs or C/C++
                If (IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp Or ELanguageType.eltOther) = False) Then
                    'if the language is not supported, exit:
                    Call StdNoDocActiveMessage()
                    Exit Sub
                End If

                oComments = New AxCsCommentsNet2K3.CCommentsClass()
                oComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                Try
                    Call oComments.InsertComment(4)     'see: "prjCommentsNet.h" for more info
                Finally
                    Call oComments.Shutdown()
                End Try
                oComments = Nothing

            Catch ex As Exception
                Call ExceptionMessage("Exception while inserting 'modified by' embrace comment.", ex)
            End Try

        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCommentingTools.EmbraceCommentModifiedBy", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same guards and component lifecycle as InsertDocumentHeader, with comment kind 5 for the
    ''' 'removed by' embrace comment.
    ''' </summary>
    Private Sub EmbraceCommentRemovedBy()

        Try
            'Filter out clicks while intellitext is displayed, intellitext popup ignores them otherwise this
            'method while continue always inserting the document header comment
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            Try
                Dim oComments As AxCsCommentsNet2K3.CComments

                If (IsProjectOpen(g_dteMain) = False) Then Exit Sub

                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                    StdNoDocActiveMessage()
                    Exit Sub
                End If

                'proceed if we are on a code window...:
                'the command and the related menu to be enabled if the code language type is VB, Cs or C/C++
                If (IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp Or ELanguageType.eltOther) = False) Then
                    'if the language is not supported, exit:
                    Call StdNoDocActiveMessage()
                    Exit Sub
                End If

                oComments = New AxCsCommentsNet2K3.CCommentsClass()
                oComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                Try
                    Call oComments.InsertComment(5)     'see: "prjCommentsNet.h" for more info
                Finally
                    Call oComments.Shutdown()
                End Try
                oComments = Nothing

            Catch ex As Exception
                Call ExceptionMessage("Exception while inserting 'removed by' embrace comment.", ex)
            End Try

        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCommentingTools.EmbraceCommentRemovedBy", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same guards and lifecycle as the other embrace commands, but it calls
    ''' InsertEmbraceCustomComment instead of passing a numeric kind.
    ''' </summary>
    Private Sub EmbraceCommentCustom()

        Try
            'Filter out clicks while intellitext is displayed, intellitext popup ignores them otherwise this
            'method while continue always inserting the document header comment
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            Try
                Dim oComments As AxCsCommentsNet2K3.CComments

                If (IsProjectOpen(g_dteMain) = False) Then Exit Sub

                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                    StdNoDocActiveMessage()
                    Exit Sub
                End If

                'proceed if we are on a code window...:
                'the command and the related menu to be enabled if the code language type is VB, Cs or C/C++
                If (IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp Or ELanguageType.eltOther) = False) Then
                    'if the language is not supported, exit:
                    Call StdNoDocActiveMessage()
                    Exit Sub
                End If

                oComments = New AxCsCommentsNet2K3.CCommentsClass()
                oComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                Try
                    Call oComments.InsertEmbraceCustomComment()
                Finally
                    Call oComments.Shutdown()
                End Try
                oComments = Nothing

            Catch ex As Exception
                Call ExceptionMessage("Exception while inserting custom embrace comment.", ex)
            End Try

        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCommentingTools.EmbraceCommentCustom", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same guards and lifecycle as the header commands. The inline comment goes through
    ''' InsertRightComment rather than a numeric kind.
    ''' </summary>
    Private Sub CommentInline()

        Try
            'Filter out clicks while intellitext is displayed, intellitext popup ignores them otherwise this
            'method while continue always inserting the document header comment
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            Try

                Dim oComments As AxCsCommentsNet2K3.CComments

                If (IsProjectOpen(g_dteMain) = False) Then Exit Sub

                If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                    StdNoDocActiveMessage()
                    Exit Sub
                End If

                'proceed if we are on a code window...:
                'the command and the related menu to be enabled if the code language type is VB, Cs or C/C++
                If (IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp Or ELanguageType.eltOther) = False) Then
                    'if the language is not supported, exit:
                    Call StdNoDocActiveMessage()
                    Exit Sub
                End If

                oComments = New AxCsCommentsNet2K3.CCommentsClass()
                oComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                Try
                    Call oComments.InsertRightComment()
                Finally
                    Call oComments.Shutdown()
                End Try
                oComments = Nothing 'just to make sure to call the call the object destructor and really release it

            Catch ex As Exception
                Call ExceptionMessage("Exception while inserting inline comment.", ex)
            End Try

        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCommentingTools.CommentInline", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the IDE's own Edit.CommentSelection on the current selection, after the usual guards
    ''' plus a check that the document can be modified.
    ''' </summary>
    Private Sub CommentBlock()

        Try
            'Filter out clicks while intellitext is displayed, intellitext popup ignores them otherwise this
            'method while continue always inserting the document header comment
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try

            If (IsProjectOpen(g_dteMain) = False) Then Exit Sub

            If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                StdNoDocActiveMessage()
                Exit Sub
            End If

            'proceed if we are on a code window...:
            'the command and the related menu to be enabled if the code language type is VB, Cs or C/C++
            If (IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp Or ELanguageType.eltOther) = False) Then
                'if the language is not supported, exit:
                Call StdNoDocActiveMessage()
                Exit Sub
            End If

            Try

                ' The document must be modifiable before the IDE command runs. If the check fails,
                ' the STANDARD_SCC_MESSAGE box is shown and the selection is left as it was.
                If (IdeSupport.InsureDocumentIsModifiable(g_dteMain, g_dteMain.ActiveDocument) = False) Then
                    MsgBox(STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Sub
                End If

                ' Exceptions from the modifiable check or the IDE command are dropped without a
                ' message, unlike in the comment-inserting commands.
                Call g_dteMain.ExecuteCommand("Edit.CommentSelection", "")

            Catch ex As Exception
            End Try

        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCommentingTools.CommentBlock", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of CommentBlock using Edit.UncommentSelection. Keep the guards and the modifiable
    ''' check in step with it.
    ''' </summary>
    Private Sub UnCommentBlock()

        Try
            'Filter out clicks while intellitext is displayed, intellitext popup ignores them otherwise this
            'method while continue always inserting the document header comment
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            If (IsProjectOpen(g_dteMain) = False) Then Exit Sub

            If (g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument) Then
                StdNoDocActiveMessage()
                Exit Sub
            End If

            'proceed if we are on a code window...:
            'the command and the related menu to be enabled if the code language type is VB, Cs or C/C++
            If (IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic Or ELanguageType.eltCSharp Or ELanguageType.eltOther) = False) Then
                'if the language is not supported, exit:
                Call StdNoDocActiveMessage()
                Exit Sub
            End If

            Try

                If (IdeSupport.InsureDocumentIsModifiable(g_dteMain, g_dteMain.ActiveDocument) = False) Then
                    MsgBox(STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Sub
                End If

                ' Exceptions from the modifiable check or the IDE command are dropped without a
                ' message.
                Call g_dteMain.ExecuteCommand("Edit.UncommentSelection", "")

            Catch ex As Exception
            End Try

        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCommentingTools.UnCommentBlock", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the template manager without the project, window or language checks, so it runs even
    ''' when no code document is open.
    ''' </summary>
    Private Sub CustomizeCommentTemplatesBlock()

        Try
            'Filter out clicks while intellitext is displayed, intellitext popup ignores them otherwise this
            'method while continue always inserting the document header comment
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            Dim oComments As AxCsCommentsNet2K3.CComments

            ' Set before the component is created so the text shows while the manager loads.
            ' Nothing here resets it afterwards.
            g_dteMain.StatusBar.Text = "Loading the Standard Comment Templates Manager..."
            oComments = New AxCsCommentsNet2K3.CCommentsClass()
            oComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
            oComments.CustomizeTemplates()
            oComments.Shutdown()
            oComments = Nothing

        Catch ex As SyvoRixException
            ' Exceptions of the add-in's own type go to the caller; all others are reported here.
            Throw
        Catch ex As Exception
            Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCommentingTools.CustomizeCommentTemplatesBlock", ex)
        End Try

    End Sub

End Class

End Namespace
