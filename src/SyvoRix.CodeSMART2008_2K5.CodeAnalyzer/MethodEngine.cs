/*
 * Runs a fixed sequence of code checks over one C# or VB method and collects the findings in two
 * lists: definite problems and possible problems. The caller reads these lists through the two
 * properties. Each entry point first parses the method into the shared Grammar tree. It then
 * builds the method's locals, identifier usages and parameters, and hands those lists to the
 * individual checks. Every check first reads its switch in Options and returns at once when the
 * switch is off; many checks run a separate engine and copy that engine's Problems into these
 * lists, while the others walk Grammar nodes directly.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using EnvDTE;
using EnvDTE80;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
	//
	// This class runs the supported analyze engines over a method. It builds the lists of locals,
	// parameters and usages referenced by the method, then runs the enabled checks, producing a
	// group of problems/possible problems that we return to the caller code.
	//
	internal class MethodEngine : IDisposable
	{
		//
		public MethodEngine()
		{
			// Every list starts empty, so both properties return a non-null list even before
			// Process_CSharp or Process_VB runs. The flags start false, and they keep whatever
			// value they hold when the type returns no member information for a method.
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

    #region Properties

    /// <summary>
    /// Holds the definite findings, appended by the checks in the order the entry point calls them.
    /// The same list object is returned, so the caller sees later additions, and it gets null after
    /// Dispose.
    /// </summary>
    public List<Problem> Problems
    {
      get { return m_problems; }
    }

    /// <summary>
    /// Holds the less certain findings. Only these checks add here: unused parameters, optional
    /// parameters in public members, short parameter names, methods that look like properties,
    /// bodies with nothing but declarations, and long parameter lists.
    /// </summary>
    public List<Problem> PossibleProblems
    {
      get { return m_possibleproblems; }
    }
    #endregion

    #region Predicates
    /// <summary>
    /// Selects local constants whose declaration is flagged as a string. This feeds the
    /// promoted-constant collection and both constant-hiding checks.
    /// </summary>
    private bool StringConstantsPredicate(LocalInfo local)
    {
      return (local.Kind == DeadCodeKind.LocalConst && local.IsStringDecl == true);
    }
    /// <summary>
    /// Shared by parameters and locals through IElement. Picks the elements whose IsUsed flag is
    /// still false at the moment the filter runs.
    /// </summary>
    private bool NotUsedPredicate(IElement element)
    {
      return (element.IsUsed == false);
    }
    /// <summary>
    /// Selects optional parameters that can be reached from outside: the member must be public, and
    /// so must every enclosing type. For a property accessor, the access of the owning CodeProperty
    /// is checked, not the accessor's own. Example: a public method with an optional parameter, in
    /// a public class nested inside an internal class, reaches the internal class in the loop and
    /// returns false.
    /// </summary>
    private bool OptionalParamsPredicate(ParamInfo param)
    {
      if (param.IsOptional == false)
      {
        return false;
      }

      CodeFunction cf = param.CodElement as CodeFunction;

      CodeProperty cp = cf.Parent as CodeProperty;

      CodeType ct;

      if (cp != null)
      {
        if (cp.Access != vsCMAccess.vsCMAccessPublic)
        {
          return false;
        }

        ct = (cp.Parent as CodeType);
      }
      else
      {
        if (cf.Access != vsCMAccess.vsCMAccessPublic)
        {
          return false;
        }

        ct = cf.Parent as CodeType;
      }

      // Walks outward through nested types. The loop returns true only when the current type's
      // parent is no longer a CodeType, that is, every type passed on the way was public.
      while (true)
      {
        if (ct.Access != vsCMAccess.vsCMAccessPublic)
        {
          return false;
        }

        CodeType parent = (ct.Parent as CodeType);

        if (parent == null)
        {
          return true;
        }

        ct = parent;
      }
    }
    /// <summary>
    /// Dotted usages are those whose qualified string is exactly "*". UnnecessaryUseOfWith counts
    /// them per With block.
    /// </summary>
    private bool DottedOnlyPredicate(UsageInfo usage)
    {
      return (usage.QualifiedString == "*" ? true : false);
    }
    #endregion

    #region AnalyzerCore

    //
    // This is the entry point function for .cs methods.
    //
    public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX)
    {
      // The explicit cast makes a CodeFunction a precondition: any other element kind throws
      // InvalidCastException before any analysis starts.
      CodeFunction cFunction = (CodeFunction)ceX;

      // Parsing must come first, because every later Grammar.FindAll, GetChild and GetValue call
      // reads the tree built here, so each check sees this method's nodes.
      Grammar.Parse(ceX);

      // The implementor flags are overwritten only when member information exists.
      // m_isImplementorWithoutOverloads is true for an implementor of any kind except Overload. It
      // later empties the parameter list and skips the parameter-count check.
      m_memberInfo = typeinfo.GetMemberInfo(ceX);

      if (m_memberInfo != null)
      {
        m_isImplementor = m_memberInfo.IsImplementor;

        m_isImplementorWithoutOverloads = m_isImplementor && (m_memberInfo.ImplementorKind != ImplementorKind.Overload);
      }

      // These two flags keep generated InitializeComponent and XAML Connect methods out of the
      // property-like, name-conflict and statement-count checks.
      m_isInitializeComponent = Utils.IsInitializeComponentMethod(ceX);

      m_isXamlConnect = Utils.IsXamlConnectMethod(ceX);

      // Locals must be collected before usages, because AddUsages_CSharp skips identifier nodes
      // that are the declarations themselves. Parameters come after the flags are set, because
      // AddParameters returns an empty list for implementors without overloads.
      m_locals = AddLocalDeclarations_CSharp(cFunction);

      m_usages = AddUsages_CSharp(ceX, m_locals);

      m_parameters = AddParameters(typeinfo, cFunction);

      // The dead-code pass takes all three lists. Each call after it checks one rule and, within
      // this class, only appends to m_problems or m_possibleproblems. The exception is
      // PrepareLocalConstantsCollection, which writes into typeinfo.LocalConsts.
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

      // Grammar symbol names differ by language, so the shared checks receive the statement symbol
      // as an argument. C# passes lower-case "throw_statement" and "statement"; the VB path passes
      // "ThrowStatement" and "Statement".
      ReportThrowExceptionStatements(typeinfo, ceX, "throw_statement");

      IndependentConditionInsideFor_CSharp(typeinfo, ceX, m_usages);

      ReportGCCollectCalls(typeinfo, ceX, "statement");

      AvoidObjectConstructionInLoops_CSharp(typeinfo, ceX, m_usages);

      // Adds this method's string constants to the type-level collection. It runs once per
      // processed method, so the collection grows across all methods of the type.
      PrepareLocalConstantsCollection(typeinfo);

      CheckForOldVBMethods_CSharp(typeinfo, ceX, m_usages);

      NestedLoopBlocks_CSharp(typeinfo, ceX);
    }
    //
    // And this one is the entry point function for .vb methods.
    //
    public void Process_VB(TypeInfo typeinfo, CodeElement ceX)
    {
      // Same precondition, parse and setup as the C# entry point. The VB sequence adds checks for
      // optional parameters, Exit Function, With blocks, type characters and ReDim inside loops,
      // and it has no assignment-in-condition check.
      CodeFunction cFunction = (CodeFunction)ceX;

      Grammar.Parse(ceX);

      m_memberInfo = typeinfo.GetMemberInfo(ceX);

      if (m_memberInfo != null)
      {
        m_isImplementor = m_memberInfo.IsImplementor;

        m_isImplementorWithoutOverloads = m_isImplementor && (m_memberInfo.ImplementorKind != ImplementorKind.Overload);
      }

      m_isInitializeComponent = Utils.IsInitializeComponentMethod(ceX);

      m_isXamlConnect = Utils.IsXamlConnectMethod(ceX);

      m_locals = AddLocalDeclarations_VB(cFunction);

      m_usages = AddUsages_VB(ceX, m_locals);

      m_parameters = AddParameters(typeinfo, cFunction);

      // Unlike the C# path, DeadCode_VB also reports unused locals. It gates parameter findings on
      // m_isImplementorWithoutOverloads instead of m_isImplementor.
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

    /// <summary>
    /// Follows the wrapper pattern used by many checks: return when the option is off, run a
    /// dedicated engine on the already parsed method, then copy its Problems into m_problems. The
    /// using block disposes the engine only after the findings have been copied.
    /// </summary>
    private void NestedLoopBlocks_VB(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.NestedBlocks == false)
      {
        return;
      }

      using (NestedLoopBlocksEngine loops = new NestedLoopBlocksEngine())
      {
        loops.Process_VB(typeinfo, ceX);

        foreach (Problem problem in loops.Problems)
        {
          m_problems.Add(problem);
        }
      }
    }
    private void NestedLoopBlocks_CSharp(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.NestedBlocks == false)
      {
        return;
      }

      using (NestedLoopBlocksEngine loops = new NestedLoopBlocksEngine())
      {
        loops.Process_CSharp(typeinfo, ceX);

        foreach (Problem problem in loops.Problems)
        {
          m_problems.Add(problem);
        }
      }
    }
    /// <summary>
    /// The parameter named m_usages hides the field of the same name inside this method. The list
    /// passed in is the one built by AddUsages_VB.
    /// </summary>
    private void ReDimStatementsWithinLoops_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> m_usages)
    {
      if (Options.Optimization.ReDimInLoop == false)
      {
        return;
      }

      using (ReDimStatementInLoopEngine reDim = new ReDimStatementInLoopEngine())
      {
        reDim.Process(typeinfo, ceX, m_usages);

        foreach (Problem problem in reDim.Problems)
        {
          m_problems.Add(problem);
        }
      }
    }
    private void CheckForOldVBMethods_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
    {
      if (Options.PotentialProblems.VBSpecificFunctions == false)
      {
        return;
      }

      // The constructor argument is false here and true in the VisualBasicReplaceUsage methods,
      // which run the same engine under a different option and report under the Optimization
      // category of that engine's problems.
      using (OldVBMethodsEngine oldVB = new OldVBMethodsEngine(false))
      {
        oldVB.Search_VB(typeinfo, ceX, usages);

        foreach (Problem problem in oldVB.Problems)
        {
          m_problems.Add(problem);
        }
      }
    }
    private void CheckForOldVBMethods_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
    {
      if (Options.PotentialProblems.VBSpecificFunctions == false)
      {
        return;
      }

      using (OldVBMethodsEngine oldVB = new OldVBMethodsEngine(false))
      {
        oldVB.Search_CSharp(typeinfo, ceX, usages);

        foreach (Problem problem in oldVB.Problems)
        {
          m_problems.Add(problem);
        }
      }
    }

    /// <summary>
    /// Only string local constants are promoted. LocalConsts is never cleared here, so entries from
    /// earlier methods of the same type stay in it.
    /// </summary>
    private void PrepareLocalConstantsCollection(TypeInfo typeinfo)
    {
      if (Options.Optimization.LocalConstantsPromoting == false)
      {
        return;
      }

      typeinfo.LocalConsts.AddRange(m_locals.FindAll(new System.Predicate<LocalInfo>(StringConstantsPredicate)));
    }
    private void AvoidObjectConstructionInLoops_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
    {
      if (Options.Optimization.ObjectConstructionInLoop == false)
      {
        return;
      }

      // This engine is not disposed; the reference is simply dropped after its problems are
      // appended with AddRange.
      ObjectConstructionInLoopEngine objectConstruction = new ObjectConstructionInLoopEngine();

      objectConstruction.Process_VB(typeinfo, ceX, usages);

      m_problems.AddRange(objectConstruction.Problems);

      objectConstruction = null;
    }
    private void AvoidObjectConstructionInLoops_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
    {
      if (Options.Optimization.ObjectConstructionInLoop == false)
      {
        return;
      }

      ObjectConstructionInLoopEngine objectConstruction = new ObjectConstructionInLoopEngine();

      objectConstruction.Process_CSharp(typeinfo, ceX, usages);

      m_problems.AddRange(objectConstruction.Problems);

      objectConstruction = null;
    }

    /// <summary>
    /// Lower-cases each statement's text, so "GC.Collect()", "gc.collect()" and
    /// "System.GC.Collect()" all match by prefix. A call written with another leading qualifier,
    /// such as global::System.GC.Collect(), starts with neither prefix and is not reported.
    /// </summary>
    private void ReportGCCollectCalls(TypeInfo typeinfo, CodeElement ceX, string symbol)
    {
      if (Options.Optimization.GCCollectCalls == false)
      {
        return;
      }

      List<int> statements = Grammar.FindAll(symbol);

      foreach (int iNode in statements)
      {
        string text = Grammar.GetValue(iNode).ToLower();

        if (text.StartsWith("gc.collect") == true || text.StartsWith("system.gc.collect") == true)
        {
          // The problem spans one line starting at the statement's column. For example, a
          // statement at column 9 starting with "system.gc.collect" gets EndCol 9 + 17 = 26, while
          // "gc.collect" gets 9 + 10 = 19. Text beginning with "system." cannot start with
          // "gc.collect", so the two branches never overlap.
          LocalInfo info = new LocalInfo(ceX, iNode);

          info.EndLine = info.Line;

          if (text.StartsWith("gc.collect") == true)
          {
            info.EndCol = info.Col + "gc.collect".Length;
          }
          else
          {
            info.EndCol = info.Col + "system.gc.collect".Length;
          }

          Problem problem = new Problem(info, CategoryKind.Optimization, (int)OptimizationKind.GCCollectCalls);

          m_problems.Add(problem);
        }
      }

    }
    /// <summary>
    /// Reports every throw statement found, whatever it throws. Only the five characters of the
    /// keyword are highlighted, starting at the statement's column.
    /// </summary>
    private void ReportThrowExceptionStatements(TypeInfo typeinfo, CodeElement ceX, string statementName)
    {
      if (Options.Optimization.ThrowException == false)
      {
        return;
      }

      List<int> statements = Grammar.FindAll(statementName);

      foreach (int iNode in statements)
      {
        LocalInfo info = new LocalInfo(ceX, iNode);

        info.EndLine = info.Line;
        info.EndCol = info.Col + "throw".Length;

        Problem problem = new Problem(info, CategoryKind.Optimization, (int)OptimizationKind.ThrowException);

        m_problems.Add(problem);
      }
    }

    private void IndependentConditionInsideFor_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
    {
      if (Options.Optimization.IndependentConditionInLoop == false)
      {
        return;
      }

      IndependentTestInLoopEngine iTest = new IndependentTestInLoopEngine();

      iTest.Process_VB(typeinfo, ceX, usages);

      m_problems.AddRange(iTest.Problems);

      iTest = null;
    }
    private void IndependentConditionInsideFor_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
    {
      if (Options.Optimization.IndependentConditionInLoop == false)
      {
        return;
      }

      IndependentTestInLoopEngine iTest = new IndependentTestInLoopEngine();

      iTest.Process_CSharp(typeinfo, ceX, usages);

      m_problems.AddRange(iTest.Problems);

      iTest = null;
    }

    /// <summary>
    /// Strips a leading "get_" or "set_", or else "get" or "set", from the lower-cased method name.
    /// It then looks for a property of the type whose lower-cased name equals the rest. Example:
    /// "GetTotal" becomes "total" and matches a property "Total"; "set_Total" also becomes "total".
    /// At most one problem is added, because the loop breaks on the first match.
    /// </summary>
    private void MethodAndPropertyNamesConflict(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.PotentialProblems.MethodPropertyConflict == false)
      {
        return;
      }

      if (m_isInitializeComponent == true || m_isXamlConnect == true)
      {
        return;
      }

      if (ceX.Kind != vsCMElement.vsCMElementFunction)
      {
        return;
      }
      
      MemberInfo info;

      Problem problem;

      string name = ceX.Name.ToLower();

      string mname = string.Empty;

      // Adapt the specifics.

      if (name.StartsWith("get") == true)
      {
        if (name.StartsWith("get_") == true)
        {
          mname = name.Substring(4);
        }
        else
        {
          mname = name.Substring(3);
        }
      }
      else if (name.StartsWith("set") == true)
      {
        if (name.StartsWith("set_") == true)
        {
          mname = name.Substring(4);
        }
        else
        {
          mname = name.Substring(3);
        }
      }

      // The problem is placed on the method. Its extra text is the property's name as declared,
      // not the lower-cased form used for matching.
      foreach (CodeElement member in typeinfo.CodType.Members)
      {
        if (member.Kind == vsCMElement.vsCMElementProperty && member.Name.ToLower().Equals(mname) == true)
        {
          info = new MemberInfo(typeinfo.CodType as CodeElement, ceX);

          problem = new Problem(info, CategoryKind.PotentialProblems, (int)PotentialProblemsKind.MethodPropertyConflict, member.Name);

          m_problems.Add(problem);

          break;
        }
      }
    }
    /// <summary>
    /// A VB type character is a suffix such as "$" or "%" written right after a declared name. It
    /// is detected as the next sibling of the local's token node, and the message text is the value
    /// of that token's parent node.
    /// </summary>
    private void SearchForVBTypeCharacterDeclarations(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals)
    {
      if (Options.Standards.VBTypeCharactersUsage == false)
      {
        return;
      }

      int iSibling, iID;

      Problem problem;
      
      foreach (LocalInfo lInfo in locals)
      {
        iSibling = Grammar.GetNextSibling(lInfo.NodeIndex);

        iID = Grammar.GetNodeSymbolID(iSibling);

        if (iID == VB_SymbolID.TypeCharacter)
        {
          problem = new Problem(lInfo, CategoryKind.Standards, (int)StandardsKind.VBTypeCharactersUsage, Grammar.GetValue(Grammar.GetParent(lInfo.NodeIndex)));

          m_problems.Add(problem);
        }
      }
    }
    /// <summary>
    /// Flags locals of kind LocalVar whose names are shorter than DeclarationSizeValue, unless
    /// IsDeclarationOkay_VB excuses them. Example with a limit of 3: a local "ix" of length 2 is
    /// flagged, while "idx" is not.
    /// </summary>
    private void AvoidSmallDeclarationNames_VB(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals, List<ParamInfo> parameters)
    {
      if (Options.Standards.DeclarationSize == false)
      {
        return;
      }

      ArrayList forInitializerDeclarations = new ArrayList();
      
      List<int> foundNodes = Grammar.FindAll("ForStatement");

      string value;

      foreach (int iParent in foundNodes)
      {
        // Records the text of the first child of each For statement whose child at position 2 is
        // not a TypeSpec, the form without an As clause. Locals with exactly that name are excused
        // later.
        if (Grammar.GetNodeSymbolID(Grammar.GetChild(iParent, 2)) != VB_SymbolID.TypeSpec)
        {
          value = Grammar.GetValue(Grammar.GetChild(iParent));

          forInitializerDeclarations.Add(value);
        }
      }

      Problem problem;

      foreach (LocalInfo lInfo in locals)
      {
        if (lInfo.Kind == DeadCodeKind.LocalVar)
        {
          if (lInfo.Name.Length < Options.Standards.DeclarationSizeValue)
          {
            if (IsDeclarationOkay_VB(lInfo, forInitializerDeclarations) == false)
            {
              problem = new Problem(lInfo, CategoryKind.Standards, (int)StandardsKind.DeclarationSize);

              m_problems.Add(problem);
            }
          }
        }
      }

      // Parameters get no loop excuse; every short parameter name goes to the possible-problem
      // list.
      foreach (ParamInfo pInfo in parameters)
      {
        if (pInfo.Name.Length < Options.Standards.DeclarationSizeValue)
        {
          problem = new Problem(pInfo, CategoryKind.Standards, (int)StandardsKind.DeclarationSize);

          m_possibleproblems.Add(problem);
        }
      }
    }
    /// <summary>
    /// With DeclarationSizeReportForInitializer on, nothing is excused. Otherwise a local is
    /// excused in two cases: its For statement has a TypeSpec child at position 2 (the "For i As
    /// Integer" form), or its name equals text recorded from a For statement without a type. The
    /// name test is an exact, case-sensitive comparison through ArrayList.Contains.
    /// </summary>
    private bool IsDeclarationOkay_VB(LocalInfo local, ArrayList forinitializers)
    {

      if (Options.Standards.DeclarationSizeReportForInitializer == true)
      {
        return false;
      }

      // The first GetGrandParent reaches VariableName and the second reaches the parent of
      // VariableIdentifier. That is the same node AddLocalDeclarations_VB inspects for For and For
      // Each loops.
      int datingrand = Grammar.GetGrandParent(local.NodeIndex);

      datingrand = Grammar.GetGrandParent(datingrand);

      if (Grammar.GetNodeSymbolID(datingrand) == VB_SymbolID.ForStatement)
      {
        int iTypeSpec = Grammar.GetChild(datingrand, 2);

        if (Grammar.GetNodeSymbolID(iTypeSpec) == VB_SymbolID.TypeSpec)
        {
          return true;
        }        
      }

      if (forinitializers.Contains(local.Name) == true)
      {
        return true;
      }

      return false;
    }

    /// <summary>
    /// Same two-step rule as the VB version, but the recorded names come from a different path. For
    /// each for statement it descends through three first children. If that node is a
    /// variable-declarators list, the text of its first child is recorded.
    /// </summary>
    private void AvoidSmallDeclarationNames_CSharp(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals, List<ParamInfo> parameters)
    {
      if (Options.Standards.DeclarationSize == false)
      {
        return;
      }

      ArrayList forInitializerDeclarations = new ArrayList();

      List<int> foundNodes = Grammar.FindAll("for_statement");

      int datingrand;

      string value;

      foreach (int iParent in foundNodes)
      {
        datingrand = Grammar.GetChild(iParent);

        datingrand = Grammar.GetChild(datingrand);

        datingrand = Grammar.GetChild(datingrand);

        if (Grammar.GetNodeSymbolID(datingrand) == CSharp_SymbolID.VariableDeclarators)
        {
          value = Grammar.GetValue(Grammar.GetChild(datingrand));

          forInitializerDeclarations.Add(value);
        }
      }

      Problem problem;

      foreach (LocalInfo lInfo in locals)
      {
        if (lInfo.Kind == DeadCodeKind.LocalVar)
        {
          if (lInfo.Name.Length < Options.Standards.DeclarationSizeValue)
          {
            if (IsDeclarationOkay_CSharp(lInfo, forInitializerDeclarations) == false)
            {
              problem = new Problem(lInfo, CategoryKind.Standards, (int)StandardsKind.DeclarationSize);

              m_problems.Add(problem);
            }
          }
        }
      }

      foreach (ParamInfo pInfo in parameters)
      {
        if (pInfo.Name.Length < Options.Standards.DeclarationSizeValue)
        {
          problem = new Problem(pInfo, CategoryKind.Standards, (int)StandardsKind.DeclarationSize);

          m_possibleproblems.Add(problem);
        }
      }
    }
    /// <summary>
    /// A local is excused in two cases: it lies under a for initializer whose first grandchild is a
    /// Type, meaning the loop declares its own variable, or its name matches a recorded for-loop
    /// name. GetDirectParent returns 0 when no such ancestor exists, which skips the first test.
    /// </summary>
    private bool IsDeclarationOkay_CSharp(LocalInfo local, ArrayList forinitializers)
    {
      if (Options.Standards.DeclarationSizeReportForInitializer == true)
      {
        return false;
      }

      int datingrand = Grammar.GetDirectParent(local.NodeIndex, CSharp_SymbolID.ForInitializer);

      if (datingrand != 0)
      {
        int iDim = Grammar.GetChild(datingrand);

        iDim = Grammar.GetChild(iDim);

        if (Grammar.GetNodeSymbolID(iDim) == CSharp_SymbolID.Type)
        {
          return true;
        }

      }

      if (forinitializers.Contains(local.Name) == true)
      {
        return true;
      }

      return false;
    }

    /// <summary>
    /// Calls the helper once per VB conditional block symbol. A single Cyclomatic instance serves
    /// all the calls.
    /// </summary>
    private void CheckBlockConditionComplexity_VB(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.BlockConditionComplexity == false)
      {
        return;
      }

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
    /// For each block, the score is the condition count from CountSymbolConditions_VB plus one, and
    /// only scores strictly above BlockConditionComplexityValue are reported. Example with a limit
    /// of 3: a condition counted at 3 scores 4 and is reported as "4:if".
    /// </summary>
    private void CheckBlockConditionComplexityHelper_VB(CodeElement ceX, Cyclomatic complexity, string symbol)
    {
      int iRet;

      int iChild;

      string sBlockName = "";

      foreach (int iNode in Grammar.FindAll(symbol))
      {
        // Both values are reset for each node. A symbol with no case below, such as ElseStatement,
        // keeps 0 and an empty block name, so it is reported only if the configured limit is
        // negative.
        iRet = 0;

        sBlockName = "";

        switch(symbol)
        {
          case "IfThenStatement": 
            iChild = Grammar.GetChild(iNode);
            iRet = complexity.CountSymbolConditions_VB(iChild) + 1;
            sBlockName = "if";
            break;
          case "ElseIfStatement": 
            iChild = Grammar.GetChild(iNode);
            iRet = complexity.CountSymbolConditions_VB(iChild) + 1;
            sBlockName = "elseif";
            break;
          case "LineIfThenStatement":
            iChild = Grammar.GetChild(iNode);
            iRet = complexity.CountSymbolConditions_VB(iChild) + 1;
            sBlockName = "if";
            break;
          case "DoUntilLoopStatement":
            iChild = Grammar.GetChild(iNode);
            iRet = complexity.CountSymbolConditions_VB(iChild) + 1;
            sBlockName = "do";
            break;
          case "DoWhileLoopStatement":
            iChild = Grammar.GetChild(iNode);
            iRet = complexity.CountSymbolConditions_VB(iChild) + 1;
            sBlockName = "do";
            break;
          case "WhileStatement":
            iChild = Grammar.GetChild(iNode);
            iRet = complexity.CountSymbolConditions_VB(iChild) + 1;
            sBlockName = "while";
            break;
          case "DoLoopWhileUntilStatement":
            // In a Do ... Loop While/Until block the condition comes after the body. So the helper
            // takes the child whose index equals the child count, then that node's first child,
            // instead of the node's first child.
            iChild = Grammar.GetChild(iNode, Grammar.GetNumChildren(iNode));
            iChild = Grammar.GetChild(iChild);
            iRet = complexity.CountSymbolConditions_VB(iChild) + 1;
            sBlockName = "do";
            break;
        }

        if (iRet > Options.CodeComplexity.BlockConditionComplexityValue)
        {
          CheckBlockConditionComplexityHelper_AddProblem(ceX, iNode, sBlockName, iRet, symbol);         
        }
      }
    }

    private void CheckBlockConditionComplexity_CSharp(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.BlockConditionComplexity == false)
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
    /// The highlighted range is as wide as the block name on the starting line, for example 7
    /// columns for "else if". The extra text joins the score and the name, as in "5:while".
    /// </summary>
    private void CheckBlockConditionComplexityHelper_AddProblem(CodeElement ceX, int iNode, string sBlockName, int iRet, string symbol)
    {
      LocalInfo lInfo = new LocalInfo( ceX, iNode, DeadCodeKind.None);

      lInfo.EndLine = lInfo.Line;

      lInfo.EndCol = lInfo.Col + sBlockName.Length;

      Problem problem = new Problem(lInfo, CategoryKind.CodeComplexity, (int)CodeComplexityKind.BlockConditionComplexity, iRet.ToString() + ":" + sBlockName);
      
      m_problems.Add(problem);
    }
    /// <summary>
    /// Same scheme as the VB helper. For do statements the condition node is the child whose index
    /// equals the child count, without descending further.
    /// </summary>
    private void CheckBlockConditionComplexityHelper_CSharp(CodeElement ceX, Cyclomatic complexity, string symbol)
    {
      int iRet;

      int iChild;

      string sBlockName = "";

      foreach (int iNode in Grammar.FindAll(symbol))
      {
        iRet = 0;

        sBlockName = "";

        switch(symbol)
        {
          case "if_statement": 
            iChild = Grammar.GetChild(iNode);
            iRet = complexity.CountSymbolConditions_CSharp(iChild) + 1;
            sBlockName = "if";
            break;
          case "else_if_statement":
            iChild = Grammar.GetChild(iNode);
            iRet = complexity.CountSymbolConditions_CSharp(iChild) + 1;
            sBlockName = "else if";
            break;
          case "while_statement":
            iChild = Grammar.GetChild(iNode);
            iRet = complexity.CountSymbolConditions_CSharp(iChild) + 1;
            sBlockName = "while";
            break;
          case "do_statement":
            iChild = Grammar.GetChild(iNode, Grammar.GetNumChildren(iNode));
            iRet = complexity.CountSymbolConditions_CSharp(iChild) + 1;
            sBlockName = "do";
            break;
        }

        if (iRet > Options.CodeComplexity.BlockConditionComplexityValue)
        {
          CheckBlockConditionComplexityHelper_AddProblem(ceX, iNode, sBlockName, iRet, symbol);         
        }
      }

    }

    /// <summary>
    /// The measure is the number of nodes matching the statement symbol, not physical lines, and it
    /// appears in the problem text when it exceeds MethodLineCountValue. When Utils.Language
    /// matches neither identifier, the count stays 0 and nothing is reported.
    /// </summary>
    private void CheckMethodStatementCount(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.MethodLineCount == false)
      {
        return;
      }

      if (m_isInitializeComponent == true || m_isXamlConnect == true)
      {
        return;
      }

      int iResult = 0;

      // C#
      if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
      {
        iResult = Grammar.Count("statement");
      }
      // VB
      else if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
      {
        iResult = Grammar.Count("Statement");
      }
      
      if (iResult > Options.CodeComplexity.MethodLineCountValue)
      {
        MemberInfo info = new MemberInfo(typeinfo.CodType as CodeElement, ceX);

        Problem problem = new Problem(info, CategoryKind.CodeComplexity, (int)CodeComplexityKind.MethodLineCount, iResult.ToString());

        m_problems.Add(problem);
      }
    }
    /// <summary>
    /// Reports a body whose statements are all local declarations. It skips members without member
    /// information, interface implementations, abstract and virtual members, and, when their
    /// options are off, constructors and property accessors. ImplementorKind is tested as bit
    /// flags, so a member can carry several kinds at once.
    /// </summary>
    private void MethodHasNoFunctionality(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.NoFunctionality == false)
      {
        return;
      }

      if (m_memberInfo == null)
      {
        return;
      }

      CodeFunction cFunc = (CodeFunction)ceX;

      if ((m_memberInfo.ImplementorKind & ImplementorKind.Interface) == ImplementorKind.Interface)
      {
        return;
      }

      if (Options.CodeComplexity.NoFunctionalityReportConstructors == false)
      {
        if (cFunc.FunctionKind == vsCMFunction.vsCMFunctionConstructor)
        {
          return;
        }
      }

      if (Options.CodeComplexity.NoFunctionalityReportProperties == false)
      {
        if (cFunc.FunctionKind == vsCMFunction.vsCMFunctionPropertyGet || cFunc.FunctionKind == vsCMFunction.vsCMFunctionPropertySet)
        {
          return;
        }
      }

      if ((m_memberInfo.ImplementorKind & ImplementorKind.Abstract) == ImplementorKind.Abstract)
      {
        return;
      }

      if ((m_memberInfo.ImplementorKind & ImplementorKind.Virtual) == ImplementorKind.Virtual)
      {
        return;
      }

      // A statement is functional when its first child is anything but a declaration statement of
      // the current language. Example: a body holding only "int x = 0;" has no such statement and
      // is reported, while adding "x++;" stops the search at that statement. An empty body is
      // reported too, and so is every method when the language matches neither identifier, since
      // the node list then stays empty.
      bool hasStatements = false;

      List<int> foundNodes = new List<int>();

      int typeId = 0;

      if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
      {
        foundNodes = Grammar.FindAll("statement");

        typeId = CSharp_SymbolID.DeclarationStatement;
      }
      else if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
      {
        foundNodes = Grammar.FindAll("Statement");

        typeId = VB_SymbolID.LocalDeclarationStatement;
      }

      int iChild;

      foreach (int iParent in foundNodes)
      {
        iChild = Grammar.GetChild(iParent);

        if (Grammar.GetNodeSymbolID(iChild) != typeId)
        {
          hasStatements = true;

          break;
        }
      }

      if (hasStatements == false)
      {
        // The problem carries a copy of the member information found for this method, not a new
        // one built from the type and element.
        MemberInfo memberInfo = new MemberInfo(m_memberInfo);

        Problem problem = new Problem(memberInfo, CategoryKind.CodeComplexity, (int)CodeComplexityKind.NoFunctionality);

        m_possibleproblems.Add(problem);
      }
    }

    /// <summary>
    /// Flags shared (static) methods of generic classes. Only classes are checked: the as-cast to
    /// CodeClass2 gives null for other types, which ends the check.
    /// </summary>
    private void StaticInGenericType(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.Standards.StaticInGenericTypes == false)
      {
        return;
      }

      // We need to study the enclosing type.

      CodeClass2 codType = typeinfo.CodType as CodeClass2;

      if (codType == null)
      {
        return;
      }

      if (codType.IsGeneric == true)
      {
        CodeFunction cFunc = ceX as CodeFunction;

        if (cFunc == null)
        {
          return;
        }

        if (cFunc.IsShared == true)
        {
          MemberInfo memberInfo = new MemberInfo(typeinfo.CodType as CodeElement, ceX);

          Problem problem = new Problem(memberInfo, CategoryKind.Standards, (int)StandardsKind.StaticInGenericTypes);

          m_problems.Add(problem);
        }
      }
    }

    /// <summary>
    /// In a sealed class, a protected method other than Finalize is reported with the text
    /// "protected", and the check stops. A virtual method that is not protected is reported with
    /// "virtual". A protected Finalize takes the first branch, so the virtual branch is never
    /// evaluated for it and nothing is reported.
    /// </summary>
    private void ProtectedVirtualInSealedType(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.Standards.ProtectedVirtualInSealedTypes == false)
      {
        return;
      }

      // We need to analyze the enclosing type.

      CodeClass2 codType = typeinfo.CodType as CodeClass2;

      if (codType == null)
      {
        return;
      }

      if (codType.InheritanceKind == vsCMInheritanceKind.vsCMInheritanceKindSealed)
      {
        CodeFunction cFunc = ceX as CodeFunction;

        if (cFunc == null)
        {
          return;
        }

        if (cFunc.Access == vsCMAccess.vsCMAccessProtected)
        {
          // Skip "protected virtual void Finalize()" method, would not make sense.
          //
          if (cFunc.Name != "Finalize")
          {
            MemberInfo memberInfoP = new MemberInfo(typeinfo.CodType as CodeElement, ceX);

            Problem problemP = new Problem(memberInfoP, CategoryKind.Standards, (int)StandardsKind.ProtectedVirtualInSealedTypes, "protected");

            m_problems.Add(problemP);

            return;
          }
        }
        else if (cFunc.FunctionKind == vsCMFunction.vsCMFunctionVirtual)
        {
          MemberInfo memberInfoV = new MemberInfo(typeinfo.CodType as CodeElement, ceX);

          Problem problemV = new Problem(memberInfoV, CategoryKind.Standards, (int)StandardsKind.ProtectedVirtualInSealedTypes, "virtual");

          m_problems.Add(problemV);
        }
      }
    }

    /// <summary>
    /// Reports any constructor of a type whose IsAbstract is exactly 1; any other value skips the
    /// check. The type's name becomes the problem text.
    /// </summary>
    private void ConstructorInAbstractType(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.Standards.ConstructorInAbstractTypes == false)
      {
        return;
      }

      if (typeinfo.IsAbstract == 1)
      {
        CodeFunction cFunc = ceX as CodeFunction;

        if (cFunc == null)
        {
          return;
        }

        if (cFunc.FunctionKind == vsCMFunction.vsCMFunctionConstructor)
        {
          MemberInfo memberInfo = new MemberInfo(typeinfo.CodType as CodeElement, ceX);

          Problem problem = new Problem(memberInfo, CategoryKind.Standards, (int)StandardsKind.ConstructorInAbstractTypes, typeinfo.CodType.Name);

          m_problems.Add(problem);
        }
      }
    }
    #endregion

    #region HelperC#
    /// <summary>
    /// Keeps identifier nodes that are not local declarations and that sit under a qualified
    /// reference or a new expression; all other identifiers are skipped. Each kept usage stores its
    /// qualified string from Grammar.
    /// </summary>
    private List<UsageInfo> AddUsages_CSharp(CodeElement ceX, List<LocalInfo> locals)
    {
      List<UsageInfo> m_usages = new List<UsageInfo>();

      List<int> foundNodes = Grammar.FindAll("identifier");

      bool match;

      UsageInfo usage;

      foreach (int iNode in foundNodes)
      {
        match = false;

        // Each identifier triggers a linear search of the locals, so the cost grows with
        // identifiers times locals.
        foreach (LocalInfo local in locals)
        {
          if (local.NodeIndex == iNode)
          {
            match = true;
            break;
          }
        }

        if (match == false)
        {
          usage = null;

          if (Grammar.IsChildOf(iNode, CSharp_SymbolID.QualRefExpression) == true)
          {
            usage = new UsageInfo(ceX, iNode);

            usage.QualifiedString = Grammar.GetQualifiedString(iNode);
          }
          else if (Grammar.IsChildOf(iNode, CSharp_SymbolID.NewExpression) == true)
          {
            usage = new UsageInfo(ceX, iNode);

            usage.QualifiedString = Grammar.GetQualifiedString(iNode);
          }
          else
          {
            continue;
          }

          if (usage != null)
          {
            // An identifier whose text equals the method's own name is dropped, so the method
            // referring to itself is not recorded as a usage. It is kept anyway when its qualified
            // string is empty.
            if (IsRecursiveCallOrEquivalent(iNode, ceX) == false || usage.QualifiedString.Length == 0)
            {
              m_usages.Add(usage);
            }
          }
        }
      }

      return m_usages;
    }
    /// <summary>
    /// Climbs from each identifier: its grandparent must be a variable_declarator, and that node's
    /// grandparent a local variable or local constant declaration. A foreach loop variable is found
    /// instead when the identifier's grandparent is the foreach statement and that statement's
    /// first child is a Type.
    /// </summary>
    private List<LocalInfo> AddLocalDeclarations_CSharp(CodeFunction cfX)
    {
      List<LocalInfo> m_locals = new List<LocalInfo>();

      List<int> foundNodes = Grammar.FindAll("identifier");

      // *** Local Declarations
      // "identifier" <- "variable_declarator" <- "local_variable_declaration" <- "embedded_statement" <- "statement" ... 

      int iGrand, iGrandty, iParent, iParentTy;

      LocalInfo local;

      foreach (int iNode in foundNodes)
      {
        iGrand = Grammar.GetGrandParent(iNode);

        iGrandty = Grammar.GetNodeSymbolID(iGrand);

        if (iGrandty == CSharp_SymbolID.VariableDeclarator)
        {
          iParent = Grammar.GetGrandParent(iGrand);

          iParentTy = Grammar.GetNodeSymbolID(iParent);

          if (iParentTy == CSharp_SymbolID.LocalVariableDeclaration)
          {
            local = new LocalInfo((CodeElement)cfX, iNode);

            // Workaround to support "using" declarations: a local declared as
            // "using (x = new ...)" is considered as used.
            //
            if (Grammar.GetNodeSymbolID(Grammar.GetGrandParent(iParent)) == CSharp_SymbolID.UsingStatement)
            {
              string sTemp = Grammar.GetValue(iGrand);

              // Spaces are removed before the prefix test, so "stream = new FileStream(p)" and
              // "stream=new FileStream(p)" both start with "stream=new". A using declaration
              // initialised any other way keeps IsUsed false.
              if (sTemp.Replace(" ", "").StartsWith(Grammar.GetValue(iNode) + "=new") == true)
              {
                local.IsUsed = true;
              }
            }
            else if (Grammar.GetNodeSymbolID(Grammar.GetParent(iParent)) == CSharp_SymbolID.ForInitializer)
            {
              // A variable declared in a for initializer is treated as used.
              local.IsUsed = true;
            }

            // Kind LocalVar is set only for locals still marked unused, so using and for locals
            // keep the kind given by the LocalInfo constructor. AvoidSmallDeclarationNames_CSharp
            // looks only at LocalVar locals.
            if (local.IsUsed == false)
            {
              local.Kind = DeadCodeKind.LocalVar;
            }

            m_locals.Add(local);
          }
          else if (iParentTy == CSharp_SymbolID.LocalConstantDeclaration)
          {
            // Local constants are tagged LocalConst whether used or not, and
            // StringConstantsPredicate relies on this tag.
            LocalInfo local2 = new LocalInfo((CodeElement)cfX, iNode);

            local2.Kind = DeadCodeKind.LocalConst;

            m_locals.Add(local2);
          }
        }
        else if (iGrandty == CSharp_SymbolID.ForEachStatement)
        {
          // Locals declared in a foreach loop are considered as used.
          
          bool okay = false;

          int iTypen = Grammar.GetChild(iGrand);

          int iTypenty = Grammar.GetNodeSymbolID(iTypen);

          if (iTypenty == CSharp_SymbolID.Type)
          {
            okay = true;
          }

          if (okay == true)
          {
            LocalInfo localx = new LocalInfo((CodeElement)cfX, iNode);

            localx.IsUsed = true;

            m_locals.Add(localx);
          }
        }
      }

      return m_locals;
    }
    /// <summary>
    /// Runs the dead-code engine over all three lists, then reports parameters whose IsUsed is
    /// false as possible problems, except in implementor methods. Unused locals are not reported
    /// here, unlike in DeadCode_VB.
    /// </summary>
    private void DeadCode_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages, List<ParamInfo> parameters, List<LocalInfo> locals)
    {
      if (Options.DeadCode.Analyze == false)
      {
        return;
      }

      DeadCodeEngine engine = new DeadCodeEngine();

      engine.AnalyzeMethod_CSharp(typeinfo, ceX, usages, parameters, locals);

      if (m_isImplementor == false)
      {
        List<ParamInfo> npParams = parameters.FindAll(new System.Predicate<ParamInfo>(NotUsedPredicate));

        foreach (ParamInfo info in npParams)
        {
          m_possibleproblems.Add(new Problem(info, CategoryKind.DeadCode));
        }
      }

      engine = null;
    }

    /// <summary>
    /// Skips implementors and InitializeComponent or XAML Connect methods. A positive answer from
    /// the engine becomes a possible problem on the method.
    /// </summary>
    private void MethodSeemsProperty_CSharp(CodeElement ceX, TypeInfo typeinfo)
    {
      if (Options.Standards.PropertiesInsteadMethods == false)
      {
        return;
      }

      if (m_isImplementor == true || m_isInitializeComponent == true)
      {
        return;
      }

      if (m_isImplementor == true || m_isXamlConnect == true)
      {
        return;
      }

      MethodSeemsPropertyEngine engine = new MethodSeemsPropertyEngine();

      if (engine.AnalyzeMethod_CSharp(typeinfo, ceX) == true)
      {
        MemberInfo memberInfo = new MemberInfo(typeinfo.CodType as CodeElement, ceX);

        Problem problem = new Problem(memberInfo, CategoryKind.Standards, (int)StandardsKind.PropertiesInsteadMethods);

        m_possibleproblems.Add(problem);
      }
    }

    /// <summary>
    /// Matches a boolean_expression whose whole text is exactly "true" or "false" and whose parent
    /// is an if or else-if statement. The same constant under any other parent, such as a while
    /// loop, is not reported. The extra text names the block kind.
    /// </summary>
    private void IfConditionsWithTrueOrFalse_CSharp(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.DeadCode.TrueFalseConditions == false)
      {
        return;
      }

      int iParent;

      LocalInfo lInfo;

      Problem problem;

      foreach (int iNode in Grammar.FindAll("boolean_expression"))
      {
        string value = Grammar.GetValue(iNode);

        switch (value)
        {
          case "true":
          case "false":
            {
              iParent = Grammar.GetNodeSymbolID(Grammar.GetParent(iNode));

              if (iParent == CSharp_SymbolID.IfStatement || iParent == CSharp_SymbolID.ElseIfStatement)
              {
                lInfo = new LocalInfo(ceX, iNode, DeadCodeKind.None);

                problem = new Problem(lInfo, CategoryKind.DeadCode, (int)DeadCodeKind.TrueFalseConditions, (iParent == CSharp_SymbolID.IfStatement ? "if" : "else if"));

                m_problems.Add(problem);
              }
            }
            break;
        }
      }
    }
    private void SelectCaseWithMissingCaseElse_CSharp(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.PotentialProblems.DefaultCaseMissing == false)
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
    private void MethodHasEmptyStructureBlocks_CSharp(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.EmptyStructureBlocks == false)
      {
        return;
      }

      EmptyBlockStructureEngine structureBlock = new EmptyBlockStructureEngine();

      structureBlock.MethodProcess_CSharp(ceX);

      foreach (Problem problem in structureBlock.Problems)
      {
        m_problems.Add(problem);
      }
      structureBlock = null;
    }
    /// <summary>
    /// Reports every assignment_clause found anywhere below a boolean_expression, as in "if (x =
    /// y)". The location is the assignment's parent node. EndCol adds that node's text length to
    /// its column, so the range is treated as one line.
    /// </summary>
    private void CheckForAssignmentInCSharpConditions(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.PotentialProblems.IfConditionAssignment == false)
      {
        return;
      }

      LocalInfo lInfo;

      Problem problem;

      foreach (int iNode in Grammar.FindAll("assignment_clause"))
      {
        if (Grammar.IsChildOf(iNode, CSharp_SymbolID.BooleanExpression) == true)
        {
          lInfo = new LocalInfo(ceX, Grammar.GetParent(iNode), DeadCodeKind.None);

          lInfo.EndLine = lInfo.Line;

          lInfo.EndCol = lInfo.Col + Grammar.GetValue(lInfo.NodeIndex).Length;

          problem = new Problem(lInfo, CategoryKind.PotentialProblems, (int)PotentialProblemsKind.IfConditionAssignment);
          
          m_problems.Add(problem);
        }

      }
    }
    /// <summary>
    /// The Cyclomatic engine is given no node here. The value it returns is compared with
    /// CyclomaticComplexityValue and, when strictly greater, written into the problem text.
    /// </summary>
    private void MethodIsTooComplex_CSharp(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.CyclomaticComplexity == false)
      {
        return;
      }

      Cyclomatic complexity = new Cyclomatic();

      int iRet = complexity.ComputeCyclomaticComplexity_CSharp();

      if (iRet > Options.CodeComplexity.CyclomaticComplexityValue)
      {
        MemberInfo info = new MemberInfo(typeinfo.CodType as CodeElement, ceX);

        Problem problem = new Problem(info, CategoryKind.CodeComplexity, (int)CodeComplexityKind.CyclomaticComplexity, iRet.ToString());

        m_problems.Add(problem);
      }
    }
    private void StringConcatenationAnalysis_CSharp(TypeInfo typeinfo, CodeElement ceX, List<ParamInfo> parameters, List<LocalInfo> locals)
    {
      if (Options.Optimization.StringConcatenation == false)
      {
        return;
      }

      using (StringConcatenationEngine stc = new StringConcatenationEngine())
      {
        stc.Search_CSharp(typeinfo, ceX, parameters, locals);

        foreach (Problem problem in stc.Problems)
        {
          m_problems.Add(problem);
        }
      }
    }
    /// <summary>
    /// The engine selects locals with string initialization issues. Each report carries the text of
    /// the whole local variable declaration, or of the identifier node itself when GetDirectParent
    /// finds no declaration and returns 0.
    /// </summary>
    private void EnsureProperStringIntialization_CSharp(List<LocalInfo> locals)
    {
      if (Options.PotentialProblems.StringInitialization == false)
      {
        return;
      }

      StringInitializationEngine stringInit = new StringInitializationEngine();

      List<LocalInfo> missings = stringInit.GetStringsWithInitializationProblems_CSharp(locals);

      int datingrand;

      string value;

      Problem problem;

      foreach (LocalInfo lInfo in missings)
      {
        datingrand = Grammar.GetDirectParent(lInfo.NodeIndex, CSharp_SymbolID.LocalVariableDeclaration);

        if (datingrand == 0)
        {
          datingrand = lInfo.NodeIndex;
        }

        value = Grammar.GetValue(datingrand);

        problem = new Problem(lInfo, CategoryKind.PotentialProblems, (int)PotentialProblemsKind.StringInitialization, value);

        m_problems.Add(problem);
      }
    }

    /// <summary>
    /// Only constructors reach the consistency engine; other functions and non-function elements
    /// return early.
    /// </summary>
    private void InconsistentConstructor_CSharp(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.ConstructorConsistency == false)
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

      using (ConstructorConsistencyEngine engine = new ConstructorConsistencyEngine())
      {
        engine.Process_CSharp(typeinfo, ceX);

        foreach (Problem problem in engine.Problems)
        {
          m_problems.Add(problem);
        }
      }
    }

    private void VisualBasicReplaceUsage_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
    {
      if (Options.Optimization.VBSpecificReplaceUsage == false)
      {
        return;
      }

      using (OldVBMethodsEngine oldVB = new OldVBMethodsEngine(true))
      {
        oldVB.Search_CSharp(typeinfo, ceX, usages);

        foreach (Problem problem in oldVB.Problems)
        {
          m_problems.Add(problem);
        }
      }
    }

    /// <summary>
    /// Compares each local string constant's initializer text, opening quote included, with the
    /// keys of typeinfo.Constants. A match produces one problem whose text is the dictionary value
    /// for that key. Initializers that do not begin with a double quote, such as another constant's
    /// name, are skipped.
    /// </summary>
    private void LocalConstValueHidesFieldConstValue_CSharp(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals)
    {
      if (Options.Optimization.LocalConstValueHidesFieldConstValue == false)
      {
        return;
      }

      string sKey;

      // Get the local "string" constants.

      List<LocalInfo> localConstants = locals.FindAll(new System.Predicate<LocalInfo>(StringConstantsPredicate));

      foreach (LocalInfo lInfo in localConstants)
      {
        sKey = lInfo.InitExpr;

        if (sKey != null && sKey.StartsWith("\"") == true)
        {
          if (typeinfo.Constants.ContainsKey(sKey) == true)
          {
            m_problems.Add(new Problem(lInfo, CategoryKind.Optimization, (int)OptimizationKind.LocalConstValueHidesFieldConstValue, typeinfo.Constants[sKey].ToString()));
          }
        }
      }
    }

    /// <summary>
    /// Skips literals inside any variable declarator, so the declarations that define the constants
    /// are not reported against themselves. For other literals, a local string constant with the
    /// same initializer text wins and names itself in the problem. The type's Constants dictionary
    /// is consulted only when no local matches, so each literal yields at most one problem.
    /// </summary>
    private void StringLiteralHidesConstantDeclValue_CSharp(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals)
    {
      if (Options.Optimization.ConstInsteadLiteral == false)
      {
        return;
      }

      // Report string literals whose value is already held by a local string constant
      // or by a constant of the enclosing type.

      List<int> pointings = Grammar.FindAll("string_literal");

      if (pointings.Count == 0)
      {
        return;
      }

      string literal;

      bool found;

      foreach (int iNode in pointings)
      {
        if (Grammar.IsChildOf(iNode, CSharp_SymbolID.VariableDeclarator) == true)
        {
          continue;
        }

        literal = Grammar.GetValue(iNode);

        found = false;

        // The filtered list is rebuilt for every literal; it comes out the same each time, because
        // locals does not change inside this loop.
        List<LocalInfo> localConstants = locals.FindAll(new System.Predicate<LocalInfo>(StringConstantsPredicate));

        foreach (LocalInfo local in localConstants)
        {
          if (local.InitExpr == literal)
          {
            LocalInfo dInfo = new LocalInfo(ceX, iNode, DeadCodeKind.None);

            m_problems.Add(new Problem(dInfo, CategoryKind.Optimization, (int)OptimizationKind.ConstInsteadLiteral, local.Name));

            found = true;

            break;
          }
        }

        if (found == false)
        {
          if (typeinfo.Constants.ContainsKey(literal) == true)
          {
            LocalInfo info = new LocalInfo(ceX, iNode, DeadCodeKind.None);

            m_problems.Add(new Problem(info, CategoryKind.Optimization, (int)OptimizationKind.ConstInsteadLiteral, typeinfo.Constants[literal].ToString()));
          }
        }
      }
    }
    #endregion

    #region HelperVB
    //
    // Add the usages found in the methods that  are not the names of the parameters.
    //
    private List<UsageInfo> AddUsages_VB(CodeElement ceX, List<LocalInfo> locals)
    {
      // Works on vbnet_token nodes and classifies each one by the symbol of its grandparent.
      // Qualified-reference terms, and types in declarations, keep a qualified string.
      // VariableName tokens become usages unless they are declarations, and event member names are
      // marked as raised events. Tokens under Handles/Implements clauses or new expressions are
      // kept without setting a qualified string, and all other tokens are skipped.
      List<UsageInfo> m_usages = new List<UsageInfo>();

      // Search for any available "vbnet_token" node in this method.

      List<int> lsTokens = Grammar.FindAll("vbnet_token");

      UsageInfo usage;

      int iParent, iNodeTypeID;

      bool match;

      foreach (int iNode in lsTokens)
      {
        // Gets the parent node for the current node.

        usage = null;

        iParent = Grammar.GetGrandParent(iNode);

        iNodeTypeID = Grammar.GetNodeSymbolID(iParent);

        if (iNodeTypeID == VB_SymbolID.QualRefFirstTerm)
        {
          usage = new UsageInfo(ceX, iNode);

          usage.QualifiedString = Grammar.GetQualifiedString(iNode);
        }
        else if (iNodeTypeID == VB_SymbolID.QualRefTerm)
        {
          usage = new UsageInfo(ceX, iNode);

          usage.QualifiedString = Grammar.GetQualifiedString(iNode);
        }
        else if (iNodeTypeID == VB_SymbolID.VariableName)
        {
          match = false;

          foreach (LocalInfo local in locals)
          {
            if (local.NodeIndex == iNode)
            {
              match = true;

              break;
            }
          }

          if (match == false)
          {
            usage = new UsageInfo(ceX, iNode);
          }
        }
        else if (iNodeTypeID == VB_SymbolID.EventMemberName)
        {
          usage = new UsageInfo(ceX, iNode);

          usage.IsEventRaised = true;
        }
        else if (Grammar.IsChildOf(iParent, VB_SymbolID.HandlesOrImplements))
        {
          usage = new UsageInfo(ceX, iNode);
        }
        else if (Grammar.IsChildOf(iParent, VB_SymbolID.TypeSpec, VB_SymbolID.VariableDeclarator))
        {
          // Resolve type usages in declarations, such as "As Colors.HotPink".
          //
          usage = new UsageInfo(ceX, iNode);

          usage.QualifiedString = Grammar.GetQualifiedString(iNode);
        }
        else if (Grammar.IsChildOf(iParent, VB_SymbolID.NewExpression))
        {
          usage = new UsageInfo(ceX, iNode);
        }
        else
        {
          continue;
        }

        if (usage != null)
        {
          // Same self-name filter as the C# path: a token equal to the method's name is kept only
          // when its qualified string is empty.
          if (IsRecursiveCallOrEquivalent(iNode, ceX) == false || usage.QualifiedString.Length == 0)
          {
            m_usages.Add(usage);
          }
        }
      }

      return m_usages;
    }
    //
    // Find all the local declarations for the current method.
    //
    private List<LocalInfo> AddLocalDeclarations_VB(CodeFunction cfX)
    {
      // Only tokens that follow the chain in the comment below are kept. Each early continue stops
      // the walk as soon as a link is missing, so most tokens are discarded after one or two
      // lookups.
      List<LocalInfo> m_locals = new List<LocalInfo>();

      List<int> lsTokens = Grammar.FindAll("vbnet_token");

      // *** Local Declarations
      //
      // "vbnet_token"             <- "VariableName"         <- "VariableIdentifier"    <- "VariableDeclarator" 
      // <- "LocalDeclarationStatement" <- "Statement" 

      int iParent, iGrand, iParentTy;

      LocalInfo local;

      foreach (int iNode in lsTokens)
      {
        iParent = Grammar.GetGrandParent(iNode);

        if (Grammar.GetNodeSymbolID(iParent) != VB_SymbolID.VariableName)
        {
          continue;
        }

        iGrand = Grammar.GetParent(iParent);

        if (Grammar.GetNodeSymbolID(iGrand) != VB_SymbolID.VariableIdentifier)
        {
          continue;
        }

        iParent = Grammar.GetParent(iGrand);

        iParentTy = Grammar.GetNodeSymbolID(iParent);

        if (iParentTy == VB_SymbolID.VariableDeclarator)
        {
          local = new LocalInfo((CodeElement)cfX, iNode);

          // Hack for making a little more sense with "using, dim new, dim somevar = new".

          if (Grammar.IsChildOf(iParent, VB_SymbolID.UsingStatement) == true)
          {
            // Inside a Using statement, a NewTag as the declarator's child at position 2, the
            // "Using x As New ..." form, marks the local as used. Other Using declarations keep
            // IsUsed false.
            int iVarTermini = Grammar.GetChild(iParent, 2);

            if (Grammar.GetNodeSymbolID(iVarTermini) == VB_SymbolID.NewTag)
            {
              local.IsUsed = true;
            }
          }

          m_locals.Add(local);
        }
        else if (iParentTy == VB_SymbolID.ForStatement || iParentTy == VB_SymbolID.ForEachStatement)
        {
          // Locals declared in a For/For Each loop are considered as used.

          int iTypen = Grammar.GetChild(iParent, 2);

          if (Grammar.GetNodeSymbolID(iTypen) == VB_SymbolID.TypeSpec)
          {
            // In VB, you don't need to declare the control variable.
            // Ex:
            //
            //  For retorno As Integer = 1 To c.Length - n
            //   

            LocalInfo localx = new LocalInfo((CodeElement)cfX, iNode);

            localx.IsUsed = true;

            m_locals.Add(localx);
          }
        }
       
      }

      return m_locals;
    }

    /// <summary>
    /// Runs the dead-code engine, then reports unused parameters as possible problems unless the
    /// method is an implementor without overloads. Every local whose IsUsed is false becomes a
    /// definite problem. Loop variables and Using ... New locals start out marked used when they
    /// are collected.
    /// </summary>
    private void DeadCode_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages, List<ParamInfo> parameters, List<LocalInfo> locals)
    {
      if (Options.DeadCode.Analyze == false)
      {
        return;
      }

      DeadCodeEngine engine = new DeadCodeEngine();

      engine.AnalyzeMethod_VB(typeinfo, ceX, usages, parameters, locals);

      if (m_isImplementorWithoutOverloads == false)
      {
        List<ParamInfo> npParams = parameters.FindAll(new System.Predicate<ParamInfo>(NotUsedPredicate));

        foreach (ParamInfo info in npParams)
        {
          m_possibleproblems.Add(new Problem(info, CategoryKind.DeadCode));
        }
      }

      List<LocalInfo> nlInfos = locals.FindAll(new System.Predicate<LocalInfo>(NotUsedPredicate));

      foreach (LocalInfo info in nlInfos)
      {
        m_problems.Add(new Problem(info, CategoryKind.DeadCode));
      }

      engine = null;
    }

    /// <summary>
    /// Skipped for implementors. Otherwise every parameter accepted by OptionalParamsPredicate,
    /// meaning optional and reachable through public types only, becomes a possible problem.
    /// </summary>
    private void OptionalParam_VB(TypeInfo typeinfo, CodeElement ceX, List<ParamInfo> parameters)
    {
      if (Options.PotentialProblems.OptionalParametersInPublics == false)
      {
        return;
      }

      if (m_isImplementor == true)
      {
        return;
      }

      List<ParamInfo> oParams = parameters.FindAll(new System.Predicate<ParamInfo>(OptionalParamsPredicate));

      Problem problem;

      foreach (ParamInfo info in oParams)
      {
        problem = new Problem(info, CategoryKind.PotentialProblems, (int)PotentialProblemsKind.OptionalParametersInPublics);

        m_possibleproblems.Add(problem);
      }
    }

    private void MethodSeemsProperty_VB(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.Standards.PropertiesInsteadMethods == false)
      {
        return;
      }

      if (m_isImplementor == true || m_isInitializeComponent == true)
      {
        return;
      }

      if (m_isImplementor == true || m_isXamlConnect == true)
      {
        return;
      }

      MethodSeemsPropertyEngine engine = new MethodSeemsPropertyEngine();

      if (engine.AnalyzeMethod_VB(typeinfo, ceX) == true)
      {
        MemberInfo memberInfo = new MemberInfo(typeinfo.CodType as CodeElement, ceX);

        Problem problem = new Problem(memberInfo, CategoryKind.Standards, (int)StandardsKind.PropertiesInsteadMethods);

        m_possibleproblems.Add(problem);
      }
    }

    private void StringConcatenationAnalysis_VB(TypeInfo typeinfo, CodeElement ceX, List<ParamInfo> parameters, List<LocalInfo> locals)
    {
      if (Options.Optimization.StringConcatenation == false)
      {
        return;
      }

      using (StringConcatenationEngine stc = new StringConcatenationEngine())
      {
        stc.Search_VB(typeinfo, ceX, parameters, locals);

        foreach (Problem problem in stc.Problems)
        {
          m_problems.Add(problem);
        }
      }
    }
    private void MethodIsTooComplex_VB(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.CyclomaticComplexity == false)
      {
        return;
      }

      Cyclomatic complexity = new Cyclomatic();

      int iRet = complexity.ComputeCyclomaticComplexity_VB();

      if (iRet > Options.CodeComplexity.CyclomaticComplexityValue)
      {
        MemberInfo info = new MemberInfo(typeinfo.CodType as CodeElement, ceX);

        Problem problem = new Problem(info, CategoryKind.CodeComplexity, (int)CodeComplexityKind.CyclomaticComplexity, iRet.ToString());

        m_problems.Add(problem);
      }
    }
    /// <summary>
    /// VB counterpart of the string initialization check. The report text is the enclosing
    /// LocalDeclarationStatement, or the token itself when there is none.
    /// </summary>
    private void EnsureProperStringIntialization_VB(List<LocalInfo> locals)
    {
      if (Options.PotentialProblems.StringInitialization == false)
      {
        return;
      }

      StringInitializationEngine stringInit = new StringInitializationEngine();

      List<LocalInfo> missings = stringInit.GetStringsWithInitializationProblems_VB(locals);

      int iParent;

      string value;

      Problem problem;

      foreach (LocalInfo lInfo in missings)
      {
        iParent = Grammar.GetDirectParent(lInfo.NodeIndex, VB_SymbolID.LocalDeclarationStatement);

        if (iParent == 0)
        {
          iParent = lInfo.NodeIndex;
        }

        value = Grammar.GetValue(iParent);

        problem = new Problem(lInfo, CategoryKind.PotentialProblems, (int)PotentialProblemsKind.StringInitialization, value);

        m_problems.Add(problem);
      }

      stringInit = null;
    }
    private void MethodHasEmptyStructureBlocks_VB(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.EmptyStructureBlocks == false)
      {
        return;
      }
      
      EmptyBlockStructureEngine structureBlock = new EmptyBlockStructureEngine();

      structureBlock.MethodProcess_VB(ceX);

      foreach (Problem problem in structureBlock.Problems)
      {
        m_problems.Add(problem);
      }
      structureBlock = null;
    }

    private void SelectCaseWithMissingCaseElse_VB(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.PotentialProblems.DefaultCaseMissing == false)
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
    /// The VB comparison is exact, so only the spellings "True" and "False" match; other casings of
    /// the same keywords are not reported.
    /// </summary>
    private void IfConditionsWithTrueOrFalse_VB(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.DeadCode.TrueFalseConditions == false)
      {
        return;
      }

      int iParent;

      LocalInfo lInfo;

      Problem problem;

      foreach (int iNode in Grammar.FindAll("BooleanExpression"))
      {
        string value = Grammar.GetValue(iNode);

        switch (value)
        {
          case "True":
          case "False":
            {
              iParent = Grammar.GetNodeSymbolID(Grammar.GetParent(iNode));

              if (iParent == VB_SymbolID.IfThenStatement || iParent == VB_SymbolID.ElseIfStatement)
              {
                lInfo = new LocalInfo(ceX, iNode, DeadCodeKind.None);

                problem = new Problem(lInfo, CategoryKind.DeadCode, (int)DeadCodeKind.TrueFalseConditions, (iParent == VB_SymbolID.IfThenStatement ? "if" : "elseif"));

                m_problems.Add(problem);
              }
            }
            break;
        }

      }
    }

    /// <summary>
    /// Finds ExitKind nodes whose text is "Function" in any casing, so Exit Sub and Exit For are
    /// ignored. The report text is the whole enclosing Statement. The highlight starts at the
    /// ExitKind's parent and spans 13 columns, the length of "exit function".
    /// </summary>
    private void UseReturnInsteadExitFunction(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.PotentialProblems.ReturnInsteadExitFunction == false)
      {
        return;
      }

      int iParent;

      string value;

      LocalInfo lInfo;

      Problem problem;

      foreach (int iNode in Grammar.FindAll("ExitKind"))
      {
        if (string.Compare(Grammar.GetValue(iNode), "Function", true) == 0)
        {
          iParent = Grammar.GetDirectParent(iNode, VB_SymbolID.Statement);

          if (iParent == 0)
          {
            iParent = iNode;
          }

          value = Grammar.GetValue(iParent);

          lInfo = new LocalInfo(ceX, Grammar.GetParent(iNode), DeadCodeKind.None);

          lInfo.EndLine = lInfo.Line;

          lInfo.EndCol = lInfo.Col + "exit function".Length;

          problem = new Problem(lInfo, CategoryKind.PotentialProblems, (int)PotentialProblemsKind.ReturnInsteadExitFunction, value);
          
          m_problems.Add(problem);
        }
      }
    }

    private void InconsistentConstructor_VB(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.ConstructorConsistency == false)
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

      using (ConstructorConsistencyEngine engine = new ConstructorConsistencyEngine())
      {
        engine.Process_VB(typeinfo, ceX);

        foreach (Problem problem in engine.Problems)
        {
          m_problems.Add(problem);
        }
      }
    }

    private void VisualBasicReplaceUsage_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
    {
      if (Options.Optimization.VBSpecificReplaceUsage == false)
      {
        return;
      }

      using (OldVBMethodsEngine oldVB = new OldVBMethodsEngine(true))
      {
        oldVB.Search_VB(typeinfo, ceX, usages);

        foreach (Problem problem in oldVB.Problems)
        {
          m_problems.Add(problem);
        }
      }
    }

    /// <summary>
    /// Reports With blocks that use few member accesses through the leading dot. Example with
    /// WithBlockNecessityUsageCount 2: a block with one dotted usage is reported with "1", while a
    /// block with three stops counting at 3 and is not reported. Only usages whose WithStatement
    /// ancestor, as found by GetDirectParent, is this block are counted.
    /// </summary>
    private void UnnecessaryUseOfWith(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> allUsages)
    {
      if (Options.CodeComplexity.WithBlockNecessity == false)
      {
        return;
      }

      List<int> foundNodes = Grammar.FindAll("WithStatement");

      if (foundNodes.Count == 0)
      {
        return;
      }

      // The dotted usages are filtered once and then scanned again for each With block.
      List<UsageInfo> dotUsages = allUsages.FindAll(new System.Predicate<UsageInfo>(DottedOnlyPredicate));

      int iCount, iValue;

      LocalInfo lInfo;

      Problem problem;

      foreach (int iNode in foundNodes)
      {
        iCount = 0;

        foreach (UsageInfo uInfo in dotUsages)
        {
          iValue = Grammar.GetDirectParent(uInfo.NodeIndex, VB_SymbolID.WithStatement);

          if (iNode == iValue)
          {
            iCount += 1;

            // Counting stops once the limit is exceeded, because an exact figure is needed only
            // for blocks that will be reported.
            if (iCount > Options.CodeComplexity.WithBlockNecessityUsageCount)
            {
              break;
            }
          }
        }

        // Blocks at or below the limit are reported with the number of dotted usages found, which
        // can be zero.
        if (iCount <= Options.CodeComplexity.WithBlockNecessityUsageCount)
        {
          lInfo = new LocalInfo(ceX, iNode, DeadCodeKind.None);

          lInfo.EndLine = lInfo.Line;

          lInfo.EndCol = lInfo.Col + "With".Length;

          problem = new Problem(lInfo, CategoryKind.CodeComplexity, (int)CodeComplexityKind.WithBlockNecessity, iCount.ToString());
          
          m_problems.Add(problem);
        }
      }
    }

    /// <summary>
    /// VB counterpart of the constant-hiding check, with the same key rule: the initializer must
    /// begin with a double quote.
    /// </summary>
    private void LocalConstValueHidesFieldConstValue_VB(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals)
    {
      if (Options.Optimization.LocalConstValueHidesFieldConstValue == false)
      {
        return;
      }

      string sKey;

      // Get the local "string" constants.

      List<LocalInfo> localConstants = locals.FindAll(new System.Predicate<LocalInfo>(StringConstantsPredicate));

      foreach (LocalInfo lInfo in localConstants)
      {
        sKey = lInfo.InitExpr;

        if (sKey != null && sKey.StartsWith("\"") == true)
        {
          if (typeinfo.Constants.ContainsKey(sKey) == true)
          {
            m_problems.Add(new Problem(lInfo, CategoryKind.Optimization, (int)OptimizationKind.LocalConstValueHidesFieldConstValue, typeinfo.Constants[sKey].ToString()));
          }
        }
      }
    }

    /// <summary>
    /// VB counterpart of the literal check. It uses the StringLiteral symbol and skips literals
    /// under a VariableDeclarator.
    /// </summary>
    private void StringLiteralHidesConstantDeclValue_VB(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals)
    {
      if (Options.Optimization.ConstInsteadLiteral == false)
      {
        return;
      }

      // Report string literals whose value is already held by a local string constant
      // or by a constant of the enclosing type.

      List<int> pointings = Grammar.FindAll("StringLiteral");

      if (pointings.Count == 0)
      {
        return;
      }

      string literal;

      bool found;

      foreach (int iNode in pointings)
      {
        if (Grammar.IsChildOf(iNode, VB_SymbolID.VariableDeclarator) == true)
        {
          continue;
        }

        literal = Grammar.GetValue(iNode);

        found = false;

        List<LocalInfo> localConstants = locals.FindAll(new System.Predicate<LocalInfo>(StringConstantsPredicate));

        foreach (LocalInfo local in localConstants)
        {
          if (local.InitExpr == literal)
          {
            LocalInfo dInfo = new LocalInfo(ceX, iNode, DeadCodeKind.None);
            
            m_problems.Add(new Problem(dInfo, CategoryKind.Optimization, (int)OptimizationKind.ConstInsteadLiteral, local.Name));
            
            found = true;
            
            break;
          }
        }

        if (found == false)
        {
          if (typeinfo.Constants.ContainsKey(literal) == true)
          {
            LocalInfo info = new LocalInfo(ceX, iNode, DeadCodeKind.None);
            
            m_problems.Add(new Problem(info, CategoryKind.Optimization, (int)OptimizationKind.ConstInsteadLiteral, typeinfo.Constants[literal].ToString()));
          }
        }
      }
    }
    #endregion
    
    /// <summary>
    /// Collects the type's fields and properties. For each one it reports the first local with
    /// exactly the same name, compared case-sensitively. Parameters are tried only when no local
    /// matched and the parameter option is on, so each member yields at most one problem.
    /// </summary>
    private void LocalsHideTypeFields(TypeInfo typeinfo, CodeElement ceX, List<LocalInfo> locals, List<ParamInfo> parameters)
    {
      if (Options.PotentialProblems.LocalsHideTypeMembers == false)
      {
        return;
      }

      ArrayList lsMembers = new ArrayList();

      foreach (CodeElement member in typeinfo.CodType.Members)
      {
        if (member.Kind == vsCMElement.vsCMElementVariable || member.Kind == vsCMElement.vsCMElementProperty)
        {
          lsMembers.Add(member);
        }
      }

      bool found;

      Problem problem;

      foreach (CodeElement member in lsMembers)
      {
        found = false;

        foreach (LocalInfo local in locals)
        {
          if (local.Name.Equals(member.Name) == true)
          {
            problem = new Problem(local, CategoryKind.PotentialProblems, (int)PotentialProblemsKind.LocalsHideTypeMembers, member.Name);

            m_problems.Add(problem);

            found = true;

            break;
          }
        }

        if (found == false && Options.PotentialProblems.LocalsHideTypeMembersReportParameters == true)
        {
          foreach (ParamInfo pInfo in parameters)
          {
            if (pInfo.Name.Equals(member.Name) == true)
            {
              problem = new Problem(pInfo, CategoryKind.PotentialProblems, (int)PotentialProblemsKind.LocalsHideTypeMembers, member.Name);

              m_problems.Add(problem);

              break;
            }
          }
        }
      }
    }
    
    //
    // Check if the symbol is called in a recursive fashion.
    //
    private bool IsRecursiveCallOrEquivalent(int iNode, CodeElement ceFunction)
    {
      // Equals compares ordinally and case-sensitively, so a VB reference spelled in a different
      // case from the declaration is not treated as the method's own name.
      string value = Grammar.GetValue(iNode);
      //
      // Only the method name is compared, because "CodeElement.Name" returns the member name only.
      //
      return (ceFunction.Name.Equals(value) == true);
    }
    #region ParameterSpecifics

    //
    // Find all the parameters of the current method definition.
    //
    private List<ParamInfo> AddParameters(TypeInfo typeinfo, CodeFunction cfX)
    {
      // Property accessors and implementors without overloads get an empty list, so the unused,
      // short-name, optional and hiding checks see no parameters for them. Every other method gets
      // one ParamInfo per declared parameter, in declaration order.
      List<ParamInfo> m_parameters = new List<ParamInfo>();

      if (cfX.FunctionKind == vsCMFunction.vsCMFunctionPropertyGet || cfX.FunctionKind == vsCMFunction.vsCMFunctionPropertySet)
      {
        return m_parameters;
      }

      if (m_isImplementorWithoutOverloads == true)
      {
        return m_parameters;
      }

      foreach (CodeElement cParam in cfX.Parameters)
      {
        m_parameters.Add(new ParamInfo((CodeElement)cfX, cParam));
      }

      return m_parameters;
    }
    /// <summary>
    /// Counts parameters straight from the code model rather than the filtered list, so accessors
    /// are counted as well. A count strictly above MethodParameterCountValue, for example 6 against
    /// a limit of 5, becomes a possible problem with the text "6".
    /// </summary>
    private void MethodHasTooManyParameters(TypeInfo typeinfo, CodeElement ceX)
    {
      if (Options.CodeComplexity.MethodParameterCount == false)
      {
        return;
      }

      if (m_isImplementorWithoutOverloads == true)
      {
        return;
      }

      CodeFunction cfX = ceX as CodeFunction;

      if (cfX == null)
      {
        return;
      }

      int iResult = 0;

      iResult = cfX.Parameters.Count;

      if (iResult > Options.CodeComplexity.MethodParameterCountValue)
      {
        MemberInfo info = new MemberInfo(typeinfo.CodType as CodeElement, ceX);

        Problem problem = new Problem(info, CategoryKind.CodeComplexity,(int)CodeComplexityKind.MethodParameterCount, iResult.ToString());

        m_possibleproblems.Add(problem);
      }
    }
    #endregion

    #region Miscellaneaous

    #region Dispose

    /// <summary>
    /// Releases the lists by dropping the references. Afterwards both properties return null, so
    /// callers must read the results before disposing.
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
    #endregion
    //
    // Obtain the current usages.
    //
    private   List<UsageInfo> m_usages;
    //
    // Obtain the current parameters.
    //
    private   List<ParamInfo> m_parameters;
    //
    // Obtain the local declarations.
    //
    private   List<LocalInfo> m_locals;
    //
    // Cope with problems.
    //
    private   List<Problem> m_problems;
    //
    // Cope with possible problems.
    //
    private   List<Problem> m_possibleproblems;
    //
    // Member information for the current method.
    //
    private   MemberInfo m_memberInfo;
    //
    // Flag indicating if we are inside an implementor method.
    //
    private   bool m_isImplementor;
    //
    // Flag indicating if we are inside an implementor method that do not belong to a 'overload' method.
    //
    private bool m_isImplementorWithoutOverloads;
    //
    // Flag indicating if we are inside an "InitializeComponent" method.
    //
    private bool m_isInitializeComponent;
    //
    // Flag indicating if we are inside an XAML "Connect" method.
    //
    private bool m_isXamlConnect;
  }
}
