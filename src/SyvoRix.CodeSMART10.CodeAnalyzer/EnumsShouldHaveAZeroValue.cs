/*
 * Reports an enum in which no member has the value zero, tracking implicit numbering where a
 * member without an initializer is one more than the member before.
 */
using System;
using EnvDTE;
using QuadaRo;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    class EnumsShouldHaveAZeroValue : IDisposable
    {
        #region public methods

        /// <summary>
        /// Sets Problem only when the first member has a nonzero integer initializer and no later
        /// value reaches zero. An empty first initializer means the value is zero, and any
        /// initializer that is not a plain integer ends the check with no problem. Example: A = 1,
        /// B, C = 5 gives 1, 2, 5 and is reported; A = -2, B, C gives -2, -1, 0 and is not.
        /// </summary>
        public void Process(EnvDTE.CodeElement ceX)
        {
            CodeEnum ce = ceX as CodeEnum;
            if (ce == null) return;
            if (ce.Members.Count == 0) return;

            // Members is one-based here, so Item(1) is the first member.
            CodeVariable cv1 = (CodeVariable)ce.Members.Item(1);
            if (Convert.ToString(cv1.InitExpression) == "") return;
            int latestValue = 0;
            try
            {
                latestValue = Convert.ToInt32(cv1.InitExpression);
            }
            catch
            {
                return;
            }
            if (latestValue == 0) return;

            for (int i = 2; i <= ce.Members.Count; i++)
            {
                CodeVariable cv = (CodeVariable)ce.Members.Item(i);
                if (Convert.ToString(cv.InitExpression) == "")
                {
                    latestValue++;
                    if (latestValue == 0) return;
                }
                else
                {
                    int value = 0;
                    try
                    {
                        value = Convert.ToInt32(cv.InitExpression);
                    }
                    catch
                    {
                        return;
                    }
                    if (value == 0) return;
                    latestValue = value;
                }
            }

            // The problem range stays on the declaration line and ends Name.Length columns after
            // its start column.
            LocalInfo li = new LocalInfo(ceX);
            li.EndLine = li.Line;
            li.EndCol = li.Col + li.Name.Length;

            m_problem = new Problem(li, CategoryKind.Standards, StandardsKind.EnumsZeroValue, ceX.Name);
        }

        public Problem Problem
        {
            get { return m_problem; }
        }

        #endregion

        #region private fields
        Problem m_problem;
        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            m_problem = null;
        }

        #endregion
    }
}
