using System;
using System.Collections.Generic;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	/// <summary>
	/// Field engine.
	/// </summary>
	internal class FieldEngine : IDisposable
	{
		/// <summary>
		/// Usage list.
		/// </summary>
		List<UsageInfo> m_usages;

		/// <summary>
		/// Problem found list, resets from one element analysis to the next.
		/// </summary>
		List<Problem> m_problems;

		/// <summary>
		/// Initializes a new instance of the <see cref="FieldEngine"/> class.
		/// </summary>
		public FieldEngine()
		{
			// Both lists start empty so Problems is never null before the first Process call or
			// until Dispose.
			m_usages = new List<UsageInfo>();
			m_problems = new List<Problem>();
		}

		/// <summary>
		/// Gets problem list.
		/// </summary>
		public List<Problem> Problems
		{
			// The caller gets the live list, not a copy; Dispose sets it to null, so Problems then
			// returns null.
			get { return m_problems; }
		}

		/// <summary>
		/// Predicate to test whether this has a flag.
		/// </summary>
		/// <param name="element">The element.</param>
		/// <returns></returns>
		bool NotUsedPredicate(MemberInfo element)
		{
			// Only private members that are still unused are candidates, so a member already
			// marked used is skipped on later scans.
			return (element.IsPrivate && !element.IsUsed);
		}

		/// <summary>
		/// Predicate to test whether this element has a flag.
		/// </summary>
		/// <param name="element">The element.</param>
		/// <returns></returns>
		bool NotUsedOrType(MemberInfo element)
		{
			if (!element.IsPrivate)
				return false;
			if (element.IsUsed)
				return false;

			// Only private, unused type declarations match here, because a field's declared type
			// can mark a nested type as used.
			if (element.Kind == DeadCodeKind.Class)
				return true;
			if (element.Kind == DeadCodeKind.Enum)
				return true;
			if (element.Kind == DeadCodeKind.Interface)
				return true;
			if (element.Kind == DeadCodeKind.Struct)
				return true;

			return false;
		}
		#region VB

		/// <summary>
		/// Process the CodeElement.
		/// </summary>
		/// <param name="typeinfo">The type info. </param>
		/// <param name="ceX">The element X.</param>
		public void Process_VB(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
		{
			// The element must be parsed before the usage scan, because AddUsages_VB reads the
			// grammar tree this call builds.
			Grammar.Parse(ceX);
			m_usages = AddUsages_VB(ceX);

			// Dead-code marking runs before the field checks, and each check tests its own option
			// and returns early when disabled.
			DeadCode(typeinfo, ceX, m_usages);
			CheckForPublicVariables(typeinfo, ceX);
			CheckForStaticObjectFields(typeinfo, ceX);
		}

		/// <summary>
		/// Check for static object fields.
		/// </summary>
		/// <param name="typeinfo">The type info. </param>
		/// <param name="ceX">The element X.</param>
		private void CheckForStaticObjectFields(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
		{
			// is it enabled?
			if (!Options.PotentialProblems.StaticObjectFields)
				return;

			// get the memberinfo
			MemberInfo element = typeinfo.GetMemberInfo(ceX);
			if (element == null)
				return;

			// check it
			if (element.IsShared && !element.IsConstant)
			{
				// The cast assumes any shared, non-constant member reaching here is a variable;
				// another element kind throws here.
				EnvDTE.CodeVariable codeVar = (EnvDTE.CodeVariable) ceX;

				if (codeVar.Type.TypeKind == EnvDTE.vsCMTypeRef.vsCMTypeRefCodeType ||
					codeVar.Type.TypeKind == EnvDTE.vsCMTypeRef.vsCMTypeRefArray ||
					codeVar.Type.TypeKind == EnvDTE.vsCMTypeRef.vsCMTypeRefObject)
				{
					// a code type, an array or an object
					Problem prob = new Problem(new MemberInfo(element), CategoryKind.PotentialProblems, (int)PotentialProblemsKind.StaticObjectFields);
					m_problems.Add(prob);
				}
			}
		}

		/// <summary>
		/// Adds the usages.
		/// </summary>
		/// <param name="ceX">The element X.</param>
		/// <returns></returns>
		private List<UsageInfo> AddUsages_VB(EnvDTE.CodeElement ceX)
		{
			List<UsageInfo> tmpUsages = new List<UsageInfo>();
			List<int> rawUsages = Grammar.FindAll("vbnet_token");

			foreach (int rawUsage in rawUsages)
			{
				UsageInfo info = null;

				// The node two levels up decides how a token is counted: as a qualified reference,
				// a variable name, or a plain token.
				int iParent = Grammar.GetGrandParent(rawUsage);
				int iSymInd = Grammar.GetNodeSymbolID(iParent);

				if (iSymInd == VB_SymbolID.QualRefFirstTerm)
				{
					info = new UsageInfo(ceX, rawUsage);
					info.QualifiedString = Grammar.GetQualifiedString(rawUsage);
				}
				else if (iSymInd == VB_SymbolID.QualRefTerm)
				{
					info = new UsageInfo(ceX, rawUsage);
					info.QualifiedString = Grammar.GetQualifiedString(rawUsage);
				}
				else if (iSymInd == VB_SymbolID.VariableName)
				{
					int iGrandParent = Grammar.GetGrandParent(iParent);
					// A variable name under a declarator is the declaration itself, so it is not
					// counted as a use.
					if (Grammar.GetNodeSymbolID(iGrandParent) != VB_SymbolID.VariableDeclarator)
					{
						// do not count a declaration qualified reference itself
						info = new UsageInfo(ceX, rawUsage);
					}
				}
				else
				{
					// Any other token is counted as a plain usage, with no qualified string.
					info = new UsageInfo(ceX, rawUsage);
				}

				if (info != null)
				{
					tmpUsages.Add(info);
				}
			}

			return tmpUsages;
		}
		#endregion

		#region CSharp

		/// <summary>
		/// Process the CodeElement.
		/// </summary>
		/// <param name="typeinfo">The type info. </param>
		/// <param name="ceX">The element X.</param>
		public void Process_CSharp(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
		{
			Grammar.Parse(ceX);
			m_usages = AddUsages_CSharp(ceX);

			DeadCode(typeinfo, ceX, m_usages);
			CheckForPublicVariables(typeinfo, ceX);
			CheckForStaticObjectFields(typeinfo, ceX);
		}
		
		/// <summary>
		/// Adds the usages.
		/// </summary>
		/// <param name="ceX">The element X.</param>
		/// <returns></returns>
		private List<UsageInfo> AddUsages_CSharp(EnvDTE.CodeElement ceX)
		{
			List<UsageInfo> tmpUsages = new List<UsageInfo>();
			List<int> rawUsages = Grammar.FindAll("identifier");
			
			foreach (int rawUsage in rawUsages)
			{
				UsageInfo info = null;

				// Only identifiers inside a qualified-reference expression count; an identifier
				// elsewhere adds no usage.
				if (Grammar.IsChildOf(rawUsage, CSharp_SymbolID.QualRefExpression))
				{
					info = new UsageInfo(ceX, rawUsage);
					info.QualifiedString = Grammar.GetQualifiedString(rawUsage);
				}

				if (info != null)
				{
					tmpUsages.Add(info);
				}
			}

			return tmpUsages;
		}
		#endregion

		/// <summary>
		/// Searches for unused code.
		/// </summary>
		/// <param name="typeinfo">The type info. </param>
		/// <param name="ceX">The element X.</param>
		/// <param name="usages">The usages.</param>
		private void DeadCode(TypeInfo typeinfo, EnvDTE.CodeElement ceX, List<UsageInfo> usages)
		{
			if (!Options.DeadCode.Analyze)
				return;		// exit if disabled

			// mark used variables
			foreach (UsageInfo ui in usages)
			{
				// The filter is rebuilt for each usage, so a member marked on one pass drops out
				// of the next; the cost is usages times members.
				foreach (MemberInfo mi in typeinfo.Members.FindAll(NotUsedPredicate))
				{
					// Names are matched with case-sensitive ordinal Equals, also for VB.
					if (ui.Name.Equals(mi.Name))
					{
						mi.IsUsed = true;
						break;
					}
				}
			}

			// check for type declarations found in variable declarations
			EnvDTE.CodeVariable codeVar = ceX as EnvDTE.CodeVariable;
			if (codeVar != null)
			{
				foreach (MemberInfo mi in typeinfo.Members.FindAll(NotUsedOrType))
				{
					// The first private type matching the variable's declared type is marked, and
					// the method then ends.
					if (codeVar.Type.AsFullName.Equals(mi.CodElement.FullName))
					{
						mi.IsUsed = true;
						return;
					}
				}
			}
		}

		/// <summary>
		/// Check for public variables
		/// </summary>
		/// <param name="typeinfo">The type info. </param>
		/// <param name="ceX">The element X.</param>
		private void CheckForPublicVariables(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
		{
			if (!Options.PotentialProblems.PublicFields)
				return;		// exit if disabled

			// Any failure while checking for tool-generated code is ignored, and the item is then
			// treated as hand-written.
			try
			{
				if (Utils.IsGeneratedByATool(ceX.ProjectItem))
					return;
			}
			catch
			{ }

			EnvDTE80.CodeVariable2 codeVar = ceX as EnvDTE80.CodeVariable2;
			if (codeVar == null)
				return;

			bool isPublic = false;

			// access flags are bit-or-ed, so must check for a bitchange.
			isPublic = (((int) codeVar.Access & (int) EnvDTE.vsCMAccess.vsCMAccessPublic) == (int) EnvDTE.vsCMAccess.vsCMAccessPublic);
			// The Access flags are tested in turn: public, then protected-or-internal, then
			// internal; any one counts as exposed.
			if (!isPublic)
				isPublic = (((int) codeVar.Access & (int) EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected) == (int) EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected);
			if (!isPublic)
				isPublic = (((int) codeVar.Access & (int) EnvDTE.vsCMAccess.vsCMAccessProject) == (int) EnvDTE.vsCMAccess.vsCMAccessProject);
			if (!isPublic)
				return;

			// exit if constant or read-only
			if (codeVar.IsConstant || (codeVar.ConstKind == EnvDTE80.vsCMConstKind.vsCMConstKindReadOnly))
				return;

			// we have a public variable
			MemberInfo mi = typeinfo.GetMemberInfo(ceX);
			if (mi == null)
				return;

			if (!Options.PotentialProblems.PublicFieldsReportStatics)
			{	// if disabled, exit if static
				if (mi.IsShared)
					return;
			}

			// Public fields are reported only in classes; struct fields are never reported.
			if (typeinfo.CodType.Kind == EnvDTE.vsCMElement.vsCMElementClass)
			{
				if (!mi.IsConstant)
				{
					// if class, report it
					Problem prob = new Problem(new MemberInfo(mi), CategoryKind.PotentialProblems, (int)PotentialProblemsKind.PublicFields);
					m_problems.Add(prob);
				}
			}
		}
		#region IDisposable Members

		/// <summary>
		/// Perform application-defined tasks associated with freeing, releasing, or 
		/// resetting unmanaged resources.
		/// Release all referenced objects.
		/// </summary>
		public void Dispose()
		{
			m_usages = null;
			m_problems = null;
		}

		#endregion
	}
}
