/*
 * Estimates the cyclomatic complexity of the method whose parse tree the shared Grammar currently
 * holds, with one path for Visual Basic symbols and one for C# symbols. Each Compute method starts
 * at 1 and adds what its CountForSymbol helper finds for each statement symbol through
 * Grammar.FindAll. Conditional branches and loops add one plus the boolean operators in their
 * condition, and the other listed nodes add one each. Nothing here parses, so Grammar must already
 * hold the tree.
 */
using System;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	/// <summary>
	/// This class calculates the cyclomatic complexity of a method
	/// by counting the decision points (branches, loops, cases and
	/// boolean conditions) found in the parsed source of the method.
	/// </summary>
	internal class Cyclomatic
	{
        /// <summary>
        /// For example, one IfThenStatement whose condition holds one ConditionalAndOperator node,
        /// plus one ForStatement, gives 1 + (1 + 1) + 1 = 4.
        /// </summary>
        public int ComputeCyclomaticComplexity_VB()
        {
            int iChecks = 1;
            iChecks += CountForSymbol_VB("IfThenStatement");
            iChecks += CountForSymbol_VB("ElseIfStatement");
            iChecks += CountForSymbol_VB("ElseStatement");
            iChecks += CountForSymbol_VB("LineIfThenStatement");
            iChecks += CountForSymbol_VB("SelectStatement");
            iChecks += CountForSymbol_VB("CaseStatement");
            iChecks += CountForSymbol_VB("CaseElseStatement");
            iChecks += CountForSymbol_VB("DoLoopWhileUntilStatement");
            iChecks += CountForSymbol_VB("DoUntilLoopStatement");
            iChecks += CountForSymbol_VB("DoWhileLoopStatement");
            iChecks += CountForSymbol_VB("WhileStatement");
            iChecks += CountForSymbol_VB("ForEachStatement");
            iChecks += CountForSymbol_VB("ForStatement");
            return iChecks;
        }
        
        private int CountForSymbol_VB(string symbol)
        {
            int iChecks = 0;
            int iNodeExpr = 0;
            foreach (int iNode in Grammar.FindAll(symbol))
            {
                switch (symbol)
                {
                    case ("IfThenStatement"):
                    case ("ElseIfStatement"):
                    case ("LineIfThenStatement"):
                    case ("DoUntilLoopStatement"):
                    case ("DoWhileLoopStatement"):
                    case ("WhileStatement"):
                        // The node's default child is read as the condition expression, and its
                        // operators are added to the single branch counted by the + 1.
                        iNodeExpr = Grammar.GetChild(iNode);
                        iChecks += (CountSymbolConditions_VB(iNodeExpr) + 1);
                        break;
                    case ("DoLoopWhileUntilStatement"):
                        // This loop form keeps its condition after the body, so the last child is
                        // taken (children are numbered from 1) and then its own child is scanned.
                        iNodeExpr = Grammar.GetChild(iNode, Grammar.GetNumChildren(iNode));
                        iNodeExpr = Grammar.GetChild(iNodeExpr);
                        iChecks += (CountSymbolConditions_VB(iNodeExpr) + 1);
                        break;
                    default:
                        // Else, Select, Case, CaseElse, ForEach and For nodes add exactly one
                        // each, with no scan of any condition.
                        iChecks++;
                        break;
                }
            }
            return iChecks;
        }
        
        public int CountSymbolConditions_VB(int iNode)
        {
            int iChecks = 0;
            int iSymbol = Grammar.GetNodeSymbolID(iNode);
            // A node with any of these three operator symbol IDs adds one path, and the recursion
            // below visits every descendant, so nested operators are counted too.
            if (iSymbol == VB_SymbolID.InclusiveOrOperator)
            {
                iChecks++;
            }
            else if (iSymbol == VB_SymbolID.ExclusiveOrOperator)
            {
                iChecks++;
            }
            else if (iSymbol == VB_SymbolID.ConditionalAndOperator)
            {
                iChecks++;
            }
            // Children are numbered from 1, and a leaf has zero children, which ends the
            // recursion.
            for (int iChildNode = 1; (iChildNode <= Grammar.GetNumChildren(iNode)); iChildNode++)
            {
                iChecks += CountSymbolConditions_VB(Grammar.GetChild(iNode, iChildNode));
            }
            return iChecks;
        }

        public int ComputeCyclomaticComplexity_CSharp()
        {
            int iChecks = 1;
            iChecks += CountForSymbol_CSharp("if_statement");
            iChecks += CountForSymbol_CSharp("else_if_statement");
            iChecks += CountForSymbol_CSharp("else_statement");
            iChecks += CountForSymbol_CSharp("switch_statement");
            iChecks += CountForSymbol_CSharp("switch_label");
            iChecks += CountForSymbol_CSharp("while_statement");
            iChecks += CountForSymbol_CSharp("do_statement");
            iChecks += CountForSymbol_CSharp("foreach_statement");
            iChecks += CountForSymbol_CSharp("for_statement");
            return iChecks;
        }

        private int CountForSymbol_CSharp(string symbol)
        {
            int iChecks = 0;
            int iNodeExpr = 0;
            foreach (int iNode in Grammar.FindAll(symbol))
            {
                switch (symbol)
                {
                    case ("if_statement"):
                    case ("else_if_statement"):
                    case ("while_statement"):
                        iNodeExpr = Grammar.GetChild(iNode);
                        iChecks += (CountSymbolConditions_CSharp(iNodeExpr) + 1);
                        break;
                    case ("do_statement"):
                        // The do loop's condition follows its body, so the last child itself is
                        // scanned, without the extra step down that the VB form takes.
                        iNodeExpr = Grammar.GetChild(iNode, Grammar.GetNumChildren(iNode));
                        iChecks += (CountSymbolConditions_CSharp(iNodeExpr) + 1);
                        break;
                    default:
                        iChecks++;
                        break;
                }
            }
            return iChecks;
        }

        public int CountSymbolConditions_CSharp(int iNode)
        {
            // This path works on the node's text rather than its subtree, so every && or || in
            // that text counts, whatever its context.
            string s = Grammar.GetValue(iNode);
            int iDoubleAmp = Count(s, "&&");
            int iDoubleOr = Count(s, "||");
            return iDoubleAmp + iDoubleOr;
        }

        private int Count(string s, string substring)
        {
            string s1 = s;
            // Any # already present is blanked first so that it cannot act as a separator in the
            // split below.
            s1 = s1.Replace("#", " ");
            s1 = s1.Replace(substring, "#");
            // For "a && b && c" the text becomes "a # b # c", which splits into 3 parts and gives
            // 2; text with no match stays one part and gives 0.
            return s1.Split('#').Length - 1;
        }
	}
}
