/*
 * Runs a code analysis over the scope set in Options.Scope and turns the engine's raw findings
 * into the problems it reports. Parse creates a new Analyzer and subscribes to its four events.
 * The handlers collect implementors and inheritances by full name, possible problems by key and
 * general problems in a list, with problems first passing the option filters. After the run, the
 * finally block unsubscribes and shuts the engine down, then runs four steps in order: it clears
 * possible problems that the collected implementors, inheritances or XAML references explain,
 * clears those in generated files, raises ProblemFound for what remains and closes hidden
 * documents. Init must be called before Parse so the shared grammar is set.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using EnvDTE;
using EnvDTE80;
using QuadaRo;
using System.Windows.Forms;
using SyvoRix.CodeSMART10.Globals;
using SyvoRix.VS10X.Common;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    class AnalyzerWrapper
    {
        /// <summary>
        /// Static, so Init on any instance sets the grammar for every instance; Parse hands it to
        /// each new Analyzer, and Shutdown sets it to null.
        /// </summary>
        private static CGrammar m_grammar;
        /// <summary>
        /// Problems from the engine's ProblemFound that passed CanAddProblem; they are raised as
        /// they are, after the possible problems, and duplicates are kept.
        /// </summary>
        private ArrayList generals;
        /// <summary>
        /// Implementing members keyed by full name, where the first one found wins; PostProcessing
        /// uses them to suppress parameter, coupling, complexity and some standards problems on
        /// those members.
        /// </summary>
        private Dictionary<string, IElement> implementors;
        /// <summary>
        /// Elements keyed by full name that the engine reported as inherited; a dead class or
        /// interface found here is not reported.
        /// </summary>
        private Dictionary<string, IElement> inheritances;
        /// <summary>
        /// Problems that may still be dropped, keyed by Utils.GetKey so a second report with the
        /// same key is ignored; only entries still marked CanBeReported after PostProcessing and
        /// FilterProblems are raised.
        /// </summary>
        private Dictionary<string, IProblem> possibleProblems;
        /// <summary>
        /// Created on the first XAML code-behind method check and then kept for the life of this
        /// wrapper, across Parse calls.
        /// </summary>
        private CGrammar _xamlGrammar = null;
        /// <summary>
        /// Name of the XAML item whose text _xamlGrammar last parsed, so consecutive dead methods
        /// from the same item skip reparsing; Parse does not reset it.
        /// </summary>
        private string _lastParsedXamlFile = string.Empty;

        #region Public

        public event EventHandler<ProblemFoundEventArgs> ProblemFound;

        protected virtual void OnProblemFound(ProblemFoundEventArgs e)
        {
            if (ProblemFound != null) ProblemFound(this, e);
        }

        public void Init(CGrammar _grammar)
        {
            m_grammar = _grammar;
        }

        public void Shutdown()
        {
            m_grammar = null;
        }

        /// <summary>
        /// Runs one analysis or refresh for the scope in Options.Scope; the scope argument only
        /// chooses between the analyze and the refresh calls. All four collections are replaced at
        /// the start, so results never carry over between calls. An error is shown to the user and
        /// the finally block still runs, so problems collected before the error are still
        /// post-processed and raised.
        /// </summary>
        public void Parse(OperationScope scope)
        {
            Analyzer engine = new Analyzer();

            try
            {
                implementors = new Dictionary<string, IElement>();
                inheritances = new Dictionary<string, IElement>();
                possibleProblems = new Dictionary<string, IProblem>();
                generals = new ArrayList();

                engine.Init(m_grammar);
                ConnectToEvents(engine);

                // Refresh data is saved only before a fresh analysis, not before a refresh.
                if (scope != OperationScope.scopeRefresh)
                {
                    DataUtils.SaveRefreshData();
                    // A scope outside these five cases runs nothing, and the finally block then
                    // raises nothing because the new collections are empty.
                    switch (Options.Scope)
                    {
                        case OperationScope.scopeMethod: engine.AnalyzeMethod(); break;
                        case OperationScope.scopeDocument: engine.AnalyzeDocument(); break;
                        case OperationScope.scopeProject: engine.AnalyzeProject(); break;
                        case OperationScope.scopeSolutionFolder: engine.AnalyzeSolutionFolder(); break;
                        case OperationScope.scopeSolution: engine.AnalyzeSolution(); break;
                    }
                }
                else
                {
                    switch (Options.Scope)
                    {
                        case OperationScope.scopeMethod: engine.RefreshMethod(); break;
                        case OperationScope.scopeDocument: engine.RefreshDocument(); break;
                        case OperationScope.scopeProject: engine.RefreshProject(); break;
                        case OperationScope.scopeSolutionFolder: engine.RefreshSolutionFolder(); break;
                        case OperationScope.scopeSolution: engine.RefreshSolution(); break;
                    }
                }
            }
            catch (Exception ex)
            {
                SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Error while analyzing code.", ex);
            }
            finally
            {
                // The engine is detached and shut down before results are processed.
                // PostProcessing must come before FilterProblems and DumpProblems, because both
                // read the CanBeReported flags it clears.
                DisconnectFromEvents(engine);
                engine.Shutdown();
                engine = null;
                PostProcessing();
                FilterProblems();
                DumpProblems();
                CloseAllHiddenDocuments();
            }
        }

        /// <summary>
        /// Walks the DTE documents from last to first and closes each one whose active window is
        /// hidden, saving changes. Going backwards keeps the lower indexes valid as documents
        /// close, and a failure on one document is ignored so the loop goes on.
        /// </summary>
        void CloseAllHiddenDocuments()
        {
            try
            {
                EnvDTE.Window window = null;
                for (int i = Utils.DteMain.Documents.Count; i > 0; i--)
                {
                    try
                    {
                        window = null;
                        window = Utils.DteMain.Documents.Item(i).ActiveWindow;
                        if (window != null && window.Visible == false)
                        {
                            window.Close(vsSaveChanges.vsSaveChangesYes);
                        }
                    }
                    catch { }
                }
            }
            catch { }
        }

        #endregion Public

        #region Callbacks

        private void ConnectToEvents(Analyzer engine)
        {
            engine.ImplementorFound += new EventHandler<ImplementorFoundEventArgs>(engine_ImplementorFound);
            engine.InheritanceFound += new EventHandler<InheritanceFoundEventArgs>(engine_InheritanceFound);
            engine.PossibleProblemFound += new EventHandler<PossibleProblemFoundEventArgs>(engine_PossibleProblemFound);
            engine.ProblemFound += new EventHandler<ProblemFoundEventArgs>(engine_ProblemFound);
        }

        /// <summary>
        /// Removal works because delegates for the same instance method on the same target compare
        /// equal, so these new delegates remove the ones ConnectToEvents added.
        /// </summary>
        private void DisconnectFromEvents(Analyzer engine)
        {
            engine.ImplementorFound -= new EventHandler<ImplementorFoundEventArgs>(engine_ImplementorFound);
            engine.InheritanceFound -= new EventHandler<InheritanceFoundEventArgs>(engine_InheritanceFound);
            engine.PossibleProblemFound -= new EventHandler<PossibleProblemFoundEventArgs>(engine_PossibleProblemFound);
            engine.ProblemFound -= new EventHandler<ProblemFoundEventArgs>(engine_ProblemFound);
        }

        /// <summary>
        /// Keeps the first possible problem for each key; later ones with the same key, any that
        /// fail CanAddProblem and any that throw are dropped.
        /// </summary>
        void engine_PossibleProblemFound(object sender, PossibleProblemFoundEventArgs e)
        {
            try
            {
                if (!CanAddProblem(e.problem)) return;

                if (!possibleProblems.ContainsKey(Utils.GetKey(e.problem)))
                {
                    possibleProblems.Add(Utils.GetKey(e.problem), e.problem);
                }
            }
            catch { }
        }

        /// <summary>
        /// Drops problems from generated items that cannot be found, then applies the dead-code
        /// options. With DeadCode.Analyze off, every dead-code problem is dropped; otherwise each
        /// kind has its own switch, and kinds not listed pass. Problems of other categories pass
        /// once the project item check succeeds.
        /// </summary>
        private bool CanAddProblem(IProblem problem)
        {
            if (!IsProjectItemOK(problem)) return false;

            if (problem.Category == CategoryKind.DeadCode)
            {
                if (Options.DeadCode.Analyze == false) return false;

                switch (problem.Kind)
                {
                    case (int)DeadCodeKind.API:
                        if (!Options.DeadCode.API) return false; break;
                    case (int)DeadCodeKind.Method:
                        if (!Options.DeadCode.Method) return false; break;
                    case (int)DeadCodeKind.LocalVar:
                    case (int)DeadCodeKind.LocalConst:
                        if (!Options.DeadCode.Local) return false; break;
                    case (int)DeadCodeKind.Var:
                    case (int)DeadCodeKind.Const:
                        if (!Options.DeadCode.TypeField) return false; break;
                    case (int)DeadCodeKind.Class:
                        if (!Options.DeadCode.Class) return false; break;
                    case (int)DeadCodeKind.Delegate:
                        if (!Options.DeadCode.Delegate) return false; break;
                    case (int)DeadCodeKind.EnumItem:
                    case (int)DeadCodeKind.Enum:
                        if (!Options.DeadCode.Enum) return false; break;
                    case (int)DeadCodeKind.Event:
                        if (!Options.DeadCode.Event) return false; break;
                    case (int)DeadCodeKind.Interface:
                        if (!Options.DeadCode.Interface) return false; break;
                    case (int)DeadCodeKind.Param:
                        if (!Options.DeadCode.Param) return false; break;
                    case (int)DeadCodeKind.Property:
                        if (!Options.DeadCode.Prop) return false; break;
                    case (int)DeadCodeKind.Struct:
                        if (!Options.DeadCode.Struct) return false; break;
                }
            }

            return true;
        }

        /// <summary>
        /// Items whose lowercased name contains .g., as in MainWindow.g.cs, are kept only if the
        /// solution can find a project item for their first file name. Any exception, for example
        /// from a problem with no code element, rejects the problem; all other items pass.
        /// </summary>
        private bool IsProjectItemOK(IProblem problem)
        {
            try
            {
                EnvDTE.ProjectItem pi = problem.CodeElement.ProjectItem;
                if (pi.Name.ToLower().Contains(".g."))//for .g.cs and .g.vb items
                {
                    EnvDTE.ProjectItem pi2 = Utils.DteMain.Solution.FindProjectItem(pi.get_FileNames(1));
                    return (pi2 != null);
                }
            }
            catch { return false; }

            return true;
        }

        /// <summary>
        /// The first element reported for a full name wins; duplicates and errors are ignored.
        /// </summary>
        void engine_ImplementorFound(object sender, ImplementorFoundEventArgs e)
        {
            try
            {
                if (!implementors.ContainsKey(e.element.CodElement.FullName))
                {
                    implementors.Add(e.element.CodElement.FullName, e.element);
                }
            }
            catch { }
        }

        void engine_InheritanceFound(object sender, InheritanceFoundEventArgs e)
        {
            try
            {
                if (!inheritances.ContainsKey(e.element.CodElement.FullName))
                {
                    inheritances.Add(e.element.CodElement.FullName, e.element);
                }
            }
            catch { }
        }

        /// <summary>
        /// There is no key check here, so a problem reported twice by the engine is also raised
        /// twice.
        /// </summary>
        void engine_ProblemFound(object sender, ProblemFoundEventArgs e)
        {
            try
            {
                if (!CanAddProblem(e.problem)) return;

                generals.Add(e.problem);
            }
            catch { }
        }

        #endregion Callbacks

        /// <summary>
        /// Only narrows the results. Possible problems in items whose lowercased name ends with
        /// .generated.cs or .generated.vb are marked as not reportable. If the item name cannot be
        /// read it stays empty, and the problem is left as it is.
        /// </summary>
        private void FilterProblems()
        {
            foreach (IProblem o in possibleProblems.Values)
            {
                if (o.CanBeReported)
                {
                    string projectItemName = string.Empty;
                    try
                    {
                        projectItemName = o.CodeElement.ProjectItem.Name.ToLower();
                    }
                    catch { }
                    if (projectItemName.EndsWith(".generated.cs") || projectItemName.EndsWith(".generated.vb"))
                    {
                        o.CanBeReported = false;
                    }
                }
            }
        }

        /// <summary>
        /// Raises ProblemFound for each possible problem still marked reportable, in dictionary
        /// order, then for each general problem in the order it arrived; general problems get no
        /// filtering here.
        /// </summary>
        private void DumpProblems()
        {
            foreach (IProblem o in possibleProblems.Values)
            {
                if (o.CanBeReported)
                {
                    OnProblemFound(new ProblemFoundEventArgs(o));
                }
            }
            foreach (IProblem o in generals)
            {
                OnProblemFound(new ProblemFoundEventArgs(o));
            }
        }

        /// <summary>
        /// Clears CanBeReported on possible problems that other findings explain. It never sets the
        /// flag back to true, so a problem cleared here stays cleared.
        /// </summary>
        private void PostProcessing()
        {
            foreach (IProblem o in possibleProblems.Values)
            {
                switch (o.Category)
                {
                    case CategoryKind.DeadCode:
                        switch (o.Kind)
                        {
                            // A dead parameter is suppressed when its member was collected as an
                            // implementor.
                            case (int)DeadCodeKind.Param:
                                {
                                    if (implementors.ContainsKey(o.CodeElement.FullName))
                                    {
                                        o.CanBeReported = false;
                                    }
                                }
                                break;
                            // A dead class or interface is suppressed when it was reported as
                            // inherited.
                            case (int)DeadCodeKind.Interface:
                            case (int)DeadCodeKind.Class:
                                {
                                    if (inheritances.ContainsKey(o.CodeElement.FullName))
                                    {
                                        o.CanBeReported = false;
                                    }
                                }
                                break;
                            // A dead method in a .xaml.cs or .xaml.vb item is suppressed when its
                            // parent XAML item has an attribute whose value is the method's name,
                            // such as a handler set in markup.
                            case (int)DeadCodeKind.Method:
                                {
                                    EnvDTE.ProjectItem pi = o.CodeElement.ProjectItem;
                                    string sPiName = pi.Name.ToLower();
                                    if (sPiName.EndsWith(".xaml.cs") || sPiName.EndsWith(".xaml.vb"))
                                    {
                                        EnvDTE.ProjectItem piParent = pi.Collection.Parent as EnvDTE.ProjectItem;
                                        if (piParent != null)
                                        {
                                            if (_xamlGrammar == null)
                                            {
                                                _xamlGrammar = new CGrammar();
                                                _xamlGrammar.Init();
                                                _xamlGrammar.SetGrammar("XAML");
                                            }

                                            // Reparses only when the parent item's name differs
                                            // from the last one parsed. If opening fails, the
                                            // error is logged and _lastParsedXamlFile is left
                                            // unchanged.
                                            if (!piParent.Name.Equals(_lastParsedXamlFile))
                                            {
                                                EnvDTE.TextDocument doc = null;
                                                try
                                                {
                                                    piParent.Open(EnvDTE.Constants.vsViewKindPrimary);
                                                    doc = piParent.Document.Object("") as EnvDTE.TextDocument;
                                                }
                                                catch (Exception ex)
                                                {
                                                    Xout.LogExc("Getting TextDocument from pi", ex);
                                                }

                                                if (doc != null)
                                                {
                                                    EditPoint startPoint = doc.StartPoint.CreateEditPoint();
                                                    EditPoint endPoint = doc.EndPoint.CreateEditPoint();
                                                    string s = startPoint.GetText(endPoint);

                                                    _lastParsedXamlFile = piParent.Name;
                                                    _xamlGrammar.ParseText(s);
                                                }
                                            }

                                            // Example: for a method named Button_Click the search
                                            // text is attr_value = "Button_Click"; a nonzero
                                            // FindNext result counts as a match, and the method is
                                            // not reported.
                                            string sSearch = "attr_value = \"" + o.CodeElement.Name + "\"";
                                            int idxSearch = _xamlGrammar.StartSearch(sSearch);
                                            int result = _xamlGrammar.FindNext(idxSearch);
                                            _xamlGrammar.EndSearch(idxSearch);
                                            if (result != 0)
                                            {
                                                o.CanBeReported = false;
                                            }
                                        }
                                    }
                                }
                                break;
                            default:
                                break;
                        }
                        break;
                    // For potential problems, complexity and standards, only problems on members
                    // collected as implementors are looked at, and only the listed kinds are
                    // suppressed.
                    case CategoryKind.PotentialProblems:
                        if (implementors.ContainsKey(o.CodeElement.FullName))
                        {
                            switch (o.Kind)
                            {
                                case (int)ProblemKind.pkUnconditionalAssignment:
                                    o.CanBeReported = false;
                                    break;
                                default:
                                    break;
                            }
                        }
                        break;
                    case CategoryKind.CodeComplexity:
                        if (implementors.ContainsKey(o.CodeElement.FullName))
                        {
                            switch (o.Kind)
                            {
                                case (int)ProblemKind.pkHighClassCoupling:
                                    o.CanBeReported = false;
                                    break;
                                // Cyclomatic complexity is suppressed only when the implementor's
                                // ImplementorKind flags include Interface.
                                case (int)CodeComplexityKind.CyclomaticComplexity:
                                    if (((implementors[o.CodeElement.FullName] as MemberInfo).ImplementorKind & ImplementorKind.Interface) == ImplementorKind.Interface)
                                    {
                                        o.CanBeReported = false;
                                    }
                                    break;
                                default: break;
                            }
                        }
                        break;
                    case CategoryKind.Standards:
                        if (implementors.ContainsKey(o.CodeElement.FullName))
                        {
                            switch (o.Kind)
                            {
                                case (int)ProblemKind.pkUnusedParameterizedCatchClause:
                                    o.CanBeReported = false;
                                    break;
                                case (int)ProblemKind.pkUseVerbatimStringLiteralInFilePath:
                                    o.CanBeReported = false;
                                    break;
                                default:
                                    break;
                            }
                        }
                        break;
                    default:
                        break;
                }
            }
        }
    }
}
