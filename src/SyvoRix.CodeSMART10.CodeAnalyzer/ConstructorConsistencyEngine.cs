/*
 * Reports two kinds of constructor findings into Problems: an empty parameterless public or
 * protected constructor with no initializer ("default"), and, when the
 * ConstructorConsistencyReportNoFieldAssignmentOrBaseCall option is set, a constructor that
 * neither chains to another constructor nor assigns a non-constant field ("inconsistent").
 * Process_CSharp and Process_VB apply the same decision with language-specific grammar symbols.
 * They query Grammar without passing ceX, so Grammar must already hold this constructor's parse.
 * Types derived from Control or Component are skipped.
 */
using System;
using System.Collections.Generic;
using EnvDTE;


namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	internal class ConstructorConsistencyEngine : IDisposable
	{
		List<Problem> m_problems;
		public List<Problem> Problems { get { return m_problems; } }


		public ConstructorConsistencyEngine()
		{
			m_problems = new List<Problem>();
		}

		public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX)
		{
			CodeFunction cfX = ceX as CodeFunction;
			if (cfX == null)
			{
				return;
			}
			if (cfX.FunctionKind != vsCMFunction.vsCMFunctionConstructor)
			{
				return;
			}
			if (typeinfo.CodType.IsDerivedFrom["System.Windows.Forms.Control"])
			{
				return;
			}
			if (typeinfo.CodType.IsDerivedFrom["System.ComponentModel.Component"])
			{
				return;
			}

			// A constructor_initializer is the ": base(...)" or ": this(...)" clause; having one
			// counts as doing work even when the body is empty.
			bool hasInitializer = Grammar.Count("constructor_initializer") > 0;

			// Every empty parameterless constructor without an initializer returns here and never
			// reaches the field check; only public or protected ones are reported.
			if (!hasInitializer && Grammar.Count("statement") == 0 && cfX.Parameters.Count == 0)
			{
				if (cfX.Access == EnvDTE.vsCMAccess.vsCMAccessPublic || cfX.Access == EnvDTE.vsCMAccess.vsCMAccessProtected)
				{
					AddProblem(typeinfo, ceX, "default");
				}
				return;
			}

			if (Options.CodeComplexity.ConstructorConsistencyReportNoFieldAssignmentOrBaseCall)
			{
				if (hasInitializer)
				{
					return;
				}
				bool hasAssignment = false;
				foreach (int i in Grammar.FindAll("expression_statement"))
				{
					// Walks first children from the statement down to the left-hand term; for
					// "this.count = 0;" that term is "this.count", trimmed to "count" and matched
					// against a field named count.
					int ii = Grammar.GetChild(i); // expression
					ii = Grammar.GetChild(ii); // assignment_expression
					ii = Grammar.GetChild(ii); // first term
					if (Grammar.GetNodeSymbolID(ii) == CSharp_SymbolID.PrimaryExpression)
					{
						string assignee = Grammar.GetValue(ii);
						if (assignee.StartsWith("this."))
						{
							assignee = assignee.Substring(5);
						}
						// Only non-constant fields count, matched by exact ordinal name, so
						// assigning a property or a local leaves hasAssignment false.
						foreach (MemberInfo member in typeinfo.Members.FindAll(VariablesPredicate))
						{
							if (member.Name.Equals(assignee))
							{
								hasAssignment = true;
								break;
							}
						}
						if (hasAssignment)
						{
							break;
						}
					}
				}
				if (! hasAssignment)
				{
					AddProblem(typeinfo, ceX, "inconsistent");
				}
			}
		}

		public void Process_VB(TypeInfo typeinfo, CodeElement ceX)
		{
			CodeFunction cfX = ceX as CodeFunction;
			if (cfX == null)
			{
				return;
			}
			if (cfX.FunctionKind != vsCMFunction.vsCMFunctionConstructor)
			{
				return;
			}
			if (typeinfo.CodType.IsDerivedFrom["System.Windows.Forms.Control"])
			{
				return;
			}
			if (typeinfo.CodType.IsDerivedFrom["System.ComponentModel.Component"])
			{
				return;
			}

			bool hasInitializer = false;
			// Detects MyBase.New(...) as a qualified reference whose first term is "MyBase" and
			// whose next term starts with "New".
			foreach (int i in Grammar.FindAll("QualRefFirstTerm"))
			{
				if (Grammar.GetValue(i).Equals("MyBase"))
				{
					if (Grammar.GetValue(Grammar.GetChild(Grammar.GetNextSibling(i))).Equals("New"))
					{
						hasInitializer = true;
						break;
					}
				}
			}

			if (!hasInitializer && Grammar.Count("Statement") == 0 && cfX.Parameters.Count == 0)
			{
				if (cfX.Access == EnvDTE.vsCMAccess.vsCMAccessPublic || cfX.Access == EnvDTE.vsCMAccess.vsCMAccessProtected)
				{
					AddProblem(typeinfo, ceX, "default");
				}
				return;
			}

			if (Options.CodeComplexity.ConstructorConsistencyReportNoFieldAssignmentOrBaseCall)
			{
				if (hasInitializer)
				{
					return;
				}
				bool hasAssignment = false;
				foreach (int i in Grammar.FindAll("AssignmentExpression"))
				{
					string assignee = Grammar.GetValue(Grammar.GetChild(Grammar.GetChild(i)));
					if (assignee.StartsWith("Me."))
					{
						assignee = assignee.Substring(3);
					}
					foreach (MemberInfo member in typeinfo.Members.FindAll(VariablesPredicate))
					{
						if (member.Name.Equals(assignee))
						{
							hasAssignment = true;
							break;
						}
					}
					if (hasAssignment)
					{
						break;
					}
				}
				if (! hasAssignment)
				{
					AddProblem(typeinfo, ceX, "inconsistent");
				}
			}
		}

		void AddProblem(TypeInfo typeinfo, CodeElement ceX, string sInfo)
		{
			// Both findings use CodeComplexity with sequence 3; sInfo tells "default" from
			// "inconsistent".
			Problem problem = new Problem(new MemberInfo((typeinfo.CodType as CodeElement), ceX), CategoryKind.CodeComplexity, 3, sInfo);
			m_problems.Add(problem);
		}

		bool VariablesPredicate(MemberInfo member)
		{
			if (member.CodElement.Kind != vsCMElement.vsCMElementVariable)
			{
				return false;
			}
			return (!member.IsConstant);
		}

		public void Dispose()
		{
			m_problems = null;
		}
	}
}
