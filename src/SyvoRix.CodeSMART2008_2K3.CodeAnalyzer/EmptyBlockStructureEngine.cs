/*
 * Collects empty control-structure bodies inside one method as CodeComplexity problems.
 * MethodProcess_VB and MethodProcess_CSharp each run a fixed series of checks. Every check
 * searches the parse tree currently held by Grammar by rule name, decides emptiness from child
 * counts, symbol IDs or node text, and passes the offending node and a keyword label to
 * AddProblem. Problems from all calls gather in the one collection exposed by Problems, which is
 * never cleared here, so a new engine starts a fresh list. Only the two case checks consult
 * EmptyStructureBlocksReportDefaultCase, to decide whether an empty default branch is reported.
 */
using System;
using System.Windows.Forms;
using EnvDTE;
using SyvoRix.CodeSMART2008_2K3.Globals;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
   internal class EmptyBlockStructureEngine
   {
      /// <summary>
      /// Grows with every check that finds an empty body; each entry carries the method element,
      /// the node index and a keyword such as while.
      /// </summary>
      private ProblemCollection m_problems;
      public ProblemCollection Problems
      {
         get
         {
            return m_problems;
         }
      }

      public EmptyBlockStructureEngine()
      {
         m_problems = new ProblemCollection();
      }

      #region VB Methods
      /// <summary>
      /// AddProblem appends in the order the checks run, so problems for one method are grouped by
      /// structure kind (If, Case, While, Do, For, Try, With, SyncLock, Using) rather than by
      /// source position.
      /// </summary>
      public void MethodProcess_VB(CodeElement ceX)
      {
         this.CheckEmptyBlockIf_VB(ceX);
         this.CheckEmptyCase_VB(ceX);
         this.CheckEmptyWhile_VB(ceX);
         this.CheckEmptyDo_VB(ceX);
         this.CheckEmptyFor_VB(ceX);
         this.CheckEmptyTry_VB(ceX);
         this.CheckEmptyWith_VB(ceX);
         this.CheckEmptySyncLock_VB(ceX);
         this.CheckEmptyUsing_VB(ceX);
      }

      private void CheckEmptyUsing_VB(CodeElement ceX)
      {
         this.CheckIfChildIsBlock_VB(ceX, "UsingStatement", "using");
      }

      private void CheckEmptySyncLock_VB(CodeElement ceX)
      {
         this.CheckIfChildIsBlock_VB(ceX, "SyncLockStatement", "synclock");
      }

      private void CheckEmptyWith_VB(CodeElement ceX)
      {
         this.CheckIfChildIsBlock_VB(ceX, "WithStatement", "with");
      }

      /// <summary>
      /// A Try counts as empty only when neither its first nor its second child is a Block; the
      /// Finally clause is tested separately and reported against its own node.
      /// </summary>
      private void CheckEmptyTry_VB(CodeElement ceX)
      {
         foreach (int nIndex in Grammar.FindAll("TryStatement"))
         {
            //try
            int nChild = Grammar.GetChild(nIndex);
            if (Grammar.GetNodeSymbolID(nChild) != VB_SymbolID.Block)
            {
               nChild = Grammar.GetChild(nIndex, 2);
               if (Grammar.GetNodeSymbolID(nChild) != VB_SymbolID.Block)
               {
                  this.AddProblem(ceX, nIndex, "try");
               }
            }

            //Finally
            nChild = Grammar.GetChild(nIndex, Grammar.GetNumChildren(nIndex) - 1);
            // The Finally clause is looked for at child position count minus one, and it is
            // reported when its first child is not a Block.
            if (Grammar.GetNodeSymbolID(nChild) == VB_SymbolID.FinallyStatement)
            {
               int nSubChild = Grammar.GetChild(nChild);
               if (Grammar.GetNodeSymbolID(nSubChild) != VB_SymbolID.Block)
               {
                  this.AddProblem(ceX, nChild, "finally");
               }
            }
         }
      }

      private void CheckEmptyFor_VB(CodeElement ceX)
      {
         // Each EndFor node closes a loop; when the node just before it is not a Block, the loop
         // has no body, and the parent is reported as for each or for depending on whether it is a
         // ForEachStatement.
         foreach (int nIndex in Grammar.FindAll("EndFor"))
         {
            int nOldChild = Grammar.GetPrevSibling(nIndex);
            if (Grammar.GetNodeSymbolID(nOldChild) != VB_SymbolID.Block)
            {
               int nParent = Grammar.GetParent(nIndex);
               if (Grammar.GetNodeSymbolID(nParent) == VB_SymbolID.ForEachStatement)
               {
                  this.AddProblem(ceX, nParent, "for each");
               }
               else
               {
                  this.AddProblem(ceX, nParent, "for");
               }
            }
         }
      }

      private void CheckEmptyDo_VB(CodeElement ceX)
      {
         // Applies the same test to Do loops, keyed on the EndLoop node, and reports the parent Do
         // statement.
         foreach (int nIndex in Grammar.FindAll("EndLoop"))
         {
            int nOldChild = Grammar.GetPrevSibling(nIndex);
            if (Grammar.GetNodeSymbolID(nOldChild) != VB_SymbolID.Block)
            {
               this.AddProblem(ceX, Grammar.GetParent(nIndex), "do loop");
            }
         }
      }

      private void CheckEmptyWhile_VB(CodeElement ceX)
      {
         this.CheckIfChildIsBlock_VB(ceX, "WhileStatement", "while");
      }

      /// <summary>
      /// A Case without body is reported only when a Case Else with a body is present; without one,
      /// an empty Case still keeps its value out of the default path. nCaseElse and bCaseElseBad
      /// are kept per Select and gate only the Case problems of that Select.
      /// </summary>
      private void CheckEmptyCase_VB(CodeElement ceX)
      {
         //Faz a procura
         foreach (int nIndex in Grammar.FindAll("SelectStatement"))
         {
            Int32Collection colCaseBad = new Int32Collection();
            int nCaseElse     = 0;
            bool bCaseElseBad = false;

            // Children are read from position 2 onward, and the scan stops at the first child that
            // is neither a Case nor a Case Else.
            for (int i = 2; i <= Grammar.GetNumChildren(nIndex) - 1; i++)
            {
               int nTemp = Grammar.GetChild(nIndex, i);
               int nNodeID = Grammar.GetNodeSymbolID(nTemp);
               if (nNodeID == VB_SymbolID.CaseStatement) //Caso seja Case
               {
                  //Verifica se é Problema
                  if (Grammar.GetNumChildren(nTemp) < 2)
                  {
                     colCaseBad.Add(nTemp);
                  }
               }
               else if (nNodeID == VB_SymbolID.CaseElseStatement) //Caso seja Case Else
               {
                  nCaseElse = nTemp;
                  // A Case Else is empty at zero children, whereas a Case needs 2 children; if
                  // several Case Else nodes appear, the last one read wins.
                  bCaseElseBad = (Grammar.GetNumChildren(nTemp) == 0);
               }
               else
               {
                  break;
               }
            }

            //Finaliza
            if (nCaseElse != 0 && !bCaseElseBad)
            {
               foreach (int nCase in colCaseBad)
               {
                  this.AddProblem(ceX, nCase, "case");
               }
            }

            // With this option on, an empty Case Else is reported by itself, and the empty Case
            // branches of that Select were already left out above because bCaseElseBad is true.
            if (Options.CodeComplexity.EmptyStructureBlocksReportDefaultCase)
            {
               if (nCaseElse != 0)
               {
                  if (bCaseElseBad)
                  {
                     this.AddProblem(ceX, nCaseElse, "case else");
                  }
               }
            }
         }
      }

      private void CheckEmptyBlockIf_VB(CodeElement ceX)
      {
         foreach (int nIndexOld in Grammar.FindAll("BlockIfStatement"))
         {
            //If Then
            int nChild = Grammar.GetChild(nIndexOld);
            // The first child holds the If Then part; fewer than 2 children means the condition
            // has no body.
            if (Grammar.GetNumChildren(nChild) < 2)
            {
               this.AddProblem(ceX, nChild, "if then");
            }

            //Elseifs e Elses
            for (int i = 2; i <= Grammar.GetNumChildren(nIndexOld); i++)
            {
               int nTemp = Grammar.GetChild(nIndexOld, i);
               int nNodeID = Grammar.GetNodeSymbolID(nTemp);
               if (nNodeID == VB_SymbolID.ElseIfStatement)
               {
                  //Verifica se é Problema
                  if (Grammar.GetNumChildren(nTemp) < 2)
                  {
                     this.AddProblem(ceX, nTemp, "elseif");
                  }
               }
               else if (nNodeID == VB_SymbolID.ElseStatement)
               {
                  if (Grammar.GetNumChildren(nTemp) == 0)
                  {
                     this.AddProblem(ceX, nTemp, "else");
                  }
               }
               else
               {
                  break;
               }
            }
         }
      }

      #endregion

      #region C# Methods
      public void MethodProcess_CSharp(CodeElement ceX)
      {
         this.CheckEmptyBlocks_CSharp(ceX);
         this.CheckEmptyCase_CSharp(ceX);
      }

      private void CheckEmptyCase_CSharp(CodeElement ceX)
      {
         // The sections of one switch share a parent, and each switch is judged by its own default.
         Int32Collection colSwitches = new Int32Collection();
         // Duplicate parents are dropped, so each switch is processed once however many sections
         // it has.
         foreach (int nIndex in Grammar.FindAll("switch_section"))
         {
            if (!colSwitches.Contains(Grammar.GetParent(nIndex)))
            {
               colSwitches.Add(Grammar.GetParent(nIndex));
            }
         }

         foreach (int nSwitch in colSwitches)
         {
            Int32Collection colCaseBad = new Int32Collection();
            int nDefault = 0;
            bool bDefaultBad = false;

            //Faz a procura
            foreach (int nIndex in Grammar.FindAll("switch_section"))
            {
               // Every switch_section in the tree is rescanned for each switch and filtered by
               // parent; only sections with exactly 2 children, the labels and a body, are judged.
               if (Grammar.GetParent(nIndex) == nSwitch && Grammar.GetNumChildren(nIndex) == 2)
               {
                  int nParamCases = Grammar.GetChild(nIndex);
                  int nParamBody = Grammar.GetChild(nIndex, 2);
                  // The labels must read exactly default: for the section to count as the default;
                  // its body is bad when absent (node 0) or when its whole text is break;.
                  if (Grammar.GetValue(nParamCases).Equals("default:"))
                  {
                     nDefault = nIndex;
                     if (nParamBody == 0)
                     {
                        bDefaultBad = true;
                     }
                     else
                     {
                        //Se não for vazio do corpo, verifica se o corpo é só o break
                        bDefaultBad = Grammar.GetValue(nParamBody).Equals("break;");
                     }
                  }
                  else if (Grammar.GetValue(nParamBody).Equals("break;"))
                  {
                     // A non-default section whose body text is exactly break; does nothing; as in
                     // VB, these are reported only when the switch has a non-empty default.
                     colCaseBad.Add(nIndex);
                  }
               }


            }

            //Finaliza
            if (nDefault != 0 && !bDefaultBad)
            {
               foreach (int nIndex in colCaseBad)
               {
                  this.AddProblem(ceX, nIndex, "case");
               }
            }

            // With the option on, an empty default is reported by itself, and the break-only case
            // sections of that switch are not.
            if (Options.CodeComplexity.EmptyStructureBlocksReportDefaultCase)
            {
               if (nDefault != 0)
               {
                  if (bDefaultBad)
                  {
                     this.AddProblem(ceX, nDefault, "default");
                  }
               }
            }
         }
      }

      private void CheckEmptyBlocks_CSharp(CodeElement ceX)
      {
         // Each block with no children is charged to its nearest enclosing statement of a listed
         // kind, found by walking parents until node 0; a block with none of these kinds above it
         // is not reported.
         foreach (int nBlock in Grammar.FindAll("block"))
         {
            if (Grammar.GetNumChildren(nBlock) == 0)
            {
               for (int nParentBlock = Grammar.GetParent(nBlock); nParentBlock != 0; nParentBlock = Grammar.GetParent(nParentBlock))
               {
                  int id = Grammar.GetNodeSymbolID(nParentBlock);
                  if (id == CSharp_SymbolID.IfStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "if");
                     break;
                  }
                  else if (id == CSharp_SymbolID.ElseIfStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "else if");
                     break;
                  }
                  else if (id == CSharp_SymbolID.ElseStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "else");
                     break;
                  }
                  else if (id == CSharp_SymbolID.WhileStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "while");
                     break;
                  }
                  else if (id == CSharp_SymbolID.DoStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "do");
                     break;
                  }
                  else if (id == CSharp_SymbolID.ForStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "for");
                     break;
                  }
                  else if (id == CSharp_SymbolID.ForEachStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "foreach");
                     break;
                  }
                  else if (id == CSharp_SymbolID.TryStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "try");
                     break;
                  }
                  else if (id == CSharp_SymbolID.CatchStatement) 
                  {
                     // An empty catch block ends the walk without a report, so it is never counted
                     // as an empty structure here.
                     break;
                  }
                  else if (id == CSharp_SymbolID.FinallyStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "finally");
                     break;
                  }
                  else if (id == CSharp_SymbolID.CheckedStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "checked");
                     break;
                  }
                  else if (id == CSharp_SymbolID.UncheckedStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "unchecked");
                     break;
                  }
                  else if (id == CSharp_SymbolID.LockStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "lock");
                     break;
                  }
                  else if (id == CSharp_SymbolID.UsingStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "using");
                     break;
                  }
                  else if (id == CSharp_SymbolID.UnsafeStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "unsafe");
                     break;
                  }
                  else if (id == CSharp_SymbolID.FixedStatement)
                  {
                     this.AddProblem(ceX, nParentBlock, "fixed");
                     break;
                  }
               }
            }
         }

      }

      #endregion

      #region Métodos Comuns
      /// <summary>
      /// Every problem is recorded with DeadCodeKind.None and the value 1 in the CodeComplexity
      /// category; the node index locates it and sInfo names the structure.
      /// </summary>
      private void AddProblem(CodeElement ceX, int iNode, string sInfo)
      {
         LocalInfo li = new LocalInfo(ceX, iNode, DeadCodeKind.None);
         Problem pX = new Problem(li, CategoryKind.CodeComplexity, 1, sInfo);
         m_problems.Add(pX);
      }

      //Procura a busca e adiciona problema caso não tenha um bloco dentro
      private void CheckIfChildIsBlock_VB(CodeElement ceX, string SearchString, string Info)
      {
         foreach (int nIndex in Grammar.FindAll(SearchString))
         {
            bool bOk = false;
            // Children are scanned from position 1 through the last; any Block child, wherever it
            // sits, makes the structure non-empty.
            for (int n = 1; n <= Grammar.GetNumChildren(nIndex); n++)
            {
               int iChild = Grammar.GetChild(nIndex, n);
               if (Grammar.GetNodeSymbolID(iChild) == VB_SymbolID.Block)
               {
                  bOk = true;
                  break;
               }
            }
            if (!bOk)
            {
               this.AddProblem(ceX, nIndex, Info);
            }
         }
      }

      #endregion
   }
}
