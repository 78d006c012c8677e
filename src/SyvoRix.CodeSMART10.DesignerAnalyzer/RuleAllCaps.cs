using System;
using System.ComponentModel;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer {
	/// <summary>
	/// Checks if the text of the control starts with more than one capitalized letter, using a stoplist of special cases.
	/// </summary>
	internal class RuleAllCaps : IRule {

		/// <summary>
		/// Issue-calling event.
		/// </summary>
		public event IssueEventHandler Issue;

		/// <summary>
		/// Category used when calling issue events
		/// </summary>
		private const string S_CATEGORY = "Controls with caption in upper case";

		/// <summary>
		/// Reference to the designer.
		/// </summary>
		private DesignerWrapper m_designerWrapper;

		public RuleAllCaps(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
		} //RuleAllCaps1

		protected virtual void OnIssue(IssueEventArgs e)
		{
			if (Issue != null) 
			{
				Issue(this, e);
			}
		}//OnIssue

		public long EstimateProgressTotalRequirement()
		{
			// Reads Controls.Count with the same null check that Process makes, so it returns 0 if
			// Controls is null.
			if (m_designerWrapper.Controls == null) return 0;
			return m_designerWrapper.Controls.Count;
		}//EstimateProgressTotalRequirement

		public int Process()
		{
			string control_string = "";

			// Returns 0 when there is no control list and 1 after a full pass, whether or not any
			// issue was raised.
			if (m_designerWrapper.Controls == null) return 0;

			ControlWrapperRules control;

			foreach (
					ControlWrapperRules aControl
				in 
					m_designerWrapper.Controls.FindAll(
						new Predicate<ControlWrapperRules> (IsControlAndHasTextProperty)
					)
			)
			{
				control = aControl;
				// Upper-cases the caption after ClearAmp, which is given the text with its
				// mnemonic marker.
				control_string = Globals.ClearAmp(control.Text.ToUpper());

				// An issue needs a non-empty result, no stoplist match, at least one letter, and
				// the original caption equal to the upper-cased one. Example: "SAVE" is flagged,
				// "Save" is not; "OK" and "C#:" are skipped as exceptions, and "123" has no
				// letter.
				if (
						control_string.Length > 0
					&&	!IsException(control_string)
					&&	AcceptableString(control_string)
					&&	(control.Text.Equals(control.Text.ToUpper()))
				)	 
				{
					string text = "The <" + control.ComponentName + "> control has the caption property value in upper case";

					IssueEventArgs args = new IssueEventArgs(
						m_designerWrapper.ProjectName, 
						m_designerWrapper.ProjectItemName, 
						m_designerWrapper.ProjectItemPath, 
						text, 
						S_CATEGORY, 
						ESeverity.Moderate,
						control.ComponentName							
					);
				
					OnIssue(args);
				}
				
			} //foreach	
			return 1;
		}//Process

			
		/// <summary>
		/// Determines whether the given string is an exception.
		/// </summary>
		/// <param name="sX">String being tested.</param>
		/// <returns>True if string is an exception, false if not.</returns>
		private bool IsException(string sX)
		{
			// Upper-cases again so the stoplist comparison ignores case even when the caller has
			// not done so.
			sX = sX.ToUpper();

			// Drops one trailing colon so label captions such as "VB.NET:" still match the
			// stoplist.
			if (sX.EndsWith(":")) 
			{
				sX = sX.Substring(0, sX.Length-1);
			}

			if (
			sX.Equals("OK") || 
				sX.Equals("C#") || 
				sX.Equals("VB") || 
				sX.Equals("VB.NET") || 
				sX.Equals("J#") || 
				sX.Equals("C++") || 
				sX.Equals("ASP") || 
				sX.Equals("ASP.NET") )
			{
				return true;
			}
			return false;
		}//IsException

		
		/// <summary>
		/// Determines whether the given string is acceptable, given the criteria set forth by the analyzer.
		/// Ascertains that it features at least one letter.
		/// </summary>
		/// <param name="sX">The string being tested.</param>
		/// <returns>Returns true if the string is acceptable (passes all prescribed tests).  Returns false otherwise.</returns>
		private bool AcceptableString(string sX)
		{
			sX = sX.ToUpper();
			// Char.IsLetter counts letters of any script, so a caption made only of digits or
			// symbols is not reported.
			for(int i=0; i<sX.Length;i++)	{	
				if (Char.IsLetter(sX, i))
					return true;
			}
			return false;
		
		}//AcceptableString

		/// <summary>
		/// This is a predicate that tests whether the given control isControl and has a text property.
		/// </summary>
		/// <param name="control">The aControl being tested by the predicate.</param>
		/// <returns>True if the control isControl and hasTextProperty, false if not.</returns>		
		private bool IsControlAndHasTextProperty(ControlWrapperRules control)
		{
			// Only components that are controls, expose Text and carry a mnemonic are checked.
			return control.GetIsControl && control.HasTextProperty && control.GetHasMnemonic;
		}//IsControlAndHasTextProperty

		/// <summary>
		/// Handler for the Issue event.
		/// </summary>
		public delegate void IssueEventHandler(object sender, IssueEventArgs args);
	}
}//SyvoRix.CodeSMART10.DesignerAnalyzer
