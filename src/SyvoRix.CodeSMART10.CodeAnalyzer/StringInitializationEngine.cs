/*
 * Collects string locals whose declaration leaves them null: those with no initializer, or whose
 * initializer is exactly the language's null keyword, "Nothing" for VB and "null" for C#. Each
 * method returns a new list and leaves the input unchanged.
 */
using System.Collections.Generic;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	class StringInitializationEngine
    {
        public List<LocalInfo> GetStringsWithInitializationProblems_VB(List<LocalInfo> locals)
        {
            List<LocalInfo> retVal = new List<LocalInfo>();
            foreach (LocalInfo local in locals)
            {
                // Only LocalVar entries declared as string are checked; other kinds in the list
                // are ignored.
                if (local.Kind == DeadCodeKind.LocalVar && local.IsStringDecl)
                {
                    if (local.InitExpr == null)
                        retVal.Add(local);
                    else
                    {
                        // This is an exact, case-sensitive comparison, so an initializer written
                        // as "nothing" is not reported.
                        if (local.InitExpr == "Nothing")
                            retVal.Add(local);
                    }
                }
            }
            return retVal;
        }

        public List<LocalInfo> GetStringsWithInitializationProblems_CSharp(List<LocalInfo> locals)
        {
            List<LocalInfo> retVal = new List<LocalInfo>();
            
            foreach (LocalInfo local in locals)
            {
                if (local.Kind == DeadCodeKind.LocalVar && local.IsStringDecl)
                {
                    if (local.InitExpr == null)
                        retVal.Add(local);
                    else
                    {
                        if (local.InitExpr == "null")
                            retVal.Add(local);
                    }
                }
            }
            return retVal;
        }
    }
}
