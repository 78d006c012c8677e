using System;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
	/// <summary>
	/// A rule for checking the alignment of controls on designer (pairwise).
	/// </summary>
	internal class RuleNotAligned : IRule                           // PROD-2210, PROD-2211
	{
		#region Constants

		/// <summary>
		/// Category of violated rule.
		/// </summary>
		private const string S_CATEGORY = "Controls that might be incorrectly aligned";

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
		public RuleNotAligned(DesignerWrapper designerWrapper)
		{
			this.m_designerWrapper = designerWrapper;
			m_pairAlignCollection = new PairControlsCollection();
            m_grid = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._MisallignedDeviation;
            m_bOnlyWarnIdentical = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._CtlMisalignedWarn;
		}
		#endregion Constructor

		#region Events

		/// <summary>
		/// Represents the method that will handle the Issue event.
		/// </summary>
		/// <param name="sender">The source of the event. Usually this is an instance of RuleNotAligned.</param>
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

			// PROD-2211
			if (m_designerWrapper.Controls == null)
				return 0;

			int iCount = m_designerWrapper.Controls.Count;

			// Each unordered pair is visited once.
			for (int i = 0; i < iCount - 1; i++)
			{
				ControlWrapperRules controlX = m_designerWrapper.Controls[i];

				if (controlX.HasSize && controlX.HasLocation && !AutoSizeTrue(controlX))
				{
					for (int j = i + 1; j < iCount; j++)
					{
						ControlWrapperRules controlY = m_designerWrapper.Controls[j];
						if (controlY.HasSize && controlY.HasLocation && !AutoSizeTrue(controlY))
						{
							bool bAlreadyIssueReported = false;
							// When the option is on, only controls of exactly the same runtime
							// type are compared.
							if (!m_bOnlyWarnIdentical || (m_bOnlyWarnIdentical && controlX.Component.GetType() == controlY.Component.GetType()))
							{
								if (!controlX.Equals(controlY))
								{
									int xDiff;
									int yDiff;
									xDiff = Math.Abs(controlX.Left - controlY.Left);
									// The checks run left, top, right, bottom and stop at the
									// first near miss, so a pair gives at most one issue.
									if (0 < xDiff && xDiff <= rules_devX)
									{
										PairControls newPair = new PairControls(controlX, controlY, EDirection.eLeft);
										m_pairAlignCollection.Add(newPair);
										bAlreadyIssueReported = true;
									}
									if (!bAlreadyIssueReported)
									{
										yDiff = Math.Abs(controlX.Top - controlY.Top);
										if (0 < yDiff && yDiff <= rules_devY)
										{
											PairControls newPair = new PairControls(controlX, controlY, EDirection.eTop);
											m_pairAlignCollection.Add(newPair);
											bAlreadyIssueReported = true;
										}
									}

									if (!bAlreadyIssueReported)
									{
										// Right edges are compared as left plus width; example: 10
										// + 100 and 12 + 97 differ by 1.
										xDiff = Math.Abs(controlX.Left + controlX.Width - controlY.Left - controlY.Width);
										if (0 < xDiff && xDiff <= rules_devX)
										{
											PairControls newPair = new PairControls(controlX, controlY, EDirection.eRight);
											m_pairAlignCollection.Add(newPair);
											bAlreadyIssueReported = true;
										}
									}
									if (!bAlreadyIssueReported)
									{
										// Bottom edges are compared as top plus height.
										yDiff = Math.Abs(controlX.Top + controlX.Height - controlY.Top - controlY.Height);
										if (0 < yDiff && yDiff <= rules_devY)
										{
											PairControls newPair = new PairControls(controlX, controlY, EDirection.eBottom);
											m_pairAlignCollection.Add(newPair);
											bAlreadyIssueReported = true;
										}
									}
								}
							}
						}
					}
				}
			}
			for (int counter = 0; counter < m_pairAlignCollection.Count; counter++)
			{
				PairControls pair = m_pairAlignCollection[counter];
                string sProperty = "";
				if (pair != null)
				{
					string sFirstComponentName = pair.FirstControl.ComponentName;
					switch (pair.Direction)
					{
						case EDirection.eLeft:
							sProperty = "left";
							break;
						case EDirection.eTop:
							sProperty = "top";
							break;
						case EDirection.eRight:
							sProperty = "right";
							break;
						case EDirection.eBottom:
							sProperty = "bottom";
							break;
					}
					string sPairComponentName = "Controls <" + sFirstComponentName + "> and <" + pair.SecondControl.ComponentName;
					sPairComponentName += "> do not seem to be properly aligned on their '" + sProperty + "' values"; // PROD-2211

					IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, sPairComponentName, S_CATEGORY, ESeverity.Moderate, pair.FirstControl.ComponentName);			// PROD-2211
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
