Imports System.IO
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART10.Globals
Imports StandInIde = VisualStudioStandIn.StandInIde
Imports ComObject = VisualStudioStandIn.ComObject
Imports Xunit

''' <summary>
''' Part 059 (SyvoRix.CodeSMART10.Globals): command registration with its images, the code
''' databases made from their templates, the member estimate, and the comment and password helpers.
''' </summary>
Public Class SyvoRixCodeSMART10GlobalsTests

    ''' <summary>
    ''' ProgID of the add-in. AddCommand puts it, then a dot, before each short command name, as the
    ''' asserted name S_PROGID &amp; ".Options" shows.
    ''' </summary>
    Private Const S_PROGID As String = "AxtCS10.Connect"

    ''' <summary>
    ''' Opens a fresh IDE over a folder holding a single empty module, so each test registers
    ''' commands and controls into an IDE of its own.
    ''' </summary>
    Private Shared Function NewIde() As StandInIde
        Return StandInIde.Open(IdeFolder("A.vb", "Module A" & vbCrLf & "End Module" & vbCrLf))
    End Function

    <Fact>
    Public Sub AddCommandRegistersANewCommandWithItsImageAndShortcut()
        Dim ide As StandInIde = NewIde()
        Dim oAddin As EnvDTE.AddIn = ide.AddAddIn(S_PROGID, Nothing)

        ' Registers Options under the add-in. The full name is expected to be the ProgID, a dot
        ' and the short name, and the shortcut is expected to be bound in the Global scope.
        Dim cmd = CommandbarGlobals.AddCommand(ide.Dte, oAddin, "Options", "&Options...", "Options", EResImage.eciOptions, "Ctrl+Shift+O")

        Assert.Equal({S_PROGID & ".Options"}, ide.CommandNames)
        ' ComObject.Of unwraps the command returned through COM to the IDE's own Command object,
        ' so the test can see the Bitmap that AddCommand set from EResImage.eciOptions.
        Assert.IsType(Of Bitmap)(DirectCast(ComObject.Of(cmd), VisualStudioStandIn.Command).Bitmap)
        Assert.Equal({"Global::Ctrl+Shift+O"}, CType(cmd.Bindings, Object()))

        ' A command that exists already is returned as it is.
        Assert.Same(cmd, CommandbarGlobals.AddCommand(ide.Dte, oAddin, "Options", "&Other...", "Other", EResImage.eciOptions, "Ctrl+O"))
        ' The second call's caption and its Ctrl+O shortcut are not applied: the bindings stay as
        ' first set and no second command appears.
        Assert.Equal({"Global::Ctrl+Shift+O"}, CType(cmd.Bindings, Object()))
        Assert.Single(ide.CommandNames)
    End Sub

    <Fact>
    Public Sub AddButtonReplacesTheButtonOfTheSameCaptionAndShutdownRemovesIt()
        Dim ide As StandInIde = NewIde()
        Dim oAddin As EnvDTE.AddIn = ide.AddAddIn(S_PROGID, Nothing)
        ' Seeds the Tools bar with three buttons, the middle one already carrying the caption that
        ' AddButton will use.
        Dim oBar As CommandBar = CType(ide.Dte.CommandBars, CommandBars)("Tools")
        For Each sCaption As String In {"A", "&Options...", "B"}
            oBar.Controls.Add(MsoControlType.msoControlButton).Caption = sCaption
        Next

        ' With a button of the same caption present, AddButton is expected to drop it and add a
        ' new one at the end. The last argument, True, shows up as BeginGroup.
        Dim btn = CommandbarGlobals.AddButton(ide.Dte, oAddin, oBar, "Options", "&Options...", "Options tip", EResImage.eciOptions, True)

        ' The order A, B, &Options... shows that the old middle button was removed, not reused in
        ' its place.
        Assert.Equal({"A", "B", "&Options..."}, ide.Controls("Tools").Select(Function(c) c.Caption))
        Assert.Same(btn, oBar.Controls.Item(3))
        Assert.Equal("Options tip", btn.TooltipText)
        Assert.Equal(MsoButtonStyle.msoButtonIconAndCaption, btn.Style)
        Assert.True(btn.BeginGroup)
        ' Passing Nothing for the add-in gives back the full prefixed name.
        ' CommandNameFromControlDropsTheAddinPrefix covers the case with an add-in.
        Assert.Equal(S_PROGID & ".Options", CommandbarGlobals.GetCommandNameFromControl(ide.Dte, Nothing, btn))

        ' Only the button that AddButton created goes away. The two seeded buttons stay.
        CommandBarObjectsHolder.DeleteAllFromUI()
        Assert.Equal({"A", "B"}, ide.Controls("Tools").Select(Function(c) c.Caption))
    End Sub

    <Fact>
    Public Sub ClipboardTextIsGivenBackAfterStartup()
        ' Save, an overwrite, then Restore follows the startup sequence, which must hand the
        ' user's text back afterwards.
        Clipboard.SetDataObject("user text", False)
        Utils.SaveRestoreClipboard(Utils.SaveRestoreClipboardOperation.Save)
        Clipboard.SetDataObject("startup work", False)
        Utils.SaveRestoreClipboard(Utils.SaveRestoreClipboardOperation.Restore)
        Assert.Equal("user text", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub CommandNameFromControlDropsTheAddinPrefix()
        Dim ide As StandInIde = NewIde()
        Dim oAddin As EnvDTE.AddIn = ide.AddAddIn(S_PROGID, Nothing)
        Dim oOther As EnvDTE.AddIn = ide.AddAddIn("Other.Connect", Nothing)
        Dim oBar As CommandBar = CType(ide.Dte.CommandBars, CommandBars)("Tools")
        ' Two add-ins register the same short name, ResultPane_Refresh, so only the add-in
        ' argument tells their commands apart.
        Dim ctrl = CommandbarGlobals.AddButton(ide.Dte, oAddin, oBar, "ResultPane_Refresh", "Refresh", "", EResImage.eciOptions)
        Dim ctrlOther = CommandbarGlobals.AddButton(ide.Dte, oOther, oBar, "ResultPane_Refresh", "Other", "", EResImage.eciOptions)

        ' Given the owning add-in, the ProgID and the dot are stripped:
        ' S_PROGID.ResultPane_Refresh becomes ResultPane_Refresh.
        Assert.Equal("ResultPane_Refresh", CommandbarGlobals.GetCommandNameFromControl(ide.Dte, oAddin, ctrl))
        Assert.Equal(S_PROGID & ".ResultPane_Refresh", CommandbarGlobals.GetCommandNameFromControl(ide.Dte, Nothing, ctrl))
        ' Another add-in's command counts as none, as does a control without a command.
        Assert.Equal("", CommandbarGlobals.GetCommandNameFromControl(ide.Dte, oAddin, ctrlOther))
        ' A plain button added straight to the bar has no command behind it, so the result is the
        ' empty string.
        Assert.Equal("", CommandbarGlobals.GetCommandNameFromControl(ide.Dte, oAddin, oBar.Controls.Add(MsoControlType.msoControlButton)))
    End Sub

    <Fact>
    Public Sub ResultPaneMenuShowsTheCommandsOfItsPaneAndEnablesThemByState()
        Dim ide As StandInIde = NewIde()
        Dim oAddin As EnvDTE.AddIn = ide.AddAddIn(S_PROGID, Nothing)
        ' Gets the result pane menu by name as a popup bar, so that buttons can be added to it
        ' below.
        Dim oMenu As CommandBar = CommandbarGlobals.GetCommandbar(ide.Dte, "CodeSMART Result Pane Menu", EnvDTE.vsCommandBarType.vsCommandBarTypePopup, True)
        Dim aControls As New List(Of CommandBarButton)
        ' Six buttons: two pane-specific commands, then four result-pane commands whose Enabled
        ' state follows the flags passed to ShowPopup.
        For Each sName As String In {"FindAndReplace1", "FindAndReplace2", "ResultPane_Clear", "ResultPane_BrowseInCode", "ResultPane_OpenAll", "ResultPane_GroupByField"}
            aControls.Add(CommandbarGlobals.AddButton(ide.Dte, oAddin, oMenu, sName, sName, sName, EResImage.eciOptions))
        Next

        ' Shows the buttons of pane FindAndReplace1. FindAndReplace2 belongs to another pane and
        ' is expected to be hidden, while the ResultPane_ commands stay visible.
        ResultPanes.SetNewButtonsVisibility(ide.Dte, oAddin, "FindAndReplace1")
        ' The positional flags here must produce the Enabled pattern asserted below: Clear,
        ' BrowseInCode and OpenAll off, GroupByField on. Column1 becomes the group-by field tag.
        ResultPanes.ShowPopup(ide.Dte, oAddin, 0, True, False, 0, False, True, "Column1")

        ' Visibility by index: only index 1, FindAndReplace2, is hidden.
        Assert.Equal({True, False, True, True, True, True}, aControls.Select(Function(c) c.Visible))
        Assert.Equal({True, True, False, False, False, True}, aControls.Select(Function(c) c.Enabled))
        ' ShowPopup rewrites the caption of the group-by button, replacing the sName caption it
        ' was created with.
        Assert.Equal("&Group By This Field", aControls(5).Caption)
        Assert.Equal("Column1", ResultPanes.GroupByFieldTag)
        ' Exactly one display of the menu is expected from the single ShowPopup call.
        Assert.Equal(1, DirectCast(ComObject.Of(oMenu), VisualStudioStandIn.CommandBar).PopupsShown)
    End Sub

    <Fact>
    Public Sub PersonalDatabaseIsMadeFromItsTemplateAndOpensThroughDao()
        ' The templates ship beside the add-in (the Globals part copies them to its output).
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        ' A fresh GUID-named folder keeps this run from finding a Personal.mdb left behind by
        ' another run.
        Dim sDest As String = Path.Combine(Path.GetTempPath(), "cs10db_" & Guid.NewGuid().ToString("N"))

        ' An empty templates folder must give False rather than throw.
        Assert.False(Utils.CreateDatabaseFromDtd(False, "", sDest))
        ' With the real templates folder the same call succeeds and writes Personal.mdb into
        ' sDest.
        Assert.True(Utils.CreateDatabaseFromDtd(False, sTemplates, sDest))
        Assert.True(File.Exists(Path.Combine(sDest, "Personal.mdb")))

        ' Opening the file through DAO, as user admin with an empty password, proves that it is a
        ' usable database with the Languages table already filled.
        Dim ws As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim db As DAO.Database = ws.OpenDatabase(Path.Combine(sDest, "Personal.mdb"))
        ' A snapshot recordset is read-only, which is enough to check that LangID 1 is named
        ' Visual Basic.
        Dim rs As DAO.Recordset = DAOWrapper.OpenRecordset(db, "SELECT Name FROM Languages WHERE LangID = 1", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Assert.Equal("Visual Basic", CStr(rs.Fields("Name").Value))
        rs.Close()
        db.Close()
    End Sub

    <Fact>
    Public Sub AFormFirstShownWithinTheScreenLeavesTheOtherFormsUncentred()
        ' Register runs before CAppSettingsClass is created below.
        ComStandIns.ComStandIns.Register()
        ' A unique app name gives the test a registry branch of its own, which the Finally block
        ' deletes.
        Dim sAppName As String = "cs10restore_" & Guid.NewGuid().ToString("N")
        Dim oSettings As DraraRen.CAppSettings = New DraraRen.CAppSettingsClass()
        oSettings.RootKey = DraraRen.ESettingsRoot.eSettingsRoot_HKeyCurrentUser
        oSettings.MainBranch = "Software"
        oSettings.CompanyName = "SyvoRix"
        oSettings.AppName = sAppName
        Try
            ' No size or place is stored for it yet; it lies in the right half of the screen, inside it.
            Dim rScreen As Rectangle = SystemInformation.VirtualScreen
            ' The form is placed three fifths of the way across the virtual screen, 10 pixels
            ' below its top, and is one fifth as wide and high. On a 1920x1080 screen at 0,0 it
            ' spans x 1152 to 1536, wholly on screen.
            Using fNew As New Form With {.Name = "FNew", .StartPosition = FormStartPosition.Manual,
                                         .Bounds = New Rectangle(rScreen.Left + rScreen.Width * 3 \ 5, rScreen.Top + 10, rScreen.Width \ 5, rScreen.Height \ 5)}
                ' GetPosition runs on a form for which no size or place has been stored yet.
                Call New FormRestore(oSettings, Nothing).GetPosition(fNew)
            End Using

            ' AlwaysCenter must still be unset: a form that starts within the screen must not
            ' switch centring on for the other forms.
            Assert.Equal("unset", CStr(oSettings.GetSetting("Settings", "AlwaysCenter", "unset")))
        Finally
            ' False stops DeleteSubKeyTree from throwing when the branch was never written.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SyvoRix\" & sAppName, False)
        End Try
    End Sub

    <Fact>
    Public Sub EstimateCountsFunctionsAndPropertyAccessorsOfVisualBasicAndCSharpCode()
        ' Shapes.vb holds a function, an auto-property, a read-only property, a field and a nested
        ' class with a Sub. Circle.cs holds an auto-property, a field and a constructor.
        Dim ide As StandInIde = StandInIde.Open(IdeFolder(
            "Shapes.vb", "Public Class Shapes" & vbCrLf &
                         "    Public Function Area() As Integer" & vbCrLf & "        Return 0" & vbCrLf & "    End Function" & vbCrLf &
                         "    Public Property Name As String" & vbCrLf &
                         "    Public ReadOnly Property Size As Integer" & vbCrLf & "        Get" & vbCrLf & "            Return 1" & vbCrLf & "        End Get" & vbCrLf & "    End Property" & vbCrLf &
                         "    Private m_count As Integer" & vbCrLf &
                         "    Public Class Inner" & vbCrLf & "        Public Sub Draw()" & vbCrLf & "        End Sub" & vbCrLf & "    End Class" & vbCrLf &
                         "End Class" & vbCrLf,
            "Sub/Circle.cs", "namespace N { struct Circle { public int R { get; set; } int r; public Circle(int r) { this.r = r; } } }"))
        Dim oItems As EnvDTE.ProjectItems = ide.Dte.Solution.Item(1).ProjectItems

        ' Expected 5: Area, the two accessors of Name, the Get of Size, and Draw in the nested
        ' class. The field m_count adds nothing.
        Assert.Equal(5, New Estimate().EstimateMembers(oItems.Item("Shapes.vb")))
        ' Expected 3: the get and set of R plus the constructor, with the field r adding nothing.
        ' Sub is a folder, so the file is reached through the folder's ProjectItems.
        Assert.Equal(3, New Estimate().EstimateMembers(oItems.Item("Sub").ProjectItems.Item("Circle.cs")))
        ' An item without a code model (a folder) counts zero.
        Assert.Equal(0, New Estimate().EstimateMembers(oItems.Item("Sub")))
    End Sub

    <Fact>
    Public Sub CommentsArePrefixedLineByLine()
        ' True selects the ''' prefix and False the /// prefix. Each text line is indented four
        ' spaces inside its tag, and the text's trailing newline yields no empty line.
        Assert.Equal("''' <summary>" & vbNewLine & "'''     A" & vbNewLine & "'''     B" & vbNewLine & "''' </summary>" & vbNewLine,
                     Utils.GetXmlComment("A" & vbNewLine & "B" & vbNewLine, "", True))
        ' An empty summary text means no summary block is written, only the remarks block.
        Assert.Equal("/// <remarks>" & vbNewLine & "///     R" & vbNewLine & "/// </remarks>" & vbNewLine,
                     Utils.GetXmlComment("", "R", False))
        ' Both texts empty give the empty string, not empty tags.
        Assert.Equal("", Utils.GetXmlComment("", "", True))
        ' False gives the // prefix on each line. Every output line ends in vbNewLine, even though
        ' the input's last line does not.
        Assert.Equal("// a" & vbNewLine & "// b" & vbNewLine, Utils.GetStdComment("a" & vbNewLine & "b", False))
    End Sub

    <Fact>
    Public Sub ProxyPasswordRoundTrips()
        ' The same two eight-character strings must be passed again to DecryptData to get the text
        ' back.
        Dim sStored As String = Utils.EncryptData("secret", "12345678", "abcdefgh")
        Assert.NotEqual("secret", sStored)
        Assert.Equal("secret", Utils.DecryptData(sStored, "12345678", "abcdefgh"))
        ' Input that is not valid Base64 decrypts to the empty string instead of throwing.
        Assert.Equal("", Utils.DecryptData("not base64!", "12345678", "abcdefgh"))
    End Sub

    <Fact>
    Public Sub NoCompletionListIsVisibleWhereNoIdeWindowExists()
        ' The auto-text and preview jobs act only while IntelliSense's completion list is hidden.
        Assert.False(Utils.IsIntelliTypeVisible())
    End Sub

End Class
