namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    #region Using Directives
    using System;
    using EnvDTE;
    using System.Collections;
    #endregion

    /// <summary>
    /// Class encapsulating all the high-level analysis that is 
    /// performed by CodeSMART on a user-selected method
    /// </summary>
    /// <remarks>
    /// This is the heart of CodeSMART in that the analysis 
    /// tools are invoked from this class. This class can 
    /// be considered to be analogous to a Processor class 
    /// that drives the analysis
    /// 
    /// Please beware that some of the calls in this class,
    /// specifically the invocation of DeadCode analyzer
    /// rely on the method-parameters-locals-usages readings 
    /// provided by the previous calls, hence changing the 
    /// order might have drastic consequences
    /// </remarks>
    internal class MethodEngine : IDisposable
    {
        #region Private Members

        private UsageInfoCollection m_usages;
        private ParamInfoCollection m_parameters;
        private LocalInfoCollection m_locals;
        private ProblemCollection m_problems;
        private ProblemCollection m_possibleproblems;
        private MemberInfo m_memberInfo;
        private bool m_isImplementor;
        private bool m_isImplementorWithoutOverloads;
        private bool m_isInitializeComponent;

        #endregion

        #region Constructors

        /// <summary>
        /// Default constructor, initializes the instance members
        /// Note that the constructor simply sets things up, it does 
        /// not analyze. Invoke the Process method for analysis
        /// </summary>
        public MethodEngine()
        {
            // All five collections start empty, so the properties are never null before Process
            // runs.
            m_usages = new UsageInfoCollection();
            m_parameters = new ParamInfoCollection();
            m_locals = new LocalInfoCollection();
            m_problems = new ProblemCollection();
            m_possibleproblems = new ProblemCollection();
            
            m_isImplementor = false;
            m_isImplementorWithoutOverloads = false;
            m_isInitializeComponent = false;
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Gets all the problems that were found
        /// </summary>
        public ProblemCollection Problems
        {
            get
            {
                return m_problems;
            }
        }

        /// <summary>
        /// Gets all the potential problems that were found
        /// </summary>
        public ProblemCollection PossibleProblems
        {
            get
            {
                return m_possibleproblems;
            }
        }

        #endregion

        #region Private Predicates

        private bool StringConstantsPredicate(LocalInfo local)
        {
            // Only local constants whose declaration is a string qualify. These are the ones
            // compared against type constants and collected for promotion.
            if (local.Kind == DeadCodeKind.LocalConst &&
                local.IsStringDecl == true)
            {
                return true;
            }

            return false;
        }

        private bool OptionalParamsPredicate(ParamInfo param)
        {
            // Only an optional parameter of a public member can be reported, whether the member is
            // a method or a property accessor, and only if every enclosing type up to the
            // outermost one is public.
            if (!param.IsOptional)
            {
                return false;
            }

            // The parameter's element is expected to be a CodeFunction. When its parent is a
            // property, the property's access and parent type are used instead of those of the
            // accessor.
            CodeFunction cfx = param.CodElement as CodeFunction;
            CodeProperty cpX = cfx.Parent as CodeProperty;
            
            CodeType ctX;
            if (cpX != null)
            {
                if (cpX.Access != vsCMAccess.vsCMAccessPublic)
                {
                    return false;
                }
                ctX = cpX.Parent as CodeType;
            }
            else
            {
                if (cfx.Access != vsCMAccess.vsCMAccessPublic)
                {
                    return false;
                }
                ctX = cfx.Parent as CodeType;
            }

            // The loop walks outward through nested types. It returns true when it reaches a
            // public type with no parent type, and returns false at the first non-public type.
            while (true)
            {
                if (ctX.Access != vsCMAccess.vsCMAccessPublic)
                {
                    break;
                }
                CodeType ctParent = ctX.Parent as CodeType;
                if (ctParent == null)
                {
                    return true;
                }
                ctX = ctParent;
            }
            return false;
        }

        private bool DottedOnlyPredicate(UsageInfo usage)
        {
            // A "*" qualified string is treated as the mark of a leading-dot member access inside
            // a With block.
            if (usage.QualifiedString == "*")
            {
                return true;
            }
            return false;
        }
        #endregion

        #region Static and Non Static Analysis Entry Points
        /// <summary>
        /// CSharp Analysis IDE entry point
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            CodeFunction cfX = (CodeFunction)ceX;

            // Parse the function first
            Grammar.Parse(ceX);

            // A null result leaves both implementor flags false from the constructor, so every
            // check treats the method as a plain member. MethodHasNoFunctionality returns early in
            // that case.
            m_memberInfo = typeinfo.GetMemberInfo(ceX);
            if (m_memberInfo != null)
            {
                m_isImplementor = m_memberInfo.IsImplementor;
                // An implementor reached only through an overload still reports its parameters,
                // because the overload's signature is the author's to change. Parameter collection
                // and the dead-parameter and parameter-count checks all read this flag, so it must
                // be set before AddParameters runs.
                m_isImplementorWithoutOverloads = m_isImplementor &&
                    !(m_memberInfo.ImplementorKind == ImplementorKind.Overload);
            }

            // do it up here as almost all methods use it
            m_isInitializeComponent = Utils.IsInitializeComponentMethod(ceX);

            // get all the locals
            m_locals = AddLocalDeclarations_CSharp(cfX);

            // get all the usages
            m_usages = AddUsages_CSharp(ceX, m_locals);

            // get all the parameters
            m_parameters = AddParameters(typeinfo, cfX);

            // Perform Dead Code Analysis
            DeadCode_CSharp(typeinfo, ceX, m_usages, m_parameters, m_locals);

            // is handler has to be done was DeadCode analyzer is done
            MethodSeemsProperty_CSharp(ceX, typeinfo);

            // Does my method do anything?
            MethodHasNoFunctionality(typeinfo, ceX);

            // Is my method too complex
            MethodIsTooComplex_CSharp(typeinfo, ceX);

            // Check to see if locals hide type members
            LocalsHideTypeFields(typeinfo, ceX, m_locals, m_parameters);

            // Check to see if Locals are initialized in correct order
            EnsureProperStringIntialization_CSharp(m_locals);

            // Check for common programming error in CSharp
            CheckForAssignmentInCSharpConditions(typeinfo, ceX);

            // check if any of my block structures are empty
            MethodHasEmptyStructureBlocks_CSharp(typeinfo, ceX);

            // check if my method has too many parameters
            MethodHasTooManyParameters(typeinfo, ceX);

            // check for missing default cases in a select stament
            SelectCaseWithMissingCaseElse_CSharp(typeinfo, ceX);

            // check if evaluation of the if condition is constant
            IfConditionsWithTrueOrFalse_CSharp(typeinfo, ceX);

            // check for construction on abstract parent
            ConstructorInAbstractType(typeinfo, ceX);
            
            // check for manner of use of "protected" or "virtual"
            // inside "sealed" types
            ProtectedVirtualInSealedType(typeinfo, ceX);

            // check if a static member is inside a type that takes
            // a type parameter
            StaticInGenericType(typeinfo, ceX);

            // check constructors for consistency
            InconsistentConstructor_CSharp(typeinfo, ceX);

            // general analysis on successive string concatenation
            StringConcatenationAnalysis_CSharp(typeinfo, ceX, m_parameters, m_locals);

            // check for usage of framework functions of VB.NET in CSharp
            VisualBasicReplaceUsage_CSharp(typeinfo, ceX, m_usages);

            // check for constant declarations initialized to literals
            // that are declared as constants in the type being analyzed
            LocalConstValueHidesFieldConstValue_CSharp(typeinfo, ceX, m_locals);

            // check for string literals that could be replaced with
            // constant declarations in the same type
            StringLiteralHidesConstantDeclValue_CSharp(typeinfo, ceX, m_locals);

            // check if number of statements does not exceed the limit
            CheckMethodStatementCount(typeinfo, ceX);

            // check to see if the condition in a block 
            // is too complex
            CheckBlockConditionComplexity_CSharp(typeinfo, ceX);

            // check for declaration names that are too small in length
            AvoidSmallDeclarationNames_CSharp(typeinfo, ceX, m_locals, m_parameters);

            // check if a method name clashes with a property name
            MethodAndPropertyNamesConflict(typeinfo, ceX);

            // report throw exception statements in routines other than
            // main method, constructors and destructors
            ReportThrowExceptionStatements(typeinfo, ceX, "throw_statement");

            // check if a conditional statement in a for block is dependent
            // on the iterator variable
            IndependentConditionInsideFor_CSharp(typeinfo, ceX, m_usages);

            // check for presence of GC.Collection calls
            ReportGCCollectCalls(typeinfo, ceX, "statement");

            // check for object construction in for loops
            AvoidObjectConstructionInLoops_CSharp(typeinfo, ceX, m_usages);

            // collect local constants declared withtin the method
            PrepareLocalConstantsCollection(typeinfo);

            // check for presence of "VB" only methods
            CheckForOldVBMethods_CSharp(typeinfo, ceX, m_usages);

            // analyze for nested loops within the method
            NestedLoopBlocks_CSharp(typeinfo, ceX);
        }

        /// <summary>
        /// General purpose entry point, used for VB.NET,
        /// Aspx/VB.NET and Aspx/CSharp analysis
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        public void Process_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            CodeFunction cfX = (CodeFunction)ceX;

            // Parse the function first
            Grammar.Parse(ceX);

            // A null result leaves both implementor flags false from the constructor, so every
            // check treats the method as a plain member. MethodHasNoFunctionality returns early in
            // that case.
            m_memberInfo = typeinfo.GetMemberInfo(ceX);
            if (m_memberInfo != null)
            {
                m_isImplementor = m_memberInfo.IsImplementor;
                // An implementor reached only through an overload still reports its parameters,
                // because the overload's signature is the author's to change. AddParameters,
                // DeadCode_VB and MethodHasTooManyParameters all read this flag, so it must be set
                // first.
                m_isImplementorWithoutOverloads = m_isImplementor &&
                    !(m_memberInfo.ImplementorKind == ImplementorKind.Overload);
            }

            // do it up here as almost all methods use it
            m_isInitializeComponent = Utils.IsInitializeComponentMethod(ceX);

            // get all the locals
            m_locals = AddLocalDeclarations_VB(cfX);

            // get all the usages
            m_usages = AddUsages_VB(ceX, m_locals);

            // get all the parameters
            m_parameters = AddParameters(typeinfo, cfX);

            // Perform Dead Code Analysis
            DeadCode_VB(typeinfo, ceX, m_usages, m_parameters, m_locals);

            // do this one after the dead code check
            OptionalParam_VB(typeinfo, ceX, m_parameters);

            // do this one after doing DeadCode Analysis
            MethodSeemsProperty_VB(typeinfo, ceX);

            // Does my method do anything?
            MethodHasNoFunctionality(typeinfo, ceX);

            // Check to see if my method is too complex
            MethodIsTooComplex_VB(typeinfo, ceX);

            // Check to see if locals hide type members
            LocalsHideTypeFields(typeinfo, ceX, m_locals, m_parameters);

            // check for constant declarations initialized to literals
            // that are declared as constants in the type being analyzed
            LocalConstValueHidesFieldConstValue_VB(typeinfo, ceX, m_locals);

            // check for string literals that could be replaced with
            // constant declarations in the same type
            StringLiteralHidesConstantDeclValue_VB(typeinfo, ceX, m_locals);

            // Check to see if my strings are Initialized properly
            EnsureProperStringIntialization_VB(m_locals);

            // Check to see if method has empty blocks
            MethodHasEmptyStructureBlocks_VB(typeinfo, ceX);

            // check if my method has too many parameters
            MethodHasTooManyParameters(typeinfo, ceX);

            // check for missing default cases in a select stament
            SelectCaseWithMissingCaseElse_VB(typeinfo, ceX);

            // check if evaluation of the if condition is constant
            IfConditionsWithTrueOrFalse_VB(typeinfo, ceX);

            // check for usage of Exit Function statement in a VB function
            UseReturnInsteadExitFunction(typeinfo, ceX);

            // check for construction on abstract parent
            ConstructorInAbstractType(typeinfo, ceX);

            // check for manner of use of "protected" or "virtual"
            // inside "sealed" types
            ProtectedVirtualInSealedType(typeinfo, ceX);

            // check if a static member is inside a type that takes
            // a type parameter
            StaticInGenericType(typeinfo, ceX);

            // check constructors for consistency
            InconsistentConstructor_VB(typeinfo, ceX);

            // general analysis on sucessive string concatenation
            StringConcatenationAnalysis_VB(typeinfo, ceX, m_parameters, m_locals);

            // check for usage of framework functions in VB.NET that
            // have faster alternatives in VB.NET
            VisualBasicReplaceUsage_VB(typeinfo, ceX, m_usages);

            // check for unnecessary use of the WITH construct in Visual Basic
            UnnecessaryUseOfWith(typeinfo, ceX, m_usages);

            // checks if the number of statements inside the method
            // does not violate the user set limits
            CheckMethodStatementCount(typeinfo, ceX);

            // check to see if the condition in a block 
            // is too complex
            CheckBlockConditionComplexity_VB(typeinfo, ceX);

            // check for declaration names that are too small in length
            AvoidSmallDeclarationNames_VB(typeinfo, ceX, m_locals, m_parameters);

            // check if a string literal uses a VB type character in its declaration
            SearchForVBTypeCharacterDeclarations(typeinfo, ceX, m_locals);

            // check for method calls that conflict with properties
            MethodAndPropertyNamesConflict(typeinfo, ceX);

            // check if a conditional statement in a for block is dependent
            // on the iterator variable
            IndependentConditionInsideFor_VB(typeinfo, ceX, m_usages);

            // report throw exception statements in routines other than
            // main method, constructors and destructors
            ReportThrowExceptionStatements(typeinfo, ceX, "ThrowStatement");

            // check for presence of GC.Collection calls
            ReportGCCollectCalls(typeinfo, ceX, "Statement");

            // check for object construction in for loops
            AvoidObjectConstructionInLoops_VB(typeinfo, ceX, m_usages);

            // collect local constants declared withtin the method
            PrepareLocalConstantsCollection(typeinfo);

            // check for presence of "VB" only methods
            CheckForOldVBMethods_VB(typeinfo, ceX, m_usages);

            // check if a ReDim statment appears inside of a loop.
            ReDimStatementsWithinLoops_VB(typeinfo, ceX, m_usages);

            // analyze for nested loops within the method
            NestedLoopBlocks_VB(typeinfo, ceX);
        }

        /// <summary>
        /// The RAD designer style of nested if analysis is not
        /// CodeModel based like the ones implemented in other modules
        /// It needs to be done with keeping in mind that VB.NET RAD
        /// designer wraps the entire code within a static code block.
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void NestedLoopBlocks_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.NestedBlocks)
            {
                return;
            }

            // Problems are copied out before the engine is disposed, so nothing refers back to
            // engine state afterwards.
            using (NestedLoopBlocksEngine engine = new NestedLoopBlocksEngine())
            {
                engine.Process_VB(typeinfo, ceX);

                foreach (Problem problem in engine.Problems)
                {
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// The RAD designer style of nested if analysis is not
        /// CodeModel based like the ones implemented in other modules
        /// It needs to be done with keeping in mind that CSharp RAD
        /// designer wraps the entire code within a static code block.
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void NestedLoopBlocks_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.NestedBlocks)
            {
                return;
            }

            using (NestedLoopBlocksEngine engine = new NestedLoopBlocksEngine())
            {
                engine.Process_CSharp(typeinfo, ceX);

                foreach (Problem problem in engine.Problems)
                {
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Even in VB, identifing ReDim statements within loops is a
        /// resonably involved task.
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="m_usages"></param>
        private void ReDimStatementsWithinLoops_VB(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection m_usages)
        {
            if (!Options.Optimization.ReDimInLoop)
            {
                return;
            }

            using (ReDimStatementInLoopEngine engine = new ReDimStatementInLoopEngine())
            {
                engine.Process(typeinfo, ceX, m_usages);

                foreach (Problem problem in engine.Problems)
                {
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// VB and CSharp have a lot of their own features, they do have a lot
        /// of commonalities obviously, but implementing this check is similar
        /// to writing the VB compiler, it has to take into account the idiosynchracies
        /// of all the defined few, obviously because VB exists in a wider landscape
        /// that contains CSharp. Checks to see if VB.NET specific functions are being
        /// used
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="usages"></param>
        private void CheckForOldVBMethods_VB(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages)
        {
            if (!Options.PotentialProblems.VBSpecificFunctions)
            {
                return;
            }
            // The false flag selects the VB-only function search. VisualBasicReplaceUsage uses the
            // same engine with true.
            using (OldVBMethodsEngine engine =
                new OldVBMethodsEngine(false))
            {
                engine.Search_VB(typeinfo, ceX, usages);

                foreach (Problem problem in engine.Problems)
                {
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// VB and CSharp have a lot of their own features, they do have a lot
        /// of commonalities obviously, but implementing this check is similar
        /// to writing the VB compiler, it has to take into account the idiosynchracies
        /// of all the defined few, obviously because VB exists in a wider landscape
        /// that contains CSharp. Checks to see if VB.NET specific functions are being
        /// used
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="usages"></param>
        private void CheckForOldVBMethods_CSharp(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages)
        {
            if (!Options.PotentialProblems.VBSpecificFunctions)
            {
                return;
            }
            using (OldVBMethodsEngine engine =
                new OldVBMethodsEngine(false))
            {
                engine.Search_CSharp(typeinfo, ceX, usages);

                foreach (Problem problem in engine.Problems)
                {
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// This little gem identifies constant strings
        /// that are declared as locals, those are much
        /// better declared as constant fields as the compiler
        /// will allocate a lot less memory at runtime
        /// </summary>
        /// <param name="typeinfo"></param>
        private void PrepareLocalConstantsCollection(TypeInfo typeinfo)
        {
            // no point running this check
            if (!Options.Optimization.LocalConstantsPromoting)
            {
                return;
            }

            // This runs after all other checks have read m_locals. It adds to
            // typeinfo.LocalConsts, which persists on the type beyond this method, so calling it
            // again for the same method adds the constants twice.
            foreach (LocalInfo const_local in m_locals)
            {
                if (StringConstantsPredicate(const_local))
                {
                    typeinfo.LocalConsts.Add(const_local);
                }
            }
        }

        /// <summary>
        /// See if you can improve object allocation done within a for
        /// I have not yet seen a legitimate case of object construction
        /// done within a loop
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="usages"></param>
        private void AvoidObjectConstructionInLoops_VB(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages)
        {
            if (!Options.Optimization.ObjectConstructionInLoop)
            {
                return;
            }
            ObjectConstructionInLoopEngine engine =
                new ObjectConstructionInLoopEngine();
            engine.Process_VB(typeinfo, ceX, usages);
            m_problems.AddRange(engine.Problems);
            engine = null;
        }

        /// <summary>
        /// See if you can improve performance
        /// I have not yet seen a legitimate case of object construction
        /// done within a loop
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="usages"></param>
        private void AvoidObjectConstructionInLoops_CSharp(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages)
        {
            if (!Options.Optimization.ObjectConstructionInLoop)
            {
                return;
            }
            ObjectConstructionInLoopEngine engine =
                new ObjectConstructionInLoopEngine();
            engine.Process_CSharp(typeinfo, ceX, usages);
            m_problems.AddRange(engine.Problems);
            engine = null;
        }

        /// <summary>
        /// Report all calls to GC.Collection. Unless you really know
        /// what you are doing, this is a bad idea.
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="symbol"></param>
        private void ReportGCCollectCalls(TypeInfo typeinfo, CodeElement ceX, string symbol)
        {
            if (!Options.Optimization.GCCollectCalls)
            {
                return;
            }

            foreach (int node in Grammar.FindAll(symbol))
            {
                // The comparison is by case-insensitive prefix of the statement text, so a
                // GC.Collect call made through an alias or in the middle of a statement is not
                // found.
                string value = Grammar.GetValue(node).ToLower();
                if (value.StartsWith("gc.collect") ||
                    value.StartsWith("system.gc.collect"))
                {
                    LocalInfo local = new LocalInfo(ceX, node);
                    Problem problem = new Problem(local, CategoryKind.Optimization, (int)OptimizationKind.GCCollectCalls);
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Report throw exception statements. A method should rather
        /// be setting error codes or returning false/true as opposed
        /// to throwing an exception that potentially causes a very
        /// confusing control flow for the programs that are trying
        /// to communicate with it.
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="statementName"></param>
        private void ReportThrowExceptionStatements(TypeInfo typeinfo, CodeElement ceX, string statementName)
        {
            if (!Options.Optimization.ThrowException)
            {
                return;
            }

            foreach (int node in Grammar.FindAll(statementName))
            {
                LocalInfo local = new LocalInfo(ceX, node);
                Problem problem = new Problem(local, CategoryKind.Optimization, (int)OptimizationKind.ThrowException);
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// This method checks if a condition inside a for statement is dependent
        /// on the for variable. If not, it should ideally be moved outside, since
        /// why would one want to compute something that is not changing inside a 
        /// for loop.
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="usages"></param>
        private void IndependentConditionInsideFor_VB(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages)
        {
            if (!Options.Optimization.IndependentConditionInLoop)
            {
                return;
            }
            IndependentTestInLoopEngine engine =
                new IndependentTestInLoopEngine();
            engine.Process_VB(typeinfo, ceX, usages);
            m_problems.AddRange(engine.Problems);
            engine = null;
        }

        /// <summary>
        /// This method checks if a condition inside a for statement is dependent
        /// on the for variable. If not, it should ideally be moved outside, since
        /// why would one want to compute something that is not changing inside a 
        /// for loop
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="usages"></param>
        private void IndependentConditionInsideFor_CSharp(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages)
        {
            if (!Options.Optimization.IndependentConditionInLoop)
            {
                return;
            }
            IndependentTestInLoopEngine engine =
                new IndependentTestInLoopEngine();
            engine.Process_CSharp(typeinfo, ceX, usages);
            m_problems.AddRange(engine.Problems);
            engine = null;
        }

        /// <summary>
        /// This method checks if a method name clashes with property names,
        /// it happens sometimes that the programmer tries to name an accessor
        /// method in a manner that matches a property name defined on the class
        /// this causes all users of the accessor method to lose the ability to
        /// use the internal property
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void MethodAndPropertyNamesConflict(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.PotentialProblems.MethodPropertyConflict)
            {
                return;
            }

            // Accessors and other element kinds are skipped, so only ordinary functions are
            // compared against the properties.
            if (ceX.Kind != vsCMElement.vsCMElementFunction)
            {
                return;
            }

            // The name is lower-cased, and one "get"/"set" prefix is stripped, with or without an
            // underscore. For example, GetName and get_Name both compare as "name". A name with
            // neither prefix keeps an empty compare string, so it only matches a property with an
            // empty name.
            string cf_name = ceX.Name.ToLower();
            string compare = string.Empty;
            if (cf_name.StartsWith("get"))
            {
                if (cf_name.StartsWith("get_"))
                {
                    compare = cf_name.Substring(4);
                }
                else
                {
                    compare = cf_name.Substring(3);
                }
            }
            else if (cf_name.StartsWith("set"))
            {
                if (cf_name.StartsWith("set_"))
                {
                    compare = cf_name.Substring(4);
                }
                else
                {
                    compare = cf_name.Substring(3);
                }
            }

            foreach (CodeElement ceChild in typeinfo.CodType.Members)
            {
                if (ceChild.Kind == vsCMElement.vsCMElementProperty &&
                    ceChild.Name.ToLower().Equals(compare))
                {
                    MemberInfo problemElem = new MemberInfo(typeinfo.CodType as CodeElement,ceX);
                    Problem problem = new Problem(problemElem, 
                        CategoryKind.PotentialProblems, 
                        (int)PotentialProblemsKind.MethodPropertyConflict,
                        ceChild.Name);
                    m_problems.Add(problem);
                    break;
                }
            }
        }

        /// <summary>
        /// This method checks if a string literal uses a VB.NET type character
        /// that is unsupported in CSharp. It only searches for strings
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="locals"></param>
        private void SearchForVBTypeCharacterDeclarations(TypeInfo typeinfo, CodeElement ceX, LocalInfoCollection locals)
        {
            if (!Options.Standards.VBTypeCharactersUsage)
            {
                return;
            }

            foreach (LocalInfo local in locals)
            {
                int nextSibling = Grammar.GetNextSibling(local.NodeIndex);
                // A TypeCharacter right after a local's name marks a VB type suffix, and the
                // parent's text is reported.
                if (Grammar.GetNodeSymbolID(nextSibling) == VB_SymbolID.TypeCharacter)
                {
                    Problem problem = new Problem(local, CategoryKind.Standards,
                        (int)StandardsKind.VBTypeCharactersUsage,
                        Grammar.GetValue(Grammar.GetParent(local.NodeIndex)));
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Analyzes VB.NET locals and parameters to see if they are 
        /// named in too small a manner
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="locals"></param>
        /// <param name="parameters"></param>
        private void AvoidSmallDeclarationNames_VB(TypeInfo typeinfo,
            CodeElement ceX, LocalInfoCollection locals, ParamInfoCollection parameters)
        {
            if (!Options.Standards.DeclarationSize)
            {
                return;
            }

            // Let's try to find out what strings are used
            // inside a for
            ArrayList forinitializers = new ArrayList();
            foreach (int i in Grammar.FindAll("ForStatement"))
            {
                // A For with a TypeSpec at child 2 declares its own variable, which
                // IsDeclarationOkay_VB handles. The remaining loops reuse an existing variable,
                // whose name is recorded here.
                if (Grammar.GetNodeSymbolID(Grammar.GetChild(i, 2)) != VB_SymbolID.TypeSpec)
                {
                    string value = Grammar.GetValue(Grammar.GetChild(i));
                    forinitializers.Add(value);
                }
            }

            // check for locals
            foreach (LocalInfo local in locals)
            {
                if (local.Kind == DeadCodeKind.LocalVar && local.Name.Length < Options.Standards.DeclarationSizeValue)
                {
                    if (!IsDeclarationOkay_VB(local, forinitializers))
                    {
                        Problem problem = new Problem(local, CategoryKind.Standards,
                            (int)StandardsKind.DeclarationSize);
                        m_problems.Add(problem);
                    }
                }
            }

            // check for parameters
            foreach (ParamInfo paramInfo in parameters)
            {
                // Short parameter names go to possible problems and are not covered by the
                // for-loop exemption.
                if (paramInfo.Name.Length < Options.Standards.DeclarationSizeValue)
                {
                    Problem problem = new Problem(paramInfo, CategoryKind.Standards,
                        (int)StandardsKind.DeclarationSize);
                    m_possibleproblems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Checks to see if this is the declaration following a for statement, like
        /// for i = ...., i is too small a name, but it doesn't make too much sense 
        /// to over-improve this for little benefit
        /// </summary>
        /// <param name="local"></param>
        /// <param name="forinitializers"></param>
        /// <returns></returns>
        private bool IsDeclarationOkay_VB(LocalInfo local, ArrayList forinitializers)
        {
            // When the option asks for loop variables to be reported, no exemption applies.
            if (Options.Standards.DeclarationSizeReportForInitializer)
            {
                return false;
            }

            // Two grandparent steps go from the name token to the enclosing statement, and the
            // result is tested for a ForStatement with its own TypeSpec.
            int nParent = Grammar.GetGrandParent(local.NodeIndex);
            nParent = Grammar.GetGrandParent(nParent);
            if (Grammar.GetNodeSymbolID(nParent) == VB_SymbolID.ForStatement)
            {
                int typespec = Grammar.GetChild(nParent, 2);
                if (Grammar.GetNodeSymbolID(typespec) == VB_SymbolID.TypeSpec)
                {
                    return true;
                }
            }

            // This is a case-sensitive name match, so any local sharing a name with a loop
            // variable is exempted as well.
            if (forinitializers.Contains(local.Name))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Analyzes CSharp locals and parameters to see if they are 
        /// named in too small a manner
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="locals"></param>
        /// <param name="parameters"></param>
        private void AvoidSmallDeclarationNames_CSharp(TypeInfo typeinfo, 
            CodeElement ceX, LocalInfoCollection locals, ParamInfoCollection parameters)
        {
            if (!Options.Standards.DeclarationSize)
            {
                return;
            }

            ArrayList forinitializers = new ArrayList();
            foreach (int i in Grammar.FindAll("for_statement"))
            {
                // Three first-child steps reach a VariableDeclarators node only when the for
                // initializer declares variables. The first declarator's text is then recorded as
                // a loop variable name.
                int child = Grammar.GetChild(i);
                child = Grammar.GetChild(child);
                child = Grammar.GetChild(child);
                if (Grammar.GetNodeSymbolID(child) == CSharp_SymbolID.VariableDeclarators)
                {
                    string value = Grammar.GetValue(Grammar.GetChild(child));
                    forinitializers.Add(value);
                }
            }

            // check for locals
            foreach (LocalInfo local in locals)
            {
                if (local.Kind == DeadCodeKind.LocalVar && local.Name.Length < Options.Standards.DeclarationSizeValue)
                {
                    if (!IsDeclarationOkay_CSharp(local, forinitializers))
                    {
                        Problem problem = new Problem(local, CategoryKind.Standards,
                            (int)StandardsKind.DeclarationSize);
                        m_problems.Add(problem);
                    }
                }
            }

            // check for parameters
            foreach (ParamInfo paramInfo in parameters)
            {
                if (paramInfo.Name.Length < Options.Standards.DeclarationSizeValue)
                {
                    Problem problem = new Problem(paramInfo, CategoryKind.Standards,
                        (int)StandardsKind.DeclarationSize);
                    m_possibleproblems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Checks if this is a declaration of the form for(int i = ..) kind
        /// of a statement, if so, there is not too much benefit to changing
        /// it as this is a very commonly used pattern.
        /// </summary>
        /// <param name="local"></param>
        /// <param name="forinitializers"></param>
        /// <returns></returns>
        private bool IsDeclarationOkay_CSharp(LocalInfo local, ArrayList forinitializers)
        {
            if (Options.Standards.DeclarationSizeReportForInitializer)
            {
                return false;
            }
            
            // A return value of 0 means there is no enclosing ForInitializer.
            int parent = Grammar.GetDirectParent(local.NodeIndex,CSharp_SymbolID.ForInitializer);
            if (parent != 0 )
            {
                int child = Grammar.GetChild(parent);
                child = Grammar.GetChild(child);
            
                if (Grammar.GetNodeSymbolID(child) == CSharp_SymbolID.Type)
                {
                    return true;
                }
            }

            if (forinitializers.Contains(local.Name))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Checks the set of complexity measures for conditions inside 
        /// blocks in VB, these are things like 
        /// 1. If
        /// 2. Else If
        /// 3. While
        /// 4. And, Or, and Not
        /// 
        /// These compound conditions distribute across multiple lines and
        /// can become very unreadable or make for too much code complexity
        /// the CodeSMART Block Condition Complexity analyzer checks for
        /// too many of these conditions inside a block
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void CheckBlockConditionComplexity_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.BlockConditionComplexity)
            {
                return;
            }
            // A single Cyclomatic instance is shared across all the statement kinds, and each kind
            // is searched in a separate pass over the tree.
            Cyclomatic complexity = new Cyclomatic();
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
        /// There are two purposes for these helper statements
        /// 1. Statically compile the finding of various nodes
        /// 2. Ensure that the missing cases for else and else if work 
        ///    as expected
        /// </summary>
        /// <param name="ceX"></param>
        /// <param name="complexity"></param>
        /// <param name="symbol"></param>
        private void CheckBlockConditionComplexityHelper_VB(CodeElement ceX,
            Cyclomatic complexity, string symbol)
        {
            int ctr = 0;
            string exp = "";
            foreach (int node in Grammar.FindAll(symbol))
            {
                // The count is reset for each node. An ElseStatement matches no case and keeps 0,
                // so it can never exceed a non-negative limit.
                ctr = 0;

                switch (symbol)
                {
                    case "IfThenStatement":
                    case "LineIfThenStatement":
                        {
                            int child = Grammar.GetChild(node);
                            // The count is the number of conditions found plus one, so a plain If
                            // x has 1 and If a And b Or c has 3. A problem is reported only when
                            // the count is strictly greater than the configured limit.
                            ctr = complexity.CountSymbolConditions_VB(child) + 1;
                            exp = "if";
                        }
                        break;
                    case "ElseIfStatement":
                        {
                            int child = Grammar.GetChild(node);
                            ctr = complexity.CountSymbolConditions_VB(child) + 1;
                            exp = "elseif";
                        }
                        break;
                    case "DoUntilLoopStatement":
                    case "DoWhileLoopStatement":
                        {
                            int child = Grammar.GetChild(node);
                            ctr = complexity.CountSymbolConditions_VB(child) + 1;
                            exp = "do";
                        }
                        break;
                    case "WhileStatement":
                        {
                            int child = Grammar.GetChild(node);
                            ctr = complexity.CountSymbolConditions_VB(child) + 1;
                            exp = "while";
                        }
                        break;
                    case "DoLoopWhileUntilStatement":
                        {
                            // In a Do ... Loop While/Until the condition follows the body, so the
                            // last child is taken and then its first child, which holds the
                            // condition.
                            int child = Grammar.GetChild(node,
                                Grammar.GetNumChildren(node));
                            child = Grammar.GetChild(child);

                            // the 1 is in order to make end of do count as one
                            ctr = complexity.CountSymbolConditions_VB(child) + 1;
                            exp = "do";
                        }
                        break;
                    default:
                        break;
                }

                if (ctr > Options.CodeComplexity.BlockConditionComplexityValue)
                {
                    LocalInfo local = new LocalInfo(ceX, node, DeadCodeKind.None);
                    Problem problem = new Problem(local, CategoryKind.CodeComplexity,
                        (int)CodeComplexityKind.BlockConditionComplexity,
                        ctr.ToString() + ":" + exp.ToString());
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Checks the set of complexity measures for conditions inside 
        /// blocks in CSharp, these are things like 
        /// 1. If
        /// 2. Else If
        /// 3. While
        /// 4. And, Or, and Not
        /// 
        /// These compound conditions distribute across multiple lines and
        /// can become very unreadable or make for too much code complexity
        /// the CodeSMART Block Condition Complexity analyzer checks for
        /// too many of these conditions inside a block
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void CheckBlockConditionComplexity_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.BlockConditionComplexity)
            {
                return;
            }
            Cyclomatic complexity = new Cyclomatic();
            CheckBlockConditionComplexityHelper_CSharp(ceX, complexity, "if_statement");
            CheckBlockConditionComplexityHelper_CSharp(ceX, complexity, "else_if_statement");
            CheckBlockConditionComplexityHelper_CSharp(ceX, complexity, "while_statement");
            CheckBlockConditionComplexityHelper_CSharp(ceX, complexity, "do_statement");
        }

        /// <summary>
        /// There are two purposes for these helper statements
        /// 1. Statically compile the finding of various nodes
        /// 2. Ensure that the missing cases for else and else if work 
        ///    as expected
        /// </summary>
        /// <param name="ceX"></param>
        /// <param name="complexity"></param>
        /// <param name="symbol"></param>
        private void CheckBlockConditionComplexityHelper_CSharp(CodeElement ceX,
            Cyclomatic complexity, string symbol)
        {
            int ctr = 0;
            string exp = "";
            foreach (int node in Grammar.FindAll(symbol))
            {
                ctr = 0;
                switch (symbol)
                {
                    case "if_statement":
                        {
                            int child = Grammar.GetChild(node);
                            ctr = complexity.CountSymbolConditions_CSharp(child) + 1;
                            exp = "if";
                        }
                        break;
                    case "else_if_statement":
                        {
                            int child = Grammar.GetChild(node);
                            ctr = complexity.CountSymbolConditions_CSharp(child) + 1;
                            exp = "else if";
                        }
                        break;
                    case "while_statement":
                        {
                            int child = Grammar.GetChild(node);
                            ctr = complexity.CountSymbolConditions_CSharp(child) + 1;
                            exp = "while";
                        }
                        break;
                    case "do_statement":
                        {
                            // The condition of a do-while follows the body, so the node at the
                            // last child index is passed straight to the counter.
                            int child = Grammar.GetChild(node,
                                Grammar.GetNumChildren(node));

                            // the 1 is in order to make end of do count as one
                            ctr = complexity.CountSymbolConditions_CSharp(child) + 1;
                            exp = "do";
                        }
                        break;
                    default:
                        break;
                }

                if (ctr > Options.CodeComplexity.BlockConditionComplexityValue)
                {
                    LocalInfo local = new LocalInfo(ceX, node, DeadCodeKind.None);
                    Problem problem = new Problem(local, CategoryKind.CodeComplexity,
                        (int)CodeComplexityKind.BlockConditionComplexity,
                        ctr.ToString() + ":" + exp.ToString());
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// This method checks to see if the number of statments inside
        /// a method goes above the user configured values
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void CheckMethodStatementCount(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.MethodLineCount)
            {
                return;
            }

            // RAD initializer sections in VB and CSharp
            // are an exception and skipped always
            if (m_isInitializeComponent)
            {
                return;
            }

            int statemntCount = 0;
            // Any language other than VB or C# leaves the count at 0, which can never exceed the
            // limit.
            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
            {
                statemntCount = Grammar.Count("Statement");
            }
            else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
            {
                statemntCount = Grammar.Count("statement");
            }

            if (statemntCount > Options.CodeComplexity.MethodLineCountValue)
            {
                MemberInfo problemElem = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                Problem problem = new Problem(problemElem, 
                    CategoryKind.CodeComplexity, 
                    (int)CodeComplexityKind.MethodLineCount,
                    statemntCount.ToString());
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Check to see if the method contains nothing but declarations,
        /// i.e. it performs no real work
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void MethodHasNoFunctionality(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.NoFunctionality)
            {
                return;
            }

            // no  implementor analysis, can't tell
            if (m_memberInfo == null)
            {
                return;
            }

            CodeFunction cfX = (CodeFunction)ceX;

            // interface implementations are always exempted, although
            // most static analyzers do it the wrong way, the real
            // answer is that a method having no functionality is not
            // a problem for interfaces
            if ((m_memberInfo.ImplementorKind &
                ImplementorKind.Interface)
                == ImplementorKind.Interface)
            {
                return;
            }

            // should we report constructors
            if (!Options.CodeComplexity.NoFunctionalityReportConstructors &&
                cfX.FunctionKind == vsCMFunction.vsCMFunctionConstructor)
            {
                return;
            }

            // should we report getters and setters
            if (!Options.CodeComplexity.NoFunctionalityReportProperties)
            {
                if (cfX.FunctionKind == vsCMFunction.vsCMFunctionPropertyGet ||
                    cfX.FunctionKind == vsCMFunction.vsCMFunctionPropertySet)
                {
                    return;
                }
            }

            // A method overriding an abstract method may 
            // not contain any executable statements
            if ((m_memberInfo.ImplementorKind & ImplementorKind.Abstract)
                == ImplementorKind.Abstract)
            {
                return;
            }

            // A method overriding a virtual method must
            // contain statements that are dependent
            // on the base class methods
            if ((m_memberInfo.ImplementorKind & ImplementorKind.Virtual)
                == ImplementorKind.Virtual)
            {
                return;
            }

            bool hastrueinstructions = false;
            Int32Collection statements = new Int32Collection();
            int dec_symbol_id = 0;
            // For another language the statement list stays empty, so the method is reported as
            // having no functionality.
            if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
            {
                statements = Grammar.FindAll("Statement");
                dec_symbol_id = VB_SymbolID.LocalDeclarationStatement;
            }
            else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
            {
                statements = Grammar.FindAll("statement");
                dec_symbol_id = CSharp_SymbolID.DeclarationStatement;
            }

            // The method counts as doing work as soon as one statement whose first child is not a
            // local declaration is found. A method with no statements at all, or with declarations
            // only, is reported as a possible problem.
            foreach (int statement in statements)
            {
                int statementchild = Grammar.GetChild(statement);
                if (Grammar.GetNodeSymbolID(statementchild) != dec_symbol_id)
                {
                    hastrueinstructions = true;
                    break;
                }
            }

            if (!hastrueinstructions)
            {
                MemberInfo problemElem = new MemberInfo(m_memberInfo);
                Problem problem = new Problem(problemElem, 
                    CategoryKind.CodeComplexity, 
                    (int)CodeComplexityKind.NoFunctionality);
                // This goes to the possible-problems list because the exemptions above cannot rule
                // out every case that is meant to be empty.
                m_possibleproblems.Add(problem);
            }
        }

        /// <summary>
        /// Check to see if a static member is inside a type that
        /// takes a type parameter
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void StaticInGenericType(TypeInfo typeinfo, CodeElement ceX)
        {
        }

        /// <summary>
        /// Finds out if a method has problems
        /// with making proper use of the protected and virtual
        /// modifiers and puts a message in the list for each in 
        /// a sealed type (C#)
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void ProtectedVirtualInSealedType(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.Standards.ProtectedVirtualInSealedTypes)
            {
                return;
            }

            // check for class alone
            CodeClass cc = typeinfo.CodType as CodeClass;
            if (cc == null)
            {
                return;
            }

            // InheritanceKind is read through CodeClass2 because CodeClass does not expose it.
            CodeClass2 cc2 = new CodeClass2(cc);
            if (cc2.InheritanceKind == vsCMInheritanceKind.vsCMInheritanceKindSealed)
            {
                CodeFunction cf_child = ceX as CodeFunction;
                if (cf_child == null)
                {
                    return;
                }

                if (cf_child.Access == vsCMAccess.vsCMAccessProtected)
                {
                    // Finalize is protected by necessity, so it is exempt from the check.
                    if (cf_child.Name != "Finalize")
                    {
                        MemberInfo problemElem = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                        Problem problem = new Problem(problemElem,
                            CategoryKind.Standards,
                            (int)StandardsKind.ProtectedVirtualInSealedTypes,"protected");
                        m_problems.Add(problem);
                    }
                }
                else if ((int)cf_child.FunctionKind == (int)vsCMFunction.vsCMFunctionVirtual)
                {
                    MemberInfo problemElem = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                    Problem problem = new Problem(problemElem,
                        CategoryKind.Standards,
                        (int)StandardsKind.ProtectedVirtualInSealedTypes,"virtual");
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Find out if the constructors do any sort of work in abstract class
        /// constructors
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void ConstructorInAbstractType(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.Standards.ConstructorInAbstractTypes)
            {
                return;
            }
            
            // IsAbstract is an int, and only the value 1 counts as abstract.
            if (typeinfo.IsAbstract == 1)
            {
                CodeFunction cf_child = ceX as CodeFunction;
                if (cf_child == null)
                {
                    return;
                }

                if (cf_child.FunctionKind == vsCMFunction.vsCMFunctionConstructor)
                {
                    MemberInfo problemElem = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                    Problem problem = new Problem(problemElem,
                        CategoryKind.Standards,
                        (int)StandardsKind.ConstructorInAbstractTypes,
                        typeinfo.CodType.Name);
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Searches for all the identifier and qualrefexpression
        /// type expressions, this is method specific
        /// </summary>
        /// <param name="ceX"></param>
        /// <param name="locals"></param>
        /// <returns></returns>
        private UsageInfoCollection AddUsages_CSharp(
            CodeElement ceX, LocalInfoCollection locals)
        {
            UsageInfoCollection collection = new UsageInfoCollection();

            foreach (int iUsage in Grammar.FindAll("identifier"))
            {
                // Only identifiers under a qualified reference or a new-expression become usages.
                // Plain identifiers in other positions are not collected at all.
                bool isLocalDecl = false;
                foreach (LocalInfo local in locals)
                {
                    if (local.NodeIndex == iUsage)
                    {
                        isLocalDecl = true;
                        break;
                    }
                }

                if (!isLocalDecl)
                {
                    // check and see if this is a part of QualRefExpression
                    UsageInfo usage = null;
                    if (Grammar.IsChildOf(iUsage, CSharp_SymbolID.QualRefExpression))
                    {
                        usage = new UsageInfo(ceX, iUsage);
                        usage.QualifiedString = Grammar.GetQualifiedString(iUsage);
                    }
                    else if (Grammar.IsChildOf(iUsage, CSharp_SymbolID.NewExpression))
                    {
                        usage = new UsageInfo(ceX, iUsage);
                        usage.QualifiedString = Grammar.GetQualifiedString(iUsage);
                    }

                    if (usage != null)
                    {
                        // A usage is dropped only when its identifier has the method's own name
                        // and its qualified string is empty, so a bare self-call does not count as
                        // a use while a qualified reference with the same name still does.
                        if (!IsRecursiveCallOrEquivalent(iUsage, ceX) ||
                            usage.QualifiedString.Length != 0)
                        {
                            collection.Add(usage);
                        }
                    }
                }
            }

            return collection;
        }

        /// <summary>
        /// Finds out all the locals for CSharp java like parser
        /// </summary>
        /// <param name="cfX"></param>
        /// <returns></returns>
        private LocalInfoCollection AddLocalDeclarations_CSharp(CodeFunction cfX)
        {
            LocalInfoCollection col = new LocalInfoCollection();

            foreach (int iLocalDecl in Grammar.FindAll("identifier"))
            {
                // The grandparent of an identifier is tested for VariableDeclarator, and the
                // declarator's own grandparent then tells a variable from a constant declaration.
                // Any identifier whose tree shape differs from this is not collected as a local.
                int idParent = Grammar.GetGrandParent(iLocalDecl);
                int idParentSymbol = Grammar.GetNodeSymbolID(idParent);

                // first check to see is it a local declaration
                if (idParentSymbol == CSharp_SymbolID.VariableDeclarator)
                {
                    // GRAMMAR: LocalDecl -> "Type" "VariableDeclarator"
                    // find out if the grandparent of variabledeclarator is a "LocalVariableDeclaration" or 
                    // "LocalConstantDeclaration"
                    int idGrandParent = Grammar.GetGrandParent(idParent);
                    int idGrandParentSymbol = Grammar.GetNodeSymbolID(idGrandParent);
                    if (idGrandParentSymbol == CSharp_SymbolID.LocalVariableDeclaration)
                    {
                        LocalInfo loc = new LocalInfo((CodeElement)cfX, iLocalDecl);
                        // always used if of the form for(int y = ....
                        if (Grammar.GetNodeSymbolID(
                            Grammar.GetParent(idGrandParent))
                            == CSharp_SymbolID.ForInitializer)
                        {
                            loc.IsUsed = true;
                        }
                        else
                        {
                            loc.Kind = DeadCodeKind.LocalVar;
                        }

                        col.Add(loc);
                    }
                    else if (idGrandParentSymbol 
                        == CSharp_SymbolID.LocalConstantDeclaration)
                    {
                        LocalInfo loc = new LocalInfo((CodeElement)cfX, iLocalDecl);
                        loc.Kind = DeadCodeKind.LocalConst;
                        col.Add(loc);
                    }
                }
                else if (idParentSymbol == CSharp_SymbolID.ForEachStatement)
                {
                    int idForEachType = Grammar.GetChild(idParent);
                    if (Grammar.GetNodeSymbolID(idForEachType) == CSharp_SymbolID.Type)
                    {
                        LocalInfo locForEach = new LocalInfo((CodeElement)cfX, iLocalDecl);
                        locForEach.IsUsed = true;
                        col.Add(locForEach);
                    }
                }
            }

            return col;
        }

        /// <summary>
        /// Calls the dead code analysis engine for CSharp sources
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="usages"></param>
        /// <param name="parameters"></param>
        /// <param name="locals"></param>
        private void DeadCode_CSharp(TypeInfo typeinfo, CodeElement ceX,
            UsageInfoCollection usages, ParamInfoCollection parameters, 
            LocalInfoCollection locals)
        {
            if (!Options.DeadCode.Analyze)
            {
                return;
            }
            DeadCodeEngine engine = new DeadCodeEngine();
            engine.AnalyzeMethod_CSharp(typeinfo, ceX, usages, parameters, locals);

            // If the method is implementor of an interface or abstract or virtual
            // the user cannot possibly remove the parameter , so we don't
            // report it
            if (!m_isImplementor)
            {
                foreach (ParamInfo paramInfo in parameters)
                {
                    if (!paramInfo.IsUsed)
                    {
                        m_possibleproblems.Add(new Problem(paramInfo, 
                            CategoryKind.DeadCode));
                    }
                }
            }
            engine = null;
        }

        /// <summary>
        /// Checks to see if the method seems like it would be better off as 
        /// a property
        /// </summary>
        /// <param name="ceX"></param>
        /// <param name="typeinfo"></param>
        private void MethodSeemsProperty_CSharp(CodeElement ceX, TypeInfo typeinfo)
        {
            if (!Options.Standards.PropertiesInsteadMethods)
            {
                return;
            }

            // getter and setter methods implement
            // properties in case of .CONFIG files
            if (m_isImplementor || m_isInitializeComponent)
            {
                return;
            }

            MethodSeemsPropertyEngine analyzerEngine 
                = new MethodSeemsPropertyEngine();
            if (analyzerEngine.AnalyzeMethod_CSharp(typeinfo, ceX))
            {
                MemberInfo problemElem = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                Problem problem = new Problem(problemElem,
                    CategoryKind.Standards,
                    (int)StandardsKind.PropertiesInsteadMethods);
                m_possibleproblems.Add(problem);
            }
        }

        /// <summary>
        /// This method checks if the conditions in the "if", "else if"
        /// blocks of code. If a method evaluates to true or false, we 
        /// are not allowed to remove it however we can flag a problem that
        /// this is dead code and produces an if(true)/if(false) in the
        /// C# code that is an unfortunate construct 
        /// </summary>
        /// <param name="ceX"></param>
        /// <param name="typeinfo"></param>
        private void IfConditionsWithTrueOrFalse_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.DeadCode.TrueFalseConditions)
            {
                return;
            }
            
            foreach (int idConditionBlock in 
                Grammar.FindAll("boolean_expression"))
            {
                switch (Grammar.GetValue(idConditionBlock))
                {
                    case "true":
                    case "false":
                        {
                            // checks for if(true)
                            int iParentNode = Grammar.GetNodeSymbolID(Grammar.GetParent(idConditionBlock));
                            // Only a literal true or false that is the whole condition of an if or
                            // else if is reported. Loops and compound conditions are ignored.
                            if (iParentNode == CSharp_SymbolID.IfStatement ||
                                iParentNode == CSharp_SymbolID.ElseIfStatement)
                            {
                                LocalInfo loc = new LocalInfo(ceX, idConditionBlock, DeadCodeKind.None);
                                Problem problem = new Problem(loc,
                                    CategoryKind.DeadCode,
                                    (int)DeadCodeKind.TrueFalseConditions,
                                    (iParentNode == CSharp_SymbolID.IfStatement ? "if" : "else if"));
                                m_problems.Add(problem);
                            }
                        }
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Checks to see if the method has a switch label with a missing
        /// default case
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void SelectCaseWithMissingCaseElse_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.PotentialProblems.DefaultCaseMissing)
            {
                return;
            }

            SelectCaseEngine engine = new SelectCaseEngine();
            engine.Search_CSharp(ceX);

            foreach (Problem problem in engine.Problems)
            {
                m_problems.Add(problem);
            }

            engine = null;
        }

        /// <summary>
        /// Checks to see if the method has empty block structures
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void MethodHasEmptyStructureBlocks_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.EmptyStructureBlocks)
            {
                return;
            }

            EmptyBlockStructureEngine engine = 
                new EmptyBlockStructureEngine();
            engine.MethodProcess_CSharp(ceX);
            foreach (Problem problem in engine.Problems)
            {
                m_problems.Add(problem);
            }

            engine = null;
        }

        /// <summary>
        /// Checks for the presence of assignments in compound conditions
        /// that's typically an error, as in if(a = b)
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void CheckForAssignmentInCSharpConditions(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.PotentialProblems.IfConditionAssignment)
            {
                return;
            }

            foreach (int iAssignment in Grammar.FindAll("assignment_clause"))
            {
                // Any assignment nested anywhere inside a boolean expression is reported,
                // including one inside a lambda or a call argument.
                if (Grammar.IsChildOf(iAssignment, CSharp_SymbolID.BooleanExpression))
                {
                    LocalInfo loc = new LocalInfo(ceX, iAssignment, DeadCodeKind.None);
                    Problem problem = new Problem(loc, CategoryKind.PotentialProblems,
                        (int)PotentialProblemsKind.IfConditionAssignment);
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Checks to see if a method is too complex. There are a number of 
        /// different correlations between method complexity and number of 
        /// defects, this one looks at the conditions inside a method and 
        /// computes a number. 
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void MethodIsTooComplex_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.CyclomaticComplexity)
            {
                return;
            }

            Cyclomatic engine = new Cyclomatic();
            // No arguments are passed, so the count is taken from the tree last built by
            // Grammar.Parse.
            int methodComplexity = engine.ComputeCyclomaticComplexity_CSharp();

            if (methodComplexity > Options.CodeComplexity.CyclomaticComplexityValue)
            {
                MemberInfo problemElem = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                Problem problem = new Problem(problemElem,
                    CategoryKind.CodeComplexity, 
                    (int)CodeComplexityKind.CyclomaticComplexity,
                    methodComplexity.ToString());
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Analyzes the string concatenation that happens in the method, I do this
        /// for both VB and CSharp, very useful, because often string concatenation
        /// is the root cause to slow performance
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="parameters"></param>
        /// <param name="locals"></param>
        private void StringConcatenationAnalysis_CSharp(TypeInfo typeinfo, 
            CodeElement ceX, ParamInfoCollection parameters,
            LocalInfoCollection locals)
        {
            if (!Options.Optimization.StringConcatenation)
            {
                return;
            }

            using (StringConcatenationEngine engine =
                new StringConcatenationEngine())
            {
                engine.Search_CSharp(typeinfo, ceX, parameters, locals);

                foreach (Problem problem in engine.Problems)
                {
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Analysis of local declarations in C# to see if their initialization
        /// is not proper according to the way they are declared
        /// </summary>
        /// <param name="locals"></param>
        private void EnsureProperStringIntialization_CSharp(LocalInfoCollection locals)
        {
            if (!Options.PotentialProblems.StringInitialization)
            {
                return;
            }

            StringInitializationEngine engine
                = new StringInitializationEngine();

            LocalInfoCollection collectionStrings =
                engine.GetStringsWithInitializationProblems_CSharp(locals);

            foreach (LocalInfo local in collectionStrings)
            {
                int iDeclaration = Grammar.GetDirectParent(local.NodeIndex,
                    CSharp_SymbolID.LocalVariableDeclaration);

                // we are just catching all other kinds of occurences
                if (iDeclaration == 0)
                {
                    iDeclaration = local.NodeIndex;
                }

                string key = Grammar.GetValue(iDeclaration);
                Problem problem = new Problem(local,
                    CategoryKind.PotentialProblems,
                    (int)PotentialProblemsKind.StringInitialization,
                    key);
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Analyzes if constructors violate the rule that every constructor
        /// has to have a call to its parent (C#). Empty constructors are always
        /// skipped, as are default constructors. This is now expanded to perform
        /// intelligent consistency analysis on constructors.
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void InconsistentConstructor_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.ConstructorConsistency)
            {
                return;
            }

            CodeFunction cfX = ceX as CodeFunction;
            if (cfX == null)
            {
                return;
            }

            if (cfX.FunctionKind != vsCMFunction.vsCMFunctionConstructor)
            {
                return;
            }

            using (ConstructorConsistencyEngine engine =
                new ConstructorConsistencyEngine())
            {
                engine.Process_CSharp(typeinfo, ceX);
                foreach (Problem problem in engine.Problems)
                {
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Analyzes to see if CSharp methods use framework methods
        /// that are specific to VB.NET and can be replaced by CSharp specific
        /// methods
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="usages"></param>
        private void VisualBasicReplaceUsage_CSharp(TypeInfo typeinfo,
            CodeElement ceX, UsageInfoCollection usages)
        {
            if (!Options.Optimization.VBSpecificReplaceUsage)
            {
                return;
            }
            // The true flag selects the replaceable-usage search of the same engine.
            using (OldVBMethodsEngine engine = new OldVBMethodsEngine(true))
            {
                engine.Search_CSharp(typeinfo, ceX, usages);
                foreach (Problem problem in engine.Problems)
                {
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// This method looks for local string constants that are initialized
        /// to a value that is already declared as a constant field of the type.
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="locals"></param>
        private void LocalConstValueHidesFieldConstValue_CSharp(TypeInfo typeinfo, CodeElement ceX, LocalInfoCollection locals)
        {
            if (!Options.Optimization.LocalConstValueHidesFieldConstValue)
            {
                return;
            }
            foreach (LocalInfo local in locals)
            {
                if (StringConstantsPredicate(local))
                {
                    string value = local.InitExpr;
                    // Only a value starting with a double quote is looked up, so a constant
                    // initialized from another constant or an expression is never matched. The key
                    // includes the quotes, exactly as the literal text appears.
                    if (value != null && value.StartsWith("\"") &&
                        typeinfo.Constants.ContainsKey(value))
                    {
                        m_problems.Add(new Problem(local, CategoryKind.Optimization,
                            (int)OptimizationKind.LocalConstValueHidesFieldConstValue, 
                            typeinfo.Constants[value].ToString()));
                    }
                }
            }
        }

        /// <summary>
        /// This method checks if string literals that could have been better 
        /// declared as constants. This is a Training/Optimization kind of
        /// problem. Note that it is detrimental to performance to use
        /// string literals instead of constants, so often this pattern
        /// is used
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="locals"></param>
        private void StringLiteralHidesConstantDeclValue_CSharp(TypeInfo typeinfo, CodeElement ceX, LocalInfoCollection locals)
        {
            if (!Options.Optimization.ConstInsteadLiteral)
            {
                return;
            }

            Int32Collection numLiterals = Grammar.FindAll("string_literal");
            if (numLiterals.Count == 0)
            {
                return;
            }

            foreach (int node in numLiterals)
            {
                // if the parent is a local const declaration, then its
                // okay
                if (Grammar.IsChildOf(node, CSharp_SymbolID.VariableDeclarator))
                {
                    continue;
                }

                string lit = Grammar.GetValue(node);

                // A matching local constant takes precedence over a type constant, and at most one
                // problem is reported per literal.
                bool found_local = false;
                // Check for local constants
                foreach (LocalInfo local in locals)
                {
                    if (StringConstantsPredicate(local))
                    {
                        if (local.InitExpr == lit)
                        {
                            LocalInfo problemloc = new LocalInfo(ceX,
                                node,
                                DeadCodeKind.None);
                            m_problems.Add(new Problem(problemloc,
                                CategoryKind.Optimization,
                                (int)OptimizationKind.ConstInsteadLiteral,
                                local.Name));
                            found_local = true;
                            break;
                        }
                    }
                }

                // didn't find similar one in locals, check type fields
                if (!found_local)
                {
                    // The literal text, including its quotes, is the key. Literals that differ
                    // only in escaping or verbatim form do not match.
                    if (typeinfo.Constants.ContainsKey(lit))
                    {
                        LocalInfo problemloc = new LocalInfo(ceX, node,
                            DeadCodeKind.None);
                        m_problems.Add(new Problem(problemloc,
                            CategoryKind.Optimization,
                            (int)OptimizationKind.ConstInsteadLiteral,
                            typeinfo.Constants[lit].ToString()));
                    }
                }
            }
        }

        /// <summary>
        /// This method is the 2 pass analyzer for VB and CSharp methods. This
        /// replaces unqualified usages in the CSharp and VB.NET code with
        /// possible patterns that have already been used in the code. 
        /// CSharp and VB.NET share a lot of common code, but being now slightly
        /// different in certain aspects require analyzers that are now specific
        /// to the language
        /// CSharp and VBWeb.Net, however are the same analyzers
        /// </summary>
        /// <param name="ceX"></param>
        /// <param name="locals"></param>
        /// <returns></returns>
        private UsageInfoCollection AddUsages_VB(CodeElement ceX, LocalInfoCollection locals)
        {
            UsageInfoCollection usages = new UsageInfoCollection();

            // check usages
            foreach (int iUsage in Grammar.FindAll("vbnet_token"))
            {
                UsageInfo usage = null;
                // The grandparent symbol decides the kind of usage. Only qualified references and
                // the TypeSpec branch record a qualified string, and the rest keep whatever
                // default UsageInfo gives them.
                int iParent = Grammar.GetGrandParent(iUsage);
                int iParentSymbol = Grammar.GetNodeSymbolID(iParent);
                if (iParentSymbol == VB_SymbolID.QualRefFirstTerm)
                {
                    usage = new UsageInfo(ceX, iUsage);
                    usage.QualifiedString = Grammar.GetQualifiedString(iUsage);
                }
                else if (iParentSymbol == VB_SymbolID.QualRefTerm)
                {
                    usage = new UsageInfo(ceX, iUsage);
                    usage.QualifiedString = Grammar.GetQualifiedString(iUsage);
                }
                else if (iParentSymbol == VB_SymbolID.VariableName)
                {
                    // The identifier of a declaration is also a VariableName, so it is excluded
                    // here to keep a declaration from counting as its own use.
                    bool isLocalDecl = false;
                    foreach (LocalInfo local in locals)
                    {
                        if (local.NodeIndex == iUsage)
                        {
                            isLocalDecl = true;
                            break;
                        }
                    }

                    if (!isLocalDecl)
                    {
                        usage = new UsageInfo(ceX, iUsage);
                    }
                }
                else if (iParentSymbol == VB_SymbolID.EventMemberName)
                {
                    usage = new UsageInfo(ceX, iUsage);
                    // Raising an event is flagged separately, so that dead code analysis can treat
                    // the event as used.
                    usage.IsEventRaised = true;
                }
                else if (Grammar.IsChildOf(iParent, VB_SymbolID.HandlesOrImplements))
                {
                    usage = new UsageInfo(ceX, iUsage);
                }
                else if (Grammar.IsChildOf(iParent,
                    VB_SymbolID.TypeSpec, VB_SymbolID.VariableDeclarator))
                {
                    usage = new UsageInfo(ceX, iUsage);
                    usage.QualifiedString = Grammar.GetQualifiedString(iUsage);
                }
                else if (Grammar.IsChildOf(iParent, VB_SymbolID.NewExpression))
                {
                    usage = new UsageInfo(ceX, iUsage);
                }

                if (usage != null)
                {
                    // A usage is dropped only when the token matches the method's own name and has
                    // a qualified string; a bare self-reference with an empty qualified string is
                    // still kept.
                    if (!IsRecursiveCallOrEquivalent(iUsage, ceX) ||
                        usage.QualifiedString.Length <= 0)
                    {
                        usages.Add(usage);
                    }
                }
            }

            return usages;
        }

        /// <summary>
        /// This method is the 2 pass analyzer for VB and CSharp methods. This
        /// constructs an array list of possible or certain declarations for
        /// subsequent usage analysis
        /// </summary>
        /// <param name="cfX"></param>
        /// <returns></returns>
        private LocalInfoCollection AddLocalDeclarations_VB(CodeFunction cfX)
        {
            LocalInfoCollection col = new LocalInfoCollection();

            // THIS IS THE MOST NOTABLE DIFFERENCE
            // GRAMMAR: VariableIdentifier -> "VariableName" [ "TypeCharacter" ] | => 
            // GRAMMAR: VariableDeclarator -> "NamedVariable" { "," "NamedVariable" }x => 
            // GRAMMAR: NamedVariable -> "VariableIdentifier" => 
            // GRAMMAR: LocalDeclarationStatement -> "Modifiers" NewKeyword "VariableDeclarator" NewLine
            // GRAMMAR: ForStatement -> "For" "VariableName" .... => 
            // GRAMMAR: ForEachStatement -> "*" "*" Type "VariableName" "In" "Expression" NewLine 
            foreach (int iLocalDecl in Grammar.FindAll("vbnet_token"))
            {
                int idParent = Grammar.GetGrandParent(iLocalDecl);
                int idParentSymbol;

                // First check to see if its a variable name
                if (Grammar.GetNodeSymbolID(idParent) == VB_SymbolID.VariableName)
                {
                    // The current code is operating inside a VariableName
                    // so now get its parent, which is a variable identifier
                    // always
                    int iParentVI = Grammar.GetParent(idParent);
                    if (Grammar.GetNodeSymbolID(iParentVI) == VB_SymbolID.VariableIdentifier)
                    {
                        // Variable identifier can have multiple parents and this
                        // is its first one, likely VariableDeclarator
                        // Find out the next parent and see if its a
                        // VariableDeclarator or a ForStatement or ForEachStatement
                        int iParentVD = Grammar.GetParent(iParentVI);
                        idParentSymbol = Grammar.GetNodeSymbolID(iParentVD);

                        if (idParentSymbol == VB_SymbolID.VariableDeclarator)
                        {
                            col.Add(new LocalInfo((CodeElement)cfX, iLocalDecl));
                        }
                        else if ((idParentSymbol == VB_SymbolID.ForStatement) ||
                            (idParentSymbol == VB_SymbolID.ForEachStatement))
                        {
                            // only a for iteration variable declared with a
                            // typespec is a local of the method
                            if (Grammar.GetNodeSymbolID(Grammar.GetChild(iParentVD, 2)) ==
                                VB_SymbolID.TypeSpec)
                            {
                                LocalInfo forvar = new LocalInfo((CodeElement)cfX, iLocalDecl);
                                forvar.IsUsed = true;
                                col.Add(forvar);
                            }
                        }
                    }
                }
            }

            return col;
        }

        /// <summary>
        /// Calls the dead code analysis engine of VB and CSharp
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="usages"></param>
        /// <param name="parameters"></param>
        /// <param name="locals"></param>
        private void DeadCode_VB(TypeInfo typeinfo, CodeElement ceX, 
            UsageInfoCollection usages, ParamInfoCollection parameters, 
            LocalInfoCollection locals)
        {
            if (!Options.DeadCode.Analyze)
            {
                return;
            }
            DeadCodeEngine engine = new DeadCodeEngine();
            engine.AnalyzeMethod_VB(typeinfo, ceX, usages, parameters, locals);

            // An overload implementor still has its parameters in the list from AddParameters, so
            // its unused ones are reported here.
            if (!m_isImplementorWithoutOverloads)
            {
                foreach (ParamInfo paramInfo in parameters)
                {
                    if (!paramInfo.IsUsed)
                    {
                        m_possibleproblems.Add(new Problem(paramInfo,
                            CategoryKind.DeadCode));
                    }
                }
            }
            
            // Only VB reports unused locals at this level. C# For and ForEach variables are
            // pre-marked as used when they are collected, and VB For variables are pre-marked in
            // AddLocalDeclarations_VB, so none of them is ever reported here.
            foreach (LocalInfo local in locals)
            {
                if (!local.IsUsed)
                {
                    m_problems.Add(new Problem(local, CategoryKind.DeadCode));
                }
            }
            engine = null;
        }

        /// <summary>
        /// Checks for optional parameters in a public method and method
        /// chain
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="parameters"></param>
        private void OptionalParam_VB(TypeInfo typeinfo,
            CodeElement ceX, ParamInfoCollection parameters)
        {
            if (!Options.PotentialProblems.OptionalParametersInPublics)
            {
                return;
            }

            // these always need to be marked as optional, so nothing to report
            if (m_isImplementor)
            {
                return;
            }

            foreach (ParamInfo param in parameters)
            {
                if (OptionalParamsPredicate(param))
                {
                    Problem problem = new Problem(param,
                        CategoryKind.PotentialProblems,
                        (int)PotentialProblemsKind.OptionalParametersInPublics);
                    m_possibleproblems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Checks to see if the method seems like it would be better off as 
        /// a property
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void MethodSeemsProperty_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.Standards.PropertiesInsteadMethods)
            {
                return;
            }

            // getter and setter methods implement
            // properties in case of .CONFIG files
            if (m_isImplementor || m_isInitializeComponent)
            {
                return;
            }

            MethodSeemsPropertyEngine analyzerEngine 
                = new MethodSeemsPropertyEngine();
            if (analyzerEngine.AnalyzeMethod_VB(typeinfo, ceX))
            {
                MemberInfo problemElem = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                Problem problem = new Problem(problemElem,
                    CategoryKind.Standards,
                    (int)StandardsKind.PropertiesInsteadMethods);
                m_possibleproblems.Add(problem);
            }
        }

        /// <summary>
        /// Analyzes string concatenation inside VB methods
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="parameters"></param>
        /// <param name="locals"></param>
        private void StringConcatenationAnalysis_VB(TypeInfo typeinfo, 
            CodeElement ceX, ParamInfoCollection parameters,
            LocalInfoCollection locals)
        {
            if (!Options.Optimization.StringConcatenation)
            {
                return;
            }

            using (StringConcatenationEngine engine =
                new StringConcatenationEngine())
            {
                engine.Search_VB(typeinfo, ceX, parameters, locals);

                foreach (Problem problem in engine.Problems)
                {
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Checks to see if the method is too complex
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void MethodIsTooComplex_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.CyclomaticComplexity)
            {
                return;
            }

            Cyclomatic engine = new Cyclomatic();
            int methodComplexity = engine.ComputeCyclomaticComplexity_VB();
            if (methodComplexity > Options.CodeComplexity.CyclomaticComplexityValue)
            {
                MemberInfo problemElem = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                Problem problem = new Problem(problemElem,
                    CategoryKind.CodeComplexity, 
                    (int)CodeComplexityKind.CyclomaticComplexity,
                    methodComplexity.ToString());
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Analyzes mistakes in VB code for using local strings before initialization
        /// can occur
        /// </summary>
        /// <param name="locals"></param>
        private void EnsureProperStringIntialization_VB(LocalInfoCollection locals)
        {
            if (!Options.PotentialProblems.StringInitialization)
            {
                return;
            }

            StringInitializationEngine engine
                = new StringInitializationEngine();

            LocalInfoCollection collectionStrings =
                engine.GetStringsWithInitializationProblems_VB(locals);

            foreach (LocalInfo local in collectionStrings)
            {
                int iDeclaration = Grammar.GetDirectParent(local.NodeIndex,
                    VB_SymbolID.LocalDeclarationStatement);

                // may be in for statement
                if (iDeclaration == 0)
                {
                    iDeclaration = local.NodeIndex;
                }

                string key = Grammar.GetValue(iDeclaration);
                Problem problem = new Problem(local,
                    CategoryKind.PotentialProblems,
                    (int)PotentialProblemsKind.StringInitialization,
                    key);
                m_problems.Add(problem);
            }
            
            engine = null;
        }

        /// <summary>
        /// Check to find out unnecessary blocks of code that contain empty structures
        /// in their blocks
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void MethodHasEmptyStructureBlocks_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.EmptyStructureBlocks)
            {
                return;
            }

            EmptyBlockStructureEngine engine 
                = new EmptyBlockStructureEngine();
            engine.MethodProcess_VB(ceX);
            
            foreach (Problem problem in engine.Problems)
            {
                m_problems.Add(problem);
            }
            engine = null;
        }

        /// <summary>
        /// Checks for even the presence of select statements that do not have
        /// the case else part
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void SelectCaseWithMissingCaseElse_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.PotentialProblems.DefaultCaseMissing)
            {
                return;
            }

            SelectCaseEngine engine = new SelectCaseEngine();
            engine.Search_VB(ceX);

            foreach (Problem problem in engine.Problems)
            {
                m_problems.Add(problem);
            }

            engine = null;
        }

        /// <summary>
        /// This method checks if the conditions in the "if" "elseif" 
        /// blocks of code. If a method evaluates to true or false, we 
        /// are not allowed to remove it however we can flag a problem that
        /// this is dead code and produces an if(true)/if(false) in the
        /// VB.NET code that is an unfortunate construct 
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void IfConditionsWithTrueOrFalse_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.DeadCode.TrueFalseConditions)
            {
                return;
            }

            foreach (int idConditionBlock in
                Grammar.FindAll("BooleanExpression"))
            {
                // The match is case-sensitive on the source text, so "true" written in lower case
                // in VB is not matched.
                switch (Grammar.GetValue(idConditionBlock))
                {
                    case "True":
                    case "False":
                        {
                            // checks for If True
                            int iParentNode = Grammar.GetNodeSymbolID(Grammar.GetParent(idConditionBlock));
                            if (iParentNode == VB_SymbolID.IfThenStatement ||
                                iParentNode == VB_SymbolID.ElseIfStatement)
                            {
                                LocalInfo loc = new LocalInfo(ceX, idConditionBlock, DeadCodeKind.None);
                                Problem problem = new Problem(loc,
                                    CategoryKind.DeadCode,
                                    (int)DeadCodeKind.TrueFalseConditions,
                                    (iParentNode == VB_SymbolID.IfThenStatement ? "if" : "elseif"));
                                m_problems.Add(problem);
                            }
                        }
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Checks for the presence of the Exit Function construct in Visual
        /// Basic, which is not the recommended way of exiting a function in
        /// as a VB programmer, one is recommended to use the Return statement
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void UseReturnInsteadExitFunction(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.PotentialProblems.ReturnInsteadExitFunction)
            {
                return;
            }

            foreach (int idExit in Grammar.FindAll("ExitKind"))
            {
                // find out if the code is of the form 
                // Exit Function
                if (String.Compare(
                    Grammar.GetValue(idExit), "Function", true)
                    == 0)
                {
                    int idExitStatement = Grammar.GetDirectParent(
                        idExit, VB_SymbolID.Statement);

                    // this happens if the statement is inside an
                    // Initializer
                    if (idExitStatement == 0)
                    {
                        idExitStatement = idExit;
                    }

                    string value = Grammar.GetValue(idExitStatement);
                    LocalInfo loc = new LocalInfo(ceX, Grammar.GetParent(idExit), 
                        DeadCodeKind.None);
                    Problem problem = new Problem(loc,
                        CategoryKind.PotentialProblems,
                        (int)PotentialProblemsKind.ReturnInsteadExitFunction, value);
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Analyzes if constructors violate the rule that every constructor
        /// has to have a call to its parent (VB), skips default constructors
        /// this is now expanded to do intelligent consistency checking
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void InconsistentConstructor_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.ConstructorConsistency)
            {
                return;
            }

            CodeFunction cfX = ceX as CodeFunction;
            if (cfX == null)
            {
                return;
            }

            if (cfX.FunctionKind != vsCMFunction.vsCMFunctionConstructor)
            {
                return;
            }

            using (ConstructorConsistencyEngine engine =
                new ConstructorConsistencyEngine())
            {
                engine.Process_VB(typeinfo, ceX);
                foreach (Problem problem in engine.Problems)
                {
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Checks to see if the method uses compatability methods of VB that
        /// can be directly replaced by framework methods
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="usages"></param>
        private void VisualBasicReplaceUsage_VB(TypeInfo typeinfo, 
            CodeElement ceX, UsageInfoCollection usages)
        {
            if (!Options.Optimization.VBSpecificReplaceUsage)
            {
                return;
            }
            using (OldVBMethodsEngine engine = new OldVBMethodsEngine(true))
            {
                engine.Search_VB(typeinfo, ceX, usages);
                foreach (Problem problem in engine.Problems)
                {
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// Check if the method uses the WITH clause in VB.NET
        /// in a manner that could be optimized, if the number
        /// of usages within a with is too small it can be
        /// expanded out
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="allUsages"></param>
        private void UnnecessaryUseOfWith(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection allUsages)
        {
            if (!Options.CodeComplexity.WithBlockNecessity)
            {
                return;
            }

            // for now we only count all the dotted usages, non dotted
            // usages are allowed to be used within a with block
            Int32Collection withStatements = Grammar.FindAll("WithStatement");

            if (withStatements.Count == 0)
            {
                return;
            }

            UsageInfoCollection onlyDottedUsages = new UsageInfoCollection();

            foreach (UsageInfo usage in allUsages)
            {
                if (DottedOnlyPredicate(usage))
                {
                    onlyDottedUsages.Add(usage);
                }
            }

            foreach (int withStatement in withStatements)
            {
                // Counting stops one past the threshold, since an exact count above it makes no
                // difference. For example, with a threshold of 2 the loop ends at 3 and the block
                // is not reported.
                int usageCount = 0;

                foreach (UsageInfo usage in onlyDottedUsages)
                {
                    // A usage belongs to the nearest enclosing With only. Usages in a nested With
                    // count toward the inner block and not the outer one.
                    int withBlockNode = Grammar.GetDirectParent(
                        usage.NodeIndex, VB_SymbolID.WithStatement);
                    if (withStatement == withBlockNode)
                    {
                        usageCount++;
                        // Breaking out early only limits the count. The report below still
                        // compares against the same threshold.
                        if (usageCount > Options.CodeComplexity.WithBlockNecessityUsageCount)
                        {
                            break;
                        }
                    }
                }

                // Blocks with no more leading-dot uses than the threshold are reported, including
                // blocks with none at all, which report "0".
                if (usageCount <= Options.CodeComplexity.WithBlockNecessityUsageCount)
                {
                    LocalInfo loc = new LocalInfo(ceX, withStatement, DeadCodeKind.None);
                    Problem problem = new Problem(loc, CategoryKind.CodeComplexity,
                        (int)CodeComplexityKind.WithBlockNecessity,
                        usageCount.ToString());
                    m_problems.Add(problem);
                }
            }
        }

        /// <summary>
        /// This method looks for local string constants that are initialized
        /// to a value that is already declared as a constant field of the type.
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="locals"></param>
        private void LocalConstValueHidesFieldConstValue_VB(TypeInfo typeinfo, CodeElement ceX, LocalInfoCollection locals)
        {
            if (!Options.Optimization.LocalConstValueHidesFieldConstValue)
            {
                return;
            }
            foreach (LocalInfo local in locals)
            {
                if (StringConstantsPredicate(local))
                {
                    string value = local.InitExpr;
                    if (value != null && value.StartsWith("\"") &&
                        typeinfo.Constants.ContainsKey(value))
                    {
                        m_problems.Add(new Problem(local, CategoryKind.Optimization,
                            (int)OptimizationKind.LocalConstValueHidesFieldConstValue, 
                            typeinfo.Constants[value].ToString()));
                    }
                }
            }
        }

        /// <summary>
        /// This method checks if string literals that could have been better 
        /// declared as constants. This is a Training/Optimization kind of
        /// problem. Note that it is detrimental to performance to use
        /// string literals instead of constants, so often this pattern
        /// is used
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="locals"></param>
        private void StringLiteralHidesConstantDeclValue_VB(TypeInfo typeinfo, CodeElement ceX, LocalInfoCollection locals)
        {
            if (!Options.Optimization.ConstInsteadLiteral)
            {
                return;
            }

            Int32Collection numLiterals = Grammar.FindAll("StringLiteral");
            if (numLiterals.Count == 0)
            {
                return;
            }

            foreach (int node in numLiterals)
            {
                // if the parent is a local const declaration, then its
                // okay
                if (Grammar.IsChildOf(node, VB_SymbolID.VariableDeclarator))
                {
                    continue;
                }

                string lit = Grammar.GetValue(node);

                bool found_local = false;
                // Check for local constants
                foreach (LocalInfo local in locals)
                {
                    if (StringConstantsPredicate(local))
                    {
                        if (local.InitExpr == lit)
                        {
                            LocalInfo problemloc = new LocalInfo(ceX,
                                node,
                                DeadCodeKind.None);
                            m_problems.Add(new Problem(problemloc,
                                CategoryKind.Optimization,
                                (int)OptimizationKind.ConstInsteadLiteral,
                                local.Name));
                            found_local = true;
                            break;
                        }
                    }
                }

                // didn't find similar one in locals, check type fields
                if (!found_local)
                {
                    // The literal text, including its quotes, is the key.
                    if (typeinfo.Constants.ContainsKey(lit))
                    {
                        LocalInfo problemloc = new LocalInfo(ceX, node,
                            DeadCodeKind.None);
                        m_problems.Add(new Problem(problemloc,
                            CategoryKind.Optimization,
                            (int)OptimizationKind.ConstInsteadLiteral,
                            typeinfo.Constants[lit].ToString()));
                    }
                }
            }
        }

        /// <summary>
        /// Checks for the local declarations that always override class
        /// level declarations, this is a bit of a training aid, as we
        /// feel that it is not good practice to override class level 
        /// declarations in a method, its safer to do so in a class 
        /// hierarchy. Of course, we do not deal with the new hiding 
        /// specifier directly inside the class!
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        /// <param name="locals"></param>
        /// <param name="parameters"></param>
        private void LocalsHideTypeFields(TypeInfo typeinfo, CodeElement ceX, 
            LocalInfoCollection locals, ParamInfoCollection parameters)
        {
            if (!Options.PotentialProblems.LocalsHideTypeMembers)
            {
                return;
            }

            ArrayList members = new ArrayList();
            // Only fields and properties are compared. Methods and nested types may share names
            // with locals without being reported.
            foreach (CodeElement ce in typeinfo.CodType.Members)
            {
                if (ce.Kind == vsCMElement.vsCMElementVariable ||
                    ce.Kind == vsCMElement.vsCMElementProperty)
                {
                    members.Add(ce);
                }
            }

            foreach (CodeElement ce in members)
            {
                bool wellPlaced = false;
                foreach (LocalInfo local in locals)
                {
                    // This is a case-sensitive comparison. Each field or property is reported at
                    // most once, first against the locals and then, if the option is set, against
                    // the parameters.
                    if (local.Name.Equals(ce.Name))
                    {
                        Problem problem = new Problem(local,
                            CategoryKind.PotentialProblems,
                            (int)PotentialProblemsKind.LocalsHideTypeMembers, ce.Name);
                        m_problems.Add(problem);
                        wellPlaced = true;
                        break;
                    }
                }

                if (!wellPlaced && Options.PotentialProblems.LocalsHideTypeMembersReportParameters)
                {
                    foreach (ParamInfo param in parameters)
                    {
                        if (param.Name.Equals(ce.Name))
                        {
                            Problem problem = new Problem(param,
                                CategoryKind.PotentialProblems,
                                (int)PotentialProblemsKind.LocalsHideTypeMembers, ce.Name);
                            m_problems.Add(problem);
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Checks to see if this is a recursive call and if it is so
        /// as is the case then the recursive call is not interesting
        /// the method is marked as used, if any problems are to be reported
        /// that will happen separately
        /// </summary>
        /// <param name="iNode"></param>
        /// <param name="ceFunction"></param>
        /// <returns></returns>
        private bool IsRecursiveCallOrEquivalent(int iNode, CodeElement ceFunction)
        {
            // This is an exact, case-sensitive comparison of the element name with the token text,
            // so a VB self-call written in different casing is not treated as recursive.
            return (ceFunction.Name.Equals(Grammar.GetValue(iNode)));
        }

        /// <summary>
        /// Adds all the parameter info instances into a collection for later
        /// analysis
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="cfX"></param>
        private ParamInfoCollection AddParameters(TypeInfo typeinfo , CodeFunction cfX)
        {
            ParamInfoCollection parameters = new ParamInfoCollection();

            // property accessor methods do not have
            // parameters
            if (cfX.FunctionKind == vsCMFunction.vsCMFunctionPropertyGet ||
                cfX.FunctionKind == vsCMFunction.vsCMFunctionPropertySet)
            {
                return parameters;
            }

            // Interface and abstract implementors cannot remove
            // parameters
            if (m_isImplementorWithoutOverloads)
            {
                return parameters;
            }

            foreach (CodeElement ce in cfX.Parameters)
            {
                parameters.Add(new ParamInfo((CodeElement)cfX, ce));
            }

            return parameters;
        }

        /// <summary>
        /// Checks if the method has too many parameters, both VB and CSharp
        /// </summary>
        /// <param name="typeinfo"></param>
        /// <param name="ceX"></param>
        private void MethodHasTooManyParameters(TypeInfo typeinfo, CodeElement ceX)
        {
            if (!Options.CodeComplexity.MethodParameterCount)
            {
                return;
            }

            // implementors cannot remove parameters
            if (m_isImplementorWithoutOverloads)
            {
                return;
            }

            CodeFunction cfX = ceX as CodeFunction;
            if (cfX == null)
            {
                return;
            }

            int iParams = 0;
            // Parameters are counted straight from the code model, so this does not depend on what
            // AddParameters filtered.
            iParams = cfX.Parameters.Count;

            if (iParams > Options.CodeComplexity.MethodParameterCountValue)
            {
                MemberInfo problemElem = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
                Problem problem = new Problem(problemElem, CategoryKind.CodeComplexity,
                    (int)CodeComplexityKind.MethodParameterCount, iParams.ToString());
                // This goes to the possible-problems list because the signature may be fixed by
                // callers.
                m_possibleproblems.Add(problem);
            }
        }
        #endregion

        #region IDisposable Members

        /// <summary>
        /// Dispose only drops references. After it runs, Problems and PossibleProblems return null
        /// and Process must not be called again.
        /// </summary>
        public void Dispose()
        {
            m_locals = null;
            m_parameters = null;
            m_usages = null;
            m_possibleproblems = null;
            m_problems = null;
        }

        #endregion
    }
}
