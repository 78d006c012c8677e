/*
 * Reports an enum as a Standards EnumsZeroValue problem when none of its members has the value
 * zero. Process walks the members in order and tracks the value each one receives. It stops
 * without a problem as soon as a zero is seen or an initializer cannot be read as an integer. The
 * result is read through Problem, which stays null when nothing was found; Dispose clears it.
 */
using System;
using EnvDTE;
using EnvDTE80;
using VsWebSite;
using VSLangProj;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    internal class EnumsShouldHaveAZeroValue : IDisposable
    {
        Problem m_problem = null;

        public void Process(EnvDTE.CodeElement ceX)
        {
            CodeEnum ce = ceX as CodeEnum;
            if (ce == null)
            {
                return;
            }

            // An enum with no members is never reported.
            if (ce.Members.Count == 0)
            {
                return;
            }

            CodeVariable cv0 = (CodeVariable)ce.Members.Item(1);
            // A first member without an initializer gets the implicit value 0, so the enum passes.
            if (System.Convert.ToString(cv0.InitExpression) == "")
            {
                return; // ok
            }

            int count = 0;
            try
            {
                // Initializers must convert to an integer; an expression such as a combination of
                // other members ends the check with no problem.
                count = System.Convert.ToInt32(cv0.InitExpression);
            }
            catch
            {
                return;
            }

            if (count == 0)
            {
                return;
            }

            // count holds the previous member's value, and a member without an initializer gets
            // that value plus one. With "= -1" followed by a bare member, count reaches 0 and the
            // enum passes. With "= 1", a bare member, then "= 5", the values are 1, 2 and 5, so
            // the enum is reported.
            for (int i = 2; i <= ce.Members.Count; i++)
            {
                CodeVariable cv = (CodeVariable)ce.Members.Item(i);
                if (System.Convert.ToString(cv.InitExpression) == "")
                {
                    count++;
                    if (count == 0)
                    {
                        return;
                    }

                    continue;
                }

                int value = 0;
                try
                {
                    value = System.Convert.ToInt32(cv.InitExpression);
                }
                catch
                {
                    return;
                }

                if (value == 0)
                {
                    return;
                }

                count = value;
            }

            // The highlighted range covers the enum's name on its own line.
            LocalInfo info = new LocalInfo(ceX);
            info.EndLine = info.Line;
            info.EndCol = info.Col + info.Name.Length;

            m_problem = new Problem(info, CategoryKind.Standards, (int)StandardsKind.EnumsZeroValue, ceX.Name);
        }

        public Problem Problem
        {
            get { return m_problem; }
        }

        public void Dispose()
        {
            m_problem = null;
        }
    }
}
