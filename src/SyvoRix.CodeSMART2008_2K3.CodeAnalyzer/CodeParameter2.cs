using System;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	/// <summary>
	/// Wrapper class for exposing not directly supported parameter properties
	/// </summary>
	internal class CodeParameter2
	{
		/// <summary>
		/// Computed once in the constructor; later edits to the source are not reflected.
		/// </summary>
		private vsCMParameterKind m_parameterKind;
		private CodeParameter m_codeParameter =   null;

		/// <summary>
		/// Public constructor
		/// </summary>
		public CodeParameter2(CodeParameter codeparameter)
		{
			m_codeParameter = codeparameter;
			m_parameterKind = GetParameterKind();
		}

		/// <summary>
		/// List of properties exposed
		/// </summary>
		public CodeTypeRef Type
		{
			get { return m_codeParameter.Type; }
		}

		private vsCMParameterKind GetParameterKind()
		{
			//set default return value
			vsCMParameterKind ParameterKind = vsCMParameterKind.vsCMParameterKindNone;

			// Only the Visual Basic branch is checked; for other languages the kind stays None.
			if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
			{
				//Can only determine if a parameter is optional from the owners prototype
				CodeFunction codeFunction = m_codeParameter.Parent as CodeFunction;
				if (codeFunction != null)
				{
					// Prototype text with default values included, so an optional parameter
					// appears as "name=".
					string prototype = codeFunction.get_Prototype((int) vsCMPrototype.vsCMPrototypeParamDefaultValues);
					// Needs a match after position 0, since a name at the very start is not a
					// parameter. A parameter whose name ends another name followed by "=" also
					// matches.
					if (prototype.IndexOf(m_codeParameter.Name + "=") > 0)
					{
						ParameterKind = vsCMParameterKind.vsCMParameterKindOptional;
					}
				}

			}

			return ParameterKind;
		}

		public vsCMParameterKind ParameterKind
		{
			get { return m_parameterKind; }
		}
	}
}
