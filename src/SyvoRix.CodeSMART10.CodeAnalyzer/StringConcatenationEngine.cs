/*
 * Finds assignments that append to a string variable and reports each as an Optimization Problem
 * with sequence 0. An assignment appends when child 2 is a SpecialOperator node or when the
 * assignee's text reappears among its terms (s = s & x). Candidates are Grammar's
 * concatenation-assignment nodes, filtered by ValidAssignmentPredicate. Each term is first tested
 * by text with IsAnObviousStringTerm; if none proves a string, the collected names are resolved
 * against locals, parameters and type members. Problems holds the findings until Dispose sets it
 * to null.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using EnvDTE;


namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	internal class StringConcatenationEngine : IDisposable
	{
		List<Problem> m_problems;
		public List<Problem> Problems { get { return m_problems; } }


		public StringConcatenationEngine()
		{
			m_problems = new List<Problem>();
		}

		public void Search_VB(TypeInfo typeinfo, CodeElement ceX, List<ParamInfo> parameters, List<LocalInfo> locals)
		{
			foreach (int iNode in Grammar.FindAll("ConcatenationAssignment").FindAll(ValidAssignmentPredicate_VB))
			{
				bool bAssignTo = false, bHasString = false;
				ArrayList tokens = new ArrayList();

				// Child 1 is the assignee, kept as tokens[0]; a SpecialOperator at child 2 counts
				// as appending to it without the assignee being repeated.
				int iTerm = Grammar.GetChild(iNode, 2);
				bAssignTo = (Grammar.GetNodeSymbolID(iTerm) == VB_SymbolID.SpecialOperator);
				tokens.Add(Grammar.GetValue(Grammar.GetChild(iNode, 1))); // assignee

				for (int j = 2; j <= Grammar.GetNumChildren(iNode); j++)
				{
					iTerm = Grammar.GetChild(iNode, j);
					if (Grammar.GetNodeSymbolID(iTerm) == VB_SymbolID.QualRefExpression)
					{
						string sValue = Grammar.GetValue(iTerm);
						// A textually obvious string sets bHasString, but its text is not added to
						// tokens, since no lookup is needed for it.
						if (IsAnObviousStringTerm_VB(sValue))
						{
							bHasString = true;
						}
						else
						{
							// skip possible regex Like operand
							int ii = iTerm;
							// Follows first children four levels down; a LikeOperator there marks
							// a Like comparison, and that term is neither matched against the
							// assignee nor added.
							for (int i = 1; i <= 4; i++)
						    {
								ii = Grammar.GetChild(ii);
							}
							bool isInLikeExpression = (Grammar.GetNodeSymbolID(ii) == VB_SymbolID.LikeOperator);

							if (!isInLikeExpression)
							{
								if (!bAssignTo && (sValue == tokens[0].ToString()))
								{
									bAssignTo = true;
								}
								tokens.Add(sValue);
								// Stops once both conditions hold; the remaining terms cannot
								// change the outcome.
								if (bAssignTo && bHasString)
								{
									break;
								}
							}
						}
					}
				}

				if (bAssignTo)
				{
					if (!bHasString)
					{
						// For "s = s & n" tokens hold "s", "s" and "n", and the finding stands if
						// any of them is a String local, parameter or member.
						bHasString = TestEachToken_VB(tokens, typeinfo, parameters, locals);
					}
					if (bHasString)
					{
						Problem problem = new Problem(new LocalInfo(ceX, iNode)
							{
							    Kind = DeadCodeKind.None
							}, CategoryKind.Optimization, 0);
						m_problems.Add(problem);
					}
				}
			}
		}

		public void Search_CSharp(TypeInfo typeinfo, CodeElement ceX, List<ParamInfo> parameters, List<LocalInfo> locals)
		{
			foreach (int iNode in Grammar.FindAll("concatenation_assignment").FindAll(ValidAssignmentPredicate_CSharp))
			{
				bool bAssignTo = false, bHasString = false;
				ArrayList tokens = new ArrayList();

				int iTerm = Grammar.GetChild(iNode, 2);
				bAssignTo = (Grammar.GetNodeSymbolID(iTerm) == CSharp_SymbolID.SpecialOperator);
				tokens.Add(Grammar.GetValue(Grammar.GetChild(iNode, 1))); // assignee

				for (int j = 2; j <= Grammar.GetNumChildren(iNode); j++)
				{
					iTerm = Grammar.GetChild(iNode, j);
					if (Grammar.GetNodeSymbolID(iTerm) == CSharp_SymbolID.QualRefExpression)
					{
						string sValue = Grammar.GetValue(iTerm);
						if (IsAnObviousStringTerm_CSharp(sValue))
						{
							bHasString = true;
						}
						else
						{
							int ii = iTerm;
							// Three levels down in the C# grammar; any Literal node found there,
							// not only a string one, is skipped and left out of tokens.
							for (int i = 1; i <= 3; i++)
							{
								ii = Grammar.GetChild(ii);
							}
							bool isStringLiteral = (Grammar.GetNodeSymbolID(ii) == CSharp_SymbolID.Literal);

							if (!isStringLiteral)
							{
								if (!bAssignTo && (sValue == tokens[0].ToString()))
								{
									bAssignTo = true;
								}
								tokens.Add(sValue);
								if (bAssignTo && bHasString)
								{
									break;
								}
							}
						}
					}
				}

				if (bAssignTo)
				{
					if (!bHasString)
					{
						bHasString = TestEachToken_CSharp(tokens, typeinfo, parameters, locals);
					}
					if (bHasString)
					{
						Problem problem = new Problem(new LocalInfo(ceX, iNode)
							{
							    Kind = DeadCodeKind.None
							}, CategoryKind.Optimization, 0);
						m_problems.Add(problem);
					}
				}
			}
		}

		bool TestEachToken_VB(ArrayList tokens, TypeInfo typeinfo, List<ParamInfo> parameters, List<LocalInfo> locals)
		{
			bool found = false;
			// With only the assignee collected the result is false. Otherwise each token, the
			// assignee included, is tried as a local, then a parameter, then a member, and the
			// first hit returns true.
			if (tokens.Count > 1)
			{
				foreach (string token in tokens)
				{
					found = IsLocalStringDeclaration_VB(token, locals);
					if (found)
					{
						break;
					}
					found = IsStringParameter(token, parameters);
					if (found)
					{
						break;
					}
					found = IsStringMember(token, typeinfo);
					if (found)
					{
						break;
					}
				}
			}
			return found;
		}

		bool TestEachToken_CSharp(ArrayList tokens, TypeInfo typeinfo, List<ParamInfo> parameters, List<LocalInfo> locals)
		{
			bool found = false;
			if (tokens.Count > 1)
			{
				foreach (string token in tokens)
				{
					found = IsLocalStringDeclaration_CSharp(token, locals);
					if (found)
					{
						break;
					}
					found = IsStringParameter(token, parameters);
					if (found)
					{
						break;
					}
					found = IsStringMember(token, typeinfo);
					if (found)
					{
						break;
					}
				}
			}
			return found;
		}

		bool ValidAssignmentPredicate_VB(int iNode)
		{
			// Requires more than two children. With StringConcatenationReportInLoopOnly set, only
			// nodes that Grammar.IsChildOf places under a For Each, For, Do or While statement
			// pass.
			if (Grammar.GetNumChildren(iNode) > 2)
			{
				if (!Options.Optimization.StringConcatenationReportInLoopOnly)
				{
					return true;
				}
				if (Grammar.IsChildOf(iNode, VB_SymbolID.ForEachStatement) ||
					Grammar.IsChildOf(iNode, VB_SymbolID.ForStatement) ||
					Grammar.IsChildOf(iNode, VB_SymbolID.DoLoopWhileUntilStatement) || // do ... loop while
					Grammar.IsChildOf(iNode, VB_SymbolID.DoUntilLoopStatement) || // do until ... loop
					Grammar.IsChildOf(iNode, VB_SymbolID.DoWhileLoopStatement) || // do while ... loop
					Grammar.IsChildOf(iNode, VB_SymbolID.WhileStatement))
				{
					return true;
				}
			}
			return false;
		}

		bool ValidAssignmentPredicate_CSharp(int iNode)
		{
			// Applies the same filter as the VB predicate, using C#'s foreach, for, do and while
			// statements.
			if (Grammar.GetNumChildren(iNode) > 2)
			{
				if (!Options.Optimization.StringConcatenationReportInLoopOnly)
				{
					return true;
				}
				if (Grammar.IsChildOf(iNode, CSharp_SymbolID.ForEachStatement) ||
					Grammar.IsChildOf(iNode, CSharp_SymbolID.ForStatement) ||
					Grammar.IsChildOf(iNode, CSharp_SymbolID.DoStatement) || // do ... while
					Grammar.IsChildOf(iNode, CSharp_SymbolID.WhileStatement)) // while ...
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Purely textual. A term passes if it starts with a quote, contains a ToString, Trim,
		/// Substring, ToLower or ToUpper call, or names a String or System.String member beginning
		/// with Concat, Copy, Format, Empty, Intern or Join. "String.Format(a, b)" passes by the
		/// last rule.
		/// </summary>
		bool IsAnObviousStringTerm(string sValue)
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
			if (sValue.StartsWith("String.") || sValue.StartsWith("System.String."))
			{
				string sMember = string.Empty;
				if (sValue.StartsWith("String."))
				{
					sMember = sValue.Substring("String.".Length);
				}
				else
				{
					sMember = sValue.Substring("System.String.".Length);
				}
				if (sMember.StartsWith("Concat"))
				{
					return true;
				}
				if (sMember.StartsWith("Copy"))
				{
					return true;
				}
				if (sMember.StartsWith("Format"))
				{
					return true;
				}
				if (sMember.StartsWith("Empty"))
				{
					return true;
				}
				if (sMember.StartsWith("Intern"))
				{
					return true;
				}
				if (sMember.StartsWith("Join"))
				{
					return true;
				}
			}
			return false;
		}

		bool IsAnObviousStringTerm_VB(string sValue)
		{
			if (IsAnObviousStringTerm(sValue))
			{
				return true;
			}
			// VB adds CStr( conversions and ToString written without parentheses, as in
			// "n.ToString" or "n.ToString.Trim".
			if (sValue.StartsWith("CStr("))
			{
				return true;
			}
			if (sValue.EndsWith(".ToString") || (sValue.IndexOf(".ToString.") >= 0))
			{
				return true;
			}
			return false;
		}

		bool IsAnObviousStringTerm_CSharp(string sValue)
		{
			return IsAnObviousStringTerm(sValue);
		}

		bool IsLocalStringDeclaration_VB(string token, List<LocalInfo> locals)
		{
			int iNode = 0;
			foreach (LocalInfo local in locals)
			{
				if (local.Name == token)
				{
					iNode = local.NodeIndex;
					break;
				}
			}
			if (iNode != 0)
			{
				// A VariableIdentifier ending in "$" uses the VB String type character. Otherwise
				// the declared type is the next sibling's text, compared case-insensitively with
				// "string" or exactly with "System.String".
				int parent = Grammar.GetDirectParent(iNode, VB_SymbolID.VariableIdentifier);
				if (parent != 0)
				{
					if (Grammar.GetValue(parent) == token + "$")
					{
						return true;
					}
					string sType = Grammar.GetValue(Grammar.GetNextSibling(parent));
					if (sType.ToLower() == "string"|| sType == "System.String")
					{
						return true;
					}
				}
			}
			return false;
		}

		bool IsLocalStringDeclaration_CSharp(string token, List<LocalInfo> locals)
		{
			int iNode = 0;
			foreach (LocalInfo local in locals)
			{
				if (local.Name == token)
				{
					iNode = local.NodeIndex;
					break;
				}
			}
			if (iNode != 0)
			{
				// The type is the first child of the enclosing LocalVariableDeclaration and must
				// read exactly "string" or "System.String".
				int parent = Grammar.GetDirectParent(iNode, CSharp_SymbolID.LocalVariableDeclaration);
				if (parent != 0)
				{
					string sType = Grammar.GetValue(Grammar.GetChild(parent));
					if (sType == "string" || sType == "System.String")
					{
						return true;
					}
				}
			}
			return false;
		}

		bool IsStringParameter(string token, List<ParamInfo> parameters)
		{
			foreach (ParamInfo parameter in parameters)
			{
				// The first parameter with the token's name decides; the break stops the search
				// even when its type is not String.
				if (parameter.Name == token)
				{
					CodeParameter param = parameter.CodElement as CodeParameter;
					if (param != null && param.Type.AsFullName == typeof(string).FullName)
					{
						return true;
					}
					break;
				}
			}
			return false;
		}

		bool IsStringMember(string token, TypeInfo typeinfo)
		{
			foreach (CodeElement member in typeinfo.CodType.Members)
			{
				// The first member with that name decides, so with overloads only the first one's
				// type counts. Kinds other than field, property, function or Declare leave
				// memberType empty and return false.
				if (member.Name == token)
				{
					string memberType = string.Empty;
					switch (member.Kind)
					{
						case vsCMElement.vsCMElementVariable:
							memberType = (member as CodeVariable).Type.AsFullName; break;
						case vsCMElement.vsCMElementProperty:
							memberType = (member as CodeProperty).Type.AsFullName; break;
						case vsCMElement.vsCMElementFunction:
						case vsCMElement.vsCMElementDeclareDecl:
							memberType = (member as CodeFunction).Type.AsFullName; break;
					}
					return (memberType == typeof(string).FullName);
				}
			}
			return false;
		}

		public void Dispose()
		{
			m_problems = null;
		}
	}
}
