' Wraps a cross-references browser object (PelveRix.CBrowser) and its tool window for the host
' IDE. The constructor only stores the IDE, add-in, settings and workspace objects and prepares a
' marker engine. The browser and window are created lazily through CreateWindow, directly or from
' ShowResults, BrowseRefs, CheckClassForDead or ShowLastUsedPane. Once created, command names,
' marking calls and highlight settings are forwarded to it, and its popup-menu and line-selection
' events are relayed back to the IDE side. Shutdown releases the browser, after which IsCreated is
' False again and a later call recreates it.
Imports System.Runtime.InteropServices
Imports SyvoRix.CodeSMART10.MarkerServer
Imports SyvoRix.CodeSMART10.Globals

Public Class CrossReferences
    ''' <summary>
    ''' Created once in the constructor with the find-references marker type and handed to every
    ''' browser built by CreateWindow, so all browser instances share the same engine.
    ''' </summary>
    Dim markerServer As Engine

    Private Enum ELastOp As Integer
        eloTypeRefs = 1
        eloFunctionRefs = 2
        eloFieldRefs = 3
        eloParameterRefs = 4
        eloVariableRefs = 5
    End Enum

    ''' <summary>
    ''' Set after each BrowseRefs from the browser's LastSearchedScope.
    ''' </summary>
    Private m_LastOp As Short

    Private Const S_XREF_REG_KEY As String = "CrossReferencesBrowser"

    ''' <summary>
    ''' Values are passed unchanged to the browser's ExecuteCommand; HandleCommand maps IDE command
    ''' names onto them.
    ''' </summary>
    Private Enum EXRefCommands
        BrowseInCode = 1
        ReplaceInThisPane = 2
        NewSearch = 3
        Refresh = 4
        Clear = 5
        LoadFile = 6
        SaveFile = 7
        PrintPreview = 8
        GroupByThisField = 100
        RemoveGroup = 200
        GroupByBox = 9
        ShowFileds = 10
        GroupBy = 11
        Sort = 12
        Hide = 13
    End Enum
    'ATTENTION: Commands 100/200 can be used with 101, 102, 103 ... or 201, 202, 203 ..., where these last values
    'represent the column index to be grouped by or removed from the grouped ones

    Private m_wndXRef As EnvDTE.Window = Nothing

    Private m_dteMain As EnvDTE80.DTE2
    Private m_addinMain As EnvDTE.AddIn

    Private m_oAppSettings_HKCU As DraraRen.CAppSettings
    Private m_oAppSettings_HKLM As DraraRen.CAppSettings
    Private m_oWorkspace As DAO.Workspace

    ''' <summary>
    ''' Stays Nothing until CreateWindow's Init succeeds; the WithEvents binding wires
    ''' FindMenuPopupAsked and SelectInCode to the handlers below whenever a new browser is
    ''' assigned.
    ''' </summary>
    Private WithEvents m_oXRefCOM As PelveRix.CBrowser = Nothing
    Private WithEvents m_evtSol As EnvDTE.SolutionEvents

    Public Sub New(ByVal DteObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, _
                   ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, _
                   ByVal WorkspaceObject As DAO.Workspace)
        m_dteMain = DteObject
        m_addinMain = AddinObject

        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM

        m_oWorkspace = WorkspaceObject

        'need to declare WithEvent
        m_evtSol = m_dteMain.Events.SolutionEvents

        ' The engine must be initialised here because CreateWindow passes it into the browser's
        ' Init.
        markerServer = New Engine
        markerServer.Init(DteObject, CsMarkerType.CsMarkerTypeFindReferences)

    End Sub

    ''' <summary>
    ''' Returns True when the name is one of the listed commands and False otherwise, so the caller
    ''' can route other commands elsewhere; the browser must already exist, since the matched cases
    ''' call it without a Nothing check.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean
        'this is our integration point: commands not handled directly by CodeSmart
        'because they need to be handled by the COM object implementing 'cross references'
        Select Case CmdName
            Case "FindReferences"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.NewSearch)
            Case "ResultPane_BrowseInCode"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.BrowseInCode)
            Case "ResultPane_Clear"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.Clear)
            Case "ResultPane_GroupBy"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.GroupBy)
            Case "ResultPane_GrouByBox"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.GroupByBox)
            Case "ResultPane_GroupByField"
                Dim iCommand As Integer
                ' The tag's first letter picks the operation and the rest is the column index,
                ' e.g. "c3" gives 100 + 3 = 103 (group by column 3) and "R2" gives 200 + 2 = 202
                ' (remove column 2 from grouping); an empty tag makes Substring(1) throw and a
                ' non-numeric rest makes the conversion throw.
                Dim sGrpTag As String = ResultPanes.GroupByFieldTag
                If sGrpTag.ToUpper.StartsWith("C") Then
                    iCommand = EXRefCommands.GroupByThisField
                Else
                    iCommand = EXRefCommands.RemoveGroup
                End If
                iCommand = iCommand + CType(sGrpTag.Substring(1), Integer)
                Call m_oXRefCOM.ExecuteCommand(iCommand)

            Case "ResultPane_Hide"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.Hide)
            Case "ResultPane_LoadFile"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.LoadFile)
            Case "ResultPane_Print"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.PrintPreview)
            Case "ResultPane_Refresh"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.Refresh)
            Case "ResultPane_SaveFile"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.SaveFile)
            Case "ResultPane_ShowFields"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.ShowFileds)
            Case "ResultPane_SortBy"
                Call m_oXRefCOM.ExecuteCommand(EXRefCommands.Sort)

            Case Else
                Return False
        End Select

        Return True
    End Function

    Private Sub CreateCommandbars()
    End Sub

    ''' <summary>
    ''' Each call builds a fresh browser and replaces any existing one, so callers check m_oXRefCOM
    ''' for Nothing first; failures are shown through ExceptionMessage and not rethrown.
    ''' </summary>
    Public Sub CreateWindow(Optional ByVal EmptyGrid As Boolean = False)
        CreateCommandbars()

        Try
            ' m_oXRefCOM is assigned only after Init succeeds, so if Init throws IsCreated stays
            ' False and later calls retry creation.
            Dim oBrowser As PelveRix.CBrowser = New PelveRix.CBrowser
            Call oBrowser.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oWorkspace, EmptyGrid, markerServer)
            m_oXRefCOM = oBrowser

            ' The tab image is set in its own Try so a failure there does not undo the browser
            ' that was just created.
            m_wndXRef = m_oXRefCOM.WindowObject()
            If Not (m_wndXRef Is Nothing) Then
                Try
                    m_wndXRef.SetTabPicture(Globals.CommandbarGlobals.GetResourceBitmap(Globals.EResImage.eciFindTypeRefs, m_dteMain))
                Catch ex As Exception
                    Utils.ExceptionMessage("Exception while setting the 'Find References' tab image.", ex)
                End Try
            End If

        Catch ex As Exception
            Utils.ExceptionMessage("Exception while creating the 'Find References' objects.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Has no Nothing check, so it requires the browser to exist.
    ''' </summary>
    Public Sub UpdateVisuals()
        m_oXRefCOM.UpdateVisuals()
    End Sub

    ''' <summary>
    ''' Only hides and closes the window; m_wndXRef keeps its reference, so IsVisible and AutoHides
    ''' still read from it.
    ''' </summary>
    Public Sub CloseWindows()
        If Not (m_wndXRef Is Nothing) Then
            m_wndXRef.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
            m_wndXRef.Visible = False
        End If
    End Sub

    Public Sub ResetHighlightSettings(ByVal bMarkersFindRefs As Boolean)
        If Not (m_oXRefCOM Is Nothing) Then Call m_oXRefCOM.ResetHighlightSettings(bMarkersFindRefs)
    End Sub

    Public Sub Clear()
        If Not (m_oXRefCOM Is Nothing) Then Call m_oXRefCOM.ExecuteCommand(EXRefCommands.Clear)
    End Sub

    Public Sub ResetCaptions()
        If Not (m_wndXRef Is Nothing) Then m_wndXRef.Caption = "Find References"
    End Sub

    ''' <summary>
    ''' The second check is needed because CreateWindow swallows errors and may leave the browser
    ''' Nothing.
    ''' </summary>
    Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
        If (m_oXRefCOM Is Nothing) Then Call Me.CreateWindow(EmptyGrid)

        If Not (m_oXRefCOM Is Nothing) Then Call m_oXRefCOM.ShowResults()
    End Sub

    ''' <summary>
    ''' Reads as False when there is no window; setting it before a window exists is ignored.
    ''' </summary>
    Public Property AutoHides() As Boolean
        Get
            If Not (m_wndXRef Is Nothing) Then
                Return m_wndXRef.AutoHides
            Else
                Return False
            End If
        End Get

        Set(ByVal Value As Boolean)
            If Not (m_wndXRef Is Nothing) Then m_wndXRef.AutoHides = Value
        End Set
    End Property

    Public Sub ClearMarkers(ByVal tdX As EnvDTE.TextDocument)
        If (tdX Is Nothing) Then Exit Sub

        If Not (m_oXRefCOM Is Nothing) Then Call m_oXRefCOM.ClearMarkers(tdX)
    End Sub

    Public Sub MarkAllInActiveTextDocument()
        If Not (m_oXRefCOM Is Nothing) Then Call m_oXRefCOM.MarkAllInActiveTextDocument()
    End Sub

    Public Sub MarkAllInTextDocument(ByVal tdX As EnvDTE.TextDocument)
        If (tdX Is Nothing) Then Exit Sub

        If Not (m_oXRefCOM Is Nothing) Then Call m_oXRefCOM.MarkAllInTextDocument(tdX)
    End Sub

    ''' <summary>
    ''' Amounts to ShowResults(False), with creation attempted first.
    ''' </summary>
    Public Sub ShowLastUsedPane()
        If (m_oXRefCOM Is Nothing) Then Call Me.CreateWindow(False)

        If Not (m_oXRefCOM Is Nothing) Then Call Me.ShowResults(False)
    End Sub

    ''' <summary>
    ''' Clearing the browser makes IsCreated False so the next show or browse builds a new one;
    ''' clearing m_evtSol detaches the solution-opened handler.
    ''' </summary>
    Public Sub Shutdown()

        If Not (m_oXRefCOM Is Nothing) Then
            Call m_oXRefCOM.Shutdown()
            m_oXRefCOM = Nothing
        End If
        Try
            m_evtSol = Nothing
        Catch
        End Try
    End Sub

    Public Sub BrowseRefs(Optional ByVal bUnattended As Boolean = False)
        ' Nothing happens when no project is open.
        If Not Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub

        If (m_oXRefCOM Is Nothing) Then Call Me.CreateWindow(False)

        If Not (m_oXRefCOM Is Nothing) Then
            'per REF!'s usage convention, attended means active document is a Designer
            Dim lDesigner As Boolean

            If Not bUnattended Then
                lDesigner = False
                Try
                    ' The designer test is a substring match on the type name of the active
                    ' window's object; any exception leaves it False, so the code-element search
                    ' is used.
                    lDesigner = InStr(TypeName(m_dteMain.ActiveDocument.ActiveWindow.Object), "Designer") > 0
                Catch
                    'for some reasons not yet understood, sometimes Active window is == to Nothing ... even if the doc is actually...theer
                End Try

                If Not lDesigner Then
                    Call m_oXRefCOM.BrowseRefs(CType(Nothing, EnvDTE.CodeElement), -1, "", -1, bUnattended)
                Else
                    ' Each name is an empty string when the designer host, root component or
                    ' selection cannot be read.
                    Dim sTargetComponent As String = GetComponentName()
                    Dim sTargetControl As String = GetControlName()

                    Call m_oXRefCOM.BrowseRefsDesigner(sTargetComponent, sTargetControl)
                End If
            Else
                'In UNATTENED publish with Nothing (undocumented ... it's intenden)
                Call m_oXRefCOM.BrowseRefs(CType(Nothing, EnvDTE.CodeElement), -1, "", -1, bUnattended)
            End If

            ' Recorded only when a browser exists.
            m_LastOp = m_oXRefCOM.LastSearchedScope
        End If
    End Sub

    Private Function GetComponentName() As String
        Dim oDesignerHost As System.ComponentModel.Design.IDesignerHost
        Dim oComponent As System.ComponentModel.IComponent

        ' Any failure, such as no active document or a window object that is not a designer host,
        ' leaves the result as the empty string set below.
        On Error Resume Next

        GetComponentName = ""

        oDesignerHost = CType(m_dteMain.ActiveDocument.ActiveWindow.Object, System.ComponentModel.Design.IDesignerHost)

        If (Not oDesignerHost Is Nothing) Then
            oComponent = oDesignerHost.RootComponent

            ' The root component's site name identifies the designed class.
            If (Not oComponent Is Nothing) Then GetComponentName = oComponent.Site.Name
        End If
    End Function

    Private Function GetControlName() As String
        Dim oDesignerHost As System.ComponentModel.Design.IDesignerHost
        Dim oComponent As System.ComponentModel.IComponent
        Dim cSelectionService As System.ComponentModel.Design.ISelectionService

        On Error Resume Next

        GetControlName = ""

        oDesignerHost = CType(m_dteMain.ActiveDocument.ActiveWindow.Object, System.ComponentModel.Design.IDesignerHost)

        If (Not oDesignerHost Is Nothing) Then
            ' Resetting before each assignment matters under Resume Next: if the cast or call
            ' fails, the variable stays Nothing and the following check skips it.
            cSelectionService = Nothing
            ' The service type is resolved from its assembly-qualified name, and the host is asked
            ' for it; a failed lookup leaves cSelectionService as Nothing.
            cSelectionService = CType(oDesignerHost.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System")), System.ComponentModel.Design.ISelectionService)

            If (Not cSelectionService Is Nothing) Then
                oComponent = Nothing
                oComponent = CType(cSelectionService.PrimarySelection, System.ComponentModel.IComponent)

                ' Only a selection that is an IComponent yields a name, namely its site name.
                If (Not oComponent Is Nothing) Then GetControlName = oComponent.Site.Name
            End If
        End If
    End Function

    ''' <summary>
    ''' When no class is given, Nothing is passed through to the browser.
    ''' </summary>
    Public Sub CheckClassForDead(Optional ByVal ACodeClass As EnvDTE.CodeClass = Nothing)
        If (m_oXRefCOM Is Nothing) Then Call Me.CreateWindow(False)

        If Not (m_oXRefCOM Is Nothing) Then Call m_oXRefCOM.CheckClassForDead(ACodeClass)
    End Sub

    ''' <summary>
    ''' True once CreateWindow has assigned the browser, False before that, after a failed creation
    ''' and after Shutdown.
    ''' </summary>
    Public Function IsCreated() As Boolean
        Return Not (m_oXRefCOM Is Nothing)
    End Function

    Public Function IsVisible() As Boolean
        If Not (m_wndXRef Is Nothing) Then
            Return m_wndXRef.Visible
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Updates which result-pane buttons are shown for the find-references context, then opens the
    ''' popup using the grid's hit-test code and state; errors are reported instead of reaching the
    ''' browser's event raiser.
    ''' </summary>
    Private Sub oXRefCOM_FindMenuPopupAsked(ByRef iHitTest As GridEX20.jgexHitTestConstants, ByRef Docked As Boolean, ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, ByRef HitExtraInfo As String) Handles m_oXRefCOM.FindMenuPopupAsked
        Try
            Call ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "FindReferences")
            Call ResultPanes.ShowPopup(m_dteMain, m_addinMain, CInt(iHitTest), Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo)
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets outside code replace the window used by CloseWindows, ResetCaptions, AutoHides and
    ''' IsVisible; CreateWindow also overwrites it.
    ''' </summary>
    Public Property Window() As EnvDTE.Window
        Get
            Return m_wndXRef
        End Get
        Set(ByVal value As EnvDTE.Window)
            m_wndXRef = value
        End Set
    End Property

    Private Sub m_evtSol_Opened() Handles m_evtSol.Opened
        'teoretically this should not be required (because CXRef.Init does the job)
        'but in rerality it happens that sometimes the handle to the project is Nothing in .Init and the automation fails

        If Not (m_oXRefCOM Is Nothing) Then
            ' Does nothing before the browser exists.
            Call m_oXRefCOM.LoadAllInComboHistory()
        End If
    End Sub

    Public Event SelectInCode(ByVal Line As Integer)

    ''' <summary>
    ''' Passes the browser's line number unchanged to this class's own subscribers.
    ''' </summary>
    Private Sub m_oXRefCOM_SelectInCode(ByVal Line As Integer) Handles m_oXRefCOM.SelectInCode
        RaiseEvent SelectInCode(Line)
    End Sub
End Class
