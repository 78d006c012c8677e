Imports System.IO
Imports SyvoRix.CodeSMART2008_2K3.Connector
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 016 (SyvoRix.CodeSMART2008_2K3.Connector), the VS 2003 add-in, as Visual Studio runs it on the stand-in IDE:
''' OnConnection at startup and OnStartupComplete, then OnBeginShutdown and OnDisconnection.
''' </summary>
Public Class SyvoRixCodeSMART20082K3ConnectorTests
    Implements IDisposable

    ''' <summary>
    ''' Prefix of every command name passed to Exec, ending with the dot that separates it from the
    ''' command; without the dot it is the name the add-in is added under in Start.
    ''' </summary>
    Private Const S_PROGID As String = "AxtCs2008_2K3.Connect."

    Private m_oIde As StandInIde
    Private m_oConnect As Connect
    ''' <summary>
    ''' Shared, so it collects every form Shown closes across all calls in a test; Dispose disposes
    ''' and clears it.
    ''' </summary>
    Private Shared ReadOnly s_aAnswered As New List(Of Form)

    ''' <summary>The add-in's globals (module GlobalTypes).</summary>
    Private Shared Function GlobalField(ByVal sName As String) As Reflection.FieldInfo
        ' Finds the GlobalTypes type in the add-in's assembly, then its field by name. GetField
        ' with no binding flags finds only public fields; a missing type ends in a
        ' NullReferenceException here, a missing field at the caller's GetValue.
        Return GetType(Connect).Assembly.GetType("SyvoRix.CodeSMART2008_2K3.Connector.GlobalTypes").GetField(sName)
    End Function

    ''' <summary>Visual Studio starting with the add-in over a file of the given text.</summary>
    Private Function Start(ByVal sFileName As String, ByVal sText As String) As List(Of String)
        ComStandIns.ComStandIns.Register()
        ' The installer's AppPath: the add-in's folder.
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\Settings")
            oKey.SetValue("AppPath", Path.GetDirectoryName(GetType(Connect).Assembly.Location))
        End Using
        ' The automatic update check is off (the Web Update pane's setting): the start asks no server.
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\WebUpdate")
            oKey.SetValue("Enable", 0)
        End Using
        m_oIde = StandInIde.Open(Path.Combine(IdeFolder(sFileName, sText), sFileName))
        m_oConnect = New Connect()
        Dim oAddIn As EnvDTE.AddIn = m_oIde.AddAddIn("AxtCs2008_2K3.Connect", m_oConnect)
        Dim aCustom As Array = New Object() {}
        ' The two calls run in the order Visual Studio makes them at startup, inside Shown so a
        ' modal window raised during startup is recorded and closed instead of blocking; the list
        ' lets a test assert that startup showed nothing.
        Return Shown(Sub()
                         m_oConnect.OnConnection(m_oIde.Dte, Extensibility.ext_ConnectMode.ext_cm_Startup, oAddIn, aCustom)
                         m_oConnect.OnStartupComplete(aCustom)
                     End Sub)
    End Function

    ''' <summary>
    ''' Runs the action; each modal window that it shows is handed to Answer (if given) and closed. Gives the windows'
    ''' titles and, for a message box, its text.
    ''' </summary>
    Private Shared Function Shown(ByVal Action As Action, Optional ByVal Answer As Action(Of Form) = Nothing) As List(Of String)
        Dim aShown As New List(Of String)
        ' A Windows Forms timer: its Tick runs on the UI thread, so it fires while the action
        ' pumps messages, for instance inside a modal window's loop. Every 50 ms it handles the
        ' first visible modal form, if there is one.
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    Dim oForm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                    If oForm Is Nothing Then Return
                                    ' A form with a non-public instance field msgbox_text is taken
                                    ' as a message box, and its entry becomes "title: text"; any
                                    ' other form gives just its title.
                                    Dim oText = oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                    aShown.Add(oForm.Text & If(oText Is Nothing, "", ": " & CStr(oText.GetValue(oForm))))
                                    s_aAnswered.Add(oForm)
                                    ' Answer may close the form itself, as a button's PerformClick
                                    ' can; the form is closed here only if it is still visible,
                                    ' which ends its modal loop and lets the action go on.
                                    If Answer IsNot Nothing Then Answer(oForm)
                                    If oForm.Visible Then oForm.Close()
                                End Sub
        oTimer.Start()
        Try
            Action()
        Finally
            ' Disposed even when the action throws, so no later tick handles a window of another
            ' call.
            oTimer.Dispose()
        End Try
        Return aShown
    End Function

    ''' <summary>Runs the command as the IDE does; gives the modal windows that it shows (see Shown).</summary>
    Private Function Exec(ByVal sCommand As String, Optional ByVal Answer As Action(Of Form) = Nothing) As List(Of String)
        Dim bHandled As Boolean
        Dim aShown = Shown(Sub()
                               Dim oIn As Object = Nothing, oOut As Object = Nothing
                               ' bHandled comes back through the ByRef handled argument; the
                               ' assertion below makes any command the add-in does not handle fail
                               ' the test.
                               m_oConnect.Exec(S_PROGID & sCommand, EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault, oIn, oOut, bHandled)
                           End Sub, Answer)
        Assert.True(bHandled)
        Return aShown
    End Function

    Private Sub Shutdown()
        ' Does nothing once m_oConnect is Nothing, so a test that calls Shutdown itself is not
        ' shut down again by Dispose.
        If m_oConnect Is Nothing Then Return
        Dim aCustom As Array = New Object() {}
        ' OnBeginShutdown comes before OnDisconnection with ext_dm_HostShutdown, the order of a
        ' closing IDE.
        m_oConnect.OnBeginShutdown(aCustom)
        m_oConnect.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, aCustom)
        m_oConnect = Nothing
    End Sub

    ''' <summary>Shuts the add-in down, and disposes the windows answered (closed, not disposed): a finalizer of one that
    ''' owns a message box would lay it out at exit, after Mono's graphics library is gone.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Shutdown runs inside Shown, so a modal window at shutdown is closed rather than
        ' blocking.
        Shown(AddressOf Shutdown)
        s_aAnswered.ForEach(Sub(o) o.Dispose())
        s_aAnswered.Clear()
    End Sub

    Private Const S_VB As String = "Public Class Sample" & vbCrLf & _
        "    Public Sub Run()" & vbCrLf & _
        "        Dim a As Integer = 1" & vbCrLf & _
        "    End Sub" & vbCrLf & _
        "End Class" & vbCrLf

    <Fact>
    Public Sub StartupMakesTheSettingsDatabasesAndCommandsAndShutdownUnloads()
        Dim aShown = Start("Sample.vb", S_VB)
        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))

        ' The add-in's settings objects, read through GlobalField: HKCU under the product name,
        ' HKLM with the local machine root.
        Dim oHKCU = CType(GlobalField("g_oAppSettings_HKCU").GetValue(Nothing), SolvaRen.CAppSettings)
        Assert.Equal("CodeSMART 2009 for VS.NET", oHKCU.AppName)
        Assert.Equal(SolvaRen.ESettingsRoot.HKEY_LOCAL_MACHINE, CType(GlobalField("g_oAppSettings_HKLM").GetValue(Nothing), SolvaRen.CAppSettings).RootKey)
        Dim oDbServer = CType(GlobalField("g_oDbServer").GetValue(Nothing), SyvoRix.CodeSMART2008_2K3.Globals.DbServer)
        ' The database server made at startup opens.
        Assert.True(oDbServer.InsureDbOpened(False))
        Assert.Contains(S_PROGID & "CodeExplorer", m_oIde.CommandNames)
        ' g_oToolWindows is set at startup and back to Nothing after shutdown, as asserted below.
        Assert.NotNull(GlobalField("g_oToolWindows").GetValue(Nothing))

        Shutdown()

        Assert.Equal("SyvoRix CodeSMART 2009 for VS.NET was successfully unloaded.", m_oIde.Dte.StatusBar.Text)
        Assert.Null(GlobalField("g_oToolWindows").GetValue(Nothing))
    End Sub

    <Fact>
    Public Sub AGatedCommandThroughExecShowsTheEvaluationWarningAndLeavesTheDocument()
        Start("Sample.vb", S_VB)

        ' ImplementInterface is gated in the unregistered copy: one message box about the
        ' evaluation version, and the document's text unchanged.
        Dim aShown = Exec("ImplementInterface")

        Assert.True(aShown.Count = 1 AndAlso aShown(0).Contains("evaluation version"), String.Join(vbLf, aShown))
        Assert.Equal(S_VB, m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CloseAllCodeWindowsClosesTheCodeDocuments()
        Start("Sample.vb", S_VB)
        Assert.Contains(m_oIde.Dte.Windows.Cast(Of EnvDTE.Window)(), Function(w) w.Visible AndAlso w.Caption = "Sample.vb")

        Dim aShown = Exec("CloseAllCodeWindows")
        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))

        Assert.DoesNotContain(m_oIde.Dte.Windows.Cast(Of EnvDTE.Window)(), Function(w) w.Visible AndAlso w.Caption = "Sample.vb")
    End Sub

    <Fact>
    Public Sub InsertLineNumbersNumbersTheMethodsLines()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(3, 1)

        Dim aShown = Exec("InsertLineNumbers")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Contains("10:        Dim a As Integer = 1", m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub SwitchAssignmentValuesSwapsTheSelectedAssignment()
        Start("Sample.vb", S_VB.Replace("        Dim a As Integer = 1", "        Dim a, b As Integer" & vbCrLf & "        a = b"))
        m_oIde.Select(4, 1, 4, 14)

        Dim aShown = Exec("SwitchAssignmentValues")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Contains("        b = a" & vbCrLf, m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CommentBlockCommentsTheSelectionThroughTheEditor()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(3, 1)

        Dim aShown = Exec("CommentBlock")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        ' CommentBlock is carried out through the IDE's Edit.CommentSelection, the only command
        ' executed.
        Assert.Equal({"Edit.CommentSelection"}, m_oIde.ExecutedCommands)
    End Sub

    <Fact>
    Public Sub FindLocallyListsTheWordAtTheCaretInThePane()
        ' The results go to the pane activated last (the "P2" setting): a fresh install's, the first.
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\ExtendedFindReplace")
            oKey.DeleteValue("P2", False)
        End Using
        Start("Sample.vb", S_VB.Replace("    End Sub", "        a = 2" & vbCrLf & "    End Sub"))
        m_oIde.MoveTo(4, 9)

        Dim aShown = Exec("FindLocally")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Find & Replace 1")).Object, Control)
        Dim aRows = CType(oPane.Controls.Find("lvwResults", True).Single(), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray()
        Assert.Equal({"3", "4"}, aRows)
    End Sub

    <Fact>
    Public Sub TabOrderDesignerSetsTheOrderChosenInItsList()
        Dim oHost = StartOnForm()
        Dim grpX = CType(oHost.Container.Components("grpName"), GroupBox)
        Dim btnX = CType(oHost.Container.Components("btnOK"), Button)

        Dim aListed As String() = Nothing
        Exec("TabOrderDesigner",
            Sub(f)
                Dim lstOrder = CType(f.Controls.Find("lstOrder", True)(0), ListBox)
                aListed = lstOrder.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
                ' Listed by tab index, btnOK is at index 1; after Up, Apply numbers btnOK, txtName
                ' and grpName 0, 1 and 2.
                lstOrder.SelectedIndex = 1
                CType(f.Controls.Find("btnUp", True)(0), Button).PerformClick()
                CType(f.Controls.Find("btnApply", True)(0), Button).PerformClick()
            End Sub)

        ' The form's controls as its designer file makes them, by tab index; btnOK moved up before txtName.
        Assert.Equal({"txtName (N/A)", "btnOK (OK)", "grpName (Customer)"}, aListed)
        Assert.Equal({0, 2}, {btnX.TabIndex, grpX.TabIndex})
        ' The design surface goes now: its finalizer fails under Mono.
        CType(oHost.GetService(GetType(ComponentModel.Design.DesignSurface)), ComponentModel.Design.DesignSurface).Dispose()
    End Sub

    <Fact>
    Public Sub TabOrderDesignerCalledTwiceMoreWhileItsListIsOpenOpensNoSecondList()
        Dim oHost = StartOnForm()

        Dim aNested As List(Of String) = Nothing
        ' A second list, if one opens, is the last modal form; it is closed first.
        Dim CloseLast As Action(Of Form) = Sub(g) Application.OpenForms.Cast(Of Form)().Last(Function(x) x.Modal AndAlso x.Visible).Close()
        ' Inside the first list's answer, two more TabOrderDesigner commands run, each through its
        ' own Shown; a second list would be the last visible modal form, closed by CloseLast and
        ' recorded in aNested, so an empty aNested means none opened.
        Exec("TabOrderDesigner", Sub(f) aNested = Exec("TabOrderDesigner", CloseLast).Concat(Exec("TabOrderDesigner", CloseLast)).ToList())

        Assert.True(aNested.Count = 0, String.Join(vbLf, aNested))
        CType(oHost.GetService(GetType(ComponentModel.Design.DesignSurface)), ComponentModel.Design.DesignSurface).Dispose()
    End Sub

    <Fact>
    Public Sub McpBuffersPasteTheTextCopiedIntoABuffer()
        Start("Sample.vb", S_VB)
        m_oIde.Select(3, 13, 3, 29)

        Exec("CopyBuffer3")
        m_oIde.MoveTo(2, 1)
        Dim aShown = Exec("PasteBuffer3")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(S_VB.Replace("    Public Sub", "a As Integer = 1    Public Sub"), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CodeFlowShowsTheFlowOfTheMethodAtTheCaret()
        Start("Flow.vb", "Public Class Flow" & vbCrLf & "    Public Sub Run(ByVal n As Integer)" & vbCrLf & "        If n > 0 Then" & vbCrLf &
              "            Return" & vbCrLf & "        End If" & vbCrLf & "    End Sub" & vbCrLf & "End Class" & vbCrLf)
        m_oIde.MoveTo(3, 9)

        Dim aShown = Exec("ParseMethodInCodeFlowExplorer")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim oPane = CType(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = "Code Flow").Object, Control)
        Dim oRoot = CType(oPane.Controls.Find("tvwFlow", True).Single(), TreeView).Nodes.Cast(Of TreeNode)().Single()
        Assert.Equal({"Run", "3: If n > 0 Then", "4: Return"}, {oRoot.Text, oRoot.Nodes(0).Text, oRoot.Nodes(0).Nodes(0).Text})
    End Sub

    <Fact>
    Public Sub FindBookmarksListsTheBookmarkComments()
        Start("Sample.vb", S_VB.Replace("        Dim a", "        ' TODO: check a" & vbCrLf & "        Dim a"))

        Dim aShown = Exec("FindBookmarks")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Find Bookmarks")).Object, Control)
        Dim aRows = CType(oPane.Controls.Find("lvwResults", True).Single(), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) String.Join(":", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(c) c.Text))).ToArray()
        Assert.Equal({"3:TODO:check a"}, aRows)
    End Sub

    <Fact>
    Public Sub CodeLibraryExplorerShowsItsWindow()
        Start("Sample.vb", S_VB)

        Dim aShown = Exec("CodeLibraryExplorer")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        ' Single: the command made exactly one window with this caption, and it is visible.
        Assert.True(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption.StartsWith("Code Library Explorer")).Visible)
    End Sub

    <Fact>
    Public Sub CreateRegionFromSelectionPutsTheSelectedLinesInARegionNamedInItsWindow()
        Start("Sample.vb", S_VB)
        m_oIde.Select(3, 1, 3, 29)

        Dim aShown = Exec("CreateRegionFromSelection",
            Sub(f)
                CType(f.Controls.Find("txtName", True)(0), TextBox).Text = "Locals"
                CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
            End Sub)

        Assert.Equal({"Create Region From Selection"}, aShown)
        Assert.Equal(S_VB.Replace("        Dim a As Integer = 1" & vbCrLf, "        #Region ""Locals""" & vbCrLf & "        Dim a As Integer = 1" & vbCrLf & "        #End Region" & vbCrLf), m_oIde.ActiveText)
    End Sub

    ''' <summary>The Control Panel's OK reloads what the options feed, the auto save and backup restarted among them.</summary>
    <Fact>
    Public Sub ControlPanelOKReloadsTheOptionsWithoutAnError()
        Start("Sample.vb", S_VB)

        ' Only the FOptions form gets its cmdOK clicked; any other modal form is closed by Shown,
        ' and exactly one modal window is expected.
        Dim aShown = Exec("ControlPanel", Sub(f) If f.GetType().Name = "FOptions" Then CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick())

        Assert.True(aShown.Count = 1, String.Join(vbLf, aShown))
    End Sub

    <Fact>
    Public Sub TypingAnAutoTextAliasShowsItsBodyInTheTip()
        Start("Sample.vb", S_VB.Replace("        Dim a As Integer = 1", "        "))
        m_oIde.MoveTo(3, 9)

        Dim aShown = Shown(Sub() DraraRenStandIn.CKeyboardEvents.Type("msg", AddressOf m_oIde.Type))

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim oTip = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "AutoTextTip")
        Assert.True(oTip.Visible)
        Assert.StartsWith("MsgBox("""")", oTip.Controls("lblTip").Text)
    End Sub

    <Fact>
    Public Sub NamingStandardsManagerOpensItsWindow()
        Start("Sample.vb", S_VB)

        Assert.Equal({"Naming Standards Manager"}, Exec("NamingStandardsManager"))
    End Sub

    <Fact>
    Public Sub CollapseRegionsCollapsesEachRegionBelowItsRegionLine()
        ' Run is wrapped in a Members region; the collapsed text runs from the end of the #Region
        ' line through #End Region, and the text itself is unchanged.
        Dim sText = S_VB.Replace("    Public Sub Run()", "    #Region ""Members""" & vbCrLf & "    Public Sub Run()").Replace("    End Sub" & vbCrLf, "    End Sub" & vbCrLf & "    #End Region" & vbCrLf)
        Start("Sample.vb", sText)

        Dim aShown = Exec("CollapseRegions")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal({vbCrLf & "    Public Sub Run()" & vbCrLf & "        Dim a As Integer = 1" & vbCrLf & "    End Sub" & vbCrLf & "    #End Region"}, m_oIde.CollapsedText)
        Assert.Equal(sText, m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub ViewMcpBuffersShowsTheTextCopiedIntoABuffer()
        Start("Sample.vb", S_VB)
        m_oIde.Select(3, 13, 3, 29)
        Exec("CopyBuffer3")
        Dim asBuffers() As String = Nothing

        ' The list is read inside the answer, before Shown closes the window; index 3 holds buffer
        ' 3's entry.
        Dim aShown = Exec("ViewMultipleCopyAndPasteBuffers", Sub(f) asBuffers = CType(f.Controls("lstBuffers"), ListBox).Items.Cast(Of String)().ToArray())

        Assert.Equal({"Multiple Copy and Paste Buffers"}, aShown)
        Assert.Equal("Buffer 3: a As Integer = 1", asBuffers(3))
    End Sub

End Class
