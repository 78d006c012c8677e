/*
 * Reports calls to Microsoft.VisualBasic.Strings functions such as Mid, Left or Replace among the
 * usages of a VB or C# member. The constructor fills m_listMethods with each function name and its
 * minimum argument count. IsOldVBMethodCall filters usages by name, and the HasIncorrectQualifier
 * methods accept only unqualified calls (VB) or Microsoft.VisualBasic and Strings prefixes. An
 * accepted call is reported when its prefix is fully spelled out, or when it has enough arguments
 * and Utils.MsVBImportsString allows the short form. Problems need an enclosing Statement node and
 * use PotentialProblems rule 11, or Optimization rule 1 when only Replace is analysed.
 */
using System;
using System.Collections.Generic;

using EnvDTE;
using EnvDTE80;
using VSLangProj;

using SyvoRix.CodeSMART2008_2K5.Globals;


namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    internal class OldVBMethodsEngine : IDisposable
    {
        public List<Problem> Problems
        {
            get { return m_problems; }
        }

        private List<Problem> m_problems;

        /// <summary>
        /// When true, only Replace and Replace$ are recognised, and findings use Optimization rule
        /// 1 instead of PotentialProblems rule 11.
        /// </summary>
        private bool m_onlyAnalyzeReplace;

        /// <summary>
        /// Maps each function name, without a trailing "$", to the minimum argument count that the
        /// IsValidReplaceCall methods require; keys compare case-sensitively, so "mid" is not
        /// found.
        /// </summary>
        private Dictionary<string, int> m_listMethods;

        public OldVBMethodsEngine()
        {
        }

        /// <summary>
        /// Builds the problem list and the function table; the replace-only choice stays fixed for
        /// the engine's lifetime.
        /// </summary>
        public OldVBMethodsEngine(bool AnalyzeReplaceOnly)
        {
            m_problems = new List<Problem>();
            m_onlyAnalyzeReplace = AnalyzeReplaceOnly;
            m_listMethods = new Dictionary<string, int>();
            GetOldVBMethodList();
        }

        /// <summary>
        /// Dictionary.Add throws on a repeated key, so each name may appear only once; each number
        /// is compared with the child count of the call's argument list.
        /// </summary>
        private void GetOldVBMethodList()
        {
            m_listMethods.Add("Asc", 1);
            m_listMethods.Add("AscW", 1);
            m_listMethods.Add("Chr", 1);
            m_listMethods.Add("ChrW", 1);
            m_listMethods.Add("Filter", 2);
            m_listMethods.Add("Format", 1);
            m_listMethods.Add("FormatCurrency", 1);
            m_listMethods.Add("FormatDateTime", 1);
            m_listMethods.Add("FormatNumber", 1);
            m_listMethods.Add("FormatPercent", 1);
            m_listMethods.Add("GetChar", 2);
            m_listMethods.Add("InStr", 2);
            m_listMethods.Add("InStrRev", 2);
            m_listMethods.Add("Join", 1);
            m_listMethods.Add("LCase", 1);
            m_listMethods.Add("Left", 2);
            m_listMethods.Add("Len", 1);
            m_listMethods.Add("LSet", 2);
            m_listMethods.Add("LTrim", 1);
            m_listMethods.Add("Mid", 2);
            m_listMethods.Add("Replace", 3);
            m_listMethods.Add("Right", 2);
            m_listMethods.Add("RSet", 2);
            m_listMethods.Add("RTrim", 1);
            m_listMethods.Add("Space", 1);
            m_listMethods.Add("Split", 1);
            m_listMethods.Add("StrComp", 2);
            m_listMethods.Add("StrConv", 2);
            m_listMethods.Add("StrDup", 2);
            m_listMethods.Add("StrReverse", 1);
            m_listMethods.Add("Trim", 1);
            m_listMethods.Add("UCase", 1);
        }

        /// <summary>
        /// In replace-only mode only "Replace" and "Replace$" pass. Otherwise one trailing "$" is
        /// removed before the lookup, so "Mid$" and "Mid" both match, while "Mid$$" becomes "Mid$"
        /// and does not.
        /// </summary>
        private bool IsOldVBMethodCall(string text)
        {
            if (m_onlyAnalyzeReplace)
            {
                if (text == "Replace")
                {
                    return true;
                }

                if (text == "Replace$")
                {
                    return true;
                }

                return false;
            }
            else
            {
                string MethodName = text;

                if (MethodName.EndsWith("$")) { MethodName = MethodName.Substring(0, MethodName.Length - 1); }

                return (m_listMethods.ContainsKey(MethodName));
            }
        }

        /// <summary>
        /// Returns the name under which Microsoft.VisualBasic is available. That is
        /// "Microsoft.VisualBasic" when the project-level Imports list contains it; otherwise it is
        /// the namespace or alias of a file-level import of Microsoft or Microsoft.VisualBasic, or
        /// an empty string. A project that is not a VSProject returns empty before the file imports
        /// are read.
        /// </summary>
        public string GetMsVBImportsString(ProjectItem piX)
        {
            string sMsVBImports = string.Empty;
            
            Project prX = piX.ContainingProject;

            VSProject vspX = prX.Object as VSProject;
            if (vspX == null)
            {
                return sMsVBImports;
            }

            if (vspX.Imports != null)
            {
                foreach (string importX in vspX.Imports)
                {
                    if (importX == "Microsoft.VisualBasic")
                    {
                        sMsVBImports = importX;
                        break;
                    }
                }
            }

            if (sMsVBImports.Length == 0)
            {
                foreach (CodeElement ceImports in piX.FileCodeModel.CodeElements)
                {
                    if (ceImports.Kind == vsCMElement.vsCMElementImportStmt)
                    {
                        CodeImport import = ceImports as CodeImport;
                        string sAlias = string.Empty;
                        if (import.Alias != null && import.Alias.Length > 0)
                        {   // Imports Alias = Namespace
                            sAlias = import.Alias;
                        }

                        // A "Microsoft" import does not stop the loop, so a later
                        // "Microsoft.VisualBasic" import in the same file replaces it, and the
                        // first "Microsoft.VisualBasic" import ends the search; with an alias,
                        // 'Imports VBS = Microsoft.VisualBasic' gives "VBS".
                        if (import.Namespace == "Microsoft")
                        {
                            if (sAlias.Length == 0)
                            {   // Imports Microsoft
                                sMsVBImports = import.Namespace;
                            }
                            else
                            {   // Imports MsVB = Microsoft
                                sMsVBImports = sAlias;
                            }
                        }
                        else if (import.Namespace == "Microsoft.VisualBasic")
                        {
                            if (sAlias.Length == 0)
                            {   // Imports Microsoft.VisualBasic
                                sMsVBImports = import.Namespace;
                                break;
                            }
                            else
                            {   // Imports MsVB = Microsoft.VisualBasic
                                sMsVBImports = sAlias;
                                break;
                            }
                        }
                    }
                }
            }

            return sMsVBImports;
        }

        /// <summary>
        /// Each usage is filtered by name, then by its qualifier, then by qualifier or argument
        /// count plus imports, and finally by position before a problem is added.
        /// </summary>
        public void Search_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            foreach (UsageInfo usage in usages)
            {
                if (IsOldVBMethodCall(usage.Name))
                {
                    string qualifier = string.Empty;
                    if (HasIncorrectQualifier_VB(usage, ref qualifier) == false)
                    {
                        // 'Microsoft.VisualBasic.Mid(...)' or
                        // 'Microsoft.VisualBasic.Strings.Mid(...)' arrives with qualifier
                        // "Microsoft.VisualBasic" and is reported directly. Any other accepted
                        // form needs enough arguments and a matching import: an unqualified
                        // 'Mid(s, 2)' needs a PositionalArgumentList of at least two children and
                        // Utils.MsVBImportsString equal to "Microsoft.VisualBasic".
                        if (qualifier == "Microsoft.VisualBasic" || (IsValidReplaceCall_VB(usage) && TestImports_VB(ceX, qualifier)))
                        {
                            // A 0 result means no enclosing Statement node was found, and such a
                            // usage adds no problem.
                            int iParent = Grammar.GetDirectParent(usage.NodeIndex, VB_SymbolID.Statement);
                            if (iParent != 0)
                            {   // warning only if inside a method
                                int category = m_onlyAnalyzeReplace ? (int)CategoryKind.Optimization : (int)CategoryKind.PotentialProblems;
                                int rule = m_onlyAnalyzeReplace ? 1 : 11; // replace method or just upgrade
                                // The problem text is the name as written, including any "$".
                                string sOldMethod = usage.Name;

                                LocalInfo info = new LocalInfo(ceX, usage.NodeIndex, DeadCodeKind.None);
                                Problem problem = new Problem(info, (CategoryKind)category, rule, sOldMethod);
                                m_problems.Add(problem);
                            }
                        }
                    }
                }
            }            
        }
        
        private bool TestImports_VB(CodeElement ceX, string qualifier)
        {
            string sMsVBImports = Utils.MsVBImportsString;
            if (sMsVBImports.Length > 0)
            {
                if (sMsVBImports == "Microsoft")
                {   // 'Imports Microsoft'
                    if (qualifier == "VisualBasic" || qualifier == "Microsoft.VisualBasic")
                    {
                        return true;
                    }
                }
                else if (sMsVBImports == "Microsoft.VisualBasic")
                {   // 'Imports Microsoft.VisualBasic'
                    if (qualifier.Length == 0 || qualifier == "VisualBasic" || qualifier == "Microsoft.VisualBasic")
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Returns false when the call form is accepted and sets qualifier to its normalised
        /// prefix. An unqualified call (grandparent QualRefFirstTerm) leaves it empty, and a
        /// trailing ".Strings" is dropped, so 'VisualBasic.Strings.Left' gives "VisualBasic" and
        /// 'Strings.Left' gives "". Any other prefix, such as the "s" in 's.Trim', or any other
        /// grandparent kind returns true, and the usage is skipped.
        /// </summary>
        private bool HasIncorrectQualifier_VB(UsageInfo usage, ref string qualifier)
        {
            int iGrandParent = Grammar.GetGrandParent(usage.NodeIndex);
            int iSymbolID = Grammar.GetNodeSymbolID(iGrandParent);
            if (iSymbolID == VB_SymbolID.QualRefFirstTerm)
            {
                return false;
            }

            if (iSymbolID == VB_SymbolID.QualRefTerm)
            {
                // The prefix is built right to left: the term just before the call comes first,
                // and each earlier sibling is prepended with a dot until GetPrevSibling returns 0,
                // giving for example "Microsoft.VisualBasic.Strings".
                int iSibling = Grammar.GetPrevSibling(iGrandParent);
                string sQualifier = Grammar.GetValue(iSibling);
                while (iSibling != 0)
                {
                    iSibling = Grammar.GetPrevSibling(iSibling);
                    if (iSibling != 0)
                    {
                        sQualifier = Grammar.GetValue(iSibling) + "." + sQualifier;
                    }
                }

                switch (sQualifier)
                {
                    case "Microsoft.VisualBasic":
                    case "VisualBasic":
                        qualifier = sQualifier;
                        return false;
                    case "Microsoft.VisualBasic.Strings":
                        qualifier = "Microsoft.VisualBasic";
                        return false;
                    case "VisualBasic.Strings":
                        qualifier = "VisualBasic";
                        return false;
                    case "Strings":
                        qualifier = string.Empty;
                        return false;
                }

                return true;
            }

            return true;
        }

        /// <summary>
        /// Compares the child count of the argument list after the call name with the function's
        /// minimum from m_listMethods. Replace needs 3, so a list with two children fails, and that
        /// call is reported only when fully qualified. Every name that passed IsOldVBMethodCall is
        /// a key once "$" is stripped, so the lookup succeeds in both modes.
        /// </summary>
        private bool IsValidReplaceCall_VB(UsageInfo usage)
        {
            // structure (VB) is usage->QualRefFinalTerm->QualRefExpression->PrimaryExpression->PositionalArgumentList
            int iParent = Grammar.GetParent(usage.NodeIndex);
            int iUncle = Grammar.GetNextSibling(iParent);
            int iChild = Grammar.GetChild(iUncle);
            iChild = Grammar.GetChild(iChild);

            if (Grammar.GetNodeSymbolID(iChild) == VB_SymbolID.PositionalArgumentList)
            {
                // remove the $ and check the minimum number of parameters
                string method = usage.Name;
                if (method.EndsWith("$"))
                {
                    method = method.Substring(0, method.Length - 1);
                }

                int minimum = m_listMethods[method];

                return (Grammar.GetNumChildren(iChild) >= minimum);
            }

            return false;
        }

        /// <summary>
        /// Follows the same flow as Search_VB, but C# has no unqualified form: only a Strings
        /// prefix is accepted. 'Microsoft.VisualBasic.Strings.X(...)' is reported directly, while
        /// the shorter prefixes need enough arguments and a matching import string.
        /// </summary>
        public void Search_CSharp(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
        {
            foreach (UsageInfo usage in usages)
            {
                if (IsOldVBMethodCall(usage.Name))
                {
                    string qualifier = string.Empty;
                    if (HasIncorrectQualifier_CSharp(usage, ref qualifier) == false)
                    {
                        // there is qualifier 'Microsoft.VisualBasic.Strings' or 'Imports Microsoft.VisualBasic.Strings'
                        if (qualifier == "Microsoft.VisualBasic.Strings" || (IsValidReplaceCall_CSharp(usage) && TestImports_CSharp(ceX, qualifier)))
                        {
                            LocalInfo info = new LocalInfo(ceX, usage.NodeIndex, DeadCodeKind.None);
                            int iParent = Grammar.GetDirectParent(usage.NodeIndex, CSharp_SymbolID.Statement);
                            if (iParent != 0)
                            {   // warning only if inside a method
                                int category = m_onlyAnalyzeReplace ? (int)CategoryKind.Optimization : (int)CategoryKind.PotentialProblems;
                                int rule = m_onlyAnalyzeReplace ? 1 : 11; // replace method or just upgrade

                                Problem problem = new Problem(info, (CategoryKind)category, rule, usage.Name);
                                m_problems.Add(problem);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Accepts "VisualBasic.Strings" or the full prefix when Utils.MsVBImportsString is
        /// "Microsoft", and also a bare "Strings" when it is "Microsoft.VisualBasic"; an empty or
        /// other import string returns false.
        /// </summary>
        private bool TestImports_CSharp(CodeElement ceX, string qualifier)
        {
            string sMsVBImports = Utils.MsVBImportsString;
            if (sMsVBImports.Length > 0)
            {
                if (sMsVBImports == "Microsoft")
                {   // 'Imports Microsoft'
                    if (qualifier == "VisualBasic.Strings" || qualifier == "Microsoft.VisualBasic.Strings")
                    {
                        return true;
                    }
                }
                else if (sMsVBImports == "Microsoft.VisualBasic")
                {   // 'Imports Microsoft.VisualBasic'
                    if (qualifier == "Strings" || qualifier == "VisualBasic.Strings" || qualifier == "Microsoft.VisualBasic.Strings")
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Unlike the VB version the qualifier is kept exactly as written, and a call whose
        /// grandparent is not a QualRefTerm, such as an unqualified 'Mid(s, 1)', returns true and
        /// is skipped.
        /// </summary>
        private bool HasIncorrectQualifier_CSharp(UsageInfo usage, ref string qualifier)
        {
            int iGrandParent = Grammar.GetGrandParent(usage.NodeIndex);
            int iSymbolID = Grammar.GetNodeSymbolID(iGrandParent);
            if (iSymbolID == CSharp_SymbolID.QualRefTerm)
            {
                int iSibling = Grammar.GetPrevSibling(iGrandParent);
                string sQualifier = Grammar.GetValue(iSibling);

                while (iSibling != 0)
                {
                    iSibling = Grammar.GetPrevSibling(iSibling);
                    if (iSibling != 0)
                    {
                        sQualifier = Grammar.GetValue(iSibling) + "." + sQualifier;
                    }
                }

                switch (sQualifier)
                {
                    case "Microsoft.VisualBasic.Strings":
                    case "VisualBasic.Strings":
                    case "Strings":
                        qualifier = sQualifier;
                        return false;
                }

                return true;
            }

            return true;
        }

        /// <summary>
        /// Works like IsValidReplaceCall_VB but one GetChild step shallower: the ArgumentList must
        /// be the first child of the node that follows the call name's parent.
        /// </summary>
        private bool IsValidReplaceCall_CSharp(UsageInfo usage)
        {
            // structure (CSharp) is usage->QualRefTerm->QualRefFinalTerm->ArgumentList
            int iParent = Grammar.GetParent(usage.NodeIndex);
            int iUncle = Grammar.GetNextSibling(iParent);
            int iChild = Grammar.GetChild(iUncle);
            
            if (Grammar.GetNodeSymbolID(iChild) == CSharp_SymbolID.ArgumentList)
            {
                // remove the $ and check the minimum number of parameters
                string method = usage.Name;
                if (method.EndsWith("$"))
                {
                    method = method.Substring(0, method.Length - 1);
                }

                int minimum = m_listMethods[method];

                return (Grammar.GetNumChildren(iChild) >= minimum);
            }

            return false;
        }

        /// <summary>
        /// After this, Problems returns null and any search that would add a problem fails.
        /// </summary>
        public void Dispose()
        {
            m_listMethods = null;
            m_problems = null;
        }
    }
}
