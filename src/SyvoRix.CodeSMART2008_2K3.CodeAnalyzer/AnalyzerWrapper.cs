/*
 * Runs one code-analysis pass through an Analyzer engine and turns its raw findings into filtered
 * ProblemFound events. Parse builds fresh collections, attaches handlers to the engine and runs an
 * analyze or refresh call chosen by Options.Scope. As the engine reports findings, the handlers
 * store implementors and inheritances by element full name, possible problems by Utils.GetKey, and
 * general problems in a list. After the engine is detached and shut down, PostProcessing clears
 * CanBeReported on some possible problems whose element appears among implementors or
 * inheritances, then DumpProblems raises ProblemFound for what remains. Init must run before Parse
 * so the engine gets a grammar.
 */
using System;
using System.Collections;
using SyvoRix.CodeSMART2008_2K3.Globals;
using MeldeZa;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    internal class AnalyzerWrapper
    {
        #region Events Handling

        public delegate void ProblemFoundDelegate(object sender, ProblemFoundEventArgs e);
        public event ProblemFoundDelegate ProblemFound;
        /// <summary>
        /// Raises ProblemFound only when a handler is attached; the null check keeps a run with no
        /// subscribers from throwing.
        /// </summary>
        protected virtual void OnProblemFound(ProblemFoundEventArgs e)
        {
            if (ProblemFound != null)
                ProblemFound(this, e);
        }

        #endregion

        #region Static

        /// <summary>
        /// Static, so it is shared by every AnalyzerWrapper: Init or Shutdown on any instance
        /// changes the grammar that Parse hands to each new Analyzer.
        /// </summary>
        static CGrammar m_grammar;
        
        #endregion

        /// <summary>
        /// Problems from the engine's ProblemFound event that passed CanAddProblem, kept in arrival
        /// order with no duplicate check and never touched by PostProcessing.
        /// </summary>
        ArrayList generals;

        /// <summary>
        /// Elements reported as implementors, keyed by CodElement.FullName; only the first element
        /// seen for a name is kept, and PostProcessing reads it to suppress problems.
        /// </summary>
        IElementDictionary implementors;
        IElementDictionary inheritances;
        IElementDictionary possibleDeadCodes;
        /// <summary>
        /// Possible problems keyed by Utils.GetKey, so a second problem with the same key is
        /// dropped; PostProcessing may still mark entries unreportable.
        /// </summary>
        IProblemDictionary possibleProblems;

        public void Init(CGrammar _grammar)
        {
            m_grammar = _grammar;
        }

        public void Shutdown()
        {
            m_grammar = null;
        }

        /// <summary>
        /// The scope argument only chooses between analyzing and refreshing; which method,
        /// document, project or solution is covered comes from Options.Scope.
        /// </summary>
        public void Parse(OperationScope scope)
        {
            Analyzer analyzer = new Analyzer();
            try
            {
                // The collections are rebuilt on each call so findings from an earlier Parse are
                // not merged into this run.
                possibleDeadCodes = new IElementDictionary();
                implementors = new IElementDictionary();
                inheritances = new IElementDictionary();
                possibleProblems = new IProblemDictionary();
                generals = new ArrayList();

                analyzer.Init(m_grammar);
                // Handlers are attached before any analyze or refresh call so that no finding is
                // raised while nobody is listening.
                ConnectToEvents(analyzer);
                if (scope != OperationScope.scopeRefresh)
                {
                    // Runs before a full analysis only; the refresh branch below does not call it.
                    DataUtils.SaveRefreshData();
                    // A scope value not listed here runs no analysis, and the empty collections
                    // then produce no events.
                    switch (Options.Scope)
                    {
                        case OperationScope.scopeMethod:
                            analyzer.AnalyzeMethod();
                            break;
                        case OperationScope.scopeDocument:
                            analyzer.AnalyzeDocument();
                            break;
                        case OperationScope.scopeProject:
                            analyzer.AnalyzeProject();
                            break;
                        case OperationScope.scopeSolution:
                            analyzer.AnalyzeSolution();
                            break;
                    }
                }
                else
                {
                    switch (Options.Scope)
                    {
                        case OperationScope.scopeMethod:
                            analyzer.RefreshMethod();
                            break;
                        case OperationScope.scopeDocument:
                            analyzer.RefreshDocument();
                            break;
                        case OperationScope.scopeProject:
                            analyzer.RefreshProject();
                            break;
                        case OperationScope.scopeSolution:
                            analyzer.RefreshSolution();
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are reported through ExceptionMessage instead of being thrown to the
                // caller; the finally block still runs.
                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Error while analyzing code.", ex);
            }
            finally
            {
                // Detaching, shutting down, post-processing and dumping all happen even after a
                // failure, so findings collected before an exception are still reported.
                DisconnectFromEvents(analyzer);
                analyzer.Shutdown();
                analyzer = null;
                PostProcessing();
                DumpProblems();
            }
        }

        private void ConnectToEvents(Analyzer engine)
        {
            engine.ImplementorFound += engine_ImplementorFound;
            engine.InheritanceFound += engine_InheritanceFound;
            engine.PossibleProblemFound += engine_PossibleProblemFound;
            engine.ProblemFound += engine_ProblemFound;
        }

        private void DisconnectFromEvents(Analyzer engine)
        {
            engine.ImplementorFound -= engine_ImplementorFound;
            engine.InheritanceFound -= engine_InheritanceFound;
            engine.PossibleProblemFound -= engine_PossibleProblemFound;
            engine.ProblemFound -= engine_ProblemFound;
        }

        /// <summary>
        /// Any exception here is caught and dropped, so it does not reach the engine code that
        /// raised the event.
        /// </summary>
        void engine_PossibleProblemFound(object sender, PossibleProblemFoundEventArgs e)
        {
            try
            {
                if (!CanAddProblem(e.problem))
                    return;

                // With a duplicate key the problem stored first wins and later ones are ignored.
                if (possibleProblems.ContainsKey(Utils.GetKey(e.problem)))
                    return;
                possibleProblems.Add(Utils.GetKey(e.problem), e.problem);
            }
            catch { }
        }

        /// <summary>
        /// Returns true if the required type of problem should be found
        /// </summary>
        private bool CanAddProblem(IProblem problem)
        {
            // Only DeadCode problems are filtered; every other category returns true. With
            // Options.DeadCode.Analyze on, a dead-code kind missing from the switch also passes.
            // Example: a LocalConst problem with Options.DeadCode.Local false returns false and is
            // never stored.
            if (problem.Category == CategoryKind.DeadCode)
            {
                if (!Options.DeadCode.Analyze)
                    return false;
                switch (problem.Kind)
                {
                    case (int)DeadCodeKind.API:
                        if (!Options.DeadCode.API)
                            return false;
                        break;
                    case (int)DeadCodeKind.Method:
                        if (!Options.DeadCode.Method)
                            return false;
                        break;
                    case (int)DeadCodeKind.LocalVar:
                    case (int)DeadCodeKind.LocalConst:
                        if (!Options.DeadCode.Local)
                            return false;
                        break;
                    case (int)DeadCodeKind.Var:
                    case (int)DeadCodeKind.Const:
                        if (!Options.DeadCode.TypeField)
                            return false;
                        break;
                    case (int)DeadCodeKind.Class:
                        if (!Options.DeadCode.Class)
                            return false;
                        break;
                    case (int)DeadCodeKind.Delegate:
                        if (!Options.DeadCode.Delegate)
                            return false;
                        break;
                    case (int)DeadCodeKind.Enum:
                    case (int)DeadCodeKind.EnumItem:
                        if (!Options.DeadCode.Enum)
                            return false;
                        break;
                    case (int)DeadCodeKind.Event:
                        if (!Options.DeadCode.Event)
                            return false;
                        break;
                    case (int)DeadCodeKind.Interface:
                        if (!Options.DeadCode.Interface)
                            return false;
                        break;
                    case (int)DeadCodeKind.Param:
                        if (!Options.DeadCode.Param)
                            return false;
                        break;
                    case (int)DeadCodeKind.Property:
                        if (!Options.DeadCode.Prop)
                            return false;
                        break;
                    case (int)DeadCodeKind.Struct:
                        if (!Options.DeadCode.Struct)
                            return false;
                        break;
                }
            }
            return true;
        }

        /// <summary>
        /// Implementors are stored by full name with the first element winning; exceptions are
        /// dropped so they do not reach the engine.
        /// </summary>
        void engine_ImplementorFound(object sender, ImplementorFoundEventArgs e)
        {
            try
            {
                if (implementors.ContainsKey(e.element.CodElement.FullName))
                    return;
                implementors.Add(e.element.CodElement.FullName, e.element);
            }
            catch {}
        }

        /// <summary>
        /// Inheritances are stored the same way; PostProcessing uses them to keep interfaces and
        /// classes that appear here from being reported as dead code.
        /// </summary>
        void engine_InheritanceFound(object sender, InheritanceFoundEventArgs e)
        {
            try
            {
                if (inheritances.ContainsKey(e.element.CodElement.FullName))
                    return;
                inheritances.Add(e.element.CodElement.FullName, e.element);
            }
            catch {}
        }

        /// <summary>
        /// General problems are filtered by options but not deduplicated, so the same problem
        /// raised twice is reported twice.
        /// </summary>
        void engine_ProblemFound(object sender, ProblemFoundEventArgs e)
        {
            try
            {
                if (!CanAddProblem(e.problem))
                    return;

                generals.Add(e.problem);
            }
            catch {}
        }

        /// <summary>
        /// Must run after PostProcessing, which decides CanBeReported. Possible problems are raised
        /// first, in dictionary enumeration order, then general problems in arrival order.
        /// </summary>
        private void DumpProblems()
        {
            foreach (IProblem problem in possibleProblems.Values)
            {
                if (problem.CanBeReported)
                    OnProblemFound(new ProblemFoundEventArgs(problem));
            }
            foreach (IProblem problem in generals)
                OnProblemFound(new ProblemFoundEventArgs(problem));
        }

        /// <summary>
        /// Marks possible problems as not reportable when their element is an implementor or
        /// inheritance, according to category and kind; nothing is removed from the dictionary.
        /// </summary>
        private void PostProcessing()
        {
            foreach (IProblem problem in possibleProblems.Values)
            {
                switch (problem.Category)
                {
                    case CategoryKind.DeadCode:
                        {
                            // A dead-code parameter problem is suppressed when the element's full
                            // name is among the implementors.
                            if (problem.Kind == (int)DeadCodeKind.Param)
                            {
                                if (implementors.ContainsKey(problem.CodElement.FullName))
                                {
                                    problem.CanBeReported = false;
                                }
                            }
                            else if (problem.Kind == (int)DeadCodeKind.Interface || problem.Kind == (int)DeadCodeKind.Class)
                            {
                                // Dead-code interface and class problems are suppressed when the
                                // element's full name is among the inheritances.
                                if (inheritances.ContainsKey(problem.CodElement.FullName))
                                {
                                    problem.CanBeReported = false;
                                }
                            }
                            break;
                        }
                    case CategoryKind.PotentialProblems:
                        {
                            // Among potential problems, only the null-dereference kind is
                            // suppressed for implementors; other kinds stay reportable.
                            if (implementors.ContainsKey(problem.CodElement.FullName))
                            {
                                if (problem.Kind == (int)ProblemKind.pkNullDereference)
                                {
                                    problem.CanBeReported = false;
                                }
                            }
                            break;
                        }
                    case CategoryKind.CodeComplexity:
                        {
                            if (implementors.ContainsKey(problem.CodElement.FullName))
                            {
                                // For implementors, a cyclomatic complexity problem is always
                                // suppressed, while a comments problem is suppressed only under
                                // the ImplementorKind test below.
                                if (problem.Kind == (int)CodeComplexityKind.CyclomaticComplexity)
                                {
                                    problem.CanBeReported = false;
                                }
                                else if (problem.Kind == (int)ProblemKind.pkComments)
                                {
                                    MemberInfo info = implementors[problem.CodElement.FullName] as MemberInfo;
                                    // A bitwise test, so an ImplementorKind that combines
                                    // Interface with other flags still matches and the comments
                                    // problem is suppressed.
                                    if ((info.ImplementorKind & ImplementorKind.Interface) == ImplementorKind.Interface)
                                    {
                                        problem.CanBeReported = false;
                                    }
                                }
                            }
                            break;
                        }
                    case CategoryKind.Standards:
                        {
                            if (implementors.ContainsKey(problem.CodElement.FullName))
                            {
                                // For implementors, naming and public-field problems are
                                // suppressed; other standards problems stay reportable.
                                if (problem.Kind == (int)ProblemKind.pkNames)
                                {
                                    problem.CanBeReported = false;
                                }
                                else if (problem.Kind == (int)ProblemKind.pkPublicFields)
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
}
