/*
 * Wraps an EnvDTE CodeFunction, forwarding most properties straight to it and adding a
 * vsCMOverrideKind derived from the member's source text. The constructor runs ObtainOverride
 * once. That method reads text from the member's start to its body, picks a keyword set by
 * comparing Utils.Language with two GUIDs, and ORs in one flag for each keyword it finds.
 * OverrideKind returns that cached value, whereas the forwarding properties read the live
 * CodeFunction on every call.
 */
using System;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	/// <summary>
	/// Wrapper class for exposing not directly supported function properties
	/// </summary>
	internal class CodeFunction2
	{
		private vsCMOverrideKind m_overrideKind;
		private CodeFunction m_codeFunction =   null;

		/// <summary>
		/// Public constructor
		/// </summary>
		public CodeFunction2(CodeFunction codeFunction)
		{
			m_codeFunction = codeFunction;
			// Must come after the assignment above, because ObtainOverride reads m_codeFunction.
			m_overrideKind = ObtainOverride();
		}

		public vsCMElement Kind
		{
			get { return m_codeFunction.Kind; }
		}

		private vsCMOverrideKind ObtainOverride()
		{
			//set default return value
			vsCMOverrideKind ovkind = vsCMOverrideKind.vsCMOverrideKindNone;
			// Stays empty if the outer try fails, so no keyword matches and the result is None.
			string strText = string.Empty;

			try
			{
				EditPoint epoint = m_codeFunction.StartPoint.CreateEditPoint();
				try
				{
					strText = epoint.GetText(m_codeFunction.GetStartPoint(vsCMPart.vsCMPartBody));
				}
				catch
				{
					// Members without a body (abstract or interface) are read up to their end.
					strText = epoint.GetText(m_codeFunction.EndPoint);
				}
			}
			catch
			{
			}

			// A Language that matches neither GUID skips both branches and returns None.
			if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
			{
				if (strText.IndexOf("Overrides ") > 0)
				{
					ovkind = ovkind | vsCMOverrideKind.vsCMOverrideKindOverride;
				}

				if (strText.IndexOf("MustOverride ") > 0)
				{
					ovkind = ovkind | vsCMOverrideKind.vsCMOverrideKindAbstract;
				}

				// "NotOverridable " contains "Overridable ", so it is removed before the virtual
				// test. For example, "Public NotOverridable Overrides Sub F()" becomes "Public
				// Overrides Sub F()", which yields Override and Sealed but not Virtual.
				if (strText.Replace("NotOverridable ", string.Empty).IndexOf("Overridable ") > 0)
				{
					ovkind = ovkind | vsCMOverrideKind.vsCMOverrideKindVirtual;
				}

				if (strText.IndexOf("NotOverridable ") > 0)
				{
					ovkind = ovkind | vsCMOverrideKind.vsCMOverrideKindSealed;
				}

				if (strText.IndexOf("Shadows ") > 0)
				{
					ovkind = ovkind | vsCMOverrideKind.vsCMOverrideKindNew;
				}

				//if not override, abstract or virtual, then it must be vsCMOverrideKindNone
			}
			else if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
			{
				if (strText.IndexOf("override ") > 0)
				{
					ovkind = ovkind | vsCMOverrideKind.vsCMOverrideKindOverride;
				}

				if (strText.IndexOf("abstract ") > 0)
				{
					ovkind = ovkind | vsCMOverrideKind.vsCMOverrideKindAbstract;
				}

				if (strText.IndexOf("virtual ") > 0)
				{
					ovkind = ovkind | vsCMOverrideKind.vsCMOverrideKindVirtual;
				}

				if (strText.IndexOf("sealed ") > 0)
				{
					ovkind = ovkind | vsCMOverrideKind.vsCMOverrideKindSealed;
				}

				// The leading space is part of the match, so "new" must follow another token to be
				// counted.
				if (strText.IndexOf(" new ") > 0)
				{
					ovkind = ovkind | vsCMOverrideKind.vsCMOverrideKindNew;
				}

				//if not override, abstract or virtual, then it must be vsCMOverrideKindNone
			}

			return ovkind;
		}

		public CodeTypeRef Type
		{
			get { return m_codeFunction.Type; }
		}

		public CodeElements Parameters
		{
			get { return m_codeFunction.Parameters; }
		}

		public bool IsOverloaded
		{
			get { return m_codeFunction.IsOverloaded; }
		}

		public vsCMAccess Access
		{
			get { return m_codeFunction.Access; }
		}

		public bool IsShared
		{
			get { return m_codeFunction.IsShared; }
		}

		public CodeFunction Function
		{
			get { return m_codeFunction; }
		}

		public vsCMOverrideKind OverrideKind
		{
			get { return m_overrideKind; }
		}

		public vsCMFunction FunctionKind
		{
			get { return m_codeFunction.FunctionKind; }
		}

		public string get_Prototype(int Flags)
		{
		    return m_codeFunction.get_Prototype(Flags);
		}

        public string Name
	    {
	        get { return m_codeFunction.Name; }
	    }
	}
}
