'******************************************************************************************************'
'* Description: CodeSMART.Net Bulk Process module. It's used to Insert or Remove Try...Catch blocks   *'
'*              to/from procedures                                                                    *'
'******************************************************************************************************'

Imports EnvDTE
Imports EnvDTE80
Imports CyvaTor
Imports AxCsEHNet2K5
Imports SyvoRix.CodeSMART2008_2K5.Globals

Public Class BulkProcessor


    '====================================
    '   DECLARATIONS
    '====================================
    Private m_owPane As COutputPane
    ''' <summary>
    ''' Filter for project items excluded by the HKCU settings during project walks; each scope
    ''' method creates it and its Finally block releases it.
    ''' </summary>
    Private m_oPI As CProjectItem
    '
    Private Const S_VB_EHH_BEGIN As String = "'<EhHeader>"
    Private Const S_VB_EHH_END As String = "'</EhHeader>"
    Private Const S_VB_EHF_BEGIN As String = "'<EhFooter>"
    Private Const S_VB_EHF_END As String = "'</EhFooter>"

    ''' <summary>
    ''' C# counterparts of the VB markers, chosen by the function's code model language.
    ''' </summary>
    Private Const S_CS_EHH_BEGIN As String = "//<EhHeader>"
    Private Const S_CS_EHH_END As String = "//</EhHeader>"
    Private Const S_CS_EHF_BEGIN As String = "//<EhFooter>"
    Private Const S_CS_EHF_END As String = "//</EhFooter>"

    '-- TEMPLATE MARKERS FOR USAGE IN THIS  CLASS

    Private m_DteMain As DTE
    Private m_AddinMain As AddIn
    ''' <summary>
    ''' HKCU settings are the source for TryCatchSettings and for the excluded-item rules; HKLM
    ''' supplies the LastApiError value that gates every public entry point.
    ''' </summary>
    Private m_AppSettings_HKCU As CAppSettings
    Private m_AppSettings_HKLM As CAppSettings
    '
    Private m_DbServer As DbServer

    '
    Private m_bDocumentModified As Boolean
    Private m_bUpdateStatus As Boolean
    ''' <summary>
    ''' Passed to TryCatchHandler.GetScheme. InsertInScope sets it True for the member scope and for
    ''' the class-level scheme of the type scope, and False for the file and project scopes.
    ''' </summary>
    Private m_bShouldLookUpForParentHandler As Boolean
    '
    Private m_HScheme As HandlerScheme
    '
    Private m_tcbRet As TCBulkRet
    ''' <summary>
    ''' Result of the insert or remove dialog, or of the unattended scope detection. Scope -1 means
    ''' no scope was chosen and the operation is abandoned.
    ''' </summary>
    Private m_Settings As TryCatchSettings
    '
    Private m_OpenDocs As COpenDocuments
    ''' <summary>
    ''' Used by TCCode_ParseAndEventuallyEncloseWithinMarkers. Only InsertInScope creates it, so the
    ''' insertion methods must run under InsertInScope.
    ''' </summary>
    Private m_oParamParser As CParamParser
    ''' <summary>
    ''' Progress and text on the IDE status bar. Insert_InCodeEl and Remove_FromCodeEl call
    ''' IncrementOnly on it without a Nothing check, so each scope branch creates it before walking
    ''' code elements.
    ''' </summary>
    Private m_oStatus As CEnvStatusBar
    '
    Private m_CheckIfFunctionSettingsAreOK As Boolean
    '
    Private m_oSupp As New CSuppGlobal

    ''' <summary>
    ''' Set when Utils.IsOperationStopRequested reports a stop. The project walkers test it after
    ''' each item and leave their loops, and each scope method resets it before starting.
    ''' </summary>
    Private m_bOperationStopped As Boolean

    '============================================================================================================
    '   Creator.
    '============================================================================================================
    Public Sub New(ByVal DteObject As DTE, ByVal AddinObject As AddIn, ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings, ByVal DbServerObject As DbServer)

        ' Stores the IDE objects and settings that every later call uses; nothing is opened or
        ' changed here beyond reading the insertion settings from HKCU.
        m_DteMain = DteObject
        m_AddinMain = AddinObject
        m_AppSettings_HKCU = AppSettingsObject_HKCU
        m_AppSettings_HKLM = AppSettingsObject_HKLM
        '
        m_DbServer = DbServerObject
        '
        '   TryCatch default settings to be changed if user chooses Bulk Inserter settings...
        m_Settings.GetFromRegistry(m_AppSettings_HKCU)
        '
        m_tcbRet.Scope = -1
        ' With Scope already set to -1 and empty header and footer, a RemoveFromScope or
        ' InsertInScope call made before any dialog has nothing chosen.
        m_tcbRet.Footer = ""
        m_tcbRet.Header = ""

        ' Off until InsertInScope switches it on for the scopes that need it.
        m_bShouldLookUpForParentHandler = False


        ' Off except while RemoveBeforeInsertion runs; its Finally block sets it back to False.
        m_CheckIfFunctionSettingsAreOK = False

    End Sub

#Region "Insert Exception Handlers Methods"

    '******************************************************************************************************'
    '* Description: Insert "unattended".  The src code scope is automatically determined based on file,   *'
    '*              project or solution opened or not (configuration level setting).                      *'
    '*              To be used with "hot key instructions"                                                *'
    '******************************************************************************************************'
    Public Sub InsertUnattended()

        ' Gate shared by all public entry points: when LastApiError is 0 a warning is shown and
        ' nothing else runs.
        If m_AppSettings_HKLM.LastApiError = 0 Then
            Dim oS As New CSuppGlobal
            oS.ShowWarning("")
            Exit Sub
        End If


        Dim ceX As CodeElement = Nothing
        Dim tdX As TextDocument = Nothing

        Dim oSupport As New CSuppGlobal

        Try
            ' Any failure, such as no active document, is swallowed and leaves tdX Nothing.
            tdX = m_DteMain.ActiveDocument.Object("TextDocument")
        Catch
        End Try

        Try
            ' When tdX is Nothing, reading tdX.Parent throws, the exception is swallowed and ceX
            ' stays Nothing, which the scope mapping below handles.
            ceX = oSupport.CEFP(tdX.Parent, Nothing, CEFP_MaxDepth.depthMethods)
        Catch
        End Try

        ' Maps the caret position to a scope: inside a class, module or struct gives 5 (the whole
        ' type), inside a namespace gives 1 (the whole document), any other element gives 0 (that
        ' member alone). With no element but an open text document the scope is 1, and with no
        ' document it is -1. For example, an element of kind vsCMElementFunction falls to Case
        ' Else and yields 0.
        If Not ceX Is Nothing Then

            Select Case ceX.Kind
                Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule, vsCMElement.vsCMElementStruct

                    m_tcbRet.Scope = 5

                Case vsCMElement.vsCMElementNamespace

                    m_tcbRet.Scope = 1

                Case Else

                    m_tcbRet.Scope = 0

            End Select

        Else
            If Not tdX Is Nothing Then

                m_tcbRet.Scope = 1

            Else
                m_tcbRet.Scope = -1
            End If
        End If

        ' Unlike RemoveUnattended, a scope of -1 is passed on; InsertInScope has no branch for it,
        ' so only its setup and Finally block run. m_HScheme is not set on this path, so the
        ' requested scheme is the one left by an earlier Insert call, if any.
        Call InsertInScope(m_tcbRet.Scope)

    End Sub

    ''' <summary>
    ''' Same caret-to-scope mapping as InsertUnattended, but the result is handed to
    ''' RemoveFromScope.
    ''' </summary>
    Public Sub RemoveUnattended()

        If m_AppSettings_HKLM.LastApiError = 0 Then
            Dim oS As New CSuppGlobal
            oS.ShowWarning("")
            Exit Sub
        End If


        Dim ceX As CodeElement = Nothing
        Dim tdX As TextDocument = Nothing

        Dim oSupport As New CSuppGlobal

        Try
            tdX = m_DteMain.ActiveDocument.Object("TextDocument")
        Catch
        End Try

        Try
            ceX = oSupport.CEFP(tdX.Parent, Nothing, CEFP_MaxDepth.depthMethods)
        Catch
        End Try

        If Not ceX Is Nothing Then

            Select Case ceX.Kind
                Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule, vsCMElement.vsCMElementStruct

                    m_tcbRet.Scope = 5

                Case vsCMElement.vsCMElementNamespace

                    m_tcbRet.Scope = 1

                Case Else

                    m_tcbRet.Scope = 0

            End Select

        Else
            If Not tdX Is Nothing Then

                m_tcbRet.Scope = 1

            Else
                m_tcbRet.Scope = -1
            End If
        End If

        ' No document open, so nothing to remove from.
        If m_tcbRet.Scope = -1 Then
            Exit Sub
        End If

        Call RemoveFromScope(m_tcbRet.Scope)

    End Sub

    ''' <summary>
    ''' Interactive insertion: finds the scheme that would apply at the caret, passes its name to
    ''' the bulk-inserter dialog so the dialog can show it, then copies the dialog's answer into
    ''' m_HScheme and runs InsertInScope for the chosen scope.
    ''' </summary>
    Public Sub Insert()
        If m_AppSettings_HKLM.LastApiError = 0 Then
            Dim oS As New CSuppGlobal
            oS.ShowWarning("")
            Exit Sub
        End If


        Dim ceX As CodeElement = Nothing
        Dim jhScheme As HandlerScheme = Nothing
        Dim tchX As TryCatchHandler = Nothing
        Dim oStatus As CEnvStatusBar
        '
        oStatus = New CEnvStatusBar
        ' The status bar object is local and only shows a loading message while the dialog
        ' subsystem starts; it is released before the insertion starts.
        oStatus.Init(m_DteMain, 0, "")
        '
        oStatus.SetText("Loading the Insert 'Try...Catch' Member Block(s) subsystem...")
        '
        Dim oDteS As New CDTESupport
        ' The caret element is looked up only when DocumentLanguage returns a non-empty string for
        ' the active document; otherwise ceX stays Nothing and the not-specified scheme is used.
        If oDteS.DocumentLanguage(m_DteMain.ActiveDocument, EDocLanguage.dlVBOrCsharpOrCpp, False).Length > 0 Then
            Dim oS As New CSuppGlobal
            ceX = oS.CEFP(m_DteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthMethods)
            oS = Nothing
        End If
        oDteS = Nothing
        '
        If ceX Is Nothing Then

            jhScheme.SetNotSpecifiedData()
            '
        Else

            ' Enums and delegates hold no method bodies, so they get the same not-specified scheme
            ' as a missing element.
            If (ceX.Kind = vsCMElement.vsCMElementEnum) Or (ceX.Kind = vsCMElement.vsCMElementDelegate) Then
                '
                jhScheme.SetNotSpecifiedData()
                '
            Else
                '
                Try
                    tchX = New TryCatchHandler(m_DteMain, m_DbServer.gDbTeam, m_Settings, m_DteMain.ActiveDocument.ProjectItem.FileCodeModel.Language)
                Catch
                End Try

                ' A handler that cannot be built, for example when the document has no file code
                ' model, ends Insert before the dialog is shown.
                If tchX Is Nothing Then Exit Sub
                '
                jhScheme = tchX.GetScheme(ceX, Nothing, Nothing, False, False, True)
                tchX = Nothing
            End If
        End If

        '
        Dim oTC As New CEH
        oTC.Init(m_DteMain, m_AddinMain, m_AppSettings_HKCU, m_AppSettings_HKLM, m_DbServer.gDbCode, m_DbServer.gDbTeam)
        '
        m_tcbRet = oTC.GetBulkInserterData(jhScheme.Name)
        ' GetBulkInserterData fills Scope, Scheme, Header and Footer; a Scope of -1 ends the
        ' operation below.
        oTC = Nothing
        '
        oStatus = Nothing
        '
        If m_tcbRet.Scope = -1 Then Exit Sub
        '
        m_HScheme.IsValid = True
        ' m_HScheme is the scheme chosen in the dialog. The member scope passes it as the
        ' requested scheme of the member, and the type scope passes it to GetScheme for the type
        ' and uses the result as parent scheme; the file and project scopes use the handler's
        ' default scheme instead.
        m_HScheme.HandlerType = HandlerType.AHandler
        m_HScheme.Name = m_tcbRet.Scheme
        m_HScheme.Header = m_tcbRet.Header
        m_HScheme.Footer = m_tcbRet.Footer
        '
        Call InsertInScope(m_tcbRet.Scope)
        '
    End Sub

    ''' <summary>
    ''' Runs one insertion for the given scope: 0 member at caret, 5 enclosing type, 1 active
    ''' document, 3 project, 6 solution folder, 4 only a warning. Each editing branch checks the
    ''' document can be modified, opens an undo context, deletes earlier blocks, inserts the new
    ''' ones and reformats. Every Exit Sub inside the outer Try still runs the Finally block, which
    ''' closes an open undo context and clears the status bar.
    ''' </summary>
    Private Sub InsertInScope(ByVal scope As Short)

        Dim ceX As CodeElement
        Dim epX As EditPoint
        Dim oTCHandler As TryCatchHandler
        Dim oSupport As CSuppGlobal
        Dim oUndoContext As CUndoContext = Nothing
        Dim oArr As Array
        Dim prjX As Project
        Dim tdX As TextDocument = Nothing

        Dim oE As New Estimate

        oTCHandler = Nothing

        ' Settings are reread on every run, so changes made in a settings dialog since
        ' construction take effect.
        m_Settings.GetFromRegistry(m_AppSettings_HKCU)

        m_OpenDocs = New COpenDocuments
        m_oParamParser = New CParamParser
        m_oParamParser.Init(m_DteMain)
        m_owPane = New COutputPane
        m_owPane.Init(m_DteMain)
        m_oPI = New CProjectItem

        ' Resets the read flags and cached VB and C# default schemes in GlobalConsts before any
        ' handler is built in this run.
        GlobalConsts.VBDefaultSchemeRead = False
        GlobalConsts.VBDefaultScheme = Nothing
        GlobalConsts.CSDefaultSchemeRead = False
        GlobalConsts.CSDefaultScheme = Nothing

        Try
            m_bOperationStopped = False

            Select Case scope

                ' Member scope: the function or property at the caret gets a block using the
                ' requested scheme from m_HScheme.
                Case 0


                    Try
                        oTCHandler = New TryCatchHandler(m_DteMain, m_DbServer.gDbTeam, m_Settings, m_DteMain.ActiveDocument.ProjectItem.FileCodeModel.Language)
                    Catch
                    End Try

                    ' The handler needs the active document's code model language; if it cannot be
                    ' built, nothing is edited.
                    If oTCHandler Is Nothing Then Exit Sub

                    oSupport = New CSuppGlobal
                    ceX = oSupport.CEFP(m_DteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthMethods)
                    oSupport = Nothing

                    If Not ceX Is Nothing Then

                        ' Only functions and properties are handled; any other element reaches the
                        ' Exit Sub below without edits.
                        If (ceX.Kind = vsCMElement.vsCMElementFunction) Or (ceX.Kind = vsCMElement.vsCMElementProperty) Then

                            If ceX.Kind = vsCMElement.vsCMElementFunction Then
                                ' Only plain functions are checked here; property accessors are
                                ' checked one by one inside Insert_InCodeEl.
                                If LocalUtils.SkipThisFunction(CType(ceX, CodeFunction)) Then
                                    Exit Sub
                                End If
                            End If
                            '
                            If Not SyvoRix.CodeSMART2008_2K5.Utility.IdeSupport.InsureDocumentIsModifiable(m_DteMain, m_DteMain.ActiveDocument) Then
                                ' The document could not be made modifiable, for example when
                                ' source control refuses the edit, so the member is left
                                ' unchanged.
                                MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                                Exit Sub
                            End If

                            oUndoContext = New CUndoContext
                            oUndoContext.Init(m_DteMain)

                            m_oStatus = New CEnvStatusBar
                            m_oStatus.Init(m_DteMain, 0, "")

                            ' All edits for the member go into one undo context, so a single undo
                            ' reverts the removal and the insertion together.
                            oUndoContext.OpenContext("Insert try..catch member blocks ('" & ceX.Name & "' member)", False)

                            m_bShouldLookUpForParentHandler = True

                            'remove before insertion
                            Call RemoveBeforeInsertion(0, Nothing, ceX)

                            ' RemoveBeforeInsertion returns at once for scope 0, so here the
                            ' earlier block is deleted inside the per-function insert method.
                            ' ShouldSmartFormat is False, so formatting is done once for the whole
                            ' document afterwards.
                            Call Insert_InCodeEl(ceX, oTCHandler, Nothing, m_HScheme, False, True)

                            Try
                                ' After inserting, the selection is collapsed onto its active
                                ' point and the whole document is smart-formatted; failures in
                                ' either step are ignored and the inserted text stays.
                                tdX = ceX.ProjectItem.Document.Object("textDocument")
                                Try
                                    With tdX.Selection
                                        .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset, False)
                                    End With
                                Catch
                                End Try
                                epX = tdX.StartPoint.CreateEditPoint

                                epX.SmartFormat(tdX.EndPoint)
                            Catch
                            End Try

                            ' Setting oUndoContext to Nothing after closing keeps the Finally
                            ' block from closing it a second time.
                            oUndoContext.CloseContext()
                            oUndoContext = Nothing

                        End If
                        ' Reached for any element found at the caret, whether or not it was a
                        ' function or property; when no element was found the Select ends and only
                        ' the Finally block runs.
                        Exit Sub

                    End If

                    '
                Case 5
                    '
                    Dim ctX As CodeType = Nothing

                    ' Type scope: every member of the class, module or struct enclosing the caret
                    ' gets a block.
                    Try
                        oTCHandler = New TryCatchHandler(m_DteMain, m_DbServer.gDbTeam, m_Settings, m_DteMain.ActiveDocument.ProjectItem.FileCodeModel.Language)
                    Catch
                    End Try

                    If oTCHandler Is Nothing Then Exit Sub

                    Try
                        tdX = m_DteMain.ActiveDocument.Object("")
                    Catch
                    End Try

                    If tdX Is Nothing Then Exit Sub

                    oSupport = New CSuppGlobal
                    ' Looked up at class depth, so the result is the enclosing type rather than
                    ' the member at the caret.
                    ceX = oSupport.CEFP(m_DteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthClasses)
                    oSupport = Nothing

                    If ceX Is Nothing Then Exit Sub

                    '
                    Try
                        ' Elements that are not types, such as a namespace, fail this conversion;
                        ' the error is swallowed and the scope ends with no edits.
                        ctX = CType(ceX, CodeType)
                    Catch
                    End Try

                    If ctX Is Nothing Then Exit Sub

                    If Not SyvoRix.CodeSMART2008_2K5.Utility.IdeSupport.InsureDocumentIsModifiable(m_DteMain, tdX.Parent) Then
                        MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                        Exit Sub
                    End If


                    oUndoContext = New CUndoContext
                    oUndoContext.Init(m_DteMain)

                    m_oStatus = New CEnvStatusBar
                    ' The bar first shows "Estimating..." and is then set up again with the total
                    ' from EstimateMembers, so each IncrementOnly call made per function advances
                    ' it.
                    m_oStatus.Init(m_DteMain, 0, "Estimating...")
                    m_oStatus.Init(m_DteMain, oE.EstimateMembers(CType(ctX, CodeElement)), "")

                    oUndoContext.OpenContext("Insert try..catch member blocks ('" & ctX.Name & "' class)", False)

                    ' Parent-handler lookup is on only for the type's own scheme; it is switched
                    ' off again before the members are visited, and each member receives the
                    ' type's scheme as ParentHandlerScheme.
                    m_bShouldLookUpForParentHandler = True

                    Dim jhScheme As HandlerScheme = oTCHandler.GetScheme(ctX, Nothing, m_HScheme, m_bShouldLookUpForParentHandler, False, True)

                    m_bShouldLookUpForParentHandler = False

                    'remove before insertion
                    Call RemoveBeforeInsertion(5, tdX, ctX)


                    Dim ceXs As CodeElements
                    ceXs = ctX.Members
                    Dim i As Integer
                    ' Members are visited from the last index to the first; the requested scheme
                    ' is Nothing here because it already shaped jhScheme for the type.
                    For i = ceXs.Count To 1 Step -1
                        Call Insert_InCodeEl(ceXs.Item(i), oTCHandler, jhScheme, Nothing, False, True)
                    Next

                    Try
                        ' One formatting pass over the whole document after all members are done,
                        ' because each member call had ShouldSmartFormat False.
                        epX = tdX.StartPoint.CreateEditPoint
                        Try
                            With tdX.Selection
                                .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset, False)
                            End With
                        Catch
                        End Try
                        epX.SmartFormat(tdX.EndPoint)
                    Catch
                    End Try

                    oUndoContext.CloseContext()
                    oUndoContext = Nothing
                    ' The status bar is cleared here and again in Finally; clearing twice is
                    ' harmless for the flow.
                    m_oStatus.Clear()

                    Exit Sub

                ' Document scope: every code element in the active document gets a block built
                ' from the handler's default scheme.
                Case 1
                    '
                    '   NOTE: ONLY FILE LEVEL HERE!
                    '
                    Try
                        tdX = m_DteMain.ActiveDocument.Object("")
                    Catch
                    End Try

                    If tdX Is Nothing Then Exit Sub

                    Try
                        ' The handler language is taken from the document's own code model, so VB
                        ' and C# files get their matching marker comments.
                        oTCHandler = New TryCatchHandler(m_DteMain, m_DbServer.gDbTeam, m_Settings, tdX.Parent.ProjectItem.FileCodeModel.Language)
                    Catch
                    End Try

                    If oTCHandler Is Nothing Then Exit Sub

                    If Not SyvoRix.CodeSMART2008_2K5.Utility.IdeSupport.InsureDocumentIsModifiable(m_DteMain, tdX.Parent) Then
                        MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                        Exit Sub
                    End If

                    m_oStatus = New CEnvStatusBar
                    m_oStatus.Init(m_DteMain, 0, "Estimating...")
                    ' The estimate covers every member of the document's project item, which sets
                    ' the bar's total.
                    m_oStatus.Init(m_DteMain, oE.EstimateMembers(tdX.Parent.ProjectItem), "")

                    oUndoContext = New CUndoContext
                    oUndoContext.Init(m_DteMain)

                    oUndoContext.OpenContext("Insert try..catch member blocks (entire document)", False)

                    m_bShouldLookUpForParentHandler = False

                    m_bUpdateStatus = True
                    ' NoStatusToPane is True, so no output-pane line is written for a single
                    ' document; Insert_InProjectItem runs its own removal pass before inserting.
                    Call Insert_InProjectItem(m_DteMain.ActiveDocument.ProjectItem, oTCHandler, True)
                    m_bUpdateStatus = False

                    Try
                        epX = tdX.StartPoint.CreateEditPoint
                        epX.SmartFormat(tdX.EndPoint)
                    Catch
                    End Try

                    oUndoContext.CloseContext()
                    oUndoContext = Nothing
                    m_oStatus.Clear()

                    Exit Sub
                    '
                Case 3, 6
                    ' Project and solution-folder scopes share this branch; only the target
                    ' project and the titles differ.
                    Dim sScopeName As String

                    If scope = 6 Then
                        sScopeName = "solution folder"
                    Else
                        sScopeName = "project"
                    End If

                    prjX = Nothing

                    Try
                        ' With no document open, the first project selected in Solution Explorer
                        ' is used; otherwise the project that contains the active document.
                        If m_DteMain.ActiveDocument Is Nothing Then
                            oArr = m_DteMain.ActiveSolutionProjects
                            prjX = oArr.GetValue(0)
                        Else
                            tdX = m_DteMain.ActiveDocument.Object("TextDocument")
                            prjX = tdX.Parent.ProjectItem.ContainingProject
                        End If


                        'if solution folder selected, make sure to select the right project...
                        If scope = 6 Then
                            Dim oProjSol As SolutionFolder = Nothing

                            Try
                                ' If the project itself is a solution folder its Object converts;
                                ' if not, the error leaves oProjSol Nothing and the parent item's
                                ' containing project is tried next.
                                oProjSol = prjX.Object
                            Catch
                            End Try

                            If oProjSol Is Nothing Then
                                Try
                                    oProjSol = prjX.ParentProjectItem.ContainingProject.Object
                                Catch
                                End Try
                            End If
                            ' For scope 6, prjX is replaced by the solution folder. It is
                            ' cleared, so nothing runs, when neither it nor its parent
                            ' resolves to a SolutionFolder.
                            If oProjSol Is Nothing Then prjX = Nothing Else prjX = oProjSol.Parent
                        End If
                        '
                    Catch
                    End Try

                    ' When no project was found, the Select ends without edits and only the
                    ' Finally block runs.
                    If Not prjX Is Nothing Then

                        oUndoContext = New CUndoContext
                        oUndoContext.Init(m_DteMain)
                        ' All files of the project or folder go into one undo context, opened with
                        ' True here unlike the single-document scopes.
                        oUndoContext.OpenContext("Insert try..catch member blocks (entire " & sScopeName & ")", True)

                        m_owPane.AddTitle("Insert try..catch member blocks in scope: current " & sScopeName, False)

                        Try
                            ' Built without a language; Insert_InProject sets LanguageName for
                            ' each project it enters, so one handler serves mixed VB and C#
                            ' projects.
                            oTCHandler = New TryCatchHandler(m_DteMain, m_DbServer.gDbTeam, m_Settings)
                        Catch
                            oTCHandler = Nothing
                        End Try

                        If oTCHandler Is Nothing Then Exit Sub

                        m_oStatus = New CEnvStatusBar
                        m_oStatus.Init(m_DteMain, 0, "Estimating...")
                        m_oStatus.Init(m_DteMain, oE.EstimateMembers(prjX), "")

                        ' Collects documents that the walk opened in windows that are not visible
                        ' and that were modified, so they can be listed to the user at the end
                        ' instead of being closed.
                        m_OpenDocs = New COpenDocuments

                        m_bShouldLookUpForParentHandler = False

                        Call Insert_InProject(prjX, oTCHandler)

                        oUndoContext.CloseContext()
                        oUndoContext = Nothing
                        m_oStatus.Clear()

                        m_owPane.AddTitle("Done", False)
                        m_owPane.AddSpace(False)

                        ' Shows only when at least one modified document was left open by the
                        ' walk.
                        If m_OpenDocs.Count > 0 Then
                            m_OpenDocs.Show("try...catch exception blocks insertion")
                        End If

                        Exit Sub

                    End If


                ' Solution scope is refused with a warning and nothing is edited.
                Case 4
                    '
                    '   ONLY AVAILABLE IN THE FULL VERSION!
                    oSupport = New CSuppGlobal
                    oSupport.ShowWarning("Try..catch insertion at the 'entire solution' scope is not available in the evaluation version. Please choose a smaller scope.")
                    Exit Sub

            End Select

            '
        Catch ex As Exception

            ' Any exception escaping a branch is reported through Utils.ExceptionMessage, and the
            ' Finally block still tidies up.
            Utils.ExceptionMessage("Exception caught in SyvoRix.CodeSMART2008_2K5.ErrorHandling.BulkProcessor.InsertInScope", ex)

        Finally

            ' Closes an undo context left open by an early exit or an exception, so the IDE is not
            ' left inside an open context.
            If Not oUndoContext Is Nothing Then
                oUndoContext.CloseContext()
                oUndoContext = Nothing
            End If

            ' Per-run helpers are released; the output pane and parameter parser are recreated on
            ' the next call.
            m_oParamParser = Nothing
            m_OpenDocs = Nothing
            m_oPI = Nothing

            If Not m_oStatus Is Nothing Then
                m_oStatus.Clear()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Deletes earlier blocks before an insertion: scope 0 does nothing, scope 5 walks the members
    ''' of the class at ceX, scope 1 walks the whole document in tdX. While it runs,
    ''' m_CheckIfFunctionSettingsAreOK is True, so Remove_FromCodeEl_FromCodeFunc deletes a block
    ''' only from functions whose settings pass AreSettingsValid.
    ''' </summary>
    Private Sub RemoveBeforeInsertion(ByVal scope As Short, ByVal tdX As EnvDTE.TextDocument, ByVal ceX As EnvDTE.CodeElement)

        Dim FuncName As String = ""

        Try

            ' m_oStatus must already exist; if it does not, the exception is swallowed by the
            ' Catch below and nothing is removed.
            m_oStatus.SetText("Preparing...")

            m_CheckIfFunctionSettingsAreOK = True
            Select Case scope

                Case 0
                    ' The member scope removes the earlier block inside the insert itself, so the
                    ' flag is switched off again and nothing is done here.
                    m_CheckIfFunctionSettingsAreOK = False
                    Exit Sub

                Case 5

                    Dim ctX As CodeClass = Nothing
                    Dim i, iTmp As Integer
                    Dim ceXs As CodeElements

                    Try
                        ' Assigning to CodeClass fails for a struct, which leaves ctX Nothing;
                        ' such types get no removal pass here, and the earlier blocks are deleted
                        ' during insertion instead.
                        ctX = ceX
                    Catch
                    End Try

                    If ctX Is Nothing Then Exit Sub


                    m_oStatus.SetText("Preparing " & ctX.FullName & "...")

                    ceXs = ctX.Members
                    iTmp = ceXs.Count
                    For i = iTmp To 1 Step -1
                        ' NoStatus True keeps the removal pass from changing status text or
                        ' advancing the bar, whose total was estimated for the insertion.
                        Remove_FromCodeEl(ceXs.Item(i), True)
                    Next
                    Exit Sub

                Case 1

                    Dim oSupport As New CSuppGlobal

                    m_oStatus.SetText("Preparing " & oSupport.GetStatusName(tdX.Parent.ProjectItem) & "...")

                    m_bUpdateStatus = True

                    ' DisplayStatusBar False makes Remove_FromProjectItem pass NoStatus True to
                    ' every element and write no output-pane line.
                    Call Remove_FromProjectItem(tdX.Parent.ProjectItem, False, False)

                    m_bUpdateStatus = False
                    Exit Sub

            End Select

        Catch
        Finally
            ' Runs on every exit, including the early Exit Sub in each case, so later insertions
            ' see the flag as False.
            m_CheckIfFunctionSettingsAreOK = False
        End Try

    End Sub

    ''' <summary>
    ''' Interactive removal: the bulk-remover dialog supplies the scope, and -1 means the user chose
    ''' nothing.
    ''' </summary>
    Public Sub Remove()
        If m_AppSettings_HKLM.LastApiError = 0 Then
            Dim oS As New CSuppGlobal
            oS.ShowWarning("")
            Exit Sub
        End If

        Dim oTC As New CEH
        '
        oTC.Init(m_DteMain, m_AddinMain, m_AppSettings_HKCU, m_AppSettings_HKLM, m_DbServer.gDbCode, m_DbServer.gDbTeam)
        '
        m_tcbRet = oTC.GetBulkRemoverData()
        oTC = Nothing
        '
        If m_tcbRet.Scope = -1 Then Exit Sub
        '
        Call RemoveFromScope(m_tcbRet.Scope)

    End Sub

    ''' <summary>
    ''' Runs one removal for the given scope, with the same scope numbers and the same caret and
    ''' project lookup as InsertInScope. No handler is built up front: each function builds its own
    ''' handler to read its scheme, and functions whose scheme is invalid or named "Skip" keep their
    ''' blocks. Early exits pass through the outer Finally, which clears the status bar and releases
    ''' per-run helpers.
    ''' </summary>
    Private Sub RemoveFromScope(ByVal scope As Short)

        Dim ceX As CodeElement
        Dim epX As EditPoint
        Dim oArr As Array
        Dim prjX As Project
        Dim tdX As TextDocument = Nothing

        Dim oE As New Estimate

        Dim oSupport As CSuppGlobal

        m_oPI = New CProjectItem
        m_owPane = New COutputPane
        m_owPane.Init(m_DteMain)

        Dim oUndoContext As CUndoContext

        Try

            Dim ceY As CodeType

            Try
                m_bOperationStopped = False

                Select Case scope

                    Case 0

                        ' Member scope: only the function or property at the caret is cleaned,
                        ' then only that member is reformatted.
                        oSupport = New CSuppGlobal
                        ceX = oSupport.CEFP(m_DteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthMethods)
                        oSupport = Nothing

                        If Not ceX Is Nothing Then

                            If (ceX.Kind = vsCMElement.vsCMElementFunction) Or (ceX.Kind = vsCMElement.vsCMElementProperty) Then

                                If Not SyvoRix.CodeSMART2008_2K5.Utility.IdeSupport.InsureDocumentIsModifiable(m_DteMain, m_DteMain.ActiveDocument) Then
                                    MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                                    Exit Sub
                                End If

                                oUndoContext = New CUndoContext
                                oUndoContext.Init(m_DteMain)

                                m_oStatus = New CEnvStatusBar
                                m_oStatus.Init(m_DteMain, 0, "")

                                oUndoContext.OpenContext("Remove try..catch blocks ('" & ceX.Name & "' member)", False)

                                ' NoStatus False, so the status text names the member being
                                ' processed.
                                Call Remove_FromCodeEl(ceX, False)

                                Try

                                    epX = Utils.GetStartPoint(ceX)
                                    Try
                                        With epX.Parent.Selection
                                            .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset, False)
                                        End With
                                    Catch
                                    End Try
                                    ' Formatting runs from the member's start to its end point,
                                    ' not over the whole document.
                                    epX.SmartFormat(ceX.EndPoint)
                                Catch
                                End Try

                                oUndoContext.CloseContext()
                                oUndoContext = Nothing

                            End If
                            Exit Sub


                        End If

                    ' Type scope: every member of the class, module or struct enclosing the caret
                    ' is cleaned, last member first.
                    Case 5

                        ceY = Nothing
                        '
                        Try
                            tdX = m_DteMain.ActiveDocument.Object("")
                        Catch
                        End Try

                        If tdX Is Nothing Then Exit Sub

                        oSupport = New CSuppGlobal
                        ceX = oSupport.CEFP(m_DteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthClasses)
                        oSupport = Nothing

                        If ceX Is Nothing Then Exit Sub

                        '
                        Try
                            ' Non-type elements fail this conversion and end the scope without
                            ' edits.
                            ceY = CType(ceX, CodeType)
                        Catch
                        End Try

                        If ceY Is Nothing Then Exit Sub
                        '
                        If Not SyvoRix.CodeSMART2008_2K5.Utility.IdeSupport.InsureDocumentIsModifiable(m_DteMain, tdX.Parent) Then
                            MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                            Exit Sub
                        End If

                        oUndoContext = New CUndoContext
                        oUndoContext.Init(m_DteMain)

                        m_oStatus = New CEnvStatusBar
                        m_oStatus.Init(m_DteMain, 0, "Estimating...")
                        m_oStatus.Init(m_DteMain, oE.EstimateMembers(CType(ceY, CodeElement)), "")

                        oUndoContext.OpenContext("Remove try..catch blocks ('" & ceY.Name & "' class)", False)
                        '
                        Dim ceV1 As CodeElements
                        ceV1 = ceY.Members
                        Dim i As Integer
                        For i = ceV1.Count To 1 Step -1
                            Call Remove_FromCodeEl(ceV1.Item(i), False)
                        Next

                        Try

                            epX = Utils.GetStartPoint(ceY)
                            Try
                                With epX.Parent.Selection
                                    .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset, False)
                                End With
                            Catch
                            End Try
                            ' Formatting runs from the type's start to its end including
                            ' attributes.
                            epX.SmartFormat(ceY.GetEndPoint(vsCMPart.vsCMPartWholeWithAttributes))
                        Catch
                        End Try
                        '
                        oUndoContext.CloseContext()
                        oUndoContext = Nothing
                        m_oStatus.Clear()

                        Exit Sub

                    ' Document scope: every code element in the active document is cleaned.
                    Case 1
                        '
                        '   NOTE: ONLY FILE LEVEL HERE!
                        '
                        Try
                            tdX = m_DteMain.ActiveDocument.Object("")
                        Catch
                        End Try

                        If tdX Is Nothing Then Exit Sub

                        If Not SyvoRix.CodeSMART2008_2K5.Utility.IdeSupport.InsureDocumentIsModifiable(m_DteMain, tdX.Parent) Then
                            MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                            Exit Sub
                        End If

                        m_oStatus = New CEnvStatusBar
                        m_oStatus.Init(m_DteMain, 0, "Estimating...")
                        m_oStatus.Init(m_DteMain, oE.EstimateMembers(tdX.Parent.ProjectItem), "")

                        oUndoContext = New CUndoContext
                        oUndoContext.Init(m_DteMain)

                        oUndoContext.OpenContext("Remove try..catch member blocks (entire document)", False)

                        m_bUpdateStatus = True

                        ' DisplayStatusBar True and NoStatusToPane False, so the status bar
                        ' advances and the output pane gets a line for the file.
                        Call Remove_FromProjectItem(tdX.Parent.ProjectItem, True, False)

                        m_bUpdateStatus = False

                        Try
                            epX = tdX.StartPoint.CreateEditPoint
                            epX.SmartFormat(tdX.EndPoint)
                        Catch
                        End Try

                        oUndoContext.CloseContext()
                        oUndoContext = Nothing
                        m_oStatus.Clear()

                        Exit Sub

                    ' Project and solution-folder scopes share this branch; the project lookup is
                    ' the same as in InsertInScope.
                    Case 3, 6
                        Dim sScopeName As String

                        If scope = 6 Then
                            sScopeName = "solution folder"
                        Else
                            sScopeName = "project"
                        End If

                        prjX = Nothing
                        '
                        Try
                            If m_DteMain.ActiveDocument Is Nothing Then
                                oArr = m_DteMain.ActiveSolutionProjects
                                prjX = oArr.GetValue(0)
                            Else
                                tdX = m_DteMain.ActiveDocument.Object("TextDocument")
                                prjX = tdX.Parent.ProjectItem.ContainingProject
                            End If

                            'if solution folder selected, make sure to select the right project...
                            If scope = 6 Then
                                Dim oProjSol As SolutionFolder = Nothing

                                Try
                                    oProjSol = prjX.Object
                                Catch
                                End Try

                                If oProjSol Is Nothing Then
                                    Try
                                        oProjSol = prjX.ParentProjectItem.ContainingProject.Object
                                    Catch
                                    End Try
                                End If
                                If oProjSol Is Nothing Then prjX = Nothing Else prjX = oProjSol.Parent
                            End If


                        Catch
                        End Try

                        If Not prjX Is Nothing Then

                            oUndoContext = New CUndoContext
                            oUndoContext.Init(m_DteMain)

                            ' One undo context covers every file touched in the project or folder.
                            oUndoContext.OpenContext("Remove try..catch member blocks (entire " & sScopeName & ")", True)

                            m_owPane.AddTitle("Remove try..catch member blocks from scope: current " & sScopeName, False)

                            m_oStatus = New CEnvStatusBar
                            m_oStatus.Init(m_DteMain, 0, "Estimating...")
                            m_oStatus.Init(m_DteMain, oE.EstimateMembers(prjX), "")
                            ' Collects documents that the walk left open because their window was
                            ' not visible after editing.
                            m_OpenDocs = New COpenDocuments

                            Call Remove_FromProject(prjX)

                            oUndoContext.CloseContext()
                            m_oStatus.Clear()

                            m_owPane.AddTitle("Done", False)
                            m_owPane.AddSpace(False)
                            ' The open documents are listed only when the walk left at least one
                            ' open.
                            If m_OpenDocs.Count > 0 Then m_OpenDocs.Show("try...catch exception blocks removal")
                            Exit Sub

                        End If

                    ' Solution scope is refused with a warning and nothing is edited.
                    Case 4
                        '
                        '   ONLY AVAILABLE IN THE FULL VERSION!
                        oSupport = New CSuppGlobal
                        oSupport.ShowWarning("Try..catch removal at the 'entire solution' scope is not available in the evaluation version. Please choose a smaller scope.")
                        Exit Sub

                End Select


            Catch ex As Exception

                ' Exceptions from any branch are reported here; the outer Finally still clears the
                ' status bar.
                Utils.ExceptionMessage("Exception caught in SyvoRix.CodeSMART2008_2K5.ErrorHandling.BulkProcessor.RemoveFromScope", ex)

            End Try

        Finally

            ' Per-run helpers are released on every exit path.
            m_OpenDocs = Nothing
            m_oPI = Nothing

            If Not m_oStatus Is Nothing Then
                m_oStatus.Clear()
            End If

        End Try

    End Sub

#End Region

#Region "Insert Exception Handlers in scope"

    '***************************************************************************************************************************************************
    '* Description: For each Project Item....                                                           *'
    '***************************************************************************************************************************************************
    Private Sub Insert_InProject(ByVal prjX As Project, ByRef oTCHandler As TryCatchHandler)
        ' A stop request seen in an earlier item ends the walk before this project is entered.
        If m_bOperationStopped Then Exit Sub
        If prjX Is Nothing Then Exit Sub
        '
        If prjX.Kind.Equals("{66A26720-8FB5-11D2-AA7E-00C04F688DDE}") Then
            '
            Try
                ' Projects of the two kinds matched by these GUID strings are walked without a
                ' language check; any other project is walked only when its code model language is
                ' C# or VB.
                Call Insert_InProject_InProjectItems(prjX.ProjectItems, oTCHandler)
            Catch
            End Try
            '
        ElseIf prjX.Kind.Equals("{E24C65DC-7377-472b-9ABA-BC803B73C61A}") Then
            '
            Try
                Call Insert_InProject_InProjectItems(prjX.ProjectItems, oTCHandler)
            Catch
            End Try
            '
        Else
            Dim sLanguage As String = ""

            Try
                ' A code model that cannot be read leaves sLanguage unmatched by either language
                ' constant, so the project is skipped.
                sLanguage = prjX.CodeModel.Language
            Catch
            End Try


            If sLanguage.Equals(CodeModelLanguageConstants.vsCMLanguageCSharp) Or _
               sLanguage.Equals(CodeModelLanguageConstants.vsCMLanguageVB) Then

                Try
                    ' The shared handler is switched to this project's language before its items
                    ' are walked, so nested projects in another language get their own markers.
                    oTCHandler.LanguageName = sLanguage
                    Call Insert_InProject_InProjectItems(prjX.ProjectItems, oTCHandler)
                Catch
                End Try

            End If
        End If

    End Sub

    '***************************************************************************************************************************************************
    '* Description: For each File....                                                                  *'
    '***************************************************************************************************************************************************
    Private Sub Insert_InProject_InProjectItems(ByVal piXs As ProjectItems, ByVal oTCHandler As TryCatchHandler)
        ' Stops at once when a stop was requested or when a project has no item collection.
        If m_bOperationStopped Then Exit Sub
        If piXs Is Nothing Then Exit Sub


        Dim i As Integer
        Dim piX As ProjectItem
        Dim piXsI As ProjectItems

        Dim prjX As Project

        ' ProjectItems is indexed from 1 up to Count.
        For i = 1 To piXs.Count

            Try
                piX = piXs.Item(i)
            Catch
                piX = Nothing
            End Try

            ' Items excluded in the HKCU settings are skipped together with everything beneath
            ' them.
            If Not m_oPI.IsExceptedProjectItem(piX, m_AppSettings_HKCU) Then

                Try
                    ' An item with a SubProject is a nested project, for example one inside a
                    ' solution folder, and is walked as a project; reading SubProject can throw
                    ' and then counts as none.
                    prjX = piX.SubProject
                Catch
                    prjX = Nothing
                End Try

                If Not prjX Is Nothing Then
                    'this is a project.....
                    Call Insert_InProject(prjX, oTCHandler)
                    ' Leaves the loop as soon as a stop request was seen anywhere below.
                    If m_bOperationStopped Then Exit For
                Else
                    'this is a project item.....
                    If piX.Collection Is piXs Then
                        ' Only items that belong to this collection are processed; child items are
                        ' walked before the parent item itself.
                        piXsI = Nothing
                        piXsI = piX.ProjectItems

                        'this project item is also a master one!
                        If Not piXsI Is Nothing Then
                            If piXsI.Count > 0 Then
                                Call Insert_InProject_InProjectItems(piXsI, oTCHandler)
                                If m_bOperationStopped Then Exit For
                            End If
                        End If
                        ' The third argument False lets the file's line appear in the output pane.
                        Call Insert_InProjectItem(piX, oTCHandler, False)
                        If m_bOperationStopped Then Exit For
                    End If
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Adds blocks to every function of one file. The file is reused if already open in code view,
    ''' otherwise opened and later closed with save. Earlier blocks are deleted first through
    ''' RemoveBeforeInsertion, then each top-level code element gets the handler's default scheme,
    ''' and the document is reformatted only if something was inserted. Modified files opened in a
    ''' window that is not visible stay open and are added to m_OpenDocs.
    ''' </summary>
    Private Sub Insert_InProjectItem(ByVal piX As ProjectItem, ByVal oTCHandler As TryCatchHandler, Optional ByVal NoStatusToPane As Boolean = False)

        '
        Dim i, iTmp As Integer
        Dim ceXs As CodeElements = Nothing
        Dim bContinue As Boolean
        Dim jhScheme As HandlerScheme
        Dim epX As EditPoint
        Dim cfmX As FileCodeModel
        Dim FileName As String = ""
        Dim oWin As Window = Nothing
        Dim WasItClosed As Boolean = False
        '
        If Utils.IsOperationStopRequested() Then
            m_bOperationStopped = True
            Exit Sub
        End If

        Try


            Try
                ' A file with no code model leaves iTmp at 0 and is skipped without being opened.
                cfmX = piX.FileCodeModel
                ceXs = piX.FileCodeModel.CodeElements
                '
                iTmp = ceXs.Count
            Catch
            End Try

            If iTmp = 0 Then Exit Sub
            FileName = m_oSupp.GetStatusName(piX)

            Dim tdX As TextDocument = Nothing

            ' WasItClosed records that the window was opened here, so the method closes it again
            ' before leaving.
            If piX.IsOpen(EnvDTE.Constants.vsViewKindCode) Then

                Try
                    tdX = piX.Document.Object("")
                Catch
                End Try

            Else

                Try
                    oWin = piX.Open(EnvDTE.Constants.vsViewKindCode)
                    tdX = piX.Document.Object("")
                    WasItClosed = Not oWin Is Nothing
                Catch
                End Try

            End If

            If Not tdX Is Nothing Then

                If Not SyvoRix.CodeSMART2008_2K5.Utility.IdeSupport.InsureDocumentIsModifiable(m_DteMain, tdX.Parent) Then
                    MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                    ' A file that cannot be made modifiable is closed without saving if it was
                    ' opened here.
                    If WasItClosed Then oWin.Close(vsSaveChanges.vsSaveChangesNo)
                    Exit Sub
                End If

                ' Reset per file; any per-function insert sets it True, which triggers the
                ' reformat below.
                m_bDocumentModified = False
                Try
                    With tdX.Selection
                        .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset, False)
                    End With
                Catch
                End Try

                ' Deletes earlier blocks, only from functions whose settings are valid; that call
                ' may reformat the document and set m_bDocumentModified on its own.
                Call RemoveBeforeInsertion(1, tdX, Nothing)

                ' The default scheme is the parent scheme for every top-level element; there is no
                ' requested scheme at file level.
                jhScheme = oTCHandler.GetDefaultScheme
                '
                For i = iTmp To 1 Step -1
                    ' Elements are visited from last to first, with ShouldSmartFormat False, so
                    ' formatting happens once for the whole document.
                    Insert_InCodeEl(ceXs.Item(i), oTCHandler, jhScheme, Nothing, False, False)
                Next
                '
                If m_bDocumentModified Then
                    epX = tdX.StartPoint.CreateEditPoint
                    epX.SmartFormat(tdX.EndPoint)
                    ' A modified document whose window is not visible is kept open and added to
                    ' m_OpenDocs; clearing WasItClosed stops the close below, so it is listed to
                    ' the user at the end.
                    If m_bDocumentModified Then
                        If WasItClosed Then
                            If Not oWin.Visible Then
                                m_OpenDocs.Add(tdX.Parent.ProjectItem)
                                WasItClosed = False
                            End If
                        End If
                    End If
                End If

                ' Written once per file that could be edited.
                If Not NoStatusToPane Then m_owPane.AddLine("Inserted try..catch member blocks in: " & FileName, False)
            End If

            ' Files opened here are saved and closed, whether or not anything changed.
            If WasItClosed Then oWin.Close(vsSaveChanges.vsSaveChangesYes)
            '
        Catch
            ' Also on an exception a file opened here is saved and closed, so no hidden window
            ' stays behind.
            If WasItClosed Then oWin.Close(vsSaveChanges.vsSaveChangesYes)
        End Try
        '
    End Sub

    '***************************************************************************************************************************************************
    '* Description: Recursive method: if ceX represents a class, namespace or structure,                *'
    '*              redirects itself on every element until a Function/Sub/Constructor is encountered,   *'
    '*              then it redirects on Insert_InCodeEl_InCodeFunc(). If it's TOTALLY unknown          *'
    '*              (shouldn't happen!), bounces itself.                                                  *'
    '***************************************************************************************************************************************************
    Private Sub Insert_InCodeEl(ByVal ceX As CodeElement, ByVal oTCHandler As TryCatchHandler, ByVal ParentHandlerScheme As HandlerScheme, ByVal RequestedHandlerScheme As HandlerScheme, Optional ByVal ShouldSmartFormat As Boolean = False, Optional ByVal ChangeSchemeIfNeeded As Boolean = False)
        '
        '
        Dim jhScheme As HandlerScheme
        Dim i, iTmp As Integer
        '
        Dim ceXs As EnvDTE.CodeElements
        '----- Standard
        Dim cfX As EnvDTE.CodeFunction
        Dim ctX As EnvDTE.CodeClass
        Dim csX As EnvDTE.CodeStruct
        Dim cpX As EnvDTE.CodeProperty
        Dim cnsX As EnvDTE.CodeNamespace
        '
        Select Case ceX.Kind

            ' Classes and modules get their own scheme from the parent and requested schemes, and
            ' that scheme becomes the parent of every member; namespaces pass the parent scheme on
            ' unchanged, and properties compute a scheme for their accessors. Events and any other
            ' kind are left alone.
            Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                jhScheme = oTCHandler.GetScheme(ceX, ParentHandlerScheme, RequestedHandlerScheme, m_bShouldLookUpForParentHandler, False, True)
                ctX = ceX
                ceXs = ctX.Members
                '
                iTmp = ceXs.Count
                ' Members are visited from the last index to the first, the same order used at
                ' every level.
                For i = iTmp To 1 Step -1
                    Insert_InCodeEl(ceXs.Item(i), oTCHandler, jhScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                Next

            Case vsCMElement.vsCMElementStruct
                jhScheme = oTCHandler.GetScheme(ceX, ParentHandlerScheme, RequestedHandlerScheme, m_bShouldLookUpForParentHandler, False, True)
                csX = ceX
                ceXs = csX.Members
                '
                iTmp = ceXs.Count
                For i = iTmp To 1 Step -1
                    Insert_InCodeEl(ceXs.Item(i), oTCHandler, jhScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                Next

            Case vsCMElement.vsCMElementNamespace
                cnsX = ceX
                ceXs = cnsX.Members
                '
                iTmp = ceXs.Count
                For i = iTmp To 1 Step -1
                    Insert_InCodeEl(ceXs.Item(i), oTCHandler, ParentHandlerScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                Next

            ' Functions go to the VB or C# insert method by language; the status bar is advanced
            ' even when the function is skipped, and functions in other languages are neither
            ' processed nor counted.
            Case vsCMElement.vsCMElementFunction
                cfX = ceX
                Select Case ceX.Language
                    Case CodeModelLanguageConstants.vsCMLanguageVB
                        If Not LocalUtils.SkipThisFunction(cfX) Then
                            Call Insert_InCodeEl_InCodeFuncVB(cfX, oTCHandler, ParentHandlerScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                        End If
                        m_oStatus.IncrementOnly(1)
                    Case CodeModelLanguageConstants.vsCMLanguageCSharp
                        If Not LocalUtils.SkipThisFunction(cfX) Then
                            Call Insert_InCodeEl_InCodeFuncCS(cfX, oTCHandler, ParentHandlerScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                        End If
                        m_oStatus.IncrementOnly(1)
                End Select

            ' Events get no block.
            Case vsCMElement.vsCMElementEvent

            Case vsCMElement.vsCMElementProperty
                '===========================================================
                Dim cfSetter As CodeFunction = Nothing
                Dim cfGetter As CodeFunction = Nothing
                ' The property's own scheme is passed as the parent scheme to both accessors.
                jhScheme = oTCHandler.GetScheme(ceX, ParentHandlerScheme, RequestedHandlerScheme, m_bShouldLookUpForParentHandler, False, True)
                cpX = ceX
                Select Case ceX.Language
                    Case CodeModelLanguageConstants.vsCMLanguageVB
                        Try
                            ' A failing accessor lookup is swallowed and leaves the accessor
                            ' Nothing, so only existing accessors are processed and counted.
                            cfSetter = cpX.Setter
                        Catch
                        End Try

                        Try
                            cfGetter = cpX.Getter
                        Catch
                        End Try

                        ' The setter is handled before the getter, and each existing accessor
                        ' advances the status bar once, skipped or not.
                        If Not cfSetter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cfSetter) Then
                                Call Insert_InCodeEl_InCodeFuncVB(cfSetter, oTCHandler, jhScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                            End If
                        End If

                        If Not cfSetter Is Nothing Then
                            m_oStatus.IncrementOnly(1)
                        End If

                        If Not cfGetter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cfGetter) Then
                                Call Insert_InCodeEl_InCodeFuncVB(cfGetter, oTCHandler, jhScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                            End If
                        End If

                        If Not cfGetter Is Nothing Then
                            m_oStatus.IncrementOnly(1)
                        End If

                    ' Same order and counting as the VB branch, using the C# insert method.
                    Case CodeModelLanguageConstants.vsCMLanguageCSharp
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
                                Call Insert_InCodeEl_InCodeFuncCS(cfSetter, oTCHandler, jhScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                            End If
                        End If


                        If Not cfSetter Is Nothing Then
                            m_oStatus.IncrementOnly(1)
                        End If

                        If Not cfGetter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cfGetter) Then
                                Call Insert_InCodeEl_InCodeFuncCS(cfGetter, oTCHandler, jhScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                            End If
                        End If

                        If Not cfGetter Is Nothing Then
                            m_oStatus.IncrementOnly(1)
                        End If

                End Select
                '===========================================================
        End Select
    End Sub

    '***************************************************************************************************************************************************
    '* Description: It's the method in charge of a single Visual Basic Function/Sub/Constructor         *'
    '*              ceX insertion.                                                                        *'
    '***************************************************************************************************************************************************
    Private Sub Insert_InCodeEl_InCodeFuncVB(ByVal cfX As CodeFunction, ByVal oTCHandler As TryCatchHandler, ByVal ParentHandlerScheme As HandlerScheme, ByVal RequestedHandlerScheme As HandlerScheme, Optional ByVal ShouldSmartFormat As Boolean = False, Optional ByVal ChangeSchemeIfNeeded As Boolean = False)
        '
        Dim sHeader As String = ""
        Dim sFooter As String = ""
        Dim sOldHeader As String = ""
        Dim sOldFooter As String = ""
        Dim sRes As String = ""
        Dim epX As EditPoint
        Dim epEnd As EditPoint
        Dim epPre As EditPoint
        Dim epPost As EditPoint
        Dim jhScheme As HandlerScheme
        Dim bSkipSettingsCheck, bForcing, bCheckOK As Boolean
        Dim lLine As Integer
        Dim sLine, sPartialLine As String

        ' Adds a block to one VB function or accessor. The header goes at the start of the body
        ' and the footer at its end, inside Get or Set for accessors and after a MyBase.New or
        ' Me.New call for constructors. The footer is inserted before the header, and an earlier
        ' block is deleted first.
        If cfX Is Nothing Then Exit Sub

        If Not m_oStatus Is Nothing Then m_oStatus.SetText("Inserting in: " & cfX.FullName)

        ' When AreSettingsValid fails, bulk runs skip the function quietly; only a call with
        ' ShouldSmartFormat True asks the user, and a Yes makes GetScheme force a scheme.
        bSkipSettingsCheck = oTCHandler.AreSettingsValid(cfX)
        bForcing = False

        If Not bSkipSettingsCheck Then
            If Not ShouldSmartFormat Then
                Exit Sub
            Else
                If MsgBox("According to the current Try..Catch blocks insertion settings, this member should not have a Try..Catch block inserted." & Environment.NewLine & Environment.NewLine & _
                           "Should CodeSMART ignore these settings and try to insert a Try..Catch block?", _
                           MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
                bForcing = True
            End If
        End If

        ' Copied before any work, so the rest of the method sees the value the flag had on entry.
        bCheckOK = m_CheckIfFunctionSettingsAreOK
        jhScheme = oTCHandler.GetScheme(cfX, ParentHandlerScheme, RequestedHandlerScheme, m_bShouldLookUpForParentHandler, bForcing, True)

        If Not jhScheme.IsValid Then Exit Sub
        ' A scheme named "Skip" means the function should get no block.
        If jhScheme.Name.Equals("Skip") Then Exit Sub

        '-------------------------------------------------------------------------------------------------------------------------------
        '   DEFINE CODE LINES TO INSERT
        '-------------------------------------------------------------------------------------------------------------------------------
        '
        sHeader = TCCode_ParseAndEventuallyEncloseWithinMarkers(jhScheme.Header, cfX, S_VB_EHH_BEGIN, S_VB_EHH_END)
        ' The parsed header and footer end with a line break, so each is inserted as whole lines
        ' at the start of a line.
        sFooter = TCCode_ParseAndEventuallyEncloseWithinMarkers(jhScheme.Footer, cfX, S_VB_EHF_BEGIN, S_VB_EHF_END)
        '
        'look for previous header/footer. If found, remove it/them...
        If Not bCheckOK Then
            ' Deletes a block found between the markers, so a repeated insertion replaces rather
            ' than stacks.
            Call Insert_InCodeEl_RemovePreviousHeaderAndFooter(cfX)
        End If

        '   look for insertion points...
        epPre = Utils.GetStartPoint(cfX)
        ' epPre keeps the function start for formatting; epPost is a copy that is moved to the
        ' header insertion point.
        epPost = epPre.CreateEditPoint
        '
        Dim oLI As Utils.LineInfo = LocalUtils.GetFirstVbCodeLine(cfX, epPost)
        ' In VB a MyBase.New or Me.New call has to stay the first statement of a constructor, so
        ' the header goes on the next line and the footer at the end of the body.
        If oLI.PureCodeLine.StartsWith("MyBase.New(") OrElse oLI.PureCodeLine.StartsWith("Me.New(") Then
            epPost.LineDown()
            Utils.InsureItIsValidLine(epPost)
            epX = cfX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
        Else
            ' insertion point moved inside the accessor if "get" or "set" found
            epPost = cfX.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            '
            lLine = epPost.Line
            ' GetLines with the next line number as end returns only the first body line, which is
            ' compared in lower case without tabs or surrounding spaces.
            sLine = epPost.GetLines(lLine, lLine + 1).Replace(vbTab, "").ToLower.Trim
            ' Accessor body: the header goes after the Get line, and the loop walks down until a
            ' line starting with "end get". For lines "Get", "Return x", "End Get", epPost sits on
            ' "Return x" and epX stops at "End Get", so the footer lands just above it. If "end
            ' property" is met first, the footer point falls back to epPost.
            If sLine.Equals("get") Then
                epPost.MoveToLineAndOffset(lLine + 1, 1)
                lLine = epPost.Line
                epX = epPost.CreateEditPoint
                sPartialLine = epX.GetLines(lLine, lLine + 1).ToLower.Trim
                Do Until sPartialLine.ToLower.Trim.StartsWith("end get")
                    If sPartialLine.ToLower.StartsWith("end property") Then
                        epX = epPost
                        Exit Do
                    End If
                    epX.LineDown()
                    lLine = epX.Line
                    epX.MoveToLineAndOffset(lLine, 1)
                    sPartialLine = epX.GetLines(lLine, lLine + 1).ToLower
                Loop
            ElseIf sLine.StartsWith("set(") Then
                epPost.MoveToLineAndOffset(lLine + 1, 1)
                lLine = epPost.Line
                epX = epPost.CreateEditPoint
                sPartialLine = epX.GetLines(lLine, lLine + 1).ToLower.Trim
                Do Until sPartialLine.ToLower.Trim.StartsWith("end set")
                    If sPartialLine.ToLower.StartsWith("end property") Then
                        epX = epPost
                        Exit Do
                    End If
                    epX.LineDown()
                    lLine = epX.Line
                    epX.MoveToLineAndOffset(lLine, 1)
                    sPartialLine = epX.GetLines(lLine, lLine + 1).ToLower
                Loop
            Else
                ' Ordinary functions get the footer at the end point of the body.
                epX = cfX.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint
            End If
        End If
        '
        '   DO INSERTION...
        epX.StartOfLine()
        ' The footer is inserted first because it lies below the header point; inserting text
        ' below does not move epPost, while inserting the header first would shift the footer
        ' location.
        epX.Insert(sFooter)
        If Not m_bDocumentModified Then m_bDocumentModified = True

        ' epEnd marks the end of the inserted footer, so formatting covers the whole function
        ' including the new text.
        epEnd = epX.CreateEditPoint
        epPost.StartOfLine()
        epPost.Insert(sHeader)
        '
        '   SMART FORMATTING IF REQUESTED...
        If ShouldSmartFormat Then


            Try
                With epPost.Parent.Selection
                    .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset, False)
                End With

            Catch
            End Try

            ' Formatting runs only from the function start to the end of the footer, not over the
            ' whole document.
            epPre.SmartFormat(epEnd)

        End If

    End Sub

    '***************************************************************************************************************************************************
    '* Description: it's the method in charge of a single C# Function/Sub/Constructor ceX insertion.  *'
    '*              If the scheme is not valid or is "Skip", nothing is inserted in cfX.                  *'
    '***************************************************************************************************************************************************
    Private Sub Insert_InCodeEl_InCodeFuncCS(ByVal cfX As CodeFunction, ByVal oTCHandler As TryCatchHandler, ByVal ParentHandlerScheme As HandlerScheme, ByVal RequestedHandlerScheme As HandlerScheme, Optional ByVal ShouldSmartFormat As Boolean = False, Optional ByVal OnlyIfEventHandler As Boolean = False, Optional ByVal ChangeSchemeIfNeeded As Boolean = False)

        '
        Dim sHeader As String = ""
        Dim sFooter As String = ""
        Dim epX As EditPoint = Nothing
        Dim epEnd As EditPoint
        Dim epPre As EditPoint
        Dim epPost As EditPoint
        Dim jhScheme As HandlerScheme
        Dim bCheckOK As Boolean
        ' Flag snapshot taken on entry, as in the VB method.
        bCheckOK = m_CheckIfFunctionSettingsAreOK
        '
        If cfX Is Nothing Then Exit Sub
        If Not m_oStatus Is Nothing Then m_oStatus.SetText("Inserting in: " & cfX.FullName)

        ' Every failure in this method is swallowed, so a function whose insertion points cannot
        ' be found is left as it is, or with only the footer if the header insertion fails.
        Try

            ' Unlike the VB method, invalid settings always skip the function without asking the
            ' user.
            If Not oTCHandler.AreSettingsValid(cfX) Then Exit Sub

            '   searching and defining insertion points...
            jhScheme = oTCHandler.GetScheme(cfX, ParentHandlerScheme, RequestedHandlerScheme, m_bShouldLookUpForParentHandler, False, True)
            '   specified scheme does not exist or skipped...
            If Not jhScheme.IsValid Then Exit Sub
            If jhScheme.Name.Equals("Skip") Then Exit Sub
            '
            sHeader = TCCode_ParseAndEventuallyEncloseWithinMarkers(jhScheme.Header, cfX, S_CS_EHH_BEGIN, S_CS_EHH_END)
            sFooter = TCCode_ParseAndEventuallyEncloseWithinMarkers(jhScheme.Footer, cfX, S_CS_EHF_BEGIN, S_CS_EHF_END)
            '
            If Not bCheckOK Then
                Call Insert_InCodeEl_RemovePreviousHeaderAndFooter(cfX)
            End If

            '-------------------------------------------------------------------------------------------------------------------------------
            '   DEFINE CODE LINES TO INSERT
            '-------------------------------------------------------------------------------------------------------------------------------
            '
            epPre = Utils.GetStartPoint(cfX)
            epPost = epPre.CreateEditPoint
            '
            'look for insertion points...
            CsFunctionPoints.GetStartAndEndPoints(cfX, epPost, epX)

            ' GetStartAndEndPoints places epPost at the header position and epX at the footer
            ' position; epX starts as Nothing, so if it is not set the Insert throws and the
            ' function stays unchanged. The footer goes in first so the header point does not
            ' move.
            epX.Insert(sFooter)
            If Not m_bDocumentModified Then m_bDocumentModified = True

            epEnd = epX.CreateEditPoint
            epPost.Insert(sHeader)

            '
            '   SMART FORMATTING IF REQUESTED...
            If ShouldSmartFormat Then
                ' Formats from the function start to the end of the new footer.
                epPre.SmartFormat(epEnd)
            End If
        Catch
        End Try
    End Sub

    '***********************************************************************************************************************
    '* Description: Case of C# and VB
    '***********************************************************************************************************************
    Private Function TCCode_ParseAndEventuallyEncloseWithinMarkers(ByVal sCodeFromTemplate As String, ByVal cfX As CodeFunction, ByVal sBeginMarker As String, ByVal sEndMarker As String) As String
        '
        Dim bUseComments As Boolean = m_Settings.bInsertCSComments
        ' Uses the bInsertCSComments setting for both languages. With it on the result is the
        ' begin marker, a CRLF, the parsed text, then the end marker and CRLF; the end marker
        ' follows the parsed text directly, so it is on its own line only if that text ends with
        ' CRLF. With it off the result is the parsed text plus a CRLF, unless the text already
        ' ends with one. For parsed text "Try" with comments off, the result is "Try" followed by
        ' CRLF.
        Dim sRes As String
        '
        sRes = m_oParamParser.ParseCodeFunction(sCodeFromTemplate, cfX, True, True)
        '
        TCCode_ParseAndEventuallyEncloseWithinMarkers = CStr(IIf(bUseComments, sBeginMarker & vbCrLf, "")) & sRes & CStr(IIf(bUseComments, sEndMarker & vbCrLf, CStr(IIf(sRes.EndsWith(vbCrLf), "", vbCrLf))))
        '
    End Function


    '******************************************************************************************************'
    '* Description: If Try...Catch blocks already exists, in cfX, remove them. Actually, this is going   *'
    '*              to avoid double-insertions.                                                           *'
    '******************************************************************************************************'
    Private Sub Insert_InCodeEl_RemovePreviousHeaderAndFooter(ByVal cfX As CodeFunction)

        ' A block is deleted only when all four markers are found in range; otherwise the function
        ' is left unchanged.
        Dim tcbHF As TryCatchBlock = LookForHeaderAndFooter(cfX)
        If Not tcbHF.bIsOK Then Exit Sub
        '

        tcbHF.epHeaderEnd.StartOfLine()
        ' Both end points are moved to the start of the next line, so each deletion takes the end
        ' marker's line break with it and leaves no blank line.
        tcbHF.epHeaderEnd.LineDown(1)
        '
        tcbHF.epFooterEnd.StartOfLine()
        tcbHF.epFooterEnd.LineDown(1)
        '
        tcbHF.epFooterStart.Delete(tcbHF.epFooterEnd)
        tcbHF.epHeaderStart.Delete(tcbHF.epHeaderEnd)
        '-------------------------------------------------------------------------------------------------------------------------------
        If (cfX.Language = CodeModelLanguageConstants.vsCMLanguageCSharp) And ((cfX.FunctionKind = vsCMFunction.vsCMFunctionPropertyGet) Or (cfX.FunctionKind = vsCMFunction.vsCMFunctionPropertySet)) Then
            Dim ctX As CodeClass
            Dim cpX As CodeProperty = cfX.Parent
            ctX = cpX.Parent
            Dim ceXs As CodeElements = ctX.Members
        End If
        '-------------------------------------------------------------------------------------------------------------------------------
    End Sub

    '***************************************************************************************************************************************************
    '* Description: Recognizes the header and footer markers in cfX.                                    *'
    '* Note: if they are not found, the returned Try..Catch Block has bIsOK set to False.               *'
    '***************************************************************************************************************************************************
    Private Function LookForHeaderAndFooter(ByVal cfX As CodeFunction) As TryCatchBlock

        ' Finds the four marker comments of an earlier block inside one function. The search range
        ' runs from the body start, or the line after Get or Set for VB accessors, to the function
        ' end, or the End Get or End Set line for accessors. Header begin, header end, footer
        ' begin and footer end are searched in that order, each search starting where the last
        ' match ended, and each must lie within the range. bIsOK is True only when all four are
        ' found.
        Dim vsFOption As vsFindOptions

        Dim epHeaderStart As EditPoint
        Dim epHeaderEnd As EditPoint

        Dim epMidStart As EditPoint
        Dim epObjStart As EditPoint


        Dim iV1, iV2 As Integer

        Dim tcbHF As TryCatchBlock

        Dim sPartialCodeFirst, sPartialCodeScd As String
        Dim sHeaderBegin, sHeaderEnd, sFooterBegin, sFooterEnd, sLine, sMid As String

        ' Starts as not found, so every early return reports no block.
        tcbHF.bIsOK = False

        sHeaderBegin = ""
        sHeaderEnd = ""
        sFooterBegin = ""
        sFooterEnd = ""
        sLine = ""
        sMid = ""

        epObjStart = Nothing

        If cfX Is Nothing Then
            LookForHeaderAndFooter = tcbHF
            Exit Function
        End If

        Select Case cfX.Language
            Case CodeModelLanguageConstants.vsCMLanguageVB

                sHeaderBegin = S_VB_EHH_BEGIN
                sHeaderEnd = S_VB_EHH_END
                sFooterBegin = S_VB_EHF_BEGIN
                sFooterEnd = S_VB_EHF_END

            Case CodeModelLanguageConstants.vsCMLanguageCSharp
                sHeaderBegin = S_CS_EHH_BEGIN
                sHeaderEnd = S_CS_EHH_END
                sFooterBegin = S_CS_EHF_BEGIN
                sFooterEnd = S_CS_EHF_END

            ' Languages other than VB and C# have no markers and return not found.
            Case Else
                LookForHeaderAndFooter = tcbHF
                Exit Function

        End Select

        Dim sVBFunctionProperty As String = ""

        If cfX.Language = CodeModelLanguageConstants.vsCMLanguageVB Then
            epHeaderStart = cfX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint()
            iV1 = epHeaderStart.Line
            sVBFunctionProperty = epHeaderStart.GetLines(iV1, iV1 + 1).Replace(vbTab, "").ToLower.Trim
            ' For VB accessors the search starts on the line after Get or Set, where the header
            ' was inserted.
            If sVBFunctionProperty.StartsWith("set(") OrElse sVBFunctionProperty.Equals("get") Then
                epHeaderStart.MoveToLineAndOffset(iV1 + 1, 1)
            Else
                epHeaderStart = Utils.GetStartPoint(cfX)
            End If
        Else
            epHeaderStart = Utils.GetStartPoint(cfX)
        End If

        ' vsFOption starts at zero, so whole-word matching is the only option set.
        vsFOption = vsFOption Or vsFindOptions.vsFindOptionsMatchWholeWord

        iV1 = epHeaderStart.Line
        ' FindPattern moves epHeaderStart to the start of each match and puts its end into
        ' epMidStart; the next search then starts from epMidStart.
        epMidStart = epHeaderStart.CreateEditPoint
        If cfX.Language = CodeModelLanguageConstants.vsCMLanguageVB Then
            iV2 = epMidStart.Line

            epObjStart = epMidStart.CreateEditPoint()
            sPartialCodeScd = epObjStart.GetLines(iV2, iV2 + 1).Replace(vbTab, "").ToLower.Trim
            ' The range end for a Set accessor is the End Set line, found by walking down line by
            ' line; if "end property" comes first, the end is set back to the accessor's first
            ' body line.
            If sVBFunctionProperty.StartsWith("set(") Then
                Do Until sPartialCodeScd.ToLower.Trim.StartsWith("end set")
                    If sPartialCodeScd.ToLower.StartsWith("end property") Then
                        iV2 = epMidStart.Line
                        Exit Do
                    End If
                    epObjStart.LineDown()
                    iV2 = epObjStart.Line
                    epObjStart.MoveToLineAndOffset(iV2, 1)
                    sPartialCodeScd = epObjStart.GetLines(iV2, iV2 + 1).ToLower.Trim
                Loop
                iV2 = epObjStart.Line
            ElseIf sVBFunctionProperty.Equals("get") Then
                Do Until sPartialCodeScd.ToLower.Trim.StartsWith("end get")
                    If sPartialCodeScd.ToLower.StartsWith("end property") Then
                        iV2 = epMidStart.Line
                        Exit Do
                    End If
                    epObjStart.LineDown()
                    iV2 = epObjStart.Line
                    epObjStart.MoveToLineAndOffset(iV2, 1)
                    sPartialCodeScd = epObjStart.GetLines(iV2, iV2 + 1).ToLower.Trim
                Loop
                iV2 = epObjStart.Line
            Else
                ' For ordinary VB functions the range ends on the function's last line.
                iV2 = cfX.EndPoint.Line
            End If
        Else
            iV2 = cfX.EndPoint.Line
        End If
        '
        If epHeaderStart.FindPattern(sHeaderBegin, vsFOption, epMidStart) Then
            ' A match before the range start or ending after the range end is ignored, so markers
            ' of neighbouring functions are not taken.
            If (epHeaderStart.Line >= iV1) And (epMidStart.Line <= iV2) Then


                tcbHF.epHeaderStart = epHeaderStart.CreateEditPoint
                '
                epHeaderStart.MoveToPoint(epMidStart)
                If epHeaderStart.FindPattern(sHeaderEnd, vsFOption, epMidStart) Then
                    If (epHeaderStart.Line >= iV1) And (epMidStart.Line <= iV2) Then
                        ' Moving past the marker text puts epHeaderEnd after the end marker, so
                        ' deleting up to it removes the marker line.
                        epHeaderStart.CharRight(sHeaderEnd.Length)
                        tcbHF.epHeaderEnd = epHeaderStart.CreateEditPoint
                        '
                        epHeaderStart.MoveToPoint(epMidStart)
                        If epHeaderStart.FindPattern(sFooterBegin, vsFOption, epMidStart) Then
                            If (epHeaderStart.Line >= iV1) And (epMidStart.Line <= iV2) Then
                                tcbHF.epFooterStart = epHeaderStart.CreateEditPoint
                                '
                                epHeaderStart.MoveToPoint(epMidStart)
                                If epHeaderStart.FindPattern(sFooterEnd, vsFOption, epMidStart) Then
                                    If (epHeaderStart.Line >= iV1) And (epMidStart.Line <= iV2) Then
                                        epHeaderStart.CharRight(sFooterEnd.Length)
                                        ' The footer end reuses the search edit point itself
                                        ' rather than a copy, since no more searching follows.
                                        tcbHF.epFooterEnd = epHeaderStart
                                        tcbHF.bIsOK = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        '
        LookForHeaderAndFooter = tcbHF
    End Function

#End Region

#Region "Remove Exception Handlers Methods"

    '***************************************************************************************************************************************************
    '* Description: For each Project Item....                                                           *'
    '***************************************************************************************************************************************************
    Private Sub Remove_FromProject(ByVal prjX As Project)
        ' Same project walk as Insert_InProject, but with no handler to pass down; stop requests
        ' and missing projects end it at once.
        If m_bOperationStopped Then Exit Sub
        '
        If prjX Is Nothing Then Exit Sub
        '
        If prjX.Kind.Equals("{66A26720-8FB5-11D2-AA7E-00C04F688DDE}") Then
            '
            Try
                ' Projects of the two kinds matched by these GUID strings are walked without a
                ' language check; any other project only when its code model is C# or VB.
                Call Remove_FromProject_FromProjectItems(prjX.ProjectItems)
            Catch
            End Try
            '
        ElseIf prjX.Kind.Equals("{E24C65DC-7377-472b-9ABA-BC803B73C61A}") Then
            '
            Try
                Call Remove_FromProject_FromProjectItems(prjX.ProjectItems)
            Catch
            End Try
            '
        Else
            Dim sLanguage As String = ""
            '
            Try
                ' A code model that cannot be read leaves the language unmatched, and the project
                ' is skipped.
                sLanguage = prjX.CodeModel.Language
            Catch
            End Try

            If sLanguage.Equals(CodeModelLanguageConstants.vsCMLanguageCSharp) Or _
               sLanguage.Equals(CodeModelLanguageConstants.vsCMLanguageVB) Then
                '
                Try
                    Call Remove_FromProject_FromProjectItems(prjX.ProjectItems)
                Catch
                End Try
            End If
        End If

    End Sub

    '***************************************************************************************************************************************************
    '* Description: For each File....                                                                  *'
    '***************************************************************************************************************************************************
    Private Sub Remove_FromProject_FromProjectItems(ByVal piXs As ProjectItems)
        ' Mirrors Insert_InProject_InProjectItems: excluded items are skipped, nested projects are
        ' walked as projects, and child items go before their parent item.
        If m_bOperationStopped Then Exit Sub
        If piXs Is Nothing Then Exit Sub
        '
        Dim i As Integer
        Dim piX As ProjectItem
        '
        Dim piXsI As ProjectItems
        Dim prjX As Project
        '
        For i = 1 To piXs.Count

            Try
                ' An item that cannot be read becomes Nothing and is then passed to the exclusion
                ' check.
                piX = piXs.Item(i)
            Catch
                piX = Nothing
            End Try

            If Not m_oPI.IsExceptedProjectItem(piX, m_AppSettings_HKCU) Then

                Try
                    prjX = piX.SubProject
                Catch
                    prjX = Nothing
                End Try

                If Not prjX Is Nothing Then
                    Call Remove_FromProject(prjX)
                    If m_bOperationStopped Then Exit For
                Else
                    ' Only items that belong to this collection are processed.
                    If piX.Collection Is piXs Then

                        piXsI = Nothing
                        piXsI = piX.ProjectItems
                        'this project item is also a master one!
                        If Not piXsI Is Nothing Then

                            If piXsI.Count > 0 Then
                                Call Remove_FromProject_FromProjectItems(piXsI)

                                If m_bOperationStopped Then Exit For

                            End If
                        End If

                        ' DisplayStatusBar True, so the status bar advances for each function and
                        ' the file is reported in the output pane.
                        Call Remove_FromProjectItem(piX, True, False)

                        If m_bOperationStopped Then Exit For

                    End If
                End If

            End If

        Next
        '
    End Sub

    ''' <summary>
    ''' Deletes earlier blocks from every function of one file. A file opened here is closed with
    ''' save afterwards, unless it was modified and its window is not visible, in which case it is
    ''' kept open and added to m_OpenDocs. DisplayStatusBar False makes every element use NoStatus
    ''' and writes no output-pane line.
    ''' </summary>
    Private Sub Remove_FromProjectItem(ByVal piX As ProjectItem, Optional ByVal DisplayStatusBar As Boolean = True, Optional ByVal NoStatusToPane As Boolean = False)
        Dim i, iTmp As Integer
        Dim ceXs As CodeElements = Nothing
        Dim bContinue As Boolean
        Dim epX As EditPoint
        Dim cfmX As FileCodeModel
        Dim FileName As String = ""
        Dim sLanguage As String = ""

        ' The stop flag set here ends the project walks after this item.
        If Utils.IsOperationStopRequested() Then
            m_bOperationStopped = True
            Exit Sub
        End If

        Try


            Try
                cfmX = piX.FileCodeModel
                ceXs = piX.FileCodeModel.CodeElements
                '
                iTmp = ceXs.Count
                sLanguage = piX.FileCodeModel.Language
            Catch
            End Try

            ' Files with no code model or no code elements are skipped without being opened.
            If iTmp = 0 Then Exit Sub
            FileName = m_oSupp.GetStatusName(piX)

            Dim oWin As Window = Nothing
            Dim tdX As TextDocument = Nothing
            Dim WasItClosed As Boolean = False

            ' WasItClosed records that the window was opened here, so it is closed again at the
            ' end.
            If piX.IsOpen(EnvDTE.Constants.vsViewKindCode) Then

                Try
                    tdX = piX.Document.Object("")
                Catch
                End Try

            Else

                Try
                    oWin = piX.Open(EnvDTE.Constants.vsViewKindCode)
                    tdX = piX.Document.Object("")
                    WasItClosed = Not oWin Is Nothing
                Catch
                End Try

            End If


            If Not tdX Is Nothing Then

                If Not SyvoRix.CodeSMART2008_2K5.Utility.IdeSupport.InsureDocumentIsModifiable(m_DteMain, tdX.Parent) Then
                    MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                    ' A file opened here that cannot be made modifiable is closed without saving.
                    If WasItClosed Then oWin.Close(vsSaveChanges.vsSaveChangesNo)
                    Exit Sub
                End If

                Try
                    With tdX.Selection
                        .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset, False)
                    End With
                Catch
                End Try

                ' Reset per file; Remove_FromCodeEl_FromCodeFunc sets it when a block is deleted,
                ' which triggers the reformat below.
                m_bDocumentModified = False

                For i = iTmp To 1 Step -1
                    ' Elements are visited from last to first, so deletions in later elements
                    ' happen before earlier ones are searched.
                    Remove_FromCodeEl(ceXs.Item(i), Not DisplayStatusBar)
                Next

                If m_bDocumentModified Then
                    epX = tdX.StartPoint.CreateEditPoint
                    epX.SmartFormat(tdX.EndPoint)
                    ' A modified document whose window is not visible is kept open and listed in
                    ' m_OpenDocs rather than closed.
                    If m_bDocumentModified Then
                        If WasItClosed Then
                            If Not oWin.Visible Then
                                m_OpenDocs.Add(tdX.Parent.ProjectItem)
                                WasItClosed = False
                            End If
                        End If
                    End If
                End If
                ' Only when the status bar is shown and the pane is not suppressed does the file
                ' get an output-pane line.
                If DisplayStatusBar And Not NoStatusToPane Then m_owPane.AddLine("Removed try..catch member blocks from: " & FileName, False)
            End If

            ' Files opened here are saved and closed, changed or not.
            If WasItClosed Then oWin.Close(vsSaveChanges.vsSaveChangesYes)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Walks a code element the same way as Insert_InCodeEl, without schemes. Classes, modules,
    ''' structs and namespaces recurse into their members from last to first; functions and property
    ''' accessors go to Remove_FromCodeEl_FromCodeFunc unless SkipThisFunction rejects them; any
    ''' other kind is left alone. With NoStatus True the status bar is neither advanced nor given
    ''' text.
    ''' </summary>
    Private Sub Remove_FromCodeEl(ByVal ceX As CodeElement, Optional ByVal NoStatus As Boolean = False)
        '
        Dim i, iTmp As Integer
        '
        Dim ceXs As EnvDTE.CodeElements
        '----- Standard
        Dim cfX As EnvDTE.CodeFunction
        Dim ctX As EnvDTE.CodeClass
        Dim csX As EnvDTE.CodeStruct
        Dim cpX As EnvDTE.CodeProperty
        Dim cnsX As EnvDTE.CodeNamespace
        '
        Select Case ceX.Kind

            Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                ctX = ceX
                ceXs = ctX.Members
                '
                iTmp = ceXs.Count
                For i = iTmp To 1 Step -1
                    Remove_FromCodeEl(ceXs.Item(i), NoStatus)
                Next

            Case vsCMElement.vsCMElementStruct
                csX = ceX
                ceXs = csX.Members
                '
                iTmp = ceXs.Count
                For i = iTmp To 1 Step -1
                    Remove_FromCodeEl(ceXs.Item(i), NoStatus)
                Next

            Case vsCMElement.vsCMElementNamespace
                cnsX = ceX
                ceXs = cnsX.Members
                '
                iTmp = ceXs.Count
                For i = iTmp To 1 Step -1
                    Remove_FromCodeEl(ceXs.Item(i), NoStatus)
                Next

            ' Functions advance the status bar whether or not they were skipped, matching the
            ' insertion walk.
            Case vsCMElement.vsCMElementFunction
                cfX = ceX
                Select Case ceX.Language
                    Case CodeModelLanguageConstants.vsCMLanguageVB
                        If Not LocalUtils.SkipThisFunction(cfX) Then
                            Call Remove_FromCodeEl_FromCodeFunc(cfX, NoStatus)
                        End If
                        If Not NoStatus Then
                            m_oStatus.IncrementOnly(1)
                        End If
                    Case CodeModelLanguageConstants.vsCMLanguageCSharp
                        If Not LocalUtils.SkipThisFunction(cfX) Then
                            Call Remove_FromCodeEl_FromCodeFunc(cfX, NoStatus)
                        End If
                        If Not NoStatus Then
                            m_oStatus.IncrementOnly(1)
                        End If
                End Select

            Case vsCMElement.vsCMElementProperty
                cpX = ceX
                Select Case ceX.Language
                    Case CodeModelLanguageConstants.vsCMLanguageVB
                        ' VB accessors are read directly; the status bar advances only for
                        ' accessors that were not skipped.
                        If Not cpX.Setter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cpX.Setter) Then
                                Call Remove_FromCodeEl_FromCodeFunc(cpX.Setter, NoStatus)
                                If Not NoStatus Then
                                    m_oStatus.IncrementOnly(1)
                                End If
                            End If
                        End If
                        If Not cpX.Getter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cpX.Getter) Then
                                Call Remove_FromCodeEl_FromCodeFunc(cpX.Getter, NoStatus)
                                If Not NoStatus Then
                                    m_oStatus.IncrementOnly(1)
                                End If
                            End If
                        End If

                    Case CodeModelLanguageConstants.vsCMLanguageCSharp
                        Dim cfGetter As CodeFunction = Nothing
                        Dim cfSetter As CodeFunction = Nothing
                        ' C# accessors are read inside Try blocks, so a failing lookup counts as a
                        ' missing accessor.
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
                                Call Remove_FromCodeEl_FromCodeFunc(cpX.Setter, NoStatus)
                                If Not NoStatus Then
                                    m_oStatus.IncrementOnly(1)
                                End If
                            End If
                        End If

                        If Not cfGetter Is Nothing Then
                            If Not LocalUtils.SkipThisFunction(cpX.Getter) Then
                                Call Remove_FromCodeEl_FromCodeFunc(cpX.Getter, NoStatus)
                                If Not NoStatus Then
                                    m_oStatus.IncrementOnly(1)
                                End If
                            End If
                        End If


                End Select

        End Select
    End Sub

    '***************************************************************************************************************************************************
    '* Description: it's the method in charge of a single Function/Sub/Constructor.                    *'
    '***************************************************************************************************************************************************
    Private Sub Remove_FromCodeEl_FromCodeFunc(ByVal cfX As CodeFunction, Optional ByVal NoStatus As Boolean = False)
        '
        Dim jhScheme As HandlerScheme
        ' Deletes the block of one function. A handler built for the function's language reads its
        ' scheme with parent lookup on; an invalid scheme or one named "Skip" keeps the block.
        ' While RemoveBeforeInsertion runs, a function whose settings fail AreSettingsValid also
        ' keeps its block.
        Dim oTC As TryCatchHandler
        Dim tcbHF As TryCatchBlock
        '
        If cfX Is Nothing Then Exit Sub
        oTC = New TryCatchHandler(m_DteMain, m_DbServer.gDbTeam, m_Settings, cfX.Language)
        ' The parent-lookup argument is fixed to True here, independent of
        ' m_bShouldLookUpForParentHandler.
        jhScheme = oTC.GetScheme(cfX, Nothing, Nothing, True, False, True)
        oTC = Nothing
        '
        If Not jhScheme.IsValid Then Exit Sub
        If jhScheme.IsValid And jhScheme.Name.Equals("Skip") Then Exit Sub
        If Not NoStatus Then
            If Not m_oStatus Is Nothing Then m_oStatus.SetText("Removing from: " & cfX.FullName)
        End If

        ' Nothing is deleted unless all four markers are found in the function's range.
        tcbHF = LookForHeaderAndFooter(cfX)
        If tcbHF.bIsOK Then

            ' The settings check is made only during the pre-insertion pass, so a plain removal
            ' deletes blocks whatever the insertion settings say.
            If m_CheckIfFunctionSettingsAreOK Then

                Dim oTCHandler As TryCatchHandler = New TryCatchHandler(m_DteMain, m_DbServer.gDbTeam, m_Settings, cfX.Language)
                Dim bSkipSettingsCheck As Boolean = oTCHandler.AreSettingsValid(cfX)
                oTCHandler = Nothing
                If Not bSkipSettingsCheck Then Exit Sub

            End If

            ' Same deletion sequence as Insert_InCodeEl_RemovePreviousHeaderAndFooter: end points
            ' moved to the next line start, footer deleted before header.
            tcbHF.epHeaderEnd.StartOfLine()
            tcbHF.epHeaderEnd.LineDown(1)
            '
            tcbHF.epFooterEnd.StartOfLine()
            tcbHF.epFooterEnd.LineDown(1)
            '
            tcbHF.epFooterStart.Delete(tcbHF.epFooterEnd)
            tcbHF.epHeaderStart.Delete(tcbHF.epHeaderEnd)
            '
            If Not m_bDocumentModified Then
                ' Tells the per-file method that the document changed and should be reformatted.
                m_bDocumentModified = True
            End If

        End If
    End Sub

#End Region

End Class
