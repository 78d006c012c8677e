/*
 * Collects an EnumItemsPrefix standards problem for each enum member whose name begins with the
 * enum's own name. Process can be called for several elements, and the Problems list keeps growing
 * until Dispose sets it to null.
 */
using System;
using System.Collections.Generic;
using EnvDTE;
using QuadaRo;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    class EnumItemsPrefixedWithEnumName : IDisposable
    {
        #region Constructor
        public EnumItemsPrefixedWithEnumName()
        {
            m_problems = new List<Problem>();
        }
        #endregion

        #region public properties

        public List<Problem> Problems
        {
            get
            {
                return m_problems;
            }
        }

        #endregion public properties

        #region public methods

        /// <summary>
        /// Elements that are not enums, or that have no members, add nothing. VB names compare
        /// case-insensitively, so for enum Color both ColorRed and colorRed are flagged; otherwise
        /// the check is case-sensitive and only ColorRed is. A member named exactly like the enum
        /// is flagged too.
        /// </summary>
        public void Process(CodeElement ceX, bool isVB)
        {
            CodeEnum ce = ceX as CodeEnum;
            if (ce == null) return;
            if (ce.Members.Count == 0) return;
            foreach (CodeElement iceItem in ce.Members)
            {
                if (isVB)
                {
                    if (iceItem.Name.ToLower().StartsWith(ceX.Name.ToLower()))
                    {
                        Problem problem = new Problem(new LocalInfo(iceItem), CategoryKind.Standards, StandardsKind.EnumItemsPrefix, iceItem.Name);
                        m_problems.Add(problem);
                    }
                }
                else
                {

                    if (iceItem.Name.StartsWith(ceX.Name))
                    {
                        Problem problem = new Problem(new LocalInfo(iceItem), CategoryKind.Standards, StandardsKind.EnumItemsPrefix, iceItem.Name);
                        m_problems.Add(problem);
                    }
                }
            }
        }

        #endregion public methods

        #region private fields

        private List<Problem> m_problems;

        #endregion private fields

        #region IDisposable Members

        public void Dispose()
        {
            m_problems = null;
        }

        #endregion
    }
}
