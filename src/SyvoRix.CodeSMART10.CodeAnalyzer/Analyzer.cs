/*
 * Walks a Visual Studio solution, project, document or single method through the EnvDTE code model
 * and reports coding-standard, complexity, optimization and dead-code findings by raising events.
 * The public Analyze and Refresh entry points pick a target, size a status bar from an item count,
 * then descend: project, project items, code elements, types, and members. Each member is handed
 * to a language-specific engine whose findings are forwarded as events. Type context flows down as
 * TypeInfo objects, and nested types pass usage marks back up to their parent before the parent
 * reports unused private members. Init must run before any entry point, and Shutdown after.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    /// <summary>
    /// Drives one analysis run. Grammar and Utils hold the shared state, such as the current
    /// language, the parse tree and the set of partial classes already handled, so this class is
    /// not reentrant. Findings leave only through the four public events.
    /// </summary>
    internal class Analyzer
    {
        /// <summary>
        /// Prefix for status bar text. The item name and "..." are appended to it, for example
        /// S_PROCESSING + "App.Form1.cs...".
        /// </summary>
        private const string S_PROCESSING = "Processing, please wait or press <Ctrl+C> to cancel; current item: ";
        /// <summary>
        /// Holds the status bar for the current run, or null when none is active. The Increment,
        /// SetText and Shutdown helpers do nothing while it is null.
        /// </summary>
        private DraraRen.CEnvStatusBar m_statusBar;
        /// <summary>
        /// Set when a stop request is seen in ProcessFunction and checked by every traversal loop
        /// so the whole walk unwinds. Only Init clears it, so after a stopped run nothing more is
        /// processed until Init is called again.
        /// </summary>
        bool m_bOperationStopped;


        // #{ Methods - initialization

            #region Methods - initialization
            private void InitStatusBar(int Max, string Label)
            {
                // Each call creates a new bar. Callers use this to show "Estimating..." with a
                // maximum of 0 first, and then to restart the bar with the real item count.
                this.m_statusBar = new DraraRen.CEnvStatusBar();
                // The wrapper takes its arguments by ref, which is why the parameters are passed
                // through as locals.
                this.m_statusBar.Init(ref Utils.DteMain, ref Max, ref Label);
            }

            /// <summary>
            /// Advances the bar by Step and replaces its label. ProcessProjectItem calls this once
            /// per item, matching the one-per-item count made by EstimateProjectItems.
            /// </summary>
            private void IncrementStatusBar(int Step, string Label)
            {
                if (this.m_statusBar != null)
                {
                    // Step and Label are passed by ref to match the wrapper's signature.
                    this.m_statusBar.Increment(ref Step, ref Label);
                }
            }

            /// <summary>
            /// Replaces the label without advancing the bar. It is used after a web code-behind
            /// file has been opened, which can change what the status bar shows.
            /// </summary>
            private void SetStatusBarText(string Label)
            {
                if (this.m_statusBar != null)
                {
                    this.m_statusBar.SetText(ref Label);
                }
            }

            /// <summary>
            /// Clears the bar and drops the reference so later helper calls become no-ops until the
            /// next InitStatusBar.
            /// </summary>
            private void ShutdownStatusBar()
            {
                if (this.m_statusBar != null)
                {
                    // Clear is called before the reference is dropped so the IDE status bar does
                    // not keep the progress display.
                    this.m_statusBar.Clear();
                    // Nulling the field is what lets the Increment and SetText guards skip work
                    // between runs.
                    this.m_statusBar = null;
                }
            }

        #endregion // Methods - initialization
        // #} Methods - initialization


        // #{ Methods - public
        // (not interface)


        #region Methods - public - not interface

        public void Init(QuadaRo.CGrammar _grammar)
        {
            // Grammar is static shared state. It must be initialized with the grammar object
            // before any entry point parses code.
            Grammar.Init(_grammar);
            // A fresh list per session. ProcessType reads it unconditionally, so calling an entry
            // point without Init throws on the null list.
            Utils.ProcessedPartialClasses = new List<string>();
            // Clears any stop flag left by a previous cancelled run.
            this.m_bOperationStopped = false;
        }
        /// <summary>
        /// Releases the session state set up by Init. After this, an entry point needs a new Init
        /// call before it can run.
        /// </summary>
        public void Shutdown()
        {
            // Dropping the list discards the record of partial classes seen, so the next session
            // analyzes them again.
            Utils.ProcessedPartialClasses = null;
            Grammar.Shutdown();
        }

        #endregion // Methods - public - not interface


        #region Methods - public - interface
            
            /// <summary>
            /// Counts every processable item in all projects first, so the bar can show real
            /// progress. It then processes the projects in order and stops early when a cancel is
            /// requested.
            /// </summary>
            public void AnalyzeSolution()
            {
                // A bar with no maximum shows "Estimating..." while the potentially slow count
                // runs.
                InitStatusBar(0, "Estimating...");
                int n = 0;
                foreach (EnvDTE.Project prjX in Utils.DteMain.Solution.Projects)
                {
                    // Unprocessable projects and projects that fail to enumerate add 0.
                    n += EstimateProject(prjX);
                }
                // Restarts the bar with the total. For example, two projects of 3 and 5 items give
                // a maximum of 8.
                InitStatusBar(n, "Start analysis");

                foreach (EnvDTE.Project prjY in Utils.DteMain.Solution.Projects)
                {
                    this.ProcessProject(prjY);
                    // ProcessProject also returns at once when stopped, but breaking here avoids
                    // touching the remaining projects at all.
                    if (this.m_bOperationStopped) break;
                }

                this.ShutdownStatusBar();
            }

            /// <summary>
            /// Targets the project of the active document, falling back to the first project
            /// selected in Solution Explorer.
            /// </summary>
            public void AnalyzeProject()
            {
                EnvDTE.Project prjX = null;
                try
                {
                    // With no open document, ActiveDocument or its ProjectItem is unavailable. The
                    // exception is swallowed and the selection fallback below is used.
                    prjX = Utils.DteMain.ActiveDocument.ProjectItem.ContainingProject;
                }
                catch {}
                // With nothing selected in Solution Explorer there is no project, and nothing is
                // analyzed.
                if (prjX == null)
                {
                    // ActiveSolutionProjects is returned as an object array. An empty selection
                    // leaves prjX null.
                    object[] prjs = (object[])Utils.DteMain.ActiveSolutionProjects;
                    if (prjs.Length > 0) prjX = (EnvDTE.Project)prjs[0];
                }
                // A null project estimates to 0 and is then ignored by CanProcessProject, so this
                // path is reached even with no target.
                InitStatusBar(EstimateProject(prjX), "Estimating...");
                ProcessProject(prjX);
                this.ShutdownStatusBar();
            }

            /// <summary>
            /// Analyzes only the active document, so the bar has a single step.
            /// </summary>
            public void AnalyzeDocument()
            {
                // No null check is made, so this entry point expects an active document that
                // belongs to a project.
                EnvDTE.ProjectItem piX = Utils.DteMain.ActiveDocument.ProjectItem;
                InitStatusBar(1, S_PROCESSING + piX.Name + "...");
                this.ProcessProjectItem(piX);
                this.ShutdownStatusBar();
            }

            /// <summary>
            /// Analyzes the method under the caret. It builds the owning type's TypeInfo so the
            /// method engine has the type context that ProcessType would normally supply.
            /// </summary>
            public void AnalyzeMethod()
            {
                // A null result means the caret is not inside a method, and the call ends without
                // starting a status bar.
                EnvDTE.CodeElement ceX = DataUtils.GetCurrentMethod();
                if (ceX == null) return;
                // The language must be set before the grammar is chosen and before
                // ProcessFunction, which dispatches on Utils.Language.
                Utils.Language = ceX.Language;
                // Only Visual Basic and C# elements are analyzed. Other languages fall through
                // with no work and no status bar.
                if (Utils.Language == utils.VB_LANGUAGE_GUID || Utils.Language == utils.CS_LANGUAGE_GUID)
                {
                    this.InitStatusBar(1, "Processing " + ceX.Name + "...");
                    // Loads the grammar matching the element's language so that later
                    // Grammar.Parse calls use the right syntax.
                    Grammar.SetGrammarFile(Utils.Language);
                    EnvDTE.CodeElement parentElement;
                    EnvDTE.CodeFunction cFunction = ceX as EnvDTE.CodeFunction;
                    // For a property accessor, the function's parent is the property, so one more
                    // step up is needed to reach the type.
                    EnvDTE.CodeProperty cProperty = cFunction.Parent as EnvDTE.CodeProperty;
                    if (cProperty != null)
                    {
                        // The property's parent is the containing type, which becomes the TypeInfo
                        // context.
                        parentElement = (EnvDTE.CodeElement)cProperty.Parent;
                    }
                    else
                    {
                        parentElement = (EnvDTE.CodeElement)cFunction.Parent;
                    }
                    // TypeInfo must be initialized before use. ProcessType does the same for every
                    // type it visits.
                    TypeInfo tiX = new TypeInfo(parentElement);
                    tiX.Initialize();
                    this.ProcessFunction(ceX, tiX);
                    // Drops the reference once the method is done. The TypeInfo is not kept
                    // between calls.
                    tiX = null;
                    this.ShutdownStatusBar();
                }
            }


            /// <summary>
            /// Same two-pass flow as AnalyzeSolution, without the explicit break. Once a stop is
            /// requested, ProcessProject returns immediately for each remaining project.
            /// </summary>
            public void RefreshSolution()
            {
                InitStatusBar(0, "Estimating...");
                int n = 0;
                foreach (EnvDTE.Project prjX in Utils.DteMain.Solution.Projects)
                {
                    n += EstimateProject(prjX);
                }
                InitStatusBar(n, "Start analysis");

                foreach (EnvDTE.Project prjY in Utils.DteMain.Solution.Projects)
                {
                    this.ProcessProject(prjY);
                }

                ShutdownStatusBar();
            }

            /// <summary>
            /// Refreshes the project chosen by DataUtils rather than by the active document or
            /// selection.
            /// </summary>
            public void RefreshProject()
            {
                EnvDTE.Project prjX = DataUtils.GetRefreshData_Project();
                // The estimate and the processing use the same project, so the bar's maximum
                // matches the per-item increments.
                InitStatusBar(EstimateProject(prjX), "Estimating...");
                ProcessProject(prjX);
                ShutdownStatusBar();
            }

            /// <summary>
            /// Refreshes one project item supplied by DataUtils, with a single-step bar.
            /// </summary>
            public void RefreshDocument()
            {
                EnvDTE.ProjectItem piX = DataUtils.GetRefreshData_ProjectItem();
                InitStatusBar(1, "Processing " + piX.Name + "...");
                this.ProcessProjectItem(piX);
                ShutdownStatusBar();
            }

            /// <summary>
            /// Refreshes one member supplied by DataUtils. Unlike AnalyzeMethod, it also accepts
            /// elements that are not functions.
            /// </summary>
            public void RefreshMethod()
            {
                EnvDTE.CodeElement ceX = DataUtils.GetRefreshData_Member();
                // The bar is started before the language check, so it is shown and cleared even
                // for other languages.
                InitStatusBar(1, "Processing " + ceX.Name + "...");
                Utils.Language = ceX.Language;
                // Like AnalyzeMethod, selects the grammar for this element's language and builds
                // the owning type's context before the method engine runs.
                if (Utils.Language == utils.VB_LANGUAGE_GUID || Utils.Language == utils.CS_LANGUAGE_GUID)
                {
                    Grammar.SetGrammarFile(Utils.Language);
                }
                // Stays null when the element is not a CodeFunction, and ProcessFunction then runs
                // without type context.
                TypeInfo tiX = null;
                EnvDTE.CodeFunction cFunction = ceX as EnvDTE.CodeFunction;
                if (cFunction != null)
                {
                    EnvDTE.CodeProperty cProperty = cFunction.Parent as EnvDTE.CodeProperty;
                    // A property accessor's parent is the property, so the type is taken from the
                    // property's parent instead.
                    EnvDTE.CodeElement parentElement = (cProperty != null) ? (EnvDTE.CodeElement)cProperty.Parent : (EnvDTE.CodeElement)cFunction.Parent;
                    tiX = new TypeInfo(parentElement);
                    tiX.Initialize();
                }
                // Runs even for non-C#/VB languages. ProcessFunction then does no work because
                // neither language branch matches.
                this.ProcessFunction(ceX, tiX);
                ShutdownStatusBar();
            }

        #endregion // Methods - public - interface

        // #} Methods - public



        // #{ Methods - private

        #region Methods - private


        private void ProcessProject(EnvDTE.Project prjX)
        {
            // Checked on entry so that a project reached after a cancel, directly or as a nested
            // subproject, is skipped.
            if (this.m_bOperationStopped) return;
            if (this.CanProcessProject(prjX))
            {
                this.ProcessProjectItems(prjX.ProjectItems);
            }
        }

        /// <summary>
        /// Decides whether a project is worth walking. Visual Basic and C# code projects qualify,
        /// as do visible solution folders, so their nested projects are reached, and web site
        /// projects, which are matched by kind.
        /// </summary>
        private bool CanProcessProject(EnvDTE.Project prjX)
        {
            // A null project, as can come from AnalyzeProject, is simply not processed.
            if (prjX == null) return false;
            EnvDTE.CodeModel cmX = null;
            try
            {
                // Some project kinds, such as solution folders, throw or return nothing for
                // CodeModel. The exception is swallowed and the other checks are tried.
                cmX = prjX.CodeModel;
            }
            catch {}
            if (cmX != null)
            {
                // The language is compared with Equals here and with == below. Both are string
                // comparisons, so either branch accepts its language.
                if (cmX.Language.Equals(utils.VB_LANGUAGE_GUID)) return true;
                else if (cmX.Language == utils.CS_LANGUAGE_GUID) return true;
            }
            // Solution folders carry no code model. They are walked so their SubProject entries
            // reach the projects inside them.
            EnvDTE80.SolutionFolder sfX = prjX.Object as EnvDTE80.SolutionFolder;
            if (sfX != null)
            {
                // Hidden solution folders and their contents are left out of the analysis.
                return !sfX.Hidden;
            }
            else if (prjX.Kind.Equals(utils.WEBSITE_PROJECT_GUID)) // This test should be performed after SolutionFolder type one
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Recursive walk over an item collection. Subprojects go back through ProcessProject,
        /// folders are descended before the folder item itself, and every descent checks the stop
        /// flag on return.
        /// </summary>
        private void ProcessProjectItems(EnvDTE.ProjectItems piXs)
        {
            if (this.m_bOperationStopped) return;
            foreach (EnvDTE.ProjectItem piX in piXs)
            {
                // An item with a SubProject is a project nested in a solution folder. It is handed
                // to ProcessProject so it is filtered by CanProcessProject like a top-level
                // project.
                if (piX.SubProject != null)
                {
                    ProcessProject(piX.SubProject);
                    if (this.m_bOperationStopped) return;
                }
                else
                {
                    // Only items whose own collection is the one being walked are processed. Items
                    // reported through another collection are ignored here.
                    if (piX.Collection.Equals(piXs))
                    {
                        // Folders and files with dependent files have their own child collection,
                        // which is walked first.
                        if (piX.ProjectItems != null)
                        {
                            try
                            {
                                // Folder kind, the project parent and the code model are checked
                                // in order. Any failure in this block is swallowed and the folder
                                // is walked normally.
                                if (piX.Kind == EnvDTE.Constants.vsProjectItemKindPhysicalFolder)
                                {
                                    // The parent cast identifies folders at the project root.
                                    // Nested folders with these names are not skipped.
                                    EnvDTE.Project prjParent = (EnvDTE.Project)piX.Collection.Parent;
                                    if (prjParent != null && prjParent.Equals(piX.ContainingProject))
                                    {
                                        // The root "My Project" folder in Visual Basic and
                                        // "Properties" folder in C# are skipped entirely. Continue
                                        // bypasses both their children and the folder item.
                                        if (piX.ContainingProject.CodeModel.Language == utils.VB_LANGUAGE_GUID &&
                                            piX.Name.Equals("My Project")) continue;
                                        else if (piX.ContainingProject.CodeModel.Language == utils.CS_LANGUAGE_GUID &&
                                            piX.Name.Equals("Properties")) continue;
                                    }
                                }
                            }
                            catch {}
                            // Children are processed before the parent item, so a code file's
                            // dependent files are analyzed before the file itself.
                            this.ProcessProjectItems(piX.ProjectItems);
                            if (this.m_bOperationStopped) return;
                        }
                        // Every item, including a folder, reaches ProcessProjectItem. That is what
                        // advances the bar once per item counted by the estimate.
                        this.ProcessProjectItem(piX);
                        if (this.m_bOperationStopped) return;
                    }
                }
            }
        }

        /// <summary>
        /// Analyzes one item. It advances the bar, opens web site code-behind files if needed,
        /// filters the item, sets the per-item language, VB imports string and grammar, and then
        /// walks the file's code elements with no enclosing type.
        /// </summary>
        private void ProcessProjectItem(EnvDTE.ProjectItem piX)
        {
            try
            {
                // The bar advances before any filter, so skipped items still count toward the
                // estimated total.
                IncrementStatusBar(1, S_PROCESSING + piX.ContainingProject.Name + "." + piX.Name + "...");

                VsWebSite.VSWebProjectItem vwpiX = null;
                // Code-behind files are opened only for items of a web site project. Other project
                // kinds leave vwpiX null.
                if (piX.ContainingProject.Object is VsWebSite.VSWebSite) vwpiX = piX.Object as VsWebSite.VSWebProjectItem;
                if (vwpiX != null)
                {
                    // The name is lower-cased so the suffix test accepts any casing, for example
                    // "Default.ASPX.CS".
                    string sName = piX.Name.ToLower();
                    if (sName.EndsWith(".aspx.vb") || sName.EndsWith(".aspx.cs") ||
                        sName.EndsWith(".master.vb") || sName.EndsWith(".master.cs") ||
                        sName.EndsWith(".ascx.vb") || sName.EndsWith(".ascx.cs"))
                    {
                        try
                        {
                            // The file is opened in code view only when it is not already open.
                            if (!piX.get_IsOpen(EnvDTE.Constants.vsViewKindCode)) piX.Open(EnvDTE.Constants.vsViewKindCode);
                            SetStatusBarText(S_PROCESSING + piX.ContainingProject.Name + "." + piX.Name + "...");
                        }
                        catch {return;}
                    }
                }
                // Items without a code model, tool-generated files and designer files stop here.
                if (!this.CanProcessProjectItem(piX))  return;
                Utils.Language = Utils.GetProjectItemLanguage(piX);
                if (Utils.Language == utils.VB_LANGUAGE_GUID || Utils.Language == utils.CS_LANGUAGE_GUID)
                {
                    // The VB imports string is stored for the engines for the duration of this
                    // file only and cleared after the walk.
                    Utils.MsVBImportsString = new OldVBMethodsEngine().GetMsVBImportsString(piX);
                    Grammar.SetGrammarFile(Utils.Language);
                    // Null is passed as the type context because top-level elements are not inside
                    // a type. Namespaces pass it down unchanged.
                    this.ProcessCodeElements(piX.FileCodeModel.CodeElements, null);
                    Utils.MsVBImportsString = null;
                }
            }
            catch (Exception e)
            {
                // DTE collections are 1-based, so FileNames[1] is the item's first file. Any
                // failure in the item is reported here and the walk continues with the next item.
                SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage(
                    "Exception while processing document: " + piX.FileNames[1], e);
	        }
        }

        /// <summary>
        /// Returns false for items without a code model, items generated by a tool, and files named
        /// like Base.designer.ext. Failures in the first two checks also return false.
        /// </summary>
        private bool CanProcessProjectItem(EnvDTE.ProjectItem piX)
        {
            bool isNotNotLinkedFile = true;
            try
            {
                if (piX.FileCodeModel == null) return false;
                if (Utils.IsGeneratedByATool(piX)) return false;
            }
            catch {return false;}
            try
            {
                // Worked case "Form1.designer.cs": the extension is "cs", the first strip gives
                // "Form1.designer", and the second strip gives "Form1".
                string sExtension = piX.Name.Substring(piX.Name.LastIndexOf(".") + 1);
                string sStripped = piX.Name.Substring(0, piX.Name.LastIndexOf("."));
                // Rebuilding "Form1" + ".designer." + "cs" equals the name case-insensitively, so
                // the item is rejected. For "Form1.cs" this second strip finds no dot and throws,
                // and the catch keeps the default of true.
                sStripped = sStripped.Substring(0, sStripped.LastIndexOf("."));
                isNotNotLinkedFile = string.Compare(piX.Name,
                                                    sStripped + ".designer." + sExtension, 
                                                    true) != 0;
            }
            catch {}
            // True means the item is analyzed, so any name that cannot be split into three parts
            // is accepted.
            return isNotNotLinkedFile;
        }

        /// <summary>
        /// Dispatches each code element by kind to its handler. It is reentered for namespaces and
        /// for type members, and after each element of any kind it also runs the short-name check.
        /// </summary>
        private void ProcessCodeElements(EnvDTE.CodeElements codeElements, TypeInfo typeinfo)
        {
            foreach (EnvDTE.CodeElement ceX in codeElements)
            {
                switch (ceX.Kind)
                {
                    case EnvDTE.vsCMElement.vsCMElementFunction:
                        // Functions go through ProcessFunction, which is where a stop request is
                        // detected and the flag is set.
                        this.ProcessFunction(ceX, typeinfo);
                        if (this.m_bOperationStopped) break;
                        break;

                    case EnvDTE.vsCMElement.vsCMElementProperty:
                        // Properties are analyzed through their getter and setter functions.
                        this.ProcessProperty(ceX, typeinfo);
                        break;

                    case EnvDTE.vsCMElement.vsCMElementVariable:
                        this.ProcessVariable(ceX, typeinfo);
                        break;

                    case EnvDTE.vsCMElement.vsCMElementEvent:
                        this.ProcessEvent(ceX, typeinfo);
                        break;

                    case EnvDTE.vsCMElement.vsCMElementInterface:
                        // Interfaces get only the naming check. Their members are not walked.
                        ProcessInterface(ceX);
                        break;

                    case EnvDTE.vsCMElement.vsCMElementClass:
                    case EnvDTE.vsCMElement.vsCMElementStruct:
                    case EnvDTE.vsCMElement.vsCMElementModule:
                        // Classes, structs and modules are all treated as types. The current
                        // typeinfo becomes the parent of the new type.
                        this.ProcessType(ceX, typeinfo);
                        break;

                    case EnvDTE.vsCMElement.vsCMElementEnum:
                        // Enums are checked only through the two enum rules and are not walked as
                        // types.
                        this.ProcessEnum(ceX);
                        break;

                    case EnvDTE.vsCMElement.vsCMElementNamespace:
                        EnvDTE.CodeNamespace cn = (EnvDTE.CodeNamespace)ceX;
                        // A namespace adds no type context, so its members see the same typeinfo
                        // as the namespace.
                        this.ProcessCodeElements(cn.Members, typeinfo);
                        break;

                    case EnvDTE.vsCMElement.vsCMElementAttribute:
                        // Attributes, delegates and parameters need no handler of their own but
                        // still reach the short-name check below.
                        break;
                    case EnvDTE.vsCMElement.vsCMElementDelegate:
                        break;
                    case EnvDTE.vsCMElement.vsCMElementParameter:
                        break;
                }

                // #( new style analisys
                AvoidSmallDeclarationNames(typeinfo, ceX);
                // #) new style analisys
            }
        }

        /// <summary>
        /// Reports a Standards problem (code 3) when a declaration name is shorter than the
        /// configured minimum. Constructor names are exempt: "New" in Visual Basic and "this" in
        /// C#.
        /// </summary>
        private void AvoidSmallDeclarationNames(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            // The rule can be switched off in options.
            if (!Options.Standards.DeclarationSize) return;

            string sName = String.Empty;
            try
            {
                // Some elements throw when asked for their name. The name then stays empty and
                // nothing is reported.
                sName = ceX.Name;
            }
            catch {}
            if (sName.Length == 0) return;
            // For example, with a minimum of 3, "id" (length 2) is reported while "key" is not.
            if (sName.Length < Options.Standards.DeclarationSizeValue)
            {
                if (Utils.Language == utils.VB_LANGUAGE_GUID)
                {
                    if (sName == "New") return;
                }
                else if (Utils.Language == utils.CS_LANGUAGE_GUID)
                {
                    if (sName == "this") return;
                }
                
                EnvDTE.CodeElement parent = null;
                try
                {
                    // At file level typeinfo is null, so the access throws and is swallowed. The
                    // problem is then reported with no parent type.
                    parent = typeinfo.CodType as EnvDTE.CodeElement;
                }
                catch {}
                Problem x = new Problem(new MemberInfo(parent,
                                                       ceX),
                                        CategoryKind.Standards, 3);
                OnProblemFound(new ProblemFoundEventArgs(x));
            }
        }

        /// <summary>
        /// Interfaces are checked only for their naming prefix.
        /// </summary>
        private void ProcessInterface(EnvDTE.CodeElement ceX)
        {
            // #( new logic

            // #(code smells
            this.CorrectPrefixForInterface(ceX);
            // #)code smells

            // #) new logic
        }

        /// <summary>
        /// Checks an event's delegate type through EventEngine, then analyzes its accessor bodies
        /// like functions. Any exception ends the whole handler without reporting.
        /// </summary>
        private void ProcessEvent(EnvDTE.CodeElement ceX, TypeInfo typeinfo)
        {
            try
            {
                // #{ Standards
                using (EventEngine eng = new EventEngine())
                {
                    // The engine decides whether the event's delegate is proper. A false
                    // ProperDelegate raises Standards code 5 with the event name.
                    eng.Process(typeinfo, ceX);
                    if (!eng.ProperDelegate)
                    {
                        // The event is reported against its containing type. At file level
                        // typeinfo would be null, and the exception would skip both the report and
                        // the accessor analysis.
                        Problem z = new Problem(new MemberInfo(typeinfo.CodType as EnvDTE.CodeElement,
                                                               ceX),
                                                CategoryKind.Standards, 5,
                                                ceX.Name);
                        OnProblemFound(new ProblemFoundEventArgs(z));
                    }
                }
                // #} Standards

                // #(code smells
                EnvDTE80.CodeEvent ev = ceX as EnvDTE80.CodeEvent;
                // Only events exposed as CodeEvent have accessors to analyze.
                if (ev != null)
                {
                    if (ev.Adder != null) ProcessEventAccessorFunction(
                        ev.Adder as EnvDTE.CodeElement, typeinfo);
                    if (ev.Remover != null) ProcessEventAccessorFunction(
                        ev.Remover as EnvDTE.CodeElement, typeinfo);
                    // The raise accessor (Thrower) is analyzed only for Visual Basic.
                    if (Utils.Language == utils.VB_LANGUAGE_GUID)
                    {
                        if (ev.Thrower != null) ProcessEventAccessorFunction(
                           ev.Thrower as EnvDTE.CodeElement, typeinfo);
                    }
                }
                // #}code smells
            }
            catch {}
        }

        /// <summary>
        /// Sends an event accessor straight to the language engine. Unlike ProcessFunction, this
        /// path does not check for a stop request.
        /// </summary>
        private void ProcessEventAccessorFunction(EnvDTE.CodeElement ceX, TypeInfo typeinfo)
        {
            try
            {
                if (!CanProcessFunction(ceX)) return;
                if (Utils.Language == utils.VB_LANGUAGE_GUID) ProcessFunction_VB(ceX, typeinfo);
                else if (Utils.Language == utils.CS_LANGUAGE_GUID) ProcessFunction_CSharp(ceX, typeinfo);
            }
            catch {}
        }

        /// <summary>
        /// Excludes designer InitializeComponent methods, XAML connect methods and API (external)
        /// functions from method analysis. ProcessType_PreprocessInitializeComponent handles the
        /// first two separately.
        /// </summary>
        private bool CanProcessFunction(EnvDTE.CodeElement ceX)
        {
            if (Utils.IsInitializeComponentMethod(ceX)) return false;
            if (Utils.IsXamlConnectMethod(ceX)) return false;
            if (Utils.IsAPIFunction(ceX)) return false;
            return true;
        }

        /// <summary>
        /// Analyzes one class, struct or module. It records partial classes, builds its TypeInfo,
        /// inherits the parent's unused members, runs the type-level rules, walks members across
        /// all parts, reports inheritance, and finally reports dead code and passes usage marks
        /// back to the parent.
        /// </summary>
        private void ProcessType(EnvDTE.CodeElement ceType, TypeInfo parentTypeinfo)
        {
            // A partial class met again in another file is skipped, because its first visit
            // already walked all of its parts.
            if (Utils.ProcessedPartialClasses.Contains(ceType.FullName)) return;
            EnvDTE80.CodeClass2 ccX = ceType as EnvDTE80.CodeClass2;
            if (ccX != null)
            {
                try
                {
                    if (ccX.DataTypeKind == EnvDTE80.vsCMDataTypeKind.vsCMDataTypeKindPartial)
                    {
                        // Only partial classes are recorded. Other types are analyzed each time
                        // they are met.
                        Utils.ProcessedPartialClasses.Add(ceType.FullName);
                    }
                }
                catch {}
            }
            TypeInfo tiX = new TypeInfo(ceType);
            tiX.Initialize();

            // Must run before the children are walked, so usage found in this type's members can
            // mark the parent's unused items.
            this.ProcessType_AddGlobalsToThisTypeMembers(parentTypeinfo, tiX);
            try
            {
                // #(code smells
                this.CustomAttributesMustHaveAttributeUsage(tiX);
                this.CorrectSuffixWhenInheritingTypes(tiX);
                this.EqualsAndGetHashCodeNotBothOverriden(tiX);
                this.ISerializableImplementationMissingSerializableAttribute(tiX);
                this.CorrectModifierForDeserializationConstructor(tiX);
                this.CountTypeMembers(tiX);
                this.TypeNamingHabbits(tiX);
                this.AnalyzeLocalConstants(tiX);
                // #)code smells
            }
            catch {}
            // Children are walked before the problems are analyzed. Nested types therefore get to
            // mark this type's members as used before dead code is reported.
            this.ProcessType_ProcessChildren(tiX);
            this.ProcessType_ProcessInheritance(tiX);
            this.ProcessType_AnalyzeProblems(parentTypeinfo, tiX);
        }

        /// <summary>
        /// Applies the two enum naming rules in turn. Each rule checks its own option switch.
        /// </summary>
        private void ProcessEnum(EnvDTE.CodeElement ceX)
        {
            // Standards
            this.EnumsWithoutZeroValueItems(ceX);
            this.EnumItemsPrefixedWithEnumName(ceX); // Standards
        }

        /// <summary>
        /// Reports each problem found by the prefix rule. The flag tells the rule whether the code
        /// is Visual Basic.
        /// </summary>
        private void EnumItemsPrefixedWithEnumName(EnvDTE.CodeElement ceX)
        {
            if (!Options.Standards.EnumItemsPrefix) return;

            using (EnumItemsPrefixedWithEnumName en = new EnumItemsPrefixedWithEnumName())
            {
                en.Process(ceX, Utils.Language == utils.VB_LANGUAGE_GUID);
                foreach (Problem p in en.Problems)
                {
                    OnProblemFound(new ProblemFoundEventArgs(p));
                }
            }
        }
        
        /// <summary>
        /// An enum lacking a zero-valued item yields at most one problem, which is forwarded when
        /// present.
        /// </summary>
        private void EnumsWithoutZeroValueItems(EnvDTE.CodeElement ceX)
        {
            if (!Options.Standards.EnumsZeroValue) return;

            using (EnumsShouldHaveAZeroValue en = new EnumsShouldHaveAZeroValue())
            {
                en.Process(ceX);
                if (en.Problem != null)
                {
                    OnProblemFound(new ProblemFoundEventArgs(en.Problem));
                }
            }
        }

        /// <summary>
        /// Builds one naming-habit label for the type and reports it as Standards code 2. For an
        /// enum it also reports each member whose name starts with the enum name followed by an
        /// uppercase character.
        /// </summary>
        private void TypeNamingHabbits(TypeInfo typeinfo)
        {
            if (!Options.Standards.TypeNamingHabbit) return;

            string s002 = "";
            if (typeinfo.CodType.Kind == EnvDTE.vsCMElement.vsCMElementClass)
            {
                {
                    // Names starting with "CSharp" are exempt from the class prefix test.
                    if (typeinfo.CodType.Name.StartsWith("CSharp")) return;
                    // The test is case-insensitive. "CFoo" is flagged because "F" equals its
                    // uppercase form, while "Cache" is not, because "a" differs from "A".
                    if (typeinfo.CodType.Name.ToUpper().StartsWith("C"))
                    {
                        string s003 = typeinfo.CodType.Name.Substring(1, 1);
                        // Digits and other non-letters equal their uppercase form, so a name like
                        // "C1" is also flagged.
                        if (s003 == s003.ToUpper())
                            s002 = "class prefixed";
                    }
                    else if (typeinfo.CodType.Name.EndsWith("Class"))
                        s002 = "class suffixed";
                }
            }
            else if (typeinfo.CodType.Kind == EnvDTE.vsCMElement.vsCMElementEnum)
            {
                // Same rule as for classes. "EColor" is flagged as prefixed, while "Error" is not.
                if (typeinfo.CodType.Name.ToUpper().StartsWith("E")) 
                {
                    string s003 = typeinfo.CodType.Name.Substring(1, 1);
                    if (s003 == s003.ToUpper()) s002 = "enum prefixed";
                }
                else if (typeinfo.CodType.Name.EndsWith("Enum"))
                    s002 = "enum suffixed";

                foreach (EnvDTE.CodeElement ceMember in typeinfo.CodType.Members)
                {
                    // For enum Color, the member "ColorRed" matches, and the character after the
                    // prefix is "R".
                    if (ceMember.Name.StartsWith(typeinfo.CodType.Name))
                    {
                        string s004 = ceMember.Name.Substring(typeinfo.CodType.Name.Length, 1);
                        if (s004.ToUpper() == s004)
                        {
                            // Each matching member raises its own problem, but the enum type is
                            // the reported element.
                            Problem pr22 = new Problem(new MemberInfo(null, typeinfo.CodType as EnvDTE.CodeElement), CategoryKind.Standards, 2, "enum item prefixed");
                            OnProblemFound(new ProblemFoundEventArgs(pr22));
                        }
                    }
                }
            }
            else if (typeinfo.CodType.Kind == EnvDTE.vsCMElement.vsCMElementDelegate)
            {
                if (typeinfo.CodType.Name.EndsWith("Delegate")) s002 = "delegate suffixed"; 
            }
            
            // At most one habit label is reported per type.
            if (s002.Length > 0)
            {
                Problem pr2 = new Problem(new MemberInfo(null, typeinfo.CodType as EnvDTE.CodeElement), CategoryKind.Standards, 2, s002);
                OnProblemFound(new ProblemFoundEventArgs(pr2));
            }
        }
        
        /// <summary>
        /// Reports CodeComplexity code 5 with the count as text when a type has more members than
        /// allowed. For example, a limit of 20 and 25 members reports "25".
        /// </summary>
        private void CountTypeMembers(TypeInfo typeinfo)
        {
            if (!Options.CodeComplexity.TypeMemberCount) return;
            int iTypeMemberCount = typeinfo.CodType.Members.Count;
            if (iTypeMemberCount > Options.CodeComplexity.TypeMemberCountValue)
            {
                Problem problem = new Problem(new MemberInfo(null, typeinfo.CodType as EnvDTE.CodeElement), CategoryKind.CodeComplexity, 5, iTypeMemberCount.ToString());
                OnProblemFound(new ProblemFoundEventArgs(problem));
            }
        }
        
        /// <summary>
        /// The deserialization constructor must be private in a sealed type and protected
        /// otherwise. The expected modifier is passed as text with Standards code 6.
        /// </summary>
        private void CorrectModifierForDeserializationConstructor(TypeInfo typeinfo)
        {
            if (!Options.Standards.SerializationConsistency) return;

            if (typeinfo.DeserializationConstructor != null)
            {
                // IsSealed is an int. The value 1 means sealed, 0 means not sealed, and any other
                // value triggers neither check.
                if (typeinfo.IsSealed == 1 && typeinfo.DeserializationConstructor.Access != EnvDTE.vsCMAccess.vsCMAccessPrivate)
                {
                    Problem problem = new Problem(new MemberInfo(typeinfo.CodType as EnvDTE.CodeElement, typeinfo.DeserializationConstructor as EnvDTE.CodeElement), CategoryKind.Standards, 6, "private");
                    OnProblemFound(new ProblemFoundEventArgs(problem));
                }
                if (typeinfo.IsSealed == 0 && typeinfo.DeserializationConstructor.Access != EnvDTE.vsCMAccess.vsCMAccessProtected)
                {
                    Problem problem = new Problem(new MemberInfo(typeinfo.CodType as EnvDTE.CodeElement, typeinfo.DeserializationConstructor as EnvDTE.CodeElement), CategoryKind.Standards, 6, "protected");
                    OnProblemFound(new ProblemFoundEventArgs(problem));
                }
            }
        }
        
        /// <summary>
        /// Classes and structs that implement ISerializable must carry SerializableAttribute. A
        /// violation is reported as Standards code 6 with the text "attribute".
        /// </summary>
        private void ISerializableImplementationMissingSerializableAttribute(TypeInfo typeinfo)
        {
            if (!Options.Standards.SerializationConsistency) return;
            if (typeinfo.CodType.Kind != EnvDTE.vsCMElement.vsCMElementClass &&
                typeinfo.CodType.Kind != EnvDTE.vsCMElement.vsCMElementStruct)
                return;
            bool isImplementISerializable = false;
            foreach (EnvDTE.CodeType ctX in typeinfo.Interfaces)
            {
                // The interface is matched by exact full name against the type's Interfaces list.
                if (ctX.FullName == "System.Runtime.Serialization.ISerializable")
                {
                    isImplementISerializable = true;
                    break;
                }
            }
            if (isImplementISerializable && !Utils.HasAttribute(typeinfo.CodType, "System.SerializableAttribute"))
            {
                Problem problem = new Problem(new MemberInfo(null, typeinfo.CodType as EnvDTE.CodeElement), CategoryKind.Standards, 6, "attribute");
                OnProblemFound(new ProblemFoundEventArgs(problem));
            }
        }

        /// <summary>
        /// Needs both the category switch and the rule switch. Whichever of Equals or GetHashCode
        /// is overridden alone is named in a PotentialProblems code 7 report.
        /// </summary>
        private void EqualsAndGetHashCodeNotBothOverriden(TypeInfo typeinfo)
        {
            if (!Options.PotentialProblems.Analyze) return;
            if (!Options.PotentialProblems.EqualsGetHashCode) return;

            if (typeinfo.OverridesEquals && !typeinfo.OverridesGetHashCode)
            {
                Problem problem = new Problem(new MemberInfo(null, typeinfo.CodType as EnvDTE.CodeElement), CategoryKind.PotentialProblems, 7, "Equals");
                OnProblemFound(new ProblemFoundEventArgs(problem));
            }
            if (!typeinfo.OverridesEquals && typeinfo.OverridesGetHashCode)
            {
                Problem problem = new Problem(new MemberInfo(null, typeinfo.CodType as EnvDTE.CodeElement), CategoryKind.PotentialProblems, 7, "GetHashCode");
                OnProblemFound(new ProblemFoundEventArgs(problem));
            }
        }
        
        /// <summary>
        /// The prefix test is case-sensitive and looks at the first character only. "Item" passes,
        /// while "item" and "Handler" are reported as Standards code 1.
        /// </summary>
        private void CorrectPrefixForInterface(EnvDTE.CodeElement ceX)
        {
            if (!Options.Standards.Analyze) return;
            if (!Options.Standards.InterfacePrefix) return;
            if (ceX.Kind != EnvDTE.vsCMElement.vsCMElementInterface) return;
            if (!ceX.Name.StartsWith("I"))
            {
                Problem problem = new Problem(new MemberInfo(null, ceX), CategoryKind.Standards, 1);
                OnProblemFound(new ProblemFoundEventArgs(problem));
            }
        }
        
        /// <summary>
        /// Classes whose base class or interface appears in Options.Standards.TypeNames must end
        /// with the suffix at the same index in TypeSuffixes. The first matching base decides the
        /// outcome.
        /// </summary>
        private void CorrectSuffixWhenInheritingTypes(TypeInfo typeinfo)
        {
            if (!Options.Standards.Analyze) return;
            if (!Options.Standards.TypeInheritanceSuffix) return;
            if (typeinfo.CodType.Kind != EnvDTE.vsCMElement.vsCMElementClass) return;
            ArrayList baseTypes = new ArrayList();
            try
            {
                // Bases and interfaces are gathered separately, so a failure in one list still
                // leaves the other usable.
                foreach (EnvDTE.CodeType ctX in typeinfo.Bases)
                {
                    baseTypes.Add(ctX.FullName);
                }
            }
            catch {}
            try
            {
                foreach (EnvDTE.CodeType ctX in typeinfo.Interfaces)
                {
                    baseTypes.Add(ctX.FullName);
                }
            }
            catch {}
            if (baseTypes.Count==0) return;

            string sName = string.Empty;
            bool isFOund = false;
            foreach (string sBaseType in baseTypes)
            {
                foreach (string sCheckType in Options.Standards.TypeNames)
                {
                    if (sCheckType==sBaseType) 
                    {
                        try
                        {
                            // TypeNames and TypeSuffixes are parallel lists. A name at index 2
                            // requires the suffix at index 2, and a missing suffix throws and is
                            // swallowed.
                            int iTypeSuffix = Options.Standards.TypeNames.IndexOf(sCheckType);
                            string sSuffix =(string)Options.Standards.TypeSuffixes[iTypeSuffix];
                            if (!typeinfo.CodType.Name.EndsWith(sSuffix)) 
                            {
                                sName = sCheckType;
                            }
                            // The search stops at the first match even when the name already has
                            // the suffix. In that case sName stays empty and nothing is reported.
                            isFOund = true;
                            break;
                        }
                        catch {}
                    }
                }
                if (isFOund)
                {
                    break;
                }
            }
            
            if (sName.Length>0)
            {
                // The configured base type name is reported as the detail with Standards code 0.
                Problem problem = new Problem(new MemberInfo(null, typeinfo.CodType as EnvDTE.CodeElement), CategoryKind.Standards, 0, sName);
                OnProblemFound(new ProblemFoundEventArgs(problem));
            }
        }
        
        /// <summary>
        /// Classes that list System.Attribute among their bases, compared case-insensitively, must
        /// carry AttributeUsageAttribute. Otherwise PotentialProblems code 10 is reported.
        /// </summary>
        private void CustomAttributesMustHaveAttributeUsage(TypeInfo typeinfo)
        {
            if (!Options.PotentialProblems.AtributeUsagePresence) return;
            if (typeinfo.CodType.Kind != EnvDTE.vsCMElement.vsCMElementClass) return;

            bool isAttribute = false;
            foreach (EnvDTE.CodeType ctX in typeinfo.Bases)
            {
                if (string.Compare(ctX.FullName, "System.Attribute", true) == 0)
                {
                    isAttribute = true;
                    break;
                }
            }
            if (!isAttribute) return;

            if (!Utils.HasAttribute(typeinfo.CodType, "System.AttributeUsageAttribute"))
            {
                Problem problem = new Problem(new MemberInfo(null, typeinfo.CodType as EnvDTE.CodeElement), CategoryKind.PotentialProblems, 10);
                OnProblemFound(new ProblemFoundEventArgs(problem));
            }
        }
        
        /// <summary>
        /// Copies the parent's private, unused members into the nested type's member list so that
        /// the nested type's code can mark them as used. Constants and other kinds are always
        /// copied, while variables, API declarations, methods and properties are copied only when
        /// shared.
        /// </summary>
        private void ProcessType_AddGlobalsToThisTypeMembers(TypeInfo parentTypeinfo, TypeInfo typeinfo)
        {
            if (parentTypeinfo == null) return;
            // File-level types have no parent and so inherit nothing.
            if (parentTypeinfo.Members == null) return;
            
            foreach (MemberInfo miX in parentTypeinfo.Members.FindAll(NotUsedPredicate))
            {
                switch (miX.Kind)
                {
                    case DeadCodeKind.Var:
                    case DeadCodeKind.API:
                    case DeadCodeKind.Method:
                    case DeadCodeKind.Property:
                        if (miX.IsShared)
                        {
                            // A copy is added rather than the original.
                            // ProcessType_AnalyzeProblems later maps usage back to the parent
                            // through CodElement equality.
                            typeinfo.Members.Add(new MemberInfo(miX));
                        }
                        break;
                    case DeadCodeKind.Const:
                    default:
                        typeinfo.Members.Add(new MemberInfo(miX));
                        break;
                }
            }
        }
        
        /// <summary>
        /// Walks the type's members with this type as context. For classes it iterates every
        /// partial part, 1-based, so one visit covers all files of a partial class.
        /// </summary>
        private void ProcessType_ProcessChildren(TypeInfo typeinfo)
        {
            // Runs first so that event handlers wired in designer code are marked as used before
            // their methods are analyzed.
            this.ProcessType_PreprocessInitializeComponent(typeinfo);
            try
            {
                if (typeinfo.CodType.Kind == EnvDTE.vsCMElement.vsCMElementClass)
                {
                    EnvDTE80.CodeClass2 ccX = (EnvDTE80.CodeClass2)typeinfo.CodType;
                    EnvDTE.CodeElements ceXs = null;
                    for (int iPartKind = 1; iPartKind <= ccX.Parts.Count; iPartKind++)
                    {
                        try
                        {
                            ceXs = null;
                            // A part that cannot be read as a CodeClass is skipped, and the
                            // remaining parts are still walked.
                            ceXs = ((EnvDTE.CodeClass)ccX.Parts.Item(iPartKind)).Members;
                        }
                        catch 
                        {
                            ceXs = null;
                        }
                        if (ceXs != null) 
                                this.ProcessCodeElements(ceXs, typeinfo);
                        // Stops between parts when a cancel was requested while walking a part.
                        if (this.m_bOperationStopped) return;
                    }
                }
                else
                {
                    // Structs and modules have no Parts, so their members are walked directly.
                    this.ProcessCodeElements(typeinfo.CodType.Members, typeinfo);
                }
            }
            catch {}
        }
        
        private void ProcessType_PreprocessInitializeComponent(TypeInfo typeinfo)
        {
            if (typeinfo.CodType.Kind != EnvDTE.vsCMElement.vsCMElementClass) return;
            
            EnvDTE.CodeElement ceInitializeComponent = null;
            EnvDTE.CodeElement ceXamlConnect = null;
            EnvDTE80.CodeClass2 ccType = (EnvDTE80.CodeClass2)typeinfo.CodType;
            EnvDTE.CodeElements ceXs = null;
            for (int part = 1; part <= ccType.Parts.Count; part++)
            {
                try
                {
                    ceXs = null;
                    ceXs = ((EnvDTE.CodeClass)ccType.Parts.Item(part)).Members;
                }
                catch 
                {
                    ceXs = null;
                }
                if (ceXs != null) 
                {
                    foreach (EnvDTE.CodeElement ceX in ceXs)
                    {
                        if (Utils.IsInitializeComponentMethod(ceX)) ceInitializeComponent = ceX;
                        if (Utils.IsXamlConnectMethod(ceX)) ceXamlConnect = ceX;
                        if (ceInitializeComponent != null && ceXamlConnect != null) break;
                    }
                }
                if (ceInitializeComponent != null && ceXamlConnect != null) break;
            }
            
            if (Utils.Language == utils.VB_LANGUAGE_GUID)
            {
                if (ceInitializeComponent != null) this.CheckInitializeComponentForImplementors_VB(typeinfo, ceInitializeComponent);
                if (ceXamlConnect != null) this.CheckInitializeComponentForImplementors_VB(typeinfo, ceXamlConnect);
            }
            else if (Utils.Language == utils.CS_LANGUAGE_GUID)
            {
                if (ceInitializeComponent != null) CheckInitializeComponentForImplementors_CSharp(typeinfo, ceInitializeComponent);
                if (ceXamlConnect != null) CheckInitializeComponentForImplementors_CSharp(typeinfo, ceXamlConnect);
            }
        }

        /// <summary>
        /// Marks Visual Basic methods as used event handlers when a designer or XAML connect method
        /// wires them with AddHandler. The body text is checked for "AddHandler" first so that
        /// methods without it are never parsed.
        /// </summary>
        private void CheckInitializeComponentForImplementors_VB(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            string sQualRefExpression = string.Empty;

            try
            {
                EnvDTE.EditPoint ep1 = ceX.StartPoint.CreateEditPoint();
                // Reads the method's source from its first line to its last line.
                string sText = ep1.GetLines(ep1.Line, ceX.EndPoint.Line);
                if (sText.IndexOf("AddHandler") < 0) return;

                // Replaces the shared parse tree. Node ids from an earlier parse are no longer
                // valid after this call.
                Grammar.Parse(ceX);
                List<int> al = Grammar.FindAll("DelegateArgumentExpression");
                foreach (int iNodeDelegateArgumentExpression in al)
                {
                    // A node id of 0 means no such child. Only delegate arguments with a qualified
                    // reference are examined.
                    int iNodeQualRefExpression = Grammar.GetDirectChild(iNodeDelegateArgumentExpression, VB_SymbolID.QualRefExpression);
                    if (iNodeQualRefExpression != 0)
                    {
                        // Children are numbered from 1, so the child at GetNumChildren is the last
                        // one, and its value is taken as the handler name.
                        iNodeQualRefExpression = Grammar.GetChild(iNodeQualRefExpression, Grammar.GetNumChildren(iNodeQualRefExpression));
                        sQualRefExpression = Grammar.GetValue(iNodeQualRefExpression);
                        foreach (MemberInfo miX in typeinfo.Members)
                        {
                            // Only function members can be handlers. The name is compared
                            // case-insensitively, as Visual Basic names are.
                            if (miX.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementFunction)
                            {
                                if (string.Compare(miX.Name, sQualRefExpression, true) == 0)
                                {
                                    // The first matching member is marked both as used and as an
                                    // event implementor, so it is not reported as dead code.
                                    miX.IsUsed = true;
                                    miX.ImplementorKind |= ImplementorKind.Event;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch {}
            finally
            {
            }
        }
        
        /// <summary>
        /// Marks C# methods as used event handlers when their name appears as an identifier inside
        /// a concatenation assignment in a designer or XAML connect method. Every identifier is
        /// tried against the type's function members.
        /// </summary>
        private void CheckInitializeComponentForImplementors_CSharp(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            try
            {
                Grammar.Parse(ceX);

                List<int> al = Grammar.FindAll("identifier");
                foreach (int iNodeidentifier in al)
                {
                    string sidentifier = Grammar.GetValue(iNodeidentifier);
                    MemberInfo miiX = null;
                    // Finds the first function member with this name. If that member is already
                    // used, the identifier is skipped.
                    foreach (MemberInfo miX in typeinfo.Members)
                    {
                        if (miX.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementFunction)
                        {
                            if (string.Compare(miX.Name, sidentifier, true) == 0)
                            {
                                if (miX.IsUsed)
                                {
                                    break;
                                }
                                else
                                {
                                    miiX = miX;
                                    break;
                                }
                            }
                        }
                    }
                    if (miiX != null)
                    {
                        // Only an identifier whose direct parent is a concatenation assignment
                        // counts. A result of 0 means none was found.
                        int iNodeConcatenationAssignment = Grammar.GetDirectParent(iNodeidentifier, CSharp_SymbolID.ConcatenationAssignment);
                        if (iNodeConcatenationAssignment != 0)
                        {
                            string s1 = Grammar.GetValue(Grammar.GetChild(iNodeConcatenationAssignment,2));
                            // The operator is read from the assignment's second child. Only "+"
                            // marks the handler as used and as an event implementor.
                            if (s1 == "+")
                            {
                                miiX.IsUsed = true;
                                miiX.ImplementorKind |= ImplementorKind.Event;
                            }
                        }
                    }
                }
            }
            catch {}
        }

        /// <summary>
        /// Raises InheritanceFound once for each base type and once for each interface, pairing the
        /// type with that base.
        /// </summary>
        private void ProcessType_ProcessInheritance(TypeInfo typeinfo)
        {
            foreach (EnvDTE.CodeType baseTypeX in typeinfo.Bases)
            {
                MemberInfo mi = new MemberInfo(typeinfo.CodType as EnvDTE.CodeElement, baseTypeX as EnvDTE.CodeElement);
                OnInheritanceFound(new InheritanceFoundEventArgs(mi));
            }
            foreach (EnvDTE.CodeType interfaceTypeX in typeinfo.Interfaces)
            {
                MemberInfo mi = new MemberInfo(typeinfo.CodType as EnvDTE.CodeElement, interfaceTypeX as EnvDTE.CodeElement);
                OnInheritanceFound(new InheritanceFoundEventArgs(mi));
            }
        }
        
        /// <summary>
        /// Raises a DeadCode possible problem for each private, unused member that belongs to this
        /// type. It marks the matching parent member as used for every member from elsewhere that
        /// is used here, then reports all implementors.
        /// </summary>
        private void ProcessType_AnalyzeProblems(TypeInfo parentTypeinfo, TypeInfo typeinfo)
        {
            foreach (MemberInfo miX in typeinfo.Members)
            {
                // Members are matched to this type by full name, so entries from another type go
                // to the else branch.
                if (miX.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
                {
                    if (!miX.IsUsed && miX.IsPrivate)
                    {
                        Problem problem = new Problem(miX, CategoryKind.DeadCode);
                        OnPossibleProblemFound(new PossibleProblemFoundEventArgs(problem));
                    }
                }
                else if (miX.IsUsed)
                {
                    // CodElement equality links the copy to the parent's original. The parent is
                    // processed only after this returns, so the mark counts before the parent
                    // reports its own dead code.
                    foreach (MemberInfo miY in parentTypeinfo.Members)
                    {
                        if (miY.CodElement.Equals(miX.CodElement))
                        {
                            miY.IsUsed = true;
                            break;
                        }
                    }
                }
            }
            // Implementors, including the event handlers marked earlier, are reported after the
            // dead-code pass.
            foreach (MemberInfo miX in typeinfo.Members.FindAll(delegate(MemberInfo m){ return m.IsImplementor; }))
            {
                OnImplementorFound(new ImplementorFoundEventArgs(miX));
            }
        }

        /// <summary>
        /// A property is analyzed through its accessors. Each of the getter and setter present goes
        /// through ProcessFunction, with its stop check and filters.
        /// </summary>
        private void ProcessProperty(EnvDTE.CodeElement ceX, TypeInfo typeinfo)
        {
            EnvDTE.CodeProperty cpX = ceX as EnvDTE.CodeProperty;
            if (cpX != null)
            {
                if (cpX.Getter != null)
                {
                    ProcessFunction((EnvDTE.CodeElement)cpX.Getter, typeinfo);
                }
                if (cpX.Setter != null)
                {
                    ProcessFunction((EnvDTE.CodeElement)cpX.Setter, typeinfo);
                }
            }
        }

        /// <summary>
        /// The single point where a user cancel is detected. Setting the flag here makes every
        /// enclosing loop return. Any failure in the function is swallowed so the walk continues.
        /// </summary>
        private void ProcessFunction(EnvDTE.CodeElement ceX, TypeInfo typeinfo)
        {
            if (SyvoRix.CodeSMART10.Globals.Utils.IsOperationStopRequested())
            {
                // Once set, the flag stays set until the next Init.
                this.m_bOperationStopped = true;
                return;
            }
            try
            {
                if (!CanProcessFunction(ceX)) return;
                if (Utils.Language == utils.VB_LANGUAGE_GUID) ProcessFunction_VB(ceX, typeinfo);
                else if (Utils.Language == utils.CS_LANGUAGE_GUID) ProcessFunction_CSharp(ceX, typeinfo);
            }
            catch {}
        }

        /// <summary>
        /// The C# method engine fills Problems and PossibleProblems. These are forwarded to
        /// ProblemFound and PossibleProblemFound before the engine is disposed.
        /// </summary>
        private void ProcessFunction_CSharp(EnvDTE.CodeElement ceX, TypeInfo typeinfo)
        {
            using (MethodEngine eng = new MethodEngine())
            {
                eng.Process_CSharp(typeinfo, ceX);
                foreach (Problem problem in eng.Problems)
                {
                    OnProblemFound(new ProblemFoundEventArgs(problem));
                }
                foreach (Problem problem in eng.PossibleProblems)
                {
                    OnPossibleProblemFound(new PossibleProblemFoundEventArgs(problem));
                }
            }
        }

        /// <summary>
        /// Same as the C# path, using the Visual Basic processing of the engine.
        /// </summary>
        private void ProcessFunction_VB(EnvDTE.CodeElement ceX, TypeInfo typeinfo)
        {
            using (MethodEngine eng = new MethodEngine())
            {
                eng.Process_VB(typeinfo, ceX);
                foreach (Problem problem in eng.Problems)
                {
                    OnProblemFound(new ProblemFoundEventArgs(problem));
                }
                foreach (Problem problem in eng.PossibleProblems)
                {
                    OnPossibleProblemFound(new PossibleProblemFoundEventArgs(problem));
                }
            }
        }
        
        /// <summary>
        /// Finds identical initializer expressions used by local constants across the type that do
        /// not match a key in the type's constants. It reports one Optimization code 7 problem per
        /// repeated expression. For example, locals a, b and c all set to "42" give one problem
        /// built from a, named "42", with ", b" and then ", c" appended to AdditionalInfo.
        /// </summary>
        private void AnalyzeLocalConstants(TypeInfo typeinfo)
        {
            if (!Options.Optimization.LocalConstantsPromoting) return;
            Dictionary<string, LocalInfo> localInfos = new Dictionary<string, LocalInfo>();
            Dictionary<string, Problem> dProblems = new Dictionary<string, Problem>();
            
            foreach (LocalInfo localX in typeinfo.LocalConsts)
            {
                // Expressions already present among the type's constants are skipped.
                if (!typeinfo.Constants.ContainsKey(localX.InitExpr))
                {
                    if (!localInfos.ContainsKey(localX.InitExpr))
                    {
                        // The first local with a given expression is kept and reported only if a
                        // second one appears.
                        localInfos.Add(localX.InitExpr, localX);
                    }
                    else
                    {
                        // The problem is created on the second occurrence and reused for each
                        // occurrence after that.
                        if (!dProblems.ContainsKey(localX.InitExpr))
                        {
                            LocalInfo localY = localInfos[localX.InitExpr];
                            Problem pr = new Problem(localY, CategoryKind.Optimization, 7, localY.CodElement.Name);
                            pr.Name = localY.InitExpr;
                            dProblems.Add(localY.InitExpr, pr);
                        }
                        Problem pr2 = dProblems[localX.InitExpr];
                        pr2.AdditionalInfo = pr2.AdditionalInfo + ", " + localX.CodElement.Name;
                    }
                }
            }
            // Problems are raised only after all locals are grouped, so each one carries every
            // name.
            foreach (Problem problem in dProblems.Values)
            {
                OnProblemFound(new ProblemFoundEventArgs(problem));
            }
        }
        
        /// <summary>
        /// Fields go to the FieldEngine for the current language. Any failure is swallowed so the
        /// remaining members are still processed.
        /// </summary>
        private void ProcessVariable(EnvDTE.CodeElement ceX, TypeInfo typeinfo)
        {
            try
            {
                if (Utils.Language == utils.VB_LANGUAGE_GUID)
                {
                    ProcessVariable_VB(typeinfo, ceX);
                }
                else if (Utils.Language == utils.CS_LANGUAGE_GUID)
                {
                    ProcessVariable_CSharp(typeinfo, ceX);
                }
            }
            catch {}
        }
        
        /// <summary>
        /// Only the engine's Problems are forwarded. The field engine is not asked for possible
        /// problems.
        /// </summary>
        private void ProcessVariable_VB(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            using (FieldEngine eng = new FieldEngine())
            {
                eng.Process_VB(typeinfo, ceX);
                foreach (Problem problem in eng.Problems)
                {
                    OnProblemFound(new ProblemFoundEventArgs(problem));
                }
            }
        }
        
        private void ProcessVariable_CSharp(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            using (FieldEngine eng = new FieldEngine())
            {
                eng.Process_CSharp(typeinfo, ceX);
                foreach (Problem problem in eng.Problems)
                {
                    OnProblemFound(new ProblemFoundEventArgs(problem));
                }
            }
        }

        /// <summary>
        /// Selects the private, unused members that nested types may still mark as used.
        /// </summary>
        private bool NotUsedPredicate(MemberInfo element)
        {
            return element.IsPrivate && !element.IsUsed;
        }
        
        
        #region Event helpers

            // #{ Event - implementor
            public event EventHandler<ImplementorFoundEventArgs> ImplementorFound;
            protected virtual void OnImplementorFound(ImplementorFoundEventArgs e)
            {
                // With no subscriber the finding is dropped. Each helper checks for null before
                // raising.
                if (ImplementorFound != null) ImplementorFound(this, e);
            }

            // #} Event - implementor
        
            // #{ Event - inheritance
            public event EventHandler<InheritanceFoundEventArgs> InheritanceFound;
            protected virtual void OnInheritanceFound(InheritanceFoundEventArgs e)
            {
                if (InheritanceFound != null) InheritanceFound(this, e);
            }

            // #} Event - inheritance
        
            // #{ Event - possible problem
            public event EventHandler<PossibleProblemFoundEventArgs> PossibleProblemFound;
            protected virtual void OnPossibleProblemFound(PossibleProblemFoundEventArgs e)
            {
                if (PossibleProblemFound != null) PossibleProblemFound(this, e);
            }

            // #} Event - possible problem
        
            // #{ Event - problem
            public event EventHandler<ProblemFoundEventArgs> ProblemFound;
            protected virtual void OnProblemFound(ProblemFoundEventArgs e)
            {
                if (ProblemFound != null) ProblemFound(this, e);
            }

            // #} Event - problem
        #endregion // Event helpers

        #region new code
        
            #region Refresh & ShutdownStatusBar & Estractions
            private int EstimateProject(EnvDTE.Project prjX)
            {
                // Any failure while counting yields 0, so a broken project never blocks the
                // estimate for the others.
                try
                {
                    if (!this.CanProcessProject(prjX)) return 0;
                    return this.EstimateProjectItems(prjX.ProjectItems);
                }
                catch 
                {
                    return 0;
                }
            }

            /// <summary>
            /// Mirrors the walk in ProcessProjectItems. It counts one per item, folders included,
            /// adds each folder's children, and adds nested projects through EstimateProject. For
            /// example, a folder holding two files counts 3.
            /// </summary>
            private int EstimateProjectItems(EnvDTE.ProjectItems piXs)
            {
                int iResult = 0;
                foreach (EnvDTE.ProjectItem piX in piXs)
                {
                    if (piX.SubProject != null)
                    {
                        iResult += EstimateProject(piX.SubProject);
                    }
                    else
                    {
                        // The same ownership test as in processing, so items that are not walked
                        // are not counted.
                        if (piX.Collection.Equals(piXs))
                        {
                            if (piX.ProjectItems != null)
                            {
                                try
                                {
                                    // A failure inside a folder drops only that folder's children.
                                    // The folder itself is still counted below.
                                    iResult += EstimateProjectItems(piX.ProjectItems);
                                }
                                catch {}
                            }
                            iResult++;
                        }
                    }
                }
                return iResult;
            }

            /// <summary>
            /// Analyzes the first project selected in Solution Explorer, normally a solution
            /// folder, which reaches its nested projects through SubProject.
            /// </summary>
            public void AnalyzeSolutionFolder()
            {
                EnvDTE.Project prjX = null;
                // No emptiness check is made, so this entry point expects at least one selected
                // item.
                prjX = (EnvDTE.Project)((object[])Utils.DteMain.ActiveSolutionProjects)[0];
                InitStatusBar(EstimateProject(prjX), "Estimating...");
                ProcessProject(prjX);
                this.ShutdownStatusBar();
            }

            public void RefreshSolutionFolder()
            {
                // Same flow as AnalyzeSolutionFolder, with the target supplied by DataUtils.
                EnvDTE.Project prjX = DataUtils.GetRefreshData_Project();
                InitStatusBar(EstimateProject(prjX), "Estimating...");
                ProcessProject(prjX);
                ShutdownStatusBar();
            }

        #endregion

        #endregion

        #endregion // Methods - private

        // #} Methods - private

    }
}
