using System;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    /// <summary>
    /// This class implements an engine for code analysis on a field.
    /// 1. Identifies all usages of the field
    /// 2. Consolidates these usages with usages from other fields
    /// 3. Produces Dead Code violations by examining usages that relate to private members
    /// </summary>
    internal class FieldEngine : IDisposable
    {
        /// <summary>
        /// Replaced on each Process call, so it holds only the usages of the last processed
        /// element.
        /// </summary>
        private UsageInfoCollection m_usages;
        private ProblemCollection m_problems;


        public FieldEngine()
        {
            m_usages = new UsageInfoCollection();
            m_problems = new ProblemCollection();
        }

        /// <summary>
        /// Returns collection of problems
        /// </summary>
        public ProblemCollection Problems
        {
            get { return m_problems; }
        }

        /// <summary>
        /// Predicate to select private, member not used
        /// </summary>
        /// <param name="element">Member</param>
        /// <returns>true if member is private and not yet used</returns>
        private bool NotUsedPredicate(MemberInfo element)
        {
            // A member stops matching once it is marked used, so later usages skip members already
            // found.
            return (element.IsPrivate && !element.IsUsed);
        }

        /// <summary>
        /// Predicate to select types of a certain kind. Member not used
        /// </summary>
        /// <param name="element"></param>
        /// <returns>true if member is private, not yet used and one of selected types</returns>
        private bool NotUsedOrType(MemberInfo element)
        {
            if (!element.IsPrivate || element.IsUsed)
                return false;

            if (element.Kind == DeadCodeKind.Class)
                return true;
            if (element.Kind == DeadCodeKind.Enum)
                return true;
            if (element.Kind == DeadCodeKind.Interface)
                return true;
            if (element.Kind == DeadCodeKind.Struct)
                return true;

            return false;
        }

        public void Process_VB(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            // Parse must run first, because the usage scan and the later checks read Grammar's
            // current tree.
            Grammar.Parse(ceX);

            //	Collect all usages for this element
            m_usages = AddUsages_VB(ceX);

            // DeadCode marks members as used on the shared TypeInfo. Unused members are not
            // reported here, so results depend on every element of the type being processed.
            DeadCode(typeinfo, ceX, m_usages);

            CheckForPublicVariables(typeinfo, ceX);
            CheckForStaticObjectFields(typeinfo, ceX);
        }

        private void CheckForStaticObjectFields(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            if (!Options.PotentialProblems.StaticObjectFields)
                return;

            MemberInfo vi = typeinfo.GetMemberInfo(ceX);
            if (null == vi)
                return;

            // Constants are excluded. Only shared fields of class, array or object type are
            // flagged.
            if (vi.IsShared && !(vi.IsConstant))
            {
                EnvDTE.CodeVariable v = (EnvDTE.CodeVariable)ceX;
                if (v.Type.TypeKind == EnvDTE.vsCMTypeRef.vsCMTypeRefCodeType ||
                    v.Type.TypeKind == EnvDTE.vsCMTypeRef.vsCMTypeRefArray ||
                    v.Type.TypeKind == EnvDTE.vsCMTypeRef.vsCMTypeRefObject)
                {
                    //	We copy the current vi for the new problem. We know this copy will be reclaimed
                    //	because we know there are no events hooked up to the MemberInfo object.
                    MemberInfo vi2 = new MemberInfo(vi);
                    Problem p = new Problem(vi2, CategoryKind.PotentialProblems, (int)PotentialProblemsKind.StaticObjectFields);
                    m_problems.Add(p);
                }

            }
        }


        private UsageInfoCollection AddUsages_VB(EnvDTE.CodeElement ceX)
        {
            UsageInfoCollection localUsages = new UsageInfoCollection();

            foreach (int iNode in Grammar.FindAll("vbnet_token"))
            {
                // Find usage
                UsageInfo ui = null;
                int iParent = Grammar.GetGrandParent(iNode);
                int iSymbol = Grammar.GetNodeSymbolID(iParent);

                // Both first and later terms of a qualified reference keep their full dotted
                // string for name matching.
                if (iSymbol == VB_SymbolID.QualRefFirstTerm)
                {
                    ui = new UsageInfo(ceX, iNode);
                    ui.QualifiedString = Grammar.GetQualifiedString(iNode);
                }
                else if (iSymbol == VB_SymbolID.QualRefTerm)
                {
                    ui = new UsageInfo(ceX, iNode);
                    ui.QualifiedString = Grammar.GetQualifiedString(iNode);
                }
                else if (iSymbol == VB_SymbolID.VariableName)
                {
                    int iGrandParent = Grammar.GetGrandParent(iParent);
                    int iGrandsym = Grammar.GetNodeSymbolID(iGrandParent);
                    // A name inside its own declaration is not a usage, otherwise every declared
                    // variable would mark itself used.
                    if (iGrandsym != VB_SymbolID.VariableDeclarator)
                        ui = new UsageInfo(ceX, iNode);
                }
                else
                {
                    ui = new UsageInfo(ceX, iNode);
                }

                if (ui != null)
                    localUsages.Add(ui);
            }
            return localUsages;
        }

        public void Process_CSharp(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            Grammar.Parse(ceX);

            //	Collect all usages for this element
            m_usages = AddUsages_CSharp(ceX);

            DeadCode(typeinfo, ceX, m_usages);

            CheckForPublicVariables(typeinfo, ceX);
            CheckForStaticObjectFields(typeinfo, ceX);
        }

        private UsageInfoCollection AddUsages_CSharp(EnvDTE.CodeElement ceX)
        {
            UsageInfoCollection localUsages = new UsageInfoCollection();
            foreach (int iNode in Grammar.FindAll("identifier"))
            {
                UsageInfo ui = null;

                // Only identifiers inside a qualified-reference expression count as usages in C#.
                // Other identifiers are ignored.
                if (Grammar.IsChildOf(iNode, CSharp_SymbolID.QualRefExpression))
                {
                    ui = new UsageInfo(ceX, iNode);
                    ui.QualifiedString = Grammar.GetQualifiedString(iNode);
                }

                if (ui != null)
                    localUsages.Add(ui);
            }
            return localUsages;
        }

        private void DeadCode(TypeInfo typeinfo, EnvDTE.CodeElement ceX, UsageInfoCollection usages)
        {
            //	Dead code is not analyzed
            if (!Options.DeadCode.Analyze)
                return;

            foreach (UsageInfo ui in usages)
            {
                // Each usage marks at most the first unused private member with the same name.
                // Matching is case-sensitive through Equals.
                foreach (MemberInfo mi in typeinfo.Members)
                {
                    if (NotUsedPredicate(mi))
                    {
                        if (ui.Name.Equals(mi.Name))
                        {
                            mi.IsUsed = true;
                            break;
                        }
                    }
                }
            }

            // Check if this field is of a user defined class
            // If so, check if it has been used already. If is has not, it is
            // dead code.

            EnvDTE.CodeVariable v = ceX as EnvDTE.CodeVariable;

            // A field's declared type also counts as a use of that nested type. Only the first
            // match is marked, then the method returns.
            if (null != v)
            {
                foreach (MemberInfo mi in typeinfo.Members)
                {
                    if (NotUsedOrType(mi))
                    {
                        if (v.Type.AsFullName.Equals(mi.CodElement.FullName))	//type match
                        {
                            mi.IsUsed = true;
                            return;
                        }
                    }
                }
            }
        }

        private void CheckForPublicVariables(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            if (!Options.PotentialProblems.PublicFields)
                return;

            EnvDTE.CodeVariable v = ceX as EnvDTE.CodeVariable;
            if (null == v)
                return;
            bool bPublic = false;
            // Public, protected and project-or-protected fields all count as exposed.
            bPublic = ((v.Access & EnvDTE.vsCMAccess.vsCMAccessPublic) == EnvDTE.vsCMAccess.vsCMAccessPublic);
            if (!bPublic)
                bPublic = ((v.Access & EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected) == EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected);
            if (!bPublic)
                bPublic = ((v.Access & EnvDTE.vsCMAccess.vsCMAccessProtected) == EnvDTE.vsCMAccess.vsCMAccessProtected);
            if (!bPublic)
                return;

            MemberInfo vi = typeinfo.GetMemberInfo(ceX);
            if (null == vi)
                return;

            // Shared fields are skipped unless reporting statics is enabled.
            if (!Options.PotentialProblems.PublicFieldsReportStatics)
                if (vi.IsShared)
                    return;

            // Only fields of classes are flagged, so public fields in structs and constants are
            // allowed.
            if (typeinfo.CodType.Kind == EnvDTE.vsCMElement.vsCMElementClass && !(vi.IsConstant))
            {
                //	We copy the current vi for the new problem. We know this copy will be reclaimed
                //	because we know there are no events hooked up to the MemberInfo object.
                MemberInfo vi2 = new MemberInfo(vi);
                Problem p = new Problem(vi2, CategoryKind.PotentialProblems, (int)PotentialProblemsKind.PublicFields);
                m_problems.Add(p);
            }
        }

        public void Dispose()
        {
            m_usages = null;
            m_problems = null;
        }
    }
}
