' Fills a list view with the name, version and size of a fixed set of library files found in one
' folder, and shows hint text through the ShowHint event. LoadFileList resolves the folder and
' then calls GetVersion once per file name, and each call adds one row. Mouse movement over the
' list or the pane goes through SetDelayedHint, which records the last position and hint and
' restarts a 500 ms timer. When the timer elapses, the pending hint is raised, or a default prompt
' if the hint is empty. SetHintVariables must run, as Load does, before the list hint has any
' text.
Imports System.IO

Friend Class ctlPane_About_FV
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Created lazily by the first SetDelayedHint call and disposed in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Shared across calls and overwritten by each GetVersion call.
    ''' </summary>
    Dim oFileVersion As FileVersionInfo
    ''' <summary>
    ''' Last hint requested. It stays Nothing until the first SetDelayedHint call; Load then sets it
    ''' to an empty string.
    ''' </summary>
    Dim sDelayedHint As String
    Dim sHintListView1 As String

#Region " Methods "
    ''' <summary>
    ''' ANSI call that returns the number of characters copied, or the buffer size needed when the
    ''' buffer is too small.
    ''' </summary>
    Private Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Int32) As Int32

    ''' <summary>
    ''' Clears the list before adding rows, so calling it again rebuilds the list instead of adding
    ''' duplicate rows.
    ''' </summary>
    Public Sub LoadFileList()
        Dim sFPath As String = ""
        Dim sDLLPath As String = ""

        ListView1.Items.Clear()

        sFPath = SystemDir()
        If Not sFPath.EndsWith("\") Then sFPath = sFPath & "\"

        ' A stored path setting takes precedence, and an empty value falls back to the folder of
        ' this assembly.
        sDLLPath = CStr(g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", ""))

        If sDLLPath.Length = 0 Then

            ' Location is the full file path, so cutting at the last backslash leaves the folder,
            ' e.g. "C:\A\B\x.dll" becomes "C:\A\B", and the next step adds the separator back.
            sDLLPath = Me.GetType().Assembly.Location
            sDLLPath = sDLLPath.Substring(0, sDLLPath.LastIndexOf("\"))

        End If

        If Not sDLLPath.EndsWith("\") Then sDLLPath = sDLLPath & "\"

        ' Rows appear in the order of these calls.
        GetVersion("SyvoRix.CodeSMART2008_2K3.AdvCodeBuilders.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.CodeAnalyzer.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.CodeBuilders.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.Connector.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.ErrorHandling.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.ExtFind.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.FindRefs.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.Globals.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.Options.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.SolExplorer.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.SpChecker.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.Standards.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.SuppForCom.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.Various.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.WebUpdate.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.XmlAnalyzer.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.XmlComments.dll", sDLLPath)
        GetVersion("SyvoRix.CodeSMART2008_2K3.XmlExtender.dll", sDLLPath)
        GetVersion("SyvoRix.Utility.dll", sDLLPath)
        GetVersion("LordeRiaAdvCodeBuildersNet.dll", sDLLPath)
        GetVersion("LordeRiaCodeAnalyzerNet.dll", sDLLPath)
        GetVersion("LordeRiaBookmarksNet.dll", sDLLPath)
        GetVersion("LordeRiaAppServerNet.dll", sDLLPath)
        GetVersion("SybeTor.dll", sDLLPath)
        GetVersion("LordeRiaCodeBuildersNet.dll", sDLLPath)
        GetVersion("LordeRiaCommentsNet.dll", sDLLPath)
        GetVersion("LordeRiaControlsTreeNet.dll", sDLLPath)
        GetVersion("LordeRiaCPPEventsNet.dll", sDLLPath)
        GetVersion("LordeRiaDesignerANet.dll", sDLLPath)
        GetVersion("LordeRiaDialogsNet.dll", sDLLPath)
        GetVersion("LordeRiaDiagLiteNet.dll", sDLLPath)
        GetVersion("LordeRiaDToolsNet.dll", sDLLPath)
        GetVersion("LordeRiaEHNet.dll", sDLLPath)
        GetVersion("JaldaNex.dll", sDLLPath)
        GetVersion("SolveRen.dll", sDLLPath)
        GetVersion("LordeRiaFormatterNet.dll", sDLLPath)
        GetVersion("LordeRiaLayoutsNet.dll", sDLLPath)
        GetVersion("LordeRiaManagersNet.dll", sDLLPath)
        GetVersion("LordeRiaNamingStandardsNet.dll", sDLLPath)
        GetVersion("LordeRiaOutliningNet.dll", sDLLPath)
        GetVersion("LordeRiaPreviewXmlNet.dll", sDLLPath)
        GetVersion("RentaTix.dll", sDLLPath)
        GetVersion("LordeRiaSolExplorerNet.dll", sDLLPath)
        GetVersion("SyleTor.dll", sDLLPath)
        GetVersion("LordeRiaStatsNet.dll", sDLLPath)
        GetVersion("LordeRiaSupportNet.dll", sDLLPath)
        GetVersion("LordeRiaSyntaxSupportNet.dll", sDLLPath)
        GetVersion("LordeRiaTextSuggestNet.dll", sDLLPath)
        GetVersion("LordeRiaTinyToolsNet.dll", sDLLPath)
        GetVersion("LordeRiaWindowLayoutsNet.dll", sDLLPath)
        GetVersion("GalbeVex.dll", sDLLPath)
        GetVersion("CyraDex.dll", sDLLPath)
        GetVersion("LordeRiaXMLCommentsNet.dll", sDLLPath)

        ' Stretches the third column over the width left by the first two columns, less 22 pixels.
        ListView1.Columns(2).Width = ListView1.Width - ListView1.Columns(0).Width - ListView1.Columns(1).Width - 22
    End Sub

    ''' <summary>
    ''' Adds exactly one row, holding the name, the version text and the size text, with image index
    ''' 1. For a missing file the size slot stays Nothing, so that cell is empty.
    ''' </summary>
    Private Sub GetVersion(ByVal FileName As String, ByVal FilePath As String)
        Dim oItem As ListViewItem

        Dim dSize As Long
        Dim sResult As String = ""
        Dim sFullPath As String = ""
        Dim oFInfo As FileInfo
        Dim sModule(2) As String

        ' LoadFileList already appends the separator; this repeat covers callers that pass a
        ' folder without one.
        If Not FilePath.EndsWith("\") Then FilePath = FilePath & "\"

        sFullPath = FilePath & FileName

        oFInfo = New FileInfo(sFullPath)
        sModule(0) = FileName

        If oFInfo.Exists Then

            Try
                oFileVersion = FileVersionInfo.GetVersionInfo(sFullPath)
                With oFileVersion
                    sResult = .FileMajorPart & "." & .FileMinorPart & "." & _
                        .FileBuildPart & "." & .FilePrivatePart
                End With

            Catch ex As Exception
                sResult = ""
            End Try


            If sResult.Trim.Length > 0 Then
                sModule(1) = sResult

            Else
                sModule(1) = "Undetermined"

            End If

            ' A zero-length file shows "Undetermined", because FormatSize formats only positive
            ' sizes.
            dSize = oFInfo.Length
            If dSize > 0 Then
                sModule(2) = FormatSize(dSize)
            Else
                sModule(2) = "Undetermined"
            End If

        Else
            sModule(1) = "File not found"
        End If

        oItem = New ListViewItem(sModule, 1)

        ListView1.Items.Add(oItem)

        oFInfo = Nothing


    End Sub

    ''' <summary>
    ''' Calls the API with a 512-space buffer. If the returned length exceeds 511, it calls again
    ''' with a buffer of the returned size. Cutting to the returned length drops the padding spaces.
    ''' </summary>
    Public Function SystemDir() As String
        Dim sPath As String = ""
        Dim lSize As Int32

        'Tell API how much space to set aside for our string.
        sPath = Space(512)

        'return results
        lSize = GetSystemDirectory(sPath, 512)

        'If size of System Directory is >512 then resize
        If lSize > 511 Then
            sPath = Space(lSize)
            lSize = GetSystemDirectory(sPath, lSize)
        End If

        'return results
        Return sPath.Substring(0, lSize)
    End Function

    ''' <summary>
    ''' Sizes under 1024 are shown in bytes, e.g. 500 gives "500 bytes". Larger sizes are divided by
    ''' 1024 and shown with no decimals, e.g. 10240 gives "10 KB".
    ''' </summary>
    Private Function FormatSize(ByVal dSize As Long) As String

        If dSize > 0 And dSize < 1024 Then
            FormatSize = FormatNumber(dSize, 0, TriState.UseDefault, TriState.UseDefault, TriState.True) & " bytes"
        End If

        If dSize >= 1024 Then
            FormatSize = FormatNumber((dSize / 1024), 0, TriState.UseDefault, TriState.UseDefault, TriState.True) & " KB"
        End If
    End Function

    Private Sub ListView1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Enter
        ' If the list is empty, Items(0) throws, and this skips the selection so the hint is still
        ' raised.
        On Error Resume Next
        If ListView1.SelectedItems.Count = 0 Then
            ListView1.Items(0).Selected = True
            ListView1.Items(0).Focused = True
        End If

        ' Raised directly, so the hint appears at once without the timer delay.
        RaiseEvent ShowHint(sHintListView1)
    End Sub

    Private Sub SetHintVariables()
        sHintListView1 = "This list contains information about all the files used in the current version of CodeSMART."
    End Sub

    ''' <summary>
    ''' Moving over the list asks for the list hint, while moving over the bare pane asks for an
    ''' empty hint, which becomes the default prompt.
    ''' </summary>
    Private Sub ListView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintListView1)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' Stop followed by Start restarts the countdown, so the hint is raised 500 ms after the last
    ''' change.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' Drops calls whose position and hint equal the last ones seen, so a MouseMove without real
        ' movement neither changes the hint nor restarts the timer.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

        ' Drops a repeat of the same hint even at a new position, so moving within the list does
        ' not keep delaying the hint.
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then Exit Sub
        sDelayedHint = sHint

        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub

    ''' <summary>
    ''' The pane is the timer's SynchronizingObject, so Elapsed and the ShowHint handlers run on the
    ''' UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()

        ' An empty pending hint is replaced by a default prompt.
        If sDelayedHint.Length > 0 Then

            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Static lX and lY keep the last position between calls and start at 0. The pair (-1, -1)
    ''' always returns True and is not stored. Otherwise a position equal to the last one returns
    ''' False, e.g. (10, 5) twice in a row returns True and then False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, _
        Optional ByVal Y As Integer = -1) As Boolean

        Static lX As Integer
        Static lY As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True

        ElseIf lX = X And lY = Y Then
            ShowDescription = False

        Else
            lX = X
            lY = Y

            ShowDescription = True
        End If
    End Function
#End Region

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' With sDelayedHint still Nothing, this sets it to an empty string and starts the timer,
        ' so the default prompt appears 500 ms after load.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stops the timer before disposing it, so Elapsed cannot fire on a disposed pane.
        If Not oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
End Class
