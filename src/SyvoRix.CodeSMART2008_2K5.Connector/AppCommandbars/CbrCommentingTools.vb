' Builds the 'Regular Comments' commands and runs the matching action when one of them is invoked.
' UISetup_AddCommands registers eleven named commands, and UISetup_AddToMenu and
' UISetup_AddToToolbar add buttons with the same names, either inside a new popup under the given
' bar or directly onto it. HandleCommand maps a name to one private handler. Eight handlers check
' for an open project and a supported active text document, create a CCommentsClass, call Init
' with the shared g_ globals, make at most one insertion call and call Shutdown; the two block
' handlers run built-in Edit commands, and the template handler skips the document checks.
Option Strict On
Option Explicit On 

Imports Microsoft.VisualStudio.CommandBars
Imports CyvaTor
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility

Namespace AppCommandbars
    ''' <summary>
    ''' Handles Commands and control push for the 'Smart Comments' commandbar
    ''' </summary>
    ''' <remarks>
    ''' Created: 09/24/2008
    ''' Revisions:
    ''' </remarks>
    Class CbrCommentingTools

        ''' <summary>
        ''' Helper created once in New and kept for the object's lifetime. Only InsertClassHeader
        ''' uses it, calling CEFP to find the code element whose kind picks the header type.
        ''' </summary>
        Dim oSupp As CSuppGlobal

        ''' <summary>
        ''' Initializes Support object
        ''' </summary>    
        ''' <remarks>
        ''' Created: 09/23/2008
        ''' </remarks>
        Public Sub New()

            ' This is the only assignment, so every instance built through New has oSupp set
            ' before InsertClassHeader can call oSupp.CEFP.
            oSupp = New CSuppGlobal

        End Sub

        ''' <summary>
        ''' Creates the shortcut menu containing all of the ‘Regular Comment’ command items.
        ''' </summary> 
        ''' <param name="ParentCommandbar">Parent object onto which a popup menu is added</param>        
        ''' <remarks>
        ''' Created: 09/22/2008
        ''' Revisions:
        ''' </remarks>
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
            ' Holds the popup that AddPopupMenu creates under ParentCommandbar. All eleven buttons
            ' below go into this popup, so on the menu they sit one level deeper than the copies
            ' UISetup_AddToToolbar places directly on its bar.
            Dim oCommandBar As Microsoft.VisualStudio.CommandBars.CommandBar
            oCommandBar = CmbUtils.AddPopupMenu(g_dteMain, _
                                                ParentCommandbar, _
                                                "Regular Co&mments", _
                                                "AXCS180", _
                                                True, 0)
            ' The command names passed to AddButton are the keys HandleCommand switches on and the
            ' names UISetup_AddCommands registers, so renaming one means changing it in all four
            ' places in this class. The argument after the empty string is True here and for the
            ' Added by, inline, Comment Block and templates buttons, and False for the other six;
            ' the toolbar method uses the same pattern.
            CmbUtils.AddButton(g_dteMain, _
                       g_addinMain, _
                       oCommandBar, _
                       "InsertDocumentHeader", _
                       "Insert &Document Header", _
                       "Inserts a document header comment", _
                       EResImage.eciNone, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' HandleCommand sends this name to InsertClassHeader. That handler inserts a class
            ' header, an interface header or, in VB documents only, a module header, depending on
            ' the code element it finds, or inserts nothing.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               oCommandBar, _
                               "InsertClassHeader", _
                               "Insert &Type Header", _
                               "Inserts a class header comment", _
                               EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' Routed to InsertMemberHeader. Unlike InsertClassHeader, it does no code element
            ' lookup of its own and passes SC_CMT_MEMBER_HEADER straight to InsertComment.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               oCommandBar, _
                               "InsertMemberHeader", _
                               "Insert M&ember Header", _
                               "Inserts a member comment", _
                               EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' First of four embrace buttons. Added by, Modified by and Removed by each map to
            ' their own ECmt_type value, while the Custom button below goes to a separate
            ' InsertEmbraceCustomComment call.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               oCommandBar, _
                               "InsertEmbraceCommentAddedby", _
                               "Embrace Comment <&Added by... at... on...>", _
                               "Inserts an 'Added by' comment", _
                               EResImage.eciNone, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            ' The tooltip here is word for word the one in UISetup_AddCommands. The toolbar copy
            ' instead repeats the caption without the ampersand.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               oCommandBar, _
                               "InsertEmbraceCommentModifiedby", _
                               "Embrace Comment <&Modified by... at... on...>", _
                               "Inserts an 'Modified by' comment", _
                               EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' Routed to EmbraceCommentRemovedBy, which passes SC_CMT_EMBRACE_REMOVED_BY to
            ' InsertComment.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               oCommandBar, _
                               "InsertEmbraceCommentRemovedby", _
                               "Embrace Comment <&Removed by... at... on...>", _
                               "Inserts an 'Removed by' comment", _
                               EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' The caption marks o as the access key, so within this popup C stays with &Comment
            ' Block. The toolbar copy of this button uses &Custom instead.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               oCommandBar, _
                               "InsertEmbraceCommentCustom", _
                               "Embrace Comment <Cust&om>", _
                               "Inserts a custom embrace comment", _
                               EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)



            ' Routed to CommentInline, which calls InsertRightComment on CCommentsClass rather
            ' than InsertComment with a comment type.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               oCommandBar, _
                               "AddInlineComment", _
                               "Add an &Inline Comment", _
                               "Adds an inline comment", _
                               EResImage.eciNone, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' Comment Block and Uncomment Block carry their own images, unlike the eciNone buttons
            ' above. Their handlers run the IDE's Edit.CommentSelection and
            ' Edit.UncommentSelection commands and never create a CCommentsClass.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               oCommandBar, _
                               "CommentBlock", _
                               "&Comment Block", _
                               "Comments the selected block", _
                               EResImage.eciCommentBlock, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' Routed to UnCommentBlock, which mirrors CommentBlock apart from the Edit command it
            ' runs.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               oCommandBar, _
                               "UncommentBlock", _
                               "&Uncomment Block", _
                               "Uncomments the selected block", _
                               EResImage.eciUncommentBlock, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' Routed to CustomizeCommentTemplatesBlock. That is the only handler that makes none
            ' of the project, window or language checks, so this button works with no document
            ' open.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               oCommandBar, _
                               "CustomizeStandardCommentTemplates", _
                               "Customize the &Regular Comment Templates...", _
                               "Opens the 'Regular Comment Templates Manager'", _
                               EResImage.eciCommentTemplates, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

        End Sub
        ''' <summary>
        ''' Sets up all of the ‘regular Comments’ related commands 
        ''' </summary> 
        ''' <remarks>
        ''' Created: 09/22/2008
        ''' Revisions:
        ''' </remarks>
        Public Sub UISetup_AddCommands()


            ' Registers each command with the same name, caption, tooltip and image as the
            ' matching popup button in UISetup_AddToMenu. Captions and tooltips can change
            ' independently, but each name must stay identical to its Case label in HandleCommand.
            CmbUtils.AddCommand(g_dteMain, _
                               g_addinMain, _
                               "InsertDocumentHeader", _
                               "Insert &Document Header", _
                               "Inserts a document header comment", _
                               EResImage.eciNone, "")
            ' Registered under the name that HandleCommand routes to InsertClassHeader, although
            ' the caption speaks of a type header.
            CmbUtils.AddCommand(g_dteMain, _
                                g_addinMain, _
                                "InsertClassHeader", _
                                "Insert &Type Header", _
                                "Inserts a class header comment", _
                                EResImage.eciNone, "")


            ' The member header command takes the same plain image argument as the two header
            ' commands before it.
            CmbUtils.AddCommand(g_dteMain, _
                               g_addinMain, _
                               "InsertMemberHeader", _
                               "Insert M&ember Header", _
                               "Inserts a member comment", _
                               EResImage.eciNone, "")


            ' The three dated embrace commands differ only in name, caption and tooltip. Each of
            ' their handlers passes its own ECmt_type value to InsertComment.
            CmbUtils.AddCommand(g_dteMain, _
                               g_addinMain, _
                               "InsertEmbraceCommentAddedby", _
                               "Embrace Comment <&Added by... at... on...>", _
                               "Inserts an 'Added by' comment", _
                               EResImage.eciNone, "")


            CmbUtils.AddCommand(g_dteMain, _
                               g_addinMain, _
                               "InsertEmbraceCommentModifiedby", _
                               "Embrace Comment <&Modified by... at... on...>", _
                               "Inserts an 'Modified by' comment", _
                               EResImage.eciNone, "")


            CmbUtils.AddCommand(g_dteMain, _
                               g_addinMain, _
                               "InsertEmbraceCommentRemovedby", _
                               "Embrace Comment <&Removed by... at... on...>", _
                               "Inserts an 'Removed by' comment", _
                               EResImage.eciNone, "")


            ' Keeps the Cust&om access key used in the popup, not the toolbar's &Custom.
            CmbUtils.AddCommand(g_dteMain, _
                               g_addinMain, _
                               "InsertEmbraceCommentCustom", _
                               "Embrace Comment <Cust&om>", _
                               "Inserts a custom embrace comment", _
                               EResImage.eciNone, "")


            ' The inline command is handled by CommentInline, which calls InsertRightComment.
            CmbUtils.AddCommand(g_dteMain, _
                               g_addinMain, _
                               "AddInlineComment", _
                               "Add an &Inline Comment", _
                               "Adds an inline comment", _
                               EResImage.eciNone, "")


            ' The two block commands and the templates command are the only registrations given an
            ' image other than eciNone.
            CmbUtils.AddCommand(g_dteMain, _
                               g_addinMain, _
                               "CommentBlock", _
                               "&Comment Block", _
                               "Comments the selected block", _
                               EResImage.eciCommentBlock, "")


            CmbUtils.AddCommand(g_dteMain, _
                               g_addinMain, _
                               "UncommentBlock", _
                               "&Uncomment Block", _
                               "Uncomments the selected block", _
                               EResImage.eciUncommentBlock, "")


            ' Registered last, this command does not depend on an open document, unlike the ten
            ' before it.
            CmbUtils.AddCommand(g_dteMain, _
                               g_addinMain, _
                               "CustomizeStandardCommentTemplates", _
                               "Customize the &Regular Comment Templates...", _
                               "Opens the 'Regular Comment Templates Manager'", _
                               EResImage.eciCommentTemplates, "")

        End Sub

        ''' <summary>
        ''' Creates and intializes the ‘Regular Comments’ toolbar buttons
        ''' </summary> 
        ''' <remarks>
        ''' Created: 09/09/2008 
        ''' </remarks>
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

            ' Places the buttons directly on ParentCommandbar, with no popup in between. Names,
            ' images and the True/False pattern match UISetup_AddToMenu, and all captions match
            ' except the custom embrace one.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               ParentCommandbar, _
                               "InsertDocumentHeader", _
                               "Insert &Document Header", _
                               "Inserts a document header comment", _
                               EResImage.eciNone, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' Shares its tooltip with the menu and command registration, as the first three header
            ' buttons and the templates button do.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               ParentCommandbar, _
                               "InsertClassHeader", _
                               "Insert &Type Header", _
                               "Inserts a class header comment", _
                               EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               ParentCommandbar, _
                               "InsertMemberHeader", _
                               "Insert M&ember Header", _
                               "Inserts a member comment", _
                               EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' From here through Uncomment Block, the tooltip repeats the caption without its
            ' ampersand instead of the menu's descriptive sentence.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               ParentCommandbar, _
                               "InsertEmbraceCommentAddedby", _
                               "Embrace Comment <&Added by... at... on...>", _
                               "Embrace Comment <Added by... at... on...>", _
                               EResImage.eciNone, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               ParentCommandbar, _
                               "InsertEmbraceCommentModifiedby", _
                               "Embrace Comment <&Modified by... at... on...>", _
                               "Embrace Comment <Modified by... at... on...>", _
                               EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               ParentCommandbar, _
                               "InsertEmbraceCommentRemovedby", _
                               "Embrace Comment <&Removed by... at... on...>", _
                               "Embrace Comment <Removed by... at... on...>", _
                               EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' The caption marks C as the access key, where the popup copy marks o.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               ParentCommandbar, _
                               "InsertEmbraceCommentCustom", _
                               "Embrace Comment <&Custom>", _
                               "Embrace Comment <Custom>", _
                               EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' Starts the inline group, with the same True flag as its menu counterpart.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               ParentCommandbar, _
                               "AddInlineComment", _
                               "Add an &Inline Comment", _
                               "Add an Inline Comment", _
                               EResImage.eciNone, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' Uses the eciCommentBlock image, as in the menu and command registration, so all
            ' three show the same icon for this command.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               ParentCommandbar, _
                               "CommentBlock", _
                               "&Comment Block", _
                               "Comment Block", _
                               EResImage.eciCommentBlock, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               ParentCommandbar, _
                               "UncommentBlock", _
                               "&Uncomment Block", _
                               "Uncomment Block", _
                               EResImage.eciUncommentBlock, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)


            ' Keeps the menu's descriptive tooltip, unlike the embrace, inline and block buttons
            ' above it.
            CmbUtils.AddButton(g_dteMain, _
                               g_addinMain, _
                               ParentCommandbar, _
                               "CustomizeStandardCommentTemplates", _
                               "Customize the &Regular Comment Templates...", _
                               "Opens the 'Regular Comment Templates Manager'", _
                               EResImage.eciCommentTemplates, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

        End Sub

        ''' <remarks>
        ''' Created: 09/09/2007 
        ''' Revisions:
        ''' </remarks>
        Public Sub SetToolbarButtonsVisibility()

            Dim appsettings As CAppSettings = g_oAppSettings_HKCU
            appsettings = Nothing

        End Sub

        ''' <summary>
        ''' Handles the commands needed to push the _commentTools button
        ''' </summary>
        ''' <param name="CmdName">Name of the vs.net command that has been pushed</param>
        ''' <returns>True if command was handled</returns>
        ''' <remarks>
        ''' Created: 09/22/2007 
        ''' Revisions:
        ''' </remarks>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean

            ' Compares CmdName with the eleven names used when the commands and buttons were
            ' added. Each recognised name runs its handler and then reaches Return True below; an
            ' unknown name returns False at once.
            Select Case CmdName

                ' For example, CmdName "InsertDocumentHeader" calls InsertDocumentHeader and
                ' returns True even when that handler stopped early because no project was open.
                Case "InsertDocumentHeader"
                    InsertDocumentHeader()
                    '********************************************
                Case "InsertClassHeader"
                    ' The handler for this name decides between class, interface and module
                    ' headers by itself.
                    InsertClassHeader()
                    '********************************************
                Case "InsertMemberHeader"
                    InsertMemberHeader()
                    '********************************************
                Case "InsertEmbraceCommentAddedby"
                    ' The three dated embrace names each call their own handler, and those
                    ' handlers differ only in the comment type passed to InsertComment.
                    EmbraceCommentAddedBy()
                    '********************************************
                Case "InsertEmbraceCommentModifiedby"
                    EmbraceCommentModifiedBy()
                    '********************************************
                Case "InsertEmbraceCommentRemovedby"
                    EmbraceCommentRemovedBy()
                    '********************************************
                Case "InsertEmbraceCommentCustom"
                    ' The custom embrace handler calls InsertEmbraceCustomComment and passes no
                    ' ECmt_type value.
                    EmbraceCommentCustom()
                    '********************************************
                Case "AddInlineComment"
                    ' The inline command maps to CommentInline, not to a method named after the
                    ' command.
                    CommentInline()
                    '********************************************
                Case "CommentBlock"
                    ' Both block commands are handled without CCommentsClass.
                    CommentBlock()
                    '********************************************
                Case "UncommentBlock"
                    UnCommentBlock()
                    '********************************************
                Case "CustomizeStandardCommentTemplates"
                    ' Runs the templates handler, which performs no document checks.
                    CustomizeCommentTemplatesBlock()
                    '********************************************
                Case Else
                    ' Any other name, including commands that belong elsewhere, yields False,
                    ' which tells the caller this class did not handle it.
                    Return False

            End Select

            ' True means the name was recognised, not that anything was inserted, because the
            ' handlers catch and report most of their own failures.
            Return True

        End Function

        ''' <summary>
        ''' Inserts a Document Header comment
        ''' </summary> 
        ''' <remarks>
        ''' Created: 09/22/2008
        ''' </remarks>
        Private Sub InsertDocumentHeader()

            ' Stays unassigned if a guard returns early. It is created only after all three checks
            ' pass, so a refused call builds no CCommentsClass.
            Dim oCmts As AxCsCommentsNet2K5.CComments

            ' The inner Catch takes every Exception, SyvoRixException included, so exceptions
            ' from the guards, Init, InsertComment or Shutdown are reported there and not
            ' rethrown. Only an exception raised while reporting reaches this outer Catch, where a
            ' SyvoRixException is passed on to the caller.
            Try
                Try
                    ' make sure that a project is open
                    If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Return

                    ' make sure that an open code window is the active window (fix 072205fc)
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        ' Shown when the active editor window type is anything other than
                        ' wtTextDocument. The method then returns before any CCommentsClass
                        ' exists.
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    ' only activate this command if the current document is engine supported
                    If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                        ' The same message covers a text document that fails
                        ' IsActiveDocumentLanguageSupported, so the user sees no difference
                        ' between the two refusals.
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    ' A new instance is created for every invocation and dropped afterwards, so no
                    ' CCommentsClass instance is reused across commands.
                    oCmts = New AxCsCommentsNet2K5.CCommentsClass

                    ' Init receives the DTE, the add-in, both settings objects, two handles from
                    ' g_oDbServer and the workspace. Init must run before InsertComment, and it
                    ' sits outside the Try below, so Shutdown is not called if Init throws.
                    oCmts.Init(g_dteMain, _
                               g_addinMain, _
                               g_oAppSettings_HKCU, _
                               g_oAppSettings_HKLM, _
                               g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

                    ' The Finally makes Shutdown run whether InsertComment returns or throws. A
                    ' thrown exception then continues to the Catch that reports it.
                    Try
                        oCmts.InsertComment(ECmt_type.SC_CMT_DOCUMENT_HEADER)
                    Finally
                        oCmts.Shutdown()
                    End Try
                    ' Reached only when InsertComment and Shutdown both returned normally.
                    oCmts = Nothing

                Catch ex As Exception

                    Globals.Utils.ExceptionMessage("Exception while inserting type header comment.", ex)

                End Try

            Catch axe As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: " & _
                 "SyvoRix.CodeSMART2008_2K5.Connector." & _
                 "AppCommandbars.CbrCommentingTools.InsertTypeHeader", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Inserts a class Header comment
        ''' </summary> 
        ''' <remarks>
        ''' Created: 09/22/2008
        ''' </remarks>
        Private Sub InsertClassHeader()

            Dim oCmts As AxCsCommentsNet2K5.CComments
            ' Language of the active document as returned by GetActiveDocumentLanguageType. Only
            ' eltVBasic and eltCSharp lead to an insertion.
            Dim lan As ELanguageType
            Dim inp As String

            Try
                ' Same nesting as InsertDocumentHeader. The inner Catch reports every exception
                ' from the guards, Init, the code element lookup and InsertComment, and the outer
                ' one only sees failures raised while reporting.
                Try
                    ' make sure that a project is open
                    If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Return

                    ' make sure that an open code window is the active window (fix 072205fc)
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        ' Refused here when the active editor window is not a text document;
                        ' nothing has been created yet, so nothing needs shutting down.
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    ' only activate this command if the current document is engine supported
                    If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                        ' A document whose language fails IsActiveDocumentLanguageSupported is
                        ' refused here with the same message.
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    oCmts = New AxCsCommentsNet2K5.CCommentsClass

                    ' Init is called before the Try, so Shutdown runs only if Init returned.
                    oCmts.Init(g_dteMain, _
                               g_addinMain, _
                               g_oAppSettings_HKCU, _
                               g_oAppSettings_HKLM, _
                               g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
                    ' This Try starts before the document and code element lookup. An exception
                    ' from ActiveDocument, the TextDocument cast or CEFP therefore still reaches
                    ' the Finally and shuts the instance down.
                    Try



                    inp = ""

                    Dim EnvDTE_Doc As EnvDTE.Document = g_dteMain.ActiveDocument
                    ' Object("TextDocument") returns the document's text model. CType throws if
                    ' that object is not a TextDocument, and the inner Catch then reports it after
                    ' Shutdown.
                    Dim EnvDTE_TxtDoc As EnvDTE.TextDocument = CType(EnvDTE_Doc.Object("TextDocument"), EnvDTE.TextDocument)
                    Dim oEditPt As EnvDTE.EditPoint = EnvDTE_TxtDoc.StartPoint.CreateEditPoint

                    ' The argument is passed the same way as to IsActiveDocumentLanguageSupported
                    ' above. The returned value, not that argument, drives the branch below.
                    lan = Globals.Utils.GetActiveDocumentLanguageType _
                    (g_dteMain, ELanguageType.eltVBasic)
                    ' CEFP gets the document (the TextDocument's Parent), Nothing and depthFields.
                    ' Its result is either Nothing or the code element whose Kind selects the
                    ' header.
                    Dim code_elem_CEFP As EnvDTE.CodeElement = _
                    oSupp.CEFP(EnvDTE_TxtDoc.Parent, _
                               Nothing, _
                               CEFP_MaxDepth.depthFields)
                    ' For example, in a VB document where CEFP returns an element of Kind
                    ' vsCMElementModule, SC_CMT_MODULE_HEADER is inserted. In a C# document the
                    ' same Kind matches no Case, so nothing is inserted.
                    If (lan = ELanguageType.eltVBasic) Then
                        ' A Nothing result inserts nothing and shows no message; the Finally still
                        ' calls Shutdown.
                        If (Not code_elem_CEFP Is Nothing) Then
                            ' Kinds other than class, interface and module, such as
                            ' vsCMElementFunction, fall through the Select without inserting
                            ' anything.
                            Select Case code_elem_CEFP.Kind
                                Case EnvDTE.vsCMElement.vsCMElementClass
                                    ' Class header
                                    oCmts.InsertComment(ECmt_type.SC_CMT_CLASS_HEADER)
                                Case EnvDTE.vsCMElement.vsCMElementInterface
                                    ' Interface header
                                    oCmts.InsertComment(ECmt_type.SC_CMT_INTERFACE_HEADER)
                                ' Module headers exist only on this VB branch.
                                Case EnvDTE.vsCMElement.vsCMElementModule
                                    ' Module header
                                    oCmts.InsertComment(ECmt_type.SC_CMT_MODULE_HEADER)
                            End Select
                        End If
                    ElseIf (lan = ELanguageType.eltCSharp) Then
                        ' The C# branch has no module case. Otherwise it maps class and interface
                        ' to the same comment types as the VB branch.
                        If (Not code_elem_CEFP Is Nothing) Then
                            Select Case code_elem_CEFP.Kind
                                Case EnvDTE.vsCMElement.vsCMElementClass
                                    ' Class header
                                    oCmts.InsertComment(ECmt_type.SC_CMT_CLASS_HEADER)
                                ' An interface in a C# document gets the same
                                ' SC_CMT_INTERFACE_HEADER as an interface in a VB document.
                                Case EnvDTE.vsCMElement.vsCMElementInterface
                                    ' Interface header
                                    oCmts.InsertComment(ECmt_type.SC_CMT_INTERFACE_HEADER)
                            End Select
                        End If
                    End If

                    Finally
                        ' Reached also when no header was inserted or inserting failed, so the
                        ' CCommentsClass instance is always shut down.
                        oCmts.Shutdown()
                    End Try
                    ' Cleared only after a normal finish. On an exception the variable goes out of
                    ' scope once Shutdown has run.
                    oCmts = Nothing

                Catch ex As Exception

                    Globals.Utils.ExceptionMessage("Exception while inserting type header comment.", ex)

                End Try

            Catch axe As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: " & _
                 "SyvoRix.CodeSMART2008_2K5.Connector." & _
                 "AppCommandbars.CbrCommentingTools.InsertTypeHeader", ex)

            End Try

        End Sub


        ''' <summary>
        ''' Inserts a Member Header comment
        ''' </summary> 
        ''' <remarks>
        ''' Created: 09/22/2008
        ''' </remarks>
        Private Sub InsertMemberHeader()

            Dim oCmts As AxCsCommentsNet2K5.CComments

            Try
                Try
                    ' make sure that a project is open
                    If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Return

                    ' make sure that an open code window is the active window (fix 072205fc)
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    ' only activate this command if the current document is engine supported
                    If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    ' Built only after the three guard checks pass, as in the other insertion
                    ' handlers.
                    oCmts = New AxCsCommentsNet2K5.CCommentsClass

                    oCmts.Init(g_dteMain, _
                               g_addinMain, _
                               g_oAppSettings_HKCU, _
                               g_oAppSettings_HKLM, _
                               g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

                    ' The member header call gets the same Try/Finally as the document header, so
                    ' Shutdown follows even a failing InsertComment.
                    Try
                        oCmts.InsertComment(ECmt_type.SC_CMT_MEMBER_HEADER)
                    Finally
                        oCmts.Shutdown()
                    End Try
                    oCmts = Nothing

                Catch ex As Exception

                    ' Reports and swallows any exception from this method's body, so HandleCommand
                    ' still returns True for this command.
                    Globals.Utils.ExceptionMessage("Exception while inserting member header comment.", ex)

                End Try

            Catch axe As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: " & _
                 "SyvoRix.CodeSMART2008_2K5.Connector." & _
                 "AppCommandbars.CbrCommentingTools.InsertMemberHeader", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Adds a inline Added by ... at ... comment
        ''' </summary>  
        ''' <remarks>
        ''' Created: 09/22/2008
        ''' Revisions:
        ''' </remarks>
        Private Sub EmbraceCommentAddedBy()

            Dim oCmts As AxCsCommentsNet2K5.CComments

            Try
                Try
                    ' make sure that a project is open
                    If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Return

                    ' make sure that an open code window is the active window (fix 072205fc)
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    ' only activate this command if the current document is engine supported
                    If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If


                    oCmts = New AxCsCommentsNet2K5.CCommentsClass

                    oCmts.Init(g_dteMain, _
                               g_addinMain, _
                               g_oAppSettings_HKCU, _
                               g_oAppSettings_HKLM, _
                               g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

                    Try
                        ' SC_CMT_EMBRACE_ADDED_BY is the only difference from the Modified by and
                        ' Removed by handlers, which repeat this sequence with their own comment
                        ' type and message.
                        oCmts.InsertComment(ECmt_type.SC_CMT_EMBRACE_ADDED_BY)
                    Finally
                        oCmts.Shutdown()
                    End Try
                    oCmts = Nothing

                Catch ex As Exception

                    Globals.Utils.ExceptionMessage("Exception while inserting 'added by' embrace comment.", ex)

                End Try


            Catch axe As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: " & _
                 "SyvoRix.CodeSMART2008_2K5.Connector." & _
                 "AppCommandbars.CbrCommentingTools.EmbraceCommentAddedBy", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Adds a inline modified by ... at ... comment
        ''' </summary>
        ''' <remarks>
        ''' Created: 09/22/2008
        ''' Revisions:
        ''' </remarks>
        Private Sub EmbraceCommentModifiedBy()

            Dim oCmts As AxCsCommentsNet2K5.CComments

            Try
                Try
                    ' make sure that a project is open
                    If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Return

                    ' make sure that an open code window is the active window (fix 072205fc)
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    ' only activate this command if the current document is engine supported
                    If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If
                    oCmts = New AxCsCommentsNet2K5.CCommentsClass

                    oCmts.Init(g_dteMain, _
                               g_addinMain, _
                               g_oAppSettings_HKCU, _
                               g_oAppSettings_HKLM, _
                               g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

                    Try
                        ' Keep this value paired with the InsertEmbraceCommentModifiedby case in
                        ' HandleCommand, which is the only route into this method.
                        oCmts.InsertComment(ECmt_type.SC_CMT_EMBRACE_MODIFIED_BY)
                    Finally
                        oCmts.Shutdown()
                    End Try
                    oCmts = Nothing

                Catch ex As Exception

                    Globals.Utils.ExceptionMessage("Exception while inserting 'modified by' embrace comment.", ex)

                End Try


            Catch axe As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: " & _
                 "SyvoRix.CodeSMART2008_2K5.Connector." & _
                 "AppCommandbars.CbrCommentingTools.EmbraceCommentModifiedBy", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Adds a inline removed by ... at ... comment
        ''' </summary> 
        ''' <remarks>
        ''' Created: 09/22/2008
        ''' Revisions:
        ''' </remarks>
        Private Sub EmbraceCommentRemovedBy()

            Dim oCmts As AxCsCommentsNet2K5.CComments

            Try
                Try
                    ' make sure that a project is open
                    If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Return

                    ' make sure that an open code window is the active window (fix 072205fc)
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    ' only activate this command if the current document is engine supported
                    If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    oCmts = New AxCsCommentsNet2K5.CCommentsClass

                    oCmts.Init(g_dteMain, _
                               g_addinMain, _
                               g_oAppSettings_HKCU, _
                               g_oAppSettings_HKLM, _
                               g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

                    Try
                        ' Passes SC_CMT_EMBRACE_REMOVED_BY. The rest of this method matches the
                        ' other embrace handlers line for line.
                        oCmts.InsertComment(ECmt_type.SC_CMT_EMBRACE_REMOVED_BY)
                    Finally
                        oCmts.Shutdown()
                    End Try
                    oCmts = Nothing

                Catch ex As Exception

                    Globals.Utils.ExceptionMessage("Exception while inserting 'removed by' embrace comment.", ex)

                End Try


            Catch axe As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: " & _
                 "SyvoRix.CodeSMART2008_2K5.Connector." & _
                 "AppCommandbars.CbrCommentingTools.EmbraceCommentRemovedBy", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Adds a inline embrace custom comment
        ''' </summary>      
        ''' <remarks>
        ''' Created: 09/22/2008
        ''' Revisions:
        ''' </remarks>
        Private Sub EmbraceCommentCustom()

            Dim oCmts As AxCsCommentsNet2K5.CComments

            Try
                Try
                    ' make sure that a project is open
                    If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Return

                    ' make sure that an open code window is the active window (fix 072205fc)
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    ' only activate this command if the current document is engine supported
                    If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    oCmts = New AxCsCommentsNet2K5.CCommentsClass

                    oCmts.Init(g_dteMain, _
                               g_addinMain, _
                               g_oAppSettings_HKCU, _
                               g_oAppSettings_HKLM, _
                               g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

                    Try
                        ' Takes no comment type, because the custom embrace insertion has its own
                        ' CCommentsClass method. It is still bracketed by Init and Shutdown like
                        ' the typed insertions.
                        oCmts.InsertEmbraceCustomComment()
                    Finally
                        oCmts.Shutdown()
                    End Try
                    oCmts = Nothing

                Catch ex As Exception

                    Globals.Utils.ExceptionMessage("Exception while inserting custom embrace comment.", ex)

                End Try


            Catch axe As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: " & _
                 "SyvoRix.CodeSMART2008_2K5.Connector." & _
                 "AppCommandbars.CbrCommentingTools.EmbraceCommentCustom", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Adds a inline inline comment
        ''' </summary>
        ''' <remarks>
        ''' Created: 09/22/2008
        ''' Revisions:
        ''' </remarks>
        Private Sub CommentInline()

            Dim oCmts As AxCsCommentsNet2K5.CComments

            Try
                Try
                    ' make sure that a project is open
                    If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Return

                    ' make sure that an open code window is the active window (fix 072205fc)
                    If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If

                    ' only activate this command if the current document is engine supported
                    If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Return
                    End If


                    oCmts = New AxCsCommentsNet2K5.CCommentsClass

                    oCmts.Init(g_dteMain, _
                               g_addinMain, _
                               g_oAppSettings_HKCU, _
                               g_oAppSettings_HKLM, _
                               g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

                    Try
                        ' InsertRightComment is the call behind the Add an Inline Comment command.
                        ' It takes no argument and, like the others, is followed by Shutdown even
                        ' if it fails.
                        oCmts.InsertRightComment()
                    Finally
                        oCmts.Shutdown()
                    End Try
                    oCmts = Nothing

                Catch ex As Exception

                    Globals.Utils.ExceptionMessage("Exception while inserting inline comment.", ex)

                End Try


            Catch axe As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: " & _
                 "SyvoRix.CodeSMART2008_2K5.Connector." & _
                 "AppCommandbars.CbrCommentingTools.CommentInline", ex)

            End Try

        End Sub


        ''' <summary>
        ''' Adds the comment block around the selected text
        ''' </summary>        
        ''' <remarks>
        ''' Created: 08/07/2008
        ''' Revisions:
        ''' </remarks>
        Private Sub CommentBlock()

            ' Here the guard checks sit only inside the outer Try, while the inner Try covers just
            ' the modifiable check and the Edit command, so the two groups fail in different ways.
            Try

                ' make sure that a project is open
                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Return

                ' make sure that an open code window is the active window (fix 072205fc)
                If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Return
                End If

                ' only activate this command if the current document is engine supported
                If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Return
                End If

                Try

                    ' Checks the active document with InsureDocumentIsModifiable before editing. A
                    ' False result shows STANDARD_SCC_MESSAGE in an exclamation box and leaves the
                    ' text unchanged.
                    If Not IdeSupport.InsureDocumentIsModifiable _
                    (g_dteMain, _
                     g_dteMain.ActiveDocument) Then
                        MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, _
                                MsgBoxStyle.Exclamation, "CodeSMART")
                        Return
                    End If

                    ' Runs the IDE's own Edit.CommentSelection, so the comment syntax comes from
                    ' the editor for the document's language, not from CCommentsClass or the
                    ' comment templates.
                    g_dteMain.ExecuteCommand("Edit.CommentSelection")

                Catch
                    ' Any failure of the modifiable check or the Edit command lands here and is
                    ' dropped without a message, SyvoRixException included, so HandleCommand still
                    ' returns True.
                    Return
                End Try

            Catch axe As SyvoRixException
                ' The guard checks sit outside the inner Try, so a SyvoRixException they raise is
                ' rethrown here. Other exceptions from them are reported through the generic
                ' handler.
                Throw
            Catch ex As Exception

                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: " & _
                                         "SyvoRix.CodeSMART2008_2K5.Connector." & _
                                         "AppCommandbars.CbrCommentingTools.CommentBlock", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Removes the comment block around the selected text
        ''' </summary>        
        ''' <remarks>
        ''' Created: 08/07/2008
        ''' Revisions:
        ''' </remarks>
        Private Sub UnCommentBlock()

            ' Same structure as CommentBlock: guards in the outer Try, and a silent inner Try
            ' around the modifiable check and the Edit command.
            Try

                ' make sure that a project is open
                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Return

                ' make sure that an open code window is the active window (fix 072205fc)
                If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Return
                End If

                ' only activate this command if the current document is engine supported
                If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Return
                End If


                Try
                    ' A document that cannot be made modifiable gets the same STANDARD_SCC_MESSAGE
                    ' as in CommentBlock, and no uncommenting happens.
                    If Not IdeSupport.InsureDocumentIsModifiable _
                    (g_dteMain, _
                     g_dteMain.ActiveDocument) Then
                        MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, _
                                MsgBoxStyle.Exclamation, "CodeSMART")
                        Return
                    End If

                    ' Edit.UncommentSelection is likewise the IDE's own command, applied to the
                    ' current selection of the active document.
                    g_dteMain.ExecuteCommand("Edit.UncommentSelection")

                Catch
                    ' As in CommentBlock, every exception from the two calls above is swallowed
                    ' here without a message.
                    Return
                End Try


            Catch axe As SyvoRixException
                Throw
            Catch ex As Exception

                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: " & _
                                         "SyvoRix.CodeSMART2008_2K5.Connector." & _
                                         "AppCommandbars.CbrCommentingTools.UnCommentBlock", ex)
            End Try

        End Sub

        ''' <summary>
        ''' Runs the comment templates manager
        ''' </summary>        
        ''' <remarks>
        ''' Created: 09/23/2008
        ''' Revisions:
        ''' </remarks>
        Private Sub CustomizeCommentTemplatesBlock()

            Dim oCmts As AxCsCommentsNet2K5.CComments

            ' No project, window or language check is made, so this command works even with no
            ' document open.
            Try
                ' The status text is set before Init, so it is already showing while the
                ' CCommentsClass instance is created and initialised.
                g_dteMain.StatusBar.Text = "Loading the Standard Comment Templates Manager..."

                oCmts = New AxCsCommentsNet2K5.CCommentsClass

                ' Init gets the same seven arguments as in the insertion handlers and must run
                ' before CustomizeTemplates.
                oCmts.Init(g_dteMain, _
                           g_addinMain, _
                           g_oAppSettings_HKCU, _
                           g_oAppSettings_HKLM, _
                           g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

                oCmts.CustomizeTemplates()

                ' Shutdown is on the normal path with no Finally, so it runs only when Init and
                ' CustomizeTemplates both return without throwing.
                oCmts.Shutdown()
                oCmts = Nothing

            Catch axe As SyvoRixException
                ' There is no inner Catch here, so a SyvoRixException from Init or
                ' CustomizeTemplates does leave this method, unlike in the insert handlers.
                Throw
            Catch ex As Exception

                ' Any exception other than SyvoRixException from the status bar, Init,
                ' CustomizeTemplates or Shutdown is reported here, and the method then returns
                ' normally.
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: " & _
                 "SyvoRix.CodeSMART2008_2K5.Connector." & _
                 "AppCommandbars.CbrCommentingTools.CustomizeCommentTemplatesBlock", ex)

            End Try

        End Sub

    End Class

End Namespace
