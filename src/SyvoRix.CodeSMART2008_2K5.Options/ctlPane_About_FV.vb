' Lists the add-in's component files with their version and size in a list view, and shows delayed
' hints while the mouse moves. LoadFileList finds the application folder and calls GetVersion once
' per file name; each call adds one row. Mouse moves over the list or the pane go to
' SetDelayedHint, which remembers the hint and restarts a 500 ms timer. When the timer elapses,
' the pane raises ShowHint with that hint, or with a default text if the hint is empty. Load must
' run SetHintVariables before the list's hint text is non-empty.
Imports SyvoRix.CodeSMART2008_2K5.Globals

Imports System
Imports System.Drawing
Imports System.IO.File
Imports System.IO
Imports System.Collections.Generic
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Diagnostics

Friend Class ctlPane_About_FV

    ''' <summary>
    ''' Shared scratch field that GetVersion overwrites for every file it reads, so after a load it
    ''' holds the last successfully read file's info.
    ''' </summary>
    Dim oFileVersion As FileVersionInfo

    Public Sub LoadFileList()

        Dim sSystemDir As String
        Dim sAppPath As String = ""

        ' *** Init
        sAppPath = ""
        ListView1.Items.Clear()

        ' *** Get safe system directory
        sSystemDir = SystemDir()
        If Not sSystemDir.EndsWith("\") Then sSystemDir &= "\"

        ' *** Get app directory
        sAppPath = g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")
        ' With no stored setting, the folder of the assembly holding this pane is used; cutting at
        ' the last backslash drops the file name, e.g. "C:\A\x.dll" becomes "C:\A", and the next
        ' line restores the trailing backslash.
        If sAppPath.Length = 0 Then
            sAppPath = Me.GetType().Assembly.Location
            sAppPath = sAppPath.Substring(0, sAppPath.LastIndexOf("\"))
        End If
        If Not sAppPath.EndsWith("\") Then sAppPath &= "\"

        ' *** Fill Filelist array and start passing to list

        ' *** All dll files
        GetVersion("SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.CodeAnalyzer.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.CodeBuilders.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.Connector.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.CvaServer.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.ErrorHandling.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.ExtFind.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.FindRefs.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.Globals.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.MarkerServer.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.Options.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.SmartComplete.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.SolExplorer.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.SpChecker.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.Standards.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.SuppForCom.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.Utility.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.Various.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.VsPackage.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.WebUpdate.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.XmlAnalyzer.dll", sAppPath)
        GetVersion("SyvoRix.CodeSMART2008_2K5.XmlComments.dll", sAppPath)

        ' The call order is the row order in the list, and every call adds a row even for a
        ' missing file.
        GetVersion("AxCsBookmarksNet.dll", sAppPath)
        GetVersion("AxCsAppServerNet.dll", sAppPath)
        GetVersion("SybeTor.dll", sAppPath)
        GetVersion("AxCsCodeAnalyzerNet.dll", sAppPath)
        GetVersion("AxCsCodeBuildersNet.dll", sAppPath)
        GetVersion("AxCsCommentsNet.dll", sAppPath)
        GetVersion("AxCsControlsTreeNet.dll", sAppPath)
        GetVersion("AxCsCppEventsNet.dll", sAppPath)
        GetVersion("AxCsDesignerANet.dll", sAppPath)
        GetVersion("AxCsDiagLiteNet.dll", sAppPath)
        GetVersion("AxCsDialogsNet.dll", sAppPath)
        GetVersion("AxCsDToolsNet.dll", sAppPath)
        GetVersion("AxCsEHNet.dll", sAppPath)
        GetVersion("JaldaNex.dll", sAppPath)
        GetVersion("SolveRen.dll", sAppPath)
        GetVersion("AxCsFormatterNet.dll", sAppPath)
        GetVersion("AxCsLayoutsNet.dll", sAppPath)
        GetVersion("AxCsManagersNet.dll", sAppPath)
        GetVersion("AxCsNamingStandardsNet.dll", sAppPath)
        GetVersion("AxCsOutliningNet.dll", sAppPath)
        GetVersion("AxCsPreviewXmlNet.dll", sAppPath)
        GetVersion("RentaTix.dll", sAppPath)
        GetVersion("AxCsSolExplorerNet.dll", sAppPath)
        GetVersion("SyleTor.dll", sAppPath)
        GetVersion("AxCsStatsNet.dll", sAppPath)
        GetVersion("AxCsSupportNet.dll", sAppPath)
        GetVersion("AxCsSyntaxSupportNet.dll", sAppPath)
        GetVersion("AxCsTextSuggestNet.dll", sAppPath)
        GetVersion("AxCsTinyToolsNet.dll", sAppPath)
        GetVersion("AxCsWindowLayoutsNet.dll", sAppPath)
        GetVersion("GalbeVex.dll", sAppPath)
        GetVersion("CyraDex.dll", sAppPath)
        GetVersion("AxCsXmlCommentsNet.dll", sAppPath)

        ' *** Column size
        ListView1.Columns.Item(2).Width = ListView1.Width - ListView1.Columns.Item(0).Width - ListView1.Columns.Item(1).Width - 22

    End Sub

    ''' <summary>
    ''' Builds a three-column row (name, version, size) from the file at FilePath &amp; FileName and
    ''' appends it to ListView1 with image index 0; for a missing file the size cell is left unset.
    ''' </summary>
    Private Sub GetVersion(ByVal FileName As String, ByVal FilePath As String)

        Dim oItm As ListViewItem
        Dim sDescr(2) As String
        Dim dLen As Long
        Dim tFile As IO.FileInfo
        Dim sVersion As String = ""
        Dim sFullName As String = ""

        ' Normalised here as well, so callers may pass a folder with or without the trailing
        ' backslash.
        If Not FilePath.EndsWith("\") Then FilePath &= "\"

        ' *** Set Full filename and check for existance
        sFullName = FilePath & FileName

        tFile = New IO.FileInfo(sFullName)

        ' *** If file exists
        sDescr(0) = FileName

        If tFile.Exists Then

            ' *** Get version from filename
            Try

                ' The four numeric parts joined with dots are never blank, so "Undetermined" for
                ' the version comes only from an exception caught below.
                oFileVersion = FileVersionInfo.GetVersionInfo(sFullName)

                With oFileVersion
                    sVersion = .FileMajorPart & "." & .FileMinorPart & "." & .FileBuildPart & "." & .FilePrivatePart
                End With

            Catch

                ' *** No version found
                sVersion = ""

            End Try

            ' *** If found version, remember it
            If sVersion.Trim.Length > 0 Then
                sDescr(1) = sVersion
            Else
                sDescr(1) = "Undetermined"
            End If

            ' *** Get filesize for user info
            dLen = tFile.Length

            ' *** If found size, remember it
            If dLen > 0 Then
                ' A zero-length file is reported as "Undetermined" rather than "0 bytes", since
                ' FormatSize returns an empty string for zero.
                sDescr(2) = FormatSize(dLen)
            Else
                sDescr(2) = "Undetermined"
            End If

        Else

            ' *** Missing file apparently
            sDescr(1) = "File not found"

        End If

        ' *** Add item to listview
        oItm = New ListViewItem(sDescr, 0)

        ListView1.Items.Add(oItm)

        ' *** Release
        tFile = Nothing

    End Sub

    ''' <summary>
    ''' Asks the ANSI API to fill a 512-character buffer. A return above 511 means the buffer was
    ''' too small and gives the needed size, so the call is repeated with that size. Substring then
    ''' cuts off the padding; a failed call returns 0 and yields an empty string.
    ''' </summary>
    Public Function SystemDir() As String

        Dim nLen As Integer
        Dim sPath As String = ""

        sPath = Space(512)

        nLen = GetSystemDirectory(sPath, 512)

        If nLen > 511 Then
            sPath = Space(nLen)
            nLen = GetSystemDirectory(sPath, nLen)
        End If

        SystemDir = sPath.Substring(0, nLen)

    End Function

    Private Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Sizes below 1024 are shown in bytes; larger ones are divided by 1024 and shown as whole KB,
    ''' e.g. 5000 gives 4.88, shown as "5 KB". FormatNumber with TriState.True adds digit grouping.
    ''' Zero or negative sizes give an empty string.
    ''' </summary>
    Private Function FormatSize(ByVal dSize As Long) As String

        ' *** Formats medium for readability

        If dSize > 0 And dSize < 1024 Then
            FormatSize = FormatNumber(dSize, 0, , , TriState.True) & " bytes"
        ElseIf dSize >= 1024 Then
            FormatSize = FormatNumber(dSize / 1024, 0, , , TriState.True) & " KB"
        Else
            FormatSize = ""
        End If

    End Function

    ''' <summary>
    ''' On Error Resume Next covers an empty list, where Item(0) throws; the hint is still raised in
    ''' that case.
    ''' </summary>
    Private Sub ListView1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Enter
        On Error Resume Next

        ' Selecting and focusing the first row on entry gives keyboard users a visible current
        ' item.
        If ListView1.SelectedItems.Count = 0 Then
            ListView1.Items.Item(0).Selected = True
            ListView1.Items.Item(0).Focused = True
        End If

        RaiseEvent ShowHint(sHintListView1)

    End Sub

#Region "TOOLTIPS"

#Region "DECLARATIONS"

#Region "CONTROL EVENTS"

    ''' <summary>
    ''' Created lazily on the first hint request; WithEvents wires its Elapsed handler below.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Stays Nothing until the first SetDelayedHint call, which forces that first call to start the
    ''' timer.
    ''' </summary>
    Private sDelayedHint As String

    ' *** Variables related to hint text
    Dim sHintListView1 As String

#End Region

#End Region

#Region "ROUTINES"

    Private Sub SetHintVariables()

        sHintListView1 = "This list contains information about all the " & _
            "files used in the current version of CodeSMART."

    End Sub

    ''' <summary>
    ''' Moving over the list requests the list's hint; SetDelayedHint ignores repeats with the same
    ''' text.
    ''' </summary>
    Private Sub ListView1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseMove

        SetDelayedHint(e.X, e.Y, sHintListView1)

    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y, "")

    End Sub

    ''' <summary>
    ''' Returns early when the pointer has not moved and the hint is unchanged. Otherwise the timer
    ''' restarts only when the hint text differs from the remembered one. Moving within the list
    ''' therefore keeps one countdown, while crossing onto the pane background switches to "" and
    ''' restarts it.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' *** Check if the hint was generated by a click or a movement
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        ' The Is Nothing test matters because VB treats "" and Nothing as equal, so the first call
        ' from Load with "" would otherwise not start the timer.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then

            ' *** Remember last used hint
            sDelayedHint = sHint

            ' *** Initialize timer object if not done already
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' *** Reset the timer
            oTmrDelayedHint.Stop()
            ' Stop followed by Start resets the countdown, so a hint appears only after 500 ms
            ' without a change of region.
            oTmrDelayedHint.Start()

        End If

    End Sub

    ''' <summary>
    ''' The pane is the timer's SynchronizingObject, so Elapsed and the ShowHint handlers run on the
    ''' UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' The timer would keep firing every interval, so it is stopped at once and each hint
        ' change yields exactly one ShowHint.
        On Error Resume Next

        ' *** Stop the timer so that it won't enable again
        oTmrDelayedHint.Stop()

        ' An empty remembered hint (pane background or initial load) maps to the default
        ' instruction text.
        If sDelayedHint.Length > 0 Then

            RaiseEvent ShowHint(sDelayedHint)

        Else

            ' *** Set default hint for starters
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")

        End If

    End Sub

    ''' <summary>
    ''' Passing -1 for both coordinates marks a call not caused by the mouse and always returns
    ''' True. Otherwise it returns False when the point equals the last one stored in the static
    ''' locals, which start at 0,0, and records the new point.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        Static x_MouseLeft As Integer
        Static y_MouseTop As Integer

        If X = -1 And Y = -1 Then
            Return True
        End If

        If x_MouseLeft = X And y_MouseTop = Y Then
            Return False
        End If

        x_MouseLeft = X
        y_MouseTop = Y

        Return True

    End Function

#End Region

    ''' <summary>
    ''' Moving over the pane's own surface clears the description by requesting an empty hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ' *** Clear pane current descriptions
        ClearDescription(e.X, e.Y)

    End Sub

    ''' <summary>
    ''' Sets the hint texts first, then requests an empty hint, so the default text is raised about
    ''' 500 ms after load.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' *** Set hint variables
        SetHintVariables()

        ' *** Clear pane current descriptions
        ClearDescription(-1, -1)

    End Sub

    ''' <summary>
    ''' Raised with the text a host should display; hints raised from the timer arrive on the UI
    ''' thread.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

#End Region

    ''' <summary>
    ''' Stops and disposes the timer so Elapsed cannot fire against a disposed pane.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Not oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
End Class
