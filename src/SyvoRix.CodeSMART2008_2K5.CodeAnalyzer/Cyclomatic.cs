/*
 * Computes a cyclomatic complexity figure over the tree the static Grammar currently holds,
 * starting at 1 and adding one per branching construct plus one per logical operator found in
 * conditions. Each Compute method passes a fixed list of grammar symbol names to its language's
 * CountForSymbol, which visits every node of that symbol. The VB path counts operator nodes by
 * recursing through the condition subtree. The C# path counts "&&" and "||" in the condition's
 * text instead. Callers must pick the method matching the language of the loaded tree.
 */
using System;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    class Cyclomatic
    {
        /// <summary>
        /// Worked example: a body with one If whose condition holds one ConditionalAndOperator node
        /// and one ElseStatement gives 1 + (1 + 1) + 1 = 4.
        /// </summary>
        public int ComputeCyclomaticComplexity_VB()
        {
            int iCyclomatic = 1;    // Static complexity

            iCyclomatic += CountForSymbol_VB("IfThenStatement");
            iCyclomatic += CountForSymbol_VB("ElseIfStatement");
            iCyclomatic += CountForSymbol_VB("ElseStatement");
            iCyclomatic += CountForSymbol_VB("LineIfThenStatement");

            iCyclomatic += CountForSymbol_VB("SelectStatement");
            iCyclomatic += CountForSymbol_VB("CaseStatement");
            iCyclomatic += CountForSymbol_VB("CaseElseStatement");

            iCyclomatic += CountForSymbol_VB("DoLoopWhileUntilStatement");
            iCyclomatic += CountForSymbol_VB("DoUntilLoopStatement");
            iCyclomatic += CountForSymbol_VB("DoWhileLoopStatement");
            iCyclomatic += CountForSymbol_VB("WhileStatement");

            iCyclomatic += CountForSymbol_VB("ForEachStatement");
            iCyclomatic += CountForSymbol_VB("ForStatement");

            return iCyclomatic;
        }

        /// <summary>
        /// The switch tests the symbol name, not the node, so every node found in one call takes
        /// the same branch.
        /// </summary>
        private int CountForSymbol_VB(string symbol)
        {
            int count = 0;
            int conditionIndex = 0;
            foreach (int index in Grammar.FindAll(symbol))
            {
                switch (symbol)
                {
                    case "IfThenStatement":
                    case "ElseIfStatement":
                    case "LineIfThenStatement":
                    case "DoUntilLoopStatement":
                    case "DoWhileLoopStatement":
                    case "WhileStatement":
                        // The single-argument GetChild result is treated as the condition; the
                        // statement counts 1 plus every operator node under it.
                        conditionIndex = Grammar.GetChild(index);
                        count += CountSymbolConditions_VB(conditionIndex);
                        count++;
                        break;

                    case "DoLoopWhileUntilStatement":
                        // Child positions run from 1 to GetNumChildren, as the recursive loop
                        // below uses them, so this selects the last child; the condition is one
                        // level further down.
                        conditionIndex = Grammar.GetChild(index, Grammar.GetNumChildren(index));
                        conditionIndex = Grammar.GetChild(conditionIndex);
                        count += CountSymbolConditions_VB(conditionIndex);
                        count++;
                        break;

                    // Else, Select, Case and For/ForEach nodes add a flat 1 with no condition
                    // inspection.
                    default:
                        count++;
                        break;
                }
            }

            return count;
        }

        /// <summary>
        /// Counts the node itself and every descendant that is an inclusive-or, exclusive-or or
        /// conditional-and operator, so a condition with two such nodes anywhere in its subtree
        /// adds 2.
        /// </summary>
        public int CountSymbolConditions_VB(int iNode)
        {
            int iComplexity = 0;
            int iSymbolID = Grammar.GetNodeSymbolID(iNode);

            if (iSymbolID == VB_SymbolID.InclusiveOrOperator)
                iComplexity++;
            else if (iSymbolID == VB_SymbolID.ExclusiveOrOperator)
                iComplexity++;
            else if (iSymbolID == VB_SymbolID.ConditionalAndOperator)
                iComplexity++;

            // Add if any child is AND or OR
            for (int i = 1; i <= Grammar.GetNumChildren(iNode); i++)
                iComplexity += this.CountSymbolConditions_VB(Grammar.GetChild(iNode, i));

            return iComplexity;
        }

        public int ComputeCyclomaticComplexity_CSharp()
        {
            int iCyclomatic = 1;    // Static complexity

            iCyclomatic += CountForSymbol_CSharp("if_statement");
            iCyclomatic += CountForSymbol_CSharp("else_if_statement");
            iCyclomatic += CountForSymbol_CSharp("else_statement");

            iCyclomatic += CountForSymbol_CSharp("switch_statement");
            iCyclomatic += CountForSymbol_CSharp("switch_label");
            
            iCyclomatic += CountForSymbol_CSharp("while_statement");
            iCyclomatic += CountForSymbol_CSharp("do_statement");

            iCyclomatic += CountForSymbol_CSharp("foreach_statement");
            iCyclomatic += CountForSymbol_CSharp("for_statement");

            return iCyclomatic;
        }

        private int CountForSymbol_CSharp(string symbol)
        {
            int count = 0;
            int conditionIndex = 0;
            foreach (int index in Grammar.FindAll(symbol))
            {
                switch (symbol)
                {
                    case "if_statement":
                    case "else_if_statement":
                    case "while_statement":
                        conditionIndex = Grammar.GetChild(index);
                        count += CountSymbolConditions_CSharp(conditionIndex);
                        count++;
                        break;

                    case "do_statement":
                        // Unlike the VB do-loop case, the last child itself is passed as the
                        // condition, without descending a further level.
                        conditionIndex = Grammar.GetChild(index, Grammar.GetNumChildren(index));
                        count += CountSymbolConditions_CSharp(conditionIndex);
                        count++;
                        break;

                    default:
                        count++;
                        break;
                }
            }

            return count;
        }

        /// <summary>
        /// Text-based count: for the value "a &amp;&amp; b || c", splitting on "&amp;&amp;" yields
        /// 2 pieces and on "||" yields 2 pieces, so the result is 1 + 1 = 2; a condition with
        /// neither operator gives 0.
        /// </summary>
        public int CountSymbolConditions_CSharp(int iNode)
        {
            string val = Grammar.GetValue(iNode);
            int and = val.Split(new string[] { "&&" }, StringSplitOptions.None).Length - 1;
            int or = val.Split(new string[] { "||" }, StringSplitOptions.None).Length - 1;
            return and + or;
        }

    }
}
