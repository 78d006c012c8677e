Imports EnvDTE
Imports System.Runtime.InteropServices

Public Class CSortProcedures
#Region " Declarations "
    ''' <summary>
    ''' Caption of the message box shown when a document cannot be made modifiable before sorting.
    ''' </summary>
    Private Const S_APP_NAME As String = "CodeSMART"
    ''' <summary>
    ''' C# directive prefixes, compared with exact case against the start of a trimmed line; the #if
    ''' pair bounds the blocks that Step0 records, and the #region pair is both detected in Step2
    ''' and written back in Step4.
    ''' </summary>
    Private Const S_CS_ENDIF As String = "#endif"
    Private Const S_CS_ENDREG As String = "#endregion"
    Private Const S_CS_IF As String = "#if"
    Private Const S_CS_REGION As String = "#region"
    ''' <summary>
    ''' Single-letter codes read from the SortOrder setting; CItem.GetKey walks that string and
    ''' appends scope, name-plus-signature or type for each letter it meets, so the default "STN"
    ''' sorts by scope, then type, then name.
    ''' </summary>
    Private Const S_SCOPE As String = "S"
    Private Const S_SIGNATURE As String = "N"
    Private Const S_TYPE As String = "T"
    ''' <summary>
    ''' VB directive prefixes, also matched with exact case, so a trimmed line must begin with these
    ''' spellings to be treated as a directive.
    ''' </summary>
    Private Const S_VB_ENDIF As String = "#End If"
    Private Const S_VB_ENDREG As String = "#End Region"
    Private Const S_VB_IF As String = "#If"
    Private Const S_VB_REGION As String = "#Region"
    Private m_addinMain As EnvDTE.AddIn
    ''' <summary>
    ''' No member of this class assigns this flag, so it keeps its default False and both the
    ''' constructor and GetOptions take the DBEngine branch.
    ''' </summary>
    Private m_bUsePrivateDBEngine As Boolean
    Private m_DBEngine As DAO.DBEngine
    Private m_dteMain As EnvDTE.DTE
    Private m_gDbTeam As DAO.Database
    ''' <summary>
    ''' Selects VB or C# handling in every helper that reads lines; GetOptions, SortProject and
    ''' SortProjectItem overwrite it for each document or project, so it must be set before any Step
    ''' method runs.
    ''' </summary>
    Private m_LanguageType As Globals.ELanguageType
    ''' <summary>
    ''' Collects project items that were changed while their window was not visible; created at the
    ''' start of GetOptions and dropped in its Finally block.
    ''' </summary>
    Private m_OpenDocs As SolvaRen.COpenDocuments
    ''' <summary>
    ''' Used only to build the item name written to the output pane after a document is sorted.
    ''' </summary>
    Private m_oSuppUtil As New SolvaRen.CSuppGlobal
    Private m_oWorkspace As DAO.Workspace
    ''' <summary>
    ''' Output pane created in GetOptions; SortDocument writes to it unless NoStatusToPane is True,
    ''' so it must exist before SortDocument runs with logging.
    ''' </summary>
    Private m_owPane As SolvaRen.COutputPane
    Private m_PrivDBEngine As DAO.PrivDBEngine
    ''' <summary>
    ''' A structure, so each CItem receives its own copy of these settings, while the SortedLists
    ''' inside the copies are the same shared objects; GetOptions resets it to an empty value when
    ''' it finishes.
    ''' </summary>
    Private m_SortSettings As stSortSettings
    Private oAppSettings_HKCU As SolvaRen.CAppSettings
    Private oAppSettings_HKLM As SolvaRen.CAppSettings
    ''' <summary>
    ''' Progress counters for the status bar in project scope: the total comes from CountProject,
    ''' and the current value is increased once per non-subproject item in SortProjectItems.
    ''' </summary>
    Private ProgressCurrent As Integer = 0
    Private ProgressTotal As Integer = 0
    ''' <summary>
    ''' Set by SortProjectItem when a stop request is seen; SortProject, SortProjectItems and
    ''' SortSolution check it after each item or project to leave their loops. GetOptions clears it
    ''' before dispatching.
    ''' </summary>
    Private m_bOperationStopped As Boolean
    ''' <summary>
    ''' Line where the first sortable top-level element begins, including its leading comments, as
    ''' computed by SortDocument; members starting above it and regions starting at or above it stay
    ''' where they are. It is 0 until SortDocument runs, which lets every member through.
    ''' </summary>
    Private m_iFirstLine As Integer = 0
#End Region
    ''' <summary>
    ''' Stores the environment, settings and database objects so GetOptions can pass them to the
    ''' formatter's Init; gDBEngine arrives late-bound as Object and goes into whichever engine
    ''' field the flag selects.
    ''' </summary>
    Sub New(ByVal DteObject As EnvDTE.DTE, _
            ByVal AddinObject As EnvDTE.AddIn, _
            ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
            ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, _
            ByVal gWorkspace As DAO.Workspace, _
            ByVal gDbTeam As DAO.Database, _
            ByVal gDBEngine As Object)
        m_dteMain = DteObject
        m_addinMain = AddinObject
        oAppSettings_HKCU = AppSettingsObject_HKCU
        oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oWorkspace = gWorkspace
        m_gDbTeam = gDbTeam
        If m_bUsePrivateDBEngine = True Then
            m_PrivDBEngine = gDBEngine
        Else
            m_DBEngine = gDBEngine
        End If
    End Sub
    ''' <summary>
    ''' Entry point for one sort run. It stops at once if the formatter's SortProcedures returns
    ''' False, otherwise reads LastSortingScope and runs the matching branch. Each branch opens a
    ''' single undo context, so the whole sort can be undone in one step; the Finally block closes
    ''' that context even after an exception, clears the status bar and discards the per-run state.
    ''' </summary>
    Public Sub GetOptions()

        ' The formatter is initialised with the same environment, settings and database objects
        ' this class received; only the engine argument differs between the two Init calls, and
        ' its SortProcedures result decides whether sorting proceeds.
        With New AxCsFormatterNet2K3.CFormatter
            If m_bUsePrivateDBEngine = True Then
                .Init(m_dteMain, m_addinMain, _
                oAppSettings_HKCU, oAppSettings_HKLM, _
                m_oWorkspace, m_gDbTeam, m_PrivDBEngine)
            Else
                .Init(m_dteMain, m_addinMain, _
                oAppSettings_HKCU, oAppSettings_HKLM, _
                m_oWorkspace, m_gDbTeam, m_DBEngine)
            End If
            ' Leaving here happens before any undo context, output pane or status bar change is
            ' made, so nothing needs undoing.
            If .SortProcedures = False Then Return ' operation aborted

        End With
        ' Get sort settings
        m_SortSettings.SortScope = oAppSettings_HKCU.GetSetting("SortProcedures", "LastSortingScope", SolvaRen.ScopeCombo.enmScope_classAtCursor)
        m_OpenDocs = New SolvaRen.COpenDocuments
        m_dteMain.StatusBar.Clear()
        m_owPane = New SolvaRen.COutputPane
        m_owPane.Init(m_dteMain)

        ' Cleared for each run so a stop requested during an earlier project sort does not end
        ' this one at once.
        m_bOperationStopped = False
        Try
            ' The scope read above only chooses the branch; each branch then replaces
            ' m_SortSettings entirely with the result of CSortSettings.GetSortSettings, which
            ' reads the same scope setting again.
            Select Case m_SortSettings.SortScope
                Case SolvaRen.ScopeCombo.enmScope_classAtCursor
                    Dim ce As CodeElement
                    With New SolvaRen.CSuppGlobal
                        Try
                            ' Any exception from the lookup becomes Nothing, and the branch then
                            ' does nothing at all.
                            ce = .CEFP(m_dteMain.ActiveDocument, Nothing, SolvaRen.CEFP_MaxDepth.depthClasses)
                        Catch ex As Exception
                            ce = Nothing
                        End Try
                    End With
                    If Not ce Is Nothing Then
                        Dim tdX As TextDocument
                        Try
                            ' A document without a TextDocument object, or one whose lookup
                            ' throws, leaves this branch without opening an undo context.
                            tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
                        Catch ex As Exception
                            tdX = Nothing
                        End Try
                        If Not tdX Is Nothing Then
                            ' The language must be known before CSortSettings is built, because it
                            ' chooses both the settings subkey and the row of type and scope
                            ' labels.
                            m_LanguageType = Globals.Utils.GetActiveDocumentLanguageType(m_dteMain)
                            Dim oSortSettings As New CSortSettings(oAppSettings_HKCU, m_LanguageType)
                            m_SortSettings = oSortSettings.GetSortSettings()
                            oSortSettings = Nothing
                            ' Non-strict undo context named after the class; it stays open through
                            ' SortCodeEL and is closed in the Finally block.
                            m_dteMain.UndoContext.Open("Sort procedures ('" & ce.Name & "' class)", False)
                            SortCodeEL(ce, tdX, True, True)
                        End If
                    End If
                Case SolvaRen.ScopeCombo.enmScope_activeDocument
                    Dim tdX As TextDocument
                    Try
                        tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
                    Catch ex As Exception
                        tdX = Nothing
                    End Try
                    If Not tdX Is Nothing Then
                        m_LanguageType = Globals.Utils.GetActiveDocumentLanguageType(m_dteMain)
                        Dim oSortSettings As New CSortSettings(oAppSettings_HKCU, m_LanguageType)
                        m_SortSettings = oSortSettings.GetSortSettings()
                        oSortSettings = Nothing
                        m_dteMain.UndoContext.Open("Sort procedures (entire document)", False)
                        ' NoStatusToPane True keeps the single-document case out of the output
                        ' pane, which this branch never titles.
                        SortDocument(tdX, True)
                    End If
                Case SolvaRen.ScopeCombo.enmScope_activeProject
                    ' The project scope opens a strict undo context and writes a title to the pane
                    ' before and after the walk.
                    m_dteMain.UndoContext.Open("Sort procedures (entire project)", True)
                    m_owPane.AddTitle("Sorting procedures in scope: current project", False)
                    Dim prjX As EnvDTE.Project
                    ' With no active document the first selected solution project is used; an
                    ' empty selection makes GetValue throw, which the outer Catch reports.
                    ' Otherwise the project that owns the active document is sorted.
                    If m_dteMain.ActiveDocument Is Nothing Then
                        Dim arrPrjs As Array = m_dteMain.ActiveSolutionProjects
                        prjX = CType(arrPrjs.GetValue(0), Project)
                    Else
                        Dim tdX As TextDocument = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
                        prjX = tdX.Parent.ProjectItem.ContainingProject
                    End If
                    ' Counts items with the same traversal rules SortProjectItems uses, so the
                    ' progress bar total matches the number of steps it advances.
                    ProgressTotal = CountProject(prjX)
                    Try
                        ' A failure here keeps the previous language; SortProject and
                        ' SortProjectItem set it again for each project and file anyway.
                        m_LanguageType = GetLanguageType(prjX.CodeModel.Language)
                    Catch ex As Exception
                    End Try
                    ' must set order
                    Dim tmpVBSettings As stLanguageSettings
                    ' Settings are loaded twice, first for VB and then for C#; the C# result keeps
                    ' its own CSSettings and receives the VB type and scope tables from the first
                    ' read, so CItem can build keys for files of either language. The other fields
                    ' come from the second read of the same settings.
                    Dim oSortSettings As New CSortSettings(oAppSettings_HKCU, Globals.ELanguageType.eltVBasic)
                    m_SortSettings = oSortSettings.GetSortSettings()
                    oSortSettings = Nothing
                    tmpVBSettings = m_SortSettings.VBSettings
                    oSortSettings = New CSortSettings(oAppSettings_HKCU, Globals.ELanguageType.eltCSharp)
                    m_SortSettings = oSortSettings.GetSortSettings()
                    oSortSettings = Nothing
                    m_SortSettings.VBSettings = tmpVBSettings
                    SortProject(prjX)
                    m_owPane.AddTitle("Done", False)
                    m_owPane.AddSpace(False)
                ' The solution scope only shows a warning here; nothing is sorted and no undo
                ' context is opened.
                Case SolvaRen.ScopeCombo.enmScope_activeSolution
                    With New SolvaRen.CSuppGlobal
                        .ShowWarning("Sort procedures at the 'entire solution' scope is not available in the evaluation version. Please choose a smaller scope.")
                    End With
            End Select
            ' The status bar is cleared on the success path as well as in Finally, so the last
            ' progress text does not remain.
            m_dteMain.StatusBar.Clear()
            m_dteMain.StatusBar.Progress(False, "", 0, 0)
            ' Runs only when no exception escaped the branches, because the Catch below skips it.
            m_OpenDocs.Show("")
        Catch Ex As Exception
            ' Any exception from the chosen branch is reported once here; the Finally block still
            ' closes the undo context.
            Globals.Utils.ExceptionMessage("Exception in Sort Procedures.", Ex)
        Finally
            ' Checked first because the class and document branches open an undo context only when
            ' a code element or text document was found.
            If m_dteMain.UndoContext.IsOpen = True Then m_dteMain.UndoContext.Close()
            m_OpenDocs = Nothing
            m_SortSettings = New stSortSettings
            m_dteMain.StatusBar.Clear()
            m_dteMain.StatusBar.Progress(False, "", 0, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses which code elements take part in a sort. Member mode, used inside a class, module or
    ''' interface, accepts functions, properties, nested types, delegates, events and variables;
    ''' top-level mode, used for a whole document, accepts namespaces, modules and any code type.
    ''' Every other kind, such as imports or attributes, is never collected and so keeps its place
    ''' in the text.
    ''' </summary>
    Private Function CanSortCodeElement( _
                    ByVal ceX As CodeElement, _
                    ByVal IsCodeElMember As Boolean) As Boolean
        If IsCodeElMember = True Then
            Return ceX.Kind = vsCMElement.vsCMElementFunction _
                        Or ceX.Kind = vsCMElement.vsCMElementProperty _
                        Or ceX.Kind = vsCMElement.vsCMElementClass _
                        Or ceX.Kind = vsCMElement.vsCMElementInterface _
                        Or ceX.Kind = vsCMElement.vsCMElementEnum _
                        Or ceX.Kind = vsCMElement.vsCMElementStruct _
                        Or ceX.Kind = vsCMElement.vsCMElementDelegate _
                        Or ceX.Kind = vsCMElement.vsCMElementEvent _
                        Or ceX.Kind = vsCMElement.vsCMElementEventsDeclaration _
                        Or ceX.Kind = vsCMElement.vsCMElementVariable
        Else
            Return ceX.Kind = vsCMElement.vsCMElementNamespace _
                        Or ceX.Kind = vsCMElement.vsCMElementModule _
                        Or ceX.IsCodeType = True
        End If
    End Function

    ''' <summary>
    ''' Returns how many items SortProjectItems will step through for this project; a solution-items
    ''' project counts as 0, and both remaining paths count the project's item tree.
    ''' </summary>
    Private Function CountProject(ByVal prjX As EnvDTE.Project) As Integer
        If prjX Is Nothing Then Return 0
        If prjX.Kind = EnvDTE.Constants.vsProjectKindSolutionItems Then
            Return 0
        End If
        If prjX.Kind.Equals("{7D353B21-6E36-11D2-B35A-0000F81F0C06}") Then
            Return Me.CountProjectItems(prjX.ProjectItems)
        End If
        Return Me.CountProjectItems(prjX.ProjectItems)
    End Function

    ''' <summary>
    ''' Walks a project item collection with 1-based indexing and counts each item once, recursing
    ''' into child items and into subprojects of the listed kind. Items whose lookup throws are
    ''' skipped. Example: a folder holding two files counts 3, the two files plus the folder itself.
    ''' </summary>
    Private Function CountProjectItems(ByVal piXs As EnvDTE.ProjectItems) As Integer
        Dim iCount As Integer = 0
        Dim n As Integer = 0
        If piXs Is Nothing Then Return 0
        For n = 1 To piXs.Count
            Dim pi As ProjectItem
            Try
                pi = piXs.Item(n)
            Catch Ex As Exception
                pi = Nothing
            End Try
            If Not pi Is Nothing Then
                If pi.Kind = "{EA6618E8-6E24-4528-94BE-6889FE16485C}" Then
                    Try
                        iCount += CountProject(pi.SubProject)
                    Catch Ex As Exception
                        ' can not cast
                    End Try
                Else
                    ' Children are counted only when the item belongs to this collection, the same
                    ' test SortProjectItems applies before descending.
                    If pi.Collection Is piXs Then
                        Dim piXs2 As ProjectItems = Nothing
                        piXs2 = pi.ProjectItems
                        If Not piXs2 Is Nothing Then
                            If piXs2.Count > 0 Then
                                iCount += CountProjectItems(piXs2)
                            End If
                        End If
                    End If
                    ' Folders and files alike add one here, matching the single progress step
                    ' SortProjectItems takes for each of them.
                    iCount += 1
                End If
            End If
        Next
        Return iCount
    End Function

    ''' <summary>
    ''' Sums CountProject over every project of the solution, giving the progress total a
    ''' solution-wide walk would need.
    ''' </summary>
    Private Function CountSolution() As Integer
        Dim Iccount As Integer = 0
        Dim prj As EnvDTE.Project
        Dim prjs As EnvDTE.Projects = m_dteMain.Solution.Projects
        For Each prj In prjs
            Iccount += CountProject(prj)
        Next
        Return Iccount
    End Function

    Private Sub CSGetFirstLine(ByRef epX As EditPoint)
        Dim bInsideMultyLineRem As Boolean
        Dim sLine As String = ""
        bInsideMultyLineRem = False
        Dim bContinue As Boolean = True
        While bContinue = True
            With epX
                If .Line = 1 Then
                    bContinue = False
                Else
                    .LineUp()
                    ' GetLines treats its second argument as an exclusive end, so this returns the
                    ' text of the current line only.
                    sLine = .GetLines(.Line, .Line + 1)
                    If bInsideMultyLineRem = False Then
                        If InStr(sLine, "*/", CompareMethod.Text) > 0 Then
                            If Not IsCommentLine(sLine, m_LanguageType) Then
                                bInsideMultyLineRem = True
                            End If
                        End If
                    End If
                    If bInsideMultyLineRem = False Then
                        If Not (IsCommentLine(sLine, m_LanguageType) Or sLine.Trim.Length = 0 Or IsDiezLine(sLine)) Then
                            .LineDown()
                            bContinue = False
                        End If
                    Else
                        If InStr(sLine, "/*", CompareMethod.Text) > 0 Then
                            If Not IsCommentLine(sLine, m_LanguageType) Then
                                bInsideMultyLineRem = False
                            End If
                        End If
                    End If
                End If
            End With
        End While
    End Sub

    ''' <summary>
    ''' Returns a new edit point at the element's end; the language argument does not change the
    ''' result.
    ''' </summary>
    Private Function Get_EndPoint(ByVal ce As CodeElement, ByVal elt As Globals.ELanguageType) As EditPoint
        Return ce.EndPoint.CreateEditPoint
    End Function

    ''' <summary>
    ''' Returns a new edit point at the element's start; callers then move it to the start of the
    ''' line and extend it upward over comments.
    ''' </summary>
    Private Function Get_StartPoint(ByVal ce As CodeElement, ByVal elt As Globals.ELanguageType) As EditPoint
        Return ce.StartPoint.CreateEditPoint
    End Function

    ''' <summary>
    ''' Maps the code model's language identifier to the enum; any language other than VB and C#
    ''' becomes eltOther, which makes SortProjectItem skip the file.
    ''' </summary>
    Private Function GetLanguageType(ByVal LanguageName As String) As Globals.ELanguageType
        Select Case LanguageName
            Case CodeModelLanguageConstants.vsCMLanguageVB
                Return Globals.ELanguageType.eltVBasic
            Case CodeModelLanguageConstants.vsCMLanguageCSharp
                Return Globals.ELanguageType.eltCSharp
            Case Else
                Return Globals.ELanguageType.eltOther
        End Select
    End Function

    ''' <summary>
    ''' Detects whole-line comments only, after Trim; a comment that follows code on the same line
    ''' does not count. "REM " needs its trailing space, so a line holding only REM is not a
    ''' comment, and eltOther always gives False.
    ''' </summary>
    Private Function IsCommentLine(ByVal s As String, ByVal eltLanguageType As Globals.ELanguageType) As Boolean
        'determine if a string starts with a REM, "'" in vb or "//" in c#
        Dim bIsCommentLine As Boolean = False
        Select Case eltLanguageType
            Case Globals.ELanguageType.eltVBasic
                If Left(s.Trim(), 1).Equals("'") Or Left(s.Trim().ToUpper(), 4).Equals("REM ") Then
                    bIsCommentLine = True
                End If
            Case Globals.ELanguageType.eltCSharp
                If Left(s.Trim(), 2).Equals("//") Then
                    bIsCommentLine = True
                End If
            Case Globals.ELanguageType.eltOther
        End Select
        Return bIsCommentLine
    End Function

    ''' <summary>
    ''' Matches "#line" with exact case at the start of the trimmed line; lines shorter than five
    ''' characters give False. CSGetFirstLine uses it so such lines stay attached to the element
    ''' below them.
    ''' </summary>
    Private Function IsDiezLine(ByVal sLine As String) As Boolean
        'determine if a sLine starts with #line
        Dim bIsLineDirective As Boolean = False
        Dim s As String = ""
        s = sLine.Trim()
        If s.Length >= 5 Then
            If s.Substring(0, 5).Equals("#line") Then
                bIsLineDirective = True
            End If
        End If
        Return bIsLineDirective
    End Function

    Private Function IsLineInsideDirective(ByVal Line As Integer, _
                                           ByVal DirectiveList As Collections.SortedList) As Boolean
        Dim d As stDirective
        Dim i As Integer
        Dim bFound As Boolean = False
        For i = 0 To DirectiveList.Count - 1
            d = CType(DirectiveList(DirectiveList.GetKey(i)), stDirective)
            If d.StartLine < Line And Line < d.EndLine Then
                bFound = True
                Exit For
            End If
        Next
        Return bFound
    End Function

    ''' <summary>
    ''' Joins n newline sequences; an n of 0 or less gives an empty string.
    ''' </summary>
    Private Function NewLines(ByVal n As Integer) As String
        Dim sLines As String = ""
        For i As Integer = 1 To n
            sLines &= Environment.NewLine
        Next i
        Return sLines
    End Function

    ''' <summary>
    ''' Sorts the direct members of one class, module or interface, then calls itself for each
    ''' member, which sorts nested types; any other kind and any type without members returns at
    ''' once. Exceptions inside the steps are reported and not rethrown.
    ''' </summary>
    Private Sub SortCodeEL( _
            ByVal CodeEl As CodeElement, _
            ByVal TextDoc As EnvDTE.TextDocument, _
            Optional ByVal ToDoSmartFormat As Boolean = False, _
            Optional ByVal TestDocModifiable As Boolean = False)
        If CodeEl Is Nothing Then Return
        If TextDoc Is Nothing Then Return
        ' verify if document is read-only
        Try
            ' A document that cannot be made modifiable is left untouched after a message; an
            ' exception from the check also leaves without any edit.
            If TestDocModifiable = True Then
                If SyvoRix.Utility.IdeSupport.InsureDocumentIsModifiable(TextDoc.DTE, TextDoc.Parent) = False Then
                    MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, S_APP_NAME)
                    Exit Sub
                End If
            End If
        Catch
            Exit Sub
        End Try
        Dim CodeEls As CodeElements = Nothing
        Try
            Select Case CodeEl.Kind
                Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                    ' Modules are read through CodeClass, interfaces through CodeInterface; a
                    ' failed cast leaves the method without changes.
                    CodeEls = CType(CodeEl, CodeClass).Members
                    If CodeEls.Count <= 0 Then Exit Sub
                Case vsCMElement.vsCMElementInterface
                    CodeEls = CType(CodeEl, CodeInterface).Members
                    If CodeEls.Count <= 0 Then Exit Sub
                Case Else
                    Exit Sub
            End Select
        Catch
            Exit Sub
        End Try
        ' Obtain a List with Codeels in old order -OldOrderList- (AND FILL UP ALSO NEW ORDER LIST -NEW ORDER LIST- NOT SORTED YET)
        ' Delete all Codeels in old position -from old order list-
        Dim Comparer As System.Collections.CaseInsensitiveComparer
        Dim iiComparer As CaseSensitiveComparer
        Dim NewOrderList As SortedList
        Dim oOldOrderList As SortedList
        Dim RegionList As SortedList
        Dim Levels As Integer
        Dim DirectiveList As SortedList
        Try
            Comparer = New System.Collections.CaseInsensitiveComparer
            iiComparer = New CaseSensitiveComparer
            ' NewOrderList compares its keys by the case-sensitivity setting, so "Alpha" and
            ' "alpha" are separate keys only when it is on; OldOrderList and RegionList are keyed
            ' by integer line numbers under default comparison.
            If m_SortSettings.SignatureIsCaseSensitive = True Then
                NewOrderList = New SortedList(iiComparer)
            Else
                NewOrderList = New SortedList(Comparer)
            End If
            oOldOrderList = New SortedList
            RegionList = New SortedList
            ' Get a SortedList (actually a list of stDirective in Key, StartLine and EndLine) with all directives
            ' in the current documents. Reason: to skip code between diresctives
            DirectiveList = New SortedList
            ' With CodeEl given, Step0 looks only at lines strictly inside this type, so #If
            ' blocks elsewhere in the file do not hold members back.
            SortCodeEL_Step0_BuildDirectiveList(Nothing, CodeEl, DirectiveList)
            ' True selects member-mode rules in CanSortCodeElement.
            SortCodeEL_Step1_BuildCodeElList(CodeEls, True, DirectiveList, NewOrderList, oOldOrderList)
            ' When no member was collected, because none was sortable or all lay inside #If
            ' blocks, the text is left as it is.
            If oOldOrderList.Count > 0 Then
                ' The order matters: regions are read while every recorded line number still
                ' matches the text, Step3 needs those region bounds to prefix keys, Step4 needs
                ' the prefixed keys, and Step5 must delete all old ranges before Step6 inserts the
                ' new text at the first deleted line.
                Levels = SortCodeEL_Step2_BuildRegionList(Nothing, CodeEl, RegionList, NewOrderList, oOldOrderList, DirectiveList)
                SortCodeEL_Step3_ModifyCodeElKeys(RegionList, NewOrderList, Levels)
                SortCodeEL_Step4_AddRegionsToCodeEls(RegionList, NewOrderList)
                SortCodeEL_Step5_DeleteCodeElsInOldOrder(TextDoc, oOldOrderList)
                SortCodeEL_Step6_AddCodeElsInNewOrder(Nothing, CodeEl, NewOrderList, oOldOrderList)
            End If
            NewOrderList = Nothing
            oOldOrderList = Nothing
            RegionList = Nothing
            DirectiveList = Nothing
            iiComparer = Nothing
            Comparer = Nothing
            ' sort code elements of each member, if any
            Try
                ' The members are fetched again because the text has just been rewritten, and the
                ' nested sort needs positions that match the new text.
                Select Case CodeEl.Kind
                    Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                        CodeEls = CType(CodeEl, CodeClass).Members
                        If CodeEls.Count <= 0 Then Exit Sub
                    Case vsCMElement.vsCMElementInterface
                        CodeEls = CType(CodeEl, CodeInterface).Members
                        If CodeEls.Count <= 0 Then Exit Sub
                    Case Else
                        Exit Sub
                End Select
            Catch
                Exit Sub
            End Try
            Dim ceX As CodeElement
            ' Each member is passed on; members that are not classes, modules or interfaces leave
            ' at the Select above, and the nested calls skip both smart formatting and the
            ' modifiable check.
            For Each ceX In CodeEls
                SortCodeEL(ceX, TextDoc)
            Next
            ' perform smart formatting on current CodeElement
            If ToDoSmartFormat = True Then
                ' Formatting covers the whole element and runs after all nested sorting, so
                ' inserted text is indented only once.
                Dim epStart As EditPoint = CodeEl.GetStartPoint(vsCMPart.vsCMPartWhole).CreateEditPoint
                Dim epEnd As EditPoint = CodeEl.GetEndPoint(vsCMPart.vsCMPartWhole).CreateEditPoint
                epStart.SmartFormat(epEnd)
            End If
        Catch Ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", Ex)
        Finally
            NewOrderList = Nothing
            oOldOrderList = Nothing
            RegionList = Nothing
            DirectiveList = Nothing
            iiComparer = Nothing
            Comparer = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Records each #If block in the range as a stDirective keyed by its start line as text, with
    ''' the start extended upward over leading comments. With CodeEl the search runs from the line
    ''' after its start to the line before its end; with CodeEl Nothing it covers the whole document
    ''' from tdX. Each #If is paired with the first following line that begins with the closing
    ''' directive.
    ''' </summary>
    Private Sub SortCodeEL_Step0_BuildDirectiveList(ByVal tdX As TextDocument, ByVal CodeEl As CodeElement, ByRef DirectiveList As SortedList)
        ' Obtain a ArrayList of Directives IN DOCUMENT
        Dim ep As EditPoint
        Dim Directive As stDirective
        Dim e As Integer
        Dim SearchStartLine As Integer
        Dim sBegin As String = ""
        Dim sEnd As String = ""
        Dim sSubStr As String = ""
        If m_LanguageType = Globals.ELanguageType.eltVBasic Then
            sBegin = S_VB_IF
            sEnd = S_VB_ENDIF
        ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
            sBegin = S_CS_IF
            sEnd = S_CS_ENDIF
        End If
        If CodeEl Is Nothing = False Then
            ep = CodeEl.StartPoint.CreateEditPoint
            SearchStartLine = ep.Line + 1
            ep = CodeEl.EndPoint.CreateEditPoint
            e = ep.Line - 1
        Else
            ep = tdX.StartPoint.CreateEditPoint
            SearchStartLine = ep.Line
            ep = tdX.EndPoint.CreateEditPoint
            e = ep.Line
        End If
        ' A range of two lines or fewer holds nothing to search.
        If SearchStartLine >= e Then Exit Sub
        ep.MoveToLineAndOffset(SearchStartLine, 1)
        While ep.Line <= e
            sSubStr = ep.GetLines(ep.Line, ep.Line + 1)
            sSubStr = sSubStr.Trim
            Try
                ' Substring throws when the trimmed line is shorter than the prefix; the Catch
                ' below swallows that and the line is skipped. Example: "#If DEBUG Then" matches
                ' the VB prefix "#If".
                If sSubStr.Substring(0, sBegin.Length).Equals(sBegin) Then
                    Dim epTemp As EditPoint
                    If Not CodeEl Is Nothing Then
                        epTemp = CodeEl.StartPoint.CreateEditPoint
                    Else
                        epTemp = tdX.StartPoint.CreateEditPoint
                    End If
                    epTemp.MoveToLineAndOffset(ep.Line, 1)
                    If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                        ' Comments directly above the #If join the block, so members and regions
                        ' inside that span are also seen as inside it.
                        VBGetFirstLine(epTemp)
                    ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
                        CSGetFirstLine(epTemp)
                    End If
                    Directive.StartLine = epTemp.Line
                    epTemp.LineDown()
                    ' The inner scan starts on the line after the #If and stops at the first
                    ' closing directive or at the end of the range.
                    While epTemp.Line <= e
                        sSubStr = epTemp.GetLines(epTemp.Line, epTemp.Line + 1)
                        sSubStr = sSubStr.Trim
                        Try
                            If sSubStr.Substring(0, sEnd.Length).Equals(sEnd) Then
                                Directive.EndLine = epTemp.Line
                                Dim epX As EditPoint = ep.CreateEditPoint
                                epX.MoveToLineAndOffset(Directive.StartLine, 1)
                                Directive.Body = epX.GetLines(Directive.StartLine, Directive.EndLine)
                                Directive.Key = Directive.StartLine.ToString
                                DirectiveList.Add(Directive.Key, Directive)
                                Exit While
                            End If
                        Catch ex As Exception
                        End Try
                        If epTemp.Line = e Then Exit While
                        epTemp.LineDown()
                    End While
                End If
            Catch ex As Exception
            End Try
            ' The outer scan continues from the line after the #If rather than after its closing
            ' line, so an #If nested inside a block also gets its own entry.
            ep.LineDown()
            If ep.Line = e Then Exit While
        End While
    End Sub
    ''' <summary>
    ''' For each sortable element, computes its full line range, with leading comments and, for VB
    ''' properties, continued lines, and builds a CItem. OldOrderList, keyed by start line, records
    ''' what Step5 must delete; NewOrderList, keyed by the sort key, records what Step6 will insert
    ''' and in which order.
    ''' </summary>
    Private Sub SortCodeEL_Step1_BuildCodeElList(ByVal ceXs As CodeElements, _
                                                 ByVal SortACodeEl As Boolean, _
                                                 ByVal DirectiveList As SortedList, _
                                                 ByRef NewOrderList As SortedList, _
                                                 ByRef OldOrderList As SortedList)
        ' Obtain a List with Codeels in old order -OldOrderList- (AND FILL UP ALSO NEW ORDER LIST -NEW ORDER LIST- NOT SORTED YET)
        Try
            Dim ItemKey As Integer = 0
            Dim ceX As CodeElement
            For Each ceX In ceXs
                If CanSortCodeElement(ceX, SortACodeEl) = True Then
                    Dim epStart As EditPoint
                    Dim epEnd As EditPoint
                    Try
                        epStart = Get_StartPoint(ceX, m_LanguageType)
                        epStart.StartOfLine()
                    Catch e As Exception
                        Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", e)
                    End Try
                    ' Don't look the CodeEl if is inside a directive, if yes, skip it.
                    If IsLineInsideDirective(epStart.Line, DirectiveList) = False Then
                        ' Leading comments and blank lines move with the member; for VB, attribute
                        ' lines joined by a line continuation move too.
                        If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                            VBGetFirstLine(epStart)
                        ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
                            CSGetFirstLine(epStart)
                        End If
                        ' if CodeEl is before first line
                        '  skip it
                        If epStart.Line >= m_iFirstLine Then
                            ' Members whose extended start lies above m_iFirstLine stay in place;
                            ' in member mode m_iFirstLine holds whatever SortDocument last set,
                            ' which is 0 on a fresh instance.
                            epStart.StartOfLine()
                            Try
                                ' Moving to the end of the line makes the range cover the
                                ' element's whole last line.
                                epEnd = Get_EndPoint(ceX, m_LanguageType)
                                epEnd.EndOfLine()
                            Catch e As Exception
                                Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", e)
                            End Try
                            'If the Code to be sorted is a VB property with the closing clause
                            'on a different line than the end of the remarks section (or it's comments)
                            'move the editpoint to the closing clause
                            If m_LanguageType = Globals.ELanguageType.eltVBasic And ceX.Kind = vsCMElement.vsCMElementProperty Then
                                ' VB properties may end on a line continued with " _", so the end
                                ' is pushed down to the last continued line.
                                VBGetEndLine(epEnd)
                            End If
                            ' The CItem receives the final line range, and GetSortFields fills in
                            ' its Key and Body from it.
                            Dim popiX As New CItem(ceX, epStart.Line, _
                                                   epEnd.Line, _
                                                   m_SortSettings, _
                                                   m_LanguageType)
                            popiX.GetSortFields()
                            Dim ItemToDelete As stItemToDelete
                            ItemToDelete.StartLine = popiX.LineStart
                            ItemToDelete.EndLine = popiX.LineEnd
                            Dim bFieldAdded As Boolean = True
                            Try
                                ' A second element starting on the same line makes Add throw, and
                                ' that element is left out of both lists, so its text is neither
                                ' deleted nor inserted again. SecondKey pads the start line to
                                ' seven digits, for example 42 becomes "0000042", so text order
                                ' equals line order.
                                OldOrderList.Add(ItemToDelete.StartLine, ItemToDelete)
                                popiX.SecondKey = Right("0000000" & ItemToDelete.StartLine.ToString, 7)
                            Catch
                                bFieldAdded = False
                            End Try
                            If bFieldAdded = True Then
                                Try
                                    ' Two members with the same key, for example overloads with
                                    ' the same signature text, would collide; the second gets the
                                    ' running counter appended, so "_00_08_foo_" becomes
                                    ' "_00_08_foo_3" for the fourth element seen.
                                    NewOrderList.Add(popiX.Key, popiX)
                                Catch ex As ArgumentException
                                    popiX.Key = popiX.Key & ItemKey
                                    NewOrderList.Add(popiX.Key, popiX)
                                End Try
                            End If
                            ' The counter grows for every element that reaches this point,
                            ' including ones left out above, which keeps appended suffixes
                            ' distinct.
                            ItemKey += 1
                            popiX = Nothing
                        End If
                    End If
                End If
            Next
        Catch Ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", Ex)
        End Try
    End Sub


    ''' <summary>
    ''' Finds the #Region blocks in the gaps between collected members and gives each a hierarchical
    ''' key. For each block it keeps the name, the comment lines above both directives and any
    ''' trailing comment, and adds the directive lines' ranges to OldOrderList so Step5 removes them
    ''' along with the members. It returns the deepest nesting level seen, which Step3 needs to pad
    ''' keys to one width.
    ''' </summary>
    Private Function SortCodeEL_Step2_BuildRegionList( _
                        ByVal tdX As TextDocument, _
                        ByVal CodeEl As CodeElement, _
                        ByRef RegionList As SortedList, _
                        ByVal NewOrderList As SortedList, _
                        ByRef OldOrderList As SortedList, _
                        ByVal DirectiveList As SortedList) As Integer
        ' Get a SortedList (actually a list of stRegions with Name, Key, StartLine, LinesBeforeStartLine
        '  TextBeforeStartLine, EndLine, LinesBeforeEndLine, TextBeforeEndLine and CodeElements flags)
        '  with all regions in the current documents
        Dim ItemToDelete As stItemToDelete
        Dim ep As EditPoint
        Dim i As Integer
        Dim sBegin, sEnd As String
        Dim LineOnFirstNextEl As Integer
        Dim LineOnLastPrevEl As Integer
        Dim iSearchStartLine As Integer
        Dim eRegion As eeRegion
        Dim s As String
        Dim iBeginLength, iEndLength As Integer
        Dim iLevels As Integer
        Dim tmpRegion As stRegion
        Dim tmpItemToDelete As stItemToDelete
        Dim iiStackRegion As stRegionStack
        Dim RegionKeys As New CRegionKeys(m_SortSettings.RegionsAtEnd)
        ' The level count starts at 1, so Step3 pads to at least one key segment even when there
        ' are no regions.
        iLevels = 1
        ' Remembers whether the previous directive was a #Region or an #End Region, to decide
        ' whether a new #Region nests one level deeper or is a sibling. Example: the first #Region
        ' turns key "000" into "001"; a nested one appends a segment and increments it to
        ' "001001"; its #End Region keeps the key; the outer #End Region drops a segment back to
        ' "001"; the next #Region becomes "002".
        eRegion = eeRegion.Region_End
        Dim slRegionStartToDelete As SortedList
        Dim stkLevels As New Stack
        Dim slRegionList As SortedList = New SortedList
        slRegionStartToDelete = New SortedList
        s = ""
        sBegin = ""
        iEndLength = 0
        sEnd = ""
        iBeginLength = 0
        If m_LanguageType = Globals.ELanguageType.eltVBasic Then
            sBegin = S_VB_REGION
            iBeginLength = S_VB_REGION.Length
            sEnd = S_VB_ENDREG
            iEndLength = S_VB_ENDREG.Length
        ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
            sBegin = S_CS_REGION
            iBeginLength = S_CS_REGION.Length
            sEnd = S_CS_ENDREG
            iEndLength = S_CS_ENDREG.Length
        End If

        iSearchStartLine = -1
        ' Step -1 covers the container's start to the first member, middle steps cover the lines
        ' between member i and member i+1, and the last step covers the last member to the
        ' container's end. Only these gaps are scanned, so directives inside a member's own range
        ' are never seen.
        For i = iSearchStartLine To OldOrderList.Count - 1
            If i = -1 Then
                'CodeElement to first CodeElement range
                If CodeEl Is Nothing = False Then
                    ep = CodeEl.StartPoint.CreateEditPoint
                    ' Adding one skips the container's declaration line itself.
                    LineOnFirstNextEl = ep.Line + 1
                Else
                    ep = tdX.StartPoint.CreateEditPoint
                    LineOnFirstNextEl = ep.Line
                End If
                ItemToDelete = CType(OldOrderList(OldOrderList.GetKey(i + 1)), stItemToDelete)
                LineOnLastPrevEl = ItemToDelete.StartLine - 1
            ElseIf i = OldOrderList.Count - 1 Then
                'Last CodeElement to EndOfDocument range
                ItemToDelete = CType(OldOrderList(OldOrderList.GetKey(i)), stItemToDelete)
                LineOnFirstNextEl = ItemToDelete.EndLine + 1
                If CodeEl Is Nothing = False Then
                    ep = CodeEl.EndPoint.CreateEditPoint
                Else
                    ep = tdX.EndPoint.CreateEditPoint
                End If
                ' Subtracting one leaves out the container's closing line.
                LineOnLastPrevEl = ep.Line - 1
            Else
                'Other CodeElements ranges
                ItemToDelete = CType(OldOrderList(OldOrderList.GetKey(i)), stItemToDelete)
                LineOnFirstNextEl = ItemToDelete.EndLine + 1
                ItemToDelete = CType(OldOrderList(OldOrderList.GetKey(i + 1)), stItemToDelete)
                LineOnLastPrevEl = ItemToDelete.StartLine - 1
            End If
            ' Adjacent members leave no gap, and that step scans nothing.
            If LineOnFirstNextEl <= LineOnLastPrevEl Then
                If CodeEl Is Nothing = False Then
                    ep = CodeEl.StartPoint.CreateEditPoint
                Else
                    ep = tdX.StartPoint.CreateEditPoint
                End If
                ep.MoveToLineAndOffset(LineOnFirstNextEl, 1)
                While ep.Line <= LineOnLastPrevEl
                    s = ep.GetLines(ep.Line, ep.Line + 1)
                    s = s.Trim
                    Try
                        ' Substring throws on lines shorter than the prefix; the Catch below
                        ' ignores them.
                        If s.Substring(0, iBeginLength).Equals(sBegin) Then
                            Dim epTemp As EditPoint
                            If Not CodeEl Is Nothing Then
                                epTemp = CodeEl.StartPoint.CreateEditPoint
                            Else
                                epTemp = tdX.StartPoint.CreateEditPoint
                            End If
                            epTemp.MoveToLineAndOffset(ep.Line, 1)
                            ' Region lines inside #If blocks are ignored and stay with their
                            ' block.
                            If IsLineInsideDirective(epTemp.Line, DirectiveList) = False Then
                                If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                                    VBGetFirstLine(epTemp)
                                ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
                                    CSGetFirstLine(epTemp)
                                End If
                                ' The range to delete runs from the first leading comment line
                                ' down to the directive line and is keyed by its start.
                                tmpItemToDelete.StartLine = epTemp.Line
                                tmpItemToDelete.EndLine = ep.Line
                                slRegionStartToDelete.Add(tmpItemToDelete.StartLine, tmpItemToDelete)
                                If eRegion = eeRegion.Region_Begin Then
                                    RegionKeys.Add()
                                    ' Key length divided by segment length is the current depth,
                                    ' for example "001000" gives 2, and the level count follows it
                                    ' up one step at a time.
                                    If CInt(RegionKeys.KeyLength / RegionKeys.SubKeyLength) > iLevels Then
                                        iLevels += 1
                                    End If
                                Else
                                    eRegion = eeRegion.Region_Begin
                                End If
                                RegionKeys.Inc()
                                ' The name is everything after the directive word, trimmed; for
                                ' "#Region " Setup "" it keeps the quotes, which Step4 writes back
                                ' after the directive word and a single space.
                                iiStackRegion.Name = s.Substring(iBeginLength, s.Length - iBeginLength).Trim
                                iiStackRegion.Key = RegionKeys.Key
                                iiStackRegion.Line = ep.Line
                                ' The number of comment lines pulled in above the directive, which
                                ' is 0 when the directive has no leading comment.
                                iiStackRegion.LinesBefore = tmpItemToDelete.EndLine - tmpItemToDelete.StartLine
                                stkLevels.Push(iiStackRegion)
                            End If
                        ElseIf s.Substring(0, iEndLength).Equals(sEnd) Then
                            Dim epTemp As EditPoint
                            If Not CodeEl Is Nothing Then
                                epTemp = CodeEl.StartPoint.CreateEditPoint
                            Else
                                epTemp = tdX.StartPoint.CreateEditPoint
                            End If
                            epTemp.MoveToLineAndOffset(ep.Line, 1)
                            If IsLineInsideDirective(epTemp.Line, DirectiveList) = False Then
                                If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                                    VBGetFirstLine(epTemp)
                                ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
                                    CSGetFirstLine(epTemp)
                                End If
                                Dim tmpItemToDelete2 As stItemToDelete
                                tmpItemToDelete2.StartLine = epTemp.Line
                                tmpItemToDelete2.EndLine = ep.Line
                                slRegionStartToDelete.Add(tmpItemToDelete2.StartLine, tmpItemToDelete2)
                                ' After a #Region the key stays, so the next #Region becomes a
                                ' sibling; after another #End Region the last segment is dropped,
                                ' so the next #Region increments the parent level.
                                If eRegion = eeRegion.Region_Begin Then
                                    eRegion = eeRegion.Region_End
                                Else
                                    RegionKeys.Delete()
                                End If
                                ' Pop pairs this #End Region with the most recently opened region.
                                iiStackRegion = CType(stkLevels.Pop, stRegionStack)
                                Dim eX As EditPoint
                                If Not CodeEl Is Nothing Then
                                    eX = CodeEl.StartPoint.CreateEditPoint
                                Else
                                    eX = tdX.StartPoint.CreateEditPoint
                                End If
                                tmpRegion.Name = iiStackRegion.Name
                                tmpRegion.StartLine = iiStackRegion.Line
                                tmpRegion.LinesBeforeStartLine = iiStackRegion.LinesBefore
                                ' add content before start line
                                Dim iStart As Integer = iiStackRegion.Line - iiStackRegion.LinesBefore
                                Dim iCount As Integer = iiStackRegion.LinesBefore
                                eX.MoveToLineAndOffset(iStart, 1)
                                eX.StartOfLine()
                                Try
                                    If iCount > 0 Then
                                        tmpRegion.TextBeforeStartLine = eX.GetLines(iStart, iStart + iCount)
                                    Else
                                        tmpRegion.TextBeforeStartLine = ""
                                    End If
                                Catch exc As Exception
                                    tmpRegion.TextBeforeStartLine = ""
                                End Try
                                ' EndLine is the #End Region line itself; Step3 treats a member as
                                ' inside only when it lies strictly between StartLine and EndLine.
                                tmpRegion.EndLine = ep.Line
                                tmpRegion.LinesBeforeEndLine = tmpItemToDelete2.EndLine - tmpItemToDelete2.StartLine
                                ' A trailing comment on the #End Region line is kept and written
                                ' back after the directive by Step4.
                                tmpRegion.CommentsAfter = ObtainCommnets(tdX, ep)
                                ' add content before end line
                                iStart = tmpItemToDelete2.StartLine
                                iCount = tmpItemToDelete2.EndLine - tmpItemToDelete2.StartLine
                                eX.MoveToLineAndOffset(iStart, 1)
                                eX.StartOfLine()
                                Try
                                    If iCount > 0 Then
                                        tmpRegion.TextBeforeEndLine = eX.GetLines(iStart, iStart + iCount)
                                    Else
                                        tmpRegion.TextBeforeEndLine = ""
                                    End If
                                Catch exc As Exception
                                    tmpRegion.TextBeforeEndLine = ""
                                End Try
                                ' Starts False; Step4 sets it once the region's text has been
                                ' attached to a member.
                                tmpRegion.HasCodeElements = False
                                tmpRegion.Key = iiStackRegion.Key
                                ' Keyed by the #Region line number, so RegionList ends up in
                                ' source order.
                                slRegionList.Add(tmpRegion.StartLine, tmpRegion)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    ep.LineDown()
                End While
            End If
        Next
        ' one stRegion per original region
        For i = 0 To slRegionList.Count - 1
            tmpRegion = CType(slRegionList(slRegionList.GetKey(i)), stRegion)
            ' Regions starting at or above m_iFirstLine stay in the text, so their closing range
            ' is taken out of the delete list; EndLine minus LinesBeforeEndLine equals the start
            ' key stored for that closing range.
            If tmpRegion.StartLine > m_iFirstLine Then
                RegionList.Add(tmpRegion.StartLine, tmpRegion)
            Else
                slRegionStartToDelete.Remove(tmpRegion.EndLine - tmpRegion.LinesBeforeEndLine)
            End If
        Next
        ' The remaining directive ranges join OldOrderList, so Step5 deletes them together with
        ' the members and Step6 may insert at a region line if that comes first.
        For i = 0 To slRegionStartToDelete.Count - 1
            tmpItemToDelete = CType(slRegionStartToDelete(slRegionStartToDelete.GetKey(i)), stItemToDelete)
            If tmpItemToDelete.StartLine > m_iFirstLine Then
                OldOrderList.Add(tmpItemToDelete.StartLine, tmpItemToDelete)
            End If
        Next i
        ' RETURN NUMBER OF REGION LEVELS
        Return iLevels
    End Function

    ''' <summary>
    ''' Returns the text from the first comment marker to the end of the given line, for example "'
    ''' helpers" from "#End Region ' helpers". With no marker IndexOf gives -1, Substring throws,
    ''' and the empty string is returned; tdX is not read.
    ''' </summary>
    Private Function ObtainCommnets(ByVal tdX As TextDocument, _
                                    ByVal epX As EditPoint) As String
        Dim sCommentStart As String
        Dim iPos As Integer
        Dim strLine As String = ""
        Dim sLineOriginal As String
        Dim iLine As Integer
        Try
            iLine = epX.Line
            sLineOriginal = epX.GetLines(iLine, iLine + 1)
            If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                sCommentStart = "'"
            ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
                sCommentStart = "//"
            End If
            ' The VB marker is a single quote and the C# marker is "//"; any other language leaves
            ' the marker unset, which lands in the Catch and gives the empty string.
            iPos = sLineOriginal.IndexOf(sCommentStart)
            strLine = sLineOriginal.Substring(iPos)
        Catch ex As Exception
        End Try
        Return strLine
    End Function

    ''' <summary>
    ''' Rebuilds every sort key with a region prefix so that members group by region. Each member
    ''' takes the padded key of its innermost enclosing region, or the out-of-region key when it
    ''' lies in none; with SortInsideRegions off, members inside a region keep their source order.
    ''' </summary>
    Private Sub SortCodeEL_Step3_ModifyCodeElKeys( _
                    ByVal RegionList As SortedList, _
                    ByRef NewOrderList As SortedList, _
                    ByVal Levels As Integer)
        Dim i, j As Integer
        Dim IsCodeElInsideRegion As Boolean
        Dim popiX As CItem
        Dim r As stRegion
        Dim sOutRegionKey, sEmptyKey As String
        Dim RegionKeys As CRegionKeys
        Dim NewKey As String
        sEmptyKey = ""
        sOutRegionKey = ""
        Dim NewOrderListByOldOrder As SortedList
        If m_SortSettings.SignatureIsCaseSensitive = True Then
            NewOrderListByOldOrder = New SortedList(New CaseSensitiveComparer)
        Else
            NewOrderListByOldOrder = New SortedList(New System.Collections.CaseInsensitiveComparer)
        End If
        ' Items are copied to a second list and the first is cleared, because a SortedList key
        ' cannot be changed in place.
        For i = 0 To NewOrderList.Count - 1
            popiX = CType(NewOrderList(NewOrderList.GetKey(i)), CItem)
            NewOrderListByOldOrder.Add(popiX.Key, popiX)
        Next i
        NewOrderList.Clear()
        ' MODIFY CODE ELEMENT KEY ACCORDING WITH ITS REGION POSITION -IF ANY-
        RegionKeys = New CRegionKeys(m_SortSettings.RegionsAtEnd)
        ' Example with Levels 2: EmptyKey gives "000000", and MaxKey gives "000000" when
        ' RegionsAtEnd is True, else "999999". Region keys start at "001", so members outside
        ' regions sort before every region in the first case and after every region in the second.
        sEmptyKey = RegionKeys.EmptyKey(Levels)
        sOutRegionKey = RegionKeys.MaxKey(Levels)
        For i = 0 To NewOrderListByOldOrder.Count - 1
            popiX = CType(NewOrderListByOldOrder(NewOrderListByOldOrder.GetKey(i)), CItem)
            IsCodeElInsideRegion = False
            ' Regions are scanned from the latest start backwards, so the first containing region
            ' found is the innermost one, since an inner region starts after its outer one.
            For j = RegionList.Count - 1 To 0 Step -1
                r = CType(RegionList(RegionList.GetKey(j)), stRegion)
                If popiX.LineStart > r.StartLine And popiX.LineEnd < r.EndLine Then
                    IsCodeElInsideRegion = True
                    Exit For
                End If
            Next j
            If IsCodeElInsideRegion = True Then
                If m_SortSettings.SortInsideRegions = False Then
                    ' The seven-digit start line replaces the sort key, so members keep their
                    ' source order within the region.
                    popiX.Key = popiX.SecondKey
                End If
                NewKey = ""
                ' The region key is padded with zero segments to the full width, for example "001"
                ' becomes "001000" with Levels 2, and then precedes the member's own key.
                NewKey = Left((r.Key & sEmptyKey), sEmptyKey.Length)
                popiX.Key = NewKey & popiX.Key
            Else
                ' Members outside regions keep their sorted key whatever SortInsideRegions says.
                popiX.Key = sOutRegionKey & popiX.Key
            End If
            NewOrderList.Add(popiX.Key, popiX)
        Next i
    End Sub

    ''' <summary>
    ''' Attaches each region's text to the members sorted into it: the opening directive, with its
    ''' leading comments, goes before the first member whose key starts with the region key, and the
    ''' closing directive goes after the last. A region with no member becomes an item of its own.
    ''' Nested region members share their outer region's key prefix, so an outer region wraps the
    ''' inner ones.
    ''' </summary>
    Private Sub SortCodeEL_Step4_AddRegionsToCodeEls(ByVal RegionList As SortedList, ByRef NewOrderList As SortedList)
        Dim i As Integer
        Dim j As Integer
        Dim r As stRegion
        Dim k As Integer
        Dim popiX As CItem
        Dim sBeginKey, sEndKey, sBegin, sEnd As String
        sBeginKey = ""
        sEndKey = ""
        sBegin = ""
        sEnd = ""
        If m_LanguageType = Globals.ELanguageType.eltVBasic Then
            sBegin = S_VB_REGION
            sEnd = S_VB_ENDREG
        ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
            sBegin = S_CS_REGION
            sEnd = S_CS_ENDREG
        End If
        Try
            For i = 0 To RegionList.Count - 1
                r = CType(RegionList(RegionList.GetKey(i)), stRegion)
                ' The unpadded key length is used as a prefix length, so "001" matches both
                ' "001000..." and "001002...", the outer region's direct members and its nested
                ' ones.
                k = r.Key.Length
                For j = 0 To NewOrderList.Count - 1
                    popiX = CType(NewOrderList(NewOrderList.GetKey(j)), CItem)
                    If popiX.Key.Length >= k Then
                        ' The prefix match ignores case.
                        If r.Key.ToLower.Equals(popiX.Key.Substring(0, k).ToLower) Then
                            NewOrderList.Remove(popiX.Key)
                            ' Example: a region named "Helpers" with one leading comment becomes
                            ' that comment, a line break, "#Region Helpers" after the directive
                            ' word and a space, another line break, then the member's original
                            ' body.
                            If r.LinesBeforeStartLine > 0 Then
                                popiX.Body = r.TextBeforeStartLine _
                                                & Environment.NewLine _
                                                & sBegin & " " & r.Name _
                                                & Environment.NewLine _
                                                & popiX.Body
                            Else
                                popiX.Body = sBegin & " " & r.Name _
                                                & Environment.NewLine _
                                                & popiX.Body
                            End If
                            NewOrderList.Add(popiX.Key, popiX)
                            ' Marks the region as having a member; SetByIndex stores the change
                            ' because stRegion is a structure and r is only a copy.
                            If r.HasCodeElements = True Then Exit For
                            r.HasCodeElements = True
                            RegionList.SetByIndex(i, r)
                            Exit For
                        End If
                    End If
                Next j
                ' The backward scan finds the member sorted last within the region, which receives
                ' the closing directive.
                For j = NewOrderList.Count - 1 To 0 Step -1
                    popiX = CType(NewOrderList(NewOrderList.GetKey(j)), CItem)
                    If popiX.Key.Length >= k Then
                        If r.Key.ToLower.Equals(popiX.Key.Substring(0, k).ToLower) Then
                            NewOrderList.Remove(popiX.Key)
                            If r.LinesBeforeEndLine > 0 Then
                                popiX.Body = popiX.Body & Environment.NewLine _
                                              & r.TextBeforeEndLine & Environment.NewLine _
                                              & sEnd & r.CommentsAfter
                            Else
                                popiX.Body = popiX.Body & Environment.NewLine _
                                              & sEnd & r.CommentsAfter
                            End If
                            NewOrderList.Add(popiX.Key, popiX)
                            ' The flag was already set by the first scan, so this exits right
                            ' after appending the closing text.
                            If r.HasCodeElements = True Then Exit For
                            r.HasCodeElements = True
                            RegionList.SetByIndex(i, r)
                            Exit For
                        End If
                    End If
                Next j
                ' No member carried this region's text, so its directives and their leading
                ' comments are kept as a standalone item.
                If r.HasCodeElements = False Then
                    popiX = New CItem
                    popiX.Body = r.TextBeforeStartLine _
                                    & Environment.NewLine _
                                    & sBegin & " " & r.Name _
                                    & Environment.NewLine _
                                    & r.TextBeforeEndLine _
                                    & Environment.NewLine _
                                    & sEnd & r.CommentsAfter
                    ' The underscore suffix gives the placeholder its own key that still starts
                    ' with the region key, so it sorts among that region's siblings.
                    popiX.Key = r.Key & "_"
                    NewOrderList.Add(popiX.Key, popiX)
                End If
            Next i
        Catch Ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every recorded range, members and region directives alike, from the last start line
    ''' to the first, so ranges that have not been deleted yet keep their line numbers. Each
    ''' deletion runs from the start of StartLine to the start of the line after EndLine, so whole
    ''' lines, including the last line break, are removed.
    ''' </summary>
    Private Sub SortCodeEL_Step5_DeleteCodeElsInOldOrder(ByVal tdX As TextDocument, ByVal OldOrderList As SortedList)
        Dim epStart, epEnd As EditPoint
        Dim popiX As stItemToDelete
        epStart = tdX.CreateEditPoint(Nothing)
        epEnd = tdX.CreateEditPoint(Nothing)
        Dim n As Integer
        Try
            For n = OldOrderList.Count - 1 To 0 Step -1
                popiX = CType(OldOrderList(OldOrderList.GetKey(n)), stItemToDelete)
                epStart.StartOfDocument()
                epStart.MoveToLineAndOffset(popiX.StartLine, 1)
                epStart.StartOfLine()
                epEnd.StartOfDocument()
                Try
                    ' When EndLine is the last line of the document there is no next line to move
                    ' to; a line break is appended at the end and the move is tried again.
                    epEnd.MoveToLineAndOffset(popiX.EndLine + 1, 1)
                Catch Ex As Exception
                    Dim epI As EditPoint = epStart.CreateEditPoint
                    epI.EndOfDocument()
                    epI.Insert(Environment.NewLine)
                    epEnd.StartOfDocument()
                    epEnd.MoveToLineAndOffset(popiX.EndLine + 1, 1)
                End Try
                epEnd.StartOfLine()
                epStart.Delete(epEnd)
            Next
        Catch Ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Joins the bodies in NewOrderList key order, each followed by a line break, and inserts the
    ''' result at the start line of the first OldOrderList entry, which is the lowest deleted line
    ''' and, after Step5, the place where the first old block began.
    ''' </summary>
    Private Sub SortCodeEL_Step6_AddCodeElsInNewOrder(ByVal tdX As TextDocument, _
                                                      ByVal CodeEl As CodeElement, _
                                                      ByVal NewOrderList As SortedList, _
                                                      ByVal OldOrderList As SortedList)
        Dim i As Integer
        Dim epStart, epInsert As EditPoint
        Dim popiX As CItem
        Dim strText As String = ""
        Dim LineNoForInsert As Integer
        If CodeEl Is Nothing = False Then
            epStart = Get_StartPoint(CodeEl, m_LanguageType)
            epInsert = Get_StartPoint(CodeEl, m_LanguageType)
        Else
            epStart = tdX.StartPoint.CreateEditPoint
            epInsert = tdX.StartPoint.CreateEditPoint
        End If
        For i = 0 To NewOrderList.Count - 1
            popiX = CType(NewOrderList(NewOrderList.GetKey(i)), CItem)
            strText &= popiX.Body & Environment.NewLine
        Next
        ' OldOrderList is never empty here, because both callers run this step only when it holds
        ' at least one entry.
        Dim popiXStart As stItemToDelete = CType(OldOrderList(OldOrderList.GetKey(0)), stItemToDelete)
        LineNoForInsert = popiXStart.StartLine
        With epInsert
            .StartOfDocument()
            Try
                ' If the deletions left the document shorter than that line, a line break is
                ' appended and the move is tried again.
                .MoveToLineAndOffset(LineNoForInsert, 1)
            Catch Ex As Exception
                Dim epI As EditPoint = epStart.CreateEditPoint
                epI.EndOfDocument()
                epI.Insert(Environment.NewLine)
                .StartOfDocument()
                .MoveToLineAndOffset(LineNoForInsert, 1)
            End Try
            .StartOfLine()
            .Insert(strText)
        End With
        ' Smart formatting runs here only for a whole VB document; in the class scope SortCodeEL
        ' formats the class itself.
        If CodeEl Is Nothing = True Then
            If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                epStart.SmartFormat(epInsert)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts the top-level elements of a document, namespaces, modules and types, with the same
    ''' steps as SortCodeEL, keeping the file header above m_iFirstLine in place. It then reads the
    ''' code model again and sorts the inside of every top-level namespace, class, module and
    ''' interface through SortDocumentItem, and finally logs the document to the output pane unless
    ''' NoStatusToPane is True.
    ''' </summary>
    Private Sub SortDocument(ByVal tdX As TextDocument, Optional ByVal NoStatusToPane As Boolean = False)
        Try
            If SyvoRix.Utility.IdeSupport.InsureDocumentIsModifiable(tdX.DTE, tdX.Parent) = False Then
                MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, S_APP_NAME)
                Exit Sub
            End If
        Catch
            Exit Sub
        End Try
        Dim ceBRXs As EnvDTE.CodeElements
        Try
            ' A file without a code model, or with no elements, is left untouched.
            ceBRXs = tdX.Parent.ProjectItem.FileCodeModel.CodeElements
            If ceBRXs.Count <= 0 Then Exit Sub
        Catch
            Exit Sub
        End Try
        ' Obtain a List with Codeels in old order -OldOrderList- (AND FILL UP ALSO NEW ORDER LIST -NEW ORDER LIST- NOT SORTED YET)
        ' Delete all Codeels in old position -from old order list-
        Dim Comparer As System.Collections.CaseInsensitiveComparer
        Dim iiComparer As CaseSensitiveComparer
        Dim NewOrderList As SortedList
        Dim OldOrderList As SortedList
        Dim RegionList As SortedList
        Dim Levels As Integer
        Dim DirectiveList As SortedList
        Try
            Comparer = New System.Collections.CaseInsensitiveComparer
            iiComparer = New CaseSensitiveComparer
            If m_SortSettings.SignatureIsCaseSensitive = True Then
                NewOrderList = New SortedList(iiComparer)
            Else
                NewOrderList = New SortedList(Comparer)
            End If
            OldOrderList = New SortedList
            RegionList = New SortedList
            ' Get a SortedList (actually a list of stDirective in Key, StartLine and EndLine) with all directives
            ' in the current document. Reason: to skip code between diresctives
            DirectiveList = New SortedList
            'Get first line of document to avoid sorting the header
            m_iFirstLine = GetFirstMinimalLine(ceBRXs)
            ' m_iFirstLine has just been set and must be in place before Step1 and Step2, which
            ' both compare against it; Step0 gets tdX with CodeEl Nothing and so scans the whole
            ' document.
            SortCodeEL_Step0_BuildDirectiveList(tdX, Nothing, DirectiveList)
            ' False selects the top-level rules in CanSortCodeElement.
            SortCodeEL_Step1_BuildCodeElList(ceBRXs, False, DirectiveList, NewOrderList, OldOrderList)
            If OldOrderList.Count > 0 Then
                Levels = SortCodeEL_Step2_BuildRegionList(tdX, Nothing, RegionList, NewOrderList, OldOrderList, DirectiveList)
                SortCodeEL_Step3_ModifyCodeElKeys(RegionList, NewOrderList, Levels)
                SortCodeEL_Step4_AddRegionsToCodeEls(RegionList, NewOrderList)
                SortCodeEL_Step5_DeleteCodeElsInOldOrder(tdX, OldOrderList)
                SortCodeEL_Step6_AddCodeElsInNewOrder(tdX, Nothing, NewOrderList, OldOrderList)
            End If
            NewOrderList = Nothing
            OldOrderList = Nothing
            RegionList = Nothing
            DirectiveList = Nothing
            iiComparer = Nothing
            Comparer = Nothing
            Try
                ' The elements are read again because the text was rewritten above.
                ceBRXs = tdX.Parent.ProjectItem.FileCodeModel.CodeElements
                If ceBRXs.Count <= 0 Then Exit Sub
            Catch
                Exit Sub
            End Try
            Dim ceX As CodeElement
            For Each ceX In ceBRXs
                ' Only container kinds are passed on, since only they hold members to sort.
                If ceX.Kind = vsCMElement.vsCMElementNamespace _
                        Or ceX.Kind = vsCMElement.vsCMElementClass _
                        Or ceX.Kind = vsCMElement.vsCMElementModule _
                        Or ceX.Kind = vsCMElement.vsCMElementInterface Then
                    SortDocumentItem(ceX, tdX)
                End If
            Next
        Catch Ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the Sort Procedures tool.", Ex)
        Finally
            NewOrderList = Nothing
            OldOrderList = Nothing
            RegionList = Nothing
            DirectiveList = Nothing
            iiComparer = Nothing
            Comparer = Nothing
        End Try
        ' Reached after a normal pass and after an exception reported in the Catch; the early
        ' exits above skip it.
        If NoStatusToPane = False Then
            m_owPane.AddLine("Sorted members in document: " & m_oSuppUtil.GetStatusName(tdX.Parent.ProjectItem), False)
        End If
    End Sub

    Private Function GetFirstMinimalLine(ByVal ceXs As EnvDTE.CodeElements) As Integer
        Try
            Dim epStart As EditPoint = Nothing
            Dim ceX As CodeElement
            Dim iReturn As Integer = 0
            For Each ceX In ceXs
                If Me.CanSortCodeElement(ceX, False) Then
                    If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                        epStart = Me.Get_StartPoint(ceX, Globals.ELanguageType.eltVBasic)
                        VBGetFirstLine(epStart)
                        iReturn = epStart.Line
                        Exit For
                    ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
                        epStart = Me.Get_StartPoint(ceX, Globals.ELanguageType.eltCSharp)
                        CSGetFirstLine(epStart)
                        iReturn = epStart.Line
                        Exit For
                    Else
                        iReturn = 0
                        Exit For
                    End If
                End If
            Next
            Return iReturn
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Walks one top-level element: classes, modules and interfaces go to SortCodeEL with the
    ''' modifiable check but without smart formatting, namespaces are entered member by member so
    ''' nested namespaces are reached too, and other kinds are ignored.
    ''' </summary>
    Private Sub SortDocumentItem( _
                    ByVal ceX As CodeElement, _
                    ByVal tdX As TextDocument)
        Dim CE As CodeElement
        If ceX Is Nothing Then Return
        Select Case ceX.Kind
            Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                SortCodeEL(ceX, tdX, , True)
            Case vsCMElement.vsCMElementInterface
                SortCodeEL(ceX, tdX, , True)
            Case vsCMElement.vsCMElementNamespace
                Dim nsX As CodeNamespace = CType(ceX, CodeNamespace)
                Dim ceXs As IEnumerator
                Try
                    ceXs = nsX.Members.GetEnumerator
                Catch ex As COMException
                    ceXs = Nothing
                End Try
                If ceXs Is Nothing Then Return
                ceXs.Reset()
                While ceXs.MoveNext = True
                    CE = CType(ceXs.Current, CodeElement)
                    SortDocumentItem(CE, tdX)
                End While
        End Select
    End Sub

    ''' <summary>
    ''' Sorts every file of a project unless a stop was requested; solution-items projects are
    ''' skipped.
    ''' </summary>
    Private Sub SortProject( _
                    ByVal prjX As EnvDTE.Project)
        If m_bOperationStopped Then Exit Sub
        If prjX Is Nothing Then Exit Sub
        If prjX.Kind = EnvDTE.Constants.vsProjectKindSolutionItems Then
            Exit Sub
        End If
        ' Projects of this kind have their items sorted without reading the project's code model
        ' language; SortProjectItem still sets the language for each file.
        If prjX.Kind.Equals("{7D353B21-6E36-11D2-B35A-0000F81F0C06}") Then
            Me.SortProjectItems(prjX.ProjectItems)
            Exit Sub
        End If
        Try
            m_LanguageType = GetLanguageType(prjX.CodeModel.Language)
        Catch e As Exception
        End Try
        Me.SortProjectItems(prjX.ProjectItems)
    End Sub

    ''' <summary>
    ''' Sorts one file of a project. It polls for a stop request, skips items without a code model
    ''' or in a language other than VB or C#, opens the file in code view when it is not already
    ''' open, and runs SortDocument. Files it opened and left unchanged are closed again without
    ''' saving.
    ''' </summary>
    Private Sub SortProjectItem(ByVal piX As EnvDTE.ProjectItem)
        Dim sName As String = ""
        ' The stop request is polled once per file, and the flag it sets makes the calling loops
        ' exit.
        If Globals.Utils.IsOperationStopRequested() Then
            m_bOperationStopped = True
            Exit Sub
        End If
        Dim docX As EnvDTE.Document = Nothing
        Dim winX As EnvDTE.Window = Nothing
        Dim tdX As EnvDTE.TextDocument = Nothing
        Dim bTDOWasOpened As Boolean = False
        Dim bDocOWasOpened As Boolean = False
        sName = piX.Name.Trim
        If piX Is Nothing Then Exit Sub
        Dim fcmX As EnvDTE.FileCodeModel
        Try
            fcmX = piX.FileCodeModel
        Catch e As Exception
        End Try
        ' Items without a file code model are not code files and are left alone.
        If fcmX Is Nothing Then Exit Sub
        ' The file's own language replaces the project's, so mixed projects use the right rules
        ' for each file.
        m_LanguageType = GetLanguageType(fcmX.Language)
        If m_LanguageType = Globals.ELanguageType.eltOther Then Exit Sub
        Try
            docX = piX.Document
        Catch e As Exception
        End Try
        ' For an open document its TextDocument is used directly; otherwise the item is opened in
        ' code view, and the flags record that this method opened it.
        If Not docX Is Nothing Then
            tdX = CType(docX.Object("TextDocument"), EnvDTE.TextDocument)
            If tdX Is Nothing Then
                Try
                    winX = piX.Open(EnvDTE.Constants.vsViewKindCode)
                    tdX = CType(winX.Document.Object("TextDocument"), EnvDTE.TextDocument)
                    bTDOWasOpened = winX Is Nothing = False
                Catch ex As Exception
                    tdX = Nothing
                End Try
            End If
        Else
            Try
                winX = piX.Open(EnvDTE.Constants.vsViewKindCode)
                docX = piX.Document
                tdX = CType(docX.Object("TextDocument"), EnvDTE.TextDocument)
                bDocOWasOpened = docX Is Nothing = False
            Catch ex As Exception
                tdX = Nothing
            End Try
        End If
        If Not tdX Is Nothing Then
            With New SolvaRen.CDTESupport
                ' Files the helper rejects are not sorted.
                If .IsDocLangOK(tdX.Parent, SolvaRen.EDocLanguage.dlVbOrCsharp, False) = False Then Exit Sub
            End With
            ' Called with logging on, so each sorted file gets a line in the output pane.
            SortDocument(tdX)
            ' A changed file stays open; if its window is hidden it is added to m_OpenDocs. An
            ' unchanged file that this method opened is closed without saving, so the workspace
            ' looks as it did before.
            If tdX.Parent.ProjectItem.IsDirty = True Then
                If Not winX Is Nothing Then
                    If winX.Visible = False Then
                        m_OpenDocs.Add(piX)
                    End If
                End If
            Else
                ' Close documents
                If bTDOWasOpened = True Then
                    winX.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo)
                End If
                If bDocOWasOpened = True Then
                    docX.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo)
                End If
            End If
        Else
            If bTDOWasOpened = True Then
                winX.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo)
            End If
            If bDocOWasOpened = True Then
                docX.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Walks a project item collection with 1-based indexing, sorting subprojects through
    ''' SortProject and other items through SortProjectItem, and advances the progress bar once per
    ''' non-subproject item; it leaves the loop as soon as the stop flag is set.
    ''' </summary>
    Private Sub SortProjectItems(ByVal piXs As EnvDTE.ProjectItems)
        If m_bOperationStopped Then Exit Sub
        If piXs Is Nothing Then Exit Sub
        Dim n As Integer
        For n = 1 To piXs.Count
            Dim piX As ProjectItem
            Try
                piX = piXs.Item(n)
            Catch ex As Exception
                piX = Nothing
            End Try
            If Not piX Is Nothing Then
                ' Items of this kind are sorted as their own project.
                If piX.Kind = "{EA6618E8-6E24-4528-94BE-6889FE16485C}" Then
                    Try
                        SortProject(piX.SubProject)
                        If m_bOperationStopped Then Exit For
                    Catch ex As Exception
                    End Try
                Else
                    ' Child items are handled before the item itself, so a folder's files are
                    ' sorted before the folder item's own turn.
                    If piX.Collection Is piXs Then
                        Dim piXs2 As ProjectItems = Nothing
                        piXs2 = piX.ProjectItems
                        If Not piXs2 Is Nothing Then
                            If piXs2.Count > 0 Then
                                SortProjectItems(piXs2)
                            End If
                            If m_bOperationStopped Then Exit For
                        End If
                    End If
                    ' The progress step happens before the item is sorted, and it counts folders
                    ' as well, matching CountProjectItems.
                    ProgressCurrent += 1
                    Dim sPrjName As String = ""
                    Try
                        sPrjName = piX.ContainingProject.Name
                    Catch
                        sPrjName = "?"
                    End Try
                    m_dteMain.StatusBar.Progress(True, _
                                        "Sorting (press <Ctrl+C> to cancel) " & sPrjName & "." & piX.Name, _
                                        ProgressCurrent, _
                                        ProgressTotal)
                    ' The loop ends right after this call if the call detected a stop request.
                    SortProjectItem(piX)
                    If m_bOperationStopped Then Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sorts each project of the solution in turn and stops after the project during which a stop
    ''' was requested.
    ''' </summary>
    Private Sub SortSolution()
        Dim prj As EnvDTE.Project
        Dim prjs As EnvDTE.Projects = m_dteMain.Solution.Projects
        For Each prj In prjs
            SortProject(prj)
            If m_bOperationStopped Then Exit Sub
        Next
    End Sub
    ''' <summary>
    ''' Moves the edit point down while the current line ends with " _", leaving it on the last
    ''' physical line of the continued statement; a comment or blank line stops the walk. Example:
    ''' "ReadOnly Property P() _" followed by "As Integer" moves the point one line down.
    ''' </summary>
    Private Sub VBGetEndLine(ByRef epX As EditPoint)
        ' if vb property is spread on multiple lines, get end line
        ' next lines are part of property if code lines are broken with " _"
        Dim sLine As String = ""
        Dim iStartLine As Integer
        iStartLine = epX.Line
        Dim bContinue As Boolean = True
        While bContinue = True
            With epX
                sLine = .GetLines(.Line, .Line + 1)
                ' Trim removes only outer whitespace, so the space before the underscore is still
                ' there to match " _".
                If IsCommentLine(sLine, m_LanguageType) Or sLine.Trim.Length = 0 Or Not Right(sLine.Trim, 2).Equals(" _") Then
                    bContinue = False
                Else
                    .LineDown()
                End If
            End With
        End While
    End Sub

    Private Sub VBGetFirstLine(ByRef epX As EditPoint)
        Dim sLine As String = ""
        Dim bContinue As Boolean = True
        While bContinue = True
            With epX
                If .Line = 1 Then
                    bContinue = False
                Else
                    .LineUp()
                    sLine = .GetLines(.Line, .Line + 1)
                    ' A code line ends the first phase, and the point steps back onto the line
                    ' below it.
                    If Not (IsCommentLine(sLine, m_LanguageType) Or sLine.Trim.Length = 0) Then
                        .LineDown()
                        bContinue = False
                    End If
                End If
            End With
        End While
        Do
            If epX.Line = 1 Then Exit Sub
            epX.LineUp()
            sLine = epX.GetLines(epX.Line, epX.Line + 1)
            sLine = sLine.Trim
        Loop While sLine.Length > 2 AndAlso Right(sLine, 2).Equals(" _")
        epX.LineDown()
    End Sub
    ''' <summary>
    ''' Used for NewOrderList when SignatureIsCaseSensitive is True; Comparer.Default compares
    ''' strings by the current culture with case taken into account, whereas the other choice
    ''' ignores case.
    ''' </summary>
    Private Class CaseSensitiveComparer
        Implements System.Collections.IComparer
        Public Overridable Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Return System.Collections.Comparer.Default.Compare(x, y)
        End Function
    End Class
    ''' <summary>
    ''' One sortable member: its line range, its sort key, a secondary key giving its source
    ''' position, and its Body text, to which Step4 may add region directives. Step4 also uses the
    ''' parameterless constructor to hold an empty region.
    ''' </summary>
    Private Class CItem
        Private m_Body As String = ""
        Private m_CE As CodeElement
        Private m_Key As String = ""
        Private m_LanguageType As Globals.ELanguageType
        Private m_LineEnd As Integer
        Private m_LineStart As Integer
        Private m_Name As String = ""
        Private m_Scope As String = ""
        Private m_SecondKey As String = ""
        Private m_Signature As String = ""
        ''' <summary>
        ''' A private copy of the settings structure; only the SortedLists inside it are shared with
        ''' the other items.
        ''' </summary>
        Private m_SortSettings As stSortSettings
        Private m_Type As String = ""

        Public Property Body() As String
            Get
                Return m_Body
            End Get
            Set(ByVal Value As String)
                m_Body = Value
            End Set
        End Property
        Public Property Key() As String
            Get
                Return m_Key
            End Get
            Set(ByVal Value As String)
                m_Key = Value
            End Set
        End Property
        Public ReadOnly Property LineEnd() As Integer
            Get
                Return m_LineEnd
            End Get
        End Property
        Public ReadOnly Property LineStart() As Integer
            Get
                Return m_LineStart
            End Get
        End Property
        Public Property SecondKey() As String
            Get
                Return m_SecondKey
            End Get
            Set(ByVal Value As String)
                m_SecondKey = Value
            End Set
        End Property
        Public Sub New()
        End Sub
        Public Sub New(ByVal ceX As CodeElement, _
                        ByVal iStart As Integer, _
                        ByVal iEnd As Integer, _
                        ByVal SortSettings As stSortSettings, _
                        ByVal LanguageType As Globals.ELanguageType)
            m_CE = ceX
            m_LineStart = iStart
            m_LineEnd = iEnd
            m_SortSettings = SortSettings
            m_LanguageType = LanguageType
            m_Name = ""
            m_Signature = ""
            m_Type = ""
            ' The scope stays "public" until GetSortFields replaces it with a key for the member's
            ' access.
            m_Scope = "public"
            m_Key = ""
            m_SecondKey = ""
            m_Body = ""
        End Sub
        ''' <summary>
        ''' Fills the member's name, signature, type key and scope key according to its kind, then
        ''' builds Key and Body; it must be called once after construction and before Key or Body is
        ''' read. An exception in the kind-specific part is swallowed, so the fields it had not
        ''' reached keep their defaults.
        ''' </summary>
        Public Sub GetSortFields()
            Dim bLanguageIsVB As Boolean = (m_LanguageType = Globals.ELanguageType.eltVBasic)
            m_Name = m_CE.Name
            Try
                Select Case m_CE.Kind
                    Case vsCMElement.vsCMElementFunction
                        Dim cfX As CodeFunction = CType(m_CE, CodeFunction)
                        If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                            ' For VB functions the signature combines parameter types and return
                            ' type, and the type label tells constructors, API declarations and
                            ' ordinary methods apart.
                            m_Signature = GetSignatureKey(cfX.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).ToString, _
                                cfX.Prototype(vsCMPrototype.vsCMPrototypeType).ToString)
                            If cfX.FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                                m_Type = GetTypeKey("Constructor")
                            ElseIf Globals.Utils.IsVBAPIDeclaration(cfX) = True Then
                                m_Type = GetTypeKey("API Declaration")
                            Else
                                m_Type = GetTypeKey("Method")
                            End If
                        ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
                            If cfX.FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                                ' For C# operators the name becomes the unique signature prototype
                                ' and the signature a single space, so two operators get distinct
                                ' keys.
                                m_Name = cfX.Prototype(vsCMPrototype.vsCMPrototypeUniqueSignature).ToString()
                                m_Signature = " "
                            Else
                                m_Signature = GetSignatureKey(cfX.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).ToString, _
                                                    cfX.Prototype(vsCMPrototype.vsCMPrototypeType).ToString)
                            End If
                            If cfX.FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                                m_Type = GetTypeKey("constructor")
                            ElseIf cfX.FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                                m_Type = GetTypeKey("operator")
                            ElseIf Globals.Utils.IsCSAPIDeclaration(cfX) = True Then
                                m_Type = GetTypeKey("API declaration")
                            Else
                                m_Type = GetTypeKey("method")
                            End If
                        End If
                        m_Scope = GetScopeKey(cfX.Access)
                    Case vsCMElement.vsCMElementProperty
                        Dim cpRoot As CodeProperty = m_CE
                        m_Signature = GetSignatureKey(cpRoot.Prototype(vsCMPrototype.vsCMPrototypeParamTypes).ToString, _
                            cpRoot.Prototype(vsCMPrototype.vsCMPrototypeType).ToString)
                        ' IIf picks the spelling that matches the language's row of type labels in
                        ' CSortSettings, capitalised for VB and lower case for C#.
                        m_Type = GetTypeKey(IIf(bLanguageIsVB, "Property", "property"))
                        m_Scope = GetScopeKey(cpRoot.Access)
                    Case vsCMElement.vsCMElementClass
                        Dim ccRoot As CodeClass = m_CE
                        m_Signature = ""
                        m_Type = GetTypeKey(IIf(bLanguageIsVB, "Class", "class"))
                        m_Scope = GetScopeKey(ccRoot.Access)
                    Case vsCMElement.vsCMElementDelegate
                        Dim cdRoot As CodeDelegate = m_CE
                        m_Signature = ""
                        m_Type = GetTypeKey(IIf(bLanguageIsVB, "Delegate", "delegate"))
                        m_Scope = GetScopeKey(cdRoot.Access)
                    Case vsCMElement.vsCMElementInterface
                        Dim ciRoot As CodeInterface = m_CE
                        m_Signature = ""
                        m_Type = GetTypeKey(IIf(bLanguageIsVB, "Interface", "interface"))
                        m_Scope = GetScopeKey(ciRoot.Access)
                    Case vsCMElement.vsCMElementEnum
                        Dim ceRoot As CodeEnum = m_CE
                        m_Signature = ""
                        m_Type = GetTypeKey(IIf(bLanguageIsVB, "Enum", "enum"))
                        m_Scope = GetScopeKey(ceRoot.Access)
                    Case vsCMElement.vsCMElementStruct
                        Dim csRoot As CodeStruct = m_CE
                        m_Signature = ""
                        m_Type = GetTypeKey(IIf(bLanguageIsVB, "Structure", "struct"))
                        m_Scope = GetScopeKey(csRoot.Access)
                    ' Events always get the public scope key, whatever their declared access.
                    Case vsCMElement.vsCMElementEventsDeclaration, vsCMElement.vsCMElementEvent
                        m_Signature = ""
                        m_Type = GetTypeKey(IIf(bLanguageIsVB, "Event", "event"))
                        m_Scope = GetScopeKey(vsCMAccess.vsCMAccessPublic)
                    Case vsCMElement.vsCMElementVariable
                        Dim cvRoot As CodeVariable = m_CE
                        m_Signature = ""
                        m_Scope = GetScopeKey(cvRoot.Access)
                        If cvRoot.IsConstant = True Then
                            m_Type = GetTypeKey(IIf(bLanguageIsVB, "Constant", "constant"))
                        Else
                            m_Type = GetTypeKey(IIf(bLanguageIsVB, "Variable", "variable"))
                        End If
                    ' These kinds share an empty Case, so nothing is set for them and their fields
                    ' keep the values from the constructor.
                    Case vsCMElement.vsCMElementNamespace, vsCMElement.vsCMElementParameter _
                    , vsCMElement.vsCMElementAttribute, vsCMElement.vsCMElementUnion _
                    , vsCMElement.vsCMElementLocalDeclStmt, vsCMElement.vsCMElementFunctionInvokeStmt _
                    , vsCMElement.vsCMElementPropertySetStmt, vsCMElement.vsCMElementAssignmentStmt _
                    , vsCMElement.vsCMElementInheritsStmt, vsCMElement.vsCMElementImplementsStmt _
                    , vsCMElement.vsCMElementOptionStmt, vsCMElement.vsCMElementVBAttributeStmt _
                    , vsCMElement.vsCMElementVBAttributeGroup, vsCMElement.vsCMElementUDTDecl _
                    , vsCMElement.vsCMElementDeclareDecl, vsCMElement.vsCMElementDefineStmt _
                    , vsCMElement.vsCMElementTypeDef, vsCMElement.vsCMElementIncludeStmt _
                    , vsCMElement.vsCMElementUsingStmt, vsCMElement.vsCMElementMacro _
                    , vsCMElement.vsCMElementMap, vsCMElement.vsCMElementIDLImport _
                    , vsCMElement.vsCMElementIDLImportLib, vsCMElement.vsCMElementIDLCoClass _
                    , vsCMElement.vsCMElementIDLLibrary, vsCMElement.vsCMElementImportStmt _
                    , vsCMElement.vsCMElementMapEntry, vsCMElement.vsCMElementVCBase
                    ' Other elements get empty signature, type and scope, so their keys hold only
                    ' separators and the name.
                    Case vsCMElement.vsCMElementOther
                        m_Signature = ""
                        m_Type = ""
                        m_Scope = ""
                End Select
            Catch Ex As Exception
            End Try
            ' The key is built from the fields just computed, and the body from the line range
            ' given to the constructor.
            m_Key = GetKey()
            m_Body = GetBody()
        End Sub
        ''' <summary>
        ''' Returns the text of lines m_LineStart through m_LineEnd; the second argument to GetLines
        ''' is exclusive, hence the added one.
        ''' </summary>
        Private Function GetBody() As String
            Dim strValues As String = ""
            Dim epStart As EditPoint
            epStart = m_CE.StartPoint.CreateEditPoint
            epStart.MoveToLineAndOffset(m_LineStart, 1)
            epStart.StartOfLine()
            strValues = epStart.GetLines(m_LineStart, m_LineEnd + 1)
            Return strValues
        End Function
        ''' <summary>
        ''' Builds the sort key from the SortOrder letters. Example with "STN", scope key "00", type
        ''' key "08", name "Foo" and signature "integer_string" gives "_00_08_Foo_integer_string".
        ''' Letters other than S, T and N are ignored; when N is missing, name and signature are
        ''' appended at the end; an empty SortOrder gives "Foo_integer_string".
        ''' </summary>
        Private Function GetKey() As String
            Dim bAdd As Boolean = True
            Dim strKey As String = ""
            If m_SortSettings.SortOrder.Length = 0 Then
                strKey = m_Name & "_" & m_Signature
            Else
                Dim i As Integer
                For i = 0 To m_SortSettings.SortOrder.Length - 1
                    Dim s As String = m_SortSettings.SortOrder.Substring(i, 1)
                    Select Case s
                        Case S_SIGNATURE
                            strKey &= "_" & m_Name & "_" & m_Signature
                            bAdd = False
                        Case S_SCOPE
                            strKey &= "_" & m_Scope
                        Case S_TYPE
                            strKey &= "_" & m_Type
                    End Select
                Next
                ' Putting name and signature last when N is absent keeps keys distinct for members
                ' that share scope and type.
                If bAdd = True Then
                    strKey &= "_" & m_Name & "_" & m_Signature
                End If
            End If
            Return strKey
        End Function
        ''' <summary>
        ''' Maps the member's access to the language's scope label, then returns the order key
        ''' stored for that label in ScopesSList. Example: a VB Private member with the default
        ''' settings finds "Private" under key "04". An unknown access maps to "z", and a failed
        ''' lookup also gives "z", so those members sort after every numbered scope.
        ''' </summary>
        Private Function GetScopeKey(ByVal vsScope As EnvDTE.vsCMAccess) As String
            Dim sKey As String
            Dim sLocalScope As String = ""
            Dim sScope As String = ""
            Dim bVB As Boolean = m_LanguageType = Globals.ELanguageType.eltVBasic
            sKey = ""
            Try
                Select Case vsScope
                    Case EnvDTE.vsCMAccess.vsCMAccessPublic
                        sScope = IIf(bVB, "Public", "public")
                    Case EnvDTE.vsCMAccess.vsCMAccessProtected
                        sScope = IIf(bVB, "Protected", "protected")
                    Case EnvDTE.vsCMAccess.vsCMAccessProject
                        sScope = IIf(bVB, "Friend", "internal")
                    Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                        sScope = IIf(bVB, "Protected Friend", "protected internal")
                    Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                        sScope = IIf(bVB, "Private", "private")
                    Case Else
                        sScope = "z"
                End Select
                If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                    ' IndexOfValue finds the label's position and GetKey returns its order key; a
                    ' label that is not in the list gives -1, which makes GetKey throw into the
                    ' Catch.
                    sLocalScope = m_SortSettings.VBSettings.ScopesSList.GetKey(m_SortSettings.VBSettings.ScopesSList.IndexOfValue(sScope))
                ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
                    sLocalScope = m_SortSettings.CSSettings.ScopesSList.GetKey(m_SortSettings.CSSettings.ScopesSList.IndexOfValue(sScope))
                End If
                sLocalScope = sLocalScope.Trim
            Catch Ex As Exception
                sLocalScope = "z"
            End Try
            sKey = sLocalScope
            Return sKey
        End Function
        ''' <summary>
        ''' Turns the parameter types and the return type into one key. Example: "Foo(Integer,
        ''' String)" loses its last character, splits at "(" into "Integer, String", and becomes
        ''' "Integer_String"; a return type "Integer" gives "Integer_String_Integer", lower-cased
        ''' when case sensitivity is off. A prototype without "(" gives an empty parameter part.
        ''' </summary>
        Private Function GetSignatureKey(ByVal SignaturePrototype As String, ByVal ReturnTypePrototype As String) As String
            Dim sKey As String
            Dim sSignature As String = ""
            Dim sType As String = ""
            sKey = ""
            Try
                sSignature = SignaturePrototype.Trim
                sSignature = Left(sSignature, sSignature.Length - 1)
                Dim strArrayLine() As String
                Dim strLine As String = ""
                strLine = sSignature
                strArrayLine = strLine.Split(New Char() {"("c})
                sSignature = strArrayLine(1)
                sSignature = Replace(sSignature, ", ", "_")
                sSignature = sSignature.Trim
            Catch Ex As Exception
                sSignature = ""
            End Try
            Try
                sType = ReturnTypePrototype.Trim
                Dim strArrayLine() As String
                Dim strLine As String = ""
                strLine = sType
                ' Only the first space-separated word of the return type prototype is kept.
                strArrayLine = strLine.Split(New Char() {" "c})
                sType = strArrayLine(0)
                sType = sType.Trim
            Catch Ex As Exception
                sType = ""
            End Try
            sKey = sSignature & "_" & sType
            If m_SortSettings.SignatureIsCaseSensitive = False Then
                sKey = sKey.ToLower
            End If
            ' This changes only this item's copy of the settings structure.
            m_SortSettings.SignatureIsAscending = True
            Return sKey
        End Function
        ''' <summary>
        ''' Looks up the order key of a type label in the language's TypesSList. Example: "Method"
        ''' under the default VB settings gives "08". There is no Catch here, so a missing label
        ''' throws into GetSortFields, and m_Type keeps its previous value.
        ''' </summary>
        Private Function GetTypeKey(ByVal sType As String) As String
            Dim sKey As String
            ' I'm locating by the type name then I'ts order
            If m_LanguageType = Globals.ELanguageType.eltVBasic Then
                sKey = m_SortSettings.VBSettings.TypesSList.GetKey(m_SortSettings.VBSettings.TypesSList.IndexOfValue(sType))
            ElseIf m_LanguageType = Globals.ELanguageType.eltCSharp Then
                sKey = m_SortSettings.CSSettings.TypesSList.GetKey(m_SortSettings.CSSettings.TypesSList.IndexOfValue(sType))
            End If
            Return sKey
        End Function
    End Class
    ''' <summary>
    ''' Builds hierarchical region keys out of fixed-width numeric segments, one per nesting level,
    ''' so that keys sort in source order and a region's key is a prefix of the keys of its nested
    ''' regions. Step2 uses Add, Inc and Delete while scanning directives; Step3 uses EmptyKey and
    ''' MaxKey for padding and for members outside regions.
    ''' </summary>
    Private Class CRegionKeys
        Private m_Key As String = ""
        Private m_KeyLength As Integer
        Private m_RegionsAtEnd As Boolean
        Private m_SubKey As String = ""
        Private m_SubKeyLength As Integer
        Public Property Key() As String
            Get
                Return m_Key
            End Get
            Set(ByVal Value As String)
                m_Key = Value
            End Set
        End Property
        Public ReadOnly Property KeyLength() As Integer
            Get
                Return m_KeyLength
            End Get
        End Property
        Public ReadOnly Property SubKeyLength() As Integer
            Get
                Return m_SubKeyLength
            End Get
        End Property
        ''' <summary>
        ''' Lets a caller choose the segment text, whose length sets the segment width; the other
        ''' constructor uses "000".
        ''' </summary>
        Public Sub New(ByVal RegionsAtEnd As Boolean, ByVal sSubKey As String)
            m_RegionsAtEnd = RegionsAtEnd
            m_SubKey = sSubKey
            m_Key = m_SubKey
            SetLengths()
        End Sub
        Public Sub New(ByVal RegionsAtEnd As Boolean)
            m_RegionsAtEnd = RegionsAtEnd
            m_SubKey = "000"
            m_Key = m_SubKey
            SetLengths()
        End Sub
        ''' <summary>
        ''' Appends an arbitrary segment; Inc uses it to put back the incremented last segment.
        ''' </summary>
        Private Sub Add(ByVal s As String)
            m_Key &= s
            SetLengths()
        End Sub
        Public Sub Add()
            m_Key &= m_SubKey
            SetLengths()
        End Sub
        ''' <summary>
        ''' Drops the last segment; on a single-segment key the result is the empty string.
        ''' </summary>
        Public Sub Delete()
            m_Key = Left(m_Key, m_KeyLength - m_SubKeyLength)
            SetLengths()
        End Sub
        ''' <summary>
        ''' Repeats the zero segment n times, for example "000000" for n 2; an n below 1 gives one
        ''' segment.
        ''' </summary>
        Public Function EmptyKey(Optional ByVal n As Integer = 1) As String
            Dim sKeys As String = ""
            If n < 1 Then Return m_SubKey
            For i As Integer = 1 To n
                sKeys &= m_SubKey
            Next i
            Return sKeys
        End Function
        Private Sub SetLengths()
            m_SubKeyLength = m_SubKey.Length
            m_KeyLength = m_Key.Length
        End Sub
        ''' <summary>
        ''' Increments the last segment and keeps its width. Example: "001009" becomes "001010". A
        ''' segment at "999" becomes "1000", which is cut back to "000".
        ''' </summary>
        Public Sub Inc()
            Dim s As String = ""
            s = Right(m_Key, m_SubKeyLength)
            Delete()
            Dim k As Integer = Val(s)
            k += 1
            s = Right(m_SubKey & k.ToString, m_SubKeyLength)
            Add(s)
        End Sub
        ''' <summary>
        ''' Returns n segments placed after or before every region key: zero segments when regions
        ''' go at the end, so outside members come first, and segments of nines otherwise, so
        ''' outside members come last. An n below 1 gives one segment.
        ''' </summary>
        Public Function MaxKey(Optional ByVal n As Integer = 1) As String
            Dim LocalKey As String = ""
            Dim LocalSubKey As String = ""
            Dim i As Integer
            If m_RegionsAtEnd = True Then
                If n < 1 Then Return m_SubKey
                For i = 1 To n
                    LocalKey &= m_SubKey
                Next i
            Else
                For i = 1 To m_SubKeyLength
                    LocalSubKey &= "9"
                Next
                If n < 1 Then Return LocalSubKey
                For i = 1 To n
                    LocalKey &= LocalSubKey
                Next i
            End If
            Return LocalKey
        End Function
    End Class 'CRegionKeys
    ''' <summary>
    ''' Whether the last directive seen in Step2 opened or closed a region.
    ''' </summary>
    Private Enum eeRegion
        Region_Begin
        Region_End
    End Enum 'eeRegion
    ''' <summary>
    ''' Reads the sort options for one language from the user settings and turns them into the
    ''' ordered lookup tables that CItem uses to build type and scope keys.
    ''' </summary>
    Private Class CSortSettings
        Private Const __CS As Integer = 1
        Private Const __VB As Integer = 0
        Private Const CS_NoOfTYPES As Integer = 13
        Private Const MAX_NofTYPES As Integer = 13
        Private Const NofSCOPES As Integer = 5
        Private Const S_CS_SORTER_REGKEY As String = "SortProcedures\CSharpSortOptions"
        Private Const S_SORTPROC_REGKEY As String = "SortProcedures"
        Private Const S_VB_SORTER_REGKEY As String = "SortProcedures\VBasicSortOptions"
        Private Const VB_NoOfTYPES As Integer = 12
        ''' <summary>
        ''' Row 0 holds VB labels and row 1 C# labels; VB uses 12 type labels and C# 13, the extra
        ''' one being "operator".
        ''' </summary>
        Private ImplicitScopesList(1, NofSCOPES - 1) As String
        Private ImplicitTypesList(1, MAX_NofTYPES - 1) As String
        Private LNG As Integer
        Private mm_LanguageType As Globals.ELanguageType
        Private mm_oAppSettings_HKCU As SolvaRen.CAppSettings
        Public Sub New( _
                    ByVal AppSettings_HKCU As SolvaRen.CAppSettings, _
                    ByVal LanguageType As Globals.ELanguageType)
            mm_oAppSettings_HKCU = AppSettings_HKCU
            mm_LanguageType = LanguageType
            ' LNG is the row index into the label tables and also selects the settings subkey.
            If mm_LanguageType = Globals.ELanguageType.eltVBasic Then
                LNG = __VB
            ElseIf mm_LanguageType = Globals.ELanguageType.eltCSharp Then
                LNG = __CS
            Else
                LNG = -1
            End If

            ImplicitTypesList(0, 0) = "Constant"
            ImplicitTypesList(0, 1) = "Variable"
            ImplicitTypesList(0, 2) = "API Declaration"
            ImplicitTypesList(0, 3) = "Event"
            ImplicitTypesList(0, 4) = "Delegate"
            ImplicitTypesList(0, 5) = "Enum"
            ImplicitTypesList(0, 6) = "Structure"
            ImplicitTypesList(0, 7) = "Constructor"
            ImplicitTypesList(0, 8) = "Method"
            ImplicitTypesList(0, 9) = "Property"
            ImplicitTypesList(0, 10) = "Class"
            ImplicitTypesList(0, 11) = "Interface"

            ImplicitTypesList(1, 0) = "constant"
            ImplicitTypesList(1, 1) = "variable"
            ImplicitTypesList(1, 2) = "API declaration"
            ImplicitTypesList(1, 3) = "event"
            ImplicitTypesList(1, 4) = "delegate"
            ImplicitTypesList(1, 5) = "enum"
            ImplicitTypesList(1, 6) = "struct"
            ImplicitTypesList(1, 7) = "constructor"
            ImplicitTypesList(1, 8) = "method"
            ImplicitTypesList(1, 9) = "operator"
            ImplicitTypesList(1, 10) = "property"
            ImplicitTypesList(1, 11) = "class"
            ImplicitTypesList(1, 12) = "interface"

            ImplicitScopesList(0, 0) = "Public"
            ImplicitScopesList(0, 1) = "Protected"
            ImplicitScopesList(0, 2) = "Friend"
            ImplicitScopesList(0, 3) = "Protected Friend"
            ImplicitScopesList(0, 4) = "Private"

            ImplicitScopesList(1, 0) = "public"
            ImplicitScopesList(1, 1) = "protected"
            ImplicitScopesList(1, 2) = "internal"
            ImplicitScopesList(1, 3) = "protected internal"
            ImplicitScopesList(1, 4) = "private"
        End Sub
        ''' <summary>
        ''' Gathers every option into one structure; only the table pair for this instance's
        ''' language is filled, so the other language's pair stays empty unless the caller merges it
        ''' in, as GetOptions does for projects.
        ''' </summary>
        Public Function GetSortSettings() As stSortSettings
            Dim Settings As New stSortSettings
            Settings.SortScope = GetSortScope()
            Settings.SortOrder = GetSortOrder()
            GetSignatureCriteria(Settings.SignatureIsAscending, _
                                       Settings.SignatureIsCaseSensitive)
            If mm_LanguageType = Globals.ELanguageType.eltVBasic Then
                Settings.VBSettings.TypesSList = GetTypesOrder()
                Settings.VBSettings.ScopesSList = GetScopesOrder()
            ElseIf mm_LanguageType = Globals.ELanguageType.eltCSharp Then
                Settings.CSSettings.TypesSList = GetTypesOrder()
                Settings.CSSettings.ScopesSList = GetScopesOrder()
            End If
            GetRegionInfos(Settings.RegionsAtEnd, Settings.SortInsideRegions)
            Return Settings
        End Function
        ''' <summary>
        ''' Both options are read with a fallback of 1 and converted to Boolean, so a nonzero stored
        ''' value means True.
        ''' </summary>
        Private Sub GetRegionInfos(ByRef AreRegionsAtEnd As Boolean, _
                                   ByRef ToSortInsideRegions As Boolean)
            AreRegionsAtEnd = mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "RegionsAtEnd", 1)
            ToSortInsideRegions = mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "SortInsideRegions", 1)
        End Sub
        ''' <summary>
        ''' Builds the scope table: each Scope_i setting, with i as its fallback, gives an order
        ''' that becomes a two-digit key for the label at position i. Example: the defaults map "00"
        ''' to "Public" through "04" to "Private". The orders must be distinct, because a repeated
        ''' order makes Add throw. The extra "z" entry catches unknown scopes and sorts after every
        ''' number.
        ''' </summary>
        Private Function GetScopesOrder() As SortedList
            Dim i As Integer
            Dim sKey As String = ""
            If LNG = __VB Then
                sKey = S_VB_SORTER_REGKEY
            Else
                sKey = S_CS_SORTER_REGKEY
            End If
            Dim ScopesOrder As New SortedList
            Dim Order As Integer
            For i = 1 To NofSCOPES
                Order = mm_oAppSettings_HKCU.GetSetting(sKey, "Scope_" & i, i)
                ScopesOrder.Add(MakeKey(Order - 1), ImplicitScopesList(Me.LNG, i - 1))
            Next i
            ScopesOrder.Add("z", "z")
            Return ScopesOrder
        End Function
        '***** GET SIGNATURE CRITERIA *********************************************
        '**************************************************************************
        Private Sub GetSignatureCriteria(ByRef IsSignatureAscending As Boolean, _
                                         ByRef IsSignatureCaseSensitive As Boolean)
            ' Descending with a fallback of 0 means ascending by default; CaseSensitive with a
            ' fallback of 1 means case-sensitive by default.
            With mm_oAppSettings_HKCU
                IsSignatureAscending = .GetSetting(S_SORTPROC_REGKEY, "Descending", 0) = 0
                IsSignatureCaseSensitive = .GetSetting(S_SORTPROC_REGKEY, "CaseSensitive", 1) = 1
            End With
        End Sub
        '***** GET SORT ORDER CRITERIA ********************************************
        '**************************************************************************
        Private Function GetSortOrder() As String
            ' The fallback "STN" orders by scope, then type, then name and signature.
            GetSortOrder = mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, "SortOrder", "STN")
        End Function
        '***** GET SORT SCOPE *****************************************************
        '**************************************************************************
        Private Function GetSortScope() As SolvaRen.ScopeCombo
            ' Reads the same LastSortingScope setting that GetOptions uses to choose the branch.
            GetSortScope = mm_oAppSettings_HKCU.GetSetting(S_SORTPROC_REGKEY, _
                                                         "LastSortingScope", _
                                                         SolvaRen.ScopeCombo.enmScope_classAtCursor)
        End Function
        '***** GET TYPES ORDER DICTIONARY *****************************************
        '**************************************************************************
        Private Function GetTypesOrder() As SortedList
            ' Builds the type table the same way as the scope table, from the Type_i settings with
            ' i as fallback; with the defaults "08" maps to "Method" for VB. Repeated orders make
            ' Add throw, and "z" sorts after every number.
            Dim i, iNofTypes, Order As Integer
            Dim sKey As String = ""
            If LNG = __VB Then
                iNofTypes = VB_NoOfTYPES
                sKey = S_VB_SORTER_REGKEY
            Else
                iNofTypes = CS_NoOfTYPES
                sKey = S_CS_SORTER_REGKEY
            End If
            Dim TypesOrder As New SortedList
            For i = 1 To iNofTypes
                Order = mm_oAppSettings_HKCU.GetSetting(sKey, "Type_" & i, i)
                TypesOrder.Add(MakeKey(Order - 1), ImplicitTypesList(Me.LNG, i - 1))
            Next i
            TypesOrder.Add("z", "z") ' Add "NotSorted" type.
            Return TypesOrder
        End Function
        ''' <summary>
        ''' Pads the order to two characters so that text order equals numeric order: 4 becomes "04"
        ''' and 10 stays "10".
        ''' </summary>
        Private Function MakeKey(ByVal sOrder As String) As String
            Return Right("0" & sOrder, 2)
        End Function
    End Class 'CSortSettings
    ''' <summary>
    ''' One #If block found by Step0, with the start extended over leading comments; the key is the
    ''' start line as text.
    ''' </summary>
    Private Structure stDirective
        Dim Key As String
        Dim StartLine As Integer
        Dim EndLine As Integer
        Dim Body As String
    End Structure 'stDirective
    ''' <summary>
    ''' An inclusive line range that Step5 deletes: a member with its leading comments, or a region
    ''' directive with its leading comments.
    ''' </summary>
    Private Structure stItemToDelete
        Dim StartLine As Integer
        Dim EndLine As Integer
    End Structure 'stItemToDelete
    ''' <summary>
    ''' Per-language lookup tables mapping two-digit order keys to type and scope labels.
    ''' </summary>
    Private Structure stLanguageSettings
        Dim TypesSList As SortedList
        Dim ScopesSList As SortedList
    End Structure 'stLanguageSettings
    ''' <summary>
    ''' One region found by Step2: its hierarchical key, its name, its directive lines, the comment
    ''' text found above each directive, any trailing comment after the closing directive, and
    ''' whether Step4 has attached it to a member.
    ''' </summary>
    Private Structure stRegion
        Dim Key As String
        Dim Name As String
        Dim StartLine As Integer
        Dim LinesBeforeStartLine As Integer
        Dim TextBeforeStartLine As String
        Dim EndLine As Integer
        Dim LinesBeforeEndLine As Integer
        Dim TextBeforeEndLine As String
        Dim CommentsAfter As String
        Dim HasCodeElements As Boolean
    End Structure 'stRegion
    ''' <summary>
    ''' An open region waiting on Step2's stack for its closing directive: its key, name, directive
    ''' line and the number of comment lines above it.
    ''' </summary>
    Private Structure stRegionStack
        Dim Key As String
        Dim Name As String
        Dim Line As Integer
        Dim LinesBefore As Integer
    End Structure 'stRegionStack
    ''' <summary>
    ''' All options for one run; SortScope picks the branch in GetOptions, while the other fields
    ''' shape keys, case handling and region placement.
    ''' </summary>
    Private Structure stSortSettings
        Dim SignatureIsAscending As Boolean
        Dim SignatureIsCaseSensitive As Boolean
        Dim SortOrder As String
        Dim SortScope As SolvaRen.ScopeCombo
        Dim RegionsAtEnd As Boolean
        Dim SortInsideRegions As Boolean
        Dim VBSettings As stLanguageSettings
        Dim CSSettings As stLanguageSettings
    End Structure 'stSortSettings
End Class
