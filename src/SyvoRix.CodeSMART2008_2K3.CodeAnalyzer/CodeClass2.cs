using System;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	/// <summary>
	/// Wrapper class for exposing not directly supported class properties
	/// </summary>
	internal class CodeClass2
	{
		private vsCMInheritanceKind m_inheritanceKind;
		private CodeClass m_codeClass =   null;

		/// <summary>
		/// Public constructor
		/// </summary>
		public CodeClass2(CodeClass codeclass)
		{
			m_codeClass = codeclass;
			m_inheritanceKind = GetInheritanceKind();
		}

		private vsCMInheritanceKind GetInheritanceKind()
		{
			//can get via .Net
			if (m_codeClass.IsAbstract)
			{
				return vsCMInheritanceKind.vsCMInheritanceKindAbstract;
			}

			// Text from the class start up to its body, which holds the declaration modifiers.
			EditPoint epoint = m_codeClass.StartPoint.CreateEditPoint();
			string strText = epoint.GetText(m_codeClass.GetStartPoint(vsCMPart.vsCMPartBody));

			if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
			{

				// A match at position 0 is ignored, so the keyword must follow something else on
				// the line. The text is matched anywhere, including inside names and comments.
				if (strText.IndexOf("NotInheritable ") > 0)
				{
					return vsCMInheritanceKind.vsCMInheritanceKindSealed;
				}

			}
			else if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
			{
				if (strText.IndexOf("sealed ") > 0)
				{
					return vsCMInheritanceKind.vsCMInheritanceKindSealed;
				}
			}

			//if not abstract or not sealed, then it must be none
			return vsCMInheritanceKind.vsCMInheritanceKindNone;
		}

		/// <summary>
		/// List of properties exposed
		/// </summary>
		public bool IsAbstract
		{
			get { return m_codeClass.IsAbstract; }
		}

		/// <summary>
		/// List of properties exposed
		/// </summary>
		public vsCMInheritanceKind InheritanceKind
		{
			get { return m_inheritanceKind; }
		}
	}
}
