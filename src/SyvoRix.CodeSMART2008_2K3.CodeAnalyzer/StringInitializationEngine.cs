/*
 * Picks out, for VB and C#, the local string declarations that start with no value. A LocalVar
 * flagged as a string declaration is returned when its initializer is absent or is exactly the
 * literal Nothing (VB) or null (C#). Other kinds and other initializers are skipped, and the input
 * order is kept.
 */
using System.Windows.Forms;
using EnvDTE;
using SyvoRix.CodeSMART2008_2K3.Globals;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    internal class StringInitializationEngine
    {
        public LocalInfoCollection GetStringsWithInitializationProblems_VB(LocalInfoCollection locals)
        {
            LocalInfoCollection strs = new LocalInfoCollection();
            // locals must not be null, since the foreach would throw on it.
            foreach (LocalInfo member in locals)
            {
                if (member.Kind == DeadCodeKind.LocalVar && member.IsStringDecl)
                {
                    if (member.InitExpr == null)
                    {
                        strs.Add(member);
                    }
                    else if (member.InitExpr == "Nothing")
                    {
                        strs.Add(member);
                    }
                }
            }
            return strs;
        }

        public LocalInfoCollection GetStringsWithInitializationProblems_CSharp(LocalInfoCollection locals)
        {
            LocalInfoCollection strs = new LocalInfoCollection();
            // Same filter as the VB method, with the literal null in place of Nothing.
            foreach (LocalInfo member in locals)
            {
                if (member.Kind == DeadCodeKind.LocalVar && member.IsStringDecl)
                {
                    if (member.InitExpr == null)
                    {
                        strs.Add(member);
                    }
                    else if (member.InitExpr == "null")
                    {
                        strs.Add(member);
                    }
                }
            }
            return strs;
        }
    }
}
