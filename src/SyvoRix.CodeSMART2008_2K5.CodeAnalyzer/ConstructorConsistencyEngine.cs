/*
 * Reports constructors of types that do not derive from Control or Component, in C#
 * (Process_CSharp) or VB (Process_VB). An empty, parameterless, public or protected constructor
 * without a base-constructor call is reported as "default". When the
 * ConstructorConsistencyReportNoFieldAssignmentOrBaseCall option is on, a constructor with no base
 * call and no statement that assigns a non-constant field of the type is reported as
 * "inconsistent". Reports collect in m_problems and are exposed through Problems until Dispose
 * clears the list.
 */
using System;
using System.Collections.Generic;

using EnvDTE;
using EnvDTE80;

using SyvoRix.CodeSMART2008_2K5.Globals;


namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    internal class ConstructorConsistencyEngine : IDisposable
    {
        /// <summary>
        /// Returns the live list that both Process methods append to; it is null once Dispose has
        /// run.
        /// </summary>
        public List<Problem> Problems
        {
            get { return m_problems; }
        }

        private List<Problem> m_problems;

        public ConstructorConsistencyEngine()
        {
            m_problems = new List<Problem>();
        }

        /// <summary>
        /// Grammar is queried without any reference to ceX, so the tree Grammar holds when this
        /// runs must be the parse of this constructor; every count and search below reads that
        /// tree.
        /// </summary>
        public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            CodeFunction codFunction = ceX as CodeFunction;
            if (codFunction == null)
            {
                return;
            }

            if (codFunction.FunctionKind != vsCMFunction.vsCMFunctionConstructor)
            {
                return;
            }

            if (typeinfo.CodType.IsDerivedFrom["System.Windows.Forms.Control"])
            {
                return;
            }

            if (typeinfo.CodType.IsDerivedFrom["System.ComponentModel.Component"])
            {
                return;
            }

            // In the C# grammar a constructor_initializer is the ': base(...)' or ': this(...)'
            // clause, so either one counts as a base call and exempts the constructor from both
            // reports.
            bool bHasBase_VB = (Grammar.Count("constructor_initializer") > 0);
            if (!bHasBase_VB)
            {
                // An empty constructor such as 'public Foo() { }' is reported as "default", and
                // the return keeps it from also being reported as "inconsistent"; a private or
                // internal empty constructor falls through to the option check.
                if (Grammar.Count("statement") == 0)
                {
                    if (codFunction.Parameters.Count == 0)
                    {
                        if (codFunction.Access == vsCMAccess.vsCMAccessPublic || codFunction.Access == vsCMAccess.vsCMAccessProtected)
                        {
                            AddProblem(typeinfo, ceX, "default");
                            return;
                        }
                    }
                }
            }

            if (Options.CodeComplexity.ConstructorConsistencyReportNoFieldAssignmentOrBaseCall)
            {
                if (bHasBase_VB)
                {
                    return;
                }

                bool bHasFieldAssignment = false;
                // Only the node three GetChild steps below an expression_statement is examined,
                // and only when it is a PrimaryExpression; after dropping a leading "this." (five
                // characters), 'this.m_count = 0;' is compared as "m_count" against each
                // non-constant field name.
                foreach (int iExprStatement in Grammar.FindAll("expression_statement"))
                {
                    int iPrimaryExpr = Grammar.GetChild(iExprStatement);
                    iPrimaryExpr = Grammar.GetChild(iPrimaryExpr);
                    iPrimaryExpr = Grammar.GetChild(iPrimaryExpr);

                    if (Grammar.GetNodeSymbolID(iPrimaryExpr) == CSharp_SymbolID.PrimaryExpression)
                    {
                        string text = Grammar.GetValue(iPrimaryExpr);
                        if (text.StartsWith("this."))
                        {
                            text = text.Substring(5);
                        }

                        foreach (MemberInfo member in typeinfo.Members.FindAll(VariablesPredicate))
                        {
                            if (member.Name.Equals(text))
                            {
                                bHasFieldAssignment = true;
                                break;
                            }
                        }

                        if (bHasFieldAssignment)
                        {
                            break;
                        }
                    }
                }

                // Having no expression statements at all, or none whose text exactly matches a
                // field name, is reported as "inconsistent".
                if (!bHasFieldAssignment)
                {
                    AddProblem(typeinfo, ceX, "inconsistent");
                }
            }
        }

        public void Process_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            CodeFunction codFunction = ceX as CodeFunction;
            if (codFunction == null)
            {
                return;
            }

            if (codFunction.FunctionKind != vsCMFunction.vsCMFunctionConstructor)
            {
                return;
            }

            if (typeinfo.CodType.IsDerivedFrom["System.Windows.Forms.Control"])
            {
                return;
            }

            if (typeinfo.CodType.IsDerivedFrom["System.ComponentModel.Component"])
            {
                return;
            }
            
            bool bHasBase_VB = false;
            // A base call is recognised only as a QualRefFirstTerm reading exactly "MyBase" whose
            // next sibling's first child reads "New", as in 'MyBase.New(...)'; both comparisons
            // are case-sensitive.
            foreach (int iFirstTerm in Grammar.FindAll("QualRefFirstTerm"))
            {
                if (Grammar.GetValue(iFirstTerm).Equals("MyBase"))
                {
                    int iNextTerm = Grammar.GetNextSibling(iFirstTerm);
                    iNextTerm = Grammar.GetChild(iNextTerm);
                    if (Grammar.GetValue(iNextTerm).Equals("New"))
                    {
                        bHasBase_VB = true;
                        break;
                    }
                }
            }
            
            if (!bHasBase_VB)
            {
                if (Grammar.Count("Statement") == 0)
                {
                    if (codFunction.Parameters.Count == 0)
                    {
                        if (codFunction.Access == vsCMAccess.vsCMAccessPublic || codFunction.Access == vsCMAccess.vsCMAccessProtected)
                        {
                            AddProblem(typeinfo, ceX, "default");
                            return;
                        }
                    }
                }
            }
            
            if (Options.CodeComplexity.ConstructorConsistencyReportNoFieldAssignmentOrBaseCall)
            {
                if (bHasBase_VB)
                {
                    return;
                }

                bool bHasFieldAssignment_VB = false;
                // The text two GetChild steps below each AssignmentExpression is taken as the
                // target; a leading "Me." (three characters) is dropped, so 'Me.m_count = 0' is
                // compared as "m_count".
                foreach (int iAssignExpr in Grammar.FindAll("AssignmentExpression"))
                {
                    string text = Grammar.GetValue(Grammar.GetChild(Grammar.GetChild(iAssignExpr)));
                    if (text.StartsWith("Me."))
                    {
                        text = text.Substring(3);
                    }

                    foreach (MemberInfo member in typeinfo.Members.FindAll(VariablesPredicate))
                    {
                        if (member.Name.Equals(text))
                        {
                            bHasFieldAssignment_VB = true;
                            break;
                        }
                    }

                    if (bHasFieldAssignment_VB)
                    {
                        break;
                    }
                }

                if (!bHasFieldAssignment_VB)
                {
                    AddProblem(typeinfo, ceX, "inconsistent");
                }
            }
        }

        /// <summary>
        /// Both findings use CodeComplexity rule 3; the MemberInfo pairs the containing type with
        /// the constructor, and sInfo tells "default" from "inconsistent".
        /// </summary>
        private void AddProblem(TypeInfo typeinfo, CodeElement ceX, string sInfo)
        {
            MemberInfo member = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
            Problem problem = new Problem(member, CategoryKind.CodeComplexity, 3, sInfo);
            m_problems.Add(problem);
        }

        /// <summary>
        /// Keeps only variable members that are not constants, so properties, methods and const
        /// fields never count as an assigned field.
        /// </summary>
        private bool VariablesPredicate(MemberInfo member)
        {
            if (member.CodElement.Kind != vsCMElement.vsCMElementVariable)
            {
                return false;
            }

            return (!member.IsConstant);
        }

        public void Dispose()
        {
            m_problems = null;
        }
    }
}
