Imports SyvoRix.CodeSMART10.Globals

Namespace Global.SyvoRix.CodeSMART10.XmlAnalyzer

    ''' <summary>
    ''' CodeSMART 10's Code Commenting Analyzer: wraps the XML analyzer COM object (TalraNo.CXmlAnalyzer)
    ''' and its tool window, which CsAddin creates and the commands reach. The 2K5 edition's copy is 029's.
    ''' </summary>
    Public Class XmlAnalyzer

        ''' <summary>
        ''' Command codes passed to the COM object's ExecuteCommand. GroupByThisField (100) and
        ''' RemoveGroup (200) are bases to which a field index is added, so the two ranges stay
        ''' apart only while the index is below 100.
        ''' </summary>
        Private Enum EXMLAnalyzerCommands
            BrowseInCode = 1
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

        ''' <summary>
        ''' The COM object's tool window. It stays Nothing until CreateWindow gets one or the Window
        ''' property sets it, and every member here that reads it checks for Nothing first.
        ''' </summary>
        Private m_wndXML As EnvDTE.Window = Nothing
        Private m_dteMain As EnvDTE80.DTE2
        Private m_addinMain As EnvDTE.AddIn
        ''' <summary>
        ''' The settings, workspace and both databases are used only as arguments to Init each time
        ''' CreateWindow builds a new COM object.
        ''' </summary>
        Private m_oAppSettings_HKCU As DraraRen.CAppSettings
        Private m_oAppSettings_HKLM As DraraRen.CAppSettings
        Private m_oWorkspace As DAO.Workspace
        Private m_oTeamDb As DAO.Database
        Private m_oPersDb As DAO.Database

        ''' <summary>
        ''' Declared WithEvents so the handlers at the end of the class receive its events. Nothing
        ''' means not created: IsCreated, ShowResults and Find test for it, and Shutdown or a failed
        ''' CreateWindow set it back.
        ''' </summary>
        Private WithEvents m_oXMLAnalyzerCOM As TalraNo.CXmlAnalyzer = Nothing

        ''' <summary>
        ''' Only stores references. The COM object is built later, by CreateWindow directly or
        ''' through ShowResults or Find.
        ''' </summary>
        Public Sub New(ByVal DteObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, _
                       ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, _
                       ByVal WorkspaceObject As DAO.Workspace, ByVal TeamDb As DAO.Database, ByVal PersDb As DAO.Database)
            m_dteMain = DteObject
            m_addinMain = AddinObject
            m_oAppSettings_HKCU = AppSettingsObject_HKCU
            m_oAppSettings_HKLM = AppSettingsObject_HKLM
            m_oWorkspace = WorkspaceObject
            m_oTeamDb = TeamDb
            m_oPersDb = PersDb
        End Sub

        ''' <summary>
        ''' Returns False, doing nothing, for any name not listed. Only "CodeCommentingAnalyzer" can
        ''' create the COM object (through Find). The ResultPane_ names call ExecuteCommand on the
        ''' object as it already exists.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            Select Case CmdName
                Case "CodeCommentingAnalyzer"
                    Find()
                Case "ResultPane_BrowseInCode"
                    m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.BrowseInCode)
                Case "ResultPane_Clear"
                    m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.Clear)
                Case "ResultPane_GroupBy"
                    m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.GroupBy)
                Case "ResultPane_GrouByBox"
                    m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.GroupByBox)
                Case "ResultPane_GroupByField"
                    ' The tag is a letter followed by a number. "C3" gives 100 + 3 = 103
                    ' (GroupByThisField for field 3). Any other first letter, such as "R3", gives
                    ' 200 + 3 = 203 (RemoveGroup). The letter test ignores case.
                    Dim sGrpTag As String = ResultPanes.GroupByFieldTag
                    Dim iCommand As Integer = If(sGrpTag.ToUpper.StartsWith("C"), EXMLAnalyzerCommands.GroupByThisField, EXMLAnalyzerCommands.RemoveGroup)
                    iCommand = iCommand + CType(sGrpTag.Substring(1), Integer)
                    m_oXMLAnalyzerCOM.ExecuteCommand(iCommand)
                Case "ResultPane_Hide"
                    m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.Hide)
                Case "ResultPane_LoadFile"
                    m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.LoadFile)
                Case "ResultPane_Print"
                    m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.PrintPreview)
                Case "ResultPane_Refresh"
                    m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.Refresh)
                Case "ResultPane_SaveFile"
                    m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.SaveFile)
                Case "ResultPane_ShowFields"
                    m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.ShowFileds)
                Case "ResultPane_SortBy"
                    m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.Sort)
                Case Else
                    Return False
            End Select
            Return True
        End Function

        ''' <summary>
        ''' Replaces only the stored window. The COM object and its own window are not changed.
        ''' </summary>
        Public Property Window() As EnvDTE.Window
            Get
                Return m_wndXML
            End Get
            Set(ByVal value As EnvDTE.Window)
                m_wndXML = value
            End Set
        End Property

        ''' <summary>
        ''' Builds a fresh COM object, initialises it with the stored references and EmptyGrid, then
        ''' takes its window. A failure while setting the tab image is reported and the object is
        ''' kept. Any earlier failure is reported and clears the object, so IsCreated is False and
        ''' the next ShowResults or Find tries again.
        ''' </summary>
        Public Sub CreateWindow(Optional ByVal EmptyGrid As Boolean = False)
            Try
                m_oXMLAnalyzerCOM = New TalraNo.CXmlAnalyzer
                m_oXMLAnalyzerCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oWorkspace, m_oTeamDb, m_oPersDb, EmptyGrid)
                m_wndXML = m_oXMLAnalyzerCOM.WindowObject()
                If m_wndXML IsNot Nothing Then
                    Try
                        m_wndXML.SetTabPicture(CommandbarGlobals.GetResourceBitmap(EResImage.eciCodeCommentingConformity, m_dteMain))
                    Catch ex As Exception
                        Utils.ExceptionMessage("Exception while setting the 'Code Commenting Analyzer' tab image.", ex)
                    End Try
                End If
            Catch ex As Exception
                m_oXMLAnalyzerCOM = Nothing
                Utils.ExceptionMessage("Exception while creating the 'Code Commenting Analyzer' objects.", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Forwards to the COM object, so it expects CreateWindow to have succeeded first. Clear
        ''' below has the same precondition.
        ''' </summary>
        Public Sub UpdateVisuals()
            m_oXMLAnalyzerCOM.UpdateVisuals()
        End Sub

        Public Sub Clear()
            m_oXMLAnalyzerCOM.ExecuteCommand(EXMLAnalyzerCommands.Clear)
        End Sub

        ''' <summary>
        ''' Closes and hides the window but keeps both references. The COM object is released only
        ''' by Shutdown.
        ''' </summary>
        Public Sub CloseWindows()
            If m_wndXML IsNot Nothing Then
                m_wndXML.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
                m_wndXML.Visible = False
            End If
        End Sub

        Public Sub ResetCaptions()
            If m_wndXML IsNot Nothing Then m_wndXML.Caption = "Code Commenting Analyzer - by CodeSMART"
        End Sub

        ''' <summary>
        ''' EmptyGrid matters only when this call creates the object. If creation fails, nothing is
        ''' shown.
        ''' </summary>
        Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
            If m_oXMLAnalyzerCOM Is Nothing Then CreateWindow(EmptyGrid)
            If m_oXMLAnalyzerCOM IsNot Nothing Then m_oXMLAnalyzerCOM.ShowResults()
        End Sub

        ''' <summary>
        ''' Reads False when there is no window, and a set is then ignored.
        ''' </summary>
        Public Property AutoHides() As Boolean
            Get
                If m_wndXML IsNot Nothing Then Return m_wndXML.AutoHides
                Return False
            End Get
            Set(ByVal value As Boolean)
                If m_wndXML IsNot Nothing Then m_wndXML.AutoHides = value
            End Set
        End Property

        ''' <summary>
        ''' Clears the object after its own Shutdown, so a second call does nothing and a later Find
        ''' or ShowResults builds a new one.
        ''' </summary>
        Public Sub Shutdown()
            If m_oXMLAnalyzerCOM IsNot Nothing Then
                m_oXMLAnalyzerCOM.Shutdown()
                m_oXMLAnalyzerCOM = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Does nothing unless Utils.IsProjectOpen reports an open project. The object is created
        ''' on demand with EmptyGrid False.
        ''' </summary>
        Public Sub Find()
            If Not Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub
            If m_oXMLAnalyzerCOM Is Nothing Then CreateWindow()
            If m_oXMLAnalyzerCOM IsNot Nothing Then m_oXMLAnalyzerCOM.Find()
        End Sub

        Public Function IsCreated() As Boolean
            Return m_oXMLAnalyzerCOM IsNot Nothing
        End Function

        Public Function IsVisible() As Boolean
            If m_wndXML IsNot Nothing Then Return m_wndXML.Visible
            Return False
        End Function

        Public Event SelectInCode(ByVal Line As Integer)

        ''' <summary>
        ''' Raised by the COM grid to request its context menu. The buttons for the
        ''' "CodeCommentingAnalyzer" group are set first, then the popup is shown with the hit-test
        ''' value as Integer. Errors are reported here rather than passed back to the COM object.
        ''' </summary>
        Private Sub m_oXMLAnalyzerCOM_FindMenuPopupAsked(ByRef iHitTest As GridEX20.jgexHitTestConstants, ByRef Docked As Boolean, ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, ByRef HitExtraInfo As String) Handles m_oXMLAnalyzerCOM.FindMenuPopupAsked
            Try
                ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "CodeCommentingAnalyzer")
                ResultPanes.ShowPopup(m_dteMain, m_addinMain, CInt(iHitTest), Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo)
            Catch ex As Exception
                Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Re-raises the COM object's line number unchanged to this class's listeners.
        ''' </summary>
        Private Sub m_oXMLAnalyzerCOM_SelectInCode(ByVal Line As Integer) Handles m_oXMLAnalyzerCOM.SelectInCode
            RaiseEvent SelectInCode(Line)
        End Sub
    End Class

End Namespace
