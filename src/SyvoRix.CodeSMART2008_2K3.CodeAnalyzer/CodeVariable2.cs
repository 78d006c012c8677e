/*
 * Wraps an EnvDTE CodeVariable, forwarding its properties and caching a vsCMConstKind that GetKind
 * computes once in the constructor. A variable whose IsConstant is false gets None. Otherwise its
 * declaration text is scanned, giving ReadOnly when it contains "ReadOnly " and Const when it does
 * not.
 */
using System;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	/// <summary>
	/// Wrapper class for exposing not directly supported variable properties
	/// </summary>
	internal class CodeVariable2
	{
		private vsCMConstKind m_kind;
		private CodeVariable m_codeVariable =   null;

		/// <summary>
		/// Public constructor
		/// </summary>
		public CodeVariable2(CodeVariable codevariable)
		{
			m_codeVariable = codevariable;
			// Needs m_codeVariable set first, since GetKind reads it.
			m_kind = GetKind();
		}

		private vsCMConstKind GetKind()
		{
			if (m_codeVariable.IsConstant)
			{
				// Starting at the whole-part start point takes in the modifiers, which is where
				// "ReadOnly " is looked for.
				EditPoint epoint = m_codeVariable.GetStartPoint(vsCMPart.vsCMPartWhole).CreateEditPoint();
				string strText = epoint.GetText(m_codeVariable.EndPoint);
				if (strText.IndexOf("ReadOnly ") > 0)
				    {
						return vsCMConstKind.vsCMConstKindReadOnly;
				    }

				    return vsCMConstKind.vsCMConstKindConst;
			}

			return vsCMConstKind.vsCMConstKindNone;
		}

		public CodeTypeRef Type
		{
			get { return m_codeVariable.Type; }
		}

		public string InitExpression
		{
			get { return m_codeVariable.InitExpression.ToString(); }
		}

		public CodeVariable Variable
		{
			get { return m_codeVariable; }
		}

		public bool IsShared
		{
			get { return m_codeVariable.IsShared; }
		}

		public vsCMAccess Access
		{
			get { return m_codeVariable.Access; }
		}

		public bool IsConstant
		{
			get { return m_codeVariable.IsConstant; }
		}

		public string Name
		{
			get { return m_codeVariable.Name; }
		}

		public vsCMConstKind ConstKind
		{
			get { return m_kind; }
		}
	}
}
