/*
 * Flags constructors that add nothing, meaning a public or protected parameterless constructor
 * with no statements and no chaining. When the
 * ConstructorConsistencyReportNoFieldAssignmentOrBaseCall option is on, it also flags constructors
 * that neither chain to another constructor nor assign a non-constant field of their type.
 * Process_CSharp and Process_VB return at once for non-constructors and for types derived from
 * Control or Component. They then read the parse tree through Grammar queries that take no element
 * argument, so they inspect whatever tree Grammar currently holds. Findings build up in Problems,
 * tagged "default" or "inconsistent".
 */
using System;
using System.Reflection;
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
	internal class ConstructorConsistencyEngine : IDisposable {

		#region Member Variables

		/// <summary>
		/// Created in the constructor and filled by AddProblem; Dispose sets it to null, so
		/// Problems returns null after disposal.
		/// </summary>
		private ProblemCollection m_problems = null;

		#endregion

		#region Constructors

		public ConstructorConsistencyEngine() {

			m_problems = new ProblemCollection();
		}

		#endregion

		#region Properties

		public ProblemCollection Problems {

			get { return m_problems; }
		}

		#endregion

		#region Search Methods

		/// <summary>
		/// Checks run in order, and the first that matches decides. A constructor with no
		/// initializer, no statements, no parameters and public or protected access is reported as
		/// "default". Otherwise, if the option is on, a constructor with neither an initializer nor
		/// an assignment to a non-constant field is reported as "inconsistent".
		/// </summary>
		public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX) {

			// check for constructors
			CodeFunction codFunction = ceX as CodeFunction;
			if (codFunction == null) {
				return;
			}

			// check for constructor
			if (codFunction.FunctionKind != vsCMFunction.vsCMFunctionConstructor) {
				return;
			}

			// check for controls
			try {
				// Any exception from the derivation test is swallowed, so the constructor is then
				// analysed as if the type were not a control or component.
				if (typeinfo.CodType.get_IsDerivedFrom("System.Windows.Forms.Control")) {
					return;
				}

				if (typeinfo.CodType.get_IsDerivedFrom("System.ComponentModel.Component")) {
					return;
				}
			} catch {
			}

			// A C# constructor_initializer is a ": base(...)" or ": this(...)" clause. Its
			// presence counts as chaining and exempts the constructor from both reports below.
			bool isHiddenConstructor = Grammar.Count("constructor_initializer") > 0;

			// Check for a Default Constructor
			if (!isHiddenConstructor && Grammar.Count("statement") == 0 && codFunction.Parameters.Count == 0 &&
				(codFunction.Access == vsCMAccess.vsCMAccessPublic || codFunction.Access == vsCMAccess.vsCMAccessProtected)) {

				// For a class with only a default constructor declaration, report problem
				AddProblem(typeinfo, ceX, "default");
				return;
			}

			// Check some options
			if (Options.CodeComplexity.ConstructorConsistencyReportNoFieldAssignmentOrBaseCall) {

				if (isHiddenConstructor) {
					return;
				}

				// try to find an expression
				bool bFound = false;
				// Descends three first-children from each expression statement. Only when that
				// node is a PrimaryExpression is its text compared with the type's fields, and the
				// first match ends the search.
				foreach (int iExpression in Grammar.FindAll("expression_statement")) {

					// primary expression
					int iNode2 = Grammar.GetChild(iExpression);
					iNode2 = Grammar.GetChild(iNode2);
					iNode2 = Grammar.GetChild(iNode2);
					if (Grammar.GetNodeSymbolID(iNode2) == CSharp_SymbolID.PrimaryExpression) {

						// get the value
						string sValue = Grammar.GetValue(iNode2);
						// Strips the "this." prefix so that "this.count" and "count" both match a
						// field named count.
						if (sValue.StartsWith("this.")) {
							sValue = sValue.Substring(5);
						}

						// compare against the members
						foreach (MemberInfo memberinfo in typeinfo.Members) {
							if (VariablesPredicate(memberinfo) && memberinfo.Name.Equals(sValue)) {
								bFound = true;
								break;
							}
						}

						if (bFound) {
							break;
						}
					}
				}

				if (!bFound) {
					// Expression statement not found
					AddProblem(typeinfo, ceX, "inconsistent");
				}
			}
		}

		/// <summary>
		/// Follows the same rules as Process_CSharp, with three differences: the derivation checks
		/// are not wrapped in try/catch, chaining means a MyBase.New call, and field writes are
		/// found through AssignmentExpression nodes.
		/// </summary>
		public void Process_VB(TypeInfo typeinfo, CodeElement ceX) {
			// check for constructors
			CodeFunction codFunction = ceX as CodeFunction;
			if (codFunction == null) {
				return;
			}

			// check for constructor
			if (codFunction.FunctionKind != vsCMFunction.vsCMFunctionConstructor) {
				return;
			}

			// check for controls
			if (typeinfo.CodType.get_IsDerivedFrom("System.Windows.Forms.Control")) {
				return;
			}

			if (typeinfo.CodType.get_IsDerivedFrom("System.ComponentModel.Component")) {
				return;
			}

			// Check for a Default Constructor
			bool isHiddenConstructor = false;
			// Chaining is detected when a QualRefFirstTerm with text "MyBase" has a next sibling
			// whose first child reads "New".
			foreach (int iExpression in Grammar.FindAll("QualRefFirstTerm")) {

				// Check for MyBase call inside Constructor
				string sValue = Grammar.GetValue(iExpression);
				if (sValue.Equals("MyBase")) {

					int iNode2 = Grammar.GetNextSibling(iExpression);
					iNode2 = Grammar.GetChild(iNode2);
					sValue = Grammar.GetValue(iNode2);
					if (sValue.Equals("New")) {
						isHiddenConstructor = true;
						break;
					}
				}
			}

			if (!isHiddenConstructor && Grammar.Count("Statement") == 0 &&
				codFunction.Parameters.Count == 0) {

				if (codFunction.Access == vsCMAccess.vsCMAccessPublic ||
					codFunction.Access == vsCMAccess.vsCMAccessProtected) {

					// For a class with only a default constructor declaration, report problem
					AddProblem(typeinfo, ceX, "default");
					return;
				}
			}

			if (Options.CodeComplexity.ConstructorConsistencyReportNoFieldAssignmentOrBaseCall) {

				if (isHiddenConstructor) {
					return;
				}

				// Check if fields were initialized in the constructor
				bool bFound = false;
				foreach (int iExpression in Grammar.FindAll("AssignmentExpression")) {

					// Takes the text of the first grandchild, which is the left side of the
					// assignment. A "Me." prefix is stripped before comparing it with field names.
					string sValue = Grammar.GetValue(Grammar.GetChild(Grammar.GetChild(iExpression)));
					if (sValue.StartsWith("Me.")) {
						sValue = sValue.Substring(3);
					}

					foreach (MemberInfo memberinfo in typeinfo.Members) {
						if (VariablesPredicate(memberinfo) && memberinfo.Name.Equals(sValue)) {
							bFound = true;
							break;
						}
					}

					if (bFound) {
						break;
					}
				}

				if (!bFound) {
					AddProblem(typeinfo, ceX, "inconsistent");
				}
			}
		}

		#endregion

		#region Local Helper Functions

		/// <summary>
		/// Records the finding against a MemberInfo for the constructor within its type, in the
		/// CodeComplexity category with report ID 3. sInfo carries "default" or "inconsistent".
		/// </summary>
		void AddProblem(TypeInfo typeinfo, CodeElement ceX, string sInfo) {

			MemberInfo minfo = new MemberInfo(typeinfo.CodType as CodeElement, ceX);
			Problem problem = new Problem(minfo, CategoryKind.CodeComplexity, 3, sInfo);
			m_problems.Add(problem);
		}

		/// <summary>
		/// Only variable elements count as fields, and constants are excluded, so assigning a const
		/// name never satisfies the check.
		/// </summary>
		private bool VariablesPredicate(MemberInfo member) {

			if (member.CodElement.Kind != vsCMElement.vsCMElementVariable)
				return false;

			return !member.IsConstant;
		}

		#endregion

		#region IDisposable Members

		public void Dispose() {

			m_problems = null;
		}

		#endregion
	}
}
