/*
 * Reports C# switch statements without a "default:" label and VB Select statements whose
 * next-to-last child is not a Case Else statement. Each finding is a PotentialProblems rule 5
 * problem tagged "c#" or "vb", with its selection covering only the keyword.
 */
using System;
using System.Collections.Generic;

using EnvDTE;
using EnvDTE80;

using SyvoRix.CodeSMART2008_2K5.Globals;


namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    internal class SelectCaseEngine
    {
        public List<Problem> Problems
        {
            get { return m_problems; }
        }

        private List<Problem> m_problems;

        public SelectCaseEngine()
        {
            m_problems = new List<Problem>();
        }

        public void Search_CSharp(CodeElement ceX)
        {
            foreach (int iSwitch in Grammar.FindAll("switch_statement"))
            {
                bool bHasDefault = false;

                // The sections sit under the first child of the switch's second child; only the
                // last child of the first label in each section is compared with "default:", and
                // the first match stops the scan.
                int iContent = Grammar.GetChild(iSwitch, 2);
                iContent = Grammar.GetChild(iContent);
                for (int i = 1; i <= Grammar.GetNumChildren(iContent); i++)
                {
                    int iLabelSequence = Grammar.GetChild(iContent, i);
                    int iLabel = Grammar.GetChild(iLabelSequence);
                    int iToken = Grammar.GetChild(iLabel, Grammar.GetNumChildren(iLabel));

                    if (String.Compare(Grammar.GetValue(iToken), "default:") == 0)
                    {
                        bHasDefault = true;
                        break;
                    }
                }

                if (!bHasDefault)
                {
                    AddProblem(ceX, iSwitch, "switch".Length, "c#");
                }
            }
        }

        public void Search_VB(CodeElement ceX)
        {
            foreach (int iSelect in Grammar.FindAll("SelectStatement"))
            {
                // GetChild is 1-based here, so with six children the check reads child 5, the
                // next-to-last.
                int iChild = Grammar.GetChild(iSelect, Grammar.GetNumChildren(iSelect) - 1);
                if (Grammar.GetNodeSymbolID(iChild) != VB_SymbolID.CaseElseStatement)
                {
                    AddProblem(ceX, iSelect, "Select".Length, "vb");
                }
            }
        }

        /// <summary>
        /// Limits the highlight to one line starting at the node: "switch" and "Select" are both 6
        /// long, so a node at column 9 ends at column 15.
        /// </summary>
        private void AddProblem(CodeElement ceX, int iNode, int selectionLength, string languageInfo)
        {
            LocalInfo local = new LocalInfo(ceX, iNode, DeadCodeKind.None);
            local.EndLine = local.Line;
            local.EndCol = local.Col + selectionLength;
            Problem problem = new Problem(local, CategoryKind.PotentialProblems, 5, languageInfo);
            m_problems.Add(problem);
        }
    }
}
