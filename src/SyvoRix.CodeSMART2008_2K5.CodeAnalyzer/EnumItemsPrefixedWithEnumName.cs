/*
 * Checks the members of a code-model enum and records a Standards problem for each one whose name
 * begins with the enum's name. Callers pass elements to Process, read the accumulated Problems
 * list, and call Dispose last, which sets the list to null so Problems then returns null.
 */
using System;
using System.Collections.Generic;
using EnvDTE;
using EnvDTE80;
using VsWebSite;
using VSLangProj;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    /// <summary>
    /// Reports each enum member whose name starts with the enum's name. VB compares without case,
    /// while C# compares with case.
    /// </summary>
    internal class EnumItemsPrefixedWithEnumName : IDisposable
    {
        /// <summary>
        /// Never cleared between calls, so problems from several enums accumulate in one list.
        /// </summary>
        private List<Problem> m_problems;

        public EnumItemsPrefixedWithEnumName()
        {
            m_problems = new List<Problem>();
        }

        public List<Problem> Problems
        {
            get{ return m_problems; }
        }

        /// <summary>
        /// Elements that are not enums, and enums without members, add nothing. For enum Color,
        /// ColorRed is reported, while colorRed is reported only when isVB is true.
        /// </summary>
        public void Process(EnvDTE.CodeElement ceX, bool isVB)
        {
            CodeEnum ce = ceX as CodeEnum;
            if (ce == null)
            {
                return;
            }

            if (ce.Members.Count == 0)
            {
                return;
            }

            foreach (CodeElement element in ce.Members)
            {
                // VB identifiers are case-insensitive, so both names are lowercased before
                // comparing.
                if (isVB && element.Name.ToLower().StartsWith(ceX.Name.ToLower()))
                {
                    LocalInfo info = new LocalInfo(element);
                    Problem problem = new Problem(info, CategoryKind.Standards, (int)StandardsKind.EnumItemsPrefix, element.Name);

                    m_problems.Add(problem);
                }
                else if (!isVB && element.Name.StartsWith(ceX.Name))
                {
                    LocalInfo info = new LocalInfo(element);
                    Problem problem = new Problem(info, CategoryKind.Standards, (int)StandardsKind.EnumItemsPrefix, element.Name);

                    m_problems.Add(problem);
                }
            }
        }

        public void Dispose()
        {
            m_problems = null;
        }
    }
}
