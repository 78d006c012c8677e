/*
 * Finds if and else-if conditions inside loops that read none of the names the loop changes, and
 * records each one as an Optimization problem of kind IndependentConditionInLoop. Process_VB and
 * Process_CSharp follow the same steps with language-specific grammar symbols. Each collects the
 * loops that have a body, the condition nodes, and the nodes that count as changes: assignment
 * targets, initialized declarations and the first terms of calls. It then compares the names used
 * in each nested condition with each enclosing loop's changed names. All nodes are integer indices
 * into the shared Grammar parse tree, so that tree must hold the parsed code of ceX when a Process
 * method runs. Problems accumulates across calls on the same instance.
 */
using System;
using System.Collections.Generic;
using EnvDTE;
using EnvDTE80;
using VSLangProj;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    internal class IndependentTestInLoopEngine
    {
        /// <summary>
        /// Problems found so far. This class never clears the list, so repeated Process calls
        /// append to it.
        /// </summary>
        private List<Problem> m_problems;

        public List<Problem> Problems
        {
            get{ return m_problems; }
        }

        public IndependentTestInLoopEngine()
        {
            m_problems = new List<Problem>();
        }


        /// <summary>
        /// Builds one LoopStatementEngine for each node with the given loop symbol. Loops without a
        /// body are skipped, because they contain no conditions to check.
        /// </summary>
        private List<LoopStatementEngine> GetLoopData(string sLoopSymbolName, List<UsageInfo> usages)
        {
            List<LoopStatementEngine> loops = new List<LoopStatementEngine>();
            foreach (int loopIndex in Grammar.FindAll(sLoopSymbolName))
            {
                LoopStatementEngine loop = new LoopStatementEngine(loopIndex, usages);
                if (loop.HasBody)
                {
                    loops.Add(loop);
                }
            }

            return loops;
        }

        /// <summary>
        /// Takes the first child of each if-type node as its condition. Reporting later gets back
        /// to the statement through GetParent.
        /// </summary>
        private List<int> GetIfData_VB(string sIfSymbolName)
        {
            List<int> ifs = new List<int>();
            foreach (int ifIndex in Grammar.FindAll(sIfSymbolName))
            {
                ifs.Add(Grammar.GetChild(ifIndex));
            }

            return ifs;
        }

        /// <summary>
        /// Collects the target of each simple, concatenation or complex assignment. The
        /// AssignmentExpression's first child is the assignment node, and that node's first child
        /// is the variable being assigned.
        /// </summary>
        private List<int> GetAssignmentData_VB()
        {
            List<int> assignments = new List<int>();
            foreach (int index in Grammar.FindAll("AssignmentExpression"))
            {
                int childIndex = Grammar.GetChild(index);
                int symbolID = Grammar.GetNodeSymbolID(childIndex);
                if (symbolID == VB_SymbolID.SimpleAssignment || symbolID == VB_SymbolID.ConcatenationAssignment || symbolID == VB_SymbolID.ComplexAssignment)
                {
                    int variableIndex = Grammar.GetChild(childIndex);
                    assignments.Add(variableIndex);
                }
            }

            return assignments;
        }

        /// <summary>
        /// A VariableIdentifier counts as changed when its declarator's last child (found through
        /// GetNumChildren) is a VariableInitializer, or when the identifier is followed by a New
        /// tag. A Catch statement's variable always counts. Declarations with neither are left out.
        /// </summary>
        private List<int> GetDeclarationData_VB()
        {
            List<int> declarations = new List<int>();
            foreach (int index in Grammar.FindAll("VariableIdentifier"))
            {
                int parent = Grammar.GetParent(index);
                if (Grammar.GetNodeSymbolID(parent) == VB_SymbolID.VariableDeclarator)
                {
                    if (Grammar.GetNodeSymbolID(Grammar.GetChild(parent, Grammar.GetNumChildren(parent))) == VB_SymbolID.VariableInitializer)
                    {
                        declarations.Add(index);
                    }
                    else if (Grammar.GetNodeSymbolID(Grammar.GetNextSibling(index)) == VB_SymbolID.NewTag)
                    {
                        declarations.Add(index);
                    }
                }
                else if (Grammar.GetNodeSymbolID(parent) == VB_SymbolID.CatchStatement)
                {
                    declarations.Add(index);
                }
            }

            return declarations;
        }

        /// <summary>
        /// ifList holds conditions shown to depend on a changed name in some loop; ifCasesToRemove
        /// holds those found independent so far. A condition is rechecked for each enclosing loop
        /// until one loop proves it dependent, which moves it out of ifCasesToRemove for good. A
        /// condition is therefore reported only if no checked loop makes it dependent.
        /// </summary>
        public void Process_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            List<int> conditions = new List<int>();
            List<int> ifList = new List<int>();
            List<int> ifCasesToRemove = new List<int>();

            List<LoopStatementEngine> loops = new List<LoopStatementEngine>();
            loops.AddRange(GetLoopData("ForStatement", usages));
            loops.AddRange(GetLoopData("ForEachStatement", usages));
            loops.AddRange(GetLoopData("WhileStatement", usages));
            loops.AddRange(GetLoopData("DoWhileLoopStatement", usages));
            loops.AddRange(GetLoopData("DoUntilLoopStatement", usages));
            loops.AddRange(GetLoopData("DoLoopWhileUntilStatement", usages));
            // With no loops or no conditions there is nothing to compare, so the method returns
            // before gathering anything else.
            if (loops.Count == 0)
            {
                return;
            }

            conditions.AddRange(GetIfData_VB("LineIfThenStatement"));
            conditions.AddRange(GetIfData_VB("IfThenStatement"));
            conditions.AddRange(GetIfData_VB("ElseIfStatement"));
            if (conditions.Count == 0)
            {
                return;
            }

            List<int> assignments = GetAssignmentData_VB();
            List<int> declarations = GetDeclarationData_VB();
            List<int> calls = GetCallData_VB();

            foreach (LoopStatementEngine loop in loops)
            {
                // Keeps only the condition nodes that lie between the loop's BlockIndex and
                // NextIndex.
                List<int> ifsInLoop = Grammar.FindAllChildren(loop.BlockIndex, loop.NextIndex, conditions);
                if (ifsInLoop.Count == 0)
                {
                    continue;
                }

                // Conditions already proven dependent are not checked again.
                foreach (int ifIndex in ifList)
                {
                    if (ifsInLoop.Contains(ifIndex))
                    {
                        ifsInLoop.Remove(ifIndex);
                    }
                }

                if (ifsInLoop.Count == 0)
                {
                    continue;
                }

                // The changed names are computed once per loop and shared by all of its
                // conditions.
                List<string> sChangedVars = GetChangedVars(loop, assignments, declarations, calls);
                foreach (int iCondition in ifsInLoop)
                {
                    bool bIsConditionOK = false;
                    // Collects usages inside the condition that are unqualified or qualified by
                    // Me; only these can match a changed local name. A usage qualified with "*"
                    // marks the condition dependent at once, and other qualified usages are
                    // ignored.
                    List<UsageInfo> usagesCondition = usages.FindAll(delegate(UsageInfo usage)
                    {
                        if (Utils.IsChildOf(usage.NodeIndex, iCondition))
                        {
                            if (usage.QualifiedString.Length == 0 || usage.QualifiedString == "Me")
                            {
                                return true;
                            }
                            else if (usage.QualifiedString == "*")
                            {
                                bIsConditionOK = true;
                                return true;
                            }
                        }

                        return false;
                    });

                    // The condition is dependent if any collected usage's Name exactly equals a
                    // changed name. For example, with changed names {"i", "total"} and the
                    // condition "i < n" using i and n, the match on i makes it dependent.
                    if (!bIsConditionOK)
                    {
                        foreach (UsageInfo usageCondition in usagesCondition)
                        {
                            foreach (string sVar in sChangedVars)
                            {
                                if (usageCondition.Name == sVar)
                                {
                                    bIsConditionOK = true;
                                    break;
                                }
                            }

                            if (bIsConditionOK)
                            {
                                break;
                            }
                        }
                    }

                    if (bIsConditionOK)
                    {
                        if (!ifList.Contains(iCondition))
                        {
                            ifList.Add(iCondition);
                        }
                        if (ifCasesToRemove.Contains(iCondition))
                        {
                            ifCasesToRemove.Remove(iCondition);
                        }
                    }
                    else
                    {
                        if (!ifCasesToRemove.Contains(iCondition))
                        {
                            ifCasesToRemove.Add(iCondition);
                        }
                    }
                }
                
                // Once every condition has been proven dependent, no later loop can produce a
                // report, so the loop scan stops early.
                if (ifList.Count == conditions.Count)
                {
                    break;
                }
            }

            // Reports each remaining independent condition at its statement, which is the parent
            // of the condition node. len is the keyword's length, so the highlight covers only the
            // keyword: an If at column 13 gets EndCol 15. If the parent is none of the three
            // statement kinds, the text prefix is empty and the range is left unchanged.
            foreach (int ifIndex in ifCasesToRemove)
            {
                int parentIndex = Grammar.GetParent(ifIndex);
                int symbolID = Grammar.GetNodeSymbolID(parentIndex);

                string sIfText = string.Empty;
                int len = 0;
                if (symbolID == VB_SymbolID.IfThenStatement)
                {
                    sIfText = "If";
                    len = 2;
                }
                else if (symbolID == VB_SymbolID.LineIfThenStatement)
                {
                    sIfText = "If";
                    len = 2;
                }
                else if (symbolID == VB_SymbolID.ElseIfStatement)
                {
                    sIfText = "ElseIf";
                    len = 6;
                }

                // The message is the keyword followed by the condition's source, with each VB line
                // continuation (" _" plus a newline) joined into a single space, giving for
                // example "If x > 0".
                string sCondition = sIfText + " " + Grammar.GetValue(ifIndex).Replace(" _" + System.Environment.NewLine, " ");

                LocalInfo info = new LocalInfo(ceX, parentIndex, DeadCodeKind.None);

                if (len > 0)
                {
                    info.EndLine = info.Line;
                    info.EndCol = info.Col + len;
                }

                Problem problem = new Problem(info, CategoryKind.Optimization, (int)OptimizationKind.IndependentConditionInLoop, sCondition);
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Gathers the loop's own VarNames, then the source text of each assignment target,
        /// initialized declaration and call first term found inside the loop. Duplicates are kept;
        /// the list is only searched, so they do no harm.
        /// </summary>
        private static List<string> GetChangedVars(LoopStatementEngine loop, List<int> assignments, List<int> declarations, List<int> calls)
        {
            List<string> changedEntities = new List<string>();
            if (loop.VarNames.Count > 0)
            {
                changedEntities.AddRange(loop.VarNames);
            }

            List<int> assignmentsInLoop = Grammar.FindAllChildren(loop.BlockIndex, loop.NextIndex, assignments);
            foreach (int index in assignmentsInLoop)
            {
                changedEntities.Add(Grammar.GetValue(index));
            }

            List<int> declarationsInLoop = Grammar.FindAllChildren(loop.BlockIndex, loop.NextIndex, declarations);
            foreach (int index in declarationsInLoop)
            {
                changedEntities.Add(Grammar.GetValue(index));
            }

            List<int> callsInLoop = Grammar.FindAllChildren(loop.BlockIndex, loop.NextIndex, calls);
            foreach (int index in callsInLoop)
            {
                changedEntities.Add(Grammar.GetValue(index));
            }
            
            return changedEntities;
        }

        /// <summary>
        /// Follows the same steps as Process_VB with C# grammar symbols. Usages inside a condition
        /// are collected when they are unqualified or qualified with "this".
        /// </summary>
        public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            List<int> conditions = new List<int>();
            List<int> ifList = new List<int>();
            List<int> ifCasesToRemove = new List<int>();

            List<LoopStatementEngine> loops = new List<LoopStatementEngine>();
            loops.AddRange(GetLoopData("for_statement", usages));
            loops.AddRange(GetLoopData("foreach_statement", usages));
            loops.AddRange(GetLoopData("do_statement", usages));
            loops.AddRange(GetLoopData("while_statement", usages));
            if (loops.Count == 0)
            {
                return;
            }

            conditions.AddRange(GetIfData_CSharp("if_statement"));
            conditions.AddRange(GetIfData_CSharp("else_if_statement"));
            if (conditions.Count == 0)
            {
                return;
            }

            List<int> assignments = GetAssignmentData_CSharp();
            List<int> declarations = GetDeclarationData_CSharp();
            List<int> calls = GetCallData_CSharp();

            foreach (LoopStatementEngine loop in loops)
            {
                List<int> ifsInLoop = Grammar.FindAllChildren(loop.BlockIndex, loop.NextIndex, conditions);
                if (ifsInLoop.Count == 0)
                {
                    continue;
                }

                foreach (int ifIndex in ifList)
                {
                    if (ifsInLoop.Contains(ifIndex))
                    {
                        ifsInLoop.Remove(ifIndex);
                    }
                }

                if (ifsInLoop.Count == 0)
                {
                    continue;
                }

                List<string> sChangedVars = GetChangedVars(loop, assignments, declarations, calls);
                foreach (int iCondition in ifsInLoop)
                {
                    bool bIsConditionOK = false;
                    List<UsageInfo> usagesCondition = usages.FindAll(delegate(UsageInfo usage)
                    {
                        if (Utils.IsChildOf(usage.NodeIndex, iCondition))
                        {
                            if (usage.QualifiedString.Length == 0 || usage.QualifiedString == "this")
                            {
                                return true;
                            }
                        }

                        return false;
                    });

                    if (!bIsConditionOK)
                    {
                        foreach (UsageInfo usageCondition in usagesCondition)
                        {
                            foreach (string sVar in sChangedVars)
                            {
                                if (usageCondition.Name == sVar)
                                {
                                    bIsConditionOK = true;
                                    break;
                                }
                            }

                            if (bIsConditionOK)
                            {
                                break;
                            }
                        }
                    }

                    if (bIsConditionOK)
                    {
                        if (!ifList.Contains(iCondition))
                        {
                            ifList.Add(iCondition);
                        }
                        if (ifCasesToRemove.Contains(iCondition))
                        {
                            ifCasesToRemove.Remove(iCondition);
                        }
                    }
                    else
                    {
                        if (!ifCasesToRemove.Contains(iCondition))
                        {
                            ifCasesToRemove.Add(iCondition);
                        }
                    }
                }

                if (ifList.Count == conditions.Count)
                {
                    break;
                }
            }

            foreach (int ifIndex in ifCasesToRemove)
            {
                int parentIndex = Grammar.GetParent(ifIndex);
                int symbolID = Grammar.GetNodeSymbolID(parentIndex);

                string sIfText = string.Empty;
                int len = 0;
                // len is the keyword's length ("if" is 2, "else if" is 7), so the highlight covers
                // only the keyword.
                if (symbolID == CSharp_SymbolID.IfStatement)
                {
                    sIfText = "if";
                    len = 2;
                }
                else if (symbolID == CSharp_SymbolID.ElseIfStatement)
                {
                    sIfText = "else if";
                    len = 7;
                }

                // The condition text is joined onto one line and wrapped in parentheses after the
                // keyword, giving for example "else if (a == b)".
                string sCondition = sIfText + " (" + Grammar.GetValue(ifIndex).Replace(System.Environment.NewLine, " ") + ")";

                LocalInfo info = new LocalInfo(ceX, parentIndex, DeadCodeKind.None);

                if (len > 0)
                {
                    info.EndLine = info.Line;
                    info.EndCol = info.Col + len;
                }

                Problem problem = new Problem(info, CategoryKind.Optimization, (int)OptimizationKind.IndependentConditionInLoop, sCondition);
                m_problems.Add(problem);
            }
        }

        /// <summary>
        /// Takes the first child of each if-type node as its condition, as the VB version does.
        /// </summary>
        private IEnumerable<int> GetIfData_CSharp(string sIfSymbolName)
        {
            List<int> ifs = new List<int>();
            foreach (int ifIndex in Grammar.FindAll(sIfSymbolName))
            {
                ifs.Add(Grammar.GetChild(ifIndex));
            }

            return ifs;
        }

        /// <summary>
        /// Counts locals from declaration statements that have an initializer, recognized by the
        /// declarator's second child being a VariableInitializer. Declarations whose enclosing
        /// declaration sits in a for initializer are skipped. The declarator's first child is
        /// recorded.
        /// </summary>
        private List<int> GetDeclarationData_CSharp()
        {
            List<int> declarations = new List<int>();
            foreach (int index in Grammar.FindAll("variable_declarator"))
            {
                int grandParent = Grammar.GetGrandParent(index);
                if (Grammar.GetNodeSymbolID(grandParent) == CSharp_SymbolID.LocalVariableDeclaration)
                {
                    if (Grammar.GetNodeSymbolID(Grammar.GetParent(grandParent)) != CSharp_SymbolID.ForInitializer)
                    {
                        int child = Grammar.GetChild(index, 2);
                        if (Grammar.GetNodeSymbolID(child) == CSharp_SymbolID.VariableInitializer)
                        {
                            declarations.Add(Grammar.GetChild(index));
                        }
                    }
                }
            }

            return declarations;
        }

        /// <summary>
        /// Follows the first-child chain five levels down from each InvocationStatement. The call
        /// is counted only when that node is a QualRefFirstTerm, and that term is recorded.
        /// </summary>
        private List<int> GetCallData_VB()
        {
            List<int> calls = new List<int>();
            foreach (int index in Grammar.FindAll("InvocationStatement"))
            {
                int child1 = Grammar.GetChild(index);
                int child2 = Grammar.GetChild(child1);
                int child3 = Grammar.GetChild(child2);
                int child4 = Grammar.GetChild(child3);
                int child5 = Grammar.GetChild(child4);
                if (Grammar.GetNodeSymbolID(child5) == VB_SymbolID.QualRefFirstTerm)
                {
                    calls.Add(child5);
                }
            }

            return calls;
        }

        /// <summary>
        /// Keeps a QualRefFirstTerm only when the ancestors above its grandparent run, in order,
        /// PrimaryExpression, Expression, StatementExpression, ExpressionStatement, Statement and
        /// EmbeddedStatement. Any other chain is not counted as a call.
        /// </summary>
        private List<int> GetCallData_CSharp()
        {
            List<int> calls = new List<int>();
            foreach (int index in Grammar.FindAll("QualRefFirstTerm"))
            {
                int parent = Grammar.GetParent(index);
                parent = Grammar.GetParent(parent);
                if (Grammar.GetNodeSymbolID(parent) == CSharp_SymbolID.PrimaryExpression)
                {
                    parent = Grammar.GetParent(parent);
                    if (Grammar.GetNodeSymbolID(parent) == CSharp_SymbolID.Expression)
                    {
                        parent = Grammar.GetParent(parent);
                        if (Grammar.GetNodeSymbolID(parent) == CSharp_SymbolID.StatementExpression)
                        {
                            parent = Grammar.GetParent(parent);
                            if (Grammar.GetNodeSymbolID(parent) == CSharp_SymbolID.ExpressionStatement)
                            {
                                parent = Grammar.GetParent(parent);
                                if (Grammar.GetNodeSymbolID(parent) == CSharp_SymbolID.Statement)
                                {
                                    parent = Grammar.GetParent(parent);
                                    if (Grammar.GetNodeSymbolID(parent) == CSharp_SymbolID.EmbeddedStatement)
                                    {
                                        calls.Add(index);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            return calls;
        }

        /// <summary>
        /// Collects changed targets from four sources: the first child of each
        /// concatenation_assignment when that child is a PrimaryExpression, the first child of each
        /// pre-increment or pre-decrement, and the node just before each post-increment or
        /// post-decrement operator.
        /// </summary>
        private List<int> GetAssignmentData_CSharp()
        {
            List<int> assignments = new List<int>();
            foreach (int index in Grammar.FindAll("concatenation_assignment"))
            {
                int child = Grammar.GetChild(index);
                int symbolID = Grammar.GetNodeSymbolID(child);
                if (symbolID == CSharp_SymbolID.PrimaryExpression)
                {
                    assignments.Add(child);
                }
            }

            foreach (int index in Grammar.FindAll("pre_increment_expression"))
            {
                assignments.Add(Grammar.GetChild(index));
            }

            foreach (int index in Grammar.FindAll("pre_decrement_expression"))
            {
                assignments.Add(Grammar.GetChild(index));
            }

            foreach (int index in Grammar.FindAll("post_increment_operator"))
            {
                assignments.Add(Grammar.GetPrevSibling(index));
            }

            foreach (int index in Grammar.FindAll("post_decrement_operator"))
            {
                assignments.Add(Grammar.GetPrevSibling(index));
            }

            return assignments;
        }
    }
}
