/*
 * Computes cyclomatic complexity for the tree loaded in Grammar as 1 plus a count for each
 * branching symbol. A conditional symbol adds one for itself plus one for each logical operator in
 * its condition. The VB path finds operators by recursing through the condition's nodes and
 * checking their symbol IDs. The C# path counts "&&" and "||" in the condition's source text.
 */
using System;
using System.Collections.Generic;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    internal class Cyclomatic
    {
        /// <summary>
        /// Else and CaseElse are counted as decisions too, so an If with an Else adds at least 2.
        /// </summary>
        public int ComputeCyclomaticComplexity_VB()
        {
            return 1 + CountForSymbol_VB("IfThenStatement") + CountForSymbol_VB("ElseIfStatement") +
                CountForSymbol_VB("ElseStatement") + CountForSymbol_VB("LineIfThenStatement") +
                CountForSymbol_VB("SelectStatement") + CountForSymbol_VB("CaseStatement") +
                CountForSymbol_VB("CaseElseStatement") + CountForSymbol_VB("DoLoopWhileUntilStatement") +
                CountForSymbol_VB("DoUntilLoopStatement") + CountForSymbol_VB("DoWhileLoopStatement") +
                CountForSymbol_VB("WhileStatement") + CountForSymbol_VB("ForEachStatement") + 
                CountForSymbol_VB("ForStatement");
        }

        /// <summary>
        /// Sums the contribution of every node matching symbol; each switch case reflects where
        /// that symbol keeps its condition among its children.
        /// </summary>
        private int CountForSymbol_VB(string symbol)
        {
            int ret = 0;
            int iCondition = 0;
            List<int> list = Grammar.FindAll(symbol);
            foreach (int iNode in list)
            {
                switch (symbol)
                {
                    case "IfThenStatement": //If Case
                    case "ElseIfStatement":
                    case "LineIfThenStatement":
                    case "DoUntilLoopStatement":
                    case "DoWhileLoopStatement":
                    case "WhileStatement":
                        iCondition = Grammar.GetChild(iNode);
                        ret += CountSymbolConditions_VB(iCondition) + 1;
                        break;
                    case "DoLoopWhileUntilStatement":
                        // Unlike the pre-tested loops, the condition is read from the first child
                        // of the last child.
                        iCondition = Grammar.GetChild(iNode, Grammar.GetNumChildren(iNode));
                        iCondition = Grammar.GetChild(iCondition);
                        ret += CountSymbolConditions_VB(iCondition) + 1;
                        break;
                    // Select, Case, CaseElse, ForEach and For nodes add exactly 1 each, without
                    // looking at any condition.
                    default:
                        ret += 1;
                        break;
                }
            }

            return ret;
        }

        /// <summary>
        /// Recurses through every descendant using 1-based child indexes and adds 1 for each
        /// matching operator node; a condition holding one InclusiveOrOperator and one
        /// ConditionalAndOperator adds 2.
        /// </summary>
        public int CountSymbolConditions_VB(int iNode)
        {
            int ret = 0;
            int nodeSymbolID = Grammar.GetNodeSymbolID(iNode);
            if (nodeSymbolID == VB_SymbolID.InclusiveOrOperator)
                ret++;
            else if (nodeSymbolID == VB_SymbolID.ExclusiveOrOperator)
                ret++;
            else if (nodeSymbolID == VB_SymbolID.ConditionalAndOperator)
                ret++;

            for (int i = 1; i <= Grammar.GetNumChildren(iNode); i++)
            {
                ret += CountSymbolConditions_VB(Grammar.GetChild(iNode, i));
            }

            return ret;
        }

        public int ComputeCyclomaticComplexity_CSharp()
        {
            return 1 + CountForSymbol_CSharp("if_statement") + CountForSymbol_CSharp("else_if_statement") + 
                CountForSymbol_CSharp("else_statement") + CountForSymbol_CSharp("switch_statement") + 
                CountForSymbol_CSharp("switch_label") + CountForSymbol_CSharp("while_statement") +
                CountForSymbol_CSharp("do_statement") + CountForSymbol_CSharp("foreach_statement") +
                CountForSymbol_CSharp("for_statement");
        }

        private int CountForSymbol_CSharp(string symbol)
        {
            int ret = 0;
            int iCondition = 0;
            List<int> list = Grammar.FindAll(symbol);
            foreach (int iNode in list)
            {
                switch (symbol)
                {
                    case "if_statement": //If Case
                    case "else_if_statement":
                    case "while_statement":
                        iCondition = Grammar.GetChild(iNode);
                        ret += CountSymbolConditions_CSharp(iCondition) + 1;
                        break;
                    // A do_statement keeps its condition as the last child, after the body.
                    case "do_statement":
                        iCondition = Grammar.GetChild(iNode, Grammar.GetNumChildren(iNode));
                        ret += CountSymbolConditions_CSharp(iCondition) + 1;
                        break;
                    // switch_statement, switch_label, else_statement, foreach_statement and
                    // for_statement add 1 each, whatever their condition.
                    default:
                        ret += 1;
                        break;
                }
            }

            return ret;
        }

        /// <summary>
        /// Counts operators in the node's text, not in the tree: splitting on a token yields one
        /// more piece than its occurrences. For "a &amp;&amp; b || c", each split gives two pieces,
        /// so this returns 2 and the enclosing if contributes 3.
        /// </summary>
        public int CountSymbolConditions_CSharp(int iNode)
        {
            string s = Grammar.GetValue(iNode);
            int andcount = s.Split(new string[]{"&&"}, StringSplitOptions.None).Length - 1;
            int orCount = s.Split(new string[] { "||" }, StringSplitOptions.None).Length - 1;

            return andcount + orCount;
        }
    }
}
