// Stand-in for the 2K5 edition's support library (the COM classes CyvaTor.CSuppGlobalClass, CDTESupportClass,
// CUndoContextClass, CAppSettingsClass, CEnvStatusBarClass, COutputPaneClass, COpenDocumentsClass,
// CProjectItemClass and CParamParserClass), which can't be had; ComStandIns (stubs/ole32) creates them for
// `New CSuppGlobal` and the like. Only the members that the advanced code builders and the error handling
// (025) call do work: the code element at a point (CEFP, from the IDE's code model), whether a document can be
// changed and is in a language asked for, the undo context (over the IDE's UndoContext), the settings store (a
// registry branch, LastApiError its last error), the error report and the unregistered version's warning, the
// status bar, the output pane, the list of documents opened by a run and the code template parameters (a member's
// name for the 2K3 XML comments, 073), and the first code element below a point (for the XML comments, 079), the
// add-in's documents and application data folders (for the Options dialog, 057). A
// project-wide run leaves out the items that could not be had (which other ones its settings leave out is not
// known here). The help
// viewer isn't rebuilt: InitHtmlHelp has nothing to prepare, and htmlhelp (CHtmlHelp.cs) names the topic asked. The
// other members throw NotImplementedException.
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using CyvaTor;
using EnvDTE;
using Microsoft.Win32;

namespace SuppLibrary2K5StandIn
{
    [Guid("471A7076-B5E8-42E2-BCCA-1DB96D2979E8"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CSuppGlobal : CyvaTor.CSuppGlobal
    {
        // The element kinds that each depth adds to the ones above it; the innermost element found is the answer.
        private static readonly vsCMElement[] Namespaces = { vsCMElement.vsCMElementNamespace };
        private static readonly vsCMElement[] Classes = { vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule };
        private static readonly vsCMElement[] Types = { vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule, vsCMElement.vsCMElementStruct, vsCMElement.vsCMElementInterface, vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementDelegate };
        private static readonly vsCMElement[] Methods = { vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementProperty };
        private static readonly vsCMElement[] Fields = { vsCMElement.vsCMElementVariable, vsCMElement.vsCMElementEvent };

        public bool CanModifySingleDocument(ref Document docX, ref bool DisplayMessage)
        {
            if (docX != null && !docX.ReadOnly)
                return true;
            if (DisplayMessage)
                MessageBox.Show("The document is read-only and cannot be modified.", "CodeSMART");
            return false;
        }

        /// <summary>There is no source control to check the document out from: it can be changed unless it is read-only.</summary>
        public bool InsureDocumentIsModifiable(DTE DTEObject, Document docX)
        {
            bool displayMessage = true;
            return CanModifySingleDocument(ref docX, ref displayMessage);
        }

        /// <summary>The innermost code element at the point (the caret where none is given) down to the depth.</summary>
        public CodeElement CEFP(ref Document docX, ref TextPoint tpX, ref CEFP_MaxDepth MaxDepth)
        {
            TextPoint point = tpX ?? ((TextDocument)docX.Object("TextDocument")).Selection.ActivePoint;
            vsCMElement[] kinds = Namespaces
                .Concat(MaxDepth >= CEFP_MaxDepth.depthClasses ? Classes : new vsCMElement[0])
                .Concat(MaxDepth >= CEFP_MaxDepth.depthTypes ? Types : new vsCMElement[0])
                .Concat(MaxDepth >= CEFP_MaxDepth.depthMethods ? Methods : new vsCMElement[0])
                .Concat(MaxDepth >= CEFP_MaxDepth.depthFields ? Fields : new vsCMElement[0]).ToArray();
            CodeElement found = null;
            foreach (vsCMElement kind in kinds)
            {
                CodeElement element = point.get_CodeElement(kind);
                if (element != null && (found == null || element.StartPoint.AbsoluteCharOffset > found.StartPoint.AbsoluteCharOffset))
                    found = element;
            }
            return found;
        }

        public void InitHtmlHelp()
        {
        }

        /// <summary>Reports an error: on the error output, and in a message box unless bNoMsgBox.</summary>
        public void ProcessError(ref string sErrDesc, ref string sLocation, ref int iLine, ref bool bNoMsgBox)
        {
            string text = sErrDesc + (string.IsNullOrEmpty(sLocation) ? "" : Environment.NewLine + sLocation + (iLine > 0 ? ", line " + iLine : ""));
            Console.Error.WriteLine(text);
            if (!bNoMsgBox)
                MessageBox.Show(text, "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        public short CreatePath(string completeDirectory) => throw new NotImplementedException();
        public bool AreGraphicsVisible() => throw new NotImplementedException();
        public void DebugLog(ref string EventDescription) => throw new NotImplementedException();
        public string DoHL(ref string Text) => throw new NotImplementedException();
        public void DrawGrip(ref int ClientHwnd, ref int ClientHDC) => throw new NotImplementedException();
        public int EstimateProjectItems(ref ProjectItems piXs) => throw new NotImplementedException();
        public int EstimateSolutionItems(ref DTE DTEObject) => throw new NotImplementedException();
        public void FillScopeCombo(ref object ComboBoxObject, ref DTE DTEObject, ref bool AllOpenDocuments, ref bool FilterByActiveProjectLang, ref bool CurrentMember, ref bool CurrentClass) => throw new NotImplementedException();
        public ScopeCombo GetScopeFromCombo(ref object ComboBoxObject) => throw new NotImplementedException();
        public int get_hMainWnd() => throw new NotImplementedException();
        public void set_hMainWnd(ref int p0) => throw new NotImplementedException();
        public void InitSuppLibrary(ref CyvaTor.CAppSettings AppSettings_HKCU) => throw new NotImplementedException();
        public bool InsureFileIsModifiable(ref DTE DTEObject, ref string FileName) => throw new NotImplementedException();
        public bool IsGrayColor() => throw new NotImplementedException();
        public bool IsInClass(ref Document docX, ref VirtualPoint vpX) => throw new NotImplementedException();
        public bool IsInInterface(ref Document docX, ref VirtualPoint vpX) => throw new NotImplementedException();
        public bool IsInMethod(ref Document docX, ref VirtualPoint vpX) => throw new NotImplementedException();
        public bool IsInNamespace(ref Document docX, ref VirtualPoint vpX) => throw new NotImplementedException();
        public bool IsInType(ref Document docX, ref VirtualPoint vpX) => throw new NotImplementedException();
        public void SetWindowOntop(ref int hWindow) => throw new NotImplementedException();
        public void ShutdownHtmlHelp() => throw new NotImplementedException();
        /// <summary>
        /// The first code element (down to the depth) that starts on or below the point's line; else the innermost one
        /// that encloses the point, IsEnclosing_Out telling which.
        /// </summary>
        public CodeElement CEFP_FirstBelow(ref Document docX, ref bool IsEnclosing_Out, ref TextPoint tpX, ref CEFP_MaxDepth MaxDepth)
        {
            TextPoint point = tpX ?? ((TextDocument)docX.Object("TextDocument")).Selection.ActivePoint;
            CEFP_MaxDepth depth = MaxDepth;
            vsCMElement[] kinds = Namespaces.Concat(Classes).Concat(Types)
                .Concat(depth >= CEFP_MaxDepth.depthMethods ? Methods : new vsCMElement[0])
                .Concat(depth >= CEFP_MaxDepth.depthFields ? Fields : new vsCMElement[0]).ToArray();
            CodeElements elements = docX.ProjectItem.FileCodeModel.CodeElements;
            CodeElement holder = null;
            while (elements != null)
            {
                CodeElement inside = null;
                foreach (CodeElement element in elements)
                {
                    if (!kinds.Contains(element.Kind))
                        continue;
                    if (element.StartPoint.Line >= point.Line)
                    {
                        IsEnclosing_Out = false;
                        return element;
                    }
                    if (element.EndPoint.AbsoluteCharOffset >= point.AbsoluteCharOffset)
                    {
                        inside = element;
                        break;
                    }
                }
                holder = inside ?? holder;
                elements = inside?.Children;
            }
            IsEnclosing_Out = holder != null;
            return holder;
        }
        /// <summary>The item's name as the status bar shows it: its project and its name.</summary>
        public string GetStatusName(ref ProjectItem piX) => piX.ContainingProject?.Name + "\\" + piX.Name;
        public string GetGridVisibleColumns(ref object oGrid) => throw new NotImplementedException();
        public short GetStdAsciiCode(ref short HookedKeyCode) => throw new NotImplementedException();
        public void ShowWarningT(ref string DetailText, ref short T) => throw new NotImplementedException();
        /// <summary>The product isn't registered: the warning that the feature is not available.</summary>
        public void ShowWarning(ref string DetailText)
        {
            MessageBox.Show(("This feature is not available in the unregistered version. " + DetailText).Trim(), "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }
        public string get_FileVersion() => throw new NotImplementedException();
        public void set_FileVersion(ref string p0) => throw new NotImplementedException();
        public string get_VSVersion() => throw new NotImplementedException();
        public void set_VSVersion(ref string p0) => throw new NotImplementedException();
        public string get_VSEdition() => throw new NotImplementedException();
        public void set_VSEdition(ref string p0) => throw new NotImplementedException();
        /// <summary>The add-in's folders (with the trailing separator that callers join names to), as VS 2003's.</summary>
        public string AppDataFolder => System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CodeSMART") + System.IO.Path.DirectorySeparatorChar;
        public string MyCsDocsFolder => System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "CodeSMART") + System.IO.Path.DirectorySeparatorChar;
        public CyvaTor.CHtmlHelp htmlhelp { get; } = new CHtmlHelp();
        public AxVisualLogger.VisualLogger VLogger => throw new NotImplementedException();
        public string STANDARD_SCC_MESSAGE => throw new NotImplementedException();
    }

    [Guid("D3D3E985-F73B-4CE2-B0AB-46B05B253AFB"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CDTESupport : CyvaTor.CDTESupport
    {
        /// <summary>The code model language of the document when it is among the languages asked for, else "".</summary>
        public string DocumentLanguage(Document docX, ref EDocLanguage DocLanguage, ref bool ShowMsgBox)
        {
            return IsDocLangOK(ref docX, ref DocLanguage, ref ShowMsgBox) ? LanguageOf(docX) : "";
        }

        public bool IsDocLangOK(ref Document oDocument, ref EDocLanguage DocLanguage, ref bool ShowMsgBox)
        {
            string language = LanguageOf(oDocument);
            bool vb = language == CodeModelLanguageConstants.vsCMLanguageVB, cs = language == CodeModelLanguageConstants.vsCMLanguageCSharp;
            bool cpp = language == CodeModelLanguageConstants.vsCMLanguageVC;
            bool ok;
            switch (DocLanguage)
            {
                case EDocLanguage.dlVb: ok = vb; break;
                case EDocLanguage.dlCsharp: ok = cs; break;
                case EDocLanguage.dlCpp: ok = cpp; break;
                case EDocLanguage.dlVbOrCsharp: ok = vb || cs; break;
                case EDocLanguage.dlVBOrCsharpOrCpp: ok = vb || cs || cpp; break;
                default: ok = oDocument != null && !vb && !cs; break;
            }
            if (!ok && ShowMsgBox)
                MessageBox.Show("This tool cannot work with the language of the active document.", "CodeSMART");
            return ok;
        }

        private static string LanguageOf(Document document)
        {
            switch (document?.Language)
            {
                case "Basic": return CodeModelLanguageConstants.vsCMLanguageVB;
                case "CSharp": return CodeModelLanguageConstants.vsCMLanguageCSharp;
                case "C/C++": return CodeModelLanguageConstants.vsCMLanguageVC;
                default: return "";
            }
        }

        public bool IsProjLangOK(ref Project oProject, ref EDocLanguage DocLanguage, ref bool ShowMsgBox) => throw new NotImplementedException();
        public string LangLineCommentPrefix(ref Document oDocument) => throw new NotImplementedException();
        /// <summary>The document's language as a file type; none for another language.</summary>
        public EFileType FileType(Document doc) => doc.Language == "Basic" ? EFileType.EFile_Basic : doc.Language == "CSharp" ? EFileType.EFile_CSharp : 0;
        public MemberInfo GetMemberInfo(ref TextDocument tdX, ref EditPoint epX) => throw new NotImplementedException();
        public MemberInfo GetCurrentMemberInfo(ref DTE dteX) => throw new NotImplementedException();
        public ClassInfo GetCurrentClassInfo(ref DTE dteX) => throw new NotImplementedException();
        public ClassInfo GetClassInfo(ref TextDocument tdX, ref EditPoint epX) => throw new NotImplementedException();
        public int MemberCount(int Scope, ref DTE dteX) => throw new NotImplementedException();
    }

    [Guid("813FB121-C08F-49C3-8854-87173BCC2567"), ClassInterface(ClassInterfaceType.None)]
    public class CUndoContext : CyvaTor.CUndoContext
    {
        private DTE dte;

        public bool IsOpen { get; private set; }

        public void Init(ref DTE dteMain)
        {
            dte = dteMain;
        }

        public void OpenContext(ref string Name, ref bool Strict)
        {
            dte.UndoContext.Open(Name, Strict);
            IsOpen = true;
        }

        public void SetAborted()
        {
            dte.UndoContext.SetAborted();
            IsOpen = false;
        }

        public void CloseContext()
        {
            if (IsOpen)
                dte.UndoContext.Close();
            IsOpen = false;
        }
    }

    /// <summary>The settings under HKEY_CURRENT_USER\MainBranch\CompanyName\AppName\Section.</summary>
    [Guid("60300ECA-54CC-4EB1-8C01-31A01D21DE0E"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CAppSettings : CyvaTor.CAppSettings
    {
        public ESettingsRoot RootKey { get; set; }
        public string MainBranch { get; set; } = "Software";
        public string CompanyName { get; set; } = "";
        public string AppName { get; set; } = "";
        /// <summary>The Win32 error of the last registry call that failed since the last one that succeeded.</summary>
        public int LastApiError { get; private set; }

        public void Init(ref string CompanyName, ref string AppName)
        {
            this.CompanyName = CompanyName;
            this.AppName = AppName;
        }

        private string Branch(string Section)
        {
            return string.Join("\\", new[] { MainBranch, CompanyName, AppName, Section }.Where(p => !string.IsNullOrEmpty(p)));
        }

        public object GetSetting(ref string Section, ref string Key, ref object Default)
        {
            string section = Section, name = Key;
            return Call(() => { using (RegistryKey key = Registry.CurrentUser.OpenSubKey(Branch(section))) return key?.GetValue(name); }) ?? Default;
        }

        public void SaveSetting(ref string Section, ref string Key, ref object Setting)
        {
            string section = Section, name = Key;
            object setting = Setting;
            Call(() => { using (RegistryKey key = Registry.CurrentUser.CreateSubKey(Branch(section))) key.SetValue(name, setting is bool ? setting.ToString() : setting ?? ""); return null; });
        }

        private object Call(Func<object> registryCall)
        {
            try
            {
                object result = registryCall();
                LastApiError = 0;
                return result;
            }
            catch (Exception e) when (e is System.Security.SecurityException || e is UnauthorizedAccessException || e is System.IO.IOException)
            {
                LastApiError = e is System.IO.IOException ? Marshal.GetHRForException(e) & 0xFFFF : 5;
                return null;
            }
        }
    }

    [Guid("EBE5D26A-E94F-46D1-9B9E-711ECC8ED76D"), ClassInterface(ClassInterfaceType.None)]
    public class CEnvStatusBar : CyvaTor.CEnvStatusBar
    {
        private DTE dte;
        private int max, value;
        private string label = "";

        public void Init(ref DTE DTEObject, ref int Max, ref string Label)
        {
            dte = DTEObject;
            max = Max;
            value = 0;
            label = Label ?? "";
        }

        public void InitSimple(ref DTE DTEObject)
        {
            int max = 0;
            string label = "";
            Init(ref DTEObject, ref max, ref label);
        }

        public void Increment(ref int Step, ref string Label)
        {
            label = Label ?? "";
            IncrementOnly(ref Step);
        }

        /// <summary>Moves the progress on; with a maximum the status bar shows it.</summary>
        public void IncrementOnly(ref int Step)
        {
            value += Step;
            if (max > 0)
                dte.StatusBar.Progress(true, label, Math.Min(value, max), max);
        }

        public void SetText(ref string Text)
        {
            dte.StatusBar.Text = Text;
        }

        public void Clear()
        {
            if (max > 0)
                dte.StatusBar.Progress(false);
            dte.StatusBar.Clear();
        }
    }

    /// <summary>The CodeSMART pane of the IDE's output window.</summary>
    [Guid("029EEE8E-A0F6-4E71-AB19-3A76AAB64147"), ClassInterface(ClassInterfaceType.None)]
    public class COutputPane : CyvaTor.COutputPane
    {
        private OutputWindowPane pane;

        public void Init(ref DTE DTEObject)
        {
            OutputWindow output = ((EnvDTE80.DTE2)DTEObject).ToolWindows.OutputWindow;
            pane = output.OutputWindowPanes.Cast<OutputWindowPane>().FirstOrDefault(p => p.Name == "CodeSMART") ?? output.OutputWindowPanes.Add("CodeSMART");
        }

        public void Activate() => pane.Activate();

        public void AddLine(ref string sText, ref bool DontActivate)
        {
            pane.OutputString(sText + Environment.NewLine);
            if (!DontActivate)
                pane.Activate();
        }

        public void AddTitle(ref string sText, ref bool DontActivate)
        {
            string line = new string('-', sText.Length);
            pane.OutputString(sText + Environment.NewLine + line + Environment.NewLine);
            if (!DontActivate)
                pane.Activate();
        }

        public void AddSpace(ref bool DontActivate)
        {
            pane.OutputString(Environment.NewLine);
        }
    }

    /// <summary>The documents that a run opened; Show brings them before the user.</summary>
    [Guid("71FAE4C9-2644-4F71-BCE4-D7F035055167"), ClassInterface(ClassInterfaceType.None)]
    public class COpenDocuments : CyvaTor.COpenDocuments
    {
        private readonly System.Collections.Generic.List<ProjectItem> items = new System.Collections.Generic.List<ProjectItem>();

        public int Count => items.Count;

        public void Add(ref ProjectItem Item, ref object Key)
        {
            items.Add(Item);
        }

        public void Show(ref string OperationName)
        {
            foreach (ProjectItem item in items)
                item.Open(Constants.vsViewKindCode).Visible = true;
        }

        public void Remove(ref object Index) => throw new NotImplementedException();
        public ProjectItem Item(ref object Index) => throw new NotImplementedException();
        public void Clear() => throw new NotImplementedException();
        public System.Collections.IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    /// <summary>
    /// An item that could not be had (Nothing) is left out of a project-wide run; which other items the settings leave
    /// out is not known here, so they all take part.
    /// </summary>
    [Guid("A4C62E19-0B7D-4D35-8E1F-96B2D7C3F05A"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CProjectItem : CyvaTor.CProjectItem
    {
        public bool IsExceptedProjectItem(ref ProjectItem piX, ref CyvaTor.CAppSettings oApp) => piX == null;
    }

    /// <summary>Fills a code template's parameters ({MemberName}, {ClassName}, ...) for a function.</summary>
    [Guid("B6AE8AAB-33E1-461A-8D4F-EB3F6C82E22A"), ClassInterface(ClassInterfaceType.None)]
    public class CParamParser : CyvaTor.CParamParser
    {
        private DTE dte;

        public void Init(ref DTE dteX)
        {
            dte = dteX;
        }

        public string ParseCodeFunction(ref string Code, ref CodeFunction cfX, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition)
        {
            CodeFunction function = cfX;
            ProjectItem item = function.ProjectItem;
            return (Code ?? "").Replace("{MemberName}", function.Name)
                .Replace("{ClassName}", (function.Parent as CodeElement)?.Name ?? "")
                .Replace("{DocumentName}", item?.Name ?? "")
                .Replace("{ProjectName}", item?.ContainingProject?.Name ?? "")
                .Replace("{UserName}", Environment.UserName)
                .Replace("{ComputerName}", Environment.MachineName);
        }

        public string GetClassName() => throw new NotImplementedException();
        public string GetComputerName() => throw new NotImplementedException();
        public string GetCurrentDate() => throw new NotImplementedException();
        public string GetCurrentTime() => throw new NotImplementedException();
        public string GetDocumentName() => throw new NotImplementedException();
        /// <summary>The name of the member that the template is for.</summary>
        public string GetMemberName(ref CodeElement celX) => celX.Name;
        public string GetProjectName() => throw new NotImplementedException();
        public string GetSolutionName() => throw new NotImplementedException();
        public string GetUserName() => throw new NotImplementedException();
        public void Init2(DTE dteX, CCodeEngine oCodeEngine) => dte = dteX;

        /// <summary>The code with its document's parameters filled in (no class or member: those stay as they are).</summary>
        public string ParseInDocument(ref string Code, ref TextDocument TextDoc, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition)
        {
            Document document = TextDoc.Parent;
            return (Code ?? "").Replace("{DocumentName}", document.Name)
                .Replace("{ProjectName}", document.ProjectItem?.ContainingProject?.Name ?? "")
                .Replace("{UserName}", Environment.UserName)
                .Replace("{ComputerName}", Environment.MachineName);
        }
    }
}
