/*
 * Static helpers for a Visual Studio extension that connect the DTE automation model with the WPF
 * text-view and snapshot APIs, find projects and project items by walking the solution tree,
 * reformat text blocks and show messages. The helpers keep no state between calls; the one
 * exception is the caller-owned cache dictionary passed into TryGetObjectFromTextView. Most
 * helpers catch exceptions and return null, false, default or an empty string, logging through
 * Xout, so callers must check results rather than expect throws. GetLegalProjects feeds
 * ProjectItemByFilePath, and the IVsTextView overload of TryGetObjectFromTextView goes through
 * GetWpfTextView before the cached lookup. IsTTOkay records a first-seen date in a named stream
 * attached to a settings file and compares it with today.
 */
namespace SyvoRix.VS10X.Common {
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Windows;
    using System.Windows.Threading;

    using EnvDTE;
    using EnvDTE80;
    using Microsoft.VisualStudio;
    using Microsoft.VisualStudio.Editor;
    using Microsoft.VisualStudio.Text;
    using Microsoft.VisualStudio.Text.Editor;
    using Microsoft.VisualStudio.Text.Tagging;
    using Microsoft.VisualStudio.Utilities;

    using TextManager_Interop = Microsoft.VisualStudio.TextManager.Interop;

    public static class Support {
        #region  consts


        /// <summary>
        /// Win32 access rights, share modes and creation dispositions passed to CreateFile in
        /// IsTTOkay; CREATE_ALWAYS creates or overwrites the target, and OPEN_EXISTING fails when
        /// it is absent.
        /// </summary>
        private const uint GENERIC_WRITE = 0x40000000;
        private const uint GENERIC_READ = 0x80000000;
        private const uint FILE_SHARE_READ = 0x00000001;
        private const uint FILE_SHARE_WRITE = 0x00000002;
        private const uint CREATE_ALWAYS = 2;
        private const uint OPEN_EXISTING = 3;

        #endregion

        #region Imports

        /// <summary>
        /// Kernel32 file imports are used only by IsTTOkay; passing IntPtr.Zero as the second
        /// GetFileSize argument returns just the low 32 bits of the size.
        /// </summary>
        [DllImport("kernel32", SetLastError = true)]
        private static extern uint GetFileSize(IntPtr handle, IntPtr size);

        [DllImport("kernel32", SetLastError = true)]
        private static extern uint ReadFile(
            IntPtr handle,
            byte[] buffer,
            uint byteToRead,
            ref uint bytesRead,
            IntPtr lpOverlapped);

        [DllImport("kernel32", SetLastError = true)]
        private static extern IntPtr CreateFile(
            string filename,
            uint desiredAccess,
            uint shareMode,
            IntPtr attributes,
            uint creationDisposition,
            uint flagsAndAttributes,
            IntPtr templateFile);

        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern bool WriteFile(
            IntPtr hFile,
            byte[] lpBuffer,
            uint nNumberOfBytesToWrite,
            ref uint lpNumberOfBytesWritten,
            IntPtr lpOverlapped);

        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern bool CloseHandle(IntPtr hFile); // handle to object to close 

        #endregion

        #region public static methods

        /// <summary>
        /// Shows a modal WPF message box for the given kind; a kind without a case falls through
        /// the switch and shows nothing.
        /// </summary>
        public static void DisplayMessage(MessageKind messageKind, string caption) {
            switch (messageKind) {
                case MessageKind.UndoIsOpen:
                    MessageBox.Show(
                        "Could not perform operation because an undo context is currently open.\n\nPlease try again.",
                        caption,
                        MessageBoxButton.OK,
                        MessageBoxImage.Hand);
                    break;
            }
        }

        /// <summary>
        /// Moves the selection in the element's document to its start point, or its end point when
        /// goToEnd is set, and centers that point. Returns false when the element is null, its
        /// document can't be obtained as a TextDocument, there is no selection, or moving throws.
        /// </summary>
        public static bool NavigateTo(CodeElement ce, IWpfTextView textView, bool goToEnd) {
            if (ce == null) {
                return false;
            }

            // Focus is requested before any other check, so it happens even when a later step
            // returns false.
            if (!textView.HasAggregateFocus) {
                textView.VisualElement.Focus();
            }

            TextDocument document = null;
            try {
                // Any exception while reaching the element's document is swallowed and treated as
                // having no document.
                document = ce.ProjectItem.Document.Object("TextDocument") as TextDocument;
            }
            catch {
            }

            if (document == null) {
                return false;
            }

            TextSelection textSelection = document.Selection;
            if (textSelection == null) {
                return false;
            }

            try {
                // Passing false as the extend argument collapses the selection onto the point,
                // leaving a caret rather than a range.
                textSelection.MoveToPoint(goToEnd ? ce.EndPoint : ce.StartPoint, false);
                textSelection.AnchorPoint.TryToShow(vsPaneShowHow.vsPaneShowCentered, Type.Missing);
            }
            catch (Exception ex) {
                Xout.LogExc("Exception in MoveToPoint/sp/ep or TryToShow", ex);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Stopping and then starting restarts the countdown from the full interval, so repeated
        /// calls keep postponing the Tick; a null timer is ignored.
        /// </summary>
        public static void RestartTimer(DispatcherTimer timer) {
            if (timer == null) {
                return;
            }

            if (timer.IsEnabled) {
                timer.Stop();
            }

            timer.Start();
        }

        /// <summary>
        /// returns the overlap of nsscInput (translated to snapshot if needed)
        ///         and spansToOverlap
        /// </summary>
        public static NormalizedSnapshotSpanCollection GetOverlappedNssc(
            ref NormalizedSnapshotSpanCollection nsscInput,
            ITextSnapshot snapshot,
            NormalizedSnapshotSpanCollection spansToOverlap,
            SpanTrackingMode spanTrackingMode) {
            // Returns null when anything throws. An empty input makes the index access below
            // throw, so that case also ends in the catch with null.
            NormalizedSnapshotSpanCollection overlappingNssc = null;
            try {
                // Only the first span's snapshot is checked. When translation happens, the
                // caller's variable is replaced through ref, so a later call with the same
                // variable skips translating again.
                if (nsscInput[0].Snapshot != snapshot) {
                    nsscInput = new NormalizedSnapshotSpanCollection(
                        nsscInput.Select(span => span.TranslateTo(snapshot, spanTrackingMode)));
                }

                // Overlap keeps only the ranges covered by both collections; for example, [10,20)
                // and [15,30) give [15,20).
                overlappingNssc = NormalizedSnapshotSpanCollection.Overlap(nsscInput, spansToOverlap);
            }
            catch (Exception exception) {
                Xout.LogExc(exception);
            }

            return overlappingNssc;
        }

        public static T TryGetObjectFromTextView<T>(
            TextManager_Interop.IVsTextView vstextView,
            Dictionary<IWpfTextView, T> cache,
            string name) {
            // Finds the WPF view behind the legacy view and delegates to the cached overload; when
            // no WPF view is found it returns default(T) and leaves the cache untouched.
            IWpfTextView textView = SyvoRix.VS10X.Common.Support.GetWpfTextView(vstextView);
            if (textView == null) {
                Xout.LogInf("TryGetObjectFromTextView, textView is null");
                return default(T);
            }

            return SyvoRix.VS10X.Common.Support.TryGetObjectFromTextView(textView, cache, name);
        }

        public static T TryGetObjectFromTextView<T>(
            IWpfTextView textView,
            Dictionary<IWpfTextView, T> cache,
            string name) {
            T ret;
            // The caller-owned cache is checked first. On a miss, the value is read from the
            // view's property bag under name, and a missing property or type mismatch throws
            // inside GetProperty and is swallowed. A null result is not cached, so it is looked up
            // again on the next call.
            if (!cache.TryGetValue(textView, out ret)) {
                try {
                    ret = textView.Properties.GetProperty<T>(name);
                }
                catch {
                }

                if (ret != null) {
                    // Add cannot meet a duplicate key here because this branch runs only after
                    // TryGetValue missed for this view.
                    cache.Add(textView, ret);
                } else {
                    Xout.LogInf("TryGetObjectFromTextView - ret is null");
                }
            }

            return ret;
        }

        /// <summary>
        /// Asks the view's IVsUserData for the object stored under the IWpfTextViewHost GUID and
        /// returns that host's TextView; each failure path logs and returns null.
        /// </summary>
        public static IWpfTextView GetWpfTextView(TextManager_Interop.IVsTextView vstextView) {
            if (vstextView == null) {
                return null;
            }

            try {
                TextManager_Interop.IVsUserData vsuserData = vstextView as TextManager_Interop.IVsUserData;
                if (vsuserData != null) {
                    object objholder;
                    IWpfTextViewHost wpfTextViewHost;
                    Guid guid = DefGuidList.guidIWpfTextViewHost;
                    vsuserData.GetData(ref guid, out objholder);
                    if (objholder != null) {
                        try {
                            // A failed cast becomes null instead of throwing, so an unexpected
                            // object type ends in the logged null path.
                            wpfTextViewHost = (IWpfTextViewHost)objholder;
                        }
                        catch {
                            wpfTextViewHost = null;
                        }

                        if (wpfTextViewHost != null) {
                            return wpfTextViewHost.TextView;
                        } else {
                            Xout.LogInf("GetWpfTextView - wpfTextViewHost is null");
                        }
                    } else {
                        Xout.LogInf("GetWpfTextView - holder is null");
                    }
                } else {
                    Xout.LogInf("GetWpfTextView - vsuserData is null");
                }
            }
            catch (Exception exception) {
                Xout.LogExc(exception);
            }

            return null;
        }

        public static string GetFilePathForTextBuffer(ITextBuffer textBuffer) {
            if (textBuffer == null) {
                return string.Empty;
            }

            ITextDocument textDocument = null;
            try {
                // The file path comes from the ITextDocument in the buffer's property bag; a
                // buffer without one yields an empty string rather than null.
                textDocument = textBuffer.Properties.GetProperty<ITextDocument>(typeof(ITextDocument));
            }
            catch {
            }

            return textDocument == null ? string.Empty : textDocument.FilePath;
        }

        public static string GetFileNameForTextBuffer(ITextBuffer textBuffer) {
            if (textBuffer == null) {
                return string.Empty;
            }

            // Reduces the full path to its last segment, so dir\Foo.cs gives Foo.cs, and an empty
            // path stays empty.
            string filePath = SyvoRix.VS10X.Common.Support.GetFilePathForTextBuffer(textBuffer);
            if (filePath.Length == 0) {
                return string.Empty;
            }

            return Path.GetFileName(filePath);
        }

        public static string BlockTrim(string s) {
            // Only CRLF splits lines, so text joined by bare LF counts as a single line and is
            // just trimmed.
            string[] parts = s.Split(new[] {"\r\n"}, StringSplitOptions.None);
            if (parts.GetLength(0) <= 1) {
                return s.Trim();
            }

            // Each round removes one leading character from every line while all lines with
            // visible text still start with whitespace, which keeps relative indentation.
            bool again = true;
            while (again) {
                bool notFirstEmpty = false;
                // The scan looks only at lines with non-whitespace content and stops at the first
                // one that doesn't start with whitespace, so again ends true only if every such
                // line is indented.
                for (int i = 0; i < parts.GetLength(0); ++i) {
                    if (parts[i].Trim().Length > 0) {
                        notFirstEmpty = true;
                        again = parts[i].Length != parts[i].TrimStart().Length;
                        if (!again) {
                            break;
                        }
                    }
                }

                // When every line is blank, nothing is stripped and the lines are rejoined
                // unchanged.
                if (!notFirstEmpty) {
                    break;
                }

                if (again) {
                    // Every non-empty line loses one character, whitespace-only lines included.
                    // For example, "  a" and "    b" become " a" and "   b", then "a" and "  b",
                    // and the third round stops.
                    for (int i = 0; i < parts.GetLength(0); ++i) {
                        if (parts[i].Length > 0) {
                            parts[i] = parts[i].Substring(1);
                        }
                    }
                }
            }

            // Lines are rejoined with CRLF and no separator after the last one, so a trailing CRLF
            // in the input survives as a final empty part.
            var sb = new System.Text.StringBuilder();
            for (int i = 0; i < parts.GetLength(0); ++i) {
                sb.Append(parts[i]);
                if (i < parts.GetLength(0) - 1) {
                    sb.Append("\r\n");
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Flattens the solution into a list of projects, descending through solution folders so
        /// nested projects are included, while the folder entries themselves are not added.
        /// </summary>
        public static List<Project> GetLegalProjects(DTE2 dte2) {
            var list = new List<Project>();
            foreach (Project project in dte2.Solution.Projects) {
                _GetLegalProjects_AnalyzeProject(project, list);
            }

            return list;
        }

        /// <summary>
        /// Works in mutual recursion with _GetLegalProjects_WalkSolutionFolder, so folders nested
        /// at any depth are unwrapped and their projects collected.
        /// </summary>
        private static void _GetLegalProjects_AnalyzeProject(Project project, List<Project> projects) {
            //if it's a solution folder, call _GetLegalProjects_WalkSolutionFolder
            if (project.Kind == "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}") {
                _GetLegalProjects_WalkSolutionFolder(project, projects);
            } else {
                try {
                    projects.Add(project);
                }
                catch {
                }
            }
        }

        private static void _GetLegalProjects_WalkSolutionFolder(
            Project solutionFolder,
            List<Project> projects) {
            foreach (ProjectItem projectItem in solutionFolder.ProjectItems) {
                // Items whose Object isn't a Project give null from the as-cast and are skipped.
                Project project = projectItem.Object as Project;
                if (project != null) {
                    _GetLegalProjects_AnalyzeProject(project, projects);
                }
            }
        }

        /// <summary>
        /// Returns the first project item, in solution order, with a file name equal to filepath
        /// ignoring case. Null or empty input returns null without touching the solution.
        /// </summary>
        public static ProjectItem ProjectItemByFilePath(string filepath, DTE2 dte2) {
            if (string.IsNullOrEmpty(filepath)) {
                return null;
            }

            foreach (Project project in SyvoRix.VS10X.Common.Support.GetLegalProjects(dte2)) {
                string projectFile = string.Empty;
                try {
                    projectFile = project.FullName;
                }
                catch {
                }

                // Projects whose full name ends in .shproj, compared in lower case, are not
                // searched; a project whose FullName throws is searched under an empty name.
                if (!projectFile.ToLower().EndsWith(".shproj")) {
                    var projectItem = _ProjectItemByFilePath(project.ProjectItems, filepath);
                    if (projectItem != null) {
                        return projectItem;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Depth-first search: an item whose Kind equals the given GUID has its file names compared
        /// first, then its children are searched before moving to the next sibling.
        /// </summary>
        private static ProjectItem _ProjectItemByFilePath(ProjectItems coll, string filepath) {
            if (coll == null) {
                return null;
            }

            foreach (var obj in coll) {
                var item = (ProjectItem)obj;
                string kind = string.Empty;
                try {
                    kind = item.Kind;
                }
                catch {
                }

                if (kind.Equals("{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}")) {
                    // Comparison uses the current culture and ignores case; a file-name lookup
                    // that throws leaves an empty string, which never matches the non-empty path
                    // the public entry guarantees.
                    for (short i = 0; i < item.FileCount; ++i) {
                        string curFilePath = string.Empty;
                        try {
                            curFilePath = item.get_FileNames(i);
                        }
                        catch {
                        }

                        if ((curFilePath != null) &&
                            curFilePath.Equals(filepath, StringComparison.CurrentCultureIgnoreCase)) {
                            return item;
                        }
                    }
                }

                if (item.ProjectItems != null) {
                    var projectItem = _ProjectItemByFilePath(item.ProjectItems, filepath);
                    if (projectItem != null) {
                        return projectItem;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Builds a span from the first character of the element's first line to the end of its
        /// last line, excluding the line break, covering the whole element with attributes in the
        /// view's current snapshot; any failure gives null.
        /// </summary>
        public static SnapshotSpan? GetCodeElementBodySpan(CodeElement2 ce, ITextView _textView) {
            SnapshotSpan? ret = null;
            if ((ce == null) || (_textView == null)) {
                return null;
            }

            TextPoint startPoint = null;
            TextPoint endPoint = null;
            try {
                startPoint = ce.GetStartPoint(vsCMPart.vsCMPartWholeWithAttributes);
                endPoint = ce.GetEndPoint(vsCMPart.vsCMPartWholeWithAttributes);
            }
            catch {
            }

            if ((startPoint != null) && (endPoint != null)) {
                ITextSnapshotLine textSnapshotLineStart = null;
                ITextSnapshotLine textSnapshotLineEnd = null;
                ITextSnapshot snapshot = _textView.TextBuffer.CurrentSnapshot;
                try {
                    textSnapshotLineStart = snapshot.GetLineFromLineNumber(startPoint.Line - 1);
                    textSnapshotLineEnd = snapshot.GetLineFromLineNumber(endPoint.Line - 1);
                }
                catch {
                }

                if ((textSnapshotLineStart != null) && (textSnapshotLineEnd != null)) {
                    int start = textSnapshotLineStart.Start.Position;
                    int end = textSnapshotLineEnd.End.Position;

                    try {
                        // The length is end minus start; a first line starting at position 100 and
                        // a last line ending at 160 give Span(100, 60).
                        ret = new SnapshotSpan(snapshot, new Span(start, end - start));
                    }
                    catch {
                    }
                } else {
                    Xout.LogInf("Support.GetCodeElementBodySpan - textSnapshotLineStart/End is null");
                }
            } else {
                Xout.LogInf("Support.GetCodeElementBodySpan - startPoint or endPoint is null");
            }

            return ret;
        }

        /// <summary>
        /// Returns true while fewer than 30 days have passed since a date first recorded for
        /// component, and stores today on the first call; returns false when the registry root
        /// lacks the Software prefix or the stored value can't be read.
        /// </summary>
        public static bool IsTTOkay(DTE2 dte2, string component) {
            string registryRoot = dte2.RegistryRoot;
            // The prefix check is case-sensitive, but the removal below uses only the prefix
            // length, so "Software\X" maps to the local application data folder plus
            // "\X\ComponentModelCache\...".
            if (!registryRoot.StartsWith("Software")) {
                return false;
            }

            //the path for the cachefile
            string pathcachefile = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                                   + registryRoot.Substring("software".Length) +
                                   @"\ComponentModelCache\Microsoft.VisualStudio.Default.cache";

            // vsVer defaults to "10" and becomes the text of dte2.Version before the first dot;
            // "12.0" gives "12", which selects the "12.0" folder.
            string vsVer = "10";
            try {
                int pos = dte2.Version.IndexOf(".", StringComparison.Ordinal);
                if (pos > -1) {
                    vsVer = dte2.Version.Substring(0, pos);
                }
            }
            catch {
            }

            //the path for the userfile; in order to make sure that every user can create it I use 
            //the ApplicationData-"Folder" for it
            string pathpdata = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) +
                               @"\Microsoft\VisualStudio\" + vsVer + @".0\toolbox.settings";

            //check if the userfile exist and if not create it.
            if (!File.Exists(pathpdata)) {
                // The copied file's own contents are never read below; only a stream attached to
                // it by the colon suffix is opened.
                File.Copy(pathcachefile, pathpdata);
            }

            if (!File.Exists(pathpdata)) {
                Xout.LogExc("Could not create pdata", null);
                return false;
            }

            //the path for the ADS-Variable
            string path = pathpdata + ":vs10x_" + component;

            try {
                //read the date stored in the ADS; if it does not exist yet,
                //create it with today's date
                IntPtr handle = CreateFile(path, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0,
                    IntPtr.Zero);
                // A handle of -1 is INVALID_HANDLE_VALUE, which OPEN_EXISTING returns when the
                // stream doesn't exist yet, so this branch runs on the first call for a component.
                var expr = new IntPtr(-1);
                if (handle == expr) {
                    //open the ADS to save the actual date to it.
                    handle = CreateFile(path, GENERIC_WRITE, FILE_SHARE_WRITE, IntPtr.Zero, CREATE_ALWAYS, 0,
                        IntPtr.Zero);

                    //save the saved date as long so you only need to compare the two long-values
                    DateTime today = DateTime.Today;
                    long todayAsLong = today.ToBinary();

                    //converts it from long to byte-array
                    char[] tmp = todayAsLong.ToString(CultureInfo.InvariantCulture).ToCharArray();
                    // The ToBinary value is written as invariant decimal digits, with a possible
                    // leading minus sign, one ASCII byte per char, and the other branch parses
                    // that same format back.
                    var arry = new Byte[tmp.GetLength(0)];

                    for (int i = 0; i < tmp.GetLength(0); ++i) {
                        arry[i] = (byte)tmp[i];
                    }

                    //writes the actual date into the variable
                    uint written = 0;
                    WriteFile(handle, arry, (uint)arry.Length, ref written, IntPtr.Zero);

                    //closes the variable
                    CloseHandle(handle);

                    //the first time is always okay
                    return true;
                } else {
                    //gets the size of the ADS-content
                    uint filesize = GetFileSize(handle, IntPtr.Zero);
                    // GetFileSize with no pointer for the high part returns the low 32 bits, which
                    // covers these short digit strings.
                    var buffer = new byte[(int)filesize];

                    //reads the content of the ADS and saves it to the variable 'buffer'
                    uint read = 0;
                    // The whole stream is read into a buffer of its reported size before the
                    // handle is closed.
                    ReadFile(handle, buffer, filesize, ref read, IntPtr.Zero);

                    //closes the variable
                    CloseHandle(handle);

                    //converts the content of 'buffer' to type long
                    var tmpArry = new char[buffer.GetLength(0)];
                    for (int i = 0; i < buffer.GetLength(0); ++i) {
                        tmpArry[i] = (char)buffer[i];
                    }

                    // Bytes are widened back to chars and parsed as the stored ToBinary value;
                    // content that doesn't parse throws into the catch, which returns false. A
                    // date 29 days back gives Days 29 and true, while 30 days gives false.
                    DateTime lastDate = DateTime.FromBinary(Convert.ToInt64(new string(tmpArry)));

                    //compares the saved and the actual date
                    TimeSpan diff = DateTime.Today - lastDate;

                    //okay while less than 30 days have passed
                    return diff.Days < 30;
                }
            }
            catch (Exception ex) {
                // Any exception in the stream handling, including a malformed stored value, is
                // logged and ends as false.
                Xout.LogExc(ex);
                return false;
            }
        }

        #endregion
    }
}
