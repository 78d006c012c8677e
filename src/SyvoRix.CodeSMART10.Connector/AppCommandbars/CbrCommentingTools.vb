' Adds a set of comment-editing commands to the Visual Studio environment and carries them out
' when they are invoked. UISetup_AddCommands registers eleven named commands. UISetup_AddToMenu
' places buttons for the same names inside a "Regular Comments" popup, and UISetup_AddToToolbar
' places them straight onto a given toolbar. HandleCommand takes an invoked name, and its Select
' Case sends each of the eleven to one private handler. Most handlers check for an open project, a
' text editor window and a supported language, then create a comments object, Init it from the
' shared globals, make one insert call and Shutdown it. The command name strings are the only link
' between registration, buttons and dispatch, so a name changed in a button list and not in
' HandleCommand falls to Case Else and returns False.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows.Forms

Imports Microsoft.VisualStudio.CommandBars

Imports EnvDTE
Imports EnvDTE80

Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility

Namespace AppCommandbars

    ''' <summary>
    ''' Apart from oSupp, every method reads the module-level globals (g_dteMain, g_addinMain, both
    ''' settings stores, g_oDbServer, g_oWorkspace and g_WindowHandler) rather than instance fields.
    ''' Each command therefore works from whatever those globals hold at the moment it runs.
    ''' </summary>
    Friend Class CbrCommentingTools
        ''' <summary>
        ''' Created in the constructor and read only by InsertClassHeader, which calls its CEFP
        ''' method to find a code element for the active document. HandleCommand builds its own
        ''' separate instance for its warning instead of using this one.
        ''' </summary>
        Private oSupp As DraraRen.CSuppGlobal

        ' ****************************************************************************************
        ' Constructors
        ' ****************************************************************************************

        Public Sub New()
            ' The field is typed as the interface while the ...Class type is what gets
            ' constructed, the usual pairing for COM interop types.
            oSupp = New DraraRen.CSuppGlobalClass
        End Sub

        ' ****************************************************************************************
        ' Methods - Interface
        ' ****************************************************************************************

        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

            ' Receives the popup created below; every button in this method goes into that popup
            ' rather than directly into ParentCommandbar.
            Dim cbrRegularComments As CommandBar                    ' Commandbar

            ' The "&m" in the caption makes "m" the popup's access key within the parent menu.
            cbrRegularComments = CommandbarGlobals.AddPopupMenu(g_dteMain, _
                ParentCommandbar, _
                "Regular Co&mments", _
                True, 0)

            'Command Buttons........................................................................................

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrRegularComments, _
               "InsertDocumentHeader", _
               "Insert &Document Header", _
               "Insert a document header comment", _
               EResImage.eciNone, True, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' The Boolean after the image is True on the first button of each run and False on the
            ' buttons that follow it in that run. The runs are: document header, "Added by"
            ' embrace, inline comment, comment block and templates. Reordering the buttons means
            ' keeping that pattern by hand.
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrRegularComments, _
               "InsertClassHeader", _
               "Insert &Type Header", _
               "Insert a class header comment", _
               EResImage.eciNone, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' The type header and member header buttons share the document header's run. Only
            ' their command name, caption and tooltip differ, and the names match those registered
            ' in UISetup_AddCommands and tested in HandleCommand.
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrRegularComments, _
               "InsertMemberHeader", _
               "Insert M&ember Header", _
               "Insert a member comment", _
               EResImage.eciNone, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' Starts the run of three "by... at... on..." embrace buttons. Their handlers call
            ' InsertComment with 3, 4 and 5 in this order.
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrRegularComments, _
               "InsertEmbraceCommentAddedby", _
               "Embrace Comment <&Added by... at... on...>", _
               "Insert an 'Added by' comment", _
               EResImage.eciNone, True, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' Shares the "Added by" run (flag False). Its caption and tooltip are the same strings
            ' used when the command is registered.
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrRegularComments, _
               "InsertEmbraceCommentModifiedby", _
               "Embrace Comment <&Modified by... at... on...>", _
               "Insert an 'Modified by' comment", _
               EResImage.eciNone, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' The last of the three fixed embrace buttons; its handler passes 5 to InsertComment.
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrRegularComments, _
               "InsertEmbraceCommentRemovedby", _
               "Embrace Comment <&Removed by... at... on...>", _
               "Insert an 'Removed by' comment", _
               EResImage.eciNone, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' The caption here is "Cust&om", so its access key is "o", because "&Comment Block" in
            ' the same popup already takes "C". The toolbar method uses "&Custom" instead, and the
            ' registered command uses "Cust&om".
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrRegularComments, _
               "InsertEmbraceCommentCustom", _
               "Embrace Comment <Cust&om>", _
               "Insert a custom embrace comment", _
               EResImage.eciNone, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' The inline button opens its own run. Its handler calls InsertRightComment rather
            ' than InsertComment with a number.
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrRegularComments, _
               "AddInlineComment", _
               "Add an &Inline Comment", _
               "Add an inline comment", _
               EResImage.eciNone, True, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' Comment Block and Uncomment Block are the first buttons in this popup that pass an
            ' image (eciCommentBlock, eciUncommentBlock) instead of eciNone. The same images are
            ' given to the matching commands in UISetup_AddCommands.
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrRegularComments, _
               "CommentBlock", _
               "&Comment Block", _
               "Comment the selected block", _
               EResImage.eciCommentBlock, True, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' Pairs with Comment Block in one run; its handler runs the IDE's
            ' Edit.UncommentSelection command.
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrRegularComments, _
               "UncommentBlock", _
               "&Uncomment Block", _
               "Uncomment the selected block", _
               EResImage.eciUncommentBlock, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' The templates entry closes the popup in a run of its own. It is the only command
            ' here whose handler skips the open-project, text-window and language checks and calls
            ' CustomizeTemplates instead of editing the document.
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrRegularComments, _
               "CustomizeStandardCommentTemplates", _
               "Customize the &Regular Comment Templates...", _
               "Open the 'Regular Comment Templates Manager'", _
               EResImage.eciCommentTemplates, True, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

        End Sub

        ''' <summary>
        ''' Registers the eleven commands by name with caption, tooltip and image, in the same order
        ''' and under the same names as the menu and toolbar buttons. HandleCommand can only
        ''' dispatch names that appear both here and in its Select Case.
        ''' </summary>
        Public Sub UISetup_AddCommands()

            ' Captions and tooltips here are the same strings as in UISetup_AddToMenu, so a
            ' registered command and its menu button read alike.
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertDocumentHeader", "Insert &Document Header", _
                                "Insert a document header comment", EResImage.eciNone, "")
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertClassHeader", "Insert &Type Header", _
                                "Insert a class header comment", EResImage.eciNone, "")
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertMemberHeader", "Insert M&ember Header", _
                                "Insert a member comment", EResImage.eciNone, "")
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertEmbraceCommentAddedby", "Embrace Comment <&Added by... at... on...>", _
                                "Insert an 'Added by' comment", EResImage.eciNone, "")
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertEmbraceCommentModifiedby", "Embrace Comment <&Modified by... at... on...>", _
                                "Insert an 'Modified by' comment", EResImage.eciNone, "")
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertEmbraceCommentRemovedby", "Embrace Comment <&Removed by... at... on...>", _
                                "Insert an 'Removed by' comment", EResImage.eciNone, "")
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertEmbraceCommentCustom", "Embrace Comment <Cust&om>", _
                                "Insert a custom embrace comment", EResImage.eciNone, "")
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "AddInlineComment", "Add an &Inline Comment", _
                                "Add an inline comment", EResImage.eciNone, "")
            ' As in the menu, only Comment Block, Uncomment Block and the templates command get an
            ' image; every other command passes eciNone.
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CommentBlock", "&Comment Block", _
                                "Comment the selected block", EResImage.eciCommentBlock, "")
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "UncommentBlock", "&Uncomment Block", _
                                "Uncomment the selected block", EResImage.eciUncommentBlock, "")
            CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CustomizeStandardCommentTemplates", "Customize the &Regular Comment Templates...", _
                                "Open the 'Regular Comment Templates Manager'", EResImage.eciCommentTemplates, "")

        End Sub

        ''' <summary>
        ''' Puts the same eleven buttons directly on ParentCommandbar, with no popup between, in the
        ''' same order and with the same True/False run pattern as the menu. Captions match the menu
        ''' except the custom embrace one. Tooltips are worded differently, for example "Inserts
        ''' ..." or the caption text without the "&amp;" marker.
        ''' </summary>
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

            'Command Buttons......................................................................................

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
               "InsertDocumentHeader", _
               "Insert &Document Header", _
               "Inserts a document header comment", _
               EResImage.eciNone, True, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
               "InsertClassHeader", _
               "Insert &Type Header", _
               "Inserts a class header comment", _
               EResImage.eciNone, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
               "InsertMemberHeader", _
               "Insert M&ember Header", _
               "Inserts a member comment", _
               EResImage.eciNone, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
               "InsertEmbraceCommentAddedby", _
               "Embrace Comment <&Added by... at... on...>", _
               "Embrace Comment <Added by... at... on...>", _
               EResImage.eciNone, True, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
               "InsertEmbraceCommentModifiedby", _
               "Embrace Comment <&Modified by... at... on...>", _
               "Embrace Comment <Modified by... at... on...>", _
               EResImage.eciNone, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
               "InsertEmbraceCommentRemovedby", _
               "Embrace Comment <&Removed by... at... on...>", _
               "Embrace Comment <Removed by... at... on...>", _
               EResImage.eciNone, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' On the toolbar the custom embrace caption is "&Custom", which shares "C" with
            ' "&Comment Block" added later on the same bar.
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
               "InsertEmbraceCommentCustom", _
               "Embrace Comment <&Custom>", _
               "Embrace Comment <Custom>", _
               EResImage.eciNone, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
               "AddInlineComment", _
               "Add an &Inline Comment", _
               "Add an Inline Comment", _
               EResImage.eciNone, True, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
               "CommentBlock", _
               "&Comment Block", _
               "Comment Block", _
               EResImage.eciCommentBlock, True, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
               "UncommentBlock", _
               "&Uncomment Block", _
               "Uncomment Block", _
               EResImage.eciUncommentBlock, False, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
               "CustomizeStandardCommentTemplates", _
               "Customize the &Regular Comment Templates...", _
               "Open the 'Regular Comment Templates Manager'", _
               EResImage.eciCommentTemplates, True, _
               Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

        End Sub

        ''' <summary>
        ''' Returns True when CmdName is one of the eleven names and a handler was called, even if
        ''' that handler left early or showed an error, because the handlers report their own
        ''' failures. It returns False for an unknown name and whenever the LastApiError check stops
        ''' dispatch. A SyvoRixException raised in a handler is rethrown there and not caught here,
        ''' so it reaches the caller of HandleCommand.
        ''' </summary>
        Public Function HandleCommand( _
            ByVal CmdName As String) As Boolean

            Dim bRet As Boolean                     ' Return value
            Dim sCmd As String

            ' A LastApiError of 0 blocks every command: a fresh support object shows its warning
            ' and False is returned before CmdName is even read. Any other value, positive or
            ' negative, lets dispatch go ahead.
            If g_oAppSettings_HKLM.LastApiError = 0 Then
                With New DraraRen.CSuppGlobalClass
                    .ShowWarning("")
                End With
                Return False
            Else
                ' bRet starts True and is cleared only by Case Else, so a matched name yields True
                ' whatever the handler did.
                bRet = True
                sCmd = CmdName
            End If

            ' Each Case is a literal equal to a registered name. For example "CommentBlock" runs
            ' CommentBlock, while a name such as "CommentSelection" matches no Case and falls to
            ' Case Else.
            Select Case sCmd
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
                ' The command name "CustomizeStandardCommentTemplates" maps to the method
                ' CustomizeCommentTemplatesBlock. The two names differ, so a search for one does
                ' not find the other.
                Case "CustomizeStandardCommentTemplates"
                    CustomizeCommentTemplatesBlock()
                Case Else
                    bRet = False
            End Select

            Return bRet

        End Function

        ' ****************************************************************************************
        ' Methods - Others
        ' ****************************************************************************************

        Private Sub InsertDocumentHeader()

            ' The outer Try rethrows SyvoRixException unchanged and shows a generic message for
            ' anything else. The inner Try shows a message specific to this command.
            Try

                Try

                    ' IsProjectOpen is called with False, and when it reports no open project this
                    ' method leaves without a message of its own. The two checks after it call
                    ' StdNoDocActiveMessage before leaving.
                    If Not IsProjectOpen(g_dteMain, False) Then
                        Exit Sub                            ' Leave...
                    End If

                    ' Only a text editor window passes. Any other active window type gets the
                    ' standard no-document message, and no comments object is created.
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        StdNoDocActiveMessage(False)
                        Exit Sub                                                                            ' Leave...
                    End If

                    ' Every text-editing handler uses the same eltBoth filter. A document in a
                    ' language that fails it gets the same message as a non-text window.
                    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    ' Each invocation builds, initializes and shuts down its own comments object,
                    ' so nothing carries over between commands. Init reads the DTE, the add-in,
                    ' both settings stores, the two database handles and the workspace at this
                    ' moment.
                    With New LordeRiaCommentsNet10.CCommentsClass
                        .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                              g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                        ' The Try/Finally makes Shutdown run even when InsertComment throws. The
                        ' exception then continues to the Catch below, which shows the message.
                        Try
                            ' Passes 0. The other header and embrace handlers pass 1, 7, 8, 2, 3,
                            ' 4 and 5 through the same Init call, so this argument is the only
                            ' thing that differs between those insertions.
                            .InsertComment(0)
                        Finally
                            .Shutdown()
                        End Try
                    End With

                Catch ex As Exception
                    ExceptionMessage("Exception while inserting type header comment.", ex)
                End Try

            Catch ex As SyvoRixException
                ' Lets SyvoRixException pass through unchanged; without this clause the general
                ' Catch after it would show a second message for it.
                Throw                               '   This exception should have already been processed by SyvoRixException()
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCommentingTools.InsertTypeHeader", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Unlike the other header commands, picks InsertComment's argument from the code element
        ''' that oSupp.CEFP returns and from the document's language. It inserts nothing, and shows
        ''' nothing, when no Case matches.
        ''' </summary>
        Private Sub InsertClassHeader()

            Try

                Try

                    If Not IsProjectOpen(g_dteMain, False) Then
                        Exit Sub                                                                            ' Leave
                    End If

                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        StdNoDocActiveMessage(False)
                        Exit Sub                                                                            ' Leave...
                    End If

                    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    ' Kept in a named variable rather than a With block because it is used in
                    ' several Select Case branches and released after the Finally.
                    Dim oComments As LordeRiaCommentsNet10.CComments = New LordeRiaCommentsNet10.CCommentsClass
                    oComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                                   g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                    Try

                    Dim txtStart As TextPoint
                    Dim txtEdit As EditPoint
                    Dim docCurrent As TextDocument

                    ' ActiveDocument.Object("TextDocument") is the automation route from a
                    ' Document to its TextDocument. DirectCast throws an InvalidCastException if
                    ' another object comes back, which the inner Catch reports.
                    docCurrent = DirectCast(g_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
                    txtStart = docCurrent.StartPoint
                    txtEdit = txtStart.CreateEditPoint

                    Dim elmRet As EnvDTE.CodeElement
                    ' Read again here, after the supported-language check, so that the branches
                    ' below can tell Visual Basic from C#.
                    Dim langType As ELanguageType = GetActiveDocumentLanguageType(g_dteMain, ELanguageType.eltBoth)

                    ' docCurrent.Parent is the Document itself, passed to CEFP with Nothing and
                    ' depthFields. The result may be Nothing, and both branches test for that
                    ' before reading Kind.
                    elmRet = oSupp.CEFP(docCurrent.Parent, Nothing, DraraRen.CEFP_MaxDepth.depthFields)
                    ' For Visual Basic: a class gives 1, an interface 7 and a module 8. For
                    ' example, if CEFP returns an element whose Kind is vsCMElementStruct, no Case
                    ' matches and the command ends with only Shutdown.
                    If langType = ELanguageType.eltVBasic Then
                        If elmRet IsNot Nothing Then
                            Select Case elmRet.Kind
                                Case EnvDTE.vsCMElement.vsCMElementClass
                                    oComments.InsertComment(1)
                                Case EnvDTE.vsCMElement.vsCMElementInterface
                                    oComments.InsertComment(7)
                                Case EnvDTE.vsCMElement.vsCMElementModule
                                    oComments.InsertComment(8)
                            End Select
                        End If
                    ElseIf langType = ELanguageType.eltCsharp Then
                        ' The C# branch lists class (1) and interface (7) only. Any other kind,
                        ' and any language type other than these two, inserts nothing.
                        If elmRet IsNot Nothing Then
                            Select Case elmRet.Kind
                                Case EnvDTE.vsCMElement.vsCMElementClass
                                    oComments.InsertComment(1)
                                Case EnvDTE.vsCMElement.vsCMElementInterface
                                    oComments.InsertComment(7)
                            End Select
                        End If
                    End If

                    Finally
                        ' Reached whether or not a comment was inserted, so Shutdown runs for every
                        ' path that gets past Init.
                        oComments.Shutdown()                                                ' Shutdown
                    End Try
                    ' Reached only when nothing threw. On an exception, control goes from the
                    ' Finally straight to the Catch below and skips this line.
                    oComments = Nothing                                                 ' Destroy the object

                Catch ex As Exception
                    ExceptionMessage("Exception while inserting type header comment.", ex)
                End Try

            Catch ex As SyvoRixException
                Throw                               '   This exception should have already been processed by SyvoRixException()
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCommentingTools.InsertTypeHeader", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Same guard, Init, insert and Shutdown sequence as InsertDocumentHeader, with argument 2
        ''' and no look-up of a code element.
        ''' </summary>
        Private Sub InsertMemberHeader()

            Try

                Try

                    If Not IsProjectOpen(g_dteMain, False) Then
                        Exit Sub                                                                            ' Leave
                    End If

                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        StdNoDocActiveMessage(False)
                        Exit Sub                                                                            ' Leave...
                    End If

                    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    With New LordeRiaCommentsNet10.CCommentsClass
                        .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                              g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                        Try
                            ' Passes 2; Shutdown below runs whether or not this call throws.
                            .InsertComment(2)
                        Finally
                            .Shutdown()
                        End Try
                    End With

                Catch ex As Exception
                    ExceptionMessage("Exception while inserting member header comment.", ex)
                End Try

            Catch ex As SyvoRixException
                Throw                               '   This exception should have already been processed by SyvoRixException()
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCommentingTools.InsertMemberHeader", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Same sequence as the other embrace handlers, with argument 3. It is the first of the
        ''' three "by... at... on..." commands.
        ''' </summary>
        Private Sub EmbraceCommentAddedBy()

            Try

                Try

                    If Not IsProjectOpen(g_dteMain, False) Then
                        Exit Sub                                                                            ' Leave
                    End If

                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        StdNoDocActiveMessage(False)
                        Exit Sub                                                                            ' Leave...
                    End If

                    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    With New LordeRiaCommentsNet10.CCommentsClass
                        .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                              g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                        Try
                            ' Passes 3. The Finally guarantees Shutdown once Init has returned.
                            .InsertComment(3)
                        Finally
                            .Shutdown()
                        End Try
                    End With

                Catch ex As Exception
                    ExceptionMessage("Exception while inserting 'added by' embrace comment.", ex)
                End Try

            Catch ex As SyvoRixException
                Throw                               '   This exception should have already been processed by SyvoRixException()
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCommentingTools.EmbraceCommentAddedBy", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Same sequence with argument 4; only the number and the error text differ from
        ''' EmbraceCommentAddedBy.
        ''' </summary>
        Private Sub EmbraceCommentModifiedBy()

            Try

                Try

                    If Not IsProjectOpen(g_dteMain, False) Then
                        Exit Sub                                                                            ' Leave
                    End If

                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        StdNoDocActiveMessage(False)
                        Exit Sub                                                                            ' Leave...
                    End If

                    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    With New LordeRiaCommentsNet10.CCommentsClass
                        .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                              g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                        Try
                            ' Passes 4 to InsertComment.
                            .InsertComment(4)
                        Finally
                            .Shutdown()
                        End Try
                    End With

                Catch ex As Exception
                    ExceptionMessage("Exception while inserting 'modified by' embrace comment.", ex)
                End Try

            Catch ex As SyvoRixException
                Throw                               '   This exception should have already been processed by SyvoRixException()
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCommentingTools.EmbraceCommentModifiedBy", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Same sequence with argument 5, the last of the fixed embrace forms.
        ''' </summary>
        Private Sub EmbraceCommentRemovedBy()

            Try

                Try

                    If Not IsProjectOpen(g_dteMain, False) Then
                        Exit Sub                                                                            ' Leave
                    End If

                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        StdNoDocActiveMessage(False)
                        Exit Sub                                                                            ' Leave...
                    End If

                    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    With New LordeRiaCommentsNet10.CCommentsClass
                        .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                              g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                        Try
                            ' Passes 5 to InsertComment.
                            .InsertComment(5)
                        Finally
                            .Shutdown()
                        End Try
                    End With

                Catch ex As Exception
                    ExceptionMessage("Exception while inserting 'removed by' embrace comment.", ex)
                End Try

            Catch ex As SyvoRixException
                Throw                               '   This exception should have already been processed by SyvoRixException()
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCommentingTools.EmbraceCommentRemovedBy", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Same guards and Init as the other embrace handlers, but calls
        ''' InsertEmbraceCustomComment, which takes no number.
        ''' </summary>
        Private Sub EmbraceCommentCustom()

            Try

                Try

                    If Not IsProjectOpen(g_dteMain, False) Then
                        Exit Sub                                                                            ' Leave
                    End If

                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        StdNoDocActiveMessage(False)
                        Exit Sub                                                                            ' Leave...
                    End If

                    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    With New LordeRiaCommentsNet10.CCommentsClass
                        .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                              g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                        Try
                            ' The custom form has its own method rather than a number for
                            ' InsertComment; Shutdown still follows in the Finally.
                            .InsertEmbraceCustomComment()
                        Finally
                            .Shutdown()
                        End Try
                    End With

                Catch ex As Exception
                    ExceptionMessage("Exception while inserting custom embrace comment.", ex)
                End Try

            Catch ex As SyvoRixException
                Throw                               '   This exception should have already been processed by SyvoRixException()
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCommentingTools.EmbraceCommentCustom", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Same guards and object lifetime as the header handlers, but calls InsertRightComment.
        ''' </summary>
        Private Sub CommentInline()

            Try

                Try

                    If Not IsProjectOpen(g_dteMain, False) Then
                        Exit Sub                                                                            ' Leave
                    End If

                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        StdNoDocActiveMessage(False)
                        Exit Sub                                                                            ' Leave...
                    End If

                    If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
                        StdNoDocActiveMessage(False)
                        Exit Sub
                    End If

                    With New LordeRiaCommentsNet10.CCommentsClass
                        .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                              g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                        Try
                            ' No argument is passed; the inline comment is produced by
                            ' InsertRightComment alone.
                            .InsertRightComment()
                        Finally
                            .Shutdown()
                        End Try
                    End With

                Catch ex As Exception
                    ExceptionMessage("Exception while inserting inline comment.", ex)
                End Try

            Catch ex As SyvoRixException
                Throw                               '   This exception should have already been processed by SyvoRixException()
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCommentingTools.CommentInline", ex)
            End Try

        End Sub

        '*R* no message if does not work 
        Private Sub CommentBlock()

            ' Has a single outer Try. The three checks sit outside the inner Try, so an exception
            ' from them is handled by the Catch clauses below. Anything from the modifiable check
            ' or the IDE command is swallowed instead.
            Try

                If Not IsProjectOpen(g_dteMain, False) Then
                    Exit Sub                                                                            ' Leave
                End If

                If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    StdNoDocActiveMessage(False)
                    Exit Sub                                                                            ' Leave...
                End If

                If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
                    StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' A bare Catch takes every exception type, including SyvoRixException. Errors
                ' raised while commenting therefore never reach the rethrow below, and the user
                ' sees no dialog.
                Try                                                                                     ' No exception error dialog should be displayed
                    ' When InsureDocumentIsModifiable returns False, the STANDARD_SCC_MESSAGE box
                    ' is shown and no edit is attempted. Because this runs before ExecuteCommand,
                    ' the text is left unchanged in a document that could not be made modifiable.
                    If Not IdeSupport.InsureDocumentIsModifiable(g_dteMain, g_dteMain.ActiveDocument) Then
                        MsgBox(STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                        Exit Sub
                    End If

                    ' The work is done by Visual Studio's own Edit.CommentSelection command on the
                    ' current selection. No comments object is created, so the settings and
                    ' templates passed to Init elsewhere play no part here.
                    g_dteMain.ExecuteCommand("Edit.CommentSelection", "")
                Catch
                    '                                                                               Suppressing any exception error dialog
                End Try

            Catch ex As SyvoRixException
                Throw                               '   This exception should have already been processed by SyvoRixException()
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCommentingTools.CommentBlock", ex)
            End Try

        End Sub

        '*R* no message if does not work 
        Private Sub UnCommentBlock()

            ' Mirrors CommentBlock in every step except the IDE command it runs.
            Try

                If Not IsProjectOpen(g_dteMain, False) Then
                    Exit Sub                                                                            ' Leave
                End If

                If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    StdNoDocActiveMessage(False)
                    Exit Sub                                                                            ' Leave...
                End If

                If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
                    StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' As in CommentBlock, every exception from here on is swallowed, so an uncomment
                ' that fails leaves the document as it was and shows nothing.
                Try                                                                                     ' No exception error dialog should be displayed
                    ' The modifiable check comes first, so a document that cannot be made
                    ' modifiable shows STANDARD_SCC_MESSAGE and the command ends.
                    If Not IdeSupport.InsureDocumentIsModifiable(g_dteMain, g_dteMain.ActiveDocument) Then
                        MsgBox(STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                        Exit Sub
                    End If

                    ' Uses the IDE's Edit.UncommentSelection on the current selection; no comments
                    ' object is involved.
                    g_dteMain.ExecuteCommand("Edit.UncommentSelection", "")
                Catch
                    '                                                                               Suppressing any exception error dialog
                End Try

            Catch ex As SyvoRixException
                Throw                               '   This exception should have already been processed by SyvoRixException()
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCommentingTools.UnCommentBlock", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Has no project, window or language checks, so it runs even with no project or document
        ''' open.
        ''' </summary>
        Private Sub CustomizeCommentTemplatesBlock()

            Try
                ' The status bar text is set before the comments object is built and is not reset
                ' by this method.
                g_dteMain.StatusBar.Text = "Loading the Standard Comment Templates Manager..."

                ' Uses the same Init arguments as the editing handlers, although no document is
                ' read here.
                With New LordeRiaCommentsNet10.CCommentsClass
                    .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, _
                          g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                    ' CustomizeTemplates runs first, and Shutdown is called only after it returns.
                    .CustomizeTemplates()
                    .Shutdown()
                End With

            Catch ex As SyvoRixException
                Throw                               '   This exception should have already been processed by SyvoRixException()
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrCommentingTools.CustomizeCommentTemplatesBlock", ex)
            End Try

        End Sub

    End Class

End Namespace
