/*
 * Reports VB and C# concatenation assignments that build a string, as Optimization rule 0 problems
 * collected in m_problems. Candidate nodes come from Grammar.FindAll, filtered by the
 * ValidAssignmentPredicate methods. Each needs a special operator, meaning either a
 * SpecialOperator second child or a term whose text repeats the assigned target. It also needs
 * evidence that a string is involved: a term whose text looks like a string expression, or any
 * collected token that names a string local, parameter or type member. The two Search methods
 * share this shape and differ in symbol IDs, in how deep they look to skip a term, and in their
 * language-specific helpers.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using EnvDTE;
using EnvDTE80;
using VSLangProj;

using SyvoRix.CodeSMART2008_2K5.Globals;


namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    internal class StringConcatenationEngine : IDisposable
    {
        public List<Problem> Problems
        {
            get { return m_problems; }
        }

        private List<Problem> m_problems;

        public StringConcatenationEngine()
        {
            m_problems = new List<Problem>();
        }

        public void Search_VB(TypeInfo typeinfo, CodeElement ceX, List<ParamInfo> parameters, List<LocalInfo> locals)
        {
            // Only nodes with more than two children, and with the loop-only option on only nodes
            // inside a loop, reach this body.
            foreach (int iAssign in Grammar.FindAll("ConcatenationAssignment").FindAll(ValidAssignmentPredicate_VB))
            {
                bool bHasSpecialOperator = false;
                bool bValueOk = false;

                ArrayList TokenList = new ArrayList();
                
                // Children are read 1-based: child 1 is the target whose text starts TokenList,
                // and a SpecialOperator as child 2 sets the flag at once.
                int iChild = Grammar.GetChild(iAssign, 2);
                bHasSpecialOperator = (Grammar.GetNodeSymbolID(iChild) == VB_SymbolID.SpecialOperator);

                TokenList.Add(Grammar.GetValue(Grammar.GetChild(iAssign, 1)));

                // Only QualRefExpression children count as terms. A term that obviously is a
                // string sets bValueOk and is not added to TokenList, and every other term is
                // added unless the node four first-child steps below it is a LikeOperator.
                for (int iTerm = 2; iTerm <= Grammar.GetNumChildren(iAssign); iTerm++)
                {
                    iChild = Grammar.GetChild(iAssign, iTerm);
                    if (Grammar.GetNodeSymbolID(iChild) == VB_SymbolID.QualRefExpression)
                    {
                        string sValue = Grammar.GetValue(iChild);
                        if (IsAnObviousStringTerm_VB(sValue))
                        {
                            bValueOk = true;
                        }
                        else
                        {
                            int iInspectedNode = iChild;
                            for (int iLevel = 1; iLevel <= 4; iLevel++)
                            {
                                iInspectedNode = Grammar.GetChild(iInspectedNode);
                            }

                            if (Grammar.GetNodeSymbolID(iInspectedNode) != VB_SymbolID.LikeOperator)
                            {
                                // A term whose text equals the target, as in 's = s & x', supplies
                                // the special operator when no SpecialOperator child was found.
                                if (bHasSpecialOperator == false)
                                {
                                    if (sValue == TokenList[0].ToString())
                                    {
                                        bHasSpecialOperator = true;
                                    }
                                }

                                TokenList.Add(sValue);

                                // Once both flags are set the result cannot change, so the scan
                                // stops early.
                                if (bHasSpecialOperator)
                                {
                                    if (bValueOk)
                                    {
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }

                // Without either form of special operator nothing is reported, however string-like
                // the terms are.
                if (bHasSpecialOperator)
                {
                    if (bValueOk == false)
                    {
                        bValueOk = TestEachToken_VB(TokenList, typeinfo, parameters, locals);
                    }

                    if (bValueOk)
                    {
                        LocalInfo local = new LocalInfo(ceX, iAssign);
                        local.Kind = DeadCodeKind.None;
                        Problem problem = new Problem(local, CategoryKind.Optimization, 0);
                        m_problems.Add(problem);
                    }
                }
            }
        }

        public void Search_CSharp(TypeInfo typeinfo, CodeElement ceX, List<ParamInfo> parameters, List<LocalInfo> locals)
        {
            foreach (int iAssign in Grammar.FindAll("concatenation_assignment").FindAll(ValidAssignmentPredicate_CSharp))
            {
                bool bHasSpecialOperator = false;
                bool bValueOk = false;

                ArrayList TokenList = new ArrayList();

                int iChild = Grammar.GetChild(iAssign, 2);
                bHasSpecialOperator = (Grammar.GetNodeSymbolID(iChild) == CSharp_SymbolID.SpecialOperator);

                TokenList.Add(Grammar.GetValue(Grammar.GetChild(iAssign, 1)));
                
                for (int iTerm = 2; iTerm <= Grammar.GetNumChildren(iAssign); iTerm++)
                {
                    iChild = Grammar.GetChild(iAssign, iTerm);
                    if (Grammar.GetNodeSymbolID(iChild) == CSharp_SymbolID.QualRefExpression)
                    {
                        string sValue = Grammar.GetValue(iChild);
                        if (IsAnObviousStringTerm_CSharp(sValue))
                        {
                            bValueOk = true;
                        }
                        else
                        {
                            int iInspectedNode = iChild;
                            // In C# a term is skipped when the node three first-child steps below
                            // it is a Literal.
                            for (int iLevel = 1; iLevel <= 3; iLevel++)
                            {
                                iInspectedNode = Grammar.GetChild(iInspectedNode);
                            }

                            if (Grammar.GetNodeSymbolID(iInspectedNode) != CSharp_SymbolID.Literal)
                            {
                                if (bHasSpecialOperator == false)
                                {
                                    if (sValue == TokenList[0].ToString())
                                    {
                                        bHasSpecialOperator = true;
                                    }
                                }

                                TokenList.Add(sValue);

                                if (bHasSpecialOperator)
                                {
                                    if (bValueOk)
                                    {
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }

                if (bHasSpecialOperator)
                {
                    if (bValueOk == false)
                    {
                        bValueOk = TestEachToken_CSharp(TokenList, typeinfo, parameters, locals);
                    }

                    if (bValueOk)
                    {
                        LocalInfo local = new LocalInfo(ceX, iAssign);
                        local.Kind = DeadCodeKind.None;
                        Problem problem = new Problem(local, CategoryKind.Optimization, 0);
                        m_problems.Add(problem);
                    }
                }
            }
        }
        
        /// <summary>
        /// Needs the target plus at least one collected term; each token, the target included, is
        /// tried as a string local, then a string parameter, then a string member, and the first
        /// hit returns true.
        /// </summary>
        private bool TestEachToken_VB(ArrayList tokens, TypeInfo typeinfo, List<ParamInfo> parameters, List<LocalInfo> locals)
        {
            bool bValueOk = false;

            if (tokens.Count > 1)
            {
                foreach (string sToken in tokens)
                {
                    bValueOk = IsLocalStringDeclaration_VB(sToken, locals);
                    if (bValueOk)
                    {
                        break;
                    }

                    bValueOk = IsStringParameter(sToken, parameters);
                    if (bValueOk)
                    {
                        break;
                    }

                    bValueOk = IsStringMember(sToken, typeinfo);
                    if (bValueOk)
                    {
                        break;
                    }
                }
            }

            return bValueOk;
        }

        private bool TestEachToken_CSharp(ArrayList tokens, TypeInfo typeinfo, List<ParamInfo> parameters, List<LocalInfo> locals)
        {
            bool bValueOk = false;

            if (tokens.Count > 1)
            {
                foreach (string sToken in tokens)
                {
                    bValueOk = IsLocalStringDeclaration_CSharp(sToken, locals);
                    if (bValueOk)
                    {
                        break;
                    }

                    bValueOk = IsStringParameter(sToken, parameters);
                    if (bValueOk)
                    {
                        break;
                    }

                    bValueOk = IsStringMember(sToken, typeinfo);
                    if (bValueOk)
                    {
                        break;
                    }
                }
            }

            return bValueOk;
        }

        /// <summary>
        /// More than two children are required. With StringConcatenationReportInLoopOnly off every
        /// such node passes; with it on, only a node that Grammar.IsChildOf places under a For
        /// Each, For, Do or While statement passes.
        /// </summary>
        private bool ValidAssignmentPredicate_VB(int iNode)
        {
            if (Grammar.GetNumChildren(iNode) > 2)
            {
                if (!Options.Optimization.StringConcatenationReportInLoopOnly)
                {
                    return true;
                }

                if (Grammar.IsChildOf(iNode, VB_SymbolID.ForEachStatement))
                {
                    return true;
                }

                if (Grammar.IsChildOf(iNode, VB_SymbolID.ForStatement))
                {
                    return true;
                }

                if (Grammar.IsChildOf(iNode, VB_SymbolID.DoLoopWhileUntilStatement))
                {
                    return true;
                }

                if (Grammar.IsChildOf(iNode, VB_SymbolID.DoUntilLoopStatement))
                {
                    return true;
                }

                if (Grammar.IsChildOf(iNode, VB_SymbolID.DoWhileLoopStatement))
                {
                    return true;
                }

                if (Grammar.IsChildOf(iNode, VB_SymbolID.WhileStatement))
                {
                    return true;
                }
            }

            return false;
        }

        private bool ValidAssignmentPredicate_CSharp(int iNode)
        {
            if (Grammar.GetNumChildren(iNode) > 2)
            {
                if (!Options.Optimization.StringConcatenationReportInLoopOnly)
                {
                    return true;
                }

                if (Grammar.IsChildOf(iNode, CSharp_SymbolID.ForEachStatement))
                {
                    return true;
                }

                if (Grammar.IsChildOf(iNode, CSharp_SymbolID.ForStatement))
                {
                    return true;
                }

                if (Grammar.IsChildOf(iNode, CSharp_SymbolID.DoStatement))
                {
                    return true;
                }

                if (Grammar.IsChildOf(iNode, CSharp_SymbolID.WhileStatement))
                {
                    return true;
                }
            }

            return false;
        }
        
        /// <summary>
        /// A term counts as a string by its text alone: it starts with a quote, contains a call to
        /// ToString, Trim, Substring, ToLower or ToUpper, or begins with "String." or
        /// "System.String." followed by Concat, Copy, Format, Empty, Intern or Join.
        /// </summary>
        private bool IsAnObviousStringTerm(string sValue)
        {
            if (sValue.StartsWith("\""))
            {
                return true;
            }

            if (sValue.IndexOf(".ToString(") >= 0)
            {
                return true;
            }

            if (sValue.IndexOf(".Trim(") >= 0)
            {
                return true;
            }

            if (sValue.IndexOf(".Substring(") >= 0)
            {
                return true;
            }

            if (sValue.IndexOf(".ToLower(") >= 0)
            {
                return true;
            }

            if (sValue.IndexOf(".ToUpper(") >= 0)
            {
                return true;
            }

            // The tail test uses StartsWith, so 'String.Format(...)' and 'System.String.Empty'
            // both pass.
            if (sValue.StartsWith("String.") || sValue.StartsWith("System.String."))
            {
                string sTail = String.Empty;
                if (sValue.StartsWith("String."))
                {
                    sTail = sValue.Substring("String.".Length);
                }
                else
                {
                    sTail = sValue.Substring("System.String.".Length);
                }

                if (sTail.StartsWith("Concat"))
                {
                    return true;
                }
                if (sTail.StartsWith("Copy"))
                {
                    return true;
                }
                if (sTail.StartsWith("Format"))
                {
                    return true;
                }
                if (sTail.StartsWith("Empty"))
                {
                    return true;
                }
                if (sTail.StartsWith("Intern"))
                {
                    return true;
                }
                if (sTail.StartsWith("Join"))
                {
                    return true;
                }
            }
            
            return false;
        }

        /// <summary>
        /// VB also accepts a CStr(...) call and ToString written without parentheses, either last
        /// ('x.ToString') or followed by another member ('x.ToString.Trim').
        /// </summary>
        private bool IsAnObviousStringTerm_VB(string sValue)
        {
            if (IsAnObviousStringTerm(sValue))
            {
                return true;
            }

            if (sValue.StartsWith("CStr("))
            {
                return true;
            }

            if (sValue.EndsWith(".ToString") || sValue.IndexOf(".ToString.") >= 0)
            {
                return true;
            }

            return false;
        }

        private bool IsAnObviousStringTerm_CSharp(string sValue)
        {
            if (IsAnObviousStringTerm(sValue))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// The first local whose name equals the token decides.
        /// </summary>
        private bool IsLocalStringDeclaration_VB(string token, List<LocalInfo> locals)
        {
            int iVariableNode = 0;
            foreach (LocalInfo local in locals)
            {
                if (local.Name == token)
                {
                    iVariableNode = local.NodeIndex;
                    break;
                }
            }

            if (iVariableNode != 0)
            {
                // structure is VariableDeclarator/VariableIdentifier/value
                int iParent = Grammar.GetDirectParent(iVariableNode, VB_SymbolID.VariableIdentifier);
                if (iParent != 0)
                {
                    // A type character passes directly, as with 'Dim s$'. Otherwise the text after
                    // the identifier must read "string" in any case or exactly "System.String", so
                    // 'Dim s As String' passes.
                    if (Grammar.GetValue(iParent) == token + "$")
                    {
                        return true;
                    }

                    int iSibling = Grammar.GetNextSibling(iParent);
                    string sValue = Grammar.GetValue(iSibling);

                    if (sValue.ToLower() == "string" || sValue == "System.String")
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Looks up the first local with the token's name; its LocalVariableDeclaration's first
        /// child must read exactly "string" or "System.String".
        /// </summary>
        private bool IsLocalStringDeclaration_CSharp(string token, List<LocalInfo> locals)
        {
            int iVariableNode = 0;
            foreach (LocalInfo local in locals)
            {
                if (local.Name == token)
                {
                    iVariableNode = local.NodeIndex;
                    break;
                }
            }

            if (iVariableNode != 0)
            {
                // structure is LocalVariableDeclaration/value/VariableIdentifier(/VariableInitializer)
                int iParent = Grammar.GetDirectParent(iVariableNode, CSharp_SymbolID.LocalVariableDeclaration);
                if (iParent != 0)
                {
                    string sValue = Grammar.GetValue(Grammar.GetChild(iParent));
                    if (sValue == "string" || sValue == "System.String")
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// The first parameter whose name matches decides, and its type's full name must equal
        /// "System.String"; a match that is not a CodeParameter returns false.
        /// </summary>
        private bool IsStringParameter(string sToken, List<ParamInfo> parameters)
        {
            foreach (ParamInfo param in parameters)
            {
                if (param.Name == sToken)
                {
                    CodeParameter codeParam = param.CodElement as CodeParameter;
                    if (codeParam != null)
                    {
                        if (codeParam.Type.AsFullName == typeof(string).FullName)
                        {
                            return true;
                        }
                    }
                    break;
                }
            }

            return false;
        }
        
        /// <summary>
        /// The first type member with the token's name decides. Functions and Declare statements
        /// are tested by return type, properties and variables by their type, and any other kind
        /// leaves sType empty and returns false.
        /// </summary>
        private bool IsStringMember(string token, TypeInfo typeinfo)
        {
            foreach (CodeElement codElement in typeinfo.CodType.Members)
            {
                if (codElement.Name == token)
                {
                    string sType = String.Empty;
                    switch (codElement.Kind)
                    {
                        case vsCMElement.vsCMElementFunction:
                        case vsCMElement.vsCMElementDeclareDecl:
                            CodeFunction codFunction = codElement as CodeFunction;
                            sType = codFunction.Type.AsFullName;
                            break;
                        case vsCMElement.vsCMElementProperty:
                            CodeProperty codProperty = codElement as CodeProperty;
                            sType = codProperty.Type.AsFullName;
                            break;
                        case vsCMElement.vsCMElementVariable:
                            CodeVariable codVariable = codElement as CodeVariable;
                            sType = codVariable.Type.AsFullName;
                            break;
                        default:
                            break;
                    }

                    return (sType == typeof(string).FullName);
                }
            }

            return false;
        }
        
        /// <summary>
        /// After this Problems returns null, and any search that would add a problem fails.
        /// </summary>
        public void Dispose()
        {
            m_problems = null;            
        }
    }
}
