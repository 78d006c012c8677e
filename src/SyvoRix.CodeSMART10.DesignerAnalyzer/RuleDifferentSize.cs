using System;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
	/// <summary>
	/// A rule for checking the 'Width' and 'Height' size values between proximity controls on designer.
	/// </summary>
	internal class RuleDifferentSize : IRule														// PROD-2211
	{
		#region Constants
		/// <summary>
		/// Category of violated rule.
		/// </summary>
		private const string S_CATEGORY = "Controls with minor size differences";
		#endregion Constants

		#region Private Fields

		/// <summary>
		/// A wrapper for the solution item (designer) being analyzed by the rule.
		/// </summary>
		private DesignerWrapper m_designerWrapper;
		private int m_grid = 0;
		private bool m_bOnlyWarnIdentical = false;
		private PairControlsCollection m_pairAlignCollection;

		#endregion Private Fields

		#region Constructor
		/// <summary>
		/// Prepares a new instance (sets the designer wrapper to the given one).
		/// </summary>
		/// <param name="designerWrapper">Designer wrapper to be set.</param>
		public RuleDifferentSize(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
			m_pairAlignCollection = new PairControlsCollection();
			// The configured size deviation is the largest width or height difference that still
			// counts as a minor difference.
			m_grid = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._SizeDeviation;
			m_bOnlyWarnIdentical = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._CtlSameSizeWarn;
		}
		#endregion Constructor

		#region Events
		/// <summary>
		/// Represents the method that will handle the Issue event.
		/// </summary>
		/// <param name="sender">The source of the event. Usually this is an instance of RuleDifferentSize.</param>
		/// <param name="args">Information which is used to indicate that an issue should be displayed.</param>
		public delegate void IssueEventHandler(object sender, IssueEventArgs args);

		/// <summary>
		/// Occurs when there is an issue to be displayed.
		/// </summary>
		public event IssueEventHandler Issue;
		#endregion Events

		#region ITask Members
		/// <summary>
		/// Raises the 'Issue' event passing the relevant arguments. In this case, the event will be actually raised only if a condition was met.
		/// </summary>
		/// <param name="e">Information which is used to indicate that an issue should be displayed.</param>
		protected virtual void OnIssue(IssueEventArgs e)
		{
			if (Issue != null)
				Issue(this, e);
		}

		/// <summary>
		/// Calculates an estimate of the duration of the current rule (required for progress meter).
		/// </summary>
		/// <returns>Estimated duration of the current rule (required for progress meter).</returns>
		public long EstimateProgressTotalRequirement()
		{
			return 1;
		}

		/// <summary>
		/// Does the actual processing required by this rule.
		/// </summary>
		/// <returns>One when the designer was analyzed, zero when it was skipped.</returns>
		public int Process()
		{
			int rules_devX = m_grid;
			int rules_devY = m_grid;

			if (m_designerWrapper.Controls == null)
				return 0;

			int iCount = m_designerWrapper.Controls.Count;

			// Every unordered pair is visited once, so each pair can add at most one width and one
			// height entry.
			for (int i = 0; i < iCount - 1; i++)
			{
				ControlWrapperRules controlX = m_designerWrapper.Controls[i];

				// Auto-sized controls are skipped because their size follows their content.
				if (controlX.HasSize && !AutoSizeTrue(controlX))
				{
					for (int j = i + 1; j < iCount; j++)
					{
						ControlWrapperRules controlY = m_designerWrapper.Controls[j];
						if (controlY.HasSize && !AutoSizeTrue(controlY))
						{
							// PROD-2211: we treat the case when controls are grouped
							bool bAlreadyIssueReported = false;
							// When the option is on, only controls of exactly the same runtime
							// type are compared.
							if (!m_bOnlyWarnIdentical || (m_bOnlyWarnIdentical && controlX.Component.GetType() == controlY.Component.GetType()))
							{
								if (!controlX.Equals(controlY))
								{
									// control widths
									int widthDiff = Math.Abs(controlX.Width - controlY.Width);
									// A difference of zero means equal sizes and is not reported;
									// only differences from 1 up to the deviation are.
									if (0 < widthDiff && widthDiff <= rules_devX)
									{
										PairControls newPair = new PairControls(controlX, controlY, EDirection.eLeft);
										// The suffix keeps the width and height entries of the
										// same pair apart when both are added.
										newPair.Key = newPair.Key + "W";
										m_pairAlignCollection.Add(newPair);
										bAlreadyIssueReported = true;
									}

									// control heights
									int heightDiff = Math.Abs(controlX.Height - controlY.Height);
									if (0 < heightDiff && heightDiff <= rules_devY)
									{
										PairControls newPair = new PairControls(controlX, controlY, EDirection.eTop);
										newPair.Key = newPair.Key + "H";
										m_pairAlignCollection.Add(newPair);
										bAlreadyIssueReported = true;
									}
								}
							}
						}
					}
				}
			}
			// Issues are raised only after all pairs are collected, in collection order.
			for (int counter = 0; counter < m_pairAlignCollection.Count; counter++)
			{
				PairControls pair = m_pairAlignCollection[counter];
				string sProperty = "";
				if (pair != null)
				{
					string sFirstComponentName = pair.FirstControl.ComponentName;
					switch (pair.Direction)
					{
						// eLeft stands for a width difference and eTop for a height difference
						// here, as mapped to the message below.
						case EDirection.eLeft:
							sProperty = "left";
							break;
						case EDirection.eTop:
							sProperty = "top";
							break;
					}


					string sPairComponentName = "Controls <" + sFirstComponentName + "> and <" + pair.SecondControl.ComponentName;
					string sCompumentalKeyValue = "Width";
					if (sProperty == "top")
						sCompumentalKeyValue = "Height";
					sPairComponentName += "> do not seem to have the same '" + sCompumentalKeyValue + "' values"; // PROD-2213 PROD-2214

					IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, sPairComponentName, S_CATEGORY, ESeverity.Moderate, pair.FirstControl.ComponentName);
					OnIssue(args);
				}
			}
			return 1;
		}
		#endregion ITask Members

		#region Helpers

		/// <summary>
		/// Helper function to test if an 'AutoSize' property value is 'true'.
		/// </summary>
		/// <param name="controlX">Candidate for test.</param>
		/// <returns>Boolean value corresponding to the 'AutoSize' property value.</returns>
		private bool AutoSizeTrue(ControlWrapperRules controlX)
		{
			return controlX.AutoSize;
		}
		#endregion Helpers
	}
}
