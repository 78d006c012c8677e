using System;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	/// <summary>
	/// Wrapper class for exposing not directly supported property properties
	/// </summary>
	internal class CodeProperty2
	{
		/// <summary>
		/// Both values are computed once at construction.
		/// </summary>
		private bool m_isShared;
		private vsCMOverrideKind m_overrideKind;
		private CodeProperty m_codeProperty = null;

		/// <summary>
		/// Public constructor
		/// </summary>
		public CodeProperty2(CodeProperty codeProperty)
		{
			m_codeProperty = codeProperty;
			m_isShared = ObtainShared();
			m_overrideKind = ObtainOverride();
		}

		private vsCMOverrideKind ObtainOverride()
		{
			vsCMOverrideKind ovkind = vsCMOverrideKind.vsCMOverrideKindNone;
			string strText = string.Empty;

			try
			{
				// Reading the text can throw for some elements; strText then stays empty and the
				// kind stays None.
				EditPoint epoint = m_codeProperty.StartPoint.CreateEditPoint();

				//VB
				if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
				{
					try
					{
						strText = epoint.GetText(m_codeProperty.GetStartPoint(vsCMPart.vsCMPartBody));
					}
					catch
					{
						// A MustOverride property has no body, so it is read up to its end.
						strText = epoint.GetText(m_codeProperty.EndPoint);
					}
				}
					//CSharp
				else if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
				{
					// C# reads up to the navigate point rather than the body, so only the
					// declaration header is scanned.
					strText = epoint.GetText(m_codeProperty.GetStartPoint(vsCMPart.vsCMPartNavigate));
				}
			}
			catch
			{
			}

			// Flags are combined with OR, so several modifiers can be reported together. Each
			// keyword must appear after position 0 and include its trailing space.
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

				// The leading space keeps identifiers that end in "new" from matching.
				if (strText.IndexOf(" new ") > 0)
				{
					ovkind = ovkind | vsCMOverrideKind.vsCMOverrideKindNew;
				}

				//if not override, abstract or virtual, then it must be vsCMOverrideKindNone
			}

		    return ovkind;
		}

		private bool ObtainShared()
		{
			// A getter, when present, decides the result by itself; the setter is checked only
			// when there is no getter.
			CodeFunction codeFunction = m_codeProperty.Getter;
			if (codeFunction != null) return codeFunction.IsShared;

			codeFunction = m_codeProperty.Setter;
			return (codeFunction != null) && (codeFunction.IsShared);
		}

		/// <summary>
		/// List of properties exposed
		/// </summary>
		public bool IsShared
		{
			get { return m_isShared; }
		}

		/// <summary>
		/// List of properties exposed
		/// </summary>
		public vsCMOverrideKind OverrideKind
		{
			get { return m_overrideKind; }
		}
	}
}
