Imports EnvDTE
Imports EnvDTE80

''' <summary>
''' One instance holds the IDE, add-in, settings and database objects given to the constructor and
''' reuses them across calls; per-run helpers (output pane, project item helper, parameter parser,
''' open documents list, status bar) are created at the start of InsertInScope or RemoveFromScope
''' and released in their Finally blocks, so the private walkers below only work while one of those
''' two methods is running.
''' </summary>
Public Class BulkProcessor

#Region "Properties..."

#Region "Private Data Members..."
Dim m_dteMain As EnvDTE80.DTE2
Dim m_AddinMain As EnvDTE.AddIn
Dim m_AppSettings_HKCU As DraraRen.CAppSettings
Dim m_AppSettings_HKLM As DraraRen.CAppSettings
Dim m_DbServer As SyvoRix.CodeSMART10.Globals.DbServer
''' <summary>
''' Cleared before each project item is processed and set by whichever function gets a block
''' inserted or removed; when still True after the item's members are walked, the whole file is
''' smart-formatted and, if it was opened in the background, kept in the list of changed documents.
''' </summary>
Dim m_bDocumentModified As Boolean
Dim m_bUpdateStatus As Boolean
''' <summary>
''' Passed as the parent lookup flag to every GetScheme call; it is True only for single-member and
''' single-class insertion, and set False for document, project, solution folder and solution
''' scopes.
''' </summary>
Dim m_bShouldLookUpForParentHandler As Boolean

''' <summary>
''' Requested scheme built in Insert from the dialog's result (name, header and footer); it is
''' passed as the requested scheme only for member and class scope, while wider scopes use each
''' handler's default scheme instead.
''' </summary>
Dim m_HScheme As HandlerScheme

''' <summary>
''' Dialog result holding the chosen scope, scheme name, header and footer; a Scope of -1 means no
''' run, which the constructor sets as the starting value and the entry points test before
''' dispatching.
''' </summary>
Dim m_tcbRet As AxCsEHNet10.TCBulkRet
''' <summary>
''' Try..catch settings read from the current-user registry store; reread at the start of every
''' InsertInScope so changes made in the dialog apply, and its bInsertCSComments value decides
''' whether marker comments are written.
''' </summary>
Dim m_Settings As TryCatchSettings

''' <summary>
''' Collects project items that were opened without a visible window and then changed, so they stay
''' open and are listed to the user at the end of a project or solution run instead of being closed.
''' </summary>
Dim m_OpenDocs As DraraRen.COpenDocuments
''' <summary>
''' Expands the placeholders in scheme header and footer text for a given function; created and
''' initialised in InsertInScope, so TCCode_ParseAndEventuallyEncloseWithinMarkers depends on that
''' set-up having run.
''' </summary>
Dim m_oParamParser As DraraRen.CParamParser
''' <summary>
''' Progress bar shared by all walkers: each scope first shows "Estimating...", then reinitialises
''' it with the estimated member count, and every processed function or accessor calls
''' IncrementOnly(1).
''' </summary>
Dim m_oStatus As DraraRen.CEnvStatusBar
''' <summary>
''' True only while RemoveBeforeInsertion is running; during that window,
''' Remove_FromCodeEl_FromCodeFunc deletes a function's block only if the handler's settings are
''' valid for it, and the insert routines read it to decide whether to remove an earlier block
''' themselves.
''' </summary>
Dim m_CheckIfFunctionSettingsAreOK As Boolean

''' <summary>
''' Used only to build the short display names of project items shown in the status bar and the
''' output pane.
''' </summary>
Dim m_oSupp As DraraRen.CSuppGlobal = New DraraRen.CSuppGlobal
''' <summary>
''' Set by Insert_InProjectItem or Remove_FromProjectItem when a stop request is seen; every
''' recursive walker checks it on entry and after each child so the whole walk unwinds at once.
''' </summary>
Dim m_bOperationStopped As Boolean

#End Region

    ''' <summary>
    ''' VB comment markers that bracket an inserted header and footer; LookForHeaderAndFooter needs
    ''' all four, matched case-sensitively and in this order, so a block written without markers is
    ''' not found later.
    ''' </summary>
    Const S_VB_EHH_BEGIN As String = "'<EhHeader>"
    Const S_VB_EHH_END As String = "'</EhHeader>"
    Const S_VB_EHF_BEGIN As String = "'<EhFooter>"
    Const S_VB_EHF_END As String = "'</EhFooter>"

    ''' <summary>
    ''' C# versions of the same four markers, chosen by the code element's language in both
    ''' insertion and lookup.
    ''' </summary>
    Const S_CS_EHH_BEGIN As String = "//<EhHeader>"
    Const S_CS_EHH_END As String = "//</EhHeader>"
    Const S_CS_EHF_BEGIN As String = "//<EhFooter>"
    Const S_CS_EHF_END As String = "//</EhFooter>"

#End Region

    ''' <summary>
    ''' Stores the shared IDE, add-in, settings and database objects for later use; it does no IDE
    ''' work itself, apart from loading the try..catch settings and resetting the stored dialog
    ''' result.
    ''' </summary>
    Sub New(ByVal DteObject As EnvDTE80.DTE2, _
            ByVal AddinObject As EnvDTE.AddIn, _
            ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, _
            ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, _
            ByVal DbServerObject As SyvoRix.CodeSMART10.Globals.DbServer)

        m_dteMain = DteObject
        m_AddinMain = AddinObject
        m_AppSettings_HKCU = AppSettingsObject_HKCU
        m_AppSettings_HKLM = AppSettingsObject_HKLM
        m_DbServer = DbServerObject

        ' Loads settings now so that RemoveFromScope, which does not reread them, still has values
        ' when called without a previous insertion.
        m_Settings.GetFromRegistry(m_AppSettings_HKCU)
        ' Starts with no scope chosen; InsertInScope treats -1 as matching none of its cases, so
        ' only the per-run set-up and clean-up happen.
        m_tcbRet.Scope = -1
        m_tcbRet.Footer = ""
        m_tcbRet.Header = ""

        m_bShouldLookUpForParentHandler = False

        m_CheckIfFunctionSettingsAreOK = False
    End Sub

#Region "Insert Unattended..."

    ''' <summary>
    ''' Runs insertion without the dialog: the scope comes from the kind of code element at the
    ''' caret, and m_HScheme keeps whatever values it already holds, so the requested scheme is the
    ''' one last filled in by Insert or an empty one.
    ''' </summary>
    Public Sub InsertUnattended()

        Dim deX As EnvDTE.CodeElement = Nothing
        Dim tdX As TextDocument = Nothing

        Dim oSupp As New DraraRen.CSuppGlobal

        Try
            ' A missing active document or one without a text view leaves tdX as Nothing; this,
            ' together with the next Try, picks the -1 or document scope below instead of failing.
            tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
        Catch
        End Try

        Try
            ' tdX.Parent is the Document; when tdX is Nothing this throws inside the Try and deX
            ' stays Nothing.
            deX = oSupp.CEFP(tdX.Parent)
        Catch
        End Try

        ' Mapping used here: class, structure or module gives 5 (class scope), namespace gives 1
        ' (whole document), any other element such as a method gives 0 (member scope). For
        ' example, a caret inside a namespace block but outside any type gives scope 1.
        If Not deX Is Nothing Then
            Select Case deX.Kind
                Case vsCMElement.vsCMElementClass, _
                    vsCMElement.vsCMElementStruct, _
                    vsCMElement.vsCMElementModule
                    m_tcbRet.Scope = 5
                Case vsCMElement.vsCMElementNamespace
                    m_tcbRet.Scope = 1
                Case Else
                    m_tcbRet.Scope = 0
            End Select
        ElseIf Not tdX Is Nothing Then
            ' A text document with no code element under the caret still gets the whole-document
            ' scope.
            m_tcbRet.Scope = 1
        Else
            m_tcbRet.Scope = -1
        End If

        ' Called even for -1; InsertInScope then only creates and releases its helpers because no
        ' Case matches.
        InsertInScope(m_tcbRet.Scope)

    End Sub

    ''' <summary>
    ''' Same scope detection as InsertUnattended, but dispatch is skipped for -1, so no output pane
    ''' or project item helper is created when nothing can be removed.
    ''' </summary>
    Public Sub RemoveUnattended()

        Dim deX As EnvDTE.CodeElement = Nothing
        Dim tdX As TextDocument = Nothing

        Dim oSupp As New DraraRen.CSuppGlobal

        Try
            tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
        Catch
        End Try

        Try
            deX = oSupp.CEFP(tdX.Parent)
        Catch
        End Try

        If Not deX Is Nothing Then
            Select Case deX.Kind
                Case vsCMElement.vsCMElementClass, _
                    vsCMElement.vsCMElementStruct, _
                    vsCMElement.vsCMElementModule
                    m_tcbRet.Scope = 5
                Case vsCMElement.vsCMElementNamespace
                    m_tcbRet.Scope = 1
                Case Else
                    m_tcbRet.Scope = 0
            End Select
        ElseIf Not tdX Is Nothing Then
            m_tcbRet.Scope = 1
        Else
            m_tcbRet.Scope = -1
        End If

        ' Only a recognised scope reaches RemoveFromScope, which creates its helpers before
        ' checking the scope.
        If m_tcbRet.Scope <> -1 Then
            RemoveFromScope(m_tcbRet.Scope)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Interactive insertion: works out a suggested scheme for the element at the caret, shows the
    ''' bulk inserter dialog with that scheme name, and if the user confirms copies the chosen
    ''' scheme into m_HScheme and runs InsertInScope with the chosen scope.
    ''' </summary>
    Public Sub Insert()

        ' tcEh is a copy of try..catch dialog
        Dim tcEh As AxCsEHNet10.CEH

        'knowing the kind of element where the user has placed the cursor, the user wants to
        'insert error handling at method or at class level
        Dim deX As EnvDTE.CodeElement

        'the object that inserts/removes try catch blocks and looks for them (finds them, updates and deletes them)
        Dim tcHandler As TryCatchHandler = Nothing

        ' the scheme for displaying in the try..catch insertion dialog
        Dim tcScheme As New HandlerScheme

        Dim os As DraraRen.CEnvStatusBar = New DraraRen.CEnvStatusBar
        os.Init(m_dteMain)
        os.SetText("Loading the Insert 'Try...Catch' Member Block(s) subsystem...")

        Dim oDTESupport As DraraRen.CDTESupport = New DraraRen.CDTESupport
        ' The code element is looked up only when the active document is VB, C# or C++; otherwise
        ' deX stays unset and the dialog opens with no specific scheme.
        If _
         oDTESupport.DocumentLanguage( _
          m_dteMain.ActiveDocument, _
          DraraRen.EDocLanguage.dlVBOrCsharpOrCpp, _
          ) _
         .Length > 0 Then

            Dim oSupp As DraraRen.CSuppGlobal = New DraraRen.CSuppGlobal
            deX = oSupp.CEFP(m_dteMain.ActiveDocument)
        End If

        ' get current code element
        If deX Is Nothing Then
            tcScheme.SetNotSpecifiedData()
        Else
            ' check if the code element is not an enum or delegate
            If deX.Kind = vsCMElement.vsCMElementEnum _
            Or deX.Kind = vsCMElement.vsCMElementDelegate Then
                ' Enums and delegates have no body to wrap, so they get the same unspecified
                ' scheme as having no element at all.
                tcScheme.SetNotSpecifiedData()
            Else

                ' initialize TryCatchHandler object
                Try
                    ' The handler needs the active file's code model language; if any link in that
                    ' chain is missing the constructor call throws, the handler stays Nothing and
                    ' the whole command ends without showing the dialog.
                    tcHandler = New TryCatchHandler( _
                        m_dteMain, _
                        m_DbServer.gDbTeam, _
                        m_Settings, _
                        m_dteMain.ActiveDocument.ProjectItem.FileCodeModel.Language)
                Catch
                End Try
                If tcHandler Is Nothing Then
                    Exit Sub
                End If

                ' get the try..catch scheme
                tcScheme = tcHandler.GetScheme(deX, Nothing, Nothing, False, False, True)

                ' clean up
                tcHandler = Nothing
            End If
        End If


        ' open Try...Catch Block Inserter dialog with the appropriate scheme
        tcEh = New AxCsEHNet10.CEH

        tcEh.Init(m_dteMain, m_AddinMain, m_AppSettings_HKCU, m_AppSettings_HKLM, m_DbServer.gDbCode, m_DbServer.gDbTeam)
        ' The suggested scheme name preselects an entry in the dialog; the returned structure
        ' replaces m_tcbRet entirely, including the scope.
        m_tcbRet = tcEh.GetBulkInserterData(tcScheme.Name)

        ' clear it up
        tcEh = Nothing

        ' if the user has pressed the "Insert" button, insert the try..catch code block 
        If m_tcbRet.Scope <> -1 Then
            ' Marked valid with the dialog's name, header and footer so GetScheme can use it as
            ' the requested scheme for member and class scopes.
            m_HScheme.IsValid = True
            m_HScheme.HandlerType = HandlerType.AHandler
            m_HScheme.Name = m_tcbRet.Scheme
            m_HScheme.Header = m_tcbRet.Header
            m_HScheme.Footer = m_tcbRet.Footer

            ' Scope codes understood below: 0 member, 5 class, 1 active document, 3 project, 6
            ' solution folder, 4 solution.
            InsertInScope(m_tcbRet.Scope)

        End If

    End Sub

    ''' <summary>
    ''' Central insertion dispatcher. It rebuilds per-run helpers, clears the cached default VB and
    ''' C# schemes, then takes one branch per scope; each branch checks that the file can be edited,
    ''' opens a named undo context, sets up progress, inserts, reformats and closes the context. The
    ''' Finally block always runs, including on the Exit Sub paths inside the Try, closing an undo
    ''' context left open and releasing helpers.
    ''' </summary>
    Private Sub InsertInScope(ByVal scope As Short)

        Dim cdX As EnvDTE.CodeElement
        Dim epX As EnvDTE.EditPoint
        Dim tdX As TextDocument = Nothing
        Dim cdPr As EnvDTE.Project
        Dim undoContext As DraraRen.CUndoContext
        Dim estimateX As SyvoRix.CodeSMART10.Globals.Estimate = New SyvoRix.CodeSMART10.Globals.Estimate
        Dim oTCHandler As TryCatchHandler = Nothing

        ' Reread here so settings changed in the dialog take effect for this run.
        m_Settings.GetFromRegistry(m_AppSettings_HKCU)

        ' initialize the open document object and add to it the modified docs
        m_OpenDocs = New DraraRen.COpenDocuments

        ' initializes parameter parser
        m_oParamParser = New DraraRen.CParamParser
        m_oParamParser.Init(m_dteMain)

        ' initialize error reporting in Output Pane
        m_owPane = New DraraRen.COutputPane
        m_owPane.Init(m_dteMain)

        ' initialise project item handling
        m_oPI = New DraraRen.CProjectItem

        'reset the scheme settings as the project language can change
        GlobalConsts.VBDefaultSchemeRead = False
        ' Clearing the cached default schemes forces them to be read again, because this run may
        ' target projects in a different language than the previous one.
        GlobalConsts.VBDefaultScheme = Nothing
        GlobalConsts.CSDefaultSchemeRead = False
        GlobalConsts.CSDefaultScheme = Nothing

        ' Any exception from a branch is reported through the shared exception message routine
        ' instead of escaping to the IDE command.
        Try
            m_bOperationStopped = False

            ' take different flow according to the scope
            Select Case scope
                ' Member scope: handles only a function or property at the caret; for any other
                ' element no branch of this Case runs and the method ends through Finally with
                ' nothing inserted.
                Case 0 ' element
                    ' first get the current function
                    Try
                        oTCHandler = New TryCatchHandler( _
                            m_dteMain, _
                            m_DbServer.gDbTeam, _
                            m_Settings, _
                            m_dteMain.ActiveDocument.ProjectItem.FileCodeModel.Language)
                    Catch
                    End Try
                    If oTCHandler Is Nothing Then
                        Exit Sub
                    End If
                    ' A new code element lookup is made here rather than reusing the caller's, so
                    ' the element reflects the caret position at run time.
                    cdX = (New DraraRen.CSuppGlobal).CEFP(m_dteMain.ActiveDocument)

                    If Not cdX Is Nothing Then
                        ' Functions and properties are both accepted; a property goes through
                        ' Insert_InCodeEl's property branch, which handles its getter and setter
                        ' separately.
                        If cdX.Kind = vsCMElement.vsCMElementFunction _
                        Or cdX.Kind = vsCMElement.vsCMElementProperty Then
                            ' are we working with a special function?
                            If cdX.Kind = vsCMElement.vsCMElementFunction _
                            AndAlso LocalUtils.SkipThisFunction(cdX) Then
                                ' A plain function that SkipThisFunction rejects is left alone at
                                ' member scope with no message shown.
                                Exit Sub
                            End If

                            ' If the document cannot be made editable (for example under source
                            ' control), the standard message is shown and nothing is changed.
                            If Not SyvoRix.CodeSMART10.Utility.IdeSupport.InsureDocumentIsModifiable _
                                (m_dteMain, m_dteMain.ActiveDocument) Then
                                MsgBox(SyvoRix.CodeSMART10.Globals.Utils.STANDARD_SCC_MESSAGE, _
                                    MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                                    "CodeSMART")
                                Exit Sub
                            End If

                            ' create a new undo context
                            undoContext = New DraraRen.CUndoContext
                            undoContext.Init(m_dteMain)

                            ' create status bar
                            m_oStatus = New DraraRen.CEnvStatusBar
                            m_oStatus.Init(m_dteMain)

                            ' open it
                            undoContext.OpenContext("Insert try..catch member blocks ('" + _
                                cdX.Name + "' member)")

                            ' update scheme
                            m_bShouldLookUpForParentHandler = True

                            ' call method for the current code function
                            RemoveBeforeInsertion(0, Nothing, cdX)
                            ' RemoveBeforeInsertion with scope 0 does nothing, so any earlier
                            ' block in this member is instead removed by the insert routine
                            ' itself; passing True for ShouldSmartFormat also lets the VB routine
                            ' ask the user before overriding settings.
                            Insert_InCodeEl(cdX, oTCHandler, Nothing, m_HScheme, , True)

                            ' move the cursor to the end of the document
                            Try
                                ' After the edit the whole document is smart-formatted; failure to
                                ' get the text document or to format is ignored since the
                                ' insertion is already done.
                                tdX = CType(cdX.ProjectItem.Document.Object("textDocument"), TextDocument)
                                Try
                                    With tdX.Selection
                                        .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset)
                                    End With
                                Catch
                                End Try
                                ' Formatting runs from the start to the end of the document, not
                                ' just the member, so indentation of the new lines matches the
                                ' surrounding code.
                                epX = tdX.StartPoint.CreateEditPoint
                                epX.SmartFormat(tdX.EndPoint)
                            Catch
                            End Try

                            ' clean up...
                            undoContext.CloseContext()
                            undoContext = Nothing

                            ' Returns before the class branch; the Finally block still releases
                            ' the helpers.
                            Exit Sub
                        End If
                    End If

                    ' if we got here the user placed the cursor somewhere else other then inside a method
                Case 5  ' class
                    ' try to get the class element
                    Dim ccX As EnvDTE.CodeType = Nothing


                    Try
                        oTCHandler = New TryCatchHandler( _
                            m_dteMain, _
                            m_DbServer.gDbTeam, _
                            m_Settings, _
                            m_dteMain.ActiveDocument.ProjectItem.FileCodeModel.Language)
                    Catch
                    End Try
                    If oTCHandler Is Nothing Then
                        Exit Sub
                    End If

                    Try
                        tdX = CType(m_dteMain.ActiveDocument.Object(""), TextDocument)
                    Catch
                    End Try
                    If tdX Is Nothing Then
                        Exit Sub
                    End If

                    ' Lookup is limited to class depth so the enclosing type is returned even when
                    ' the caret is inside one of its members.
                    cdX = (New DraraRen.CSuppGlobal).CEFP(m_dteMain.ActiveDocument, , DraraRen.CEFP_MaxDepth.depthClasses)

                    If Not cdX Is Nothing Then
                        Try
                            ' The cast fails for elements that are not types, leaving ccX as
                            ' Nothing so nothing further happens.
                            ccX = CType(cdX, EnvDTE.CodeType)
                        Catch
                        End Try

                        If Not ccX Is Nothing Then
                            If Not SyvoRix.CodeSMART10.Utility.IdeSupport.InsureDocumentIsModifiable _
                                    (m_dteMain, tdX.Parent) Then
                                MsgBox(SyvoRix.CodeSMART10.Globals.Utils.STANDARD_SCC_MESSAGE, _
                                    MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                                    "CodeSMART")
                                Exit Sub
                            End If

                            ' create a new undo context and status bar
                            undoContext = New DraraRen.CUndoContext
                            undoContext.Init(m_dteMain)

                            m_oStatus = New DraraRen.CEnvStatusBar
                            m_oStatus.Init(m_dteMain, , "Estimating...")
                            ' The first Init shows "Estimating..." while EstimateMembers counts
                            ' the class's members; the second resets the bar to that total so each
                            ' processed member advances it by one.
                            m_oStatus.Init(m_dteMain, estimateX.EstimateMembers(CType(ccX, EnvDTE.CodeElement)), "")

                            ' open it
                            undoContext.OpenContext("Insert try..catch member blocks ('" + _
                                ccX.Name + "' class)")

                            ' update scheme
                            m_bShouldLookUpForParentHandler = True
                            ' The class's own scheme is resolved once with parent lookup on and
                            ' the dialog's scheme as requested, then used as the parent scheme for
                            ' every member; the flag is switched off immediately so member-level
                            ' GetScheme calls inside Insert_InCodeEl do not look further up.
                            Dim oTCScheme As HandlerScheme = oTCHandler.GetScheme(ccX, Nothing, m_HScheme, m_bShouldLookUpForParentHandler, False, True)
                            m_bShouldLookUpForParentHandler = False

                            ' call method for current class and related members
                            RemoveBeforeInsertion(5, tdX, ccX)

                            Dim iIndex As Integer
                            With ccX.Members
                                ' Members are walked from last to first, so text added to a later
                                ' member does not move the positions of members still waiting to
                                ' be processed.
                                For iIndex = .Count To 1 Step -1
                                    Insert_InCodeEl(.Item(iIndex), _
                                        oTCHandler, oTCScheme, Nothing, , True)
                                Next iIndex
                            End With

                            ' move the cursor to the end of the document
                            Try
                                epX = tdX.StartPoint.CreateEditPoint
                                Try
                                    With tdX.Selection
                                        .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset)
                                    End With
                                Catch
                                End Try
                                epX.SmartFormat(tdX.EndPoint)
                            Catch
                            End Try

                            ' clean up
                            undoContext.CloseContext()
                            undoContext = Nothing
                            m_oStatus.Clear()

                            Exit Sub
                        End If
                    End If

                ' Whole active document: every top-level code element of the file is processed
                ' through Insert_InProjectItem, which also removes earlier blocks first.
                Case 1
                    ' first we'll try to get the codetextdocument
                    Try
                        tdX = CType(m_dteMain.ActiveDocument.Object(""), TextDocument)
                    Catch
                    End Try
                    If tdX Is Nothing Then
                        Exit Sub
                    End If

                    Try
                        oTCHandler = New TryCatchHandler( _
                            m_dteMain, _
                            m_DbServer.gDbTeam, _
                            m_Settings, _
                            tdX.Parent.ProjectItem.FileCodeModel.Language)
                    Catch
                    End Try
                    If oTCHandler Is Nothing Then
                        Exit Sub
                    End If

                    If Not SyvoRix.CodeSMART10.Utility.IdeSupport.InsureDocumentIsModifiable _
                            (m_dteMain, tdX.Parent) Then
                        MsgBox(SyvoRix.CodeSMART10.Globals.Utils.STANDARD_SCC_MESSAGE, _
                            MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                            "CodeSMART")
                        Exit Sub
                    End If

                    m_oStatus = New DraraRen.CEnvStatusBar
                    m_oStatus.Init(m_dteMain, , "Estimating...")
                    ' Progress total for a document is the estimated member count of its project
                    ' item.
                    m_oStatus.Init(m_dteMain, estimateX.EstimateMembers(tdX.Parent.ProjectItem), "")

                    undoContext = New DraraRen.CUndoContext
                    undoContext.Init(m_dteMain)
                    undoContext.OpenContext("Insert try..catch member blocks (entire document)")

                    'set the flag not to look up for parent 
                    m_bShouldLookUpForParentHandler = False

                    m_bUpdateStatus = True

                    ' NoStatusToPane True suppresses the output pane line, since a single document
                    ' needs no per-file report.
                    Insert_InProjectItem(m_dteMain.ActiveDocument.ProjectItem, oTCHandler, True)

                    m_bUpdateStatus = False

                    Try
                        epX = tdX.StartPoint.CreateEditPoint
                        epX.SmartFormat(tdX.EndPoint)
                    Catch
                    End Try
                    undoContext.CloseContext()
                    undoContext = Nothing

                    m_oStatus.Clear()

                ' Project (3) and solution folder (6) share one branch; only the display name and
                ' how the root project is found differ.
                Case 3, 6
                    Dim sScopeName As String
                    If scope = 6 Then
                        sScopeName = "solution folder"
                    Else
                        sScopeName = "project"
                    End If

                    ' Get the current project item. If this returns successful then we
                    ' can proceed with the current project, otherwise this procedure
                    ' was initiated from the solution and no project is visible.
                    cdPr = Nothing

                    Try
                        If m_dteMain.ActiveDocument Is Nothing Then
                            ' With no active document the first project selected in Solution
                            ' Explorer is used; otherwise the project containing the active file.
                            cdPr = CType(CType(m_dteMain.ActiveSolutionProjects, Array).GetValue(0), EnvDTE.Project)
                        Else
                            tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
                            cdPr = tdX.Parent.ProjectItem.ContainingProject
                        End If

                        ' For scope 6 the project must itself be a solution folder or sit directly
                        ' in one; otherwise cdPr is cleared and nothing runs. cdPr is replaced by
                        ' the folder's own project, so all projects inside it are walked as
                        ' subprojects.
                        If scope = 6 Then
                            Dim oSolutionFolder As EnvDTE80.SolutionFolder = Nothing
                            Try
                                ' For scope 6 the project must itself be a solution folder or sit
                                ' directly in one; otherwise cdPr is cleared and nothing runs.
                                ' cdPr is replaced by the folder, so all its projects are walked.
                                oSolutionFolder = cdPr.Object
                            Catch
                            End Try
                            If oSolutionFolder Is Nothing Then
                                Try
                                    oSolutionFolder = cdPr.ParentProjectItem.ContainingProject.Object
                                Catch
                                End Try
                            End If
                            If oSolutionFolder Is Nothing Then
                                cdPr = Nothing
                            Else
                                cdPr = oSolutionFolder.Parent
                            End If
                        End If
                    Catch
                    End Try

                    ' A project that cannot be resolved skips the whole branch silently, with no
                    ' undo context opened.
                    If Not cdPr Is Nothing Then

                        ' create a new undo context
                        undoContext = New DraraRen.CUndoContext
                        undoContext.Init(m_dteMain)
                        undoContext.OpenContext("Insert try..catch member blocks (entire " & sScopeName & ")")

                        ' write current project name
                        m_owPane.AddTitle("Insert try..catch member blocks in scope: current " & _
                            sScopeName)

                        'define the processor instance
                        Try
                            ' Created without a language; Insert_InProject sets LanguageName per
                            ' VB or C# project before walking its items.
                            oTCHandler = New TryCatchHandler( _
                                    m_dteMain, _
                                    m_DbServer.gDbTeam, _
                                    m_Settings)
                        Catch
                            oTCHandler = Nothing
                        End Try
                        If oTCHandler Is Nothing Then
                            Exit Sub
                        End If

                        ' get the number of code elements for current procedure scope & set up the
                        ' status bar
                        m_oStatus = New DraraRen.CEnvStatusBar
                        m_oStatus.Init(m_dteMain, , "Estimating...")
                        ' Total progress for the project or folder comes from the estimate of all
                        ' its members.
                        m_oStatus.Init(m_dteMain, estimateX.EstimateMembers(cdPr), "")

                        'open a new opendocuments for every project
                        m_OpenDocs = New DraraRen.COpenDocuments()

                        m_bShouldLookUpForParentHandler = False
                        ' call method for current project
                        Insert_InProject(cdPr, oTCHandler)

                        undoContext.CloseContext()
                        m_oStatus.Clear()
                        m_owPane.AddTitle("Done")
                        m_owPane.AddSpace()
                        ' Changed files that were opened in the background are listed only when at
                        ' least one exists.
                        If m_OpenDocs.Count > 0 Then m_OpenDocs.Show("try...catch exception blocks insertion")
                    End If

                Case 4
                    ' solution
                    ' get the file elements for current solution scope & set up the
                    ' status bar
                    Dim iElemCount As Integer = 0
                    m_oStatus = New DraraRen.CEnvStatusBar
                    m_oStatus.Init(m_dteMain, , "Estimating...")

                    Dim oProject As EnvDTE.Project
                    ' Solution progress total is the sum of the estimated members of each
                    ' top-level project.
                    For Each oProject In m_dteMain.Solution.Projects
                        iElemCount += estimateX.EstimateMembers(oProject)
                    Next
                    m_oStatus.Init(m_dteMain, iElemCount)

                    'open a new opendocuments for every project

                    m_OpenDocs = New DraraRen.COpenDocuments()

                    m_bShouldLookUpForParentHandler = False

                    ' create a new undo context
                    undoContext = New DraraRen.CUndoContext
                    undoContext.Init(m_dteMain)
                    undoContext.OpenContext("Insert try..catch member blocks (entire solution)")

                    ' write current solution name
                    m_owPane.AddTitle("Insert try..catch member blocks in scope: entire solution")

                    ' call method for each project in the solution
                    Dim ooProject As EnvDTE.Project
                    ' Each project gets its own handler, and exceptions are swallowed per project,
                    ' so one failing project does not stop the rest; only a stop request ends the
                    ' loop early.
                    For Each ooProject In m_dteMain.Solution.Projects
                        Try
                            oTCHandler = New TryCatchHandler( _
                                m_dteMain, _
                                m_DbServer.gDbTeam, _
                                m_Settings)

                            Insert_InProject(ooProject, oTCHandler)
                            If m_bOperationStopped Then
                                Exit For
                            End If
                        Catch

                        End Try
                    Next

                    undoContext.CloseContext()
                    m_oStatus.Clear()
                    m_owPane.AddTitle("Done")
                    m_owPane.AddSpace()
                    If m_OpenDocs.Count > 0 Then m_OpenDocs.Show("try...catch exception blocks insertion")
            End Select
        Catch ex As Exception
            ' show & log error message               
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception caught in SyvoRix.CodeSMART10.ErrorHandling.BulkProcessor.InsertInScope", ex)
        Finally
            ' Covers exceptions and early exits after OpenContext, so the IDE is never left inside
            ' an open undo context by this method.
            If Not undoContext Is Nothing AndAlso undoContext.IsOpen Then undoContext.CloseContext()
            ' release objects            
            m_oParamParser = Nothing
            m_OpenDocs = Nothing
            m_oPI = Nothing
            If Not m_oStatus Is Nothing Then m_oStatus.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' Clears existing blocks before insertion. Scope 0 does nothing, scope 5 walks the class's
    ''' members, and scope 1 walks the document's project item; during the walk
    ''' m_CheckIfFunctionSettingsAreOK is True, so only blocks in functions whose settings are valid
    ''' are deleted. Errors are swallowed so insertion still goes ahead.
    ''' </summary>
    Private Sub RemoveBeforeInsertion(ByVal scope As Short, ByVal tdX As TextDocument, ByVal ceX As EnvDTE.CodeElement)
        ' try to remove handlers if it is the case..
        Try
            m_oStatus.SetText("Preparing...")
            ' Set before the Select so the Finally below can always reset it, whatever path is
            ' taken.
            m_CheckIfFunctionSettingsAreOK = True

            Select Case scope
                Case 0
                    ' Member scope clears no blocks here; the single-member insert removes the
                    ' earlier block itself.
                    m_CheckIfFunctionSettingsAreOK = False
                    Exit Sub
                Case 5
                    Dim ccX As EnvDTE.CodeClass = Nothing
                    Try
                        ccX = CType(ceX, EnvDTE.CodeClass)
                    Catch
                    End Try
                    If ccX Is Nothing Then
                        Exit Sub
                    End If

                    m_oStatus.SetText("Preparing " & ccX.FullName & "...")
                    Dim iIndex As Integer
                    With ccX.Members
                        ' Removal uses NoStatus True, so this preparing pass does not advance the
                        ' progress bar that the following insertion pass will use.
                        For iIndex = .Count To 1 Step -1
                            Remove_FromCodeEl(.Item(iIndex), True)
                        Next iIndex
                    End With

                Case 1
                    Dim oSupp As New DraraRen.CSuppGlobal
                    m_oStatus.SetText("Preparing " & oSupp.GetStatusName(tdX.Parent.ProjectItem) & "...")
                    m_bUpdateStatus = True
                    ' DisplayStatusBar False makes Remove_FromProjectItem skip progress increments
                    ' and its output pane line.
                    Remove_FromProjectItem(tdX.Parent.ProjectItem, False)
                    m_bUpdateStatus = False

            End Select
        Catch
        Finally
            ' Always reset, so by the time the insertion routines take their snapshot of this flag
            ' it is False again.
            m_CheckIfFunctionSettingsAreOK = False
        End Try
    End Sub

    ''' <summary>
    ''' Interactive removal: shows the bulk remover dialog and, unless it returns scope -1, removes
    ''' blocks at the chosen scope.
    ''' </summary>
    Public Sub Remove()

        ' tcEh is a copy of try..catch dialog
        Dim tcEh As New AxCsEHNet10.CEH

        tcEh.Init(m_dteMain, m_AddinMain, m_AppSettings_HKCU, m_AppSettings_HKLM, m_DbServer.gDbCode, m_DbServer.gDbTeam)
        m_tcbRet = tcEh.GetBulkRemoverData()

        ' clear the earlier created object
        tcEh = Nothing

        ' if the user has pressed the "Remove" button, remove the try..catch code block 
        If m_tcbRet.Scope <> -1 Then
            RemoveFromScope(m_tcbRet.Scope)
        End If

    End Sub

    ''' <summary>
    ''' Central removal dispatcher, following the same scope codes and undo, progress and formatting
    ''' pattern as InsertInScope but without scheme selection or parameter parsing; each function is
    ''' checked for a valid, non-Skip scheme before its marker-bracketed block is deleted.
    ''' </summary>
    Private Sub RemoveFromScope(ByVal scope As Short)

        Dim cdX As EnvDTE.CodeElement
        Dim epX As EnvDTE.EditPoint
        Dim tdX As TextDocument = Nothing
        Dim cdPr As EnvDTE.Project
        Dim undoContext As DraraRen.CUndoContext
        Dim estimateX As SyvoRix.CodeSMART10.Globals.Estimate = New SyvoRix.CodeSMART10.Globals.Estimate


        ' initialise project item handling
        m_oPI = New DraraRen.CProjectItem

        ' initialize error reporting in Output Pane
        m_owPane = New DraraRen.COutputPane
        m_owPane.Init(m_dteMain)

        Try
            m_bOperationStopped = False

            ' take different flow according to the scope
            Select Case scope
                ' Member scope: removes blocks from the function or property at the caret; any
                ' other element falls out of the Select with nothing done.
                Case 0 ' element
                    ' first get the current function
                    cdX = (New DraraRen.CSuppGlobal).CEFP(m_dteMain.ActiveDocument)

                    If Not cdX Is Nothing Then
                        If cdX.Kind = vsCMElement.vsCMElementFunction _
                        Or cdX.Kind = vsCMElement.vsCMElementProperty Then

                            If Not SyvoRix.CodeSMART10.Utility.IdeSupport.InsureDocumentIsModifiable _
                                    (m_dteMain, m_dteMain.ActiveDocument) Then
                                MsgBox(SyvoRix.CodeSMART10.Globals.Utils.STANDARD_SCC_MESSAGE, _
                                    MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                                    "CodeSMART")
                                Exit Sub
                            End If

                            ' create a new undo context
                            undoContext = New DraraRen.CUndoContext
                            undoContext.Init(m_dteMain)

                            ' create status bar
                            m_oStatus = New DraraRen.CEnvStatusBar
                            m_oStatus.Init(m_dteMain)

                            ' open it up
                            undoContext.OpenContext("Remove try..catch blocks ('" + _
                                cdX.Name + "' member)")

                            ' call method for the current code function
                            Remove_FromCodeEl(cdX, False)


                            ' move the cursor to the end of the document
                            Try
                                ' Only the member's own span is formatted here, from its start
                                ' point to its end point.
                                epX = SyvoRix.CodeSMART10.Globals.Utils.GetStartPoint(cdX)
                                Try
                                    With epX.Parent.Selection
                                        .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset)
                                    End With
                                Catch
                                End Try
                                ' The selection is collapsed first, before the formatting call
                                ' that follows.
                                epX.SmartFormat(cdX.EndPoint)
                            Catch
                            End Try

                            ' clean up...
                            undoContext.CloseContext()
                            undoContext = Nothing

                            Exit Sub
                        End If
                    End If

                    ' if we got here the user placed the cursor somewhere else other then inside a method
                Case 5  ' class
                    ' try to get the class element
                    Dim ccX As EnvDTE.CodeType = Nothing

                    Try
                        tdX = CType(m_dteMain.ActiveDocument.Object(""), TextDocument)
                    Catch
                    End Try
                    If tdX Is Nothing Then
                        Exit Sub
                    End If

                    cdX = (New DraraRen.CSuppGlobal).CEFP(m_dteMain.ActiveDocument, , DraraRen.CEFP_MaxDepth.depthClasses)
                    If cdX Is Nothing Then
                        Exit Sub
                    End If

                    Try
                        ccX = CType(cdX, EnvDTE.CodeType)
                    Catch
                    End Try
                    If ccX Is Nothing Then
                        Exit Sub
                    End If

                    If Not SyvoRix.CodeSMART10.Utility.IdeSupport.InsureDocumentIsModifiable _
                            (m_dteMain, tdX.Parent) Then
                        MsgBox(SyvoRix.CodeSMART10.Globals.Utils.STANDARD_SCC_MESSAGE, _
                            MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                            "CodeSMART")
                        Exit Sub
                    End If

                    ' create a new undo context
                    undoContext = New DraraRen.CUndoContext
                    undoContext.Init(m_dteMain)

                    ' create status bar
                    m_oStatus = New DraraRen.CEnvStatusBar
                    m_oStatus.Init(m_dteMain, , "Estimating...")
                    m_oStatus.Init(m_dteMain, estimateX.EstimateMembers(CType(ccX, EnvDTE.CodeElement)), "")

                    ' open it up
                    undoContext.OpenContext("Remove try..catch blocks ('" + _
                        ccX.Name + "' class)")

                    ' call method for current class and related members
                    Dim iIndex As Integer
                    With ccX.Members
                        ' Reverse order again, so deleting text in a later member leaves earlier
                        ' members' positions unchanged.
                        For iIndex = .Count To 1 Step -1
                            Remove_FromCodeEl(.Item(iIndex), False)
                        Next iIndex
                    End With

                    ' move the cursor to the end of the document
                    Try
                        epX = SyvoRix.CodeSMART10.Globals.Utils.GetStartPoint(ccX)
                        Try
                            With epX.Parent.Selection
                                .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset)
                            End With
                        Catch
                        End Try
                        ' Formatting covers the class from its start point to its end point
                        ' including attributes.
                        epX.SmartFormat(ccX.GetEndPoint(vsCMPart.vsCMPartWholeWithAttributes))
                    Catch
                    End Try

                    ' clean up
                    undoContext.CloseContext()
                    undoContext = Nothing
                    m_oStatus.Clear()

                    Exit Sub

                Case 1

                    ' first we'll try to get the codetextdocument
                    Try
                        tdX = CType(m_dteMain.ActiveDocument.Object(""), TextDocument)
                    Catch
                    End Try
                    If tdX Is Nothing Then
                        Exit Sub
                    End If

                    If Not SyvoRix.CodeSMART10.Utility.IdeSupport.InsureDocumentIsModifiable _
                            (m_dteMain, tdX.Parent) Then
                        MsgBox(SyvoRix.CodeSMART10.Globals.Utils.STANDARD_SCC_MESSAGE, _
                            MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                            "CodeSMART")
                        Exit Sub
                    End If

                    m_oStatus = New DraraRen.CEnvStatusBar
                    m_oStatus.Init(m_dteMain, , "Estimating...")
                    m_oStatus.Init(m_dteMain, estimateX.EstimateMembers(tdX.Parent.ProjectItem), "")

                    ' create a new undo context
                    undoContext = New DraraRen.CUndoContext
                    undoContext.Init(m_dteMain)

                    ' open it up
                    undoContext.OpenContext("Remove try..catch member blocks (entire document)")
                    m_bUpdateStatus = True

                    ' Default arguments keep progress increments and the output pane line turned
                    ' on for this direct removal.
                    Remove_FromProjectItem(tdX.Parent.ProjectItem)

                    m_bUpdateStatus = False

                    Try
                        epX = tdX.StartPoint.CreateEditPoint
                        epX.SmartFormat(tdX.EndPoint)
                    Catch
                    End Try
                    undoContext.CloseContext()
                    undoContext = Nothing

                    m_oStatus.Clear()

                    ' clean up...
                    Exit Sub

                Case 3, 6

                    Dim sScopeName As String
                    If scope = 6 Then
                        sScopeName = "solution folder"
                    Else
                        sScopeName = "project"
                    End If

                    ' Get the current project item. If this returns successful then we
                    ' can proceed with the current project, otherwise this procedure
                    ' was initiated from the solution and no project is visible.
                    cdPr = Nothing

                    Try
                        If m_dteMain.ActiveDocument Is Nothing Then
                            ' Same project and solution folder resolution as in InsertInScope,
                            ' including replacing cdPr with the folder's own project for scope 6.
                            cdPr = CType(CType(m_dteMain.ActiveSolutionProjects, Array).GetValue(0), EnvDTE.Project)
                        Else
                            tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
                            cdPr = tdX.Parent.ProjectItem.ContainingProject
                        End If

                        If scope = 6 Then
                            Dim oSolutionFolder As EnvDTE80.SolutionFolder = Nothing
                            Try
                                oSolutionFolder = cdPr.Object
                            Catch
                            End Try
                            If oSolutionFolder Is Nothing Then
                                Try
                                    oSolutionFolder = cdPr.ParentProjectItem.ContainingProject.Object
                                Catch
                                End Try
                            End If
                            If oSolutionFolder Is Nothing Then
                                cdPr = Nothing
                            Else
                                cdPr = oSolutionFolder.Parent
                            End If
                        End If
                    Catch
                    End Try

                    If Not cdPr Is Nothing Then

                        ' create a new undo context
                        undoContext = New DraraRen.CUndoContext
                        undoContext.Init(m_dteMain)
                        undoContext.OpenContext("Remove try..catch member blocks (entire " & sScopeName & ")")

                        ' write current project name
                        m_owPane.AddTitle("Remove try..catch member blocks from scope: current " & _
                            sScopeName)

                        ' get the file elements for current procedure scope & set up the
                        ' status bar
                        m_oStatus = New DraraRen.CEnvStatusBar
                        m_oStatus.Init(m_dteMain, , "Estimating...")
                        m_oStatus.Init(m_dteMain, estimateX.EstimateMembers(cdPr), "")

                        'initialise the opendocuments object to show only the modified methods
                        m_OpenDocs = New DraraRen.COpenDocuments

                        ' call method for current project
                        Remove_FromProject(cdPr)

                        undoContext.CloseContext()
                        m_oStatus.Clear()
                        m_owPane.AddTitle("Done")
                        m_owPane.AddSpace()
                        If m_OpenDocs.Count > 0 Then m_OpenDocs.Show("try...catch exception blocks removal")
                    End If

                Case 4
                    ' solution

                    Dim oProject As EnvDTE.Project = Nothing

                    ' current project
                    Try
                        If m_dteMain.ActiveDocument Is Nothing Then
                            oProject = CType(CType(m_dteMain.ActiveSolutionProjects, Array).GetValue(0), EnvDTE.Project)
                        Else
                            tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
                            oProject = tdX.Parent.ProjectItem.ContainingProject
                        End If
                    Catch
                    End Try

                    ' get the file elements for current solution scope & set up the
                    ' status bar
                    Dim iElemCount As Integer = 0
                    m_oStatus = New DraraRen.CEnvStatusBar
                    m_oStatus.Init(m_dteMain, , "Estimating...")

                    ' Progress total is summed over all top-level projects before any removal
                    ' starts.
                    For Each oProject In m_dteMain.Solution.Projects
                        iElemCount += estimateX.EstimateMembers(oProject)
                    Next
                    m_oStatus.Init(m_dteMain, iElemCount)

                    'initialise the opendocuments object to show only the modified methods
                    m_OpenDocs = New DraraRen.COpenDocuments

                    ' create a new undo context
                    undoContext = New DraraRen.CUndoContext
                    undoContext.Init(m_dteMain)
                    undoContext.OpenContext("Remove try..catch member blocks (entire solution)")

                    ' write current solution name
                    m_owPane.AddTitle("Remove try..catch member blocks from scope: entire solution")

                    ' call method for each project in the solution

                    For Each oProject In m_dteMain.Solution.Projects

                        ' Unlike insertion, exceptions from one project are not caught per project
                        ' here; one reaches the outer Catch and ends the run.
                        Remove_FromProject(oProject)
                        If m_bOperationStopped Then
                            Exit For
                        End If
                    Next

                    undoContext.CloseContext()
                    m_oStatus.Clear()
                    m_owPane.AddTitle("Done")
                    m_owPane.AddSpace()
                    If m_OpenDocs.Count > 0 Then m_OpenDocs.Show("try...catch exception blocks removal")
            End Select

        Catch ex As Exception
            ' show & log error message
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception caught in SyvoRix.CodeSMART10.ErrorHandling.BulkProcessor.RemoveFromScope", ex)

            ' release objects           
        Finally
            ' Same clean-up guarantee as in InsertInScope; the parameter parser is not touched
            ' because this method never creates it.
            If Not undoContext Is Nothing AndAlso undoContext.IsOpen Then undoContext.CloseContext()
            m_OpenDocs = Nothing
            m_oPI = Nothing
            If Not m_oStatus Is Nothing Then m_oStatus.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' Entry to one project's items. Two project kinds identified by their Kind string are walked
    ''' directly without a language check; any other project is walked only when its code model
    ''' reports VB or C#, and the handler's LanguageName is set to that language first.
    ''' </summary>
    Private Sub Insert_InProject(ByVal prjX As EnvDTE.Project, ByRef oTCHandler As TryCatchHandler)
        If m_bOperationStopped Then Exit Sub
        If prjX Is Nothing Then Exit Sub
        ' if we got a C# or VB project continue to find the item being working on

        ' for web projects factoryless then GUID is read in Kind as string
        If prjX.Kind.Equals("{66A26720-8FB5-11D2-AA7E-00C04F688DDE}") Then
            ' Exceptions from the item walk are swallowed so the caller moves on to the next
            ' project.
            Try
                Insert_InProject_InProjectItems(prjX.ProjectItems, oTCHandler)

            Catch
            End Try
            Exit Sub
        End If
        ' for web projects with the WS factory loaded then GUID is read in Kind as string
        If prjX.Kind.Equals("{E24C65DC-7377-472b-9ABA-BC803B73C61A}") Then
            Try
                Insert_InProject_InProjectItems(prjX.ProjectItems, oTCHandler)

            Catch
            End Try
            Exit Sub
        End If

        Dim sLanguageName As String = ""
        ' if the Website project was loaded the CodeModel is not avail 
        Try
            ' A project without a code model leaves the language empty, which fails both
            ' comparisons and skips the project.
            sLanguageName = prjX.CodeModel.Language
        Catch
        End Try

        If sLanguageName.Equals(EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp) Or sLanguageName.Equals(EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB) Then
            Try
                ' The handler is passed ByRef and shared with the caller, so the language set here
                ' stays on it for later projects until overwritten.
                oTCHandler.LanguageName = sLanguageName
                Insert_InProject_InProjectItems(prjX.ProjectItems, oTCHandler)
            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Walks one ProjectItems collection in order from 1 to Count: nested projects recurse through
    ''' Insert_InProject, ordinary items have their children processed before the item itself, and
    ''' items that the project item helper marks as excepted are skipped with their children.
    ''' </summary>
    Private Sub Insert_InProject_InProjectItems(ByVal piXs As EnvDTE.ProjectItems, ByVal oTCHandler As TryCatchHandler)
        ' first, is there a provision to update?
        If m_bOperationStopped Then Exit Sub
        If piXs Is Nothing Then Exit Sub

        Dim iIndex As Integer
        ' The count is read once before the loop; the loop relies on the collection's size not
        ' changing while items are processed.
        Dim iNumItems As Integer = piXs.Count
        For iIndex = 1 To iNumItems
            Dim piSubItem As EnvDTE.ProjectItem
            Try
                piSubItem = piXs.Item(iIndex)
            Catch
                piSubItem = Nothing
            End Try

            ' is it a special "excepted item"?
            If Not m_oPI.IsExceptedProjectItem(piSubItem, m_AppSettings_HKCU) Then


                ' first, check if the project item is a subproject
                Dim prjX As EnvDTE.Project

                ' Reading SubProject throws for some item kinds; those are treated as ordinary
                ' items.
                Try
                    prjX = piSubItem.SubProject
                Catch
                    prjX = Nothing
                End Try

                ' Subproject items recurse into the full project logic, including its language
                ' check.
                If Not prjX Is Nothing Then
                    Insert_InProject(prjX, oTCHandler)
                    If m_bOperationStopped Then Exit Sub
                Else
                    ' not a sub project

                    ' check if the containing collection is that passed from calling procedure
                    If piSubItem.Collection Is piXs Then
                        ' check for project items under the current item
                        Dim piSubSubItems As EnvDTE.ProjectItems = Nothing
                        ' Items whose Collection is not the collection being walked are passed
                        ' over, so each item is handled only from the collection that owns it.
                        piSubSubItems = piSubItem.ProjectItems
                        If Not piSubSubItems Is Nothing Then
                            If piSubSubItems.Count > 0 Then
                                Insert_InProject_InProjectItems(piSubSubItems, oTCHandler)
                                If m_bOperationStopped Then Exit Sub
                            End If
                        End If

                        ' the given project item itself
                        Insert_InProjectItem(piSubItem, oTCHandler)
                        ' Checked after every item so a stop request during one file ends the walk
                        ' before the next.
                        If m_bOperationStopped Then Exit Sub
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Processes one file: polls the global stop request, reads the code model, opens the file
    ''' without showing it if needed, clears earlier blocks, inserts into every top-level element in
    ''' reverse order, formats when something changed, and closes a window it opened itself without
    ''' saving, unless the changed file is kept for the user in m_OpenDocs.
    ''' </summary>
    Private Sub Insert_InProjectItem(ByVal piX As EnvDTE.ProjectItem, ByVal oTCHandler As TryCatchHandler, Optional ByVal NoStatusToPane As Boolean = False)
        ' The stop request is polled once per file, so a stop takes effect at file boundaries, not
        ' within a file.
        If SyvoRix.CodeSMART10.Globals.Utils.IsOperationStopRequested() Then
            m_bOperationStopped = True
            Exit Sub
        End If

        Dim sProjItemName As String = ""
        Dim cdElColl As EnvDTE.CodeElements = Nothing

        Dim iNumElements As Integer
        ' and a flag to see if have to close it
        Dim bDocOpenedBySTS As Boolean
        Dim oWindow As EnvDTE.Window = Nothing
        Dim iIndex As Integer

        Try
            Try
                Try
                    ' The current code model wrapper is released before being read again; any
                    ' failure in the next lines leaves iNumElements at 0.
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(piX.FileCodeModel)
                Catch
                End Try

                cdElColl = piX.FileCodeModel.CodeElements
                iNumElements = cdElColl.Count
            Catch
            End Try
            ' Files with no code model or no top-level elements, such as non-code files, are
            ' skipped before any window is opened.
            If iNumElements = 0 Then
                Exit Sub
            End If

            sProjItemName = m_oSupp.GetStatusName(piX)

            Dim tdX As TextDocument = Nothing
            bDocOpenedBySTS = False

            ' if already open, get its text document
            If piX.IsOpen(EnvDTE.Constants.vsViewKindCode) Then
                Try
                    tdX = CType(piX.Document.Object(""), TextDocument)
                Catch
                End Try
            Else ' The document is not open. Open the project item as a text file.
                Try
                    ' bDocOpenedBySTS is True only when this method opened the window, and it
                    ' decides whether the Finally block closes it.
                    oWindow = piX.Open(EnvDTE.Constants.vsViewKindCode)
                    tdX = CType(piX.Document.Object(""), TextDocument)
                    bDocOpenedBySTS = Not (oWindow Is Nothing)
                Catch
                End Try
            End If

            If Not tdX Is Nothing Then
                ' A file that cannot be made editable shows the message and returns; the Finally
                ' still closes a window opened here.
                If Not SyvoRix.CodeSMART10.Utility.IdeSupport.InsureDocumentIsModifiable _
                    (m_dteMain, tdX.Parent) Then
                    MsgBox(SyvoRix.CodeSMART10.Globals.Utils.STANDARD_SCC_MESSAGE, _
                        MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                        "CodeSMART")
                    Exit Sub
                End If

                ' Reset per file so formatting and the changed-documents list reflect only this
                ' file.
                m_bDocumentModified = False

                ' move the cursor to the top of the document, to allow the navigation methods
                ' to work properly
                Try
                    With tdX.Selection
                        .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset)
                    End With
                Catch
                End Try
                ' Existing blocks are cleared first, with settings checked, so reinsertion does
                ' not give a function a second block.
                RemoveBeforeInsertion(1, tdX, Nothing)

                ' cycle through all elements in the file (only top level ones)
                Dim tcScheme As HandlerScheme = oTCHandler.GetDefaultScheme
                ' Top-level elements are walked from last to first using the file's default scheme
                ' as the parent scheme; for example a file with a namespace then a class processes
                ' the class first.
                For iIndex = iNumElements To 1 Step -1
                    Insert_InCodeEl(cdElColl.Item(iIndex), oTCHandler, tcScheme, Nothing)
                Next iIndex

                ' if the document has been modified, then "pretty" format the file
                If m_bDocumentModified Then
                    ' Formatting the whole file once here replaces per-function formatting, which
                    ' the walk leaves off by default.
                    tdX.StartPoint.CreateEditPoint.SmartFormat(tdX.EndPoint)
                    Try
                        With tdX.Selection
                            .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset)
                        End With
                    Catch
                    End Try
                    If m_bDocumentModified Then
                        ' A background-opened window holding changes is left open and recorded;
                        ' clearing the flag stops the Finally from closing it, so the changes are
                        ' not lost.
                        If bDocOpenedBySTS AndAlso Not oWindow.Visible Then
                            ' add the document to the list of altered documents
                            m_OpenDocs.Add(tdX.Parent.ProjectItem)
                            bDocOpenedBySTS = False
                        End If
                    End If
                End If

                ' Scope 1 passes True here so single-document runs write no pane line.
                If Not NoStatusToPane Then
                    m_owPane.AddLine("Inserted try..catch member blocks in: " & sProjItemName, True)
                End If


            End If
        Catch
        Finally
            ' close the document if was opened by STS
            If bDocOpenedBySTS Then
                ' Errors while closing are ignored so the walk can continue with the next file.
                Try
                    oWindow.Close(vsSaveChanges.vsSaveChangesNo)
                Catch
                End Try
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Recursive dispatcher by element kind: namespaces pass their schemes straight through,
    ''' classes, modules and structures resolve their own scheme and pass it as the parent for their
    ''' members, functions go to the language-specific inserter, and properties resolve a scheme
    ''' then handle setter and getter separately. Elements of any other kind or language are
    ''' ignored.
    ''' </summary>
    Private Sub Insert_InCodeEl(ByVal ceX As EnvDTE.CodeElement, ByVal oTCHandler As TryCatchHandler, ByVal ParentHandlerScheme As HandlerScheme, ByVal RequestedHandlerScheme As HandlerScheme, Optional ByVal ShouldSmartFormat As Boolean = False, Optional ByVal ChangeSchemeIfNeeded As Boolean = False)

        Dim cfX As EnvDTE.CodeFunction
        Dim cpX As EnvDTE.CodeProperty
        Dim cdElColl As EnvDTE.CodeElements
        Dim iIndex As Integer

        ' The progress bar advances once per function and once per existing accessor, even when
        ' the function is skipped, matching the member counts used as the progress total.
        Select Case ceX.Kind
            Case vsCMElement.vsCMElementFunction

                cfX = CType(ceX, EnvDTE.CodeFunction)

                ' is that function a special function which will use the parent class schema?
                Select Case ceX.Language

                    Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB

                        If Not LocalUtils.SkipThisFunction(cfX) Then

                            Insert_InCodeEl_InCodeFuncVB( _
                                cfX, _
                                oTCHandler, _
                                ParentHandlerScheme, _
                                RequestedHandlerScheme, _
                                ShouldSmartFormat, _
                                ChangeSchemeIfNeeded)

                        End If
                        m_oStatus.IncrementOnly(1)

                    Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp
                        If Not LocalUtils.SkipThisFunction(cfX) Then
                            Insert_InCodeEl_InCodeFuncCS( _
                                cfX, _
                                oTCHandler, _
                                ParentHandlerScheme, _
                                RequestedHandlerScheme, _
                                ShouldSmartFormat, _
                                ChangeSchemeIfNeeded, _
                                False)
                        End If
                        m_oStatus.IncrementOnly(1)

                End Select

            Case vsCMElement.vsCMElementNamespace

                ' call method recursively
                cdElColl = CType(ceX, EnvDTE.CodeNamespace).Members
                ' Namespace members are walked in reverse so edits in later members do not shift
                ' earlier ones.
                For iIndex = cdElColl.Count To 1 Step -1
                    Insert_InCodeEl(cdElColl.Item(iIndex), oTCHandler, ParentHandlerScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                Next iIndex

            Case vsCMElement.vsCMElementClass, _
                    vsCMElement.vsCMElementModule

                ' call method recursively, with the class scheme as parent scheme
                Dim oClassScheme As HandlerScheme = oTCHandler.GetScheme(ceX, ParentHandlerScheme, RequestedHandlerScheme, m_bShouldLookUpForParentHandler, False, True)
                ' The type's resolved scheme replaces the incoming parent scheme for its members,
                ' so nested types can each resolve their own.
                cdElColl = CType(ceX, EnvDTE.CodeClass).Members
                For iIndex = cdElColl.Count To 1 Step -1
                    Insert_InCodeEl(cdElColl.Item(iIndex), oTCHandler, oClassScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                Next iIndex

            Case vsCMElement.vsCMElementStruct

                ' call method recursively, with the structure scheme as parent scheme
                Dim oStructScheme As HandlerScheme = oTCHandler.GetScheme(ceX, ParentHandlerScheme, RequestedHandlerScheme, m_bShouldLookUpForParentHandler, False, True)
                cdElColl = CType(ceX, EnvDTE.CodeStruct).Members
                For iIndex = cdElColl.Count To 1 Step -1
                    Insert_InCodeEl(cdElColl.Item(iIndex), oTCHandler, oStructScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                Next iIndex

            Case vsCMElement.vsCMElementProperty
                Dim cfSetter As EnvDTE.CodeFunction = Nothing
                Dim cfGetter As EnvDTE.CodeFunction = Nothing
                ' Resolved once for the property, then used as the parent scheme for both
                ' accessors.
                Dim oScheme As HandlerScheme = oTCHandler.GetScheme(ceX, ParentHandlerScheme, RequestedHandlerScheme, m_bShouldLookUpForParentHandler, False, True)

                cpX = CType(ceX, EnvDTE.CodeProperty)

                ' repeat handling if the element is function, property
                Select Case ceX.Language

                    Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB
                        Try
                            ' Setter and Getter throw when the accessor is absent; the Try leaves
                            ' the variable Nothing and that accessor is skipped.
                            cfSetter = cpX.Setter
                        Catch
                        End Try

                        Try
                            cfGetter = cpX.Getter
                        Catch
                        End Try

                        If Not cfSetter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cfSetter) Then
                                Insert_InCodeEl_InCodeFuncVB( _
                                    cfSetter, _
                                    oTCHandler, _
                                    oScheme, _
                                    RequestedHandlerScheme, _
                                ShouldSmartFormat, _
                                ChangeSchemeIfNeeded)
                            End If
                        End If

                        ' Progress advances for each accessor that exists, whether or not it was
                        ' skipped.
                        If Not cfSetter Is Nothing Then
                            m_oStatus.IncrementOnly(1)
                        End If

                        If Not cfGetter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cfGetter) Then
                                Insert_InCodeEl_InCodeFuncVB( _
                                    cfGetter, _
                                    oTCHandler, _
                                    oScheme, _
                                    RequestedHandlerScheme, _
                                ShouldSmartFormat, _
                                ChangeSchemeIfNeeded)
                            End If
                        End If

                        If Not cfGetter Is Nothing Then
                            m_oStatus.IncrementOnly(1)
                        End If

                    Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp
                        Try
                            cfSetter = cpX.Setter
                        Catch
                        End Try

                        Try
                            cfGetter = cpX.Getter
                        Catch
                        End Try

                        If Not cfSetter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cfSetter) Then
                                Insert_InCodeEl_InCodeFuncCS( _
                                cfSetter, _
                                oTCHandler, _
                                oScheme, _
                                RequestedHandlerScheme, _
                                ShouldSmartFormat, _
                                ChangeSchemeIfNeeded, _
                                False)
                            End If
                        End If

                        If Not cfSetter Is Nothing Then
                            m_oStatus.IncrementOnly(1)
                        End If

                        If Not cfGetter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cfGetter) Then
                                Insert_InCodeEl_InCodeFuncCS( _
                                cfGetter, _
                                oTCHandler, _
                                oScheme, _
                                RequestedHandlerScheme, _
                                ShouldSmartFormat, _
                                ChangeSchemeIfNeeded, _
                                False)
                            End If
                        End If

                        If Not cfGetter Is Nothing Then
                            m_oStatus.IncrementOnly(1)
                        End If

                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Inserts into one VB function. It checks settings, optionally asking the user, resolves the
    ''' scheme, builds header and footer text, removes an earlier marked block, works out where the
    ''' body starts and ends (after a leading MyBase.New or Me.New call, or inside a single Get or
    ''' Set accessor), then inserts the footer at its line start followed by the header at its line
    ''' start. Invalid or "Skip" schemes end at BailVB with no change.
    ''' </summary>
    Private Sub Insert_InCodeEl_InCodeFuncVB( _
            ByVal cfX As EnvDTE.CodeFunction, _
            ByVal oTCHandler As TryCatchHandler, _
            ByVal ParentHandlerScheme As HandlerScheme, _
            ByVal RequestedHandlerScheme As HandlerScheme, _
            Optional ByVal ShouldSmartFormat As Boolean = False, _
            Optional ByVal ChangeSchemeIfNeeded As Boolean = False)

        Dim sHeader As String = ""
        Dim sFooter As String = ""

        If cfX Is Nothing Then
            Exit Sub
        End If

        'show it in the status bar
        If Not m_oStatus Is Nothing Then
            m_oStatus.SetText("Inserting in: " & cfX.FullName)
        End If

        ' True means the handler's settings allow a block in this function; False normally skips
        ' it.
        Dim bForceInsertionInFunction As Boolean = oTCHandler.AreSettingsValid(cfX)

        Dim bIgnoredSettings As Boolean = False
        If bForceInsertionInFunction = False Then
            ' The user is asked only when ShouldSmartFormat is True, which only member and class
            ' scope pass; project-wide walks skip such functions silently.
            If ShouldSmartFormat AndAlso _
                MsgBox("According to the current Try..Catch blocks insertion settings, this member should not have a Try..Catch block inserted." & _
                    System.Environment.NewLine & System.Environment.NewLine & _
                    "Should CodeSMART ignore these settings and try to insert a Try..Catch block?", _
                    MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation) = MsgBoxResult.Yes Then
                bIgnoredSettings = True
            Else
                Exit Sub
            End If
        End If

        Dim tcScheme As HandlerScheme

        ' Snapshot of the shared flag taken before any edit; see the removal decision below.
        Dim bCheckIfFunctionSettingsAreOK As Boolean = m_CheckIfFunctionSettingsAreOK
        tcScheme = oTCHandler.GetScheme( _
                cfX, ParentHandlerScheme, RequestedHandlerScheme, _
                m_bShouldLookUpForParentHandler, bIgnoredSettings, True)

        If Not tcScheme.IsValid Then GoTo BailVB
        ' A scheme named "Skip" marks members that should stay without a block.
        If tcScheme.Name.Equals("Skip") Then GoTo BailVB

        ' build try..catch code to be inserted
        sHeader = TCCode_ParseAndEventuallyEncloseWithinMarkers( _
                tcScheme.Header, cfX, _
                S_VB_EHH_BEGIN, S_VB_EHH_END)
        sFooter = TCCode_ParseAndEventuallyEncloseWithinMarkers( _
                tcScheme.Footer, cfX, _
                S_VB_EHF_BEGIN, S_VB_EHF_END)

        ' remove existing header & footer if necessary
        ' (not when the existing blocks have already been cleaned up before insertion)
        If Not bCheckIfFunctionSettingsAreOK Then
            ' Deleting an earlier marked block first keeps a function from ending up with two
            ' nested blocks.
            Insert_InCodeEl_RemovePreviousHeaderAndFooter(cfX)
        End If

        Dim epFuncStart As EnvDTE.EditPoint
        Dim epStart As EnvDTE.EditPoint
        Dim epEnd As EnvDTE.EditPoint
        Dim epStart2 As EnvDTE.EditPoint

        ' set up the initial points
        epFuncStart = SyvoRix.CodeSMART10.Globals.Utils.GetStartPoint(cfX)
        epStart = epFuncStart.CreateEditPoint

        ' find our starting point by finding the first block of code
        Dim cliX As SyvoRix.CodeSMART10.Globals.Utils.LineInfo
        ' The returned line info gives the first executable line, and the call may move epStart to
        ' it.
        cliX = LocalUtils.GetFirstVbCodeLine(cfX, epStart)

        ' if the first executable code line is MyBase.New, start from the next one...
        If cliX.PureCodeLine.StartsWith("MyBase.New(") OrElse _
            cliX.PureCodeLine.StartsWith("Me.New(") Then

            ' first find the next actual executable command
            epStart.LineDown(1)
            ' In a VB constructor a MyBase.New or Me.New call must stay the first statement, so
            ' the header goes on the next valid line and the chaining call stays outside the Try.
            SyvoRix.CodeSMART10.Globals.Utils.InsureItIsValidLine(epStart)

            ' insert the footer at the end of the body
            epEnd = cfX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint

        Else

            ' to handle property definitions
            Dim CurrentLineContent As String
            Dim psSearch As String
            Dim nCurentLine As Integer

            ' For accessors the body start is checked to see whether its first line is the Get or
            ' Set line itself.
            epStart = cfX.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            nCurentLine = epStart.Line
            ' GetLines(n, n+1) returns just line n; tabs are removed and case ignored, so "
            ' Get" becomes "get" and "Set(ByVal value As Integer)" becomes a string starting with
            ' "set(".
            CurrentLineContent = epStart.GetLines(
                                nCurentLine,
                                nCurentLine + 1).Replace(vbTab, "").ToLower.Trim
            ' For a Get accessor the header goes on the line after Get and the footer before the
            ' End Get line found by scanning down.
            If CurrentLineContent.Equals("get") Then
                epStart.MoveToLineAndOffset(nCurentLine + 1, 1)
                nCurentLine = epStart.Line
                epEnd = epStart.CreateEditPoint
                psSearch = epEnd.GetLines(
                                    nCurentLine,
                                    nCurentLine + 1).ToLower.Trim

                While Not psSearch.ToLower.Trim.StartsWith("end get")
                    If psSearch.ToLower.StartsWith("end property") Then
                        ' If End Property is reached before End Get, the footer point falls back
                        ' to the header point.
                        epEnd = epStart
                        Exit While
                    End If

                    epEnd.LineDown(1)
                    nCurentLine = epEnd.Line
                    epEnd.MoveToLineAndOffset(nCurentLine, 1)
                    psSearch = epEnd.GetLines(nCurentLine, nCurentLine + 1).ToLower
                End While
            ElseIf CurrentLineContent.StartsWith("set(") Then
                epStart.MoveToLineAndOffset(nCurentLine + 1, 1)
                nCurentLine = epStart.Line
                epEnd = epStart.CreateEditPoint
                psSearch = epEnd.GetLines(
                                    nCurentLine,
                                    nCurentLine + 1).ToLower.Trim

                While Not psSearch.ToLower.Trim.StartsWith("end set")
                    If psSearch.ToLower.StartsWith("end property") Then
                        epEnd = epStart
                        Exit While
                    End If

                    epEnd.LineDown(1)
                    nCurentLine = epEnd.Line
                    epEnd.MoveToLineAndOffset(nCurentLine, 1)
                    psSearch = epEnd.GetLines(nCurentLine, nCurentLine + 1).ToLower
                End While
            Else
                ' For ordinary functions the footer goes at the end of the code model's body part.
                epEnd = cfX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            End If
        End If

        ' insert footer first (as that's the way it's found)
        With epEnd
            ' Footer is inserted first so the header insertion, which lies above, cannot move the
            ' footer position before it is used.
            .StartOfLine()
            .Insert(sFooter)
            If Not m_bDocumentModified Then
                m_bDocumentModified = True
            End If

            ' Marks the end of the inserted footer as the end of the formatting range.
            epStart2 = .CreateEditPoint
        End With

        ' next place the header
        With epStart
            .StartOfLine()
            .Insert(sHeader)
            ' format the function code
            If ShouldSmartFormat Then
                Try
                    With .Parent.Selection
                        .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset)
                    End With
                Catch
                End Try
                ' Formatting spans from the function's start point to the end of the inserted
                ' footer.
                epFuncStart.SmartFormat(epStart2)
            End If
        End With

BailVB:
    End Sub

    ''' <summary>
    ''' Inserts into one C# function: settings and scheme checks as for VB but with no prompt, an
    ''' earlier marked block removed, then the footer inserted at the closing brace point and the
    ''' header at the opening brace point found by CsFunctionPoints. Any exception abandons this
    ''' function only.
    ''' </summary>
    Private Sub Insert_InCodeEl_InCodeFuncCS( _
            ByVal cfX As EnvDTE.CodeFunction, _
            ByVal oTCHandler As TryCatchHandler, _
            ByVal ParentHandlerScheme As HandlerScheme, _
            ByVal RequestedHandlerScheme As HandlerScheme, _
            Optional ByVal ShouldSmartFormat As Boolean = False, _
            Optional ByVal OnlyIfEventHandler As Boolean = False, _
            Optional ByVal ChangeSchemeIfNeeded As Boolean = False)

        Dim sHeader As String = ""
        Dim sFooter As String = ""


        Dim epOpenBrace As EnvDTE.EditPoint
        Dim epCloseBrace As EnvDTE.EditPoint = Nothing

        ' Snapshot of the shared flag, used the same way as in the VB routine.
        Dim bCheckIfFunctionSettingsAreOK As Boolean = m_CheckIfFunctionSettingsAreOK

        If Not cfX Is Nothing Then

            'show it in the status bar
            If Not m_oStatus Is Nothing Then
                m_oStatus.SetText("Inserting in: " & cfX.FullName)
            End If
            ' Exceptions anywhere below are swallowed so one unreadable function does not stop a
            ' file or project walk.
            Try
                ' insert code can't be applied to the current function/method (wrong settings)
                If Not oTCHandler.AreSettingsValid(cfX) Then Exit Sub

                ' build try..catch code to be inserted
                Dim tcScheme As HandlerScheme = oTCHandler.GetScheme(cfX, ParentHandlerScheme, RequestedHandlerScheme, _
                    m_bShouldLookUpForParentHandler, False, True)

                ' the scheme has to be defined
                If Not tcScheme.IsValid Then Exit Sub
                ' check for Skip scheme
                If tcScheme.Name.Equals("Skip") Then Exit Sub

                ' Header and footer use the C# marker pair so LookForHeaderAndFooter can find them
                ' again in C# files.
                sHeader = TCCode_ParseAndEventuallyEncloseWithinMarkers(tcScheme.Header, cfX, S_CS_EHH_BEGIN, S_CS_EHH_END)

                sFooter = TCCode_ParseAndEventuallyEncloseWithinMarkers(tcScheme.Footer, cfX, S_CS_EHF_BEGIN, S_CS_EHF_END)

                ' remove existing header & footer if necessary
                ' (not when the existing blocks have already been cleaned up before insertion)
                If Not bCheckIfFunctionSettingsAreOK Then
                    Insert_InCodeEl_RemovePreviousHeaderAndFooter(cfX)
                End If


                Dim epSMCH As EnvDTE.EditPoint
                ' set up the initial points
                epSMCH = SyvoRix.CodeSMART10.Globals.Utils.GetStartPoint(cfX)
                epOpenBrace = epSMCH.CreateEditPoint

                ' Fills epOpenBrace and epCloseBrace for the function's body.
                CsFunctionPoints.GetStartAndEndPoints(cfX, epOpenBrace, epCloseBrace)


                ' insert footer first (as that's the way it's found)
                epCloseBrace.Insert(sFooter)
                If Not m_bDocumentModified Then
                    m_bDocumentModified = True
                End If

                Dim epStart2 As EnvDTE.EditPoint

                epStart2 = epCloseBrace.CreateEditPoint

                ' next place the header
                epOpenBrace.Insert(sHeader)

                ' format the function code
                If ShouldSmartFormat = True Then
                    ' Optional formatting runs from the function's start point to where the footer
                    ' was inserted.
                    epSMCH.SmartFormat(epStart2)
                End If

            Catch
            End Try


        End If

    End Sub

#Region "Local Helper Functions..."

    ''' <summary>
    ''' Expands the scheme text for the function and optionally brackets it with markers. With
    ''' markers on, "Try" becomes the begin marker, a line break, "Try", the end marker and a line
    ''' break. With markers off, "Try" becomes "Try" plus a line break, while text already ending in
    ''' a line break is returned unchanged.
    ''' </summary>
    Private Function TCCode_ParseAndEventuallyEncloseWithinMarkers(ByVal sCodeFromTemplate As String, ByVal cfX As EnvDTE.CodeFunction, ByVal sBeginMarker As String, ByVal sEndMarker As String) As String
        ' Markers are written only when the bInsertCSComments setting is on; without them the
        ' block cannot be found by marker search.
        Dim bWriteMarkers As Boolean = m_Settings.bInsertCSComments
        Dim sRes As String = m_oParamParser.ParseCodeFunction(sCodeFromTemplate, cfX)

        ' IIf evaluates all its arguments, which is harmless here since each argument is a plain
        ' string.
        Return _
        CStr(IIf(bWriteMarkers, sBeginMarker + vbCrLf, "")) + sRes + _
        CStr(IIf(bWriteMarkers, sEndMarker + vbCrLf, CStr(IIf(sRes.EndsWith(vbCrLf), "", vbCrLf))))

    End Function

    ''' <summary>
    ''' Deletes a previously inserted, fully marked block from the function; nothing happens when
    ''' any of the four markers is missing.
    ''' </summary>
    Private Sub Insert_InCodeEl_RemovePreviousHeaderAndFooter(ByVal cfX As EnvDTE.CodeFunction)

        Dim tcbX As TryCatchBlock = LookForHeaderAndFooter(cfX)

        If tcbX.bIsOK Then
            tcbX.epHeaderEnd.StartOfLine()
            tcbX.epHeaderEnd.LineDown(1)
            tcbX.epFooterEnd.StartOfLine()
            tcbX.epFooterEnd.LineDown(1)

            ' The footer is deleted before the header; it lies lower, so removing it leaves the
            ' header's positions unchanged.
            tcbX.epFooterStart.Delete(tcbX.epFooterEnd)
            tcbX.epHeaderStart.Delete(tcbX.epHeaderEnd)

            If cfX.Language = EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp _
                And (cfX.FunctionKind = vsCMFunction.vsCMFunctionPropertyGet _
                    Or cfX.FunctionKind = vsCMFunction.vsCMFunctionPropertySet) Then
                Dim cpParent As EnvDTE.CodeProperty = cfX.Parent
                Dim ceMembers As EnvDTE.CodeElements = cpParent.Parent.Members
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the four markers in order inside the function's line range and returns their edit
    ''' points, with bIsOK True only when all four were found in that range. Any language other than
    ''' VB or C# returns bIsOK False at once.
    ''' </summary>
    Private Function LookForHeaderAndFooter(ByVal cfX As EnvDTE.CodeFunction) As TryCatchBlock

        Dim vsFOption As EnvDTE.vsFindOptions
        Dim stcbX As TryCatchBlock
        ' Starts as not found; every early exit returns this default.
        stcbX.bIsOK = False

        Const sVBEHH_BEGIN As String = S_VB_EHH_BEGIN
        Const sVBEHH_END As String = S_VB_EHH_END
        Const sVBEHF_BEGIN As String = S_VB_EHF_BEGIN
        Const sVBEHF_END As String = S_VB_EHF_END

        Const sCSEHH_BEGIN As String = S_CS_EHH_BEGIN
        Const sCSEHH_END As String = S_CS_EHH_END
        Const sCSEHF_BEGIN As String = S_CS_EHF_BEGIN
        Const sCSEHF_END As String = S_CS_EHF_END

        Dim sHeaderBegin As String = ""
        Dim sHeaderEnd As String = ""
        Dim sFooterBegin As String = ""
        Dim sFooterEnd As String = ""

        Dim nFirstLine As Integer
        Dim nLastLine As Integer
        Dim epTmp As EnvDTE.EditPoint
        Dim epLookup As EnvDTE.EditPoint
        Dim epX As EnvDTE.EditPoint = Nothing

        ' A missing function jumps straight to the not-found result.
        If cfX Is Nothing Then GoTo NothinThere
        ' choose proper variant
        Select Case cfX.Language
            Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB
                sHeaderBegin = sVBEHH_BEGIN
                sHeaderEnd = sVBEHH_END
                sFooterBegin = sVBEHF_BEGIN
                sFooterEnd = sVBEHF_END
            Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp
                sHeaderBegin = sCSEHH_BEGIN
                sHeaderEnd = sCSEHH_END
                sFooterBegin = sCSEHF_BEGIN
                sFooterEnd = sCSEHF_END
            Case Else
                GoTo NothinThere
        End Select

        Dim sCodeLine As String = ""
        ' property accessors: start the lookup on the line after Get / Set
        If cfX.Language = EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB Then
            ' For a VB Get or Set accessor, the search begins on the line after the Get or Set
            ' line, matching where insertion placed the header.
            epTmp = cfX.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            nFirstLine = epTmp.Line
            sCodeLine = epTmp.GetLines(
                                nFirstLine,
                                nFirstLine + 1).Replace(vbTab, "").ToLower.Trim

            ' Same lowercased, tab-free test as the insertion routine, so lookup and insertion
            ' agree on accessor boundaries.
            If sCodeLine.StartsWith("set(") OrElse _
               sCodeLine.Equals("get") Then
                epTmp.MoveToLineAndOffset(nFirstLine + 1, 1)
            Else
                epTmp = SyvoRix.CodeSMART10.Globals.Utils.GetStartPoint(cfX)
            End If
        Else
            epTmp = SyvoRix.CodeSMART10.Globals.Utils.GetStartPoint(cfX)
        End If

        ' Only case matching is set, so marker text must match exactly as written.
        vsFOption = vsFOption Or EnvDTE.vsFindOptions.vsFindOptionsMatchCase

        nFirstLine = epTmp.Line
        ' limit lookup to the function
        epLookup = epTmp.CreateEditPoint
        If cfX.Language = EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB Then
            ' For accessors the last line is found by scanning down to End Get or End Set;
            ' reaching End Property first falls back to the starting line.
            nLastLine = epLookup.Line
            Dim tempEP As EnvDTE.EditPoint = epLookup.CreateEditPoint
            Dim tempString As String = tempEP.GetLines(
                                nLastLine,
                                nLastLine + 1).Replace(vbTab, "").ToLower.Trim

            If sCodeLine.StartsWith("set(") Then
                While Not tempString.ToLower.Trim.StartsWith("end set")
                    If tempString.ToLower.StartsWith("end property") Then
                        nLastLine = epLookup.Line
                        Exit While
                    End If
                    tempEP.LineDown(1)
                    nLastLine = tempEP.Line
                    tempEP.MoveToLineAndOffset(nLastLine, 1)
                    tempString = tempEP.GetLines(nLastLine, nLastLine + 1).ToLower.Trim
                End While
                nLastLine = tempEP.Line
            ElseIf sCodeLine.Equals("get") Then
                While Not tempString.ToLower.Trim.StartsWith("end get")
                    If tempString.ToLower.StartsWith("end property") Then
                        nLastLine = epLookup.Line
                        Exit While
                    End If
                    tempEP.LineDown(1)
                    nLastLine = tempEP.Line
                    tempEP.MoveToLineAndOffset(nLastLine, 1)
                    tempString =
                        tempEP.GetLines(
                                nLastLine,
                                nLastLine + 1).ToLower.Trim
                End While
                nLastLine = tempEP.Line
            Else
                ' Ordinary VB functions use the function end line as the search limit.
                nLastLine = cfX.EndPoint.Line
            End If
        Else
            ' C# functions likewise use the function end line.
            nLastLine = cfX.EndPoint.Line
        End If

        ' if we found header begin...
        If epTmp.FindPattern(sHeaderBegin, CInt(vsFOption), epX) AndAlso (epTmp.Line >= nFirstLine And epX.Line <= nLastLine) Then
            ' After a match FindPattern leaves epTmp at the start of the marker and epX at its
            ' end; the header block starts at the marker itself.
            stcbX.epHeaderStart = epTmp.CreateEditPoint
            ' continue finding header end. look immediatly (the first after the search string)
            epTmp.MoveToPoint(epX)

            ' The search continues from the end of the previous marker, so markers must appear in
            ' the order header begin, header end, footer begin, footer end.
            If epTmp.FindPattern(sHeaderEnd, CInt(vsFOption), epX) AndAlso (epTmp.Line >= nFirstLine And epX.Line <= nLastLine) Then
                ' move to immediatly after the header end...
                epTmp.CharRight(sHeaderEnd.Length)
                ' The header range ends just past the end marker text.
                stcbX.epHeaderEnd = epTmp.CreateEditPoint
                epTmp.MoveToPoint(epX)
                ' now try to find the footer begin
                If epTmp.FindPattern(sFooterBegin, CInt(vsFOption), epX) AndAlso (epTmp.Line >= nFirstLine And epX.Line <= nLastLine) Then
                    stcbX.epFooterStart = epTmp.CreateEditPoint
                    epTmp.MoveToPoint(epX)
                    ' and footer end
                    If epTmp.FindPattern(sFooterEnd, CInt(vsFOption), epX) AndAlso (epTmp.Line >= nFirstLine And epX.Line <= nLastLine) Then
                        ' Moving past the marker length puts the footer end right after its end
                        ' marker.
                        epTmp.CharRight(sFooterEnd.Length)
                        stcbX.epFooterEnd = epTmp
                        ' Set only when all four markers fall inside the function's line range.
                        stcbX.bIsOK = True
                    End If
                End If
            End If
        End If

NothinThere:
        Return stcbX
    End Function

#End Region

    ''' <summary>
    ''' Removal counterpart of Insert_InProject, with the same handling of the two project kinds and
    ''' the VB or C# language check, but no handler is passed down; each function builds its own.
    ''' </summary>
    Private Sub Remove_FromProject(ByVal prjX As EnvDTE.Project)
        ' stop if the operation was cancelled
        If m_bOperationStopped Then Exit Sub
        If prjX Is Nothing Then Exit Sub

        ' for web projects factoryless then GUID is read in Kind as string
        If prjX.Kind.Equals("{66A26720-8FB5-11D2-AA7E-00C04F688DDE}") Then
            Try
                Remove_FromProject_FromProjectItems(prjX.ProjectItems)

            Catch
            End Try
            Exit Sub
        End If
        ' for web projects with the WS factory loaded then GUID is read in Kind as string
        If prjX.Kind.Equals("{E24C65DC-7377-472b-9ABA-BC803B73C61A}") Then
            Try
                Remove_FromProject_FromProjectItems(prjX.ProjectItems)
            Catch
            End Try
            Exit Sub
        End If

        ' if we got a C# or VB project continue to find the item being working on
        Dim sLanguageName As String = ""
        ' if the Website project wasn't loaded then no CodeModel avail 
        Try
            sLanguageName = prjX.CodeModel.Language
        Catch
        End Try

        ' Projects without a VB or C# code model are skipped silently.
        If sLanguageName.Equals(EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp) Or sLanguageName.Equals(EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB) Then
            Try
                Remove_FromProject_FromProjectItems(prjX.ProjectItems)
            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Removal counterpart of Insert_InProject_InProjectItems, with the same subproject recursion,
    ''' owning-collection check, children-before-item order and stop checks.
    ''' </summary>
    Private Sub Remove_FromProject_FromProjectItems(ByVal piXs As EnvDTE.ProjectItems)
        ' stop if the operation was cancelled
        If m_bOperationStopped Then Exit Sub
        If piXs Is Nothing Then Exit Sub

        Dim iIndex As Integer
        Dim iNumItems As Integer = piXs.Count
        For iIndex = 1 To iNumItems
            Dim piSubItem As EnvDTE.ProjectItem

            Try
                piSubItem = piXs.Item(iIndex)
            Catch
                piSubItem = Nothing
            End Try

            ' is it a special "excepted item"?
            If Not m_oPI.IsExceptedProjectItem(piSubItem, m_AppSettings_HKCU) Then

                ' first, check if the project item is a subproject
                Dim prjX As EnvDTE.Project

                Try
                    prjX = piSubItem.SubProject
                Catch
                    prjX = Nothing
                End Try

                If Not prjX Is Nothing Then
                    Remove_FromProject(prjX)
                    If m_bOperationStopped Then Exit Sub
                Else
                    ' not a sub project

                    ' check if the containing collection is that passed from calling procedure
                    If piSubItem.Collection Is piXs Then
                        ' check for project items under the current item

                        Dim piSubSubItems As EnvDTE.ProjectItems = Nothing

                        piSubSubItems = piSubItem.ProjectItems
                        If Not piSubSubItems Is Nothing Then
                            If piSubSubItems.Count > 0 Then
                                Remove_FromProject_FromProjectItems(piSubSubItems)
                                If m_bOperationStopped Then Exit Sub
                            End If
                        End If

                        ' the given project item itself
                        Remove_FromProjectItem(piSubItem)
                        If m_bOperationStopped Then Exit Sub

                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Removes blocks from one file. DisplayStatusBar False (used by RemoveBeforeInsertion) turns
    ''' off progress increments and the pane line; windows opened here are closed without saving
    ''' unless changes were made, in which case the file is kept open and recorded.
    ''' </summary>
    Private Sub Remove_FromProjectItem(ByVal piX As EnvDTE.ProjectItem, Optional ByVal DisplayStatusBar As Boolean = True, Optional ByVal NoStatusToPane As Boolean = False)

        If SyvoRix.CodeSMART10.Globals.Utils.IsOperationStopRequested() Then
            m_bOperationStopped = True
            Exit Sub
        End If

        Dim sProjItemName As String = ""
        Dim cdElColl As EnvDTE.CodeElements = Nothing

        Dim iNumElements As Integer
        Dim bDocOpenedBySTS As Boolean
        Dim iIndex As Integer

        Try
            Try
                Try
                    ' Release and reread of the code model as in Insert_InProjectItem; any failure
                    ' leaves the count at 0 and the file is skipped.
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(piX.FileCodeModel)
                Catch
                End Try

                cdElColl = piX.FileCodeModel.CodeElements
                iNumElements = cdElColl.Count

                Try
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(piX.FileCodeModel.Language)
                Catch
                End Try

            Catch

            End Try

            ' Files without top-level code elements are skipped before any window is opened.
            If iNumElements = 0 Then
                Exit Sub
            End If

            sProjItemName = m_oSupp.GetStatusName(piX)

            Dim oWindow As EnvDTE.Window = Nothing

            Dim tdX As TextDocument = Nothing
            bDocOpenedBySTS = False

            If piX.IsOpen(EnvDTE.Constants.vsViewKindCode) Then
                Try
                    tdX = CType(piX.Document.Object(""), TextDocument)
                Catch
                End Try
            Else
                Try
                    oWindow = piX.Open(EnvDTE.Constants.vsViewKindCode)
                    tdX = CType(piX.Document.Object(""), TextDocument)
                    bDocOpenedBySTS = Not (oWindow Is Nothing)
                Catch
                End Try
            End If

            If Not tdX Is Nothing Then
                If Not SyvoRix.CodeSMART10.Utility.IdeSupport.InsureDocumentIsModifiable _
                        (m_dteMain, tdX.Parent) Then
                    MsgBox(SyvoRix.CodeSMART10.Globals.Utils.STANDARD_SCC_MESSAGE, _
                        MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                        "CodeSMART")
                    ' Unlike the insert routine, which closes in Finally, this method closes a
                    ' window it opened right here before returning.
                    If bDocOpenedBySTS Then oWindow.Close(vsSaveChanges.vsSaveChangesNo)
                    Exit Sub
                End If

                ' move the cursor to the top of the document, to allow the navigation methods
                ' to work properly
                Try
                    With tdX.Selection
                        .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset)
                    End With
                Catch
                End Try

                ' cycle through all elements in the file (only top level ones)
                m_bDocumentModified = False
                For iIndex = iNumElements To 1 Step -1
                    ' The walk runs in reverse, and NoStatus is the inverse of DisplayStatusBar.
                    Remove_FromCodeEl(cdElColl.Item(iIndex), (Not DisplayStatusBar))
                Next iIndex

                ' if the document has been modified, then "pretty" format the file
                If m_bDocumentModified Then
                    tdX.StartPoint.CreateEditPoint.SmartFormat(tdX.EndPoint)
                    If m_bDocumentModified Then
                        If bDocOpenedBySTS AndAlso Not oWindow.Visible Then
                            m_OpenDocs.Add(tdX.Parent.ProjectItem)
                            bDocOpenedBySTS = False
                        End If
                    End If
                End If

                ' The pane line is written only for direct removals that show progress and were
                ' not asked to be quiet.
                If DisplayStatusBar And Not NoStatusToPane Then
                    m_owPane.AddLine("Removed try..catch member blocks from: " & sProjItemName, True)
                End If

            End If

            ' close the document if was opened by STS
            If bDocOpenedBySTS Then
                ' Errors while closing reach the surrounding Catch and are ignored, so the caller
                ' moves on to the next file.
                oWindow.Close(vsSaveChanges.vsSaveChangesNo)
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Recursive removal by element kind: namespaces, classes, modules and structures recurse over
    ''' their members in reverse, functions and property accessors in VB or C# go to
    ''' Remove_FromCodeEl_FromCodeFunc, and other kinds are ignored. NoStatus is passed down
    ''' unchanged.
    ''' </summary>
    Private Sub Remove_FromCodeEl(ByVal ceX As EnvDTE.CodeElement, Optional ByVal NoStatus As Boolean = False)
        Dim cfX As EnvDTE.CodeFunction
        Dim cpX As EnvDTE.CodeProperty
        Dim cdElColl As EnvDTE.CodeElements
        Dim iIndex As Integer

        Select Case ceX.Kind
            Case vsCMElement.vsCMElementFunction
                cfX = CType(ceX, EnvDTE.CodeFunction)

                ' check element language first
                Select Case ceX.Language

                    Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB
                        If Not LocalUtils.SkipThisFunction(cfX) Then
                            Remove_FromCodeEl_FromCodeFunc(cfX, NoStatus)
                        End If
                        ' Functions advance progress even when skipped, but accessors below
                        ' advance it only when they were not skipped.
                        If Not NoStatus Then
                            m_oStatus.IncrementOnly(1)
                        End If

                    Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp
                        If Not LocalUtils.SkipThisFunction(cfX) Then
                            Remove_FromCodeEl_FromCodeFunc(cfX, NoStatus)
                        End If
                        If Not NoStatus Then
                            m_oStatus.IncrementOnly(1)
                        End If
                End Select

            Case vsCMElement.vsCMElementClass, _
                    vsCMElement.vsCMElementModule
                ' call method recursively
                cdElColl = CType(ceX, EnvDTE.CodeClass).Members
                For iIndex = cdElColl.Count To 1 Step -1
                    Remove_FromCodeEl(cdElColl.Item(iIndex), NoStatus)
                Next iIndex

            Case vsCMElement.vsCMElementStruct
                ' call method recursively
                cdElColl = CType(ceX, EnvDTE.CodeStruct).Members
                For iIndex = cdElColl.Count To 1 Step -1
                    Remove_FromCodeEl(cdElColl.Item(iIndex), NoStatus)
                Next iIndex

            Case vsCMElement.vsCMElementNamespace
                cdElColl = CType(ceX, EnvDTE.CodeNamespace).Members
                For iIndex = cdElColl.Count To 1 Step -1
                    Remove_FromCodeEl(cdElColl.Item(iIndex), NoStatus)
                Next iIndex

            Case vsCMElement.vsCMElementProperty
                cpX = CType(ceX, EnvDTE.CodeProperty)

                ' check element language first
                Select Case ceX.Language

                    Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB
                        ' In VB, Setter and Getter are read directly with no Try; the C# branch
                        ' guards them because they may throw when absent.
                        If Not cpX.Setter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cpX.Setter) Then
                                Remove_FromCodeEl_FromCodeFunc(cpX.Setter, NoStatus)
                                If Not NoStatus Then
                                    m_oStatus.IncrementOnly(1)
                                End If
                            End If
                        End If
                        If Not cpX.Getter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cpX.Getter) Then
                                Remove_FromCodeEl_FromCodeFunc(cpX.Getter, NoStatus)
                                If Not NoStatus Then
                                    m_oStatus.IncrementOnly(1)
                                End If
                            End If
                        End If
                    Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp
                        Dim cfSetter As EnvDTE.CodeFunction = Nothing
                        Dim cfGetter As EnvDTE.CodeFunction = Nothing

                        ' Getter and Setter are read inside a Try so a missing accessor leaves the
                        ' variable Nothing and is skipped.
                        Try
                            cfGetter = cpX.Getter
                        Catch
                        End Try

                        Try
                            cfSetter = cpX.Setter
                        Catch
                        End Try

                        If Not cfSetter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cpX.Setter) Then
                                Remove_FromCodeEl_FromCodeFunc(cpX.Setter, NoStatus)
                                If Not NoStatus Then
                                    m_oStatus.IncrementOnly(1)
                                End If
                            End If
                        End If

                        If Not cfGetter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cpX.Getter) Then
                                Remove_FromCodeEl_FromCodeFunc(cpX.Getter, NoStatus)
                                If Not NoStatus Then
                                    m_oStatus.IncrementOnly(1)
                                End If
                            End If
                        End If

                End Select
        End Select
    End Sub

#Region "Remove from a given function (aka Handle Function)..."
    ' Remove try..catch blocks from a given function
    Private Sub Remove_FromCodeEl_FromCodeFunc(ByVal cfX As EnvDTE.CodeFunction, Optional ByVal NoStatus As Boolean = False)

        Dim stcbX As TryCatchBlock

        ' A fresh handler with this function's language resolves the scheme with parent lookup on,
        ' so removal honours class-level schemes. With IsValid True the second test reduces to the
        ' name not being "Skip".
        If Not cfX Is Nothing Then
            ' set up the template 
            Dim oTCHandler As _
                    New TryCatchHandler(m_dteMain, m_DbServer.gDbTeam, m_Settings, cfX.Language)
            ' get the current scheme for this code element
            Dim tcScheme As HandlerScheme = oTCHandler.GetScheme(cfX, Nothing, Nothing, True, False, True)

            ' try/catch blocks can't be removed if the scheme doesn't exist
            If tcScheme.IsValid AndAlso Not (tcScheme.IsValid And tcScheme.Name.Equals("Skip")) Then
                'show it in the status bar
                If Not m_oStatus Is Nothing AndAlso Not NoStatus Then
                    ' Status text is updated only when a status bar exists and progress is not
                    ' suppressed.
                    m_oStatus.SetText("Removing from: " & cfX.FullName)
                End If

                ' try to find header & footer
                stcbX = LookForHeaderAndFooter(cfX)

                ' header & footer exists - remove it
                If stcbX.bIsOK Then
                    ' Do not delete if Try...Catch scheme is not the correct one
                    If Not m_CheckIfFunctionSettingsAreOK OrElse _
                        New TryCatchHandler(m_dteMain, m_DbServer.gDbTeam, m_Settings, cfX.Language).AreSettingsValid(cfX) Then
                        ' When m_CheckIfFunctionSettingsAreOK is False the block is always
                        ' deleted; when True it is deleted only if the settings are valid for the
                        ' function. End points are moved to the start of the next line so each end
                        ' marker's line is removed whole.
                        stcbX.epHeaderEnd.StartOfLine()
                        stcbX.epHeaderEnd.LineDown(1)
                        stcbX.epFooterEnd.StartOfLine()
                        stcbX.epFooterEnd.LineDown(1)

                        ' Footer first, so removing the lower range leaves the header's positions
                        ' unchanged.
                        stcbX.epFooterStart.Delete(stcbX.epFooterEnd)
                        stcbX.epHeaderStart.Delete(stcbX.epHeaderEnd)

                        If Not m_bDocumentModified Then
                            m_bDocumentModified = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Output pane for per-file lines and titles; created at the start of each InsertInScope or
    ''' RemoveFromScope run and used by the project, folder and solution branches.
    ''' </summary>
    Dim m_owPane As DraraRen.COutputPane
    ''' <summary>
    ''' Project item helper that decides which items are excepted from the walk; it is created at
    ''' the start of each run and released in Finally, so the walkers must only run inside a run.
    ''' </summary>
    Dim m_oPI As DraraRen.CProjectItem

End Class
