/*
 * Picks out string local variables declared without an initializer or initialized to the
 * language's null literal, which is Nothing for VB and null for C#. Other kinds of locals and any
 * other initial value are left out. The result keeps the order of the input list, and a null input
 * list is not handled.
 */
using System.Collections.Generic;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
	class StringInitializationEngine
	{
		public List<LocalInfo> GetStringsWithInitializationProblems_VB(List<LocalInfo> locals)
		{
			List<LocalInfo> resultList = new List<LocalInfo>();

			foreach (LocalInfo local in locals)
			{
				if (local.Kind == DeadCodeKind.LocalVar && local.IsStringDecl)
				{
					if (local.InitExpr == null)
					{
						resultList.Add(local);
					}
					else if (local.InitExpr == "Nothing")
					{
						resultList.Add(local);
					}
				}
			}

			return resultList;
		}

		public List<LocalInfo> GetStringsWithInitializationProblems_CSharp(List<LocalInfo> locals)
		{
			List<LocalInfo> resultList = new List<LocalInfo>();

			foreach (LocalInfo local in locals)
			{
				if (local.Kind == DeadCodeKind.LocalVar && local.IsStringDecl)
				{
					if (local.InitExpr == null)
					{
						resultList.Add(local);
					}
					else if (local.InitExpr == "null")
					{
						resultList.Add(local);
					}
				}
			}

			return resultList;
		}
	}
}
