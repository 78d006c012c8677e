' Fills ListView1 with one row per listed module file, giving its name, file version and size,
' read from the folder in the AppPath setting or else from this assembly's own folder. The pane
' also raises ShowHint with help text. Mouse moves over the list or the pane background set a
' pending hint. A 500 ms timer, restarted whenever that pending text changes, then raises it, so
' quick passes across areas do not flood the host with hints. Me_Load must run SetHintVariables
' before any list event uses the list's hint text.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices

Partial Friend Class ctlPane_About_FV


#Region "API"

    Private Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Int32) As Int32

#End Region

#Region "Variables declarations"

    ''' <summary>
    ''' Refilled on each successful GetVersion call and read only inside it, so it holds whichever
    ''' file was read last.
    ''' </summary>
    Private oFileVersion As FileVersionInfo
#End Region


    ''' <summary>
    ''' Carries the text the host should show as help; raised directly on list focus and through the
    ''' delay timer otherwise.
    ''' </summary>
    Event ShowHint(ByVal HintMsg As String)


    ''' <summary>
    ''' Load all DLL files and collect version informations
    ''' </summary>
    ''' <remarks></remarks>
    Sub LoadFileList()
        Dim SysDir As String = ""
        Dim FilesDir As String = ""

        ' Clearing first keeps repeated calls from adding a second set of rows.
        ListView1.Items.Clear()

        SysDir = SystemDir()
        If Not SysDir.EndsWith("\") Then SysDir += "\"

        ' An empty value from the setting means no stored path, so the folder holding this
        ' assembly is used instead.
        FilesDir = GlobalTypes.g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")
        If FilesDir.Length = 0 Then
            FilesDir = Me.GetType.Assembly.Location
            ' Cuts off the file name at the last backslash, e.g. "...\Bin\Options.dll" becomes
            ' "...\Bin"; the trailing slash is then added back below.
            FilesDir = FilesDir.Substring(0, FilesDir.LastIndexOf("\"))
        End If
        If Not FilesDir.EndsWith("\") Then FilesDir += "\"

        ' Enlist all DLL Modules
        GetVersion("SyvoRix.CodeSMART10.AdvCodeBuilders.dll", FilesDir)
        ' Each call adds one row, so the call order here is the row order shown in the list.
        GetVersion("SyvoRix.CodeSMART10.CodeAnalyzer.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.CodeBuilders.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.Connector.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.DesignerAnalyzer.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.ErrorHandling.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.ExtFind.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.FindRefs.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.Globals.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.MarkerServer.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.Options.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.SpChecker.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.Standards.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.SuppForCom.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.Utility.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.Various.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.VtenGoodies.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.WebUpdate.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.XmlAnalyzer.dll", FilesDir)
        GetVersion("SyvoRix.CodeSMART10.XmlComments.dll", FilesDir)

        ' Enlist all VS10X Modules
        GetVersion("SyvoRix.VS10X.CodeMap.dll", FilesDir)
        GetVersion("SyvoRix.VS10X.Common.dll", FilesDir)
        GetVersion("SyvoRix.VS10X.CodeMarker.dll", FilesDir)
        GetVersion("SyvoRix.VS10X.CS10Support.dll", FilesDir)
        GetVersion("SyvoRix.VS10X.EditorViewEnhancer.dll", FilesDir)
        GetVersion("SyvoRix.VS10X.InsertDebugNames.dll", FilesDir)
        GetVersion("SyvoRix.VS10X.MethodBlockMarker.dll", FilesDir)
        GetVersion("SyvoRix.VS10X.ScrollMap.dll", FilesDir)
        GetVersion("SyvoRix.VS10X.SelectionPopup.dll", FilesDir)
        GetVersion("SyvoRix.VS10X.SuperCopyPaste.dll", FilesDir)

        ' Enlist all DLL 2010 (.Net 2) Modules
        GetVersion("AxCsBookmarksNet.dll", FilesDir)
        GetVersion("SybeTor.dll", FilesDir)
        GetVersion("AxCsCodeAnalyzerNet.dll", FilesDir)
        GetVersion("AxCsCodeBuildersNet.dll", FilesDir)
        GetVersion("AxCsCommentsNet.dll", FilesDir)
        GetVersion("AxCsControlsTreeNet.dll", FilesDir)
        GetVersion("AxCsDesignerANet.dll", FilesDir)
        GetVersion("AxCsDialogsNet.dll", FilesDir)
        GetVersion("AxCsDToolsNet.dll", FilesDir)
        GetVersion("AxCsEHNet.dll", FilesDir)
        GetVersion("JaldaNex.dll", FilesDir)
        GetVersion("SolveRen.dll", FilesDir)
        GetVersion("AxCsFormatterNet.dll", FilesDir)
        GetVersion("AxCsLayoutsNet.dll", FilesDir)
        GetVersion("AxCsManagersNet.dll", FilesDir)
        GetVersion("AxCsNamingStandardsNet.dll", FilesDir)
        GetVersion("AxCsOutliningNet.dll", FilesDir)
        GetVersion("AxCsPreviewXmlNet.dll", FilesDir)
        GetVersion("RentaTix.dll", FilesDir)
        GetVersion("SyleTor.dll", FilesDir)
        GetVersion("AxCsStatsNet.dll", FilesDir)
        GetVersion("AxCsSupportNet.dll", FilesDir)
        GetVersion("AxCsSyntaxSupportNet.dll", FilesDir)
        GetVersion("AxCsTinyToolsNet.dll", FilesDir)
        GetVersion("AxCsWindowLayoutsNet.dll", FilesDir)
        GetVersion("GalbeVex.dll", FilesDir)
        GetVersion("CyraDex.dll", FilesDir)
        GetVersion("AxCsXmlCommentsNet.dll", FilesDir)

        ' Makes the third column take up whatever width the first two leave, less 22 pixels.
        ListView1.Columns(2).Width = ListView1.Width - ListView1.Columns(0).Width - ListView1.Columns(1).Width - 22
    End Sub

    Private Sub GetVersion(ByVal FileName As String, ByVal FilePath As String)
        Dim sVersion As String = ""
        Dim sFullName As String = ""
        Dim oListItem As ListViewItem
        Dim aSubs(2) As String
        Dim lFileInfoLen As Long
        Dim oFI As FileInfo

        ' Callers may pass a folder with or without a trailing backslash; both end up as folder
        ' plus file name.
        If Not FilePath.EndsWith("\") Then FilePath += "\"
        sFullName = FilePath & FileName

        oFI = New FileInfo(sFullName)

        ' The first column always holds the plain name; a missing file gets only "File not found"
        ' in the second column, and its third stays empty.
        aSubs(0) = FileName
        If oFI.Exists Then

            Try
                oFileVersion = FileVersionInfo.GetVersionInfo(sFullName)
                With oFileVersion
                    ' Joins the four numeric version parts, e.g. 10, 0, 1234 and 5 give
                    ' "10.0.1234.5".
                    sVersion = CStr(.FileMajorPart) & "." & CStr(.FileMinorPart) & "." & CStr(.FileBuildPart) & "." & CStr(.FilePrivatePart)
                End With
            Catch
                ' A file whose version info cannot be read is still listed, with "Undetermined"
                ' instead of a version.
                sVersion = ""
            End Try

            If sVersion.Trim.Length > 0 Then
                aSubs(1) = sVersion
            Else
                aSubs(1) = "Undetermined"
            End If

            lFileInfoLen = oFI.Length
            If lFileInfoLen > 0 Then
                ' Only sizes above zero are formatted, which matches FormatSize returning an empty
                ' string for zero.
                aSubs(2) = FormatSize(lFileInfoLen)
            Else
                aSubs(2) = "Undetermined"
            End If
        Else
            aSubs(1) = "File not found"
        End If

        ' Image index 0 gives every row the same icon whatever its state.
        oListItem = New ListViewItem(aSubs, 0)
        ListView1.Items.Add(oListItem)

        oFI = Nothing
    End Sub

    Public Function SystemDir() As String

        Dim sRet As String = ""
        Dim lRet As Int32 = 0

        sRet = Space(512)
        ' The API returns the copied length without the terminating null, or the buffer size it
        ' needs if 512 chars are too few, so a value above 511 means retry with that size.
        lRet = GetSystemDirectory(sRet, 512)
        If lRet > 511 Then
            sRet = Space(lRet)
            lRet = GetSystemDirectory(sRet, lRet)
        End If

        ' Keeps only the characters the API reported, dropping the padding spaces.
        Return sRet.Substring(0, lRet)
    End Function

    Private Function FormatSize(ByVal dSize As Long) As String
        Dim sText As String

        ' With grouping on, 512 gives "512 bytes" and 2048 gives "2 KB" (2048 / 1024 rounded to no
        ' decimals); zero or negative sizes give an empty string.
        If dSize > 0 And dSize < 1024 Then
            sText = FormatNumber(dSize, 0, TriState.UseDefault, TriState.UseDefault, TriState.True) & " bytes"
        ElseIf dSize >= 1024 Then
            sText = FormatNumber(dSize / 1024, 0, TriState.UseDefault, TriState.UseDefault, TriState.True) & " KB"
        Else
            sText = ""
        End If

        Return sText
    End Function

    Private Sub ListView1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Enter
        ' Resume Next covers an empty list, where selecting item 0 would throw, so the hint is
        ' still raised.
        On Error Resume Next
        If ListView1.SelectedItems.Count = 0 Then
            ListView1.Items.Item(0).Selected = True
            ListView1.Items.Item(0).Focused = True
        End If
        ' Focus shows the hint at once, skipping the timer delay used for mouse moves.
        RaiseEvent ShowHint(sHintListView1)
    End Sub


    ''' <summary>
    ''' Created on first use in SetDelayedHint and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ''' <summary>
    ''' The hint the timer will raise; it starts as Nothing, so the first request, even an empty
    ''' one, counts as a change.
    ''' </summary>
    Private sDelayedHint As String

    Private sHintListView1 As String

    Private Sub SetHintVariables()

        ' Must be set before ListView1's Enter or MouseMove handlers run, or they pass an unset
        ' hint.
        sHintListView1 = "This list contains information about all the " _
            & "files used in the current version of CodeSMART."

    End Sub

    Private Sub ListView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintListView1)
    End Sub

    Private Sub ClearDescription(ByVal X As Int32, ByVal Y As Int32)
        ' An empty hint makes the timer raise the default prompt instead of a setting's text.
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Int32, ByVal Y As Int32, Optional ByVal sHint As String = "")

        ' Or does not short-circuit, so ShowDescription always runs and records the position even
        ' when the hint text differs.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then


            ' Whatever the position did, the timer only restarts when the text changes, so moving
            ' within one area keeps the first countdown running.
            If String.Equals(sHint, sDelayedHint) Then Exit Sub
            sDelayedHint = sHint


            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                'very short delay, a hint is cleared when moving to another settings item immediately
                oTmrDelayedHint.Interval = 500 'msec
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start resets the 500 ms countdown, so only the last hint requested within
            ' that time is raised.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()

        End If

    End Sub

    ''' <summary>
    ''' The pane is the timer's SynchronizingObject, so Elapsed and the ShowHint handlers run on the
    ''' UI thread. Stop makes each Start fire only once.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        With oTmrDelayedHint
            .Stop()

            If sDelayedHint.Length > 0 Then

                RaiseEvent ShowHint(sDelayedHint)

            Else
                RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
            End If

        End With

    End Sub


    Private Function ShowDescription(Optional ByVal X As Int32 = -1, Optional ByVal Y As Int32 = -1) As Boolean
        Static iLastX As Int32
        Static iLastY As Int32

        ' The default (-1, -1) always counts as a new area and leaves the stored position
        ' untouched.
        If X = -1 And Y = -1 Then
            Return True ' if no X or Y passed, we always show DESC in requesting pane
        Else
            ' if a new area in pane is visited, we show DESC in requesting pane
            If iLastX = X And iLastY = Y Then
                Return False ' we don't show again if area not changed
            Else
                iLastX = X
                iLastY = Y
                Return True
            End If
        End If

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Leaving the list for the pane background starts a countdown to the default prompt.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' Because the pending hint starts as Nothing, this empty request starts the timer, and the
        ' default prompt appears 500 ms after load.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stopping before disposal keeps a pending Elapsed from raising ShowHint on a disposed
        ' pane.
        If Not oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
End Class
