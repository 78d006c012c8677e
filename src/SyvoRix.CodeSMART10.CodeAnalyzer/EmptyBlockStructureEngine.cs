/*
 * Finds control statements with no body in one parsed method and records each as a Problem for the
 * CodeComplexity category. The VB and C# entry points each run a fixed series of checks. Each
 * check asks the static Grammar for nodes of one kind by name, inspects their children or siblings
 * for a body, and hands the offending node to AddProblem with the keyword text. The checks read
 * nodes only through Grammar and pass ceX on to AddProblem alone, so the node indices come from
 * whatever tree Grammar holds when a method is processed.
 */
using System;
using System.Collections.Generic;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	/// <summary>
	/// Collects empty control blocks of one method as CodeComplexity problems; Problems grows with
	/// every call and is never cleared here.
	/// </summary>
	class EmptyBlockStructureEngine
    {
        List<Problem> m_problems;
        /// <summary>
        /// Returns the field itself, not a copy, so callers see problems added by later calls, and
        /// any change they make to the list shows up here too.
        /// </summary>
        public List<Problem> Problems
        {
            get { return m_problems; }
        }

        /// <summary>
        /// The list is created only here, so it lives as long as the engine and gathers the results
        /// of every method processed with it.
        /// </summary>
        public EmptyBlockStructureEngine()
        {
            m_problems = new List<Problem>();
        }

        /// <summary>
        /// Each check searches the whole tree on its own, and the call order sets the order in
        /// which problems land in the list: if, select case, while, do, for, try, with, synclock,
        /// using.
        /// </summary>
        public void MethodProcess_VB(EnvDTE.CodeElement ceX)
        {
            CheckEmptyBlockIf_VB(ceX);
            CheckEmptyCase_VB(ceX);
            CheckEmptyWhile_VB(ceX);
            CheckEmptyDo_VB(ceX);
            CheckEmptyFor_VB(ceX);
            CheckEmptyTry_VB(ceX);
            CheckEmptyWith_VB(ceX);
            CheckEmptySyncLock_VB(ceX);
            CheckEmptyUsing_VB(ceX);
        }

        /// <summary>
        /// Using, SyncLock, With and While share the generic test, where a Block child at any
        /// position means the body has content.
        /// </summary>
        private void CheckEmptyUsing_VB(EnvDTE.CodeElement ceX)
        {
            CheckIfChildIsBlock_VB(ceX, "UsingStatement", "using");
        }

        private void CheckEmptySyncLock_VB(EnvDTE.CodeElement ceX)
        {
            CheckIfChildIsBlock_VB(ceX, "SyncLockStatement", "synclock");
        }

        private void CheckEmptyWith_VB(EnvDTE.CodeElement ceX)
        {
            CheckIfChildIsBlock_VB(ceX, "WithStatement", "with");
        }

        private void CheckEmptyTry_VB(EnvDTE.CodeElement ceX)
        {
            // A Try with no Block as first or second child is reported as empty.
            List<int> tryDeclarations = Grammar.FindAll("TryStatement");
            foreach (int tryindex in tryDeclarations)
            {
                int block = Grammar.GetChild(tryindex);
                if (Grammar.GetNodeSymbolID(block) != VB_SymbolID.Block)
                {
                    // When the first child is not a Block, the second is tried, so a body in
                    // either of those two positions clears the Try part.
                    block = Grammar.GetChild(tryindex, 2);
                    if (Grammar.GetNodeSymbolID(block) != VB_SymbolID.Block)
                        AddProblem(ceX, tryindex, "try");
                }
               
                // Finally, when present, is the last child and is checked on its own.
                block = Grammar.GetChild(tryindex, Grammar.GetNumChildren(tryindex)-1);
                if (Grammar.GetNodeSymbolID(block) == VB_SymbolID.FinallyStatement)
                {
                    // The Finally part counts as empty when its first child is not a Block.
                    if (Grammar.GetNodeSymbolID(Grammar.GetChild(block)) != VB_SymbolID.Block)
                        AddProblem(ceX, block, "finally");
                }
            }
        }

        private void CheckEmptyFor_VB(EnvDTE.CodeElement ceX)
        {
            // Loops are found by their end marker; a Block just before it means the body has
            // content.
            List<int> forDeclarations = Grammar.FindAll("EndFor");
            foreach (int forindex in forDeclarations)
            {
                if (Grammar.GetNodeSymbolID(Grammar.GetPrevSibling(forindex)) != VB_SymbolID.Block)
                {
                    // The parent of the EndFor marker is the loop statement, which gives both the
                    // reported position and the choice between "for each" and "for".
                    int forStatement = Grammar.GetParent(forindex);
                    if (Grammar.GetNodeSymbolID(forStatement) == VB_SymbolID.ForEachStatement)
                        AddProblem(ceX, forStatement, "for each");
                    else
                        AddProblem(ceX, forStatement, "for");
                }
            }
        }

        private void CheckEmptyDo_VB(EnvDTE.CodeElement ceX)
        {
            List<int> doDeclarations = Grammar.FindAll("EndLoop");
            foreach (int doindex in doDeclarations)
            {
                // This uses the same marker test as For: the node before End Loop must be the
                // Block, and the marker's parent, the Do statement, is what gets reported.
                if (Grammar.GetNodeSymbolID(Grammar.GetPrevSibling(doindex)) != VB_SymbolID.Block)
                {
                    AddProblem(ceX, Grammar.GetParent(doindex), "do loop");
                }
            }
        }

        private void CheckEmptyWhile_VB(EnvDTE.CodeElement ceX)
        {
            CheckIfChildIsBlock_VB(ceX, "WhileStatement", "while");
        }

        private void CheckEmptyCase_VB(EnvDTE.CodeElement ceX)
        {
            List<int> CaseEmptyList = new List<int>();
            int CaseElseNode = 0;
            bool CaseEmpty = false;

            // Case nodes are read from the third child onward and the walk stops at the first node
            // that is neither Case nor Case Else.
            List<int> whileDeclarations = Grammar.FindAll("SelectStatement");
            foreach (int whileindex in whileDeclarations)
            {
                // The three state variables are reset for each Select, so one Select's Case Else
                // never decides the reporting for another.
                CaseEmptyList.Clear();
                CaseElseNode = 0;
                CaseEmpty = false;
                // For example, with five children under the Select, iStatement takes 2, 3 and 4,
                // so the last child is never examined.
                for (int iStatement = 2; iStatement <= Grammar.GetNumChildren(whileindex) - 1; iStatement++)
                {
                    int Statement = Grammar.GetChild(whileindex, iStatement);
                    int SymbolID = Grammar.GetNodeSymbolID(Statement);
                    if (SymbolID == VB_SymbolID.CaseStatement)
                    {
                        // A case with fewer than two children holds only its label, so it has no
                        // body.
                        if (Grammar.GetNumChildren(Statement) < 2)
                            CaseEmptyList.Add(Statement);
                    }
                    else if (SymbolID == VB_SymbolID.CaseElseStatement)
                    {
                        CaseElseNode = Statement;
                        // A Case Else has no label child to count, so zero children, not fewer
                        // than two, means it has no body.
                        CaseEmpty = (Grammar.GetNumChildren(Statement) == 0);
                    }
                    else
                        break;
                }

                // State is kept per Select statement, so empty cases are reported only when
                // this Select has a Case Else with a body.
                if (CaseElseNode != 0 && !CaseEmpty)
                {
                    // For example, Case 1 with no body, Case 2 with a body and a Case Else with a
                    // body report only Case 1. With no Case Else at all, nothing in this Select is
                    // reported.
                    foreach (int i in CaseEmptyList)  
                        AddProblem(ceX, i, "case");
                }
                // Uses non-short-circuit "&"; the result is the same as "&&" for these bools.
                if (Options.CodeComplexity.EmptyStructureBlocksReportDefaultCase && CaseElseNode != 0 & CaseEmpty)
                    AddProblem(ceX, CaseElseNode, "case else");
            }
        }

        private void CheckEmptyBlockIf_VB(EnvDTE.CodeElement ceX)
        {
            List<int> ifDeclarations = Grammar.FindAll("BlockIfStatement");
            foreach (int ifindex in ifDeclarations)
            {
                // The first child is the If part. With fewer than two children it holds its
                // condition but no body.
                int ifStatement = Grammar.GetChild(ifindex);
                if (Grammar.GetNumChildren(ifStatement) < 2)
                    AddProblem(ceX, ifStatement, "if");

                // Walks the ElseIf and Else parts that follow the If part, stopping at anything
                // else such as End If.
                for (int iStatement = 2; iStatement <= Grammar.GetNumChildren(ifindex); iStatement++)
                {
                    int Statement = Grammar.GetChild(ifindex, iStatement);
                    int SymbolID = Grammar.GetNodeSymbolID(Statement);
                    if (SymbolID == VB_SymbolID.ElseIfStatement)
                    {
                        // Like If, an ElseIf needs a second child for its body. The Else branch
                        // below has no condition, so any child at all counts as its body.
                        if (Grammar.GetNumChildren(Statement) < 2)
                            AddProblem(ceX, Statement, "elseif");
                    }
                    else if (SymbolID == VB_SymbolID.ElseStatement)
                    {
                        if (Grammar.GetNumChildren(Statement) == 0)
                            AddProblem(ceX, Statement, "else");
                    }
                    else
                        break;
                }
            }
        }

        private void AddProblem(EnvDTE.CodeElement ceX, int iNode, string sInfo)
        {
            // The problem range spans the keyword text, for "elseif" six columns from the node's
            // start.
            LocalInfo li = new LocalInfo(ceX, iNode, DeadCodeKind.None);
            li.EndLine = li.Line;
            li.EndCol = li.Col + sInfo.Length;

            // Every problem gets severity 1 in the CodeComplexity category.
            Problem problem = new Problem(li, CategoryKind.CodeComplexity, 1, sInfo);
            // Nothing checks for an existing entry before adding, so each call appends.
            m_problems.Add(problem);
        }

        /// <summary>
        /// Reports each matching statement that has no Block child at any position.
        /// </summary>
        private void CheckIfChildIsBlock_VB(EnvDTE.CodeElement ceX, string SearchString, string Info)
        {
            List<int> whileDeclarations = Grammar.FindAll(SearchString);
            foreach (int whileindex in whileDeclarations)
            {
                bool bBlockFound = false;
                // Children are scanned from index 1 up to the child count inclusive, and the scan
                // stops at the first Block found.
                for (int i = 1; i <= Grammar.GetNumChildren(whileindex); i++)
                {
                    int Statement = Grammar.GetChild(whileindex, i);
                    if (Grammar.GetNodeSymbolID(Statement) == VB_SymbolID.Block)
                    {
                        bBlockFound = true;
                        break;
                    }
                }
                // The whole statement node is reported, so the problem range starts where the
                // statement starts.
                if (!bBlockFound)
                    AddProblem(ceX, whileindex, Info);
            }
        }

        /// <summary>
        /// C# needs only two passes. One reports each empty block under its enclosing statement,
        /// and the other judges switch sections by their text.
        /// </summary>
        public void MethodProcess_CSharp(EnvDTE.CodeElement ceX)
        {
            CheckEmptyBlocks_CSharp(ceX);
            CheckEmptyCase_CSharp(ceX);
        }

        private void CheckEmptyCase_CSharp(EnvDTE.CodeElement ceX)
        {
            List<int> CaseEmptyList = new List<int>();
            int CaseElseNode = 0;
            bool CaseEmpty = false;

            // Only sections with exactly a label and one statement are checked; a body that is
            // just "break;" counts as empty.
            List<int> switchDeclarations = Grammar.FindAll("switch_section");
            // Sections are grouped by parent node, one switch statement each, so case and default
            // state never mixes between two switches in the same method. The Contains check keeps
            // each parent only once.
            List<int> switchParents = new List<int>();
            foreach (int isection in switchDeclarations)
            {
                if (!switchParents.Contains(Grammar.GetParent(isection)))
                    switchParents.Add(Grammar.GetParent(isection));
            }
            foreach (int iparent in switchParents)
            {
                CaseEmptyList.Clear();
                CaseElseNode = 0;
                CaseEmpty = false;
                // Every section is scanned again for each parent and filtered by parent, so the
                // work grows with the number of switches times all sections in the method.
                foreach (int iswitch in switchDeclarations)
                {
                    if (Grammar.GetParent(iswitch) == iparent && Grammar.GetNumChildren(iswitch) == 2)
                    {
                        int labelNode = Grammar.GetChild(iswitch);
                        // Node 0 stands for no child. Only the default branch checks for it before
                        // reading text.
                        int blockNode = Grammar.GetChild(iswitch, 2);
                        // The default label is recognised by exact text "default:"; any spacing before
                        // the colon is missed.
                        if (Grammar.GetValue(labelNode).Equals("default:"))
                        {
                            // If more than one section matched "default:", the last one seen would
                            // decide CaseElseNode and CaseEmpty.
                            CaseElseNode = iswitch;
                            if (blockNode == 0)
                                CaseEmpty = true;
                            else
                                CaseEmpty = Grammar.GetValue(blockNode).Equals("break;");
                        }
                        else
                        {
                            if (Grammar.GetValue(blockNode).Equals("break;"))
                                CaseEmptyList.Add(iswitch);
                        }
                    }
                }
                // For example, a switch with "case 1: break;" and a default whose single statement
                // is "Log();" reports case 1. If the default's body is "break;", case 1 is not
                // reported, and the default itself is reported only when the option is on.
                if (CaseElseNode != 0 && !CaseEmpty)
                {
                    foreach (int i in CaseEmptyList)
                        AddProblem(ceX, i, "case");
                }
                // The default section node, not the switch, is the node passed to AddProblem.
                if (Options.CodeComplexity.EmptyStructureBlocksReportDefaultCase && CaseElseNode != 0 & CaseEmpty)
                    AddProblem(ceX, CaseElseNode, "default");
            }
        }

        private void CheckEmptyBlocks_CSharp(EnvDTE.CodeElement ceX)
        {
            List<int> blocks = Grammar.FindAll("block");
            // Only blocks with zero children are considered. An empty block with no listed
            // statement above it walks up to node 0 and adds nothing.
            foreach (int iblock in blocks)
            {
                // An empty block is reported against its nearest enclosing control statement,
                // walking up until node 0.
                if (Grammar.GetNumChildren(iblock) == 0)
                {
                    //risalgo al primo parent
                    for (int parentBlock = Grammar.GetParent(iblock); parentBlock != 0; parentBlock = Grammar.GetParent(parentBlock))
                    {
                        // The first listed statement kind met on the way up wins. An empty block
                        // in a while inside an if is reported as "while", and a bare {} inside an
                        // if body is reported against that if.
                        int SymbolID = Grammar.GetNodeSymbolID(parentBlock);
                        if (SymbolID == CSharp_SymbolID.IfStatement)
                        {
                            AddProblem(ceX, (parentBlock), "if");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.ElseIfStatement)
                        {
                            // "else if" is seven characters, so its problem range is one column
                            // wider than the VB "elseif".
                            AddProblem(ceX, (parentBlock), "else if");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.ElseStatement)
                        {
                            AddProblem(ceX, (parentBlock), "else");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.WhileStatement)
                        {
                            AddProblem(ceX, (parentBlock), "while");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.DoStatement)
                        {
                            AddProblem(ceX, (parentBlock), "do");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.ForStatement)
                        {
                            AddProblem(ceX, (parentBlock), "for");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.ForEachStatement)
                        {
                            AddProblem(ceX, (parentBlock), "foreach");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.TryStatement)
                        {
                            AddProblem(ceX, (parentBlock), "try");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.CatchStatement)
                        {
                            // An empty catch is deliberately not reported, but still stops the
                            // walk so no outer statement is blamed.
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.FinallyStatement)
                        {
                            AddProblem(ceX, (parentBlock), "finally");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.CheckedStatement)
                        {
                            AddProblem(ceX, (parentBlock), "checked");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.UncheckedStatement)
                        {
                            AddProblem(ceX, (parentBlock), "unchecked");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.LockStatement)
                        {
                            AddProblem(ceX, (parentBlock), "lock");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.UsingStatement)
                        {
                            AddProblem(ceX, (parentBlock), "using");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.UnsafeStatement)
                        {
                            AddProblem(ceX, (parentBlock), "unsafe");
                            break;
                        }
                        else if (SymbolID == CSharp_SymbolID.FixedStatement)
                        {
                            AddProblem(ceX, (parentBlock), "fixed");
                            break;
                        }
                    }

                }
            }
        }

    }
}
