/*
 * Runs a fixed sequence of code-analysis rules over one C# or Visual Basic method taken from the
 * Visual Studio code model. It collects the findings in two lists: Problems for definite findings
 * and PossibleProblems for findings reported only as possible. Process_CSharp and Process_VB each
 * parse the method through Grammar and read member facts from the TypeInfo. They then build the
 * method's locals, usages and parameters and pass those lists to the rule methods. Each rule
 * checks its own Options switch first, then either walks Grammar nodes itself or runs a dedicated
 * engine and copies that engine's problems across.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using EnvDTE;
using EnvDTE80;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    /// <summary>
    /// Holds the working state for analysing a method: the collected locals, usages and parameters,
    /// plus flags about the member. Neither Process method clears m_problems or m_possibleproblems,
    /// so a second Process call on the same instance appends to the earlier findings. The
    /// implementor flags are also only overwritten when member info is found. Dispose drops every
    /// list.
    /// </summary>
    internal class MethodEngine :IDisposable
    {
        /// <summary>
        /// References found in the method body. AddUsages_CSharp or AddUsages_VB replaces this list
        /// on every Process call, and the dead-code, With, loop and old-VB checks read it.
        /// </summary>
        private List<UsageInfo> m_usages;
        private List<ParamInfo> m_parameters;
        /// <summary>
        /// Local declarations of the method. The list is built before the usages so that usage
        /// collection can skip the declaration nodes themselves.
        /// </summary>
        private List<LocalInfo> m_locals;

        /// <summary>
        /// Definite findings. Rule methods and the sub-engines' copied results are appended here,
        /// and callers read them through Problems.
        /// </summary>
        private List<Problem> m_problems;
        /// <summary>
        /// Findings reported only as possible: unused parameters, short parameter names, methods
        /// without functionality, property-like methods, optional public parameters and too many
        /// parameters.
        /// </summary>
        private List<Problem> m_possibleproblems;

        /// <summary>
        /// Member facts for the current method from TypeInfo.GetMemberInfo. It may be null, and in
        /// that case MethodHasNoFunctionality stops at once.
        /// </summary>
        private MemberInfo m_memberInfo;
        private bool m_isImplementor;
        /// <summary>
        /// True only when the member is an implementor whose ImplementorKind is not Overload. In
        /// that case AddParameters returns an empty list, MethodHasTooManyParameters skips the
        /// method, and DeadCode_VB reports no unused parameters.
        /// </summary>
        private bool m_isImplementorWithoutOverloads;
        /// <summary>
        /// Set from Utils for each processed method. The InitializeComponent and XAML-connect flags
        /// exempt the method from the name-conflict, statement-count and property-like checks.
        /// </summary>
        private bool m_isInitializeComponent;
        private bool m_isXamlConnect;

        /// <summary>
        /// Starts with empty lists and all flags false, so an instance that has not yet processed a
        /// method reports nothing.
        /// </summary>
        public MethodEngine()
        {
            m_usages = new List<UsageInfo>();
            m_parameters = new List<ParamInfo>();
            m_locals = new List<LocalInfo>();

            m_problems = new List<Problem>();
            m_possibleproblems = new List<Problem>();

            m_isImplementor = false;
            m_isImplementorWithoutOverloads = false;
            m_isInitializeComponent = false;
            m_isXamlConnect = false;
        }

        /// <summary>
        /// Returns the live list, not a copy. Problems added later are visible to a caller already
        /// holding it, and after Dispose the property returns null.
        /// </summary>
        public List<Problem> Problems
        {
            get
            {
                return m_problems;
            }
        }

        /// <summary>
        /// Same live-list behaviour as Problems, for the findings kept apart as possible problems.
        /// </summary>
        public List<Problem> PossibleProblems
        {
            get
            {
                return m_possibleproblems;
            }
        }

        /// <summary>
        /// Picks local constants declared as strings (Kind LocalConst and IsStringDecl both true).
        /// The constant-promotion and literal-hiding checks all filter m_locals with it.
        /// </summary>
        private bool StringConstantsPredicate(LocalInfo local)
        {
            return local.Kind == DeadCodeKind.LocalConst && local.IsStringDecl;
        }

        /// <summary>
        /// Works on IElement, so the same predicate filters both the ParamInfo and LocalInfo lists
        /// in the dead-code methods.
        /// </summary>
        private bool NotUsedPredicate(IElement element)
        {
            return !element.IsUsed;
        }

        /// <summary>
        /// Reports an optional parameter only when it is reachable from outside: the method (or,
        /// for an accessor, its property) must be public, and so must every enclosing type out to
        /// the outermost one. For example, a public method with an optional parameter in a public
        /// class nested inside an internal class returns false, because the walk meets the internal
        /// class.
        /// </summary>
        private bool OptionalParamsPredicate(ParamInfo param)
        {
            if (!param.IsOptional)
                return false;

            //check for public parent types, and public property (if any)

            CodeFunction cf = param.CodElement as CodeFunction;
            // Non-null when the function is a property accessor. In that case the property's
            // access decides, not the accessor's.
            CodeProperty prop = cf.Parent as CodeProperty;

            // This starting type is kept only for a plain public function. For an accessor it is
            // replaced by the property's parent, and a non-public plain function returns false
            // before the loop.
            CodeType ct = cf.Access != vsCMAccess.vsCMAccessPublic ? null : cf.Parent as CodeType;

            if (prop != null)
            {
                if (prop.Access != vsCMAccess.vsCMAccessPublic)
                    return false;

                ct = prop.Parent as CodeType;
            }
            else if (cf.Access != vsCMAccess.vsCMAccessPublic)
                return false;

            // Walks outward one type at a time for as long as each type is public.
            while ((ct.Access == vsCMAccess.vsCMAccessPublic))
            {
                CodeType newParentCt = ct.Parent as CodeType;

                // The parent is no longer a CodeType, such as a namespace, so every type in the
                // chain was public.
                if (newParentCt == null)
                    return true;

                ct = newParentCt;
            }

            // The loop stopped on a non-public type somewhere in the chain.
            return false;
        }

        /// <summary>
        /// Selects usages whose QualifiedString is exactly "*". UnnecessaryUseOfWith counts only
        /// these when deciding whether a With block earns its keep.
        /// </summary>
        private bool DottedOnlyPredicate(UsageInfo usage)
        {
            return usage.QualifiedString == "*";
        }

        /// <summary>
        /// Entry point for a C# method. The cast to CodeFunction throws for any element that is not
        /// a function. The order matters: Grammar.Parse comes first, the implementor flags are set
        /// before AddParameters reads them, and locals are built before usages so declaration nodes
        /// can be excluded. The same list instances are then shared by the rule methods.
        /// </summary>
        public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            CodeFunction cfX = (CodeFunction)ceX;

            // Every later check queries Grammar with node indexes and symbol names, never with the
            // method itself, so this parse of ceX has to come before all of them.
            Grammar.Parse(ceX);

            m_memberInfo = typeinfo.GetMemberInfo(ceX);

            // When no member info exists, the two implementor flags are left as they are: false on
            // a fresh instance, or the values from the previous method on a reused one.
            if (m_memberInfo != null)
            {
                m_isImplementor = m_memberInfo.IsImplementor;
                m_isImplementorWithoutOverloads = m_isImplementor && m_memberInfo.ImplementorKind != ImplementorKind.Overload;
            }

            m_isInitializeComponent = Utils.IsInitializeComponentMethod(ceX);
            m_isXamlConnect = Utils.IsXamlConnectMethod(ceX);

            // The locals feed AddUsages_CSharp so that declaring identifiers are not counted as
            // usages of themselves.
            m_locals = AddLocalDeclarations_CSharp(cfX);
            m_usages = AddUsages_CSharp(ceX, m_locals);
            // Runs after the implementor flags are set, because an implementor without overloads
            // gets an empty parameter list here.
            m_parameters = AddParameters(typeinfo, cfX);

            // Dead-code analysis comes first and receives the three freshly built lists. The rules
            // after it run in the order written, each guarded by its own Options switch.
            DeadCode_CSharp(typeinfo, ceX, m_usages, m_parameters, m_locals);
            MethodSeemsProperty_CSharp(ceX, typeinfo);
            MethodHasNoFunctionality(typeinfo, ceX);
            MethodIsTooComplex_CSharp(typeinfo, ceX);
            LocalsHideTypeFields(typeinfo, ceX, m_locals, m_parameters);
            EnsureProperStringIntialization_CSharp(m_locals);
            CheckForAssignmentInCSharpConditions(typeinfo, ceX);
            MethodHasEmptyStructureBlocks_CSharp(typeinfo, ceX);
            MethodHasTooManyParameters(typeinfo, ceX);
            SelectCaseWithMissingCaseElse_CSharp(typeinfo, ceX);
            IfConditionsWithTrueOrFalse_CSharp(typeinfo, ceX);
            ConstructorInAbstractType(typeinfo, ceX);
            ProtectedVirtualInSealedType(typeinfo, ceX);
            StaticInGenericType(typeinfo, ceX);
            InconsistentConstructor_CSharp(typeinfo, ceX);
            StringConcatenationAnalysis_CSharp(typeinfo, ceX, m_parameters, m_locals);
            VisualBasicReplaceUsage_CSharp(typeinfo, ceX, m_usages);
            LocalConstValueHidesFieldConstValue_CSharp(typeinfo, ceX, m_locals);
            StringLiteralHidesConstantDeclValue_CSharp(typeinfo, ceX, m_locals);
            CheckMethodStatementCount(typeinfo, ceX);
            CheckBlockConditionComplexity_CSharp(typeinfo, ceX);
            AvoidSmallDeclarationNames_CSharp(typeinfo, ceX, m_locals, m_parameters);
            MethodAndPropertyNamesConflict(typeinfo, ceX);
            // The grammar symbol names differ between the two languages; C# uses the lower-case,
            // underscored forms such as "throw_statement" and "statement".
            ReportThrowExceptionStatements(typeinfo, ceX, "throw_statement");
            IndependentConditionInsideFor_CSharp(typeinfo, ceX, m_usages);
            ReportGCCollectCalls(typeinfo, ceX, "statement");
            AvoidObjectConstructionInLoops_CSharp(typeinfo, ceX, m_usages);
            // Runs after the checks that read the string constants, and appends them to the
            // type-wide LocalConsts collection.
            PrepareLocalConstantsCollection(typeinfo);
            CheckForOldVBMethods_CSharp(typeinfo, ceX, m_usages);
            NestedLoopBlocks_CSharp(typeinfo, ceX);
        }

        /// <summary>
        /// Entry point for a Visual Basic method, with the same setup order as Process_CSharp. It
        /// adds the VB-only rules (optional parameters, Exit Function, With blocks, type
        /// characters, ReDim in loops) and omits the C# assignment-in-condition check. A few shared
        /// rules run in a different position than in the C# sequence.
        /// </summary>
        public void Process_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            CodeFunction cfX = (CodeFunction)ceX;

            Grammar.Parse(ceX);

            m_memberInfo = typeinfo.GetMemberInfo(ceX);

            if (m_memberInfo != null)
            {
                m_isImplementor = m_memberInfo.IsImplementor;
                m_isImplementorWithoutOverloads = m_isImplementor && m_memberInfo.ImplementorKind != ImplementorKind.Overload;
            }

            m_isInitializeComponent = Utils.IsInitializeComponentMethod(ceX);
            m_isXamlConnect = Utils.IsXamlConnectMethod(ceX);

            // As in C#, the locals are collected first so AddUsages_VB can leave out VariableName
            // tokens that are declarations.
            m_locals = AddLocalDeclarations_VB(cfX);
            m_usages = AddUsages_VB(ceX, m_locals);
            m_parameters = AddParameters(typeinfo, cfX);

            DeadCode_VB(typeinfo, ceX, m_usages, m_parameters, m_locals);
            OptionalParam_VB(typeinfo, ceX, m_parameters);
            MethodSeemsProperty_VB(typeinfo, ceX);
            MethodHasNoFunctionality(typeinfo, ceX);
            MethodIsTooComplex_VB(typeinfo, ceX);
            LocalsHideTypeFields(typeinfo, ceX, m_locals, m_parameters);
            LocalConstValueHidesFieldConstValue_VB(typeinfo, ceX, m_locals);
            StringLiteralHidesConstantDeclValue_VB(typeinfo, ceX, m_locals);
            EnsureProperStringIntialization_VB(m_locals);
            MethodHasEmptyStructureBlocks_VB(typeinfo, ceX);
            MethodHasTooManyParameters(typeinfo, ceX);
            SelectCaseWithMissingCaseElse_VB(typeinfo, ceX);
            IfConditionsWithTrueOrFalse_VB(typeinfo, ceX);
            UseReturnInsteadExitFunction(typeinfo, ceX);
            ConstructorInAbstractType(typeinfo, ceX);
            ProtectedVirtualInSealedType(typeinfo, ceX);
            StaticInGenericType(typeinfo, ceX);
            InconsistentConstructor_VB(typeinfo, ceX);
            StringConcatenationAnalysis_VB(typeinfo, ceX, m_parameters, m_locals);
            VisualBasicReplaceUsage_VB(typeinfo, ceX, m_usages);
            UnnecessaryUseOfWith(typeinfo, ceX, m_usages);
            CheckMethodStatementCount(typeinfo, ceX);
            CheckBlockConditionComplexity_VB(typeinfo, ceX);
            AvoidSmallDeclarationNames_VB(typeinfo, ceX, m_locals, m_parameters);
            SearchForVBTypeCharacterDeclarations(typeinfo, ceX, m_locals);
            MethodAndPropertyNamesConflict(typeinfo, ceX);
            IndependentConditionInsideFor_VB(typeinfo, ceX, m_usages);
            ReportThrowExceptionStatements(typeinfo, ceX, "ThrowStatement");
            ReportGCCollectCalls(typeinfo, ceX, "Statement");
            AvoidObjectConstructionInLoops_VB(typeinfo, ceX, m_usages);
            PrepareLocalConstantsCollection(typeinfo);
            CheckForOldVBMethods_VB(typeinfo, ceX, m_usages);
            ReDimStatementsWithinLoops_VB(typeinfo, ceX, m_usages);
            NestedLoopBlocks_VB(typeinfo, ceX);
        }

        #region language-agnostic

        /// <summary>
        /// Same pattern as the other engine-backed rules: return if the option is off, run a
        /// dedicated engine, and copy its problems into m_problems. The using block disposes the
        /// engine only after the copy is done.
        /// </summary>
        private void NestedLoopBlocks_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.NestedBlocks)
                return;

            using (NestedLoopBlocksEngine engine = new NestedLoopBlocksEngine())
            {
                engine.Process_VB(typeinfo, ceX);

                foreach (Problem problem in engine.Problems)
                    m_problems.Add(problem);
            }
        }

        /// <summary>
        /// C# counterpart of NestedLoopBlocks_VB, running the same engine through its
        /// Process_CSharp method.
        /// </summary>
        private void NestedLoopBlocks_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.NestedBlocks)
                return;

            using (NestedLoopBlocksEngine engine = new NestedLoopBlocksEngine())
            {
                engine.Process_CSharp(typeinfo, ceX);

                foreach (Problem problem in engine.Problems)
                    m_problems.Add(problem);
            }
        }

        /// <summary>
        /// The parameter named m_usages hides the field of the same name. Process_VB passes the
        /// field's list in, so both names refer to the same list here.
        /// </summary>
        private void ReDimStatementsWithinLoops_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> m_usages)
        {
            if (!Options.Optimization.ReDimInLoop)
                return;

            using (ReDimStatementInLoopEngine engine = new ReDimStatementInLoopEngine())
            {
                engine.Process(typeinfo, ceX, m_usages);

                foreach (Problem problem in engine.Problems)
                    m_problems.Add(problem);
            }
        }

        /// <summary>
        /// OldVBMethodsEngine is built with false here and with true in VisualBasicReplaceUsage_VB.
        /// The two uses report under different Options switches,
        /// PotentialProblems.VBSpecificFunctions here and Optimization.VBSpecificReplaceUsage
        /// there.
        /// </summary>
        private void CheckForOldVBMethods_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            if (!Options.PotentialProblems.VBSpecificFunctions)
                return;

            using (OldVBMethodsEngine engine = new OldVBMethodsEngine(false))
            {
                engine.Search_VB(typeinfo, ceX, usages);

                foreach (Problem problem in engine.Problems)
                    m_problems.Add(problem);
            }
        }

        /// <summary>
        /// C# counterpart of CheckForOldVBMethods_VB, running the same engine configuration through
        /// Search_CSharp over the C# usages.
        /// </summary>
        private void CheckForOldVBMethods_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            if (!Options.PotentialProblems.VBSpecificFunctions)
                return;

            using (OldVBMethodsEngine engine = new OldVBMethodsEngine(false))
            {
                engine.Search_CSharp(typeinfo, ceX, usages);

                foreach (Problem problem in engine.Problems)
                    m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Appends this method's string constants to a list owned by the TypeInfo, so the list
        /// grows with every method processed for that type. Processing the same method twice adds
        /// its constants twice.
        /// </summary>
        private void PrepareLocalConstantsCollection(TypeInfo typeinfo)
        {
            //we can skip this algorithm in case in-place constants are not analyzed
            if (!Options.Optimization.LocalConstantsPromoting)
                return;

            typeinfo.LocalConsts.AddRange(m_locals.FindAll(StringConstantsPredicate));
        }

        /// <summary>
        /// Unlike the using-based rules, this engine is not disposed. Its reference is just dropped
        /// after its problems are copied with AddRange.
        /// </summary>
        private void AvoidObjectConstructionInLoops_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            if (!Options.Optimization.ObjectConstructionInLoop)
                return;

            ObjectConstructionInLoopEngine engine = new ObjectConstructionInLoopEngine();
            engine.Process_VB(typeinfo, ceX, usages);

            m_problems.AddRange(engine.Problems);

            engine = null;
        }

        private void AvoidObjectConstructionInLoops_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            if (!Options.Optimization.ObjectConstructionInLoop)
                return;

            ObjectConstructionInLoopEngine engine = new ObjectConstructionInLoopEngine();
            engine.Process_CSharp(typeinfo, ceX, usages);

            m_problems.AddRange(engine.Problems);

            engine = null;
        }

        /// <summary>
        /// Scans the text of every statement node, lower-cased, so "GC.Collect()" and
        /// "System.GC.Collect()" both match the prefix test. The symbol argument carries the
        /// grammar's statement name for the current language.
        /// </summary>
        private void ReportGCCollectCalls(TypeInfo typeinfo, CodeElement ceX, string symbol)
        {
            if (!Options.Optimization.GCCollectCalls)
                return;

            foreach (int iNode in Grammar.FindAll(symbol))
            {
                string pattern = Grammar.GetValue(iNode).ToLower();

                if (pattern.StartsWith("gc.collect") || pattern.StartsWith("system.gc.collect"))
                {
                    LocalInfo element = new LocalInfo(ceX, iNode);
                    // The problem span is kept on one line and covers only the call name: 10
                    // columns for the short form, or 17 for the form qualified with System.
                    element.EndLine = element.Line;

                    if (pattern.StartsWith("gc.collect"))
                        element.EndCol = element.Col + "gc.collect".Length;
                    else
                        element.EndCol = element.Col + "system.gc.collect".Length;

                    Problem problem = new Problem(element, CategoryKind.Optimization, OptimizationKind.GCCollectCalls);
                    m_problems.Add(problem);

                }   //if
            }   //foreach
        }

        /// <summary>
        /// Every node of the given throw-statement symbol is reported, whatever it throws. The span
        /// covers just the five columns of the keyword.
        /// </summary>
        private void ReportThrowExceptionStatements(TypeInfo typeinfo, CodeElement ceX, string statementName)
        {
            if (!Options.Optimization.ThrowException)
                return;

            foreach (int iNode in Grammar.FindAll(statementName))
            {
                LocalInfo element = new LocalInfo(ceX, iNode);

                element.EndLine = element.Line;
                element.EndCol = element.Col + "throw".Length;

                Problem problem = new Problem(element, CategoryKind.Optimization, OptimizationKind.ThrowException);
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Same engine in both languages; the VB and C# wrappers differ only in which Process
        /// method they call.
        /// </summary>
        private void IndependentConditionInsideFor_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            if (!Options.Optimization.IndependentConditionInLoop)
                return;

            IndependentTestInLoopEngine engine = new IndependentTestInLoopEngine();
            engine.Process_VB(typeinfo, ceX, usages);

            m_problems.AddRange(engine.Problems);

            engine = null;
        }

        private void IndependentConditionInsideFor_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            if (!Options.Optimization.IndependentConditionInLoop)
                return;

            IndependentTestInLoopEngine engine = new IndependentTestInLoopEngine();
            engine.Process_CSharp(typeinfo, ceX, usages);

            m_problems.AddRange(engine.Problems);

            engine = null;
        }

        /// <summary>
        /// Flags a method named like a property accessor, such as getName or set_Name, when the
        /// type also has a property with the remaining name. The comparison ignores case. Only
        /// function elements are checked, and InitializeComponent and XAML-connect methods are
        /// exempt.
        /// </summary>
        private void MethodAndPropertyNamesConflict(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.PotentialProblems.MethodPropertyConflict)
                return;

            if (m_isInitializeComponent || m_isXamlConnect)
                return;

            if (ceX.Kind != vsCMElement.vsCMElementFunction)
                return;

            string methodNameLower = ceX.Name.ToLower();
            string methodNamePlain = string.Empty;

            // The prefix is removed in lower case: "get_Name" becomes "name" and "GetName" becomes
            // "name". A name such as "Setup" becomes "up". Names without a get or set prefix keep
            // methodNamePlain empty.
            if (methodNameLower.StartsWith("get"))
            {
                if (methodNameLower.StartsWith("get_"))
                    methodNamePlain = methodNameLower.Substring(4);
                else
                    methodNamePlain = methodNameLower.Substring(3);
            }
            else if (methodNameLower.StartsWith("set"))
            {
                if (methodNameLower.StartsWith("set_"))
                    methodNamePlain = methodNameLower.Substring(4);
                else
                    methodNamePlain = methodNameLower.Substring(3);
            }

            // Stops at the first matching property, so a method yields at most one conflict
            // problem. The property's original casing goes into the message.
            foreach (CodeElement component in typeinfo.CodType.Members)
            {
                if (component.Kind == vsCMElement.vsCMElementProperty && component.Name.ToLower().Equals(methodNamePlain))
                {
                    Problem problem = new Problem(new MemberInfo(typeinfo.CodType as CodeElement, ceX), CategoryKind.PotentialProblems, PotentialProblemsKind.MethodPropertyConflict, component.Name);
                    m_problems.Add(problem);

                    break;
                }
            }
        }

        /// <summary>
        /// Flags VB locals whose declaring token is followed by a type-character node. The text of
        /// the token's parent node goes into the message.
        /// </summary>
        private void SearchForVBTypeCharacterDeclarations(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals)
        {

            if (!Options.Standards.VBTypeCharactersUsage)
                return;

            foreach (LocalInfo local in locals)
            {
                int iSibling = Grammar.GetNextSibling(local.NodeIndex);

                if (Grammar.GetNodeSymbolID(iSibling) == VB_SymbolID.TypeCharacter)
                {
                    Problem problem = new Problem(local, CategoryKind.Standards, StandardsKind.VBTypeCharactersUsage, Grammar.GetValue(Grammar.GetParent(local.NodeIndex)));
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Reports VB locals of kind LocalVar whose names are shorter than DeclarationSizeValue.
        /// Loop variables are exempt through IsDeclarationOkay_VB. Short parameter names are always
        /// reported, but only as possible problems. With a limit of 3, a local "ix" (length 2) is
        /// reported and "idx" is not.
        /// </summary>
        private void AvoidSmallDeclarationNames_VB(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals, List<ParamInfo> parameters)
        {
            if (!Options.Standards.DeclarationSize)
                return;

            ArrayList forInitializers = new ArrayList();

            // A For statement whose third-position child is not a TypeSpec declares no type of its
            // own. The text of its first child is collected so that a local reused as a loop
            // counter is exempt later.
            foreach (int iFor in Grammar.FindAll("ForStatement"))
            {
                int iSpecType = Grammar.GetChild(iFor, 2);

                if (Grammar.GetNodeSymbolID(iSpecType) != VB_SymbolID.TypeSpec)
                {
                    string varName = Grammar.GetValue(Grammar.GetChild(iFor));
                    forInitializers.Add(varName);
                }
            }

            //loop on all methods and analyze their local declarations
            foreach (LocalInfo local in locals)
            {
                //skip code with no or small local declarations
                if (local.Kind == DeadCodeKind.LocalVar && local.Name.Length < Options.Standards.DeclarationSizeValue)
                {
                    // Only short LocalVar locals reach this point. IsDeclarationOkay_VB decides
                    // whether loop-counter use exempts them.
                    if (!IsDeclarationOkay_VB(local, forInitializers))
                    {
                        Problem problem = new Problem(local, CategoryKind.Standards, StandardsKind.DeclarationSize);
                        m_problems.Add(problem);
                    }
                }
            }

            // Parameters are not exempted by loop usage. A short parameter name goes to the
            // possible-problem list rather than m_problems.
            foreach (ParamInfo param in parameters)
            {
                //skip code with no or small local declarations
                if (param.Name.Length < Options.Standards.DeclarationSizeValue)
                {
                    Problem problem = new Problem(param, CategoryKind.Standards, StandardsKind.DeclarationSize);
                    m_possibleproblems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Returns true when a short local name should be tolerated because it is a For loop
        /// variable. When DeclarationSizeReportForInitializer is set, nothing is tolerated.
        /// </summary>
        private bool IsDeclarationOkay_VB(LocalInfo local, ArrayList forinitializers)
        {
            if (Options.Standards.DeclarationSizeReportForInitializer)
                return false;

            // Two grandparent steps climb four levels from the name token to the node where a For
            // statement is expected when the local is declared in its header.
            int iForInit = Grammar.GetGrandParent(local.NodeIndex);
            iForInit = Grammar.GetGrandParent(iForInit);

            //a loop variable declared with its own type in the 'For' statement is accepted
            if (Grammar.GetNodeSymbolID(iForInit) == VB_SymbolID.ForStatement &&
                Grammar.GetNodeSymbolID(Grammar.GetChild(iForInit, 2)) == VB_SymbolID.TypeSpec)
                return true;

            //the for initializer variables are pre-collected
            if (forinitializers.Contains(local.Name))
                return true;

            return false;
        }

        /// <summary>
        /// C# version of the short-name check, with the same thresholds and the same split between
        /// locals (definite) and parameters (possible).
        /// </summary>
        private void AvoidSmallDeclarationNames_CSharp(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals, List<ParamInfo> parameters)
        {
            if (!Options.Standards.DeclarationSize)
                return;

            ArrayList forInitializers = new ArrayList();

            //loop on all methods and analyze their local declarations
            foreach (int iFor in Grammar.FindAll("for_statement"))
            {
                // Three first-child steps descend from for_statement into its initializer. When
                // that node is VariableDeclarators, the text of its first child is stored and
                // later compared against local names.
                int iForInit = Grammar.GetChild(iFor);
                iForInit = Grammar.GetChild(iForInit);
                iForInit = Grammar.GetChild(iForInit);

                if (Grammar.GetNodeSymbolID(iForInit) == CSharp_SymbolID.VariableDeclarators)
                {
                    string varname = Grammar.GetValue(Grammar.GetChild(iForInit));

                    forInitializers.Add(varname);
                }
            }

            foreach (LocalInfo local in locals)
            {
                if (local.Kind == DeadCodeKind.LocalVar && local.Name.Length < Options.Standards.DeclarationSizeValue)
                {
                    if (!IsDeclarationOkay_CSharp(local, forInitializers))
                    {
                        Problem problem = new Problem(local, CategoryKind.Standards, StandardsKind.DeclarationSize);
                        m_problems.Add(problem);
                    }
                }
            }

            foreach (ParamInfo param in parameters)
            {
                if (param.Name.Length < Options.Standards.DeclarationSizeValue)
                {
                    Problem problem = new Problem(param, CategoryKind.Standards, StandardsKind.DeclarationSize);
                    m_possibleproblems.Add(problem);
                }
            }
        }

        /// <summary>
        /// C# counterpart of IsDeclarationOkay_VB, with the same early false when
        /// DeclarationSizeReportForInitializer is set.
        /// </summary>
        private bool IsDeclarationOkay_CSharp(LocalInfo local, ArrayList forinitializers)
        {
            //for structures we must get the very first '.ForInitializer' that is in the parents chain
            if (Options.Standards.DeclarationSizeReportForInitializer)
                return false;

            // GetDirectParent gives 0 when there is no enclosing ForInitializer. When there is one
            // and its grandchild is a Type node, the loop variable is declared with its own type
            // and is accepted.
            int iForInit = Grammar.GetDirectParent(local.NodeIndex, CSharp_SymbolID.ForInitializer);
            if (iForInit != 0 && Grammar.GetNodeSymbolID(Grammar.GetChild(Grammar.GetChild(iForInit))) == CSharp_SymbolID.Type)
                return true;

            //the for initializer variables are pre-collected
            if (forinitializers.Contains(local.Name))
                return true;

            return false;
        }

        /// <summary>
        /// One Cyclomatic instance is reused for every block symbol. Each helper call reports the
        /// blocks of one symbol kind whose condition count exceeds the limit.
        /// </summary>
        private void CheckBlockConditionComplexity_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.BlockConditionComplexity)
                return;

            Cyclomatic complexity = new Cyclomatic();

            //no need to look for _Statement symbols like CaseStatement etc - that complexity is always constant for all children
            CheckBlockConditionComplexityHelper_VB(ceX, complexity, "IfThenStatement");
            CheckBlockConditionComplexityHelper_VB(ceX, complexity, "ElseIfStatement");
            CheckBlockConditionComplexityHelper_VB(ceX, complexity, "ElseStatement");
            CheckBlockConditionComplexityHelper_VB(ceX, complexity, "LineIfThenStatement");
            CheckBlockConditionComplexityHelper_VB(ceX, complexity, "DoLoopWhileUntilStatement");
            CheckBlockConditionComplexityHelper_VB(ceX, complexity, "DoUntilLoopStatement");
            CheckBlockConditionComplexityHelper_VB(ceX, complexity, "DoWhileLoopStatement");
            CheckBlockConditionComplexityHelper_VB(ceX, complexity, "WhileStatement");
        }

        /// <summary>
        /// For each block node of the given symbol, the condition node is counted and 1 is added.
        /// For example, if CountSymbolConditions_VB returns 3 the block weighs 4, and with
        /// BlockConditionComplexityValue 3 it is reported as "4:if".
        /// </summary>
        private void CheckBlockConditionComplexityHelper_VB(CodeElement ceX, Cyclomatic complexity, string symbol)
        {
            int iCond;
            int iRet;
            string sBlockName = "";

            foreach (int iId in Grammar.FindAll(symbol))
            {
                iRet = 0;
                sBlockName = "";

                switch (symbol)
                {
                    case "IfThenStatement":
                        iCond = Grammar.GetChild(iId);
                        iRet = complexity.CountSymbolConditions_VB(iCond) + 1;
                        sBlockName = "if";
                        break;
                    case "ElseIfStatement":
                        iCond = Grammar.GetChild(iId);
                        iRet = complexity.CountSymbolConditions_VB(iCond) + 1;
                        sBlockName = "elseif";
                        break;
                    case "LineIfThenStatement":
                        iCond = Grammar.GetChild(iId);
                        iRet = complexity.CountSymbolConditions_VB(iCond) + 1;
                        sBlockName = "if";
                        break;
                    case "DoUntilLoopStatement":
                        iCond = Grammar.GetChild(iId);
                        iRet = complexity.CountSymbolConditions_VB(iCond) + 1;
                        sBlockName = "do";
                        break;
                    case "DoWhileLoopStatement":
                        iCond = Grammar.GetChild(iId);
                        iRet = complexity.CountSymbolConditions_VB(iCond) + 1;
                        sBlockName = "do";
                        break;
                    case "WhileStatement":
                        iCond = Grammar.GetChild(iId);
                        iRet = complexity.CountSymbolConditions_VB(iCond) + 1;
                        sBlockName = "while";
                        break;
                    case "DoLoopWhileUntilStatement":
                        // The index GetNumChildren(iId) selects the last child, the loop tag. Its
                        // first child is the Boolean expression, because a Do…Loop While/Until
                        // carries its condition at the end.
                        iCond = Grammar.GetChild(iId, Grammar.GetNumChildren(iId));        //.LoopWhileUntilTag
                        iCond = Grammar.GetChild(iCond);                                    //.BooleanExpression
                        iRet = complexity.CountSymbolConditions_VB(iCond) + 1;
                        sBlockName = "do";
                        break;
                }

                // The comparison is strictly greater, so a weight equal to the limit passes.
                if (iRet > Options.CodeComplexity.BlockConditionComplexityValue)
                {
                    CheckBlockConditionComplexityHelper_AddProblem(ceX, iId, sBlockName, iRet, symbol);
                }
            }
        }

        /// <summary>
        /// C# counterpart, covering if, else-if, while and do blocks.
        /// </summary>
        private void CheckBlockConditionComplexity_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.BlockConditionComplexity)
                return;

            Cyclomatic complexity = new Cyclomatic();

            //no need to look for _Statement symbols like CaseStatement etc - that complexity is always constant for all children
            CheckBlockConditionComplexityHelper_CSharp(ceX, complexity, "if_statement");
            CheckBlockConditionComplexityHelper_CSharp(ceX, complexity, "else_if_statement");
            CheckBlockConditionComplexityHelper_CSharp(ceX, complexity, "while_statement");
            CheckBlockConditionComplexityHelper_CSharp(ceX, complexity, "do_statement");
        }

        /// <summary>
        /// Builds a one-line span that covers only the keyword text. "else if" spans 7 columns and
        /// "if" spans 2. The message has the form weight:keyword, for example "4:while".
        /// </summary>
        private void CheckBlockConditionComplexityHelper_AddProblem(CodeElement ceX, int iNode, string sBlockName, int iRet, string symbol)
        {
            LocalInfo li = new LocalInfo(ceX, iNode, DeadCodeKind.None);         //for consistency we need its name ('if')
            li.EndLine = li.Line;
            li.EndCol = li.Col + sBlockName.Length;

            Problem problem = new Problem(li, CategoryKind.CodeComplexity, CodeComplexityKind.BlockConditionComplexity, iRet.ToString() + ":" + sBlockName);
            m_problems.Add(problem);
        }

        private void CheckBlockConditionComplexityHelper_CSharp(CodeElement ceX, Cyclomatic complexity, string symbol)
        {
            int iCond;
            int iRet;
            string sBlockName = "";

            foreach (int iId in Grammar.FindAll(symbol))
            {
                iRet = 0;
                sBlockName = "";

                switch (symbol)
                {
                    case "if_statement":
                        iCond = Grammar.GetChild(iId);
                        iRet = complexity.CountSymbolConditions_CSharp(iCond) + 1;
                        sBlockName = "if";
                        break;
                    case "else_if_statement":
                        iCond = Grammar.GetChild(iId);
                        iRet = complexity.CountSymbolConditions_CSharp(iCond) + 1;
                        sBlockName = "else if";
                        break;
                    case "while_statement":
                        iCond = Grammar.GetChild(iId);
                        iRet = complexity.CountSymbolConditions_CSharp(iCond) + 1;
                        sBlockName = "while";
                        break;
                    case "do_statement":
                        // A C# do statement ends with its condition, so the last child is taken
                        // directly as the Boolean expression.
                        iCond = Grammar.GetChild(iId, Grammar.GetNumChildren(iId));        //.BooleanExpression
                        iRet = complexity.CountSymbolConditions_CSharp(iCond) + 1;
                        sBlockName = "do";
                        break;
                }

                if (iRet > Options.CodeComplexity.BlockConditionComplexityValue)
                {
                    CheckBlockConditionComplexityHelper_AddProblem(ceX, iId, sBlockName, iRet, symbol);
                }
            }
        }

        /// <summary>
        /// Counts every statement node in the parsed method and reports the count when it is above
        /// MethodLineCountValue. If Utils.Language is neither VB nor C#, the count stays 0 and
        /// nothing is reported. Generated InitializeComponent and XAML-connect methods are skipped.
        /// </summary>
        private void CheckMethodStatementCount(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.MethodLineCount)
                return;

            if (m_isInitializeComponent || m_isXamlConnect)
                return;

            int linesCount = 0;

            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
                linesCount = Grammar.Count("Statement");
            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                linesCount = Grammar.Count("statement");

            if (linesCount > Options.CodeComplexity.MethodLineCountValue)
            {
                Problem problem = new Problem(new MemberInfo(typeinfo.CodType as CodeElement, ceX), CategoryKind.CodeComplexity, CodeComplexityKind.MethodLineCount, linesCount.ToString());
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Reports, as a possible problem, a method whose statements are all local declarations or
        /// that has no statements at all. Interface implementations, abstract and virtual members
        /// are skipped. Constructors and property accessors are also skipped unless their report
        /// options are set. ImplementorKind is tested bit by bit, so combined flags are handled.
        /// </summary>
        private void MethodHasNoFunctionality(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.NoFunctionality)
                return;

            if (m_memberInfo == null)
                return;

            CodeFunction cf = (CodeFunction)ceX;

            if ((m_memberInfo.ImplementorKind & ImplementorKind.Interface) == ImplementorKind.Interface)
                return;

            if (!Options.CodeComplexity.NoFunctionalityReportConstructors && cf.FunctionKind == vsCMFunction.vsCMFunctionConstructor)
                return;

            if (!Options.CodeComplexity.NoFunctionalityReportProperties && (cf.FunctionKind == vsCMFunction.vsCMFunctionPropertyGet || cf.FunctionKind == vsCMFunction.vsCMFunctionPropertySet))
                return;

            if ((m_memberInfo.ImplementorKind & ImplementorKind.Abstract) == ImplementorKind.Abstract)
                return;

            if ((m_memberInfo.ImplementorKind & ImplementorKind.Virtual) == ImplementorKind.Virtual)
                return;

            bool hasAnyExprs = false;

            List<int> stxs = new List<int>();

            // The symbol for a declaration-only statement differs per language. Only statements
            // whose first child is that symbol count as doing nothing.
            int noSpecSymbolID = 0;

            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
            {
                stxs = Grammar.FindAll("Statement");
                noSpecSymbolID = VB_SymbolID.LocalDeclarationStatement;
            }
            else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
            {
                stxs = Grammar.FindAll("statement");
                noSpecSymbolID = CSharp_SymbolID.DeclarationStatement;
            }

            foreach (int iStatement in stxs)
            {
                // The first statement that is anything other than a declaration ends the scan. An
                // empty statement list leaves hasAnyExprs false, so a method with an empty body is
                // reported.
                if (Grammar.GetNodeSymbolID(Grammar.GetChild(iStatement)) != noSpecSymbolID)
                {
                    hasAnyExprs = true;
                    break;
                }
            }

            if (!hasAnyExprs)
            {
                Problem problem = new Problem(new MemberInfo(m_memberInfo), CategoryKind.CodeComplexity, CodeComplexityKind.NoFunctionality);
                m_possibleproblems.Add(problem);
            }
        }

        /// <summary>
        /// Flags static (IsShared) functions declared in a generic class. Types that do not cast to
        /// CodeClass2 are skipped.
        /// </summary>
        private void StaticInGenericType(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.Standards.StaticInGenericTypes)
                return;

            //this cast should work if (1) C# is in use and (2) version is .NET 2.0 at least
            CodeClass2 ccParent = typeinfo.CodType as CodeClass2;

            if (ccParent == null)
                return;

            if (ccParent.IsGeneric)
            {
                CodeFunction cfn = ceX as CodeFunction;

                if (cfn == null)
                    return;

                if (cfn.IsShared)
                {
                    Problem problem = new Problem(new MemberInfo(typeinfo.CodType as CodeElement, ceX), CategoryKind.Standards, StandardsKind.StaticInGenericTypes);
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// In a sealed class, a protected function is reported with "protected" and a virtual
        /// function with "virtual". A protected virtual function is reported once, as "protected",
        /// because the branches are exclusive.
        /// </summary>
        private void ProtectedVirtualInSealedType(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.Standards.ProtectedVirtualInSealedTypes)
                return;

            //this cast should work if (1) C# is in use and (2) version is .NET 2.0 at least
            CodeClass2 ccParent = typeinfo.CodType as CodeClass2;

            if (ccParent == null)
                return;

            if (ccParent.InheritanceKind == vsCMInheritanceKind.vsCMInheritanceKindSealed)
            {
                CodeFunction cf = ceX as CodeFunction;

                if (cf == null)
                    return;

                if (cf.Access == vsCMAccess.vsCMAccessProtected)
                {
                    // A protected member named exactly "Finalize" is exempt. The comparison is
                    // case-sensitive.
                    if (cf.Name != "Finalize")
                    {
                        Problem problem = new Problem(new MemberInfo(typeinfo.CodType as CodeElement, ceX), CategoryKind.Standards, StandardsKind.ProtectedVirtualInSealedTypes, "protected");
                        m_problems.Add(problem);
                    }
                }
                else if (cf.FunctionKind == vsCMFunction.vsCMFunctionVirtual)
                {
                    Problem problem = new Problem(new MemberInfo(typeinfo.CodType as CodeElement, ceX), CategoryKind.Standards, StandardsKind.ProtectedVirtualInSealedTypes, "virtual");
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Reports any constructor of a type whose IsAbstract equals 1. The type's name goes into
        /// the message.
        /// </summary>
        private void ConstructorInAbstractType(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.Standards.ConstructorInAbstractTypes)
                return;

            if (typeinfo.IsAbstract == 1)
            {
                CodeFunction cf = ceX as CodeFunction;

                if (cf == null)
                    return;

                if (cf.FunctionKind == vsCMFunction.vsCMFunctionConstructor)
                {
                    Problem problem = new Problem(new MemberInfo(typeinfo.CodType as CodeElement, ceX), CategoryKind.Standards, StandardsKind.ConstructorInAbstractTypes, typeinfo.CodType.Name);
                    m_problems.Add(problem);
                }
            }
        }
        #endregion

        #region language-specific

        /// <summary>
        /// Collects C# identifiers that sit inside a qualified reference or a new-expression and
        /// are not declaring identifiers of a local. Each usage keeps its qualified string. An
        /// identifier equal to the method's own name is left out unless its qualified string is
        /// empty.
        /// </summary>
        private List<UsageInfo> AddUsages_CSharp(CodeElement ceX, List<LocalInfo> locals)
        {
            List<UsageInfo> elements = new List<UsageInfo>();

            //(a) loop through all usages in the method - check if previously CodeSMART10.CodeAnalyzer did [not] report it as a local declaration
            //(b) if not reported as a local declaration add it to the list below
            foreach (int iNode in Grammar.FindAll("identifier"))
            {
                //assume we cannot locate this usage in pre-cached declarations
                bool bInCached = false;

                // A linear scan of the locals for each identifier. Declaring identifiers match by
                // node index, so they never become usages of themselves.
                foreach (LocalInfo local in locals)
                {
                    if (local.NodeIndex == iNode)
                    {
                        bInCached = true;
                        break;
                    }
                }

                if (!bInCached)
                {
                    UsageInfo element = null;

                    //cover all possible usages of variables
                    if (Grammar.IsChildOf(iNode, CSharp_SymbolID.QualRefExpression))
                    {
                        element = new UsageInfo(ceX, iNode);
                        element.QualifiedString = Grammar.GetQualifiedString(iNode);
                    }
                    else if (Grammar.IsChildOf(iNode, CSharp_SymbolID.NewExpression))
                    {
                        element = new UsageInfo(ceX, iNode);
                        element.QualifiedString = Grammar.GetQualifiedString(iNode);
                    }

                    //register not-yet-cached usages
                    if (element != null)
                    {
                        // IsRecursiveCallOrEquivalent only compares token text with the method
                        // name. Any identifier spelled like the method is dropped, except when its
                        // qualified string has length 0.
                        if (!IsRecursiveCallOrEquivalent(iNode, ceX) || element.QualifiedString.Length <= 0)
                            elements.Add(element);
                    }
                }
            }

            return elements;
        }

        /// <summary>
        /// Finds C# locals by climbing from each identifier. When its grandparent is a
        /// VariableDeclarator inside a local variable or local constant declaration, it is a local.
        /// When its grandparent is a typed foreach statement, it is a foreach variable.
        /// </summary>
        private List<LocalInfo> AddLocalDeclarations_CSharp(CodeFunction cfX)
        {
            List<LocalInfo> elements = new List<LocalInfo>();

            foreach (int iNode in Grammar.FindAll("identifier"))
            {
                int iParent = Grammar.GetGrandParent(iNode);
                int iParentSymbol = Grammar.GetNodeSymbolID(iParent);
                if (iParentSymbol == CSharp_SymbolID.VariableDeclarator)
                {
                    int iGrandMother = Grammar.GetGrandParent(iParent);
                    int iGrandMotherSymbol = Grammar.GetNodeSymbolID(iGrandMother);
                    if (iGrandMotherSymbol == CSharp_SymbolID.LocalVariableDeclaration)
                    {
                        LocalInfo element = new LocalInfo((CodeElement)cfX, iNode);

                        if (Grammar.GetNodeSymbolID(Grammar.GetGrandParent(iGrandMother)) == CSharp_SymbolID.UsingStatement)
                        {
                            // Spaces are removed before the test, so "stream = new
                            // FileStream(path)" becomes "stream=newFileStream(path)", which starts
                            // with "stream=new". A using variable created with new is therefore
                            // treated as used.
                            if (Grammar.GetValue(iParent).Replace(" ", "").StartsWith(Grammar.GetValue(iNode) + "=new"))
                                element.IsUsed = true;
                        }
                        else if (Grammar.GetNodeSymbolID(Grammar.GetParent(iGrandMother)) == CSharp_SymbolID.ForInitializer)
                        {
                            // Variables declared in a for initializer are marked used, so
                            // dead-code analysis leaves them alone.
                            element.IsUsed = true;
                        }

                        // Only locals not already marked used receive the LocalVar kind, which the
                        // short-name rule filters on.
                        if (!element.IsUsed)
                            element.Kind = DeadCodeKind.LocalVar;

                        elements.Add(element);
                    }
                    else if (iGrandMotherSymbol == CSharp_SymbolID.LocalConstantDeclaration)
                    {
                        // Local constants get the LocalConst kind. Together with IsStringDecl,
                        // this is what StringConstantsPredicate selects.
                        LocalInfo element = new LocalInfo((CodeElement)cfX, iNode);

                        //override to accomodate internal CodeSMART10.CodeAnalyzer operations
                        element.Kind = DeadCodeKind.LocalConst;

                        elements.Add(element);
                    }
                }
                else if (iParentSymbol == CSharp_SymbolID.ForEachStatement)
                {
                    // Only a foreach whose first child is a Type node counts; the identifier is
                    // then the loop variable.
                    if (Grammar.GetNodeSymbolID(Grammar.GetChild(iParent)) == CSharp_SymbolID.Type)
                    {
                        //iteration values of a 'foreach' clause - treat them as used, so that dead code
                        //analysis has no effect on them anymore
                        LocalInfo element = new LocalInfo((CodeElement)cfX, iNode);

                        element.IsUsed = true;
                        elements.Add(element);
                    }
                }
            }

            return elements;
        }

        /// <summary>
        /// Runs the dead-code engine over the collected lists, then reports unused parameters as
        /// possible problems unless the method is an implementor. The C# path adds no unused-local
        /// reports here, unlike DeadCode_VB.
        /// </summary>
        private void DeadCode_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages, List<ParamInfo> parameters, List<LocalInfo> locals)
        {
            if (!Options.DeadCode.Analyze)
                return;

            DeadCodeEngine engine = new DeadCodeEngine();
            engine.AnalyzeMethod_CSharp(typeinfo, ceX, usages, parameters, locals);

            if (!m_isImplementor)
            {
                foreach (ParamInfo unusedParam in parameters.FindAll(NotUsedPredicate))
                    m_possibleproblems.Add(new Problem(unusedParam, CategoryKind.DeadCode));
            }
        }

        /// <summary>
        /// Skips implementors, InitializeComponent and XAML-connect methods. The engine's verdict
        /// alone decides whether a possible "use a property instead" finding is added.
        /// </summary>
        private void MethodSeemsProperty_CSharp(CodeElement ceX, TypeInfo typeinfo)
        {
            if (!Options.Standards.PropertiesInsteadMethods)
                return;

            if (m_isImplementor || m_isInitializeComponent)
                return;

            if (m_isImplementor || m_isXamlConnect)
                return;

            MethodSeemsPropertyEngine engine = new MethodSeemsPropertyEngine();
            bool passed = engine.AnalyzeMethod_CSharp(typeinfo, ceX);

            if (passed)
            {
                Problem problem = new Problem(new MemberInfo(typeinfo.CodType as CodeElement, ceX), CategoryKind.Standards, StandardsKind.PropertiesInsteadMethods);
                m_possibleproblems.Add(problem);
            }
        }

        /// <summary>
        /// Reports if and else-if conditions whose whole text is exactly "true" or "false". A
        /// longer expression that merely contains a literal does not match.
        /// </summary>
        private void IfConditionsWithTrueOrFalse_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.DeadCode.TrueFalseConditions)
                return;

            foreach (int iNode in Grammar.FindAll("boolean_expression"))
            {
                string newValue = Grammar.GetValue(iNode);

                if (newValue == "true" || newValue == "false")
                {
                    int iSymid = Grammar.GetNodeSymbolID(Grammar.GetParent(iNode));

                    if (iSymid == CSharp_SymbolID.IfStatement || iSymid == CSharp_SymbolID.ElseIfStatement)
                    {
                        Problem problem = new Problem(new LocalInfo(ceX, iNode, DeadCodeKind.None), CategoryKind.DeadCode, DeadCodeKind.TrueFalseConditions, iSymid == CSharp_SymbolID.IfStatement ? "if" : "else if");      //used 'None' as module has no knowledge of the nature of this variable - 'True' or 'False'
                        m_problems.Add(problem);
                    }
                }
            }
        }

        /// <summary>
        /// The engine searches the method itself and is not disposed. Its problems are copied one
        /// by one into m_problems.
        /// </summary>
        private void SelectCaseWithMissingCaseElse_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.PotentialProblems.DefaultCaseMissing)
                return;

            SelectCaseEngine engine = new SelectCaseEngine();
            engine.Search_CSharp(ceX);

            foreach (Problem problem in engine.Problems)
            {
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Same copy pattern as SelectCaseWithMissingCaseElse_CSharp, using the empty-block
        /// engine's C# entry point.
        /// </summary>
        private void MethodHasEmptyStructureBlocks_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.EmptyStructureBlocks)
                return;

            EmptyBlockStructureEngine engine = new EmptyBlockStructureEngine();
            engine.MethodProcess_CSharp(ceX);

            foreach (Problem problem in engine.Problems)
            {
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Reports an assignment clause found anywhere inside a Boolean expression. The problem is
        /// placed on the clause's parent node, and its span is the length of that node's text on
        /// one line.
        /// </summary>
        private void CheckForAssignmentInCSharpConditions(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.PotentialProblems.IfConditionAssignment)
                return;

            foreach (int iNode in Grammar.FindAll("assignment_clause"))
            {
                if (Grammar.IsChildOf(iNode, CSharp_SymbolID.BooleanExpression))
                {
                    LocalInfo local = new LocalInfo(ceX, Grammar.GetParent(iNode), DeadCodeKind.None);
                    local.EndLine = local.Line;
                    local.EndCol = local.Col + Grammar.GetValue(local.NodeIndex).Length;

                    Problem problem = new Problem(local, CategoryKind.PotentialProblems, PotentialProblemsKind.IfConditionAssignment);

                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// ComputeCyclomaticComplexity_CSharp receives no method or node, unlike the other checks
        /// that pass ceX. The weight is compared strictly, so with a limit of 10 a weight of 11 is
        /// reported and 10 is not.
        /// </summary>
        private void MethodIsTooComplex_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.CyclomaticComplexity)
                return;

            Cyclomatic c = new Cyclomatic();

            int weight = c.ComputeCyclomaticComplexity_CSharp();

            if (weight > Options.CodeComplexity.CyclomaticComplexityValue)
            {
                Problem problem = new Problem(new MemberInfo(typeinfo.CodType as CodeElement, ceX), CategoryKind.CodeComplexity, CodeComplexityKind.CyclomaticComplexity, weight.ToString());
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Passes both the parameters and the locals so the engine can consider concatenation on
        /// either. The engine is disposed after its problems are copied.
        /// </summary>
        private void StringConcatenationAnalysis_CSharp(TypeInfo typeinfo, CodeElement ceX, List<ParamInfo> parameters, List<LocalInfo> locals)
        {
            if (!Options.Optimization.StringConcatenation)
                return;

            using(StringConcatenationEngine engine = new StringConcatenationEngine())
            {
                engine.Search_CSharp(typeinfo, ceX, parameters, locals);

                foreach (Problem problem in engine.Problems)
                    m_problems.Add(problem);
            }
        }

        /// <summary>
        /// The engine picks the locals with initialization problems. Each finding carries the text
        /// of the enclosing local variable declaration, or the local's own node when there is none.
        /// </summary>
        private void EnsureProperStringIntialization_CSharp(List<LocalInfo> locals)
        {
            if (!Options.PotentialProblems.StringInitialization)
                return;

            StringInitializationEngine engine = new StringInitializationEngine();

            foreach (LocalInfo local in engine.GetStringsWithInitializationProblems_CSharp(locals))
            {
                int iLV = Grammar.GetDirectParent(local.NodeIndex, CSharp_SymbolID.LocalVariableDeclaration);

                if (iLV == 0)
                    iLV = local.NodeIndex;

                string wholeSeq = Grammar.GetValue(iLV);
                Problem problem = new Problem(local, CategoryKind.PotentialProblems, PotentialProblemsKind.StringInitialization, wholeSeq);
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Only constructors reach the engine; other functions return early.
        /// </summary>
        private void InconsistentConstructor_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.ConstructorConsistency)
                return;

            CodeFunction cf = ceX as CodeFunction;

            if (cf == null)
                return;

            if (cf.FunctionKind != vsCMFunction.vsCMFunctionConstructor)
                return;

            //moved into a separate class 
            using (ConstructorConsistencyEngine engine = new ConstructorConsistencyEngine())
            {
                engine.Process_CSharp(typeinfo, ceX);

                foreach (Problem problem in engine.Problems)
                    m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Same engine type as CheckForOldVBMethods_CSharp but built with true, and switched by the
        /// Optimization option instead of the potential-problem option.
        /// </summary>
        private void VisualBasicReplaceUsage_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {

            if (!Options.Optimization.VBSpecificReplaceUsage)
                return;

            using (OldVBMethodsEngine engine = new OldVBMethodsEngine(true))
            {
                engine.Search_CSharp(typeinfo, ceX, usages);

                foreach (Problem problem in engine.Problems)
                    m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Reports a local string constant whose initializer text, starting with a double quote, is
        /// also a key of the type's Constants. The matching dictionary value goes into the message.
        /// </summary>
        private void LocalConstValueHidesFieldConstValue_CSharp(TypeInfo typeinfo, CodeElement ceX,  List<LocalInfo> locals)
        {
            if (!Options.Optimization.LocalConstValueHidesFieldConstValue)
                return;

            foreach (LocalInfo constant in locals.FindAll(StringConstantsPredicate))
            {
                string expression = constant.InitExpr;

                if (expression != null && expression.StartsWith("\"") && typeinfo.Constants.ContainsKey(expression))
                    m_problems.Add(new Problem(constant, CategoryKind.Optimization, OptimizationKind.LocalConstValueHidesFieldConstValue, typeinfo.Constants[expression].ToString()));
            }
        }

        /// <summary>
        /// For each string literal outside a variable declarator, it first looks for a local string
        /// constant with the same initializer text and names that constant. Only when none matches
        /// does it fall back to the type-level Constants.
        /// </summary>
        private void StringLiteralHidesConstantDeclValue_CSharp(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals)
        {
            if (!Options.Optimization.ConstInsteadLiteral)
                return;

            //get all string literals in the current method instance
            List<int> literals = Grammar.FindAll("string_literal");

            if (literals.Count == 0)
                return;

            foreach (int iNode in literals)
            {
                // Literals inside declarators are skipped, so a constant's own initializer is
                // never reported as repeating itself.
                if (!Grammar.IsChildOf(iNode, CSharp_SymbolID.VariableDeclarator))
                {
                    string literal = Grammar.GetValue(iNode);
                    bool found = false;

                    // Only the first local constant with identical text is reported, because of
                    // the break. For example, the literal "\"abc\"" next to a local constant
                    // initialized with "\"abc\"" yields one problem naming that constant.
                    foreach (LocalInfo constant in locals.FindAll(StringConstantsPredicate))
                    {
                        if (constant.InitExpr == literal)
                        {
                            LocalInfo li = new LocalInfo(ceX, iNode, DeadCodeKind.None);
                            m_problems.Add(new Problem(li, CategoryKind.Optimization, OptimizationKind.ConstInsteadLiteral, constant.Name));
                            found = true;
                            break;
                        }
                    }
                    
                    // This fallback runs only if no local constant matched, so one literal never
                    // gets two reports.
                    if (!found && typeinfo.Constants.ContainsKey(literal))
                    {
                        LocalInfo li = new LocalInfo(ceX, iNode, DeadCodeKind.None);
                        m_problems.Add(new Problem(li, CategoryKind.Optimization, OptimizationKind.ConstInsteadLiteral, typeinfo.Constants[literal].ToString()));
                    }
                }
            }
        }
        #endregion

        #region VBNet specific

        #region usages
        /// <summary>
        /// Classifies each VB token by the symbol of its grandparent. Tokens in qualified
        /// references and type specs keep their qualified string. Event names are flagged as
        /// raised. VariableName tokens count only if they are not declarations, and tokens in
        /// Handles/Implements clauses or new-expressions are also usages.
        /// </summary>
        private List<UsageInfo> AddUsages_VB(CodeElement ceX, List<LocalInfo> locals)
        {
            List<UsageInfo> elements = new List<UsageInfo>();

            foreach (int iNode in Grammar.FindAll("vbnet_token"))
            {
                UsageInfo element = null;

                int iParent = Grammar.GetGrandParent(iNode);
                int parentSymbolID = Grammar.GetNodeSymbolID(iParent);
                if (parentSymbolID == VB_SymbolID.QualRefFirstTerm)
                {
                    element = new UsageInfo(ceX, iNode);
                    element.QualifiedString = Grammar.GetQualifiedString(iNode);
                }
                else if (parentSymbolID == VB_SymbolID.QualRefTerm)
                {
                    element = new UsageInfo(ceX, iNode);
                    element.QualifiedString = Grammar.GetQualifiedString(iNode);
                }
                else if (parentSymbolID == VB_SymbolID.VariableName)
                {
                    // A linear scan of the locals by node index keeps declaring tokens from being
                    // recorded as their own usage.
                    bool found = false;
                    foreach (LocalInfo local in locals)
                    {
                        if (local.NodeIndex == iNode)
                        {
                            found = true;
                            break;
                        }
                    }
                    if (!found)
                    {
                        element = new UsageInfo(ceX, iNode);
                    }
                }
                else if (parentSymbolID == VB_SymbolID.EventMemberName)
                {
                    element = new UsageInfo(ceX, iNode);
                    // IsEventRaised marks the usage as the target of a raised event rather than a
                    // plain reference.
                    element.IsEventRaised = true;
                }
                else if (Grammar.IsChildOf(iParent, VB_SymbolID.HandlesOrImplements))
                {
                    element = new UsageInfo(ceX, iNode);
                }
                else if (Grammar.IsChildOf(iParent, VB_SymbolID.TypeSpec, VB_SymbolID.VariableDeclarator))
                {
                    element = new UsageInfo(ceX, iNode);
                    element.QualifiedString = Grammar.GetQualifiedString(iNode);
                }
                else if (Grammar.IsChildOf(iParent, VB_SymbolID.NewExpression))
                {
                    element = new UsageInfo(ceX, iNode);
                }

                //register not-yet-cached usages
                if (element != null)
                {
                    // The same recursion filter as the C# path: tokens spelled like the method
                    // name are dropped unless their qualified string is empty.
                    if (!IsRecursiveCallOrEquivalent(iNode, ceX) || element.QualifiedString.Length <= 0)
                        elements.Add(element);
                }
            }

            return elements;
        }
        #endregion

        #region locals
        /// <summary>
        /// Climbs from each token through VariableName and VariableIdentifier to the declaring
        /// construct. A VariableDeclarator yields a local. A For or For Each header yields one only
        /// when it declares its own type.
        /// </summary>
        private List<LocalInfo> AddLocalDeclarations_VB(CodeFunction cfX)
        {
            //adding local definitions
            List<LocalInfo> elements = new List<LocalInfo>();

            //(a) loop through all tokens in the method
            //(b) filter only those that are part of a local declaration
            foreach (int iNode in Grammar.FindAll("vbnet_token"))
            {
                int iParent = Grammar.GetGrandParent(iNode);
                int iGrandParentSymbol = Grammar.GetNodeSymbolID(iParent);

                if (iGrandParentSymbol == VB_SymbolID.VariableName)
                {
                    iParent = Grammar.GetParent(iParent);
                    int iParentSymbol = Grammar.GetNodeSymbolID(iParent);

                    if (iParentSymbol == VB_SymbolID.VariableIdentifier)
                    {
                        iParent = Grammar.GetParent(iParent);

                        int iGrandMother = Grammar.GetNodeSymbolID(iParent);
                        if (iGrandMother == VB_SymbolID.VariableDeclarator)
                        {
                            LocalInfo elementDecl = new LocalInfo((CodeElement)cfX, iNode);
                            // Inside a Using statement, a declarator whose third-position child is
                            // a New tag creates the object inline, so the local is marked used.
                            if (Grammar.IsChildOf(iParent, VB_SymbolID.UsingStatement) && Grammar.GetNodeSymbolID(Grammar.GetChild(iParent, 2)) == VB_SymbolID.NewTag)
                            {
                                elementDecl.IsUsed = true;
                            }
                            elements.Add(elementDecl);
                        }
                        else if (iGrandMother == VB_SymbolID.ForStatement || iGrandMother == VB_SymbolID.ForEachStatement)
                        {
                            // A loop header with a TypeSpec declares a fresh iteration variable.
                            // It is marked used so dead-code analysis skips it.
                            if (Grammar.GetNodeSymbolID(Grammar.GetChild(iParent, 2)) == VB_SymbolID.TypeSpec)
                            {
                                //iteration values of a 'for' or 'foreach' clause - treat them as used, so that dead code
                                //analysis has no effect on them anymore
                                LocalInfo elementDecl = new LocalInfo((CodeElement)cfX, iNode);

                                elementDecl.IsUsed = true;
                                elements.Add(elementDecl);
                            }
                        }
                    }
                }
            }

            return elements;
        }
        #endregion

        #region dead-code
        /// <summary>
        /// After the engine runs, unused parameters become possible problems unless the member is
        /// an implementor without overloads. Unused locals always become definite problems.
        /// </summary>
        private void DeadCode_VB(TypeInfo typeinfo, CodeElement ceX,
            List<UsageInfo> usages, List<ParamInfo> parameters, List<LocalInfo> locals)
        {
            if (!Options.DeadCode.Analyze)
                return;

            DeadCodeEngine engine = new DeadCodeEngine();
            engine.AnalyzeMethod_VB(typeinfo, ceX, usages, parameters, locals);

            if (!m_isImplementorWithoutOverloads)
            {
                foreach (ParamInfo param in parameters.FindAll(NotUsedPredicate))
                    m_possibleproblems.Add(new Problem(param, CategoryKind.DeadCode));
            }

            // Any local still not marked used after the engine ran is reported as dead code.
            foreach (LocalInfo used in locals.FindAll(NotUsedPredicate))
                m_problems.Add(new Problem(used, CategoryKind.DeadCode));
        }
        #endregion

        #region optional parameters
        /// <summary>
        /// Implementors are skipped entirely. Each optional parameter that passes
        /// OptionalParamsPredicate is reported as a possible problem.
        /// </summary>
        private void OptionalParam_VB(TypeInfo typeinfo, CodeElement ceX, List<ParamInfo> parameters)
        {
            if (!Options.PotentialProblems.OptionalParametersInPublics)
                return;

            if (m_isImplementor)
                return;

            foreach (ParamInfo optional in parameters.FindAll(OptionalParamsPredicate))
            {
                Problem problem = new Problem(optional, CategoryKind.PotentialProblems, PotentialProblemsKind.OptionalParametersInPublics);
                m_possibleproblems.Add(problem);
            }
        }
        #endregion

        #region property
        /// <summary>
        /// Same exemptions and reporting as MethodSeemsProperty_CSharp, calling the engine's VB
        /// entry point.
        /// </summary>
        private void MethodSeemsProperty_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.Standards.PropertiesInsteadMethods)
                return;

            if (m_isImplementor || m_isInitializeComponent)
                return;

            if (m_isImplementor || m_isXamlConnect)
                return;

            MethodSeemsPropertyEngine engine = new MethodSeemsPropertyEngine();
            bool passed = engine.AnalyzeMethod_VB(typeinfo, ceX);

            if (passed)
            {
                Problem problem = new Problem(new MemberInfo(typeinfo.CodType as CodeElement, ceX), CategoryKind.Standards, StandardsKind.PropertiesInsteadMethods);
                m_possibleproblems.Add(problem);
            }
        }
        #endregion
        #region StringConcatenation
        /// <summary>
        /// VB counterpart of StringConcatenationAnalysis_CSharp with the same engine lifetime.
        /// </summary>
        private void StringConcatenationAnalysis_VB(TypeInfo typeinfo, CodeElement ceX, List<ParamInfo> parameters, List<LocalInfo> locals)
        {
            if (!Options.Optimization.StringConcatenation)
                return;

            using (StringConcatenationEngine engine = new StringConcatenationEngine())
            {
                engine.Search_VB(typeinfo, ceX, parameters, locals);

                foreach (Problem problem in engine.Problems)
                    m_problems.Add(problem);
            }

        }
        #endregion

        #region MethodIsTooComplex
        /// <summary>
        /// Same strict threshold test as the C# rule, using the VB computation.
        /// </summary>
        private void MethodIsTooComplex_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.CyclomaticComplexity)
                return;

            Cyclomatic c = new Cyclomatic();

            int weight = c.ComputeCyclomaticComplexity_VB();

            if (weight > Options.CodeComplexity.CyclomaticComplexityValue)
            {
                Problem problem = new Problem(new MemberInfo(typeinfo.CodType as CodeElement, ceX), CategoryKind.CodeComplexity, CodeComplexityKind.CyclomaticComplexity, weight.ToString());
                m_problems.Add(problem);
            }
        }
        #endregion

        #region EnsureStringIntialization
        /// <summary>
        /// Same as the C# rule, except that the message text comes from the enclosing
        /// LocalDeclarationStatement, or from the local's own node when there is none.
        /// </summary>
        private void EnsureProperStringIntialization_VB(List<LocalInfo> locals)
        {
            if (!Options.PotentialProblems.StringInitialization)
                return;

            StringInitializationEngine engine = new StringInitializationEngine();

            foreach (LocalInfo local in engine.GetStringsWithInitializationProblems_VB(locals))
            {
                int iLD = Grammar.GetDirectParent(local.NodeIndex, VB_SymbolID.LocalDeclarationStatement);

                if (iLD == 0)
                    iLD = local.NodeIndex;

                string wholeSeq = Grammar.GetValue(iLD);
                Problem problem = new Problem(local, CategoryKind.PotentialProblems, PotentialProblemsKind.StringInitialization, wholeSeq);
                m_problems.Add(problem);
            }
        }
        #endregion

        #region BlockHasNoStatements
        /// <summary>
        /// Same copy pattern as the C# rule, using the empty-block engine's VB entry point.
        /// </summary>
        private void MethodHasEmptyStructureBlocks_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.EmptyStructureBlocks)
                return;

            EmptyBlockStructureEngine engine = new EmptyBlockStructureEngine();
            engine.MethodProcess_VB(ceX);

            foreach (Problem problem in engine.Problems)
            {
                m_problems.Add(problem);
            }
        }
        #endregion

        #region SelectCaseWithMissingCaseElse_VB
        /// <summary>
        /// VB counterpart of SelectCaseWithMissingCaseElse_CSharp.
        /// </summary>
        private void SelectCaseWithMissingCaseElse_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.PotentialProblems.DefaultCaseMissing)
                return;

            SelectCaseEngine engine = new SelectCaseEngine();
            engine.Search_VB(ceX);

            foreach (Problem problem in engine.Problems)
            {
                m_problems.Add(problem);
            }
        }
        #endregion

        #region IfConditionsWithTrueOrFalse_VB
        /// <summary>
        /// The text comparison is case-sensitive, so only "True" and "False" exactly as written are
        /// caught, and only when the expression belongs to an If or ElseIf.
        /// </summary>
        private void IfConditionsWithTrueOrFalse_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.DeadCode.TrueFalseConditions)
                return;

            foreach (int iNode in Grammar.FindAll("BooleanExpression"))
            {
                string newValue = Grammar.GetValue(iNode);
                if (newValue == "True" || newValue == "False")
                {
                    int iSymid = Grammar.GetNodeSymbolID(Grammar.GetParent(iNode));
                    if (iSymid == VB_SymbolID.IfThenStatement || iSymid == VB_SymbolID.ElseIfStatement)
                    {
                        Problem problem = new Problem(new LocalInfo(ceX, iNode, DeadCodeKind.None), CategoryKind.DeadCode, DeadCodeKind.TrueFalseConditions, iSymid == VB_SymbolID.IfThenStatement ? "if" : "elseif");      //used 'None' as module has no knowledge of the nature of this variable - 'True' or 'False'
                        m_problems.Add(problem);
                    }
                }
            }
        }
        #endregion


        #region UseReturnInsteadExitFunction
        /// <summary>
        /// Finds Exit statements whose kind is Function, compared without regard to case. The full
        /// statement text goes into the message.
        /// </summary>
        private void UseReturnInsteadExitFunction(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.PotentialProblems.ReturnInsteadExitFunction)
                return;

            foreach (int iNode in Grammar.FindAll("ExitKind"))
            {
                if (string.Compare(Grammar.GetValue(iNode), "Function", true) == 0)
                {
                    int iStatement = Grammar.GetDirectParent(iNode, VB_SymbolID.Statement);

                    if (iStatement == 0)
                        iStatement = iNode;

                    string statement = Grammar.GetValue(iStatement);
                    // The problem is placed on the parent of the ExitKind node, and a fixed
                    // 13-column span covers the text "exit function".
                    LocalInfo li = new LocalInfo(ceX, Grammar.GetParent(iNode), DeadCodeKind.None);
                    li.EndLine = li.Line;
                    li.EndCol = li.Col + "exit function".Length;

                    Problem problem = new Problem(li, CategoryKind.PotentialProblems, PotentialProblemsKind.ReturnInsteadExitFunction, statement);
                    m_problems.Add(problem);
                }
            }
        }
        #endregion

        #region InconsistentConstructor_VB
        /// <summary>
        /// Only VB constructors reach the consistency engine.
        /// </summary>
        private void InconsistentConstructor_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.ConstructorConsistency)
                return;

            CodeFunction cf = ceX as CodeFunction;

            if (cf == null)
                return;

            if (cf.FunctionKind != vsCMFunction.vsCMFunctionConstructor)
                return;

            //moved into a separate class 
            using (ConstructorConsistencyEngine engine = new ConstructorConsistencyEngine())
            {
                engine.Process_VB(typeinfo, ceX);

                foreach (Problem problem in engine.Problems)
                    m_problems.Add(problem);
            }
        }
        #endregion

        #region VisualBasicReplaceUsage_VB
        /// <summary>
        /// VB counterpart of VisualBasicReplaceUsage_CSharp, with the same constructor flag and
        /// option switch.
        /// </summary>
        private void VisualBasicReplaceUsage_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            if (!Options.Optimization.VBSpecificReplaceUsage)
                return;

            using (OldVBMethodsEngine engine = new OldVBMethodsEngine(true))
            {
                engine.Search_VB(typeinfo, ceX, usages);

                foreach (Problem problem in engine.Problems)
                    m_problems.Add(problem);
            }
        }
        #endregion

        #region UnnecessaryUseOfWith
        /// <summary>
        /// Counts, for each With block, the usages selected by DottedOnlyPredicate whose nearest
        /// enclosing With is that block. Blocks with no more than WithBlockNecessityUsageCount such
        /// usages are reported. A method with no With statements returns before the usages are
        /// filtered.
        /// </summary>
        private void UnnecessaryUseOfWith(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> allUsages)
        {
            if (!Options.CodeComplexity.WithBlockNecessity)
                return;

            List<int> withs = Grammar.FindAll("WithStatement");

            if (withs.Count == 0)
                return;

            //we need to get only dotted usages
            List<UsageInfo> dottedOnly = allUsages.FindAll(DottedOnlyPredicate);

            foreach (int iWithStx in withs)
            {
                int iNeededUsage = 0;

                foreach (UsageInfo usage in dottedOnly)
                {
                    // GetDirectParent returns the nearest enclosing With. A usage inside a nested
                    // With counts only toward the inner block.
                    int iTmp = Grammar.GetDirectParent(usage.NodeIndex, VB_SymbolID.WithStatement);

                    if (iWithStx == iTmp)
                    {
                        iNeededUsage++;

                        // Counting stops once the limit is exceeded, because any count above the
                        // limit already means the block is not reported.
                        if (iNeededUsage > Options.CodeComplexity.WithBlockNecessityUsageCount)
                            break;
                    }
                }

                // With a limit of 2, a block holding two dotted usages is reported with "2", while
                // one holding three is not.
                if (iNeededUsage <= Options.CodeComplexity.WithBlockNecessityUsageCount)
                {
                    LocalInfo li = new LocalInfo(ceX, iWithStx, DeadCodeKind.None);
                    li.EndLine = li.Line;
                    li.EndCol = li.Col + "With".Length;

                    Problem problem = new Problem(li, CategoryKind.CodeComplexity, CodeComplexityKind.WithBlockNecessity, iNeededUsage.ToString());
                    m_problems.Add(problem);
                }
            }
        }
        #endregion

        #region LocalConstValueHidesFieldConstValue_VB
        /// <summary>
        /// VB counterpart of LocalConstValueHidesFieldConstValue_CSharp, with the same quote test
        /// and Constants lookup.
        /// </summary>
        private void LocalConstValueHidesFieldConstValue_VB(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals)
        {
            if (!Options.Optimization.LocalConstValueHidesFieldConstValue)
                return;

            foreach (LocalInfo constant in locals.FindAll(StringConstantsPredicate))
            {
                string expression = constant.InitExpr;

                if (expression != null && expression.StartsWith("\"") && typeinfo.Constants.ContainsKey(expression))
                    m_problems.Add(new Problem(constant, CategoryKind.Optimization, OptimizationKind.LocalConstValueHidesFieldConstValue, typeinfo.Constants[expression].ToString()));
            }
        }
        #endregion

        #region StringLiteralHidesConstantDeclValue_VB
        /// <summary>
        /// Same two-stage match as the C# version: local string constants first, then the type's
        /// Constants. VB literals come from the "StringLiteral" symbol.
        /// </summary>
        private void StringLiteralHidesConstantDeclValue_VB(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals)
        {
            if (!Options.Optimization.ConstInsteadLiteral)
                return;

            //get all string literals in the current method instance
            List<int> literals = Grammar.FindAll("StringLiteral");

            if (literals.Count == 0)
                return;

            foreach (int iNode in literals)
            {
                if (!Grammar.IsChildOf(iNode, VB_SymbolID.VariableDeclarator))
                {
                    string literal = Grammar.GetValue(iNode);
                    bool found = false;

                    foreach (LocalInfo constant in locals.FindAll(StringConstantsPredicate))
                    {
                        if (constant.InitExpr == literal)
                        {
                            LocalInfo li = new LocalInfo(ceX, iNode, DeadCodeKind.None);
                            m_problems.Add(new Problem(li, CategoryKind.Optimization, OptimizationKind.ConstInsteadLiteral, constant.Name));
                            found = true;
                            break;
                        }
                    }

                    if (!found && typeinfo.Constants.ContainsKey(literal))
                    {
                        LocalInfo li = new LocalInfo(ceX, iNode, DeadCodeKind.None);
                        m_problems.Add(new Problem(li, CategoryKind.Optimization, OptimizationKind.ConstInsteadLiteral, typeinfo.Constants[literal].ToString()));
                    }
                }
            }
        }
        #endregion

        #endregion

        #region common

        #region LocalsHideTypeFields
        //get all _Local elements and field elements
        //see if any of the _Local names are pair wise equal to any of the _Field
        //if yes then create an element of type FieldHasIdenticalLocalVarName and keep it
        private void LocalsHideTypeFields(TypeInfo typeinfo, CodeElement ceX,
            List<LocalInfo> locals, List<ParamInfo> parameters)
        {
            if (!Options.PotentialProblems.LocalsHideTypeMembers)
                return;

            // Only variables and properties of the type are compared. Method names and other
            // members are ignored.
            ArrayList fieldPreColls = new ArrayList();

            foreach (CodeElement element in typeinfo.CodType.Members)
            {
                if (element.Kind == vsCMElement.vsCMElementVariable || element.Kind == vsCMElement.vsCMElementProperty)
                {
                    fieldPreColls.Add(element);
                }
            }

            // At most one report per type member. A matching local wins, and parameters are
            // checked only when no local matched and the parameter option is on. The name
            // comparison is case-sensitive.
            foreach (CodeElement typeinfoMember in fieldPreColls)
            {
                bool foundInLocals = false;
                foreach (LocalInfo local in locals)
                {
                    if (local.Name.Equals(typeinfoMember.Name))
                    {
                        Problem problem = new Problem(local, CategoryKind.PotentialProblems, PotentialProblemsKind.LocalsHideTypeMembers, typeinfoMember.Name);
                        m_problems.Add(problem);

                        foundInLocals = true;
                        break;
                    }
                }

                if (!foundInLocals && Options.PotentialProblems.LocalsHideTypeMembersReportParameters)
                {
                    foreach (ParamInfo param in parameters)
                    {
                        if (param.Name.Equals(typeinfoMember.Name))
                        {
                            Problem problem = new Problem(param, CategoryKind.PotentialProblems, PotentialProblemsKind.LocalsHideTypeMembers, typeinfoMember.Name);
                            m_problems.Add(problem);
                            break;
                        }
                    }
                }
            }
        }
        #endregion

        #region miscellaneous
        /// <summary>
        /// True when the token text equals the method name exactly, which covers recursive calls
        /// and any other token spelled the same.
        /// </summary>
        private bool IsRecursiveCallOrEquivalent(int iNode, CodeElement ceFunction)
        {
            return ceFunction.Name.Equals(Grammar.GetValue(iNode));
        }

        /// <summary>
        /// Property accessors and implementors without overloads get an empty list. Every
        /// parameter-based rule then sees no parameters for them.
        /// </summary>
        private List<ParamInfo> AddParameters(TypeInfo typeinfo, CodeFunction cfX)
        {
            List<ParamInfo> parameters = new List<ParamInfo>();

            if (cfX.FunctionKind == vsCMFunction.vsCMFunctionPropertyGet || cfX.FunctionKind == vsCMFunction.vsCMFunctionPropertySet)
                return parameters;

            if (m_isImplementorWithoutOverloads)
                return parameters;

            foreach (CodeElement element in cfX.Parameters)
            {
                parameters.Add(new ParamInfo((CodeElement)cfX, element));
            }

            return parameters;
        }
        #endregion

        #region MethodHasTooManyParameters
        /// <summary>
        /// Counts the code-model parameters directly rather than m_parameters, so accessors are
        /// counted too. With a limit of 5, a method with 6 parameters is reported as a possible
        /// problem carrying "6".
        /// </summary>
        private void MethodHasTooManyParameters(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.MethodParameterCount)
                return;

            if (m_isImplementorWithoutOverloads)
                return;

            CodeFunction cf = ceX as CodeFunction;

            if (cf == null)
                return;

            int paramCount = 0;

            paramCount = cf.Parameters.Count;

            if (paramCount > Options.CodeComplexity.MethodParameterCountValue)
            {
                Problem problem = new Problem(new MemberInfo(typeinfo.CodType as CodeElement, ceX), CategoryKind.CodeComplexity, CodeComplexityKind.MethodParameterCount, paramCount.ToString());
                m_possibleproblems.Add(problem);
            }

        }
        #endregion

        #endregion

        /// <summary>
        /// Releases the lists by setting them to null. Problems and PossibleProblems return null
        /// afterwards, and a later Process call would fail when adding to them.
        /// </summary>
        public void Dispose()
        {
            m_locals = null;
            m_parameters = null;
            m_usages = null;
            m_possibleproblems = null;
            m_problems = null;
        }
    }
}
