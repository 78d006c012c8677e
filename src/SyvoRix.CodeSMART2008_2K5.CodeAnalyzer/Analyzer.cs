/*
 * Runs naming, serialization, complexity, dead-code and optimization checks on Visual Basic and C#
 * code through the Visual Studio automation code model (EnvDTE), for a whole solution, one
 * project, one document or one method, and reports what it finds through four events. Each Analyze
 * or Refresh entry point first sizes a status-bar progress counter by counting project items. It
 * then walks from projects to project items, then to each file's code model, then to namespaces
 * and types, then to members. Methods, fields and events go to separate engines, whose problems
 * are re-raised as ProblemFound or PossibleProblemFound. Shared state lives in static helpers: the
 * current language, the list of partial classes already visited and a per-document imports string,
 * so Init must run before an analysis and Shutdown after it. A stop request seen while a method is
 * being processed sets a flag that the project and item loops check so they can end early.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using EnvDTE;
using EnvDTE80;
using SyvoRix.CodeSMART2008_2K5.Globals;
using SyvoRix.CodeSMART2008_2K5.MarkerServer;
using Microsoft.VisualBasic;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    /// <summary>
    /// Each instance keeps its own status bar and stop flag, and everything else it uses is static.
    /// One instance can run several analyses in a row, but the stop flag is cleared only by Init.
    /// </summary>
    internal class Analyzer
    {
        #region Privates

        /// <summary>
        /// Prefix for progress messages; the callers append the current item name and "...".
        /// </summary>
        private const string S_PROCESSING = "Processing, please wait or press <Ctrl+C> to cancel; current item: ";

        /// <summary>
        /// Null whenever no run is active, so the increment and text helpers do nothing between
        /// runs.
        /// </summary>
        private CyvaTor.CEnvStatusBar m_statusBar;
        /// <summary>
        /// Set by ProcessFunction when a stop is requested and checked by the project and item
        /// loops. Only Init clears it, so after a cancelled run ProcessProject returns at once for
        /// every project until Init is called again.
        /// </summary>
        private bool m_bOperationStopped = false;

        #endregion

        #region Status Bar

        /// <summary>
        /// Replaces any existing status bar with a new one. Solution scans call this twice: first
        /// with a maximum of 0 while estimating, then with the counted total before the real pass.
        /// </summary>
        private void InitStatusBar(int Max, string Label)
        {
            m_statusBar = new CyvaTor.CEnvStatusBarClass();
            // The wrapper's methods take ref arguments, so parameters and the shared DTE reference
            // are passed by reference.
            m_statusBar.Init(ref Utils.DteMain, ref Max, ref Label);
        }//InitStatusBar

        /// <summary>
        /// Advances progress by Step and shows Label; does nothing when InitStatusBar has not run
        /// or ShutdownStatusBar already has.
        /// </summary>
        private void IncrementStatusBar(int Step, string Label)
        {
            if (m_statusBar != null)
            {
                m_statusBar.Increment(ref Step, ref Label);
            }
        }//IncrementStatusBar

        /// <summary>
        /// Changes the label without moving the counter.
        /// </summary>
        private void SetStatusBarText(string Label)
        {
            if (m_statusBar != null)
            {
                m_statusBar.SetText(ref Label);
            }
        }//SetStatusBarText

        /// <summary>
        /// Clearing and nulling the bar means a second call, or a later increment, does nothing.
        /// </summary>
        private void ShutdownStatusBar()
        {
            if (m_statusBar != null)
            {
                m_statusBar.Clear();
                m_statusBar = null;
            }
        }//ShutdownStatusBar

        #endregion

        #region Init/Shutdown

        /// <summary>
        /// Must run before any Analyze or Refresh call. It hands the grammar to the static Grammar
        /// helper, creates the empty partial-class list that ProcessType reads, and clears the stop
        /// flag so a new run is not cut short by an earlier cancel.
        /// </summary>
        public void Init(LordaRex.CGrammar _grammar)
        {
            Grammar.Init(_grammar);
            Utils.ProcessedPartialClasses = new List<string>();
            m_bOperationStopped = false;
        }//Init

        /// <summary>
        /// After this the partial-class list is null, so no type may be processed until Init runs
        /// again.
        /// </summary>
        public void Shutdown()
        {
            Utils.ProcessedPartialClasses = null;
            Grammar.Shutdown();
        }//Shutdown

        #endregion

        #region Analyze

        /// <summary>
        /// Makes two passes over the solution's top-level projects. The first adds up
        /// EstimateProject so the bar's maximum equals the number of items that will be visited;
        /// for example, projects of 10 and 5 items give a maximum of 15. The second processes each
        /// project, and each ProcessProjectItem call moves the bar one step.
        /// </summary>
        public void AnalyzeSolution()
        {
            InitStatusBar(0, "Estimating...");
            int estimation = 0;
            foreach (Project prjX in Utils.DteMain.Solution.Projects)
            {
                estimation += EstimateProject(prjX);
            }
            InitStatusBar(estimation, "Start analysis");

            foreach (Project prjX in Utils.DteMain.Solution.Projects)
            {
                ProcessProject(prjX);
                // Once a method has seen a stop request, the remaining projects are not visited.
                if (m_bOperationStopped) break;
            }
            ShutdownStatusBar();
        }//AnalyzeSolution

        /// <summary>
        /// Uses the project of the active document when there is one.
        /// </summary>
        public void AnalyzeProject()
        {
            Project prjX = null;
            // ActiveDocument can be null, or the item may have no containing project; the empty
            // catch leaves prjX null so the fallback below runs.
            try
            {
                prjX = Utils.DteMain.ActiveDocument.ProjectItem.ContainingProject;
            }
            catch { }
            // With no active document, or one outside any project, the first selected project in
            // Solution Explorer is used; with an empty selection nothing is analyzed.
            if (prjX == null)
            {
                // ActiveSolutionProjects returns the Solution Explorer selection as a boxed array
                // of projects.
                object[] obj = (object[])Utils.DteMain.ActiveSolutionProjects;
                if (obj.Length > 0)
                    prjX = (Project)obj.GetValue(0);
            }
            // If prjX is still null, EstimateProject returns 0 and ProcessProject returns at once,
            // so only an empty progress bar is shown.
            InitStatusBar(EstimateProject(prjX), "Estimating...");
            ProcessProject(prjX);
            ShutdownStatusBar();
        }//AnalyzeProject

        /// <summary>
        /// Needs an active document. The maximum of 1 matches the single increment made by
        /// ProcessProjectItem.
        /// </summary>
        public void AnalyzeDocument()
        {
            ProjectItem piX = Utils.DteMain.ActiveDocument.ProjectItem;
            InitStatusBar(1, S_PROCESSING + piX.Name + "...");
            ProcessProjectItem(piX);
            ShutdownStatusBar();
        }//AnalyzeDocument

        /// <summary>
        /// Analyzes the method at the caret. A null result from DataUtils.GetCurrentMethod, or a
        /// language other than VB or C#, ends the call without output.
        /// </summary>
        public void AnalyzeMethod()
        {
            CodeElement ceX = DataUtils.GetCurrentMethod();
            if (ceX == null) return;

            // The language is stored globally before SetGrammarFile and ProcessFunction read it.
            Utils.Language = ceX.Language;
            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB || Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
            {
                InitStatusBar(1, "Processing " + ceX.Name + "...");
                Grammar.SetGrammarFile(Utils.Language);
                CodeElement ceParent;
                // When the function is a property accessor, its Parent is the property, so the
                // owning type is one level higher. Otherwise the Parent is the type itself.
                CodeFunction cfX = ceX as CodeFunction;
                CodeProperty cpParent = cfX.Parent as CodeProperty;
                if (cpParent != null)
                {
                    ceParent = (CodeElement)cpParent.Parent;
                }
                else
                {
                    ceParent = (CodeElement)cfX.Parent;
                }
                // A fresh TypeInfo for the owning type lets the method checks see that type's
                // members. No parent TypeInfo exists here, so dead-code results are not passed up.
                TypeInfo typeinfo = new TypeInfo(ceParent);
                typeinfo.Initialize();
                ProcessFunction(ceX, typeinfo);
                typeinfo = null;
                ShutdownStatusBar();
            }
        }//AnalyzeMethod

        #endregion

        #region Refresh

        /// <summary>
        /// Same two-pass shape as AnalyzeSolution but with no break between projects. Once the stop
        /// flag is set, ProcessProject still returns at once for each remaining project.
        /// </summary>
        public void RefreshSolution()
        {
            InitStatusBar(0, "Estimating...");
            int estimation = 0;
            foreach (Project prjX in Utils.DteMain.Solution.Projects)
            {
                estimation += EstimateProject(prjX);
            }
            InitStatusBar(estimation, "Start analysis");

            foreach (Project prjX in Utils.DteMain.Solution.Projects)
            {
                ProcessProject(prjX);
            }
            ShutdownStatusBar();
        }//RefreshSolution

        /// <summary>
        /// The project comes from DataUtils.GetRefreshData_Project rather than from the editor
        /// selection.
        /// </summary>
        public void RefreshProject()
        {
            Project prjX = DataUtils.GetRefreshData_Project();
            InitStatusBar(EstimateProject(prjX), "Estimating...");
            ProcessProject(prjX);
            ShutdownStatusBar();
        }//RefreshProject

        /// <summary>
        /// The item comes from DataUtils.GetRefreshData_ProjectItem; the maximum of 1 matches its
        /// single increment.
        /// </summary>
        public void RefreshDocument()
        {
            ProjectItem piX = DataUtils.GetRefreshData_ProjectItem();
            InitStatusBar(1, "Processing " + piX.Name + "...");
            ProcessProjectItem(piX);
            ShutdownStatusBar();
        }//RefreshDocument

        /// <summary>
        /// Analyzes the member returned by DataUtils.GetRefreshData_Member.
        /// </summary>
        public void RefreshMethod()
        {
            CodeElement ceX = DataUtils.GetRefreshData_Member();
            InitStatusBar(1, "Processing " + ceX.Name + "...");
            Utils.Language = ceX.Language;
            // A null TypeInfo is passed, so the method checks run without information about the
            // owning type.
            ProcessFunction(ceX, null);
            ShutdownStatusBar();
        }//RefreshMethod

        #endregion

        #region Methods (top-down bottom-up hierarchy)

        /// <summary>
        /// Entry point of the recursive walk. It returns without work after a stop or for a project
        /// CanProcessProject rejects.
        /// </summary>
        private void ProcessProject(Project prjX)
        {
            if (m_bOperationStopped) return;

            if (CanProcessProject(prjX) == false)
            {
                return;
            }
            ProcessProjectItems(prjX.ProjectItems);
        }//ProcessProject

        /// <summary>
        /// Accepts VB and C# projects, visible solution folders and projects whose Kind equals the
        /// fixed GUID string below. It rejects null and everything else. Solution folders have no
        /// code model, but accepting them lets their nested projects be reached through SubProject.
        /// </summary>
        private bool CanProcessProject(Project prjX)
        {
            if (prjX == null) return false;

            // Get project language
            CodeModel cmX = null;
            try
            {
                // Reading CodeModel can throw for project types that have none; the empty catch
                // leaves cmX null so the other tests decide.
                cmX = prjX.CodeModel;
            }
            catch { }
            if (cmX != null)
            {
                if (cmX.Language.Equals(CodeModelLanguageConstants.vsCMLanguageVB)) return true;
                if (cmX.Language == CodeModelLanguageConstants.vsCMLanguageCSharp) return true;
            }
            SolutionFolder sfFolder = prjX.Object as SolutionFolder;
            if (sfFolder != null)
            {
                // Hidden solution folders, and everything inside them, are skipped.
                return !sfFolder.Hidden;
            }
            if (prjX.Kind.Equals("{E24C65DC-7377-472b-9ABA-BC803B73C61A}"))
                return true;
            // No analyzation for the project/language
            return false;
        }//CanProcessProject

        /// <summary>
        /// Walks the items depth-first. An item that wraps a subproject goes back through
        /// ProcessProject. Any other item owned by this collection has its children processed
        /// before the item itself, so folders and files with dependent files get both. A folder has
        /// no FileCodeModel, so CanProcessProjectItem then rejects the folder itself.
        /// </summary>
        private void ProcessProjectItems(ProjectItems piXs)
        {
            if (m_bOperationStopped) return;

            foreach (ProjectItem prjItX in piXs)
            {
                if (prjItX.SubProject != null)
                {
                    ProcessProject(prjItX.SubProject);
                    if (m_bOperationStopped) break;
                    continue;
                }
                // Only items whose Collection is this same ProjectItems object are handled; any
                // others in the enumeration are skipped.
                if (prjItX.Collection.Equals(piXs))
                {
                    if (prjItX.ProjectItems != null)
                    {
                        // Analyze "My Project" markers
                        try
                        {
                            // A physical folder directly under the project, named "My Project" in
                            // VB or "Properties" in C#, is skipped together with its contents,
                            // because continue passes over both the recursion and
                            // ProcessProjectItem.
                            if (prjItX.Kind == EnvDTE.Constants.vsProjectItemKindPhysicalFolder)
                            {
                                // The Equals test limits the skip to top-level folders. If
                                // anything in these checks throws, the catch lets the folder be
                                // processed normally.
                                Project prj = (Project)prjItX.Collection.Parent;
                                if (prj.Equals(prjItX.ContainingProject))
                                {
                                    if (string.Compare(prjItX.ContainingProject.CodeModel.Language, CodeModelLanguageConstants.vsCMLanguageVB) == 0 && prjItX.Name.Equals("My Project"))
                                    {
                                        continue;
                                    }
                                    if (prjItX.ContainingProject.CodeModel.Language == CodeModelLanguageConstants.vsCMLanguageCSharp && prjItX.Name.Equals("Properties"))
                                    {
                                        continue;
                                    }
                                }
                            }
                        }
                        catch { }
                        // Children are processed before their parent item, and the stop flag is
                        // checked after each step.
                        ProcessProjectItems(prjItX.ProjectItems);
                        if (m_bOperationStopped) break;
                    }
                    ProcessProjectItem(prjItX);
                    if (m_bOperationStopped) break;
                }
            }
        }//ProcessProjectItems

        /// <summary>
        /// Handles one file. It advances progress, opens code-behind files of web sites so a code
        /// model exists, filters the file, then sets the language, imports string and grammar
        /// before walking the file's top-level elements. Any exception is reported with the file
        /// name and ends only this file.
        /// </summary>
        private void ProcessProjectItem(ProjectItem piX)
        {
            try
            {
                IncrementStatusBar(1, S_PROCESSING + piX.ContainingProject.Name + "." + piX.Name + "...");

                VsWebSite.VSWebProjectItem wpiX = null;
                // Only web site projects expose VSWebSite, so for other projects wpiX stays null
                // and nothing is opened.
                VsWebSite.VSWebSite web = piX.ContainingProject.Object as VsWebSite.VSWebSite;
                if (web != null) wpiX = piX.Object as VsWebSite.VSWebProjectItem;
                if (wpiX != null) // Web Site file
                {
                    // Lower-casing makes the suffix test case-insensitive: "Default.ASPX.CS"
                    // matches ".aspx.cs".
                    string fileName = piX.Name.ToLower();
                    if (fileName.EndsWith(".aspx.vb") || fileName.EndsWith(".aspx.cs") ||
                        fileName.EndsWith(".master.vb") || fileName.EndsWith(".master.cs") ||
                        fileName.EndsWith(".ascx.vb") || fileName.EndsWith(".ascx.cs"))
                    {// hidden file - open it, inconclusive
                        try
                        {
                            // If opening the file in code view throws, the file is skipped
                            // entirely.
                            if (!piX.IsOpen[EnvDTE.Constants.vsViewKindCode]) // this opens the
                                piX.Open(EnvDTE.Constants.vsViewKindCode);    // FileCode model
                            SetStatusBarText(S_PROCESSING + piX.ContainingProject.Name + "." + piX.Name + "...");
                        }
                        catch { return; }
                    }
                }

                // Runs after the web-file step because that step opens the file and so creates the
                // FileCodeModel this check needs.
                if (CanProcessProjectItem(piX) == false)
                {
                    return;
                }
                // This global language is read by every later check until the next file replaces
                // it.
                Utils.Language = Utils.GetProjectItemLanguage(piX);
                if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB ||
                    Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                {
                    // The imports string is computed for each document and cleared after the walk,
                    // so the next file never sees a stale value.
                    OldVBMethodsEngine oldVBMethodsEngine = new OldVBMethodsEngine();
                    Utils.MsVBImportsString = oldVBMethodsEngine.GetMsVBImportsString(piX);
                    oldVBMethodsEngine = null;

                    Grammar.SetGrammarFile(Utils.Language);
                    // Top-level elements have no owning type, so a null TypeInfo is passed; each
                    // type creates its own.
                    ProcessCodeElements(piX.FileCodeModel.CodeElements, null);
                    Utils.MsVBImportsString = null;
                }
            }
            catch (Exception ex)
            {
                // FileNames is one-based, so index 1 is the item's first file.
                Globals.Utils.ExceptionMessage("Exception while processing document: " +
                    piX.get_FileNames(1), ex);
            }
        }//ProcessProjectItem

        /// <summary>
        /// Rejects items without a code model, items Utils.IsGeneratedByATool reports, and designer
        /// files of the form name.designer.ext, compared case-insensitively.
        /// </summary>
        private bool CanProcessProjectItem(ProjectItem piX)
        {
            try
            {
                if (piX.FileCodeModel == null) return false;
                if (Utils.IsGeneratedByATool(piX)) return false;
            }
            catch { return false; }

            try
            {
                // Example with "Form1.Designer.cs": strExt is "cs", strName becomes
                // "Form1.Designer" and then "Form1". The rebuilt "Form1.designer.cs" matches, so
                // the item is rejected. With "Program.cs" the second LastIndexOf returns -1,
                // Substring throws, and the catch falls through to true.
                string strExt = piX.Name.Substring(piX.Name.LastIndexOf(".") + 1);
                string strName = piX.Name.Substring(0, piX.Name.LastIndexOf("."));
                strName = strName.Substring(0, strName.LastIndexOf("."));
                return !(string.Compare(piX.Name, strName + ".designer." + strExt, true) == 0);
            }
            catch { }
            return true;
        }//CanProcessProjectItem

        /// <summary>
        /// Dispatches each element by kind. Namespaces recurse with the same TypeInfo. Classes,
        /// structs and modules go to ProcessType, which builds its own TypeInfo. Parameters,
        /// attributes and delegates get no dispatch, but every element, whatever its kind, then
        /// gets the short-name check.
        /// </summary>
        private void ProcessCodeElements(CodeElements codeElements, TypeInfo typeinfo)
        {
            foreach (CodeElement codElement in codeElements)
            {
                switch (codElement.Kind)
                {
                    case vsCMElement.vsCMElementFunction:
                        ProcessFunction(codElement, typeinfo);
                        if (m_bOperationStopped) break;
                        break;
                    case vsCMElement.vsCMElementProperty:
                        ProcessProperty(codElement, typeinfo);
                        break;
                    case vsCMElement.vsCMElementVariable:
                        ProcessVariable(codElement, typeinfo);
                        break;
                    case vsCMElement.vsCMElementEvent:
                        ProcessEvent(codElement, typeinfo);
                        break;
                    case vsCMElement.vsCMElementInterface:
                        ProcessInterface(codElement);
                        break;
                    case vsCMElement.vsCMElementClass:
                    case vsCMElement.vsCMElementStruct:
                    case vsCMElement.vsCMElementModule:
                        // The enclosing TypeInfo is passed so a nested type can inherit its
                        // parent's unused members.
                        ProcessType(codElement, typeinfo);
                        break;
                    case vsCMElement.vsCMElementEnum:
                        ProcessEnum(codElement);
                        break;

                    // Other methodology
                    case vsCMElement.vsCMElementNamespace:
                        CodeNamespace cnSpace = (CodeNamespace)codElement;
                        ProcessCodeElements(cnSpace.Members, typeinfo);
                        break;
                    case vsCMElement.vsCMElementParameter:
                        break;
                    case vsCMElement.vsCMElementAttribute:
                        break;
                    case vsCMElement.vsCMElementDelegate:
                        break;
                }
                // Runs for every element, including namespaces and nested types.
                AvoidSmallDeclarationNames(typeinfo, codElement);
            }
        }//ProcessCodeElements

        /// <summary>
        /// Reports any element whose name is shorter than the configured minimum, except "New" in
        /// VB and "this" in C#. With a minimum of 3, "i" and "id" are reported and "idx" is not.
        /// </summary>
        private void AvoidSmallDeclarationNames(TypeInfo typeinfo, CodeElement ceX)
        {
            if (Options.Standards.DeclarationSize == false) return;
            string strName = string.Empty;
            try
            {
                // Name can throw for some elements; the empty name left behind ends the check.
                strName = ceX.Name;
            }
            catch { }
            if (strName.Length == 0) return;
            if (strName.Length < Options.Standards.DeclarationSizeValue)
            {
                if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
                {
                    if (strName == "New") return;
                }
                else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                    if (strName == "this") return;

                CodeElement celParentType = null;
                // TypeInfo is null for top-level elements, and the catch then leaves the parent
                // type null.
                try { celParentType = typeinfo.CodType as CodeElement; }
                catch { }
                MemberInfo miX = new MemberInfo(celParentType, ceX);
                Problem pX = new Problem(miX, CategoryKind.Standards, (int)StandardsKind.DeclarationSize);
                OnProblemFound(new ProblemFoundEventArgs(pX));
            }
        }//AvoidSmallDeclarationNames

        /// <summary>
        /// Only the interface naming rule runs; interface members are not walked.
        /// </summary>
        private void ProcessInterface(CodeElement ceX)
        {
            CorrectPrefixForInterface(ceX);
        }//ProcessInterface

        /// <summary>
        /// The event engine checks the delegate signature first. Then the add and remove accessors,
        /// and in VB also the raise accessor, are analyzed as methods. Any exception, including one
        /// from a null TypeInfo at top level, silently drops the rest.
        /// </summary>
        private void ProcessEvent(CodeElement ceX, TypeInfo typeinfo)
        {
            try
            {
                using (EventEngine eventEngine = new EventEngine())
                {
                    eventEngine.Process(typeinfo, ceX);
                    // A delegate that does not match the recommended signature is reported under
                    // the event's name.
                    if (eventEngine.ProperDelegate == false)
                    {
                        MemberInfo miX = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                        Problem pX = new Problem(miX, CategoryKind.Standards, (int)StandardsKind.EventHandlersRecommendedSignature, ceX.Name);
                        OnProblemFound(new ProblemFoundEventArgs(pX));
                    }
                }

                // Methods inside events
                CodeEvent ceEvenX = ceX as CodeEvent;
                if (ceEvenX != null)
                {
                    // Add/Remove
                    if (ceEvenX.Adder != null)
                    {
                        ProcessEventAccessorFunction(ceEvenX.Adder as CodeElement, typeinfo);
                    }
                    if (ceEvenX.Remover != null)
                    {
                        ProcessEventAccessorFunction(ceEvenX.Remover as CodeElement, typeinfo);
                    }
                    // Raise
                    if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB && ceEvenX.Thrower != null)
                    {
                        ProcessEventAccessorFunction(ceEvenX.Thrower as CodeElement, typeinfo);
                    }
                }

            }
            catch { }
        }//ProcessEvent

        /// <summary>
        /// Same dispatch as ProcessFunction but without checking for a stop request.
        /// </summary>
        private void ProcessEventAccessorFunction(CodeElement ceX, TypeInfo typeinfo)
        {
            try
            {
                if (CanProcessFunction(ceX) == false) return;
                if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
                {
                    ProcessFunction_VB(ceX, typeinfo);
                }
                else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                {
                    ProcessFunction_CSharp(ceX, typeinfo);
                }
            }
            catch { }
        }//ProcessEventAccessorFunction

        /// <summary>
        /// Skips designer initialization methods, XAML connect methods and whatever
        /// Utils.IsAPIFunction accepts, so generated or external code is not analyzed.
        /// </summary>
        private bool CanProcessFunction(CodeElement ceX)
        {
            if (Utils.IsInitializeComponentMethod(ceX)) return false;
            if (Utils.IsXamlConnectMethod(ceX)) return false;
            if (Utils.IsAPIFunction(ceX)) return false;
            return true;
        }//CanProcessFunction

        #region VB&CSharp of 4 (Types)
        /// <summary>
        /// Steps run in a fixed order: the partial-class guard, TypeInfo setup, inheriting the
        /// parent's unused members, type-level checks, the member walk, inheritance events, and
        /// finally dead-code reporting and propagation. Members must be walked before
        /// AnalyzeProblems, because the walk is what marks members as used.
        /// </summary>
        private void ProcessType(CodeElement ceType, TypeInfo parentTypeinfo)
        {
            // The code model shows a partial class once per file. The first visit records its full
            // name, and ProcessType_ProcessChildren walks every part, so later sightings are
            // skipped here. Only partial classes are recorded.
            if (Utils.ProcessedPartialClasses.Contains(ceType.FullName)) return;
            CodeClass2 cc2 = ceType as CodeClass2;
            if (cc2 != null)
            {
                try
                {
                    if (cc2.DataTypeKind == vsCMDataTypeKind.vsCMDataTypeKindPartial)
                    {
                        Utils.ProcessedPartialClasses.Add(ceType.FullName);
                    }
                }
                catch { }
            }

            TypeInfo typeinfo = new TypeInfo(ceType);
            typeinfo.Initialize();

            // Type (whether nested or not, it is still a type)
            ProcessType_AddGlobalsToThisTypeMembers(parentTypeinfo, typeinfo);

            // One check that throws skips the checks after it for this type only.
            try
            {
                CustomAttributesMustHaveAttributeUsage(typeinfo);
                CorrectSuffixWhenInheritingTypes(typeinfo);
                EqualsAndGetHashCodeNotBothOverriden(typeinfo);
                ISerializableImplementationMissingSerializableAttribute(typeinfo);
                CorrectModifierForDeserializationConstructor(typeinfo);
                CountTypeMembers(typeinfo);
                TypeNamingHabbits(typeinfo);
                AnalyzeLocalConstants(typeinfo);
            }
            catch { }

            ProcessType_ProcessChildren(typeinfo);

            // Inheritance events are raised after the members are walked and before dead-code
            // analysis.
            ProcessType_ProcessInheritance(typeinfo);
            ProcessType_AnalyzeProblems(parentTypeinfo, typeinfo);
        }//ProcessType

        /// <summary>
        /// Both enum rules are option-gated inside their own methods.
        /// </summary>
        private void ProcessEnum(CodeElement ceX)
        {
            EnumsWithoutZeroValueItems(ceX);
            EnumItemsPrefixedWithEnumName(ceX);
        }//ProcessEnum

        #region SOLID Violations
        /// <summary>
        /// The engine is told whether the current language is VB, and each of its problems is
        /// re-raised.
        /// </summary>
        private void EnumItemsPrefixedWithEnumName(CodeElement ceX)
        {
            if (Options.Standards.EnumItemsPrefix == false) return;

            using (EnumItemsPrefixedWithEnumName eipwen = new EnumItemsPrefixedWithEnumName())
            {
                eipwen.Process(ceX, Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB);
                foreach (Problem pX in eipwen.Problems)
                {
                    OnProblemFound(new ProblemFoundEventArgs(pX));
                }
            }
        }//EnumItemsPrefixedWithEnumName

        /// <summary>
        /// The engine yields at most one problem per enum.
        /// </summary>
        private void EnumsWithoutZeroValueItems(CodeElement ceX)
        {
            if (Options.Standards.EnumsZeroValue == false) return;
            using (EnumsShouldHaveAZeroValue esoh = new EnumsShouldHaveAZeroValue())
            {
                esoh.Process(ceX);
                if (esoh.Problem != null)
                {
                    OnProblemFound(new ProblemFoundEventArgs(esoh.Problem));
                }
            }
        }//EnumsWithoutZeroValueItems

        /// <summary>
        /// Flags classes named with a "C" prefix followed by an uppercase character, or ending in
        /// "Class". Enums are flagged the same way for "E" and "Enum", and so are enum items that
        /// begin with the enum's name followed by an uppercase character. Delegates ending in
        /// "Delegate" are also flagged. "CCustomer" is flagged, while "Customer" and "Cache" are
        /// not, because "a" differs from "A".
        /// </summary>
        private void TypeNamingHabbits(TypeInfo typeinfo)
        {
            if (Options.Standards.TypeNamingHabbit == false) return;

            string strMsg = "";
            if (typeinfo.CodType.Kind == vsCMElement.vsCMElementClass)
            {
                if (typeinfo.CodType.Name.StartsWith("CSharp")) return; //VS 2005 bug 

                if (typeinfo.CodType.Name.ToUpper().StartsWith("C"))
                {
                    // Digits equal their uppercase, so "C1Grid" is flagged. A one-letter name "C"
                    // makes Substring throw, which ProcessType's catch absorbs.
                    string strX = typeinfo.CodType.Name.Substring(1, 1);
                    if (strX == strX.ToUpper())
                    {
                        strMsg = "class prefixed";
                    }
                }
                else if (typeinfo.CodType.Name.EndsWith("Class"))
                {
                    strMsg = "class suffixed";
                }
            }
            else if (typeinfo.CodType.Kind == vsCMElement.vsCMElementEnum)
            {
                if (typeinfo.CodType.Name.ToUpper().StartsWith("E"))
                {
                    string strX = typeinfo.CodType.Name.Substring(1, 1);
                    if (strX == strX.ToUpper())
                    {
                        strMsg = "enum prefixed";
                    }
                }
                else if (typeinfo.CodType.Name.EndsWith("Enum"))
                {
                    strMsg = "enum suffixed";
                }
                // Example: enum Color with item ColorRed is flagged because "R" is uppercase; item
                // Colorful is not.
                foreach (CodeElement ceX in typeinfo.CodType.Members)
                {
                    if (ceX.Name.StartsWith(typeinfo.CodType.Name))
                    {
                        string strNext = ceX.Name.Substring(
                            typeinfo.CodType.Name.Length, 1);
                        if (strNext.ToUpper() == strNext)
                        {
                            // big warning, parent is enum type
                            MemberInfo miY = new MemberInfo(null, typeinfo.CodType as CodeElement);
                            Problem pY = new Problem(
                                miY, CategoryKind.Standards,
                                (int)StandardsKind.TypeNamingHabbit,
                                "enum item prefixed");
                            OnProblemFound(new ProblemFoundEventArgs(pY));
                        }
                    }
                }
            }
            else if (typeinfo.CodType.Kind == vsCMElement.vsCMElementDelegate)
            {
                if (typeinfo.CodType.Name.EndsWith("Delegate"))
                {
                    strMsg = "delegate suffixed";
                }
            }

            // Each type raises at most one prefix or suffix message, in addition to any per-item
            // messages.
            if (strMsg.Length > 0)
            {
                MemberInfo miX = new MemberInfo(null, typeinfo.CodType as CodeElement);
                Problem pX = new Problem(
                    miX, CategoryKind.Standards,
                    (int)StandardsKind.TypeNamingHabbit, strMsg);
                OnProblemFound(new ProblemFoundEventArgs(pX));
            }
        }//TypeNamingHabbits

        /// <summary>
        /// Counts the direct members the code model reports for the type, nested types included.
        /// With a limit of 50, a type with 51 members is reported with the text "51".
        /// </summary>
        private void CountTypeMembers(TypeInfo typeinfo)
        {
            if (Options.CodeComplexity.TypeMemberCount == false) return;
            int cnt = typeinfo.CodType.Members.Count;
            if (cnt > Options.CodeComplexity.TypeMemberCountValue)
            {
                MemberInfo miX = new MemberInfo(null, typeinfo.CodType as CodeElement);
                Problem pX = new Problem(
                    miX, CategoryKind.CodeComplexity,
                    (int)CodeComplexityKind.TypeMemberCount, cnt.ToString());
                OnProblemFound(new ProblemFoundEventArgs(pX));
            }
        }//CountTypeMembers

        /// <summary>
        /// A sealed type (IsSealed 1) needs a private deserialization constructor, and an unsealed
        /// one (IsSealed 0) needs a protected one. Any other IsSealed value triggers neither rule.
        /// The message carries the expected modifier.
        /// </summary>
        private void CorrectModifierForDeserializationConstructor(TypeInfo typeinfo)
        {
            if (Options.Standards.SerializationConsistency == false) return;
            if (typeinfo.DeserializationConstructor != null)
            {
                if (typeinfo.IsSealed == 1 && typeinfo.DeserializationConstructor.Access != vsCMAccess.vsCMAccessPrivate)
                {
                    MemberInfo miX = new MemberInfo(
                        typeinfo.CodType as CodeElement,
                        typeinfo.DeserializationConstructor as CodeElement);
                    Problem pX = new Problem(
                        miX, CategoryKind.Standards,
                        (int)StandardsKind.SerializationConsistency,
                        "private");
                    OnProblemFound(new ProblemFoundEventArgs(pX));
                }
                if (typeinfo.IsSealed == 0 && (typeinfo.DeserializationConstructor.Access != vsCMAccess.vsCMAccessProtected))
                {
                    MemberInfo miX = new MemberInfo(
                        typeinfo.CodType as CodeElement,
                        typeinfo.DeserializationConstructor as CodeElement);
                    Problem pX = new Problem(
                        miX, CategoryKind.Standards,
                        (int)StandardsKind.SerializationConsistency,
                        "protected");
                    OnProblemFound(new ProblemFoundEventArgs(pX));
                }
            }
        }//CorrectModifierForDeserializationConstructor

        private void ISerializableImplementationMissingSerializableAttribute(TypeInfo typeinfo)
        {
            if (Options.Standards.SerializationConsistency == false) return;
            // Only classes and structs are checked; other kinds return at once.
            if (typeinfo.CodType.Kind != vsCMElement.vsCMElementClass &&
                typeinfo.CodType.Kind != vsCMElement.vsCMElementStruct) return;

            bool bIsSerializable = false;
            // Matching is by the full interface name in typeinfo.Interfaces.
            foreach (CodeType ctInterface in typeinfo.Interfaces)
            {
                if (ctInterface.FullName == "System.Runtime.Serialization.ISerializable")
                {
                    bIsSerializable = true;
                    break;
                }
            }
            if (bIsSerializable)
            {
                // A type that implements ISerializable but lacks [Serializable] is reported with
                // the text "attribute".
                if (Utils.HasAttribute(typeinfo.CodType, "System.SerializableAttribute") == false)
                {
                    MemberInfo miX = new MemberInfo(
                        null,
                        typeinfo.CodType as CodeElement);
                    Problem pX = new Problem(
                        miX, CategoryKind.Standards,
                        (int)StandardsKind.SerializationConsistency,
                        "attribute");
                    OnProblemFound(new ProblemFoundEventArgs(pX));
                }
            }

        }//ISerializableImplementationMissingSerializableAttribute

        /// <summary>
        /// Requires both the category switch and the specific option. It reports when exactly one
        /// of Equals and GetHashCode is overridden, and the message names the one that is.
        /// </summary>
        private void EqualsAndGetHashCodeNotBothOverriden(TypeInfo typeinfo)
        {
            if (Options.PotentialProblems.Analyze == false) return;
            if (Options.PotentialProblems.EqualsGetHashCode == false) return;

            if (typeinfo.OverridesEquals && (typeinfo.OverridesGetHashCode == false))
            {
                MemberInfo miX = new MemberInfo(null, typeinfo.CodType as CodeElement);
                Problem pX = new Problem(
                    miX, CategoryKind.PotentialProblems,
                    (int)PotentialProblemsKind.EqualsGetHashCode,
                    "Equals");
                OnProblemFound(new ProblemFoundEventArgs(pX));
            }
            else if ((typeinfo.OverridesEquals == false) && typeinfo.OverridesGetHashCode)
            {
                MemberInfo miX = new MemberInfo(null, typeinfo.CodType as CodeElement);
                Problem pX = new Problem(
                    miX, CategoryKind.PotentialProblems,
                    (int)PotentialProblemsKind.EqualsGetHashCode,
                    "GetHashCode");
                OnProblemFound(new ProblemFoundEventArgs(pX));
            }
        }//EqualsAndGetHashCodeNotBothOverriden

        private void CorrectPrefixForInterface(CodeElement ceX)
        {
            if (Options.Standards.Analyze == false) return;
            if (Options.Standards.InterfacePrefix == false) return;
            if (ceX.Kind != vsCMElement.vsCMElementInterface) return;
            // The test is case-sensitive, so "iReader" and "Reader" are flagged and "IReader" is
            // not.
            if (!ceX.Name.StartsWith("I"))
            {
                MemberInfo miX = new MemberInfo(null, ceX);
                Problem pX = new Problem(
                            miX, CategoryKind.Standards,
                            (int)StandardsKind.InterfacePrefix);
                OnProblemFound(new ProblemFoundEventArgs(pX));
            }
        }//CorrectPrefixForInterface

        /// <summary>
        /// Gathers the full names of bases and interfaces and looks them up in the configured
        /// TypeNames list. The first match reads the required suffix from TypeSuffixes at the same
        /// index. For example, if "System.Exception" maps to "Exception", a class Oops deriving
        /// from it is reported with "System.Exception", while BadInputException passes.
        /// </summary>
        private void CorrectSuffixWhenInheritingTypes(TypeInfo typeinfo)
        {
            if (Options.Standards.Analyze == false) return;
            if (Options.Standards.TypeInheritanceSuffix == false) return;
            if (typeinfo.CodType.Kind != vsCMElement.vsCMElementClass) return;

            // Failures while reading Bases or Interfaces are swallowed separately, so one list can
            // still be used when the other fails.
            ArrayList typeNames = new ArrayList();
            try
            {
                foreach (CodeType ctX in typeinfo.Bases)
                {
                    typeNames.Add(ctX.FullName);
                }
            }
            catch { }

            try
            {
                foreach (CodeType ctX in typeinfo.Interfaces)
                {
                    typeNames.Add(ctX.FullName);
                }
            }
            catch { }
            if (typeNames.Count == 0) return;

            string strProblem = string.Empty;
            bool bOut = false;
            foreach (string strType in typeNames)
            {
                foreach (string strTest in Options.Standards.TypeNames)
                {
                    if (strTest == strType)
                    {// match
                        try
                        {
                            // IndexOf returns the first position, so a repeated entry always uses
                            // its first suffix. If no suffix exists at that index, the catch skips
                            // this match and the search goes on.
                            int idx = Options.Standards.TypeNames.IndexOf(strTest);
                            string strSfx = (string)Options.Standards.TypeSuffixes[idx];
                            if (!typeinfo.CodType.Name.EndsWith(strSfx))
                            {
                                strProblem = strTest;
                            }
                            // The search ends at the first configured match, whether or not the
                            // suffix is present.
                            bOut = true;
                            break;
                        }
                        catch { }
                    }
                }
                if (bOut) break;
            }
            if (strProblem.Length > 0)
            {
                MemberInfo miX = new MemberInfo(
                    null, (CodeElement)typeinfo.CodType);
                Problem pX = new Problem(
                    miX, CategoryKind.Standards,
                    (int)StandardsKind.TypeInheritanceSuffix,
                    strProblem);
                OnProblemFound(new ProblemFoundEventArgs(pX));
            }
            typeNames = null;
        }//CorrectSuffixWhenInheritingTypes

        /// <summary>
        /// Applies only to classes whose Bases include "System.Attribute", compared
        /// case-insensitively, and reports them when they lack AttributeUsage.
        /// </summary>
        private void CustomAttributesMustHaveAttributeUsage(TypeInfo typeinfo)
        {
            if (Options.PotentialProblems.AtributeUsagePresence == false) return;
            if (typeinfo.CodType.Kind != vsCMElement.vsCMElementClass) return;
            bool bIsAttribute = false;
            foreach (CodeType ctX in typeinfo.Bases)
            {
                if (string.Compare(ctX.FullName, "System.Attribute", true) == 0)
                {
                    bIsAttribute = true;
                    break;
                }
            }
            if (bIsAttribute == false) return;
            if (Utils.HasAttribute(typeinfo.CodType, "System.AttributeUsageAttribute") == false)
            {
                MemberInfo miX = new MemberInfo(null, typeinfo.CodType as CodeElement);
                Problem pX = new Problem(
                    miX, CategoryKind.PotentialProblems,
                    (int)PotentialProblemsKind.AtributeUsagePresence);
                OnProblemFound(new ProblemFoundEventArgs(pX));
            }
        }//CustomAttributesMustHaveAttributeUsage

        #endregion

        /// <summary>
        /// Copies the parent's private, unused members into the nested type's list so that uses
        /// inside the nested type can mark them. Constants and unlisted kinds are always copied;
        /// variables, API declarations, methods and properties only when shared.
        /// ProcessType_AnalyzeProblems later matches the copies back by CodElement.
        /// </summary>
        private void ProcessType_AddGlobalsToThisTypeMembers(TypeInfo parentTypeinfo, TypeInfo typeinfo)
        {
            // global consts and vars are messing CB, 
            // make private members that could be
            // private globally instead
            if (parentTypeinfo == null) return;
            if (parentTypeinfo.Members == null) return;
            // NotUsedPredicate keeps the members that are private and not yet marked used.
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
                            typeinfo.Members.Add(new MemberInfo(miX));
                        }
                        break;
                    case DeadCodeKind.Const:
                    default:
                        typeinfo.Members.Add(new MemberInfo(miX));
                        break;
                }
            }
        }//ProcessType_AddGlobalsToThisTypeMembers

        /// <summary>
        /// Event handlers wired in InitializeComponent are marked first, so they count as used
        /// before member analysis. For classes, every partial part is walked in one visit (Parts is
        /// one-based), and parts whose members cannot be read are skipped. Any other exception ends
        /// the member walk for this type.
        /// </summary>
        private void ProcessType_ProcessChildren(TypeInfo typeinfo)
        {
            // Runs before the members are processed so that handler methods are already marked
            // used.
            ProcessType_PreprocessInitializeComponent(typeinfo);

            try
            {
                if (typeinfo.CodType.Kind == vsCMElement.vsCMElementClass)
                {
                    CodeClass2 cc = (CodeClass2)typeinfo.CodType;
                    CodeElements codEles = null;

                    for (int i = 1; i <= cc.Parts.Count; i++)
                    {
                        try
                        {
                            codEles = null;
                            codEles = ((CodeClass)cc.Parts.Item(i)).Members;
                        }
                        catch { codEles = null; }

                        if (codEles != null)
                        {
                            // class members (methods/properties/fields)
                            ProcessCodeElements(codEles, typeinfo);
                        }
                        // A stop request ends the walk over the remaining parts.
                        if (m_bOperationStopped) break;
                    }
                }
                else
                {
                    // class members (methods/properties/fields)
                    ProcessCodeElements(typeinfo.CodType.Members, typeinfo);
                }
            }
            catch { }
        }//ProcessType_ProcessChildren

        /// <summary>
        /// Searches every partial part for the InitializeComponent method and the XAML connect
        /// method, stopping once both are found. Each one found is then scanned with the VB or C#
        /// routine for the current language to mark handler methods as used event implementors.
        /// </summary>
        private void ProcessType_PreprocessInitializeComponent(TypeInfo typeinfo)
        {
            if (typeinfo.CodType.Kind != vsCMElement.vsCMElementClass) return;

            CodeElement ceIC = null;
            CodeElement ceXC = null;

            CodeClass2 cc = (CodeClass2)typeinfo.CodType;
            CodeElements codEles = null;

            for (int i = 1; i <= cc.Parts.Count; i++)
            {
                try
                {
                    codEles = null;
                    codEles = ((CodeClass)cc.Parts.Item(i)).Members;
                }
                catch { codEles = null; }

                if (codEles != null)
                {
                    foreach (CodeElement codEle in codEles)
                    {
                        if (Utils.IsInitializeComponentMethod(codEle))
                        {
                            ceIC = codEle;
                        }
                        if (Utils.IsXamlConnectMethod(codEle))
                        {
                            ceXC = codEle;
                        }
                        if (ceIC != null && ceXC != null) break;
                    }
                }
                if (ceIC != null && ceXC != null) break;
            }

            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
            {
                // special processing for VB6 style event implementors declared in Me/InitializeComponent
                if (ceIC != null)
                {
                    CheckInitializeComponentForImplementors_VB(typeinfo, ceIC);
                }
                if (ceXC != null)
                {
                    CheckInitializeComponentForImplementors_VB(typeinfo, ceXC);
                }
            }
            else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
            {
                // special processing for CSharp style event implementors declared in InitializeComponent
                if (ceIC != null)
                {
                    CheckInitializeComponentForImplementors_CSharp(typeinfo, ceIC);
                }
                if (ceXC != null)
                {
                    CheckInitializeComponentForImplementors_CSharp(typeinfo, ceXC);
                }
            }
        }//ProcessType_PreprocessInitializeComponent

        /// <summary>
        /// Scans a VB initialization method for AddHandler wiring. Each delegate argument with a
        /// direct qualified-reference child supplies its last child's value as a handler name. The
        /// first function member with that name, compared case-insensitively, is marked used and
        /// flagged as an event implementor.
        /// </summary>
        private void CheckInitializeComponentForImplementors_VB(TypeInfo typeinfo, CodeElement ceIC)
        {
            string strValue = string.Empty;
            EditPoint ep = null;
            try
            {
                ep = ceIC.StartPoint.CreateEditPoint();
                // GetLines excludes its end line, which here is the method's closing line.
                strValue = ep.GetLines(ep.Line, ceIC.EndPoint.Line);
                // Methods without "AddHandler" in their text are skipped before the more costly
                // parse.
                if (strValue.IndexOf("AddHandler") < 0) return;

                // Grammar holds the parse tree of this method until the next Parse call, so
                // FindAll and the node lookups below refer to it.
                Grammar.Parse(ceIC);
                int addHandler;
                string name;
                foreach (int nodIH in Grammar.FindAll("DelegateArgumentExpression"))
                {
                    addHandler = Grammar.GetDirectChild(nodIH, VB_SymbolID.QualRefExpression);
                    if (addHandler != 0)
                    {
                        // Children are one-based, so passing the child count selects the last
                        // child.
                        addHandler = Grammar.GetChild(addHandler, Grammar.GetNumChildren(addHandler));
                        name = Grammar.GetValue(addHandler);
                        foreach (MemberInfo miX in typeinfo.Members)
                        {
                            if (miX.CodElement.Kind == vsCMElement.vsCMElementFunction)
                            {
                                if (string.Compare(miX.Name, name, true) == 0)
                                {
                                    miX.IsUsed = true;
                                    miX.ImplementorKind |= ImplementorKind.Event;
                                    // mark implementorKind=event
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch { }
            finally { ep = null; }
        }//CheckInitializeComponentForImplementors_VB

        /// <summary>
        /// Scans a C# initialization method. For each identifier, it looks for a function member
        /// with the same name, compared case-insensitively, that is not yet used. If the identifier
        /// sits under a concatenation assignment whose second child is "+", that member is marked
        /// used and flagged as an event implementor.
        /// </summary>
        private void CheckInitializeComponentForImplementors_CSharp(TypeInfo typeinfo, CodeElement ceIC)
        {
            try
            {
                Grammar.Parse(ceIC);
                string strValue;
                MemberInfo miMem;
                int parentNode, treenode;
                foreach (int node in Grammar.FindAll("identifier"))
                {
                    strValue = Grammar.GetValue(node);
                    miMem = null;
                    foreach (MemberInfo miX in typeinfo.Members)
                    {
                        if (miX.CodElement.Kind == vsCMElement.vsCMElementFunction)
                        {
                            if (string.Compare(miX.Name, strValue, true) == 0)
                            {
                                // A member already marked used ends the search with miMem still
                                // null, so it is not processed again.
                                if (miX.IsUsed) break;
                                miMem = miX;
                                break;
                            }
                        }
                    }
                    if (miMem != null)
                    {
                        parentNode = Grammar.GetDirectParent(node, CSharp_SymbolID.ConcatenationAssignment);
                        if (parentNode != 0)
                        {
                            treenode = Grammar.GetChild(parentNode, 2);
                            // Assignments whose second child is anything other than "+" leave the
                            // member unmarked.
                            if (Grammar.GetValue(treenode) != "+") continue;
                            miMem.IsUsed = true;
                            miMem.ImplementorKind |= ImplementorKind.Event;
                        }
                    }
                }
            }
            catch { }
        }//CheckInitializeComponentForImplementors_CSharp

        /// <summary>
        /// Raises one InheritanceFound event per base type and per implemented interface, with the
        /// analyzed type as the container.
        /// </summary>
        private void ProcessType_ProcessInheritance(TypeInfo typeinfo)
        {
            foreach (CodeType codType in typeinfo.Bases)
            {
                MemberInfo miClass = new MemberInfo(typeinfo.CodType as CodeElement, codType as CodeElement);
                OnInheritanceFound(new InheritanceFoundEventArgs(miClass));
            }
            foreach (CodeType codType in typeinfo.Interfaces)
            {
                MemberInfo miClass = new MemberInfo(typeinfo.CodType as CodeElement, codType as CodeElement);
                OnInheritanceFound(new InheritanceFoundEventArgs(miClass));
            }
        }//ProcessType_ProcessInheritance

        /// <summary>
        /// Members owned by this type that are private and unused are raised as possible dead code.
        /// Members copied from the parent that were used inside this type mark the parent's
        /// original as used, matched by CodElement. Because a parent runs this step after its
        /// children, those members are then not reported as dead.
        /// </summary>
        private void ProcessType_AnalyzeProblems(TypeInfo parentTypeinfo, TypeInfo typeinfo)
        {
            foreach (MemberInfo miX in typeinfo.Members)
            {
                if (miX.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
                {
                    // We're scanning block members
                    if ((miX.IsUsed == false) && miX.IsPrivate)
                    {
                        // Raised as a possible problem, not a definite one.
                        Problem pX = new Problem(miX, CategoryKind.DeadCode);
                        OnPossibleProblemFound(new PossibleProblemFoundEventArgs(pX));
                    }
                }
                else
                {
                    //\\We're scanning included file members through recursion
                    if (miX.IsUsed)
                    {
                        foreach (MemberInfo miParentX in parentTypeinfo.Members)
                        {
                            if (miParentX.CodElement.Equals(miX.CodElement))
                            {
                                miParentX.IsUsed = true;
                                break;
                            }
                        }
                    }
                }
            }

            // Members flagged as implementors, for example the event handlers marked during
            // InitializeComponent scanning, are raised so listeners can record the use.
            foreach (MemberInfo miX in typeinfo.Members.FindAll(
                delegate(MemberInfo m) { return m.IsImplementor; }))
            {
                // This handles codeuse marker for a specific class and member
                // only for Events, CallbackCalls and Interface implementors
                //\\Recursive
                OnImplementorFound(new ImplementorFoundEventArgs(miX));
            }
        }//ProcessType_AnalyzeProblems
        #endregion

        #region Properties
        /// <summary>
        /// Getter and setter are each analyzed as methods of the property's owning type; a missing
        /// accessor is skipped.
        /// </summary>
        private void ProcessProperty(CodeElement ceX, TypeInfo typeinfo)
        {
            CodeProperty cpX = ceX as CodeProperty;
            if (cpX != null)
            {
                if (cpX.Getter != null)
                {
                    ProcessFunction((CodeElement)cpX.Getter, typeinfo);
                }
                if (cpX.Setter != null)
                {
                    ProcessFunction((CodeElement)cpX.Setter, typeinfo);
                }
            }
        }//ProcessProperty
        #endregion

        #region Methods
        /// <summary>
        /// Every method first checks for a stop request and, on one, sets the flag that the outer
        /// loops test. Exceptions from the checks are swallowed so one method cannot end the run.
        /// </summary>
        private void ProcessFunction(CodeElement ceX, TypeInfo typeinfo)
        {
            if (Globals.Utils.IsOperationStopRequested())
            {
                m_bOperationStopped = true;
                return;
            }

            try
            {
                if (CanProcessFunction(ceX) == false) return;
                if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
                {
                    ProcessFunction_VB(ceX, typeinfo);
                }
                else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                {
                    ProcessFunction_CSharp(ceX, typeinfo);
                }
            }
            catch { }
        }//ProcessFunction

        /// <summary>
        /// The engine is disposed once its definite problems are raised as ProblemFound and its
        /// possible ones as PossibleProblemFound.
        /// </summary>
        private void ProcessFunction_CSharp(CodeElement ceX, TypeInfo typeinfo)
        {
            using (MethodEngine eMethod = new MethodEngine())
            {
                eMethod.Process_CSharp(typeinfo, ceX);
                foreach (Problem pX in eMethod.Problems)
                {
                    OnProblemFound(new ProblemFoundEventArgs(pX));
                }

                foreach (Problem pX in eMethod.PossibleProblems)
                {
                    OnPossibleProblemFound(new PossibleProblemFoundEventArgs(pX));
                }
            }
        }//ProcessFunction_CSharp

        /// <summary>
        /// The VB counterpart of ProcessFunction_CSharp, with the same relaying of results.
        /// </summary>
        private void ProcessFunction_VB(CodeElement ceX, TypeInfo typeinfo)
        {
            using (MethodEngine eMethod = new MethodEngine())
            {
                eMethod.Process_VB(typeinfo, ceX);
                foreach (Problem pX in eMethod.Problems)
                {
                    OnProblemFound(new ProblemFoundEventArgs(pX));
                }

                foreach (Problem pX in eMethod.PossibleProblems)
                {
                    OnPossibleProblemFound(new PossibleProblemFoundEventArgs(pX));
                }
            }
        }//ProcessFunction_VB
        #endregion

        #region LocalConstants promoting
        /// <summary>
        /// Groups the type's local constants by their initializer text and ignores any text already
        /// used as the key of a type constant. Each text seen two or more times gives one problem,
        /// named after the text. The problem is built with the first occurrence's CodElement name,
        /// and ", " plus the next name is appended for each later occurrence. Text seen only once
        /// gives nothing.
        /// </summary>
        private void AnalyzeLocalConstants(TypeInfo typeinfo)
        {
            if (Options.Optimization.LocalConstantsPromoting == false) return;

            // First occurrence of each initializer text.
            Dictionary<string, LocalInfo> DQ = new Dictionary<string, LocalInfo>();
            // One problem per repeated initializer text, created on the second sighting and
            // extended on each later one.
            Dictionary<string, Problem> DQFinal = new Dictionary<string, Problem>();

            foreach (LocalInfo li in typeinfo.LocalConsts)
            {
                if (typeinfo.Constants.ContainsKey(li.InitExpr) == false)
                {
                    if (DQ.ContainsKey(li.InitExpr) == false)
                    {
                        DQ.Add(li.InitExpr, li);
                    }
                    else
                    {
                        if (DQFinal.ContainsKey(li.InitExpr) == false)
                        {
                            LocalInfo liOriginal = DQ[li.InitExpr];
                            Problem pOriginal = new Problem(liOriginal, CategoryKind.Optimization,
                                (int)OptimizationKind.LocalConstantsPromoting, liOriginal.CodElement.Name);
                            // The problem's name is set to the shared initializer text itself.
                            pOriginal.Name = liOriginal.InitExpr;
                            DQFinal.Add(liOriginal.InitExpr, pOriginal);
                        }
                        Problem p = DQFinal[li.InitExpr];
                        // Example: occurrences named A, B and C with the same text; on B the
                        // problem is created with "A" and becomes "A, B"; on C it grows to "A, B,
                        // C" if the constructor stores "A" as AdditionalInfo.
                        p.AdditionalInfo = p.AdditionalInfo + ", " + li.CodElement.Name;
                    }
                }
            }

            // Problems are raised only after every local has been seen, so each carries the full
            // list of names.
            foreach (Problem p in DQFinal.Values)
            {
                OnProblemFound(new ProblemFoundEventArgs(p));
            }
        }//AnalyzeLocalConstants
        #endregion

        #region Fields
        /// <summary>
        /// Fields go to the VB or C# field engine for the current language; exceptions are
        /// swallowed.
        /// </summary>
        private void ProcessVariable(CodeElement ceX, TypeInfo typeinfo)
        {
            try
            {
                if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
                {
                    ProcessVariable_VB(typeinfo, ceX);
                }
                else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                {
                    ProcessVariable_CSharp(typeinfo, ceX);
                }
            }
            catch { }
        }//ProcessVariable

        /// <summary>
        /// Only definite problems are relayed from the field engine.
        /// </summary>
        private void ProcessVariable_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            using (FieldEngine eField = new FieldEngine())
            {
                eField.Process_VB(typeinfo, ceX);
                foreach (Problem pX in eField.Problems)
                {
                    OnProblemFound(new ProblemFoundEventArgs(pX));
                }
            }
        }//ProcessVariable_VB

        private void ProcessVariable_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            using (FieldEngine eField = new FieldEngine())
            {
                eField.Process_CSharp(typeinfo, ceX);
                foreach (Problem pX in eField.Problems)
                {
                    OnProblemFound(new ProblemFoundEventArgs(pX));
                }
            }
        }//ProcessVariable_CSharp
        #endregion
        #endregion

        #region Private Methods

        /// <summary>
        /// Selects the members that the nested-type copy and dead-code logic treat as candidates:
        /// private and not yet used.
        /// </summary>
        private bool NotUsedPredicate(MemberInfo element)
        {
            return element.IsPrivate && !element.IsUsed;
        }

        #endregion

        #region Events
        /// <summary>
        /// All four events are raised synchronously during the walk, and nothing happens when no
        /// handler is attached.
        /// </summary>
        public event EventHandler<ImplementorFoundEventArgs> ImplementorFound;
        protected virtual void OnImplementorFound(ImplementorFoundEventArgs e)
        {
            if (ImplementorFound != null)
            {
                ImplementorFound(this, e);
            }
        }//OnImplementorFound

        public event EventHandler<InheritanceFoundEventArgs> InheritanceFound;
        protected virtual void OnInheritanceFound(InheritanceFoundEventArgs e)
        {
            if (InheritanceFound != null)
            {
                InheritanceFound(this, e);
            }
        }//OnInheritanceFound

        public event EventHandler<PossibleProblemFoundEventArgs> PossibleProblemFound;
        protected virtual void OnPossibleProblemFound(PossibleProblemFoundEventArgs e)
        {
            if (PossibleProblemFound != null)
            {
                PossibleProblemFound(this, e);
            }
        }//OnPossibleProblemFound

        public event EventHandler<ProblemFoundEventArgs> ProblemFound;
        protected virtual void OnProblemFound(ProblemFoundEventArgs e)
        {
            if (ProblemFound != null)
            {
                ProblemFound(this, e);
            }
        }//OnProblemFound
        #endregion

        #region Solution Folder
        /// <summary>
        /// The solution folder is taken from the first entry of the Solution Explorer selection and
        /// walked like a project, so its nested projects are analyzed.
        /// </summary>
        public void AnalyzeSolutionFolder()
        {
            Project prjX = null;
            object[] obj = (object[])Utils.DteMain.ActiveSolutionProjects;
            prjX = (Project)obj.GetValue(0);
            InitStatusBar(EstimateProject(prjX), "Estimating...");
            ProcessProject(prjX);
            ShutdownStatusBar();
        }//AnalyzeSolutionFolder

        /// <summary>
        /// Like RefreshProject; a solution folder goes through CanProcessProject's solution-folder
        /// branch.
        /// </summary>
        public void RefreshSolutionFolder()
        {
            Project prjX = DataUtils.GetRefreshData_Project();
            InitStatusBar(EstimateProject(prjX), "Estimating...");
            ProcessProject(prjX);
            ShutdownStatusBar();
        }//RefreshSolutionFolder
        #endregion

        #region Estimate
        /// <summary>
        /// Returns the number of items the walk will visit, or 0 when the project is rejected or
        /// enumeration throws.
        /// </summary>
        private int EstimateProject(Project prjX)
        {
            try
            {
                if (CanProcessProject(prjX) == false) return 0;
                return EstimateProjectItems(prjX.ProjectItems);
            }
            catch { return 0; }
        }//EstimateProject

        /// <summary>
        /// Follows ProcessProjectItems: subprojects recurse, only items owned by this collection
        /// count, and children are counted before their parent. The "My Project" and "Properties"
        /// skip is not applied here, so those folders and their files are counted.
        /// </summary>
        private int EstimateProjectItems(ProjectItems piXs)
        {
            int est = 0;
            foreach (ProjectItem prjItX in piXs)
            {
                if (prjItX.SubProject != null)
                {
                    est += EstimateProject(prjItX.SubProject);
                    continue;
                }
                if (prjItX.Collection.Equals(piXs))
                {
                    if (prjItX.ProjectItems != null)
                    {
                        // If a child collection cannot be enumerated, its subtree is left
                        // uncounted, but the item itself is still counted.
                        try { est += EstimateProjectItems(prjItX.ProjectItems); }
                        catch { }
                    }
                    // Each counted item matches one IncrementStatusBar(1) step in
                    // ProcessProjectItem.
                    est++;
                }
            }
            return est;
        }//EstimateProjectItems
        #endregion
    }//Analyzer
}//SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
