using System;
using SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// This class checks the AllCaps rule: all controls with
	/// a Text property with alfabetic character with an 
	/// upper case. 
	/// </summary>
	internal class RuleAllCaps : IRule
	{
		private const string S_CATEGORY = "Controls with caption in upper case";
		private DesignerWrapper m_designerWrapper = null;

		#region Constructor
			public RuleAllCaps(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
		}
#endregion

#region Events
		#region The IssueEventHandler Delegate

		/// <summary>
		/// In order to "raise" an event, a delegate must be defined first.
		/// </summary>
	public delegate void IssueEventHandler(object sender, IssueEventArgs args);


	#endregion

		/// <summary>
		/// The Rule will report the defect to the callback routine provided in order to <b>register</b>
		/// itself with the <see cref="Issue"/> event used to "raise" the issues. 
		/// </summary>
		public event IssueEventHandler Issue;

		/// <summary>
		/// With no subscribers the issue is dropped silently.
		/// </summary>
		protected virtual void OnIssue(IssueEventArgs e) 
		{
			// Invokes the delegates. 
			if(Issue != null) Issue(this, e);
		}		

#endregion
		// ------------------ EstimateProgressTotalRquirement ---------------------
		// Return the number of control of the designer
		public long EstimateProgressTotalRequirement()
		{
				// Counts every control, including those Process skips.
				return m_designerWrapper.Controls.Count;
		}
		// --------------------- Process ----------------------
		public int Process()
		{
			string cad = "";
			// No controls means no issues and a result of 0. Otherwise a full pass returns 1.
			if (m_designerWrapper.Controls==null)
				return 0;
			
			foreach (ControlWrapperRules wrapperRules in m_designerWrapper.Controls)
			{
				// All three conditions must hold: a control, a Text property and a mnemonic.
				if (this.IsControlAndHasTextProperty(wrapperRules))
				{
					// Ampersands are cleared from the upper-cased text. Text is compared below
					// with its ampersands cleared as well.
					cad = Globals.ClearAmp(wrapperRules.Text.ToUpper());
			
					// The letter test drops captions like "123" or "...", which equal their own
					// upper case. The last test reports the caption only when the processed form
					// equals Text without ampersands.
					if (cad.Length > 0 && 
						!this.IsException(cad) && 
						AcceptableString(cad) && 
						cad.Equals(Globals.ClearAmp(wrapperRules.Text)))
					{
						IssueEventArgs myArgs = new IssueEventArgs(	m_designerWrapper.ProjectName, 
																	m_designerWrapper.ProjectItemName,
																	m_designerWrapper.ProjectItemPath,
																	"The <" + wrapperRules.ComponentName + "> control has the caption property value in upper case",
																	S_CATEGORY, 
																	ESeverity.Moderate, 
																	wrapperRules.ComponentName);
						OnIssue(myArgs); // Causes the event to be "raised".
					}
				}
			}
			return 1;
		} // Process
					
		/// <summary>
		/// This method return true if the string is an exception.
		/// </summary>
		/// <param name="sX">String evaluated.</param>
		/// <returns>True if the string is an exception.</returns>
		private bool IsException(string sX)
		{
			sX = sX.ToUpper();
			// Only one trailing colon is removed. "OK:" matches, "OK::" does not.
			if (sX.EndsWith(":"))
			{
				sX = sX.Substring(0, sX.Length - 1);
			}
			// Exact whole-caption matches only. "OK BUTTON" is still reported.
			if (sX.Equals("OK") || sX.Equals("C#") || sX.Equals("VB") || sX.Equals("VB.NET") || sX.Equals("J#")  || sX.Equals("C++") || sX.Equals("ASP") || sX.Equals("ASP.NET"))
			{
				return true;
			}
			return false;
		}
		/// <summary>
		/// This method return true if the control has the property 
		/// Text, if the control has the property mnemonic and if 
		/// contains the & char.
		/// </summary>
		/// <returns>
		/// Returns true if the control has the property 
		/// Text, if the control has the property mnemonic and if 
		/// contains the & char.</returns>
		private bool IsControlAndHasTextProperty(ControlWrapperRules control)
		{
			return (control.GetIsControl && control.HasTextProperty  && control.GetHasMnemonic);
		}
		// AcceptableString
		/// <summary>
		/// This method return true if the string contains at least one letter.
		/// </summary>
		/// <param name="sX">String to evaluated.</param>
		/// <returns>Return true if the string contains a letter
		/// (<see cref="System.Char.IsLetter(string, int)"/>).</returns>
		private bool AcceptableString(string sX)
		{
			sX = sX.ToUpper();
			// letters test
			for (int i = 0; i < sX.Length; i++) 
			{ 
				// Letters of any script count, so "É" qualifies and "42" does not.
				if (char.IsLetter(sX, i)) 
				{
					return true;
				}
			}
			return false;
		}

	}
}
