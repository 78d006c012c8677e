using System;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	/// <summary>
	/// Handles Import (Visual Basic) and Using (CSharp) statements
	/// </summary>
	internal class CodeImport
	{
		/// <summary>
		/// Both fields start empty; at most one is set by GetData.
		/// </summary>
		private string m_namespace;
		private string m_alias;

		/// <summary>
		/// Public constructor
		/// </summary>
		public CodeImport(string Line)
		{
			m_namespace = "";
			m_alias = "";
			GetData(Line);
		}

		public void GetData(string Line)
		{
			long intPos;
			string strTemp;

			if (Utils.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
			{
				// The line must start with the keyword exactly, with no leading spaces; otherwise
				// both fields stay empty.
				intPos = Line.IndexOf("Imports ");
				if (intPos != 0) return;

				// get namespace/alias
				strTemp = Line.Substring("Imports ".Length).Trim();

				//is there an '='
				intPos = strTemp.IndexOf("=");
				if (intPos < 0)
				{
					m_namespace = strTemp;
				}
				else
				{
					// For an alias form such as "X = A.B", only the alias "X" is kept and
					// Namespace stays empty.
					m_alias = strTemp.Substring(0, (int) intPos).Trim();
					return;
				}
			}
			else if (Utils.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
			{
				intPos = Line.IndexOf("using ");
				if (intPos != 0) return;

				// get namespace/alias
				strTemp = Line.Substring("using ".Length).Replace(";","").Trim();

				//is there an '='
				intPos = strTemp.IndexOf("=");
				if (intPos < 0)
				{
					m_namespace = strTemp;
				}
				else
				{
					m_alias = strTemp.Substring(0, (int) intPos).Trim();
				}
			}

		}


		/// <summary>
		/// List of properties exposed
		/// </summary>
		public string Namespace
		{
			get { return m_namespace; }
		}

		/// <summary>
		/// List of properties exposed
		/// </summary>
		public string Alias
		{
			get { return m_alias; }
		}
	}
}
