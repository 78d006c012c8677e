' Adds and removes marker-delimited exception-handling header and footer text around the bodies of
' VB and C# functions and property accessors, working through the IDE's code model at member,
' class, document or project scope. The public entry points settle a numeric scope code and a
' scheme. InsertInScope or RemoveFromScope then opens an undo context and a status bar and walks
' projects, project items and code elements recursively down to single functions. Before text is
' inserted, blocks already found between the comment markers are removed, so running it again
' replaces earlier blocks instead of stacking new ones, and each document that changed is
' smart-formatted afterwards. The walkers share instance state: the status bar, the parameter
' parser, the output pane, the open-document list, a per-file modified flag, a stop flag, and a
' flag that changes how removal filters members during the clean-up before insertion.
Option Strict Off
Option Explicit On

Imports EnvDTE

Imports Ax = SolvaRen
Imports CsEHNet = AxCsEHNet2K3
Imports CsGlbConst = SyvoRix.CodeSMART2008_2K3.ErrorHandling.GlobalConsts
Imports CsUtl = SyvoRix.CodeSMART2008_2K3.Globals.Utils
Imports Utl = SyvoRix.Utility.IdeSupport

''' <summary>
''' Settings and the database server given to the constructor are kept for the object's lifetime.
''' The output pane, the status bar and the open-document list are rebuilt at the start of each
''' scope run. Insertion also rebuilds the parameter parser and re-reads the settings from the
''' registry.
''' </summary>
Public Class BulkProcessor

    ''' <summary>
    ''' Rebuilt at the start of every scope run. Project-scope runs write a title to it, then one
    ''' line per processed file, then a closing title.
    ''' </summary>
    Private m_owPane As Ax.COutputPane

    ''' <summary>
    ''' These VB markers are written around inserted header and footer text only when
    ''' bInsertCSComments is on. LookForHeaderAndFooter searches for exactly these strings, so if
    ''' they change, blocks inserted earlier can no longer be found or removed.
    ''' </summary>
    Private Const S_VB_EHH_BEGIN As String = "'<EhHeader>"
    Private Const S_VB_EHH_END As String = "'</EhHeader>"
    Private Const S_VB_EHF_BEGIN As String = "'<EhFooter>"
    Private Const S_VB_EHF_END As String = "'</EhFooter>"
    ''' <summary>
    ''' The C# counterparts of the VB markers above, selected by the function's code-model language
    ''' in LookForHeaderAndFooter.
    ''' </summary>
    Private Const S_CS_EHH_BEGIN As String = "//<EhHeader>"
    Private Const S_CS_EHH_END As String = "//</EhHeader>"
    Private Const S_CS_EHF_BEGIN As String = "//<EhFooter>"
    Private Const S_CS_EHF_END As String = "//</EhFooter>"

    ' The following variables are passed to this object's constructor
    Private m_DteMain As DTE
    Private m_AddinMain As AddIn
    Private m_AppSettings_HKCU As Ax.CAppSettings
    Private m_AppSettings_HKLM As Ax.CAppSettings
    Private m_DbServer As Globals.DbServer

    ''' <summary>
    ''' Cleared before each file or scope walk and set by any insertion or removal. It decides
    ''' whether a file gets a smart-format pass and whether a hidden window is kept open and
    ''' recorded in m_OpenDocs.
    ''' </summary>
    Private m_bDocumentModified As Boolean
    ''' <summary>
    ''' Raised only while a document-scope walk runs, then lowered again right after it.
    ''' </summary>
    Private m_bUpdateStatus As Boolean

    ''' <summary>
    ''' Passed to each GetScheme call as the look-up-in-parents switch. Member scope sets it True.
    ''' Class scope sets it True only to resolve the class's own scheme and then turns it off.
    ''' Document and project scopes keep it False.
    ''' </summary>
    Private m_bShouldLookUpForParentHandler As Boolean

    ''' <summary>
    ''' The scheme the user chose in Insert. Member scope passes it as the requested scheme, and
    ''' class scope uses it to resolve the class scheme. InsertUnattended never assigns it, so it
    ''' keeps whatever the last Insert stored, or its default value.
    ''' </summary>
    Private m_HScheme As HandlerScheme
    ''' <summary>
    ''' Holds the last scope and scheme data. Scope values used here: -1 nothing chosen, 0 member, 1
    ''' document, 3 project, 4 solution, 5 class.
    ''' </summary>
    Private m_tcbRet As CsEHNet.TCBulkRet
    ''' <summary>
    ''' Read from the HKCU settings in the constructor and again at the start of every insertion
    ''' run. Every TryCatchHandler built in this class receives it.
    ''' </summary>
    Private m_Settings As TryCatchSettings

    ''' <summary>
    ''' Collects project items that were opened in hidden windows and then modified, so they can be
    ''' shown to the user at the end of a project-scope run.
    ''' </summary>
    Private m_OpenDocs As Ax.COpenDocuments

    ''' <summary>
    ''' Exists only while InsertInScope runs: it is created at the start and set to Nothing in its
    ''' Finally. TCCode_ParseAndEventuallyEncloseWithinMarkers depends on it, so the insertion
    ''' helpers must only run from inside InsertInScope.
    ''' </summary>
    Private m_oParamParser As Ax.CParamParser
    ''' <summary>
    ''' Progress bar for the current run. The walkers call IncrementOnly on it once per function or
    ''' accessor they visit, except where a NoStatus switch suppresses this.
    ''' </summary>
    Private m_oStatus As Ax.CEnvStatusBar

    ''' <summary>
    ''' True only while RemoveBeforeInsertion runs. While it is set, Remove_FromCodeEl_FromCodeFunc
    ''' removes a block only from members whose settings AreSettingsValid accepts. The insert
    ''' helpers read it to decide whether to strip a member's previous block themselves.
    ''' </summary>
    Private m_CheckIfFunctionSettingsAreOK As Boolean

    ''' <summary>
    ''' Used only to turn project items into display names for the status bar and the output pane.
    ''' </summary>
    Private m_oSupp As Ax.CSuppGlobal = New Ax.CSuppGlobal

    ''' <summary>
    ''' Set when a file-level walker sees CsUtl.IsOperationStopRequested. Every project and item
    ''' walker checks it to break out of its loop early. Each scope run resets it.
    ''' </summary>
    Private m_bOperationStopped As Boolean

#Region "Constructor"
    '======================================================================

    Public Sub New(ByVal DteObject As DTE, _
            ByVal AddinObject As AddIn, _
            ByVal AppSettingsObject_HKCU As Ax.CAppSettings, _
            ByVal AppSettingsObject_HKLM As Ax.CAppSettings, _
            ByVal DbServerObject As Globals.DbServer)

        m_DteMain = DteObject
        m_AddinMain = AddinObject
        m_AppSettings_HKCU = AppSettingsObject_HKCU
        m_AppSettings_HKLM = AppSettingsObject_HKLM
        m_DbServer = DbServerObject

        ' Settings are loaded here and again at the start of each InsertInScope run, so registry
        ' changes made between insertion runs are picked up.
        m_Settings.GetFromRegistry(m_AppSettings_HKCU)
        ' Scope -1 means no scope has been chosen yet. Neither scope dispatcher has a case for it.
        m_tcbRet.Scope = -1
        m_tcbRet.Footer = ""
        m_tcbRet.Header = ""

        m_bShouldLookUpForParentHandler = False
        m_CheckIfFunctionSettingsAreOK = False

    End Sub

#End Region

#Region "Insert Ast"
    '======================================================================
    Public Sub InsertUnattended()

        Dim oCE As CodeElement
        Dim oTextDoc As TextDocument
        Dim oSupp As Ax.CSuppGlobal

        ' When the HKLM settings object reports a LastApiError of zero, a warning with an empty
        ' message is shown and nothing else happens. Remove, Insert and RemoveUnattended use the
        ' same guard.
        If m_AppSettings_HKLM.LastApiError = 0 Then Call (New Ax.CSuppGlobal).ShowWarning("") : Exit Sub

        oSupp = New Ax.CSuppGlobal

        ' Get the current point location
        Try
            ' ActiveDocument can be Nothing or not be a text document. The empty Catch then leaves
            ' oTextDoc as Nothing, which leads to scope -1 below.
            oTextDoc = m_DteMain.ActiveDocument.Object("TextDocument")
        Catch
        End Try

        Try
            ' If oTextDoc is Nothing, reading its Parent throws. The Catch swallows this and oCE
            ' stays Nothing, so the Else branch below decides the scope.
            oCE = oSupp.CEFP(oTextDoc.Parent, Nothing, Ax.CEFP_MaxDepth.depthMethods)
        Catch
        End Try

        If oCE IsNot Nothing Then
            ' Maps the element under the caret to a scope code. For example, a caret inside a
            ' class body but outside any member finds the class, which gives 5. A caret inside a
            ' method finds the function, which gives 0. An enum or event also gives 0, and member
            ' scope later ignores it.
            Select Case oCE.Kind
                Case vsCMElement.vsCMElementClass, _
                        vsCMElement.vsCMElementModule, _
                        vsCMElement.vsCMElementStruct               'types
                    m_tcbRet.Scope = 5 ' class scope
                Case vsCMElement.vsCMElementNamespace
                    m_tcbRet.Scope = 1 ' document scope
                Case Else
                    m_tcbRet.Scope = 0 ' member scope
            End Select

        Else

            ' No code element but an open text document gives document scope 1. No text document
            ' at all gives -1.
            If Not oTextDoc Is Nothing Then
                m_tcbRet.Scope = 1 ' document scope
            Else
                m_tcbRet.Scope = -1
            End If
        End If

        ' Unlike RemoveUnattended, scope -1 is passed straight on. InsertInScope still re-reads
        ' the settings and resets the shared default schemes, but its Select has no matching case,
        ' so no text changes.
        InsertInScope(m_tcbRet.Scope)

    End Sub

    ''' <summary>
    ''' Uses the same caret-based scope detection as InsertUnattended. It returns early on scope -1,
    ''' and otherwise runs removal without showing any scope dialog.
    ''' </summary>
    Public Sub RemoveUnattended()

        Dim oCE As CodeElement
        Dim oTextDoc As TextDocument
        Dim oSupp As Ax.CSuppGlobal

        If m_AppSettings_HKLM.LastApiError = 0 Then Call (New Ax.CSuppGlobal).ShowWarning("") : Exit Sub

        oSupp = New Ax.CSuppGlobal

        ' Get the current point location
        Try
            oTextDoc = m_DteMain.ActiveDocument.Object("TextDocument")
        Catch
        End Try

        Try
            oCE = oSupp.CEFP(oTextDoc.Parent, Nothing, Ax.CEFP_MaxDepth.depthMethods)
        Catch
        End Try

        If oCE IsNot Nothing Then
            Select Case oCE.Kind
                Case vsCMElement.vsCMElementClass, _
                        vsCMElement.vsCMElementModule, _
                        vsCMElement.vsCMElementStruct               'types
                    m_tcbRet.Scope = 5 ' class scope
                Case vsCMElement.vsCMElementNamespace
                    m_tcbRet.Scope = 1 ' document scope
                Case Else
                    m_tcbRet.Scope = 0 ' member scope
            End Select

        Else

            If Not oTextDoc Is Nothing Then
                m_tcbRet.Scope = 1 ' document scope
            Else
                m_tcbRet.Scope = -1
            End If
        End If

        If m_tcbRet.Scope = -1 Then Exit Sub

        RemoveFromScope(m_tcbRet.Scope)

    End Sub


    ''' <summary>
    ''' The interactive insert command. It finds the scheme that applies at the caret, passes that
    ''' scheme's name to the bulk-inserter data call, which returns the scope and the header/footer
    ''' text to use, stores the result in m_HScheme and runs InsertInScope.
    ''' </summary>
    Public Sub Insert()

        Dim oCE As CodeElement
        Dim oScheme As HandlerScheme
        Dim oEHNet As CsEHNet.CEH
        Dim oStatus As Ax.CEnvStatusBar
        Dim oSupp As Ax.CSuppGlobal
        Dim oTCH As TryCatchHandler

        If m_AppSettings_HKLM.LastApiError = 0 Then Call (New Ax.CSuppGlobal).ShowWarning("") : Exit Sub

        ' Init the Status Bar Object
        oStatus = New Ax.CEnvStatusBar
        ' The status bar object only shows the loading text while the scheme and the scope data
        ' are gathered. It is released before the scope run, which builds its own bar.
        oStatus.Init(m_DteMain, 0, "")

        oStatus.SetText("Loading the Insert 'Try...Catch' Member Block(s) subsystem...")

        oSupp = New Ax.CSuppGlobal
        oCE = oSupp.CEFP(m_DteMain.ActiveDocument, Nothing, Ax.CEFP_MaxDepth.depthMethods)
        oSupp = Nothing

        ' With no element at the caret, or an enum or delegate (which have no bodies to
        ' instrument), the scheme is marked as not specified and no handler is built.
        If oCE Is Nothing Then
            oScheme.SetNotSpecifiedData()
        ElseIf oCE.Kind = vsCMElement.vsCMElementEnum Or oCE.Kind = vsCMElement.vsCMElementDelegate Then
            oScheme.SetNotSpecifiedData()
        Else

            Try
                ' Building the handler reads the active document's FileCodeModel language. If that
                ' fails, oTCH stays Nothing and the command ends silently, without changing
                ' m_tcbRet.
                oTCH = New TryCatchHandler( _
                        m_DteMain, _
                        m_DbServer.gDbTeam, _
                        m_Settings, _
                        m_DteMain.ActiveDocument.ProjectItem.FileCodeModel.Language)
            Catch ex As Exception
            End Try

            If oTCH Is Nothing Then Exit Sub

            ' The caret element's scheme is resolved with empty parent and requested schemes and
            ' with parent look-up switched off.
            oScheme = oTCH.GetScheme(oCE, New HandlerScheme, New HandlerScheme, False, False, True)
            oTCH = Nothing
        End If

        oEHNet = New CsEHNet.CEH
        Call oEHNet.Init(m_DteMain, m_AddinMain, m_AppSettings_HKCU, m_AppSettings_HKLM, m_DbServer.gDbCode, m_DbServer.gDbTeam)

        ' The scheme name found at the caret is passed in, and the returned structure carries the
        ' chosen scope, scheme name, header and footer. A returned Scope of -1 ends the command.
        m_tcbRet = oEHNet.GetBulkInserterData(oScheme.Name)

        oEHNet = Nothing

        oStatus = Nothing

        If m_tcbRet.Scope = -1 Then Exit Sub

        ' Ok let's go
        With Me.m_HScheme
            ' m_HScheme is rebuilt from the returned data and marked valid, so GetScheme can use
            ' it as the requested scheme during the scope run.
            .IsValid = True
            .HandlerType = HandlerType.AHandler
            .Name = m_tcbRet.Scheme
            .Header = m_tcbRet.Header
            .Footer = m_tcbRet.Footer
        End With

        Me.InsertInScope(m_tcbRet.Scope)

    End Sub


    ''' <summary>
    ''' Runs one insertion pass for a scope code. It rebuilds the per-run helpers, then dispatches
    ''' on the scope. Inside a branch, a failed precondition jumps to that branch's end label; the
    ''' label closes the Case because VB cases do not fall through. Any exception is reported once,
    ''' and the Finally closes an undo context left open and releases the helpers.
    ''' </summary>
    Private Sub InsertInScope(ByVal scope As Short)

        Dim oTCHandler As TryCatchHandler
        Dim oCodeElement As EnvDTE.CodeElement
        Dim oUndo As Ax.CUndoContext
        Dim oEstimate As New Globals.Estimate

        ' Settings are refreshed so that each handler built in this run sees the current registry
        ' values.
        m_Settings.GetFromRegistry(m_AppSettings_HKCU)
        m_OpenDocs = New Ax.COpenDocuments
        m_oParamParser = New Ax.CParamParser
        m_oParamParser.Init(m_DteMain)

        m_owPane = New Ax.COutputPane
        Call m_owPane.Init(m_DteMain)

        ' Resets the shared default-scheme values and their read flags in GlobalConsts before any
        ' handler runs in this pass.
        CsGlbConst.VBDefaultSchemeReaded = False
        CsGlbConst.VBDefaultScheme = New HandlerScheme
        CsGlbConst.CSDefaultSchemeReaded = False
        CsGlbConst.CSDefaultScheme = New HandlerScheme

        ' Cleared so that a stop requested during an earlier run does not end this one at once.
        m_bOperationStopped = False
        Try
            Select Case scope

                Case 0 ' member scope

                    Try
                        ' The handler is tied to the active document's language. If it cannot be
                        ' built, for example because the document has no code model, the whole
                        ' member branch is skipped.
                        oTCHandler = New TryCatchHandler( _
                            m_DteMain, _
                            m_DbServer.gDbTeam, _
                            m_Settings, _
                            m_DteMain.ActiveDocument.ProjectItem.FileCodeModel.Language)
                    Catch ex As Exception
                        GoTo exit_
                    End Try

                    ' Get the current point location and look for a function here
                    Dim oSuppG As New Ax.CSuppGlobal
                    ' Finds the innermost element at the caret, down to method depth, in the same
                    ' way Insert did.
                    oCodeElement = oSuppG.CEFP( _
                            m_DteMain.ActiveDocument, _
                            Nothing, _
                            Ax.CEFP_MaxDepth.depthMethods)
                    oSuppG = Nothing

                    If oCodeElement IsNot Nothing Then

                        ' Only a function or a property at the caret is processed. A property is
                        ' passed whole to Insert_InCodeEl, which handles its setter and getter one
                        ' by one.
                        If oCodeElement.Kind <> EnvDTE.vsCMElement.vsCMElementFunction And _
                                oCodeElement.Kind <> EnvDTE.vsCMElement.vsCMElementProperty Then GoTo exit_

                        ' Let's see if we should skip this function
                        If oCodeElement.Kind = vsCMElement.vsCMElementFunction Then
                            ' Only functions are checked here. Property accessors are checked one
                            ' by one inside Insert_InCodeEl.
                            If LocalUtils.SkipThisFunction(oCodeElement) Then GoTo exit_
                        End If

                        ' Expect a function which could be instrumented ...

                        ' Here we check if a document is Source Safe checked out or not
                        If Not Utl.InsureDocumentIsModifiable(m_DteMain, m_DteMain.ActiveDocument) Then
                            MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                            GoTo exit_
                        End If

                        ' Let's open an undo context
                        oUndo = New Ax.CUndoContext
                        oUndo.Init(m_DteMain)

                        ' Let's init the status bar
                        m_oStatus = New Ax.CEnvStatusBar
                        m_oStatus.Init(m_DteMain, 0, "")

                        oUndo.OpenContext( _
                                "Insert try..catch member blocks ('" _
                                & oCodeElement.Name & "' member)", False)

                        ' Member scope resolves the scheme through the member's parents, with
                        ' m_HScheme as the requested scheme.
                        m_bShouldLookUpForParentHandler = True

                        ' For member scope this call only clears m_CheckIfFunctionSettingsAreOK.
                        ' The member's own old block is removed inside the VB or C# insert helper,
                        ' because that flag is False when the helper runs.
                        Call RemoveBeforeInsertion(0, Nothing, oCodeElement)
                        Call Insert_InCodeEl( _
                                oCodeElement, _
                                oTCHandler, _
                                New HandlerScheme, _
                                Me.m_HScheme, _
                                False, _
                                True)

                        Try
                            Dim oTD As TextDocument = oCodeElement.ProjectItem.Document.Object("textDocument")
                            ' Ensure that the active point is located within the first code line
                            Try
                                Dim oTSel As TextSelection = oTD.Selection
                                oTSel.MoveToAbsoluteOffset(oTSel.ActivePoint.AbsoluteCharOffset)
                                oTSel = Nothing
                            Catch
                            End Try

                            ' Ok, let's smart format the document here ...
                            Dim oEP As EditPoint = oTD.StartPoint.CreateEditPoint
                            ' The whole document is formatted, not only the member, from its start
                            ' point to its end point. A failure is swallowed so the undo context
                            ' still closes below.
                            Call oEP.SmartFormat(oTD.EndPoint)
                        Catch ex As Exception
                        End Try
                        ' This is not inside a Finally. If an exception skips it, the outer
                        ' Finally closes the context when it is still open.
                        oUndo.CloseContext()
                        oUndo = Nothing

                    End If
exit_:

                Case 5 ' class scope

                    Try
                        oTCHandler = New TryCatchHandler( _
                            m_DteMain, _
                            m_DbServer.gDbTeam, _
                            m_Settings, _
                            m_DteMain.ActiveDocument.ProjectItem.FileCodeModel.Language)
                    Catch ex As Exception
                        GoTo exit2_
                    End Try

                    Dim oDoc As TextDocument

                    Try
                        ' Any failure to get the active document's object as a TextDocument skips
                        ' the class branch.
                        oDoc = m_DteMain.ActiveDocument.Object("")
                    Catch ex As Exception
                        GoTo exit2_
                    End Try


                    If oDoc Is Nothing Then GoTo exit2_

                    ' Get the current point location
                    Dim oSuppG As New Ax.CSuppGlobal

                    ' Class depth finds the enclosing type at the caret rather than the innermost
                    ' member.
                    oCodeElement = oSuppG.CEFP(m_DteMain.ActiveDocument, _
                            Nothing, Ax.CEFP_MaxDepth.depthClasses)

                    oSuppG = Nothing

                    If oCodeElement Is Nothing Then GoTo exit2_

                    Dim oCT As CodeType

                    Try
                        ' A non-type element, such as a namespace, fails the cast to CodeType and
                        ' skips the branch.
                        oCT = oCodeElement
                    Catch ex As Exception
                        GoTo exit2_
                    End Try

                    If oCT Is Nothing Then GoTo exit2_

                    ' Here we check if a document is Source Safe checked out or not
                    If Not Utl.InsureDocumentIsModifiable(m_DteMain, oDoc.Parent) Then
                        MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                        GoTo exit2_
                    End If

                    ' Let's open an undo context
                    oUndo = New Ax.CUndoContext
                    oUndo.Init(m_DteMain)

                    ' Let's init the status bar
                    m_oStatus = New Ax.CEnvStatusBar
                    ' The bar is first set up with a zero count and the text "Estimating..." so
                    ' something is shown while EstimateMembers runs. The second Init then sets the
                    ' real count.
                    m_oStatus.Init(m_DteMain, 0, "Estimating...")
                    m_oStatus.Init(m_DteMain, oEstimate.EstimateMembers(CType(oCT, CodeElement)), "")

                    oUndo.OpenContext( _
                            "Insert try..catch member blocks ('" _
                            & oCT.Name & "' class)", False)

                    Dim oParentHandlerScheme As HandlerScheme

                    m_bShouldLookUpForParentHandler = True
                    ' The class's scheme is resolved once, with parent look-up on and m_HScheme
                    ' requested. Look-up is then switched off, so each member takes this result as
                    ' its parent instead of searching the parents again.
                    oParentHandlerScheme = oTCHandler.GetScheme( _
                            oCT, _
                            New HandlerScheme, _
                            Me.m_HScheme, _
                            m_bShouldLookUpForParentHandler, False, True)
                    m_bShouldLookUpForParentHandler = False

                    ' Removes old blocks from the class members while the settings filter is
                    ' active. If the type is not a CodeClass, the cast inside fails and nothing is
                    ' removed here.
                    Call RemoveBeforeInsertion(5, oDoc, oCT)

                    Dim col As EnvDTE.CodeElements = oCT.Members
                    Dim lCount As Integer = col.Count
                    Dim j As Integer
                    ' Members are walked from last to first, so text added to a later member never
                    ' shifts the positions of members still waiting above it.
                    For j = lCount To 1 Step -1
                        ' Each member gets the class scheme as its parent and an empty requested
                        ' scheme.
                        Call Insert_InCodeEl(col.Item(j), oTCHandler, oParentHandlerScheme, New HandlerScheme, False, True)
                    Next j

                    Try
                        ' Ok, let's smart format the document here ...
                        Dim oEP As EditPoint = oDoc.StartPoint.CreateEditPoint

                        ' Ensure that the active point is located within the first code line
                        Try
                            Dim oTSel As TextSelection = oEP.Parent.Selection
                            oTSel.MoveToAbsoluteOffset(oTSel.ActivePoint.AbsoluteCharOffset)
                            oTSel = Nothing
                        Catch
                        End Try

                        Call oEP.SmartFormat(oDoc.EndPoint)
                    Catch ex As Exception
                    End Try

                    oUndo.CloseContext()
                    oUndo = Nothing

                    m_oStatus.Clear()

exit2_:

                Case 1 ' document scope

                    Dim oDoc As TextDocument

                    Try
                        oDoc = m_DteMain.ActiveDocument.Object("")
                    Catch ex As Exception
                        GoTo exit3_
                    End Try

                    If oDoc Is Nothing Then GoTo exit3_

                    Try
                        ' The language comes from the document's own project item. A file without
                        ' a code model makes the handler fail and skips the branch.
                        oTCHandler = New TryCatchHandler( _
                            m_DteMain, _
                            m_DbServer.gDbTeam, _
                            m_Settings, _
                            oDoc.Parent.ProjectItem.FileCodeModel.Language)
                    Catch ex As Exception
                        GoTo exit3_
                    End Try

                    ' Here we check if a document is Source Safe checked out or not
                    If Not Utl.InsureDocumentIsModifiable(m_DteMain, oDoc.Parent) Then
                        MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                        GoTo exit3_
                    End If

                    ' Let's init the status bar
                    m_oStatus = New Ax.CEnvStatusBar
                    m_oStatus.Init(m_DteMain, 0, "Estimating...")
                    m_oStatus.Init(m_DteMain, oEstimate.EstimateMembers(oDoc.Parent.ProjectItem), "")

                    ' Let's open an undo context
                    oUndo = New Ax.CUndoContext
                    oUndo.Init(m_DteMain)

                    oUndo.OpenContext( _
                           "Insert try..catch member blocks (entire document)", False)

                    ' Document scope does not look up parent schemes. Each top-level element
                    ' starts from the handler's default scheme inside Insert_InProjectItem.
                    m_bShouldLookUpForParentHandler = False
                    m_bUpdateStatus = True
                    ' NoStatusToPane True keeps the single-document run from writing a line to the
                    ' output pane.
                    Call Insert_InProjectItem( _
                            m_DteMain.ActiveDocument.ProjectItem, _
                            oTCHandler, True)
                    m_bUpdateStatus = False

                    Try

                        ' Ok, let's smart format the document here ...
                        Dim oEP As EditPoint = oDoc.StartPoint.CreateEditPoint
                        ' Insert_InProjectItem has already formatted the document if it changed.
                        ' This second pass formats it whatever the outcome.
                        Call oEP.SmartFormat(oDoc.EndPoint)

                    Catch ex As Exception
                    End Try

                    oUndo.CloseContext()
                    oUndo = Nothing

                    m_oStatus.Clear()

exit3_:
                Case 3 ' project scope

                    Dim oProj As Project = Nothing

                    Try
                        ' With no active document, the first project selected in Solution Explorer
                        ' is used, and the jump skips the text-document lookup below.
                        If m_DteMain.ActiveDocument Is Nothing Then
                            Dim oArr As System.Array = m_DteMain.ActiveSolutionProjects
                            oProj = oArr.GetValue(0)
                            GoTo exit4_
                        End If
                        Dim oDoc As TextDocument = m_DteMain.ActiveDocument.Object("TextDocument")
                        ' Otherwise the project that contains the active document is used. Any
                        ' failure leaves oProj Nothing, and the project branch does nothing.
                        oProj = oDoc.Parent.ProjectItem.ContainingProject

                    Catch ex As Exception
                    End Try
exit4_:
                    If oProj IsNot Nothing Then

                        ' Let's open an undo context
                        oUndo = New Ax.CUndoContext
                        oUndo.Init(m_DteMain)

                        oUndo.OpenContext( _
                               "Insert try..catch member blocks (entire project)", True)

                        Call m_owPane.AddTitle( _
                                "Insert try..catch member blocks in scope: current project", False)

                        Try
                            ' The handler is built without a language. Insert_InProjectItem sets
                            ' LanguageName for each file before walking it.
                            oTCHandler = New TryCatchHandler(m_DteMain, m_DbServer.gDbTeam, m_Settings)
                        Catch
                            oTCHandler = Nothing 'We do not want that error
                        End Try


                        ' This Exit Sub runs inside the outer Try, so the Finally still closes the
                        ' undo context opened above.
                        If oTCHandler Is Nothing Then Exit Sub

                        ' Let's init the status bar
                        m_oStatus = New Ax.CEnvStatusBar
                        m_oStatus.Init(m_DteMain, 0, "Estimating...")
                        m_oStatus.Init(m_DteMain, oEstimate.EstimateMembers(oProj), "")

                        ' Recreated so that only documents touched in this project run are listed
                        ' at the end.
                        m_OpenDocs = New Ax.COpenDocuments
                        m_bShouldLookUpForParentHandler = False

                        ' Every file's LanguageName is set as it is reached, so the handler built
                        ' without a language is never used on a file before then.
                        Call Insert_InProject(oProj, oTCHandler)

                        oUndo.CloseContext()

                        m_oStatus.Clear()

                        Call m_owPane.AddTitle("Done", False)
                        Call m_owPane.AddSpace(False)

                        ' Documents that were opened in hidden windows and then modified are shown
                        ' to the user in one list.
                        If m_OpenDocs.Count > 0 Then Call m_OpenDocs.Show("try...catch exception blocks insertion")

                    End If

                Case 4 ' solution scope

                    Dim oSuppG As New Ax.CSuppGlobal
                    ' Solution scope only shows this warning; no text is changed.
                    Call oSuppG.ShowWarning("Try..catch insertion at the 'entire solution' " & _
                            "scope is not available in the evaluation version. Please choose a smaller scope.")

            End Select

        Catch ex As Exception
            ' Any exception in the chosen branch is reported once through CsUtl.ExceptionMessage,
            ' and the run ends.
            Call CsUtl.ExceptionMessage( _
                "Exception caught in SyvoRix.CodeSMART2008_2K3.ErrorHandling.BulkProcessor.InsertInScope", _
                ex)

        Finally
            ' Runs on every exit path: it closes an undo context that is still open, releases the
            ' parser and the open-document list, and clears the status bar.
            If Not oUndo Is Nothing AndAlso oUndo.IsOpen Then oUndo.CloseContext()
            m_oParamParser = Nothing
            m_OpenDocs = Nothing
            If m_oStatus IsNot Nothing Then m_oStatus.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' Strips previously inserted marker blocks before insertion. Member scope removes nothing
    ''' here. Class scope walks the class members. Document scope walks the whole project item.
    ''' </summary>
    Private Sub RemoveBeforeInsertion(ByVal scope As Short, ByVal tdX As TextDocument, ByVal ceX As CodeElement)
        Dim sLanguage As String = ""
        ' Every exception during preparation is swallowed, so insertion goes ahead afterwards. The
        ' Finally restores the flag even on the early Exit Sub paths.
        Try
            Me.m_oStatus.SetText("Preparing...")

            ' While this flag is True, removal only touches members whose settings
            ' AreSettingsValid accepts. A member whose settings exclude it keeps any block it
            ' already has.
            m_CheckIfFunctionSettingsAreOK = True
            Select Case scope

                Case 0 ' member scope

                    m_CheckIfFunctionSettingsAreOK = False


                Case 5 ' class scope

                    Dim oCT As CodeClass
                    Try
                        ' A struct or any other non-class type fails this cast, and preparation
                        ' ends without removing anything.
                        oCT = CType(ceX, CodeClass)
                    Catch ex As Exception
                        Exit Sub
                    End Try

                    If oCT Is Nothing Then Exit Sub

                    Me.m_oStatus.SetText("Preparing " & oCT.FullName & "...")

                    Dim col As EnvDTE.CodeElements = oCT.Members
                    Dim lCount As Integer = col.Count
                    Dim j As Integer
                    For j = lCount To 1 Step -1
                        ' NoStatus True suppresses progress increments and per-function status
                        ' text during preparation. The insertion that follows does its own
                        ' counting.
                        Call Remove_FromCodeEl(col.Item(j), True)
                    Next j

                Case 1 ' document scope

                    Dim oSuppG As New Ax.CSuppGlobal
                    Me.m_oStatus.SetText("Preparing " & oSuppG.GetStatusName(tdX.Parent.ProjectItem) & "...")

                    m_bUpdateStatus = True
                    ' DisplayStatusBar False becomes NoStatus True for each element and also stops
                    ' the output-pane line.
                    Call Remove_FromProjectItem( _
                            tdX.Parent.ProjectItem, False, False)
                    m_bUpdateStatus = False

            End Select

        Catch
        Finally
            m_CheckIfFunctionSettingsAreOK = False 'Always leave this value to False after exited
        End Try

    End Sub

#End Region

#Region "RemoveAst"
    '======================================================================
    Public Sub Remove()

        ' Uses the same LastApiError guard as the insert commands.
        If m_AppSettings_HKLM.LastApiError = 0 Then Call (New Ax.CSuppGlobal).ShowWarning("") : Exit Sub

        Dim oEHNet As New CsEHNet.CEH
        Call oEHNet.Init(m_DteMain, m_AddinMain, m_AppSettings_HKCU, m_AppSettings_HKLM, m_DbServer.gDbCode, m_DbServer.gDbTeam)

        ' The remover data supplies only the scope. A value of -1 means nothing was chosen, and
        ' the command ends.
        m_tcbRet = oEHNet.GetBulkRemoverData()

        oEHNet = Nothing

        If m_tcbRet.Scope = -1 Then Exit Sub

        RemoveFromScope(m_tcbRet.Scope)

    End Sub

    ''' <summary>
    ''' Runs one removal pass for a scope code, with the same branch layout and jump labels as
    ''' InsertInScope. It neither rebuilds the parser nor re-reads the settings. m_OpenDocs is
    ''' created only in the project branch, and the Finally releases it and clears the status bar.
    ''' </summary>
    Private Sub RemoveFromScope(ByVal scope As Short)

        Dim oCodeElement As EnvDTE.CodeElement
        Dim oUndo As Ax.CUndoContext
        Dim oEstimate As New Globals.Estimate

        m_owPane = New Ax.COutputPane
        Call m_owPane.Init(m_DteMain)

        m_bOperationStopped = False

        Try
            Select Case scope

                Case 0 ' member scope

                    ' Get the current point location and look for a function here
                    Dim oSuppG As New Ax.CSuppGlobal
                    oCodeElement = oSuppG.CEFP(m_DteMain.ActiveDocument, Nothing, _
                            Ax.CEFP_MaxDepth.depthMethods)
                    oSuppG = Nothing
                    If oCodeElement IsNot Nothing Then

                        ' Only a function or a property is processed. SkipThisFunction is applied
                        ' later, inside Remove_FromCodeEl, for each function or accessor.
                        If oCodeElement.Kind <> EnvDTE.vsCMElement.vsCMElementFunction And _
                                oCodeElement.Kind <> EnvDTE.vsCMElement.vsCMElementProperty Then GoTo exit_

                        ' Expect a function which could be instrumented ...

                        ' Here we check if a document is Source Safe checked out or not
                        If Not Utl.InsureDocumentIsModifiable(m_DteMain, m_DteMain.ActiveDocument) Then
                            MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                            GoTo exit_
                        End If

                        ' Let's open an undo context
                        oUndo = New Ax.CUndoContext
                        oUndo.Init(m_DteMain)

                        ' Let's init the status bar
                        m_oStatus = New Ax.CEnvStatusBar
                        m_oStatus.Init(m_DteMain, 0, "")

                        oUndo.OpenContext( _
                                "Remove try..catch blocks ('" _
                                & oCodeElement.Name & "' member)", False)

                        ' NoStatus False lets the removal show "Removing from" text and count
                        ' progress for this member.
                        Call Remove_FromCodeEl(oCodeElement, False)

                        Try
                            ' Ok, let's smart format the document here ...
                            Dim oEP As EditPoint = oCodeElement.StartPoint.CreateEditPoint

                            ' Ensure that the active point is located within the first code line
                            Try
                                Dim oTSel As TextSelection = oEP.Parent.Selection
                                oTSel.MoveToAbsoluteOffset(oTSel.ActivePoint.AbsoluteCharOffset)
                                oTSel = Nothing
                            Catch
                            End Try

                            ' Only the member's own range is formatted here, not the whole
                            ' document as in insertion.
                            Call oEP.SmartFormat(oCodeElement.EndPoint)
                        Catch ex As Exception
                        End Try

                        oUndo.CloseContext()
                        oUndo = Nothing

                    End If
exit_:
                Case 5 ' class scope

                    Dim oDoc As TextDocument

                    Try
                        oDoc = m_DteMain.ActiveDocument.Object("")
                    Catch ex As Exception
                        GoTo exit2_
                    End Try

                    If oDoc Is Nothing Then GoTo exit2_

                    ' Get the current point location
                    Dim oSuppG As New Ax.CSuppGlobal
                    ' Finds the enclosing type at the caret in the same way as the insert class
                    ' branch.
                    oCodeElement = oSuppG.CEFP( _
                            m_DteMain.ActiveDocument, Nothing, Ax.CEFP_MaxDepth.depthClasses)
                    oSuppG = Nothing
                    If oCodeElement Is Nothing Then GoTo exit2_

                    Dim oCT As CodeType
                    Try
                        oCT = oCodeElement
                    Catch ex As Exception
                        GoTo exit2_
                    End Try

                    If oCT Is Nothing Then GoTo exit2_

                    ' Here we check if a document is Source Safe checked out or not
                    If Not Utl.InsureDocumentIsModifiable(m_DteMain, oDoc.Parent) Then
                        MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                        GoTo exit2_
                    End If

                    ' Let's open an undo context
                    oUndo = New Ax.CUndoContext
                    oUndo.Init(m_DteMain)

                    ' Let's init the status bar
                    m_oStatus = New Ax.CEnvStatusBar
                    m_oStatus.Init(m_DteMain, 0, "Estimating...")
                    m_oStatus.Init(m_DteMain, oEstimate.EstimateMembers(CType(oCT, CodeElement)), "")

                    oUndo.OpenContext( _
                            "Remove try..catch blocks ('" _
                            & oCT.Name & "' class)", False)

                    Dim col As EnvDTE.CodeElements = oCT.Members
                    Dim lCount As Integer = col.Count
                    Dim j As Integer
                    ' Members are processed from last to first, so a deletion in a later member
                    ' does not move members still waiting above it.
                    For j = lCount To 1 Step -1
                        Call Remove_FromCodeEl(col.Item(j), False)
                    Next j

                    Try
                        ' Ok, let's smart format the document here ...
                        Dim oEP As EditPoint = oCT.StartPoint.CreateEditPoint

                        ' Ensure that the active point is located within the first code line
                        Try
                            Dim oTSel As TextSelection = oEP.Parent.Selection
                            oTSel.MoveToAbsoluteOffset(oTSel.ActivePoint.AbsoluteCharOffset)
                            oTSel = Nothing
                        Catch
                        End Try

                        ' The format range runs from the type's start point to the end of its
                        ' whole extent including attributes.
                        Call oEP.SmartFormat(oCT.GetEndPoint(vsCMPart.vsCMPartWholeWithAttributes))

                    Catch ex As Exception
                    End Try

                    oUndo.CloseContext()
                    oUndo = Nothing

                    m_oStatus.Clear()

exit2_:

                Case 1 ' document scope

                    Dim oDoc As TextDocument

                    Try
                        oDoc = m_DteMain.ActiveDocument.Object("")
                    Catch ex As Exception
                        GoTo exit3_
                    End Try

                    If oDoc Is Nothing Then GoTo exit3_

                    ' Here we check if a document is Source Safe checked out or not
                    If Not Utl.InsureDocumentIsModifiable(m_DteMain, oDoc.Parent) Then
                        MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                        GoTo exit3_
                    End If

                    ' Let's init the status bar
                    m_oStatus = New Ax.CEnvStatusBar
                    m_oStatus.Init(m_DteMain, 0, "Estimating...")
                    m_oStatus.Init(m_DteMain, oEstimate.EstimateMembers(oDoc.Parent.ProjectItem), "")

                    ' Let's open an undo context
                    oUndo = New Ax.CUndoContext
                    oUndo.Init(m_DteMain)

                    oUndo.OpenContext( _
                            "Remove try..catch member blocks (entire document)", False)

                    m_bUpdateStatus = True
                    ' DisplayStatusBar True counts progress for each element and writes a line to
                    ' the output pane.
                    Call Remove_FromProjectItem( _
                            oDoc.Parent.ProjectItem, True, False)
                    m_bUpdateStatus = False

                    Try
                        ' Ok, let's smart format the document here ...
                        Dim oEP As EditPoint = oDoc.StartPoint.CreateEditPoint
                        Call oEP.SmartFormat(oDoc.EndPoint)

                    Catch ex As Exception
                    End Try

                    oUndo.CloseContext()
                    oUndo = Nothing

                    m_oStatus.Clear()

exit3_:
                Case 3 ' project scope

                    Dim oProj As Project = Nothing

                    Try
                        ' The project is resolved in the same way as in the insert project branch.
                        If m_DteMain.ActiveDocument Is Nothing Then

                            Dim oArr As System.Array = m_DteMain.ActiveSolutionProjects
                            oProj = oArr.GetValue(0)
                            GoTo exit4_
                        End If

                        Dim oDoc As TextDocument = m_DteMain.ActiveDocument.Object("TextDocument")
                        oProj = oDoc.Parent.ProjectItem.ContainingProject

                    Catch ex As Exception
                    End Try
exit4_:
                    If oProj IsNot Nothing Then

                        ' Let's open an undo context
                        oUndo = New Ax.CUndoContext
                        oUndo.Init(m_DteMain)

                        oUndo.OpenContext( _
                                "Remove try..catch member blocks (entire project)", True)

                        Call m_owPane.AddTitle( _
                                "Remove try..catch member blocks from scope: current project", False)

                        ' Let's init the status bar
                        m_oStatus = New Ax.CEnvStatusBar
                        m_oStatus.Init(m_DteMain, 0, "Estimating...")
                        m_oStatus.Init(m_DteMain, oEstimate.EstimateMembers(oProj), "")

                        m_OpenDocs = New Ax.COpenDocuments

                        ' The status bar and m_OpenDocs are in place before the walk, because each
                        ' file counts progress and may record a hidden modified window.
                        Call Remove_FromProject(oProj)

                        oUndo.CloseContext()

                        m_oStatus.Clear()

                        Call m_owPane.AddTitle("Done", False)
                        Call m_owPane.AddSpace(False)

                        If m_OpenDocs.Count > 0 Then Call m_OpenDocs.Show("try...catch exception blocks removal")

                    End If

                Case 4 ' solution scope

                    Dim oSuppG As New Ax.CSuppGlobal
                    Call oSuppG.ShowWarning("Try..catch removal at the 'entire solution' " & _
                            "scope is not available in the evaluation version. Please choose a smaller scope.")

            End Select

        Catch ex As Exception
            Call CsUtl.ExceptionMessage( _
                "Exception caught in SyvoRix.CodeSMART2008_2K3.ErrorHandling.BulkProcessor.RemoveFromScope", _
                ex)

        Finally
            m_OpenDocs = Nothing
            If m_oStatus IsNot Nothing Then m_oStatus.Clear()
        End Try

    End Sub

#End Region

#Region "Insertion procedures"
    '======================================================================

    Private Sub Insert_InProject(ByVal prjX As Project, ByRef oTCHandler As TryCatchHandler)

        ' Returns at once after a stop request, or for a Nothing project reached through a
        ' sub-project link.
        If m_bOperationStopped Then Exit Sub
        If prjX Is Nothing Then Exit Sub


        ' A project of this fixed Kind is walked straight through its items, with no check of its
        ' code-model language. Each file then sets its own language in Insert_InProjectItem.
        If prjX.Kind.Equals("{7D353B21-6E36-11D2-B35A-0000F81F0C06}") Then
            ' In the case where the exception handling project is stored as
            ' a physical folder, go through its files one-by-one
            Try
                Insert_InProject_InProjectItems(prjX.ProjectItems, oTCHandler)
            Catch ex As Exception
            End Try

        Else

            Dim codeMdl As CodeModel
            Try
                codeMdl = prjX.CodeModel
            Catch ex As Exception
                codeMdl = Nothing
            End Try

            If codeMdl IsNot Nothing Then
                ' Other project kinds are processed only when their code model is C# or VB. Any
                ' other language, or a missing code model, skips the whole project.
                If codeMdl.Language = CodeModelLanguageConstants.vsCMLanguageCSharp Or codeMdl.Language = CodeModelLanguageConstants.vsCMLanguageVB Then

                    Try
                        ' The handler is passed ByRef and its LanguageName is set to the project's
                        ' language before the walk. Each file replaces it again with the file's
                        ' own language.
                        oTCHandler.LanguageName = codeMdl.Language
                        Insert_InProject_InProjectItems(prjX.ProjectItems, oTCHandler)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks a ProjectItems collection with 1-based indexes. It follows sub-projects and nested
    ''' items and processes each file after its children.
    ''' </summary>
    Private Sub Insert_InProject_InProjectItems( _
            ByVal piXs As EnvDTE.ProjectItems, _
            ByVal oTCHandler As TryCatchHandler)

        If m_bOperationStopped Then Exit Sub

        If piXs Is Nothing Then Exit Sub

        Dim i As Integer
        For i = 1 To piXs.Count

            Dim oPI As ProjectItem
            Try
                ' An item that cannot be read is treated as missing and skipped, so one bad entry
                ' does not stop the loop.
                oPI = piXs.Item(i)
            Catch ex As Exception
                oPI = Nothing
            End Try

            If oPI IsNot Nothing Then
                Dim oPrj As Project
                Try
                    oPrj = oPI.SubProject
                Catch ex As Exception
                    oPrj = Nothing
                End Try

                ' An item that wraps a sub-project is walked as a whole project. The stop flag is
                ' checked after it returns.
                If oPrj IsNot Nothing Then
                    Insert_InProject(oPrj, oTCHandler)
                    If m_bOperationStopped Then Exit For
                Else

                    ' Is the current item related to the project item collection ?
                    If oPI.Collection Is piXs Then

                        Dim pis As EnvDTE.ProjectItems = Nothing
                        ' Does the current project item have sub project items ?
                        pis = oPI.ProjectItems
                        If pis IsNot Nothing Then
                            If pis.Count > 0 Then
                                Call Insert_InProject_InProjectItems(pis, oTCHandler)
                                If m_bOperationStopped Then Exit For
                            End If
                        End If

                        Call Insert_InProjectItem(oPI, oTCHandler, False)
                        If m_bOperationStopped Then Exit For

                    End If

                End If
            End If
        Next i

    End Sub


    ''' <summary>
    ''' Processes one file. It opens the file in code view if needed, checks that it can be
    ''' modified, strips old blocks, inserts new ones into each top-level element, and formats the
    ''' file when something changed. It closes any window it opened itself, except a hidden window
    ''' whose text changed.
    ''' </summary>
    Private Sub Insert_InProjectItem(ByVal piX As EnvDTE.ProjectItem, _
        ByVal oTCHandler As TryCatchHandler, _
        Optional ByVal NoStatusToPane As Boolean = False)


        Dim fcm As FileCodeModel
        Dim lCount As Integer
        Dim oWin As Window
        Dim oTextDoc As TextDocument
        Dim bDocOpened As Boolean
        Dim col As EnvDTE.CodeElements
        Dim i As Integer
        Dim oEP As EditPoint
        Dim sProjItemName As String = ""

        ' A stop request is checked once per file. Setting m_bOperationStopped makes every
        ' enclosing walker leave its loop.
        If CsUtl.IsOperationStopRequested Then
            m_bOperationStopped = True
            Exit Sub
        End If

        ' If the document cannot be opened, we shall skip it.
        oEP = Nothing

        Try

            ' Let's make some checks...
            If piX Is Nothing Then Exit Sub

            Try
                ' Items without a FileCodeModel, such as resources or folders, throw or report
                ' zero elements and are skipped.
                fcm = piX.FileCodeModel
                col = piX.FileCodeModel.CodeElements
                lCount = col.Count
                If lCount = 0 Then Exit Sub
            Catch ex As Exception
                Exit Sub
            End Try

            ' The handler follows each file's language, so a mixed project uses the right rules
            ' for each file.
            oTCHandler.LanguageName = fcm.Language

            sProjItemName = m_oSupp.GetStatusName(piX)

            oWin = Nothing
            oTextDoc = Nothing
            bDocOpened = False
            ' An already open document is used as it is. Otherwise the file is opened in code
            ' view, and bDocOpened records that this method owns the window and must close it.
            If piX.IsOpen(EnvDTE.Constants.vsViewKindCode) Then
                Try
                    ' The Active document (the most probable) is already opened
                    ' let's get the object
                    oTextDoc = piX.Document.Object("")
                Catch ex As Exception
                End Try
            Else
                Try
                    oWin = piX.Open(EnvDTE.Constants.vsViewKindCode)
                    oTextDoc = piX.Document.Object("")
                    bDocOpened = Not oWin Is Nothing
                Catch ex As Exception
                End Try
            End If

            If oTextDoc IsNot Nothing Then

                ' A file that cannot be made modifiable gets the standard message. Any window
                ' opened for it is closed without saving, and the file is skipped.
                If Not Utl.InsureDocumentIsModifiable(m_DteMain, oTextDoc.Parent) Then
                    MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                    If bDocOpened Then oWin.Close(vsSaveChanges.vsSaveChangesNo)
                    Exit Sub
                End If

                ' Ensure that the active point is located within the first code line
                Try
                    Dim oTSel As TextSelection = oTextDoc.Selection
                    oTSel.MoveToAbsoluteOffset(oTSel.ActivePoint.AbsoluteCharOffset)
                    oTSel = Nothing
                Catch
                End Try

                ' Let's remove the try..catch block(s) previously inserted (only for the 'document scope')
                m_bDocumentModified = False
                Call RemoveBeforeInsertion(1, oTextDoc, Nothing)

                Dim oScheme As HandlerScheme
                ' Each top-level element starts from the handler's default scheme as its parent,
                ' with an empty requested scheme.
                oScheme = oTCHandler.GetDefaultScheme()
                ' Top-level elements are walked from last to first, so insertions lower in the
                ' file do not move elements still waiting above.
                For i = lCount To 1 Step -1
                    Call Insert_InCodeEl(col.Item(i), oTCHandler, oScheme, New HandlerScheme, False, False)
                Next i

                If m_bDocumentModified Then

                    ' Ok, let's smart format the document here ...
                    oEP = oTextDoc.StartPoint.CreateEditPoint
                    Call oEP.SmartFormat(oTextDoc.EndPoint)

                    If m_bDocumentModified Then
                        ' Keep track of the modified documents which were opened in hidden windows
                        If bDocOpened Then
                            If Not oWin.Visible Then
                                Call m_OpenDocs.Add(oTextDoc.Parent.ProjectItem)
                                bDocOpened = False
                            End If
                        End If
                    End If
                End If

                ' This line is written whether or not anything changed. Document scope suppresses
                ' it through NoStatusToPane.
                If Not NoStatusToPane Then Call m_owPane.AddLine("Inserted try..catch member blocks in: " & sProjItemName, False)
            End If

            If bDocOpened Then oWin.Close(vsSaveChanges.vsSaveChangesNo)

            Exit Sub

        Catch ex As Exception
            ' On any exception, a window this method opened itself is closed without saving, and
            ' the error is not passed on.
            If bDocOpened Then oWin.Close(vsSaveChanges.vsSaveChangesNo)
        End Try

    End Sub

    ''' <summary>
    ''' Recursive dispatcher over code elements. A class, module or struct resolves its own scheme
    ''' and passes it as the parent to its members, walked from last to first. A namespace passes
    ''' the parent it received on unchanged. A function goes to the helper for its language. A
    ''' property resolves one scheme and uses it for both accessors. An event is left untouched.
    ''' </summary>
    Private Sub Insert_InCodeEl( _
            ByVal ceX As EnvDTE.CodeElement, _
            ByVal oTCHandler As TryCatchHandler, _
            ByVal ParentHandlerScheme As HandlerScheme, _
            ByVal RequestedHandlerScheme As HandlerScheme, _
            Optional ByVal ShouldSmartFormat As Boolean = False, _
            Optional ByVal ChangeSchemeIfNeeded As Boolean = False)

        Dim cfX As CodeFunction
        Dim cpX As CodeProperty
        Dim j As Integer
        Dim lCount As Integer
        Dim col As EnvDTE.CodeElements
        Dim oScheme As HandlerScheme
        Dim oSchemeClass As HandlerScheme
        Dim cfSetter As CodeFunction = Nothing
        Dim cfGetter As CodeFunction = Nothing
        Dim codeSchemeProp As HandlerScheme

        Select Case ceX.Kind

            Case EnvDTE.vsCMElement.vsCMElementClass, _
                    EnvDTE.vsCMElement.vsCMElementModule

                'ceX is an instance of auto-referenced type CodeClass
                ' Then:
                '   - Get the header/footer scheme, according to file settings,
                '     eventually looking-up in the parents' settings for a match.
                '   - Call this sub for each of its members, forwarding the found scheme
                '     if requested to look-up in parents.

                oSchemeClass = oTCHandler.GetScheme( _
                        ceX, ParentHandlerScheme, RequestedHandlerScheme, _
                        m_bShouldLookUpForParentHandler, False, True)

                'This is why we used this sub recursively and not a simple loop through codeElements

                col = CType(ceX, CodeClass).Members
                lCount = col.Count
                For j = lCount To 1 Step -1
                    'Whatever else element you can find in a class we call
                    'this same procedure to see if you can continue the scope.
                    'As long as we deal with classes we'll forward the class scheme
                    'not to make the look for parent algorithm work on the entire Project Tree
                    Call Insert_InCodeEl(col.Item(j), oTCHandler, oSchemeClass, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                Next j

            Case EnvDTE.vsCMElement.vsCMElementStruct

                oScheme = oTCHandler.GetScheme( _
                        ceX, ParentHandlerScheme, RequestedHandlerScheme, _
                        m_bShouldLookUpForParentHandler, False, True)

                col = CType(ceX, CodeStruct).Members
                lCount = col.Count
                For j = lCount To 1 Step -1
                    Call Insert_InCodeEl(col.Item(j), oTCHandler, oScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                Next j

            Case EnvDTE.vsCMElement.vsCMElementNamespace
                ' go through each member and check if belongs to the current scope

                col = CType(ceX, CodeNamespace).Members
                lCount = col.Count
                For j = lCount To 1 Step -1
                    Call Insert_InCodeEl(col.Item(j), oTCHandler, ParentHandlerScheme, RequestedHandlerScheme, ShouldSmartFormat, ChangeSchemeIfNeeded)
                Next j

            Case EnvDTE.vsCMElement.vsCMElementFunction

                cfX = CType(ceX, CodeFunction)

                ' Only VB and C# are handled. A function in any other language is neither
                ' instrumented nor counted.
                Select Case ceX.Language
                    Case CodeModelLanguageConstants.vsCMLanguageVB

                        If Not LocalUtils.SkipThisFunction(cfX) Then _
                            Call Insert_InCodeEl_InCodeFuncVB( _
                                cfX, _
                                oTCHandler, _
                                ParentHandlerScheme, _
                                RequestedHandlerScheme, _
                                ShouldSmartFormat, _
                                ChangeSchemeIfNeeded)

                        ' Progress is counted for every VB or C# function, including those
                        ' SkipThisFunction excludes, so the bar advances evenly over all members.
                        Call Me.m_oStatus.IncrementOnly(1)

                    Case CodeModelLanguageConstants.vsCMLanguageCSharp
                        If Not LocalUtils.SkipThisFunction(cfX) Then _
                            Call Insert_InCodeEl_InCodeFuncCS( _
                                cfX, _
                                oTCHandler, _
                                ParentHandlerScheme, _
                                RequestedHandlerScheme, _
                                ShouldSmartFormat, _
                                ChangeSchemeIfNeeded, _
                                False)

                        Call Me.m_oStatus.IncrementOnly(1)

                End Select

            ' Events are deliberately matched here so that nothing is inserted into them and no
            ' progress is counted.
            Case EnvDTE.vsCMElement.vsCMElementEvent

            Case EnvDTE.vsCMElement.vsCMElementProperty

                ' This scheme is common for:
                ' - property methods
                ' - event procedures
                codeSchemeProp = oTCHandler.GetScheme( _
                        ceX, ParentHandlerScheme, RequestedHandlerScheme, _
                        m_bShouldLookUpForParentHandler, False, True)

                cpX = CType(ceX, CodeProperty)

                Select Case ceX.Language
                    Case CodeModelLanguageConstants.vsCMLanguageVB

                        ' Reading an accessor is wrapped, so an exception leaves it Nothing and
                        ' that accessor is neither instrumented nor counted.
                        Try
                            ' VB Setter
                            ' I don't expose it directly since I don't know if it will be Readable from outside ...
                            cfSetter = cpX.Setter
                        Catch ex As Exception
                        End Try

                        Try
                            ' VB Getter
                            cfGetter = cpX.Getter
                        Catch ex As Exception
                        End Try


                        If cfSetter IsNot Nothing Then
                            If Not LocalUtils.SkipThisFunction(cfSetter) Then
                                Call Insert_InCodeEl_InCodeFuncVB( _
                                    cfSetter, _
                                    oTCHandler, _
                                    codeSchemeProp, _
                                    RequestedHandlerScheme, _
                                    ShouldSmartFormat, _
                                    ChangeSchemeIfNeeded)
                            End If
                        End If

                        ' Progress rises by one for each accessor that exists, whether or not
                        ' SkipThisFunction excluded it.
                        If cfSetter IsNot Nothing Then Call Me.m_oStatus.IncrementOnly(1)

                        If cfGetter IsNot Nothing Then
                            If Not LocalUtils.SkipThisFunction(cfGetter) Then
                                Call Insert_InCodeEl_InCodeFuncVB( _
                                    cfGetter, _
                                    oTCHandler, _
                                    codeSchemeProp, _
                                    RequestedHandlerScheme, _
                                    ShouldSmartFormat, _
                                    ChangeSchemeIfNeeded)
                            End If
                        End If

                        If cfGetter IsNot Nothing Then Call Me.m_oStatus.IncrementOnly(1)

                    Case CodeModelLanguageConstants.vsCMLanguageCSharp

                        Try
                            ' C# Setter
                            cfSetter = cpX.Setter
                        Catch ex As Exception
                        End Try

                        Try
                            ' C# Getter
                            cfGetter = cpX.Getter
                        Catch ex As Exception
                        End Try

                        If cfSetter IsNot Nothing Then
                            If Not LocalUtils.SkipThisFunction(cfSetter) Then
                                Call Insert_InCodeEl_InCodeFuncCS( _
                                    cfSetter, _
                                    oTCHandler, _
                                    codeSchemeProp, _
                                    RequestedHandlerScheme, _
                                    ShouldSmartFormat, _
                                    ChangeSchemeIfNeeded, _
                                    False)
                            End If
                        End If

                        If cfSetter IsNot Nothing Then Call Me.m_oStatus.IncrementOnly(1)

                        If cfGetter IsNot Nothing Then
                            If Not LocalUtils.SkipThisFunction(cfGetter) Then
                                Call Insert_InCodeEl_InCodeFuncCS( _
                                    cfGetter, _
                                    oTCHandler, _
                                    codeSchemeProp, _
                                    RequestedHandlerScheme, _
                                    ShouldSmartFormat, _
                                    ChangeSchemeIfNeeded, _
                                    False)
                            End If
                        End If

                        If cfGetter IsNot Nothing Then Call Me.m_oStatus.IncrementOnly(1)

                End Select

        End Select

    End Sub

    ''' <summary>
    ''' Inserts the parsed header at the start of a VB function body and the footer just before its
    ''' end. It removes the function's old marked block first, and optionally formats the span
    ''' between them.
    ''' </summary>
    Private Sub Insert_InCodeEl_InCodeFuncVB( _
            ByVal cfX As CodeFunction, _
            ByVal oTCHandler As TryCatchHandler, _
            ByVal ParentHandlerScheme As HandlerScheme, _
            ByVal RequestedHandlerScheme As HandlerScheme, _
            Optional ByVal ShouldSmartFormat As Boolean = False, _
            Optional ByVal ChangeSchemeIfNeeded As Boolean = False)


        Dim oEPMethod As EditPoint
        Dim oEPMethod1 As EditPoint
        Dim oEPHeader As EditPoint
        Dim oEPFooter As EditPoint
        Dim sHeader As String = ""
        Dim sFooter As String = ""
        Dim oScheme As HandlerScheme
        Dim sLineText As String = ""
        Dim bSkipMemberIsValid As Boolean
        Dim bShouldSkimMemberBecauseSkipIsValid As Boolean
        Dim bCheckOrignalValue As Boolean

        If cfX Is Nothing Then Exit Sub

        If Not Me.m_oStatus Is Nothing Then Me.m_oStatus.SetText("Inserting in: " & cfX.FullName)

        ' When the member's settings are rejected and ShouldSmartFormat is False, which every call
        ' path in this class passes, the member is skipped silently. Otherwise the user is asked
        ' whether to override the settings.
        bSkipMemberIsValid = oTCHandler.AreSettingsValid(cfX)
        bShouldSkimMemberBecauseSkipIsValid = False
        If Not bSkipMemberIsValid Then

            If Not ShouldSmartFormat Then GoTo exit_

            If MsgBox("According to the current Try..Catch blocks insertion " _
                    & "settings, this member should not have a Try..Catch block " _
                    & "inserted." & System.Environment.NewLine & System.Environment.NewLine & _
                    "Should CodeSMART ignore these settings and try to insert a Try..Catch " _
                    & "block?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation) <> MsgBoxResult.Yes Then Exit Sub

            ' After a Yes, True is passed as GetScheme's fifth argument so a scheme is produced
            ' despite the settings.
            bShouldSkimMemberBecauseSkipIsValid = True

        End If

        ' Before eventually continuing, let's save the original value of the boolean
        ' in order to allow the manual members inspection feature to skip this function
        ' if it has already been processed by the TCB function insertion feature (and viceversa)
        bCheckOrignalValue = m_CheckIfFunctionSettingsAreOK

        ' Because RemoveBeforeInsertion always resets m_CheckIfFunctionSettingsAreOK before
        ' insertion runs, the captured value is False on every path shown, so the old block of
        ' this function is removed below.
        oScheme = oTCHandler.GetScheme(cfX, ParentHandlerScheme, RequestedHandlerScheme, _
                m_bShouldLookUpForParentHandler, bShouldSkimMemberBecauseSkipIsValid, True)

        ' No text is inserted when the resolved scheme is invalid or its name is exactly "Skip".
        If Not oScheme.IsValid Then Exit Sub

        If oScheme.Name.Equals("Skip") Then Exit Sub

        sHeader = TCCode_ParseAndEventuallyEncloseWithinMarkers( _
                oScheme.Header, cfX, S_VB_EHH_BEGIN, S_VB_EHH_END)
        sFooter = TCCode_ParseAndEventuallyEncloseWithinMarkers( _
                oScheme.Footer, cfX, S_VB_EHF_BEGIN, S_VB_EHF_END)

        ' Removing the old marked block before inserting keeps a member from ending up with two
        ' headers and two footers after repeated runs.
        If Not bCheckOrignalValue Then Call Insert_InCodeEl_RemovePreviousHeaderAndFooter(cfX)

        oEPMethod1 = cfX.StartPoint.CreateEditPoint
        oEPMethod = oEPMethod1.CreateEditPoint

        Dim oLi As Globals.Utils.LineInfo = LocalUtils.GetFirstVbCodeLine(cfX, oEPMethod)

        ' VB requires a constructor's MyBase.New or Me.New call to be its first statement, so the
        ' header goes on the line after it. For any other method, the header goes at column 1 of
        ' the body's first line.
        If oLi.PureCodeLine.StartsWith("MyBase.New(") OrElse oLi.PureCodeLine.StartsWith("Me.New(") Then
            ' In the specific case of a Class Constructor, let's insert the block right after
            ' the MyBase.New code line, if any, beautifying the inserted block content ...
            oEPMethod.LineDown()
            Call CsUtl.InsureItIsValidLine(oEPMethod)
        Else
            oEPMethod.MoveToLineAndOffset(cfX.GetStartPoint(vsCMPart.vsCMPartBody).Line, 1)
        End If

        ' The footer is placed at the start of the line that holds the body's end point, so it
        ' lands above the closing End line.
        oEPHeader = cfX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
        oEPHeader.StartOfLine()
        ' The footer is inserted first because it lies below the header position. Inserting it
        ' first leaves oEPMethod's line unchanged, so the header still lands where it was
        ' computed.
        oEPHeader.Insert(sFooter)
        If Not m_bDocumentModified Then m_bDocumentModified = True
        oEPFooter = oEPHeader.CreateEditPoint
        oEPMethod.StartOfLine()
        oEPMethod.Insert(sHeader)

        If ShouldSmartFormat Then

            ' Ensure that the active point is located within the first code line
            Try
                Dim oTSel As TextSelection = oEPMethod.Parent.Selection
                oTSel.MoveToAbsoluteOffset(oTSel.ActivePoint.AbsoluteCharOffset)
                oTSel = Nothing
            Catch
            End Try

            ' The span formatted runs from the method's start to the point captured after the
            ' footer, so the inserted lines are indented to match the method.
            oEPMethod1.SmartFormat(oEPFooter)

        End If

exit_:

    End Sub

    ''' <summary>
    ''' C# counterpart of the VB inserter. Members whose settings are rejected are skipped without a
    ''' prompt, and any exception in the sequence ends this member silently.
    ''' </summary>
    Private Sub Insert_InCodeEl_InCodeFuncCS( _
            ByVal cfX As CodeFunction, _
            ByVal oTCHandler As TryCatchHandler, _
            ByVal ParentHandlerScheme As HandlerScheme, _
            ByVal RequestedHandlerScheme As HandlerScheme, _
            Optional ByVal ShouldSmartFormat As Boolean = False, _
            Optional ByVal OnlyIfEventHandler As Boolean = False, _
            Optional ByVal ChangeSchemeIfNeeded As Boolean = False)


        Dim oEPMethod As EditPoint
        Dim oEPMethod1 As EditPoint
        Dim oEPHeader As EditPoint
        Dim oEPFooter As EditPoint
        Dim sHeader As String = ""
        Dim sFooter As String = ""
        Dim oScheme As HandlerScheme
        Dim bCheckOrignalValue As Boolean

        ' Captured before the null check, with the same meaning as in the VB helper: False during
        ' insertion, so the old block of this function is removed.
        bCheckOrignalValue = m_CheckIfFunctionSettingsAreOK

        If cfX Is Nothing Then Exit Sub

        If Not Me.m_oStatus Is Nothing Then Me.m_oStatus.SetText("Inserting in: " & cfX.FullName)

        Try
            If Not oTCHandler.AreSettingsValid(cfX) Then Exit Sub

            oScheme = oTCHandler.GetScheme(cfX, ParentHandlerScheme, RequestedHandlerScheme, _
                    m_bShouldLookUpForParentHandler, False, True)

            If Not oScheme.IsValid Then Exit Sub
            If oScheme.Name.Equals("Skip") Then Exit Sub

            sHeader = TCCode_ParseAndEventuallyEncloseWithinMarkers( _
                    oScheme.Header, cfX, S_CS_EHH_BEGIN, S_CS_EHH_END)
            sFooter = TCCode_ParseAndEventuallyEncloseWithinMarkers( _
                    oScheme.Footer, cfX, S_CS_EHF_BEGIN, S_CS_EHF_END)

            If Not bCheckOrignalValue Then Call Insert_InCodeEl_RemovePreviousHeaderAndFooter(cfX)

            oEPMethod1 = cfX.StartPoint.CreateEditPoint
            oEPMethod = oEPMethod1.CreateEditPoint

            ' Here we avoid the previous (unreliable) detection method
            CsFunctionPoints.GetStartAndEndPoints(cfX, oEPMethod, oEPHeader)

            ' As in the VB helper, the footer goes in first so the header position above it does
            ' not move.
            oEPHeader.Insert(sFooter)

            If Not m_bDocumentModified Then m_bDocumentModified = True

            oEPFooter = oEPHeader.CreateEditPoint
            oEPMethod.Insert(sHeader)

            If ShouldSmartFormat Then oEPMethod1.SmartFormat(oEPFooter)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Expands a template through the parameter parser for the given function and returns text
    ''' ending in a line break. With markers on, the parsed text "Try" plus a line break becomes the
    ''' begin marker, a line break, that text, then the end marker and a line break. With markers
    ''' off, "Try" gains one line break, while text that already ends in one is returned as it is.
    ''' </summary>
    Private Function TCCode_ParseAndEventuallyEncloseWithinMarkers(ByVal sCodeFromTemplate As String, _
            ByVal cfX As CodeFunction, ByVal sBeginMarker As String, _
            ByVal sEndMarker As String) As String

        Dim bShouldEncloseWithinCsMarkers As Boolean
        bShouldEncloseWithinCsMarkers = m_Settings.bInsertCSComments
        ' Relies on m_oParamParser, which exists only during an InsertInScope run.
        Dim sParsedCodeFromTemplate As String = _
                m_oParamParser.ParseCodeFunction(sCodeFromTemplate, cfX, True, True)

        Return IIf(bShouldEncloseWithinCsMarkers, sBeginMarker & vbNewLine, "") & _
                sParsedCodeFromTemplate & IIf(bShouldEncloseWithinCsMarkers, sEndMarker & vbNewLine, _
                IIf(sParsedCodeFromTemplate.EndsWith(vbNewLine), "", vbNewLine))

    End Function

    ''' <summary>
    ''' Deletes a function's existing marked header and footer, if all four markers are found inside
    ''' it, before new text is inserted.
    ''' </summary>
    Private Sub Insert_InCodeEl_RemovePreviousHeaderAndFooter(ByVal cfX As CodeFunction)

        Dim otcb As TryCatchBlock
        otcb = LookForHeaderAndFooter(cfX)
        If otcb.bIsOK Then
            ' Each end point is moved to the start of the line after its marker, so the deletion
            ' takes the whole marker line including its line break.
            otcb.epHeaderEnd.StartOfLine()
            otcb.epHeaderEnd.LineDown()
            otcb.epFooterEnd.StartOfLine()
            otcb.epFooterEnd.LineDown()

            ' Let's delete from the bottom up

            otcb.epFooterStart.Delete(otcb.epFooterEnd)
            otcb.epHeaderStart.Delete(otcb.epHeaderEnd)

            If cfX.Language = CodeModelLanguageConstants.vsCMLanguageCSharp And _
                   (cfX.FunctionKind = vsCMFunction.vsCMFunctionPropertyGet Or _
                    cfX.FunctionKind = vsCMFunction.vsCMFunctionPropertySet) Then

                Dim cpParent As CodeProperty = cfX.Parent
                Dim ccParent As CodeClass = cpParent.Parent
                Dim ceMembers As CodeElements = ccParent.Members

            End If

        End If

    End Sub

    ''' <summary>
    ''' Finds the four markers for the function's language in order: header begin, header end,
    ''' footer begin, footer end. Each search starts where the previous match ended, and each match
    ''' must lie between the function's first and last lines. bIsOK becomes True only if all four
    ''' are found this way; any miss leaves it False and the caller deletes nothing.
    ''' </summary>
    Private Function LookForHeaderAndFooter(ByVal cfX As CodeFunction) As TryCatchBlock

        LookForHeaderAndFooter.bIsOK = False
        Dim vsFOption As vsFindOptions
        Dim sAddBeginEHH As String = ""
        Dim sAddEndEHH As String = ""
        Dim sAddBeginEHF As String = ""
        Dim sAddEndEHF As String = ""
        Dim sMsg As String = ""
        ' A Nothing function, or a language other than VB or C#, returns bIsOK False.
        If cfX Is Nothing Then Exit Function

        Select Case cfX.Language
            Case CodeModelLanguageConstants.vsCMLanguageVB
                sAddBeginEHH = S_VB_EHH_BEGIN
                sAddEndEHH = S_VB_EHH_END
                sAddBeginEHF = S_VB_EHF_BEGIN
                sAddEndEHF = S_VB_EHF_END
            Case CodeModelLanguageConstants.vsCMLanguageCSharp
                sAddBeginEHH = S_CS_EHH_BEGIN
                sAddEndEHH = S_CS_EHH_END
                sAddBeginEHF = S_CS_EHF_BEGIN
                sAddEndEHF = S_CS_EHF_END
            Case Else
                Exit Function
        End Select


        Dim oEPRemoBefore As EditPoint
        Dim oEPWork As EditPoint
        Dim lpJustAfter As Integer
        Dim lpJustBefore As Integer
        oEPWork = cfX.StartPoint.CreateEditPoint
        ' vsFOption starts at zero, so whole-word matching is the only find option in effect.
        vsFOption = vsFOption Or vsFindOptions.vsFindOptionsMatchWholeWord
        'find the lines to search between...
        lpJustAfter = cfX.StartPoint.Line
        lpJustBefore = cfX.EndPoint.Line
        'First look for the header begin marker...
        If oEPWork.FindPattern(sAddBeginEHH, vsFOption, oEPRemoBefore, Nothing) Then
            If oEPWork.Line >= lpJustAfter And oEPRemoBefore.Line <= lpJustBefore Then
                '...this is the beginning.
                LookForHeaderAndFooter.epHeaderStart = oEPWork.CreateEditPoint
                oEPWork.MoveToPoint(oEPRemoBefore)
                If oEPWork.FindPattern(sAddEndEHH, vsFOption, oEPRemoBefore, Nothing) Then
                    If oEPWork.Line >= lpJustAfter And oEPRemoBefore.Line <= lpJustBefore Then
                        '...and this is the end.
                        oEPWork.CharRight(sAddEndEHH.Length)
                        LookForHeaderAndFooter.epHeaderEnd = oEPWork.CreateEditPoint
                        oEPWork.MoveToPoint(oEPRemoBefore)
                        If oEPWork.FindPattern(sAddBeginEHF, vsFOption, oEPRemoBefore, Nothing) Then
                            If oEPWork.Line >= lpJustAfter And oEPRemoBefore.Line <= lpJustBefore Then
                                '...this is the beginning.
                                LookForHeaderAndFooter.epFooterStart = oEPWork.CreateEditPoint
                                oEPWork.MoveToPoint(oEPRemoBefore)
                                If oEPWork.FindPattern(sAddEndEHF, vsFOption, oEPRemoBefore, Nothing) Then
                                    If oEPWork.Line >= lpJustAfter And oEPRemoBefore.Line <= lpJustBefore Then
                                        '...and this is the end.
                                        oEPWork.CharRight(sAddEndEHF.Length)
                                        ' oEPWork itself is stored, not a copy, because it is not
                                        ' moved again after this.
                                        LookForHeaderAndFooter.epFooterEnd = oEPWork
                                        LookForHeaderAndFooter.bIsOK = True
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        End If
    End Function

#End Region


#Region "Remove procedures"
    '======================================================================

    Private Sub Remove_FromProject(ByVal prjX As Project)

        ' Mirrors Insert_InProject for removal. It applies the same project-kind and language
        ' filter, but sets no handler language, because each function builds its own handler.
        If m_bOperationStopped Then Exit Sub
        If prjX Is Nothing = True Then Exit Sub

        ' A project of this fixed Kind is walked through its items with no language check, as on
        ' the insertion side.
        If prjX.Kind.Equals("{7D353B21-6E36-11D2-B35A-0000F81F0C06}") Then
            ' In the case where the exception handling project is stored as
            ' a physical folder, go through its files one-by-one
            Try
                Call Remove_FromProject_FromProjectItems(prjX.ProjectItems)
            Catch ex As Exception
            End Try

        Else

            Dim codeMdl As CodeModel
            Try
                codeMdl = prjX.CodeModel
            Catch ex As Exception
                codeMdl = Nothing
            End Try

            If codeMdl IsNot Nothing Then
                If codeMdl.Language = CodeModelLanguageConstants.vsCMLanguageCSharp Or codeMdl.Language = CodeModelLanguageConstants.vsCMLanguageVB Then

                    Try
                        Call Remove_FromProject_FromProjectItems(prjX.ProjectItems)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks a ProjectItems collection in the same order as the insertion walker: sub-projects
    ''' first, then nested items, then the item itself. The stop flag is checked after each call.
    ''' </summary>
    Private Sub Remove_FromProject_FromProjectItems( _
            ByVal piXs As EnvDTE.ProjectItems)

        If m_bOperationStopped Then Exit Sub
        If piXs Is Nothing Then Exit Sub

        Dim i As Integer
        For i = 1 To piXs.Count

            Dim oPI As EnvDTE.ProjectItem
            Try
                oPI = piXs.Item(i)
            Catch ex As Exception
                oPI = Nothing
            End Try

            If oPI IsNot Nothing Then

                Dim oPrj As Project
                Try
                    oPrj = oPI.SubProject
                Catch ex As Exception
                    oPrj = Nothing
                End Try
                If oPrj IsNot Nothing Then
                    Call Remove_FromProject(oPrj)
                    If m_bOperationStopped Then Exit For
                Else

                    ' As on the insertion side, items whose Collection is a different collection
                    ' are skipped.
                    If oPI.Collection Is piXs Then
                        Dim pis As EnvDTE.ProjectItems = Nothing
                        ' Does the current project item have sub project items ?
                        pis = oPI.ProjectItems
                        If pis IsNot Nothing Then
                            If pis.Count > 0 Then
                                Call Remove_FromProject_FromProjectItems(pis)
                                If m_bOperationStopped Then Exit For
                            End If
                        End If

                        ' Project-scope removal counts progress for each element and writes a pane
                        ' line for each file.
                        Call Remove_FromProjectItem(oPI, True, False)
                        If m_bOperationStopped Then Exit For

                    End If
                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Processes one file for removal. DisplayStatusBar True counts progress for each element and
    ''' allows an output-pane line. False, as used by the pre-insertion clean-up, does neither. The
    ''' window handling matches Insert_InProjectItem.
    ''' </summary>
    Private Sub Remove_FromProjectItem( _
            ByVal piX As EnvDTE.ProjectItem, _
            Optional ByVal DisplayStatusBar As Boolean = True, _
            Optional ByVal NoStatusToPane As Boolean = False)

        Dim fcm As FileCodeModel
        Dim lCount As Integer
        Dim oWin As Window
        Dim oTextDoc As TextDocument
        Dim bDocOpened As Boolean
        Dim col As EnvDTE.CodeElements
        Dim i As Integer
        Dim oEP As EditPoint
        Dim sLanguage As String = ""
        Dim sProjItemName As String = ""

        ' A stop request is checked once per file, as in insertion.
        If CsUtl.IsOperationStopRequested Then
            m_bOperationStopped = True
            Exit Sub
        End If

        ' If the document cannot be opened, we should skip it.
        oEP = Nothing
        Try

            ' Let's make some checks...
            Try
                fcm = piX.FileCodeModel
                col = piX.FileCodeModel.CodeElements
                lCount = col.Count
                sLanguage = piX.FileCodeModel.Language
                ' Files without a code model, or with no elements, jump to the label, which leaves
                ' the method.
                If lCount = 0 Then GoTo exit_
            Catch ex As Exception
                GoTo exit_
            End Try

            sProjItemName = m_oSupp.GetStatusName(piX)

            oWin = Nothing
            oTextDoc = Nothing
            bDocOpened = False
            If piX.IsOpen(EnvDTE.Constants.vsViewKindCode) Then
                ' The Active document (the most probable) is already opened
                ' let's get the object
                Try
                    oTextDoc = piX.Document.Object("")
                Catch ex As Exception
                End Try
            Else
                Try
                    oWin = piX.Open(EnvDTE.Constants.vsViewKindCode)
                    oTextDoc = piX.Document.Object("")
                    bDocOpened = Not oWin Is Nothing
                Catch ex As Exception
                End Try
            End If

            If oTextDoc IsNot Nothing Then
                ' Here we check if a project item is Source Safe checked out or not
                If Not Utl.InsureDocumentIsModifiable(m_DteMain, oTextDoc.Parent) Then
                    MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                    ' Here a window this method opened is closed without saving before the file is
                    ' skipped.
                    If bDocOpened Then oWin.Close(vsSaveChanges.vsSaveChangesNo)
                    GoTo exit_
                End If

                ' Ensure that the active point is located within the first code line
                Try
                    Dim oTSel As TextSelection = oTextDoc.Selection
                    oTSel.MoveToAbsoluteOffset(oTSel.ActivePoint.AbsoluteCharOffset)
                    oTSel = Nothing
                Catch
                End Try

                ' Cleared before the element walk, so only removals from this file decide whether
                ' it is formatted and tracked.
                m_bDocumentModified = False
                For i = lCount To 1 Step -1
                    ' Top-level elements are walked from last to first, so deletions lower in the
                    ' file leave the elements above in place.
                    Call Remove_FromCodeEl(col.Item(i), Not DisplayStatusBar)
                Next i

                If m_bDocumentModified Then
                    ' Ok, let's smart format the document here ...
                    oEP = oTextDoc.StartPoint.CreateEditPoint
                    Call oEP.SmartFormat(oTextDoc.EndPoint)
                    ' As on the insertion side, a modified file in a hidden window stays open and
                    ' is listed in m_OpenDocs, instead of being closed below.
                    If m_bDocumentModified Then
                        ' Keep track of the modified documents which were opened in hidden windows
                        If bDocOpened Then
                            If Not oWin.Visible Then
                                Call m_OpenDocs.Add(oTextDoc.Parent.ProjectItem)
                                bDocOpened = False
                            End If
                        End If
                    End If
                End If

                If DisplayStatusBar And Not NoStatusToPane Then Call m_owPane.AddLine("Removed try..catch member blocks from: " & sProjItemName, False)

            End If

            If bDocOpened Then oWin.Close(vsSaveChanges.vsSaveChangesNo)

exit_:
            Exit Sub

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Recursive removal dispatcher. Classes, modules, structs and namespaces recurse into their
    ''' members from last to first, functions go to Remove_FromCodeEl_FromCodeFunc, and properties
    ''' handle each accessor. Events and other element kinds are ignored.
    ''' </summary>
    Private Sub Remove_FromCodeEl(ByVal ceX As EnvDTE.CodeElement, _
            Optional ByVal NoStatus As Boolean = False)

        Dim cfX As CodeFunction
        Dim cpX As CodeProperty
        Dim j As Integer
        Dim lCount As Integer
        Dim col As EnvDTE.CodeElements
        Dim cfSetter As CodeFunction = Nothing
        Dim cfGetter As CodeFunction = Nothing

        Select Case ceX.Kind

            Case EnvDTE.vsCMElement.vsCMElementClass, EnvDTE.vsCMElement.vsCMElementModule
                'ceX is an instance of auto-referenced type CodeClass
                col = CType(ceX, CodeClass).Members
                lCount = col.Count

                For j = lCount To 1 Step -1
                    'Whatever else element you can find in a class we call
                    'this same procedure to see if you can continue the scope.
                    Call Remove_FromCodeEl(col.Item(j), NoStatus)
                Next j

            Case EnvDTE.vsCMElement.vsCMElementStruct
                col = CType(ceX, CodeStruct).Members
                lCount = col.Count
                For j = lCount To 1 Step -1
                    Call Remove_FromCodeEl(col.Item(j), NoStatus)
                Next j

            Case EnvDTE.vsCMElement.vsCMElementNamespace

                col = CType(ceX, CodeNamespace).Members
                lCount = col.Count
                For j = lCount To 1 Step -1
                    Call Remove_FromCodeEl(col.Item(j), NoStatus)
                Next j

            Case EnvDTE.vsCMElement.vsCMElementFunction

                cfX = CType(ceX, CodeFunction)

                Select Case ceX.Language
                    Case CodeModelLanguageConstants.vsCMLanguageVB

                        If Not LocalUtils.SkipThisFunction(cfX) Then _
                            Call Remove_FromCodeEl_FromCodeFunc(cfX, NoStatus)

                        ' For plain functions, progress is counted even when SkipThisFunction
                        ' excludes the function. NoStatus stops all counting.
                        If Not NoStatus Then Call Me.m_oStatus.IncrementOnly(1)

                    Case CodeModelLanguageConstants.vsCMLanguageCSharp

                        If Not LocalUtils.SkipThisFunction(cfX) Then Call Remove_FromCodeEl_FromCodeFunc(cfX, NoStatus)

                        If Not NoStatus Then Call Me.m_oStatus.IncrementOnly(1)

                End Select

            Case EnvDTE.vsCMElement.vsCMElementProperty

                cpX = CType(ceX, CodeProperty)
                Select Case ceX.Language
                    Case CodeModelLanguageConstants.vsCMLanguageVB

                        ' In VB the accessors are read directly, while the C# branch below wraps
                        ' the reads in Try. Each accessor counts progress only when
                        ' SkipThisFunction accepts it.
                        If cpX.Setter IsNot Nothing Then

                            If Not LocalUtils.SkipThisFunction(cpX.Setter) Then
                                Call Remove_FromCodeEl_FromCodeFunc(cpX.Setter, NoStatus)
                                If Not NoStatus Then Call Me.m_oStatus.IncrementOnly(1)
                            End If

                        End If

                        If cpX.Getter IsNot Nothing Then
                            If Not LocalUtils.SkipThisFunction(cpX.Getter) Then
                                Call Remove_FromCodeEl_FromCodeFunc(cpX.Getter, NoStatus)
                                If Not NoStatus Then Call Me.m_oStatus.IncrementOnly(1)
                            End If
                        End If

                    Case CodeModelLanguageConstants.vsCMLanguageCSharp

                        ' An exception while reading an accessor leaves it Nothing, so that
                        ' accessor is skipped and not counted.
                        Try
                            ' C# Getter
                            cfGetter = cpX.Getter
                        Catch ex As Exception
                        End Try

                        Try
                            ' C# Setter
                            cfSetter = cpX.Setter
                        Catch ex As Exception
                        End Try

                        If cfSetter IsNot Nothing Then
                            If Not LocalUtils.SkipThisFunction(cpX.Setter) Then
                                Call Remove_FromCodeEl_FromCodeFunc(cpX.Setter, NoStatus)
                                If Not NoStatus Then Call Me.m_oStatus.IncrementOnly(1)
                            End If
                        End If


                        If cfGetter IsNot Nothing Then
                            If Not LocalUtils.SkipThisFunction(cpX.Getter) Then
                                Call Remove_FromCodeEl_FromCodeFunc(cpX.Getter, NoStatus)
                                If Not NoStatus Then Call Me.m_oStatus.IncrementOnly(1)
                            End If
                        End If

                End Select

        End Select

    End Sub


    ''' <summary>
    ''' Removes a function's marked header and footer when its scheme is valid and not named "Skip".
    ''' While the pre-insertion flag is set, it also requires AreSettingsValid to accept the
    ''' function. It marks the document as modified when it deletes anything.
    ''' </summary>
    Private Sub Remove_FromCodeEl_FromCodeFunc(ByVal cfX As CodeFunction, _
            Optional ByVal NoStatus As Boolean = False)

        Dim Scheme As HandlerScheme

        If cfX Is Nothing Then Exit Sub

        ' obtain the scheme here
        With New TryCatchHandler( _
                m_DteMain, _
                m_DbServer.gDbTeam, _
                m_Settings, _
                cfX.Language)

            ' A new handler is built for each function in the function's own language, and the
            ' scheme is resolved with parent look-up on. This lets removal work without the shared
            ' handler that insertion uses.
            Scheme = .GetScheme(cfX, New HandlerScheme, New HandlerScheme, True, False, True)

        End With

        If Not Scheme.IsValid Then Exit Sub ' E.g. a nested Sub belonging to a .doc macro-code

        If Scheme.IsValid And Scheme.Name.Equals("Skip") Then Exit Sub

        Dim otcb As TryCatchBlock

        If Not NoStatus Then _
            If Not Me.m_oStatus Is Nothing Then Me.m_oStatus.SetText("Removing from: " & cfX.FullName)

        otcb = LookForHeaderAndFooter(cfX)
        If otcb.bIsOK Then

            ' During RemoveBeforeInsertion, a member whose settings are rejected keeps its block.
            ' A standalone removal run skips this check and removes every block it finds.
            If m_CheckIfFunctionSettingsAreOK Then

                Dim tChdl As TryCatchHandler

                tChdl = New TryCatchHandler( _
                     m_DteMain, _
                     m_DbServer.gDbTeam, _
                     m_Settings, _
                     cfX.Language)

                Dim bSkipMemberIsValid As Boolean
                bSkipMemberIsValid = tChdl.AreSettingsValid(cfX)
                tChdl = Nothing ' Release the resource
                If Not bSkipMemberIsValid Then Exit Sub

            End If

            ' Both end points are moved to the start of the next line, so the whole marker lines
            ' are deleted along with their line breaks.
            otcb.epHeaderEnd.StartOfLine()
            otcb.epHeaderEnd.LineDown()
            otcb.epFooterEnd.StartOfLine()
            otcb.epFooterEnd.LineDown()

            'Let's delete from the bottom up
            otcb.epFooterStart.Delete(otcb.epFooterEnd)
            otcb.epHeaderStart.Delete(otcb.epHeaderEnd)

            ' Setting the flag makes Remove_FromProjectItem format the file and track a hidden
            ' window. It also counts toward the insertion pass's modified check when called during
            ' preparation.
            If Not m_bDocumentModified Then m_bDocumentModified = True

        End If
    End Sub

#End Region

End Class
