/*
 * Finds assignments that build a string by repeated concatenation, such as a variable appended to
 * itself, and records them as Optimization problems with report ID 0. Search_VB and Search_CSharp
 * take each concatenation assignment node that passes the assignment predicate and collect the
 * texts of its expression children. An assignment is reported when the target is combined with
 * itself (via a SpecialOperator second child or the target's text reappearing) and either some
 * term is obviously a string or a collected name resolves to a string local, parameter or type
 * member.
 */
using System;
using System.Reflection;
using System.Collections;
using EnvDTE;
using AxCSCODEANALYZERLib;
using AxCSCODEANALYZERLib.ParameterType;
using AxCSCODEANALYZERLib.ConstructType;
using DAO360;

using Microsoft.VisualStudio.VCProjectEngine;
using EnvDTE90;
using VSLangProj;
using VSLangProj2;
using CSDEVENVLib;
using AxCSSUPPORTLib;
using AxSCANNERLib;
using AxCSSUPPORTLib.ParameterType;
using AxCSSUPPORTLib.ConstructType;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer {
	internal class StringConcatenationEngine : IDisposable {

		#region Member Variables

		private ProblemCollection m_problems = null;

		#endregion

		#region Constructor

		public StringConcatenationEngine() {

			m_problems = new ProblemCollection();
		}

		#endregion

		#region Properties

		public ProblemCollection Problems {

			get { return m_problems; }
		}

		#endregion

		#region Search Methods

		public void Search_VB(TypeInfo typeinfo, CodeElement ceX, ParamInfoCollection parameters,
			LocalInfoCollection locals) {

			// tokens[0] is the assignment target. Later entries are the expression terms that
			// survive the filters below, and hasOperator becomes true when the target is being
			// extended.
			foreach (int iAssignment in Grammar.FindAll("ConcatenationAssignment")) {

				if (ValidAssignmentPredicate_VB(iAssignment)) {

					bool hasOperator = false;
					bool isexcluded = false;
					ArrayList tokens = new ArrayList();
					int iNode1 = Grammar.GetChild(iAssignment, 2);
					hasOperator = (Grammar.GetNodeSymbolID(iNode1) == VB_SymbolID.SpecialOperator);
					tokens.Add(Grammar.GetValue(Grammar.GetChild(iAssignment, 1)));

					for (int i = 2; i <= Grammar.GetNumChildren(iAssignment); ++i) {

						iNode1 = Grammar.GetChild(iAssignment, i);
						if (Grammar.GetNodeSymbolID(iNode1) == VB_SymbolID.QualRefExpression) {

							string sValue1 = Grammar.GetValue(iNode1);
							// Despite its name, isexcluded set to true means the assignment will
							// be reported. Here an obvious string term such as a quoted literal or
							// a .ToString( call is enough to mark it.
							if (IsAnObviousStringTerm_VB(sValue1)) {
								isexcluded = true;

							} else {
								int iNode2 = iNode1;
								// Descends four first-children from the term. Terms whose node at
								// that depth is a LikeOperator are neither added to tokens nor
								// counted as the target.
								for (int j = 1; j <= 4; ++j) {
									iNode2 = Grammar.GetChild(iNode2);
								}

								if (Grammar.GetNodeSymbolID(iNode2) != VB_SymbolID.LikeOperator) {
									// The target's text reappearing on the right-hand side, as in
									// s = s & x, sets hasOperator just as a SpecialOperator second
									// child does.
									if (!hasOperator && sValue1 == tokens[0].ToString()) {
										hasOperator = true;
									}
										
									tokens.Add(sValue1);
									// The walk stops early once both flags are set, because the
									// report is then certain.
									if (hasOperator) {
										if (isexcluded) {
											break;
										}
									}
								}
							}
						}
					}

					if (hasOperator) {
						if (!isexcluded) {
							// Without an obvious string term, the assignment is still reported if
							// any collected token names a string local, parameter or type member.
							isexcluded = TestEachToken_VB(tokens, typeinfo, parameters, locals);
						}

						if (isexcluded) {
							// candidate for concatenation
							LocalInfo localinfo = new LocalInfo(ceX, iAssignment);
							localinfo.Kind = DeadCodeKind.None;
							Problem problem = new Problem(localinfo, CategoryKind.Optimization, 0);
							m_problems.Add(problem);
						}
					}
				}
			}
		}

		public void Search_CSharp(TypeInfo typeinfo, CodeElement ceX, ParamInfoCollection parameters,
			LocalInfoCollection locals) {

			// Mirrors Search_VB on the C# grammar, but descends three first-children and filters
			// out terms whose node at that depth is a Literal.
			foreach (int iAssignment in Grammar.FindAll("concatenation_assignment")) {
				if (ValidAssignmentPredicate_CSharp(iAssignment)) {
					bool hasOperator = false;
					bool isexcluded = false;
					ArrayList tokens = new ArrayList();
					int iNode1 = Grammar.GetChild(iAssignment, 2);
					hasOperator = (Grammar.GetNodeSymbolID(iNode1) == CSharp_SymbolID.SpecialOperator);
					tokens.Add(Grammar.GetValue(Grammar.GetChild(iAssignment, 1)));

					for (int i = 2; i <= Grammar.GetNumChildren(iAssignment); ++i) {
						iNode1 = Grammar.GetChild(iAssignment, i);
						if (Grammar.GetNodeSymbolID(iNode1) == CSharp_SymbolID.QualRefExpression) {
							string sValue1 = Grammar.GetValue(iNode1);
							if (IsAnObviousStringTerm_CSharp(sValue1)) {
								isexcluded = true;
							} else {
								int iNode2 = iNode1;
								for (int j = 1; j <= 3; ++j) {
									iNode2 = Grammar.GetChild(iNode2);
								}

								if (Grammar.GetNodeSymbolID(iNode2) != CSharp_SymbolID.Literal) {
									if (!hasOperator && sValue1 == tokens[0].ToString()) {
										hasOperator = true;
									}
										
									tokens.Add(sValue1);
									if (hasOperator) {
										if (isexcluded) {
											break;
										}
									}
								}
							}
						}
					}

					if (hasOperator) {
						if (!isexcluded) {
							isexcluded = TestEachToken_CSharp(tokens, typeinfo, parameters, locals);
						}

						if (isexcluded) {
							// candidate for concatenation
							LocalInfo localinfo = new LocalInfo(ceX, iAssignment);
							localinfo.Kind = DeadCodeKind.None;
							Problem problem = new Problem(localinfo, CategoryKind.Optimization, 0);
							m_problems.Add(problem);
						}
					}
				}
			}
		}

		#endregion

		#region Local Helpers

		/// <summary>
		/// With one token or none, this returns false. Otherwise each token is tried as a local,
		/// then a parameter, then a type member, and the first true result ends the search.
		/// </summary>
		private bool TestEachToken_VB(ArrayList tokens, TypeInfo typeinfo, ParamInfoCollection parameters,
			LocalInfoCollection locals) {

			bool retval = false;
			if (tokens.Count > 1) {
				foreach (string sToken in tokens) {
						
					retval = IsLocalStringDeclaration_VB(sToken, locals);
					if (retval)
						break;

					retval = IsStringParameter(sToken, parameters);
					if (retval)
						break;

					retval = IsStringMember(sToken, typeinfo);
					if (retval)
						break;
				}
			}

			return retval;
		}

		private bool TestEachToken_CSharp(ArrayList tokens, TypeInfo typeinfo,
			ParamInfoCollection parameters, LocalInfoCollection locals) {

			bool retval = false;
			if (tokens.Count > 1) {
				foreach (string sToken in tokens) {
						
					retval = IsLocalStringDeclaration_CSharp(sToken, locals);
					if (retval)
						break;

					retval = IsStringParameter(sToken, parameters);
					if (retval)
						break;

					retval = IsStringMember(sToken, typeinfo);
					if (retval)
						break;
				}
			}

			return retval;
		}

		/// <summary>
		/// More than two children are needed so that there is a target plus at least two further
		/// children. With StringConcatenationReportInLoopOnly off, that is enough; with it on, the
		/// node must also lie inside one of the listed VB loop kinds.
		/// </summary>
		private bool ValidAssignmentPredicate_VB(int iNode) {

			if (Grammar.GetNumChildren(iNode) > 2) {
				if (!Options.Optimization.StringConcatenationReportInLoopOnly) {
					return true;
				}

				// Optimization Options: Report In Concatenation in Loop ONLY
				if (Grammar.IsChildOf(iNode, VB_SymbolID.ForEachStatement))
					return true;

				if (Grammar.IsChildOf(iNode, VB_SymbolID.ForStatement))
					return true;

				if (Grammar.IsChildOf(iNode, VB_SymbolID.DoLoopWhileUntilStatement))
					return true;

				if (Grammar.IsChildOf(iNode, VB_SymbolID.DoUntilLoopStatement))
					return true;

				if (Grammar.IsChildOf(iNode, VB_SymbolID.DoWhileLoopStatement))
					return true;

				if (Grammar.IsChildOf(iNode, VB_SymbolID.WhileStatement))
					return true;
			}
			return false;
		}

		/// <summary>
		/// Uses the same rule as the VB predicate, with the C# loop kinds foreach, for, do and
		/// while.
		/// </summary>
		private bool ValidAssignmentPredicate_CSharp(int iNode) {
			if (Grammar.GetNumChildren(iNode) > 2) {
				if (!Options.Optimization.StringConcatenationReportInLoopOnly) {
					return true;
				}

				// Optimization Options: Report In Concatenation in Loop ONLY
				if (Grammar.IsChildOf(iNode, CSharp_SymbolID.ForEachStatement))
					return true;

				if (Grammar.IsChildOf(iNode, CSharp_SymbolID.ForStatement))
					return true;

				if (Grammar.IsChildOf(iNode, CSharp_SymbolID.DoStatement))
					return true;

				if (Grammar.IsChildOf(iNode, CSharp_SymbolID.WhileStatement))
					return true;
			}
			return false;
		}

		/// <summary>
		/// Detects string-valued terms from their text alone. A term counts if it starts with a
		/// quote, contains a .ToString(, .Trim(, .Substring(, .ToLower( or .ToUpper( call, or
		/// starts with a listed static String member. For example, "String.Format(...)" leaves
		/// "Format(...)", which matches.
		/// </summary>
		private bool IsAnObviousStringTerm(string sValue) {

			if (sValue.StartsWith("\""))
				return true;

			if (sValue.IndexOf(".ToString(") >= 0)
				return true;

			if (sValue.IndexOf(".Trim(") >= 0)
				return true;

			if (sValue.IndexOf(".Substring(") >= 0)
				return true;

			if (sValue.IndexOf(".ToLower(") >= 0)
				return true;

			if (sValue.IndexOf(".ToUpper(") >= 0)
				return true;

			// handle static methods which return a string
			if (sValue.StartsWith("String.") || sValue.StartsWith("System.String.")) {

				// Member matching uses StartsWith, so any member name beginning with a listed
				// word, such as Concat or Join, qualifies.
				string sMember = string.Empty;
				if (sValue.StartsWith("String.")) {
					sMember = sValue.Substring("String.".Length);
				} else {
					sMember = sValue.Substring("System.String.".Length);
				}

				if (sMember.StartsWith("Concat"))
					return true;

				if (sMember.StartsWith("Copy"))
					return true;

				if (sMember.StartsWith("Format"))
					return true;

				if (sMember.StartsWith("Empty"))
					return true;

				if (sMember.StartsWith("Intern"))
					return true;

				if (sMember.StartsWith("Join"))
					return true;
			}

			return false;
		}

		/// <summary>
		/// VB also allows calls without parentheses, so CStr(...) and a bare .ToString at the end
		/// of a term or followed by a dot also count.
		/// </summary>
		private bool IsAnObviousStringTerm_VB(string sValue) {

			if (IsAnObviousStringTerm(sValue))
				return true;

			if (sValue.StartsWith("CStr("))
				return true;

			if (sValue.EndsWith(".ToString") || sValue.IndexOf(".ToString.") >= 0)
				return true;

			return false;
		}

		private bool IsAnObviousStringTerm_CSharp(string sValue) {

			return IsAnObviousStringTerm(sValue);
		}

		/// <summary>
		/// Only the first local with a matching name is examined. A local whose NodeIndex is 0 is
		/// treated as not found.
		/// </summary>
		private bool IsLocalStringDeclaration_VB(string token, LocalInfoCollection locals) {

			int iLocal = 0;
			foreach (LocalInfo localinfo in locals) {
				if (localinfo.Name == token) {
					iLocal = localinfo.NodeIndex;
					break;
				}
			}

			if (iLocal != 0) {
				int iDeclaration = Grammar.GetDirectParent(iLocal, VB_SymbolID.VariableIdentifier);
				if (iDeclaration != 0) {

					// A "$" type suffix on the declared identifier, as in s$, makes it a string
					// whatever follows.
					if (Grammar.GetValue(iDeclaration) == token + "$")
						return true;

					// The text after the identifier is compared case-insensitively with "string",
					// or exactly with "System.String".
					int iType = Grammar.GetNextSibling(iDeclaration);
					string sType = Grammar.GetValue(iType);
					if (sType.ToLower() == "string" || sType == "System.String") {
						return true;
					}
				}
			}
			return false;
		}

		private bool IsLocalStringDeclaration_CSharp(string token, LocalInfoCollection locals) {

			int iLocal = 0;
			foreach (LocalInfo localinfo in locals) {
				if (localinfo.Name == token) {
					iLocal = localinfo.NodeIndex;
					break;
				}
			}

			if (iLocal != 0) {
				// Uses the nearest LocalVariableDeclaration ancestor. Its first child, the
				// declared type text, must be exactly "string" or "System.String".
				int iDeclaration = Grammar.GetDirectParent(iLocal, CSharp_SymbolID.LocalVariableDeclaration);
				if (iDeclaration != 0) {
					string sType = Grammar.GetValue(Grammar.GetChild(iDeclaration));
					if (sType == "string" || sType == "System.String") {
						return true;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// The first parameter whose name matches decides the result: it is true only if that
		/// parameter's full type name is System.String.
		/// </summary>
		private bool IsStringParameter(string token, ParamInfoCollection parameters) {
			foreach (ParamInfo paraminfo in parameters) {
				if (paraminfo.Name == token) {
					CodeParameter codparam = paraminfo.CodElement as CodeParameter;
					if (codparam == null)
						break;

					if (codparam.Type.AsFullName == typeof(string).FullName) {
						return true;
					}
					break;
				}
			}

			return false;
		}

		/// <summary>
		/// The first member whose name matches decides the result. Member kinds other than
		/// function, declare, variable or property leave sType empty and return false.
		/// </summary>
		private bool IsStringMember(string token, TypeInfo typeinfo) {

			foreach (CodeElement codElement in typeinfo.CodType.Members) {

				if (codElement.Name == token) {
					string sType = string.Empty;
					switch (codElement.Kind) {
						case vsCMElement.vsCMElementFunction:
						case vsCMElement.vsCMElementDeclareDecl:
							CodeFunction codfunction = codElement as CodeFunction;
							sType = codfunction.Type.AsFullName;
							break;

						case vsCMElement.vsCMElementVariable:

							CodeVariable codvariable = codElement as CodeVariable;
							sType = codvariable.Type.AsFullName;
							break;

						case vsCMElement.vsCMElementProperty:
							CodeProperty codproperty = codElement as CodeProperty;
							sType = codproperty.Type.AsFullName;
							break;
					}

					return (sType == typeof(string).FullName);
				}
			}

			return false;
		}

		#endregion

		#region IDisposable Members

		/// <summary>
		/// Only the problem list is released; Problems returns null afterwards.
		/// </summary>
		public void Dispose() {

			m_problems = null;
		}

		#endregion
	}
}
