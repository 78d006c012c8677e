using System;
 

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
	/// <summary>
	/// All CAPITAL letters in control's text property 
	/// </summary>
	internal class RuleAllCaps : IRule
	{
		
		#region private variables
		private const string S_CATEGORY = "Controls with caption in upper case";
		private DesignerWrapper m_designerWrapper;
		#endregion

		#region public types
		public delegate void IssueEventHandler(object sender, IssueEventArgs args);
		#endregion	

		#region public events
		public event IssueEventHandler Issue;

		protected virtual void OnIssue(IssueEventArgs e)
		{
			if (Issue != null)
			{
				Issue(this, e);
			}
		}
		#endregion

		#region construction


		public RuleAllCaps(DesignerWrapper designerWrapper)
		{       
			m_designerWrapper = designerWrapper;
		}
		#endregion

		#region public methods

		/// <summary>
		/// Estimate total amount of work to do
		/// </summary>
		/// <returns></returns>
		public long EstimateProgressTotalRequirement()
		{
			return m_designerWrapper.Controls.Count;
		}

		/// <summary>
		/// Main entry into rules. It is caller's resposibility to
		/// make sure that no exceptions are leaking out. Return 0 on failed, 1 on success    
		/// </summary>
		/// <returns></returns>
		public int Process()
		{
			string sTmp = "";

			if (m_designerWrapper.Controls == null)
			{
				return 0;
			}

			// Only controls that have a mnemonic are checked, so an all-caps caption with no
			// ampersand is never reported.
			foreach(ControlWrapperRules control in m_designerWrapper.Controls.FindAll(IsControlAndHasTextProperty))
			{
					
				// The uppercased text has its ampersands removed, and the comparison below removes
				// them from the raw Text too. With "&SAVE", "SAVE" is compared
				// against "SAVE", so the texts match and the caption is reported.
				sTmp = Globals.ClearAmp(control.Text.ToUpper());
				//if the text is all upper case
				if (sTmp.Length > 0 && !IsException(sTmp) && AcceptableString(sTmp) && sTmp.Equals(Globals.ClearAmp(control.Text)))
				{
					IssueEventArgs issue = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath , "The <" +  control.ComponentName + "> control has the caption property value in upper case" , S_CATEGORY, ESeverity.Moderate, control.ComponentName);
					OnIssue(issue);					
				}
			}
			// Returns 1 even if no issues were raised; 0 only means the control list was null.
			return 1;
		}
		#endregion

		#region private methods
		/// <summary>
		/// Check for OK, C# etc.
		/// </summary>
		/// <param name="sX"></param>
		/// <returns></returns>
		private bool IsException(string sX)
		{
			sX = sX.ToUpper();
			// Only one trailing colon is removed, so "OK:" matches as an exception but "OK::" does
			// not.
			if (sX.EndsWith(":"))
			{
				sX = sX.Substring(0, sX.Length - 1);
			}
			if (sX.Equals("OK") 
				|| sX.Equals("C#")
				|| sX.Equals("VB")
				|| sX.Equals("VB.NET")
				|| sX.Equals("J#")
				|| sX.Equals("C++")
				|| sX.Equals("ASP")
				|| sX.Equals("ASP.NET")
				)
			{
				return true ;
			}
			return false;
		}

		/// <summary>
		/// Test for at least one letter
		/// </summary>
		/// <param name="sX"></param>
		/// <returns></returns>
		private bool AcceptableString(string sX)
		{
			// Uppercasing does not change whether a character is a letter; any Unicode letter
			// counts.
			sX = sX.ToUpper();
			for (int i = 0; i < sX.Length; i++)
			{
				if (Char.IsLetter(sX, i))
				{
					return true;
				}
			}
			return false;
		}
		#endregion

		#region private helper methods
		/// <summary>
		/// Helper finding predicate. Only those controls that are indeed controls.
		/// </summary>
		/// <param name="control"></param>
		/// <returns></returns>
		private bool IsControlAndHasTextProperty(ControlWrapperRules control)
		{
			// if it's control and it has ampersand then process it
			return control.GetIsControl && control.HasTextProperty && control.GetHasMnemonic;
		}
		#endregion

	}
}
