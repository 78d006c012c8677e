/*
 * Runs one code-analysis pass over the part of the solution chosen in Options.Scope and collects
 * what the analysis engine reports. It then drops findings that the options or the engine's
 * cross-reference results rule out, and raises ProblemFound for each problem that remains. Parse
 * creates an Analyzer and hooks its four events to handlers that fill per-run dictionaries and a
 * list, then starts either a fresh analysis or a refresh. In its finally block Parse unhooks the
 * engine, shuts it down, runs PostProcessing and then DumpProblems. PostProcessing clears
 * CanBeReported using the implementor and inheritance maps, so it must run after the engine has
 * finished and before DumpProblems reads that flag. The grammar given to Init is held in a static
 * field, so every instance shares it and it must be set before Parse.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using EnvDTE;
using LordaRex;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer 
{
    /// <summary>
    /// Sits between the analysis engine and the subscribers of ProblemFound. Each Parse call starts
    /// with empty collections, so results never carry over from one run to the next.
    /// </summary>
    internal class AnalyzerWrapper
    {
        /// <summary>
        /// Passed to every engine that Parse creates. Because the field is static, calling Init or
        /// Shutdown on any instance changes it for all instances.
        /// </summary>
        private static LordaRex.CGrammar m_grammar;

        private Dictionary<string, IElement> possibleDeadCodes;
        /// <summary>
        /// Elements reported by ImplementorFound, keyed by the code element's FullName.
        /// PostProcessing uses membership in this map to hide several problem kinds.
        /// </summary>
        private Dictionary<string, IElement> implementors;
        /// <summary>
        /// Elements reported by InheritanceFound, keyed by FullName. A class or interface whose
        /// name is present here is not reported as dead code.
        /// </summary>
        private Dictionary<string, IElement> inheritances;
        /// <summary>
        /// Possible problems keyed by Utils.GetKey, so a second report with the same key is
        /// ignored. Each one is raised only if CanBeReported is still set after PostProcessing.
        /// </summary>
        private Dictionary<string, IProblem> possibleProblems;
        /// <summary>
        /// Problems from the engine's ProblemFound event, kept in arrival order without
        /// de-duplication. DumpProblems raises every one of them.
        /// </summary>
        private ArrayList generals;

        public event EventHandler<ProblemFoundEventArgs> ProblemFound;
        /// <summary>
        /// Raises ProblemFound with this wrapper as the sender, and does nothing when there are no
        /// subscribers.
        /// </summary>
        protected virtual void OnProblemFound(ProblemFoundEventArgs e)
        {
            if (ProblemFound != null)
            {
                ProblemFound(this, e);
            }
        }


        /// <summary>
        /// Stores the shared grammar for later Parse calls, so it must be called before Parse.
        /// </summary>
        public void Init(LordaRex.CGrammar _grammar)
        {
            m_grammar = _grammar;
        }

        /// <summary>
        /// Clears the shared grammar; a Parse call made after this hands null to engine.Init.
        /// </summary>
        public void Shutdown()
        {
            m_grammar = null;
        }


        /// <summary>
        /// The scope argument only decides between analysing and refreshing; which part of the
        /// solution is covered comes from Options.Scope. Any exception is shown through
        /// Utils.ExceptionMessage. The finally block still post-processes and reports whatever was
        /// collected before the failure.
        /// </summary>
        public void Parse(OperationScope scope)
        {
            Analyzer engine = new Analyzer();

            try
            {
                // The collections are replaced before the engine is hooked up, so the handlers
                // only ever fill this run's collections.
                possibleDeadCodes = new Dictionary<string, IElement>();
                implementors = new Dictionary<string, IElement>();
                inheritances = new Dictionary<string, IElement>();
                possibleProblems = new Dictionary<string, IProblem>();
                generals = new ArrayList();

                engine.Init(m_grammar);
                // Results arrive only through these events, so the handlers must be attached
                // before any Analyze or Refresh call.
                ConnectToEvents(engine);

                if(scope != OperationScope.scopeRefresh)
                {
                	// Refresh data is saved only for a fresh analysis; a refresh run skips this
                	// step.
                	DataUtils.SaveRefreshData();
                    // A scope value outside these five cases runs nothing, so the collections stay
                    // empty and no problems are raised.
                    switch (Options.Scope)
                    {
                        case(OperationScope.scopeMethod):
                            engine.AnalyzeMethod();
                            break;
                        case(OperationScope.scopeDocument):
                            engine.AnalyzeDocument();
                            break;
                        case(OperationScope.scopeProject):
                            engine.AnalyzeProject();
                            break;
                        case(OperationScope.scopeSolutionFolder):
                            engine.AnalyzeSolutionFolder();
                            break;
                        case(OperationScope.scopeSolution):
                            engine.AnalyzeSolution();
                            break;
                    }
                }
                else
                {
                    switch (Options.Scope)
                    {
                        case(OperationScope.scopeMethod):
                            engine.RefreshMethod();
                            break;
                        case(OperationScope.scopeDocument):
                            engine.RefreshDocument();
                            break;
                        case(OperationScope.scopeProject):
                            engine.RefreshProject();
                            break;
                        case(OperationScope.scopeSolutionFolder):
                            engine.RefreshSolutionFolder();
                            break;
                        case(OperationScope.scopeSolution):
                            engine.RefreshSolution();
                            break;
                    }
                }
            }
            catch(Exception exc)
            {
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Error while analyzing code.", exc);
            }
            finally
            {
                // The handlers are removed before the engine is shut down, so post-processing
                // works only on data that has already been collected. Suppression must come before
                // dumping, because DumpProblems checks CanBeReported.
                DisconnectFromEvents(engine);
                engine.Shutdown();
                engine = null;

                PostProcessing();
                DumpProblems();

                // Hidden documents are closed last, after all problems have been raised.
                CloseAllHiddenDocuments();
            }
        }

        /// <summary>
        /// Closes each open document whose active window is not visible, saving its changes. The
        /// loop counts from Count down to 1 because DTE collections start at 1 and closing a
        /// document removes it; counting upward would skip the item that follows each closed one. A
        /// failure on one document is ignored and the loop moves on, and a failure reading the
        /// collection itself ends the method quietly.
        /// </summary>
        private void CloseAllHiddenDocuments()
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

                        if ((window != null) && !window.Visible)
                        {
                            window.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes);
                        }
                    }
                    catch
                    {
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Subscribes the four engine events; DisconnectFromEvents undoes exactly these
        /// subscriptions.
        /// </summary>
        private void ConnectToEvents(Analyzer engine)
        {
            engine.ImplementorFound += new System.EventHandler<ImplementorFoundEventArgs>(engine_ImplementorFound);
            engine.InheritanceFound += new System.EventHandler<InheritanceFoundEventArgs>(engine_InheritanceFound);
            engine.PossibleProblemFound += new System.EventHandler<PossibleProblemFoundEventArgs>(engine_PossibleProblemFound);
            engine.ProblemFound += new System.EventHandler<ProblemFoundEventArgs>(engine_ProblemFound);
        }

        /// <summary>
        /// Removing a newly built delegate works because delegates for the same method on the same
        /// target compare equal.
        /// </summary>
        private void DisconnectFromEvents(Analyzer engine)
        {
            engine.ImplementorFound -= new System.EventHandler<ImplementorFoundEventArgs>(engine_ImplementorFound);
            engine.InheritanceFound -= new System.EventHandler<InheritanceFoundEventArgs>(engine_InheritanceFound);
            engine.PossibleProblemFound -= new System.EventHandler<PossibleProblemFoundEventArgs>(engine_PossibleProblemFound);
            engine.ProblemFound -= new System.EventHandler<ProblemFoundEventArgs>(engine_ProblemFound);
        }

        /// <summary>
        /// Applies the CanAddProblem filter, then keeps only the first problem for each GetKey
        /// value. Any exception drops the problem silently.
        /// </summary>
        private void engine_PossibleProblemFound(object sender, PossibleProblemFoundEventArgs e)
        {
            try
            {
                if (!CanAddProblem(e.problem))
                {
                    return;
                }

                if (!possibleProblems.ContainsKey(Utils.GetKey(e.problem)))
                {
                    possibleProblems.Add(Utils.GetKey(e.problem), e.problem);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Returns false when the project item check fails. A dead-code problem also needs both the
        /// master Analyze switch and the option for its kind to be on; for example, a LocalConst
        /// problem is rejected while Options.DeadCode.Local is off. Dead-code kinds not listed in
        /// the switch, and problems of every other category, pass.
        /// </summary>
        private bool CanAddProblem(IProblem problem)
        {
            if (!IsProjectItemOK(problem))
            {
                return false;
            }

            if (problem.Category == CategoryKind.DeadCode)
            {
                if (!Options.DeadCode.Analyze)
                {
                    return false;
                }

                switch (problem.Kind)
                {
                    case ((int)DeadCodeKind.API):
                        if (!Options.DeadCode.API)
                        {
                            return false;
                        }
                        break;
                    case ((int)DeadCodeKind.Method):
                        if (!Options.DeadCode.Method)
                        {
                            return false;
                        }
                        break;
                    case ((int)DeadCodeKind.LocalVar):
                    case ((int)DeadCodeKind.LocalConst):
                        if (!Options.DeadCode.Local)
                        {
                            return false;
                        }
                        break;
                    case ((int)DeadCodeKind.Var):
                    case ((int)DeadCodeKind.Const):
                        if (!Options.DeadCode.TypeField)
                        {
                            return false;
                        }
                        break;
                    case ((int)DeadCodeKind.Class):
                        if (!Options.DeadCode.Class)
                        {
                            return false;
                        }
                        break;
                    case ((int)DeadCodeKind.Delegate):
                        if (!Options.DeadCode.Delegate)
                        {
                            return false;
                        }
                        break;
                    case ((int)DeadCodeKind.Enum):
                    case ((int)DeadCodeKind.EnumItem):
                        if (!Options.DeadCode.Enum)
                        {
                            return false;
                        }
                        break;
                    case ((int)DeadCodeKind.Event):
                        if (!Options.DeadCode.Event)
                        {
                            return false;
                        }
                        break;
                    case ((int)DeadCodeKind.Interface):
                        if (!Options.DeadCode.Interface)
                        {
                            return false;
                        }
                        break;
                    case ((int)DeadCodeKind.Param):
                        if (!Options.DeadCode.Param)
                        {
                            return false;
                        }
                        break;
                    case ((int)DeadCodeKind.Property):
                        if (!Options.DeadCode.Prop)
                        {
                            return false;
                        }
                        break;
                    case ((int)DeadCodeKind.Struct):
                        if (!Options.DeadCode.Struct)
                        {
                            return false;
                        }
                        break;
                }
            }

            return true;
        }

        /// <summary>
        /// When the item's lower-cased name contains ".g.", the problem is accepted only if the
        /// solution can find a project item by the item's first file name (FileNames starts at
        /// index 1). Other items are accepted. Any exception, such as one from an element with no
        /// project item, rejects the problem.
        /// </summary>
        private bool IsProjectItemOK(IProblem problem)
        {
            try
            {
                EnvDTE.ProjectItem projectItem = problem.CodElement.ProjectItem;

                if (projectItem.Name.ToLower().Contains(".g."))
                {
                    EnvDTE.ProjectItem foundPrjItem = Utils.DteMain.Solution.FindProjectItem(projectItem.FileNames[1]);

                    return (foundPrjItem != null);
                }
            }
            catch
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Keeps the first element for each FullName; later duplicates and any errors are ignored.
        /// </summary>
        private void engine_ImplementorFound(object sender, ImplementorFoundEventArgs e)
        {
            try
            {
                if (!implementors.ContainsKey(e.element.CodElement.FullName))
                {
                    implementors.Add(e.element.CodElement.FullName, e.element);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Keeps the first element for each FullName; later duplicates and any errors are ignored.
        /// </summary>
        private void engine_InheritanceFound(object sender, InheritanceFoundEventArgs e)
        {
            try
            {
                if (!inheritances.ContainsKey(e.element.CodElement.FullName))
                {
                    inheritances.Add(e.element.CodElement.FullName, e.element);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Uses the same filter as possible problems but keeps duplicates.
        /// </summary>
        private void engine_ProblemFound(object sender, ProblemFoundEventArgs e)
        {
            try
            {
                if (!CanAddProblem(e.problem))
                {
                    return;
                }

                generals.Add(e.problem);
            }
            catch
            {
            }
        }


        /// <summary>
        /// Raises the possible problems first, and only those still marked reportable. The general
        /// problems follow in arrival order, with no check.
        /// </summary>
        private void DumpProblems()
        {
            foreach (IProblem problem in possibleProblems.Values)
            {
                if (problem.CanBeReported)
                {
                    OnProblemFound(new ProblemFoundEventArgs(problem));
                }
            }

            foreach (IProblem problem in generals)
            {
                OnProblemFound(new ProblemFoundEventArgs(problem));
            }
        }

        /// <summary>
        /// Matches each possible problem to the implementor and inheritance maps by its
        /// CodElement.FullName and clears CanBeReported where a rule applies. For example, a
        /// dead-code Param problem whose element's FullName is in implementors is hidden, while the
        /// same kind of problem on an element not in the map stays.
        /// </summary>
        private void PostProcessing()
        {
            foreach (IProblem problem in possibleProblems.Values)
            {
                switch (problem.Category)
                {
                    case (CategoryKind.DeadCode):
                        // Only the Param, Interface and Class dead-code kinds are checked here;
                        // all other dead-code kinds are left reportable.
                        if (problem.Kind == ((int)DeadCodeKind.Param))
                        {
                            if (implementors.ContainsKey(problem.CodElement.FullName))
                            {
                                problem.CanBeReported = false;
                            }
                        }
                        else if ((problem.Kind == ((int)DeadCodeKind.Interface)) || (problem.Kind == ((int)DeadCodeKind.Class)))
                        {
                            // A class or interface that appears in the inheritance map is not
                            // reported as dead.
                            if (inheritances.ContainsKey(problem.CodElement.FullName))
                            {
                                problem.CanBeReported = false;
                            }
                        }
                        break;
                    case (CategoryKind.PotentialProblems):
                        // Empty catch blocks are hidden only for elements found in the implementor
                        // map; other potential-problem kinds are untouched.
                        if (implementors.ContainsKey(problem.CodElement.FullName) && (problem.Kind == ((int)PotentialProblemsKind.EmptyCatchBlock)))
                        {
                            problem.CanBeReported = false;
                        }
                        break;
                    case (CategoryKind.CodeComplexity):
                        // For implementors, recursive cycles are always hidden.
                        // Too-many-accessed-classes is hidden only when the member's
                        // ImplementorKind includes the Interface flag. Other complexity kinds
                        // stay.
                        if (implementors.ContainsKey(problem.CodElement.FullName))
                        {
                            if (problem.Kind == ((int)CodeComplexityKind.RecursiveCycle))
                            {
                                problem.CanBeReported = false;
                            }
                            else if (problem.Kind == ((int)CodeComplexityKind.TooManyAccessedClasses))
                            {
                                // The map stores IElement, so this case reads the entry as
                                // MemberInfo to test its ImplementorKind flags.
                                MemberInfo member = implementors[problem.CodElement.FullName] as MemberInfo;
                                if ((member.ImplementorKind & ImplementorKind.Interface) == ImplementorKind.Interface)
                                {
                                    problem.CanBeReported = false;
                                }
                            }
                        }
                        break;
                    case (CategoryKind.Standards):
                        // For implementors, the interface-prefix and underscore-in-name standards
                        // are hidden; other standards kinds stay.
                        if (implementors.ContainsKey(problem.CodElement.FullName))
                        {
                            if (problem.Kind == ((int)StandardsKind.InterfacePrefix))
                            {
                                problem.CanBeReported = false;
                            }
                            else if (problem.Kind == ((int)StandardsKind.ParamersOrMethodsShouldNotHaveUnderscoreInName))
                            {
                                problem.CanBeReported = false;
                            }
                        }
                        break;
                }
            }
        }
    }
}
