/*
 * Finds if and else-if conditions inside loops that read no name the loop changes, working on VB
 * or C# syntax trees held in the shared Grammar state. Each Process method gathers loop nodes
 * through LoopStatementEngine, the condition node of every if, and the nodes of assignment
 * targets, initialized declarations and call targets for the whole element. GetChangedVars then
 * keeps the nodes that fall in one loop's range and turns them into names. A condition is reported
 * unless some loop containing it changes a name the condition reads. Nothing here parses, so the
 * Grammar tree and the usages list must come from the same earlier parse of the element, because
 * node indexes are compared across them.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using EnvDTE;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    /// <summary>
    /// Reports an if or else if inside a loop when no variable its condition reads is changed
    /// inside that loop. Such a test gives the same result on every pass.
    /// </summary>
    class IndependentTestInLoopEngine
    {
        /// <summary>
        /// Filled only by the Process methods and never cleared, so problems from several Process
        /// calls on one instance pile up in this list.
        /// </summary>
        List<Problem> m_problems;

        public List<Problem> Problems
        {
            get { return m_problems; }
        }

        public IndependentTestInLoopEngine()
        {
            m_problems = new List<Problem>();
        }

        /// <summary>
        /// Builds a LoopStatementEngine for every node of the given loop symbol; each engine
        /// supplies BlockIndex and NextIndex, the node range later searched for ifs and changes,
        /// and VarNames for GetChangedVars.
        /// </summary>
        List<LoopStatementEngine> GetLoopData(string sLoopSymbolName, List<UsageInfo> usages)
        {
            List<LoopStatementEngine> retVal = new List<LoopStatementEngine>();

            // Loops without a body are skipped, because they cannot contain an if statement.
            List<int> iForIndexes = Grammar.FindAll(sLoopSymbolName);
            foreach (int iForIndex in iForIndexes)
            {
                LoopStatementEngine engine = new LoopStatementEngine(iForIndex, usages);
                if (engine.HasBody)
                {
                    retVal.Add(engine);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Returns the first child of each if node, which the rest of the class treats as the
        /// condition; the report later climbs back to the if node with GetParent.
        /// </summary>
        List<int> GetIfData_VB(string sIfSymbolName)
        {
            List<int> retVal = new List<int>();

            List<int> iIfIndexes = Grammar.FindAll(sIfSymbolName);
            foreach (int iIfIndex in iIfIndexes)
            {
                retVal.Add(Grammar.GetChild(iIfIndex));
            }

            return retVal;
        }

        /// <summary>
        /// Keeps only simple, concatenation and complex assignments and records the first child of
        /// the assignment node, whose text becomes a changed name in GetChangedVars; any other
        /// assignment symbol adds nothing.
        /// </summary>
        List<int> GetAssignmentData_VB()
        {
            List<int> retVal = new List<int>();
            List<int> aeIndexes = Grammar.FindAll("AssignmentExpression");
            foreach (int aeIndex in aeIndexes)
            {
                int assIndex = Grammar.GetChild(aeIndex);
                int idAss = Grammar.GetNodeSymbolID(assIndex);
                if (idAss == VB_SymbolID.SimpleAssignment || idAss == VB_SymbolID.ConcatenationAssignment || idAss == VB_SymbolID.ComplexAssignment)
                {
                    int firstPrimaryExpressionIndex = Grammar.GetChild(assIndex);
                    retVal.Add(firstPrimaryExpressionIndex);
                }
            }
            return retVal;
        }

        List<int> GetDeclarationData_VB()
        {
            List<int> retVal = new List<int>();
            List<int> viIndexes = Grammar.FindAll("VariableIdentifier");
            foreach (int viIndex in viIndexes)
            {
                // A VariableIdentifier is recorded only when its parent is a declarator or a Catch
                // statement; any other parent adds nothing.
                int parIndex = Grammar.GetParent(viIndex);
                if (Grammar.GetNodeSymbolID(parIndex) == VB_SymbolID.VariableDeclarator)
                {
                    // A VB declaration counts as a change if its last child is an initializer, or
                    // the name is followed by New. A Catch variable also counts.
                    if (Grammar.GetNodeSymbolID(Grammar.GetChild(parIndex, Grammar.GetNumChildren(parIndex))) == VB_SymbolID.VariableInitializer)
                    {
                        retVal.Add(viIndex);
                    }
                    else if (Grammar.GetNodeSymbolID(Grammar.GetNextSibling(viIndex)) == VB_SymbolID.NewTag)
                    {
                        retVal.Add(viIndex);
                    }
                }
                else if (Grammar.GetNodeSymbolID(parIndex) == VB_SymbolID.CatchStatement)
                {
                    retVal.Add(viIndex);
                }
            }

            return retVal;
        }

        /// <summary>
        /// The list holds if-condition nodes, not if statements. A condition is judged separately
        /// in each loop that contains it. Once any loop's variables explain it, the condition is
        /// removed from later checks.
        /// </summary>
        public void Process_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            // lIfStatements holds every condition node, currentProblematicIfStatements the
            // conditions to report, and originallyProblematicIfStatements the conditions some loop
            // has already explained.
            List<int> lIfStatements = new List<int>();
            List<int> currentProblematicIfStatements = new List<int>();
            List<int> originallyProblematicIfStatements = new List<int>();

            List<LoopStatementEngine> loops = new List<LoopStatementEngine>();
            // Each loop symbol is gathered separately, so loops are visited grouped by kind in
            // this order, not in source order.
            loops.AddRange(GetLoopData("ForStatement", usages));
            loops.AddRange(GetLoopData("ForEachStatement", usages));
            loops.AddRange(GetLoopData("WhileStatement", usages));
            loops.AddRange(GetLoopData("DoWhileLoopStatement", usages));

            // VB Do loops have several grammar forms, and each one is gathered on its own.
            loops.AddRange(GetLoopData("DoUntilLoopStatement", usages));
            loops.AddRange(GetLoopData("DoLoopWhileUntilStatement", usages));

            // With no loops, or no ifs, nothing can be reported.
            if (loops.Count == 0) return;

            // find if statements
            lIfStatements.AddRange(GetIfData_VB("LineIfThenStatement"));
            lIfStatements.AddRange(GetIfData_VB("IfThenStatement"));
            lIfStatements.AddRange(GetIfData_VB("ElseIfStatement"));
            if (lIfStatements.Count == 0) return;

            // These lists cover the whole element and are built once; GetChangedVars cuts them to
            // each loop's range, so one set serves every loop.
            List<int> assignments = GetAssignmentData_VB();
            List<int> declarations = GetDeclarationData_VB();
            List<int> calls = GetCallData_VB();

            foreach (LoopStatementEngine loop in loops)
            {
                // FindAllChildren keeps the conditions whose nodes lie between BlockIndex and
                // NextIndex, so a condition inside nested loops is picked by each of those loops.
                List<int> currentProblematicIfConditions = Grammar.FindAllChildren(loop.BlockIndex, loop.NextIndex, lIfStatements);
                if (currentProblematicIfConditions.Count == 0) continue;

                // Conditions an earlier loop already explained are dropped, so each condition is
                // judged only until the first loop that explains it.
                foreach (int index in originallyProblematicIfStatements)
                {
                    if (currentProblematicIfConditions.Contains(index))
                    {
                        currentProblematicIfConditions.Remove(index);
                    }
                }
                if (currentProblematicIfConditions.Count == 0) continue;

                // The names are worked out per loop only after it is known that the loop holds an
                // unexplained condition.
                List<string> varNames = GetChangedVars(loop, assignments, declarations, calls);

                foreach (int iCondition in currentProblematicIfConditions)
                {
                    bool bIsConditionOK = false;

                    // here we will look for "Me." ASISIDE usages. We'll check the whole condition
                    var usagesInCondition = usages.FindAll(delegate(UsageInfo usage) { if (Utils.IsChildOf(usage.NodeIndex, iCondition)) { if (usage.QualifiedString.Length == 0 || usage.QualifiedString == "Me") return true; else if (usage.QualifiedString == "*") { bIsConditionOK = true; return true; } } return false; });

                    // In VB the delegate sets bIsConditionOK while FindAll runs when it meets a
                    // usage whose qualified string is "*", so such a condition is taken as
                    // explained without name matching.
                    if (!bIsConditionOK)
                    {
                        foreach (UsageInfo usage in usagesInCondition)
                        {
                            // Names are compared with ==, which is ordinal and case-sensitive,
                            // also for VB. Example: condition x > 5 in a loop whose body holds x =
                            // x + 1 gives varNames containing "x", the usage x matches, and the
                            // condition is cleared.
                            foreach (string sVarName in varNames)
                            {
                                if (usage.Name == sVarName)
                                {
                                    bIsConditionOK = true;
                                    break;
                                }
                            }
                            if (bIsConditionOK) break;
                        }
                    }

                    // A cleared condition is recorded so later loops skip it and so the early
                    // break below can count it.
                    if (bIsConditionOK)
                    {
                        if (!originallyProblematicIfStatements.Contains(iCondition)) originallyProblematicIfStatements.Add(iCondition);
                        // A condition reported for an inner loop can still be cleared by an outer
                        // loop that changes its variables.
                        if (currentProblematicIfStatements.Contains(iCondition)) currentProblematicIfStatements.Remove(iCondition);
                    }
                    else
                    {
                        // The Contains check keeps each condition once, so a condition no loop
                        // explains is reported at most once even when several loops contain it.
                        if (!currentProblematicIfStatements.Contains(iCondition)) currentProblematicIfStatements.Add(iCondition);
                    }
                }
                // Every condition has been cleared, so the remaining loops cannot change the
                // result.
                if (originallyProblematicIfStatements.Count == lIfStatements.Count) break;
            }

            // Only conditions still here after all loops are reported; each message is the keyword
            // plus the condition text.
            foreach (int iCondition in currentProblematicIfStatements)
            {
                int ifIndex = Grammar.GetParent(iCondition);
                int ifNodeSymbolID = Grammar.GetNodeSymbolID(ifIndex);
                // If the parent is none of the three if symbols, s stays empty and the message
                // starts with a space.
                string s = string.Empty;
                int len = 0;
                if (ifNodeSymbolID == VB_SymbolID.IfThenStatement)
                {
                    s = "If";
                    len = 2;
                }
                else if (ifNodeSymbolID == VB_SymbolID.LineIfThenStatement)
                {
                    s = "If";
                    len = 2;
                }
                else if (ifNodeSymbolID == VB_SymbolID.ElseIfStatement)
                {
                    s = "ElseIf";
                    len = 6;
                }
                // Joins the VB line continuations " _" so the message fits on one line.
                s += " " + Grammar.GetValue(iCondition).Replace(" _" + Environment.NewLine, " ");

                // The location starts at the if node, not the condition, so the highlight begins
                // at the keyword.
                LocalInfo info = new LocalInfo(ceX, ifIndex, DeadCodeKind.None);
                if (len > 0)
                {
                    // len is the keyword length, so the highlight covers only "If" or "ElseIf". If
                    // the symbol is not one of these, len stays 0 and LocalInfo keeps its own
                    // span.
                    info.EndLine = info.Line;
                    info.EndCol = info.Col + len;
                }

                // The message text s is passed with the problem, such as If x > 5.
                Problem problem = new Problem(info, CategoryKind.Optimization, OptimizationKind.IndependentConditionInLoop, s);
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Collects the names that may change inside the loop: the loop's own variables, plus
        /// assignment targets, declarations and call targets found between BlockIndex and
        /// NextIndex. Names can repeat.
        /// </summary>
        static List<string> GetChangedVars(LoopStatementEngine loop, List<int> assignments, List<int> declarations, List<int> calls)
        {
            List<string> varNames = new List<string>();

            if (loop.VarNames.Count > 0) varNames.AddRange(loop.VarNames);

            // Assignment targets found inside the loop body are added by their source text.
            List<int> changedVars = Grammar.FindAllChildren(loop.BlockIndex, loop.NextIndex, assignments);
            foreach (int iVar in changedVars)
            {
                varNames.Add(Grammar.GetValue(iVar));
            }

            changedVars = Grammar.FindAllChildren(loop.BlockIndex, loop.NextIndex, declarations);
            foreach (int iVar in changedVars)
            {
                varNames.Add(Grammar.GetValue(iVar));
            }

            // Call targets count as changes, so a condition reading a name used as a call target
            // inside the loop is not reported.
            changedVars = Grammar.FindAllChildren(loop.BlockIndex, loop.NextIndex, calls);
            foreach (int iVar in changedVars)
            {
                varNames.Add(Grammar.GetValue(iVar));
            }

            return varNames;
        }

        /// <summary>
        /// Follows the same steps as Process_VB with C# symbols, but only unqualified and
        /// this-qualified usages are read, and a "*" qualifier sets nothing.
        /// </summary>
        public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            List<int> lIfStatements = new List<int>();
            List<int> currentProblematicIfStatements = new List<int>();
            List<int> originallyProblematicIfStatements = new List<int>();

            List<LoopStatementEngine> loops = new List<LoopStatementEngine>();
            loops.AddRange(GetLoopData("for_statement", usages));
            loops.AddRange(GetLoopData("foreach_statement", usages));
            loops.AddRange(GetLoopData("do_statement", usages));
            loops.AddRange(GetLoopData("while_statement", usages));
            if (loops.Count == 0) return;

            // find if statements
            lIfStatements.AddRange(GetIfData_CSharp("if_statement"));
            lIfStatements.AddRange(GetIfData_CSharp("else_if_statement"));
            if (lIfStatements.Count == 0) return;

            List<int> assignments = GetAssignmentData_CSharp();
            List<int> declarations = GetDeclarationData_CSharp();
            List<int> calls = GetCallData_CSharp();

            foreach (LoopStatementEngine loop in loops)
            {
                List<int> currentProblematicIfConditions = Grammar.FindAllChildren(loop.BlockIndex, loop.NextIndex, lIfStatements);
                if (currentProblematicIfConditions.Count == 0) continue;

                foreach (int index in originallyProblematicIfStatements)
                {
                    if (currentProblematicIfConditions.Contains(index))
                    {
                        currentProblematicIfConditions.Remove(index);
                    }
                }
                if (currentProblematicIfConditions.Count == 0) continue;

                List<string> varNames = GetChangedVars(loop, assignments, declarations, calls);

                foreach (int iCondition in currentProblematicIfConditions)
                {
                    bool bIsConditionOK = false;

                    // here we will look for "this." ASISIDE usages. We'll check the whole condition
                    var usagesInCondition = usages.FindAll(delegate(UsageInfo usage) { if (Utils.IsChildOf(usage.NodeIndex, iCondition)) { if (usage.QualifiedString.Length == 0 || usage.QualifiedString == "this") return true; } return false; });

                    // In this method the delegate never sets bIsConditionOK, so the name
                    // comparison always runs.
                    if (!bIsConditionOK)
                    {
                        foreach (UsageInfo usage in usagesInCondition)
                        {
                            foreach (string sVarName in varNames)
                            {
                                if (usage.Name == sVarName)
                                {
                                    bIsConditionOK = true;
                                    break;
                                }
                            }
                            if (bIsConditionOK) break;
                        }
                    }

                    if (bIsConditionOK)
                    {
                        if (!originallyProblematicIfStatements.Contains(iCondition)) originallyProblematicIfStatements.Add(iCondition);
                        if (currentProblematicIfStatements.Contains(iCondition)) currentProblematicIfStatements.Remove(iCondition);
                    }
                    else
                    {
                        if (!currentProblematicIfStatements.Contains(iCondition)) currentProblematicIfStatements.Add(iCondition);
                    }
                }
                if (originallyProblematicIfStatements.Count == lIfStatements.Count) break;
            }

            foreach (int iCondition in currentProblematicIfStatements)
            {
                int ifIndex = Grammar.GetParent(iCondition);
                int ifNodeSymbolID = Grammar.GetNodeSymbolID(ifIndex);
                string s = string.Empty;
                int len = 0;
                if (ifNodeSymbolID == CSharp_SymbolID.IfStatement)
                {
                    s = "if";
                    len = 2;
                }
                else if (ifNodeSymbolID == CSharp_SymbolID.ElseIfStatement)
                {
                    s = "else if";
                    len = 7;
                }
                // Newlines become spaces and the condition is wrapped in parentheses, e.g. if
                // (count > 0).
                s += " (" + Grammar.GetValue(iCondition).Replace(Environment.NewLine, " ") + ")";

                LocalInfo info = new LocalInfo(ceX, ifIndex, DeadCodeKind.None);
                if (len > 0)
                {
                    info.EndLine = info.Line;
                    // len is 2 for "if" and 7 for "else if", so the highlight ends right after the
                    // keyword.
                    info.EndCol = info.Col + len;
                }

                Problem problem = new Problem(info, CategoryKind.Optimization, OptimizationKind.IndependentConditionInLoop, s);
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Same as GetIfData_VB: the first child of each if node stands for its condition.
        /// </summary>
        IEnumerable<int> GetIfData_CSharp(string sIfSymbolName)
        {
            List<int> retVal = new List<int>();

            List<int> iIfIndexes = Grammar.FindAll(sIfSymbolName);
            foreach (int iIfIndex in iIfIndexes)
            {
                retVal.Add(Grammar.GetChild(iIfIndex));
            }

            return retVal;
        }

        /// <summary>
        /// Records declarations that give a value inside the body, such as int n = 0; their names
        /// count as changed.
        /// </summary>
        List<int> GetDeclarationData_CSharp()
        {
            List<int> retVal = new List<int>();

            List<int> viIndexes = Grammar.FindAll("variable_declarator");
            foreach (int viIndex in viIndexes)
            {
                // The declarator's grandparent must be a local variable declaration; any other
                // declarator, such as a field's, is skipped.
                int parIndex = Grammar.GetGrandParent(viIndex);
                if (Grammar.GetNodeSymbolID(parIndex) == CSharp_SymbolID.LocalVariableDeclaration)
                {
                    // Declarations in a for initializer run once before the loop, so they are not
                    // counted as changes inside it.
                    if (Grammar.GetNodeSymbolID(Grammar.GetParent(parIndex)) == CSharp_SymbolID.ForInitializer) continue;

                    // A second child that is an initializer means the name gets a value here; the
                    // first child, the name, is recorded, and int n; with no initializer adds
                    // nothing.
                    if (Grammar.GetNodeSymbolID(Grammar.GetChild(viIndex, 2)) == CSharp_SymbolID.VariableInitializer)
                    {
                        retVal.Add(Grammar.GetChild(viIndex));
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Records the call target of each invocation statement so that, through GetChangedVars, a
        /// name used as a call target inside a loop counts as changed.
        /// </summary>
        List<int> GetCallData_VB()
        {
            List<int> retVal = new List<int>();

            // get invocation statements
            List<int> idIndexes = Grammar.FindAll("InvocationStatement");
            foreach (int idIndex in idIndexes)
            {
                // Walks exactly five first-child levels down to the call target. The target is
                // kept only if the node reached is QualRefFirstTerm.
                int parIndex = Grammar.GetChild(idIndex);
                parIndex = Grammar.GetChild(parIndex);
                parIndex = Grammar.GetChild(parIndex);
                parIndex = Grammar.GetChild(parIndex);
                parIndex = Grammar.GetChild(parIndex);
                if (Grammar.GetNodeSymbolID(parIndex) == VB_SymbolID.QualRefFirstTerm)
                {
                    retVal.Add(parIndex);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Keeps a QualRefFirstTerm only when its ancestors from the grandparent upward are, in
        /// order, PrimaryExpression, Expression, StatementExpression, ExpressionStatement,
        /// Statement and EmbeddedStatement, so only a call written as a statement on its own
        /// qualifies.
        /// </summary>
        List<int> GetCallData_CSharp()
        {
            List<int> retVal = new List<int>();

            // get invocations as expression statements
            List<int> qrfIndexes = Grammar.FindAll("QualRefFirstTerm");
            // A failed check at any level drops the node, so each node is either kept once or
            // skipped.
            foreach (int qrfIndex in qrfIndexes)
            {
                int parIndex = Grammar.GetParent(qrfIndex);
                parIndex = Grammar.GetParent(parIndex);
                if (Grammar.GetNodeSymbolID(parIndex) == CSharp_SymbolID.PrimaryExpression)
                {
                    parIndex = Grammar.GetParent(parIndex);
                    if (Grammar.GetNodeSymbolID(parIndex) == CSharp_SymbolID.Expression)
                    {
                        parIndex = Grammar.GetParent(parIndex);
                        if (Grammar.GetNodeSymbolID(parIndex) == CSharp_SymbolID.StatementExpression)
                        {
                            parIndex = Grammar.GetParent(parIndex);
                            if (Grammar.GetNodeSymbolID(parIndex) == CSharp_SymbolID.ExpressionStatement)
                            {
                                parIndex = Grammar.GetParent(parIndex);
                                if (Grammar.GetNodeSymbolID(parIndex) == CSharp_SymbolID.Statement)
                                {
                                    parIndex = Grammar.GetParent(parIndex);
                                    if (Grammar.GetNodeSymbolID(parIndex) == CSharp_SymbolID.EmbeddedStatement)
                                    {
                                        retVal.Add(qrfIndex);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Collects the targets of compound assignments and of pre/post increment and decrement.
        /// For postfix forms the target is the sibling just before the operator.
        /// </summary>
        List<int> GetAssignmentData_CSharp()
        {
            List<int> retVal = new List<int>();

            // Only an assignment of this symbol whose first child is a primary expression is kept;
            // that child's text becomes a changed name in GetChangedVars.
            List<int> aeIndexes = Grammar.FindAll("concatenation_assignment");
            foreach (int coIndex in aeIndexes)
            {
                int assIndex = Grammar.GetChild(coIndex);
                if (Grammar.GetNodeSymbolID(assIndex) == CSharp_SymbolID.PrimaryExpression)
                {
                    retVal.Add(assIndex);
                }
            }

            // For the prefix forms the first child of the expression is recorded.
            aeIndexes = Grammar.FindAll("pre_increment_expression");
            foreach (int iIndex in aeIndexes)
            {
                retVal.Add(Grammar.GetChild(iIndex));
            }

            aeIndexes = Grammar.FindAll("pre_decrement_expression");
            foreach (int iIndex in aeIndexes)
            {
                retVal.Add(Grammar.GetChild(iIndex));
            }

            aeIndexes = Grammar.FindAll("post_increment_operator");
            foreach (int iIndex in aeIndexes)
            {
                retVal.Add(Grammar.GetPrevSibling(iIndex));
            }

            aeIndexes = Grammar.FindAll("post_decrement_operator");
            foreach (int iIndex in aeIndexes)
            {
                retVal.Add(Grammar.GetPrevSibling(iIndex));
            }

            return retVal;
        }
    }
}
