/*
 * Finds pairs of selected controls whose left, top, right or bottom edges differ by a small
 * nonzero amount, up to a deviation read from Options, and reports each pair as a
 * moderate-severity Issue. Process compares every unordered pair once and records at most one
 * PairControls per pair in a collection kept on the instance. A second loop over that collection
 * builds the messages. Controls lacking size or location, or with AutoSize set, are left out, and
 * an option can limit comparisons to controls of the same runtime type.
 */
using System;
using CSSupportNet;
using CSDesignerANet;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Controls that might be incorrectly aligned
	/// </summary>
	internal class RuleNotAligned : IRule
	{
		#region Constants

		private const string S_CATEGORY = "Controls that might be incorrectly aligned";

		#endregion
		#region Private members

		private DesignerWrapper m_designerWrapper = null;
		/// <summary>
		/// Largest edge difference still treated as misalignment, in the same units as Left and
		/// Top; both axes use it.
		/// </summary>
		private int m_grid;
		/// <summary>
		/// When true, only controls whose components share the same runtime type are compared.
		/// </summary>
		private bool m_bOnlyWarnIdentical;
		/// <summary>
		/// Shared between the two passes of Process; it is created once per rule instance.
		/// </summary>
		private PairControlsCollection m_pairAlignCollection;

		#endregion

		#region Constructors
		public RuleNotAligned(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
			m_pairAlignCollection = new PairControlsCollection();

			m_grid = Options._MisallignedDeviation;
			m_bOnlyWarnIdentical = Options._CtlMisalignedWarn;
		}

		#endregion

		#region IRule Members

		#region Event handling

		public delegate void IssueEventHandler( object sender, IssueEventArgs args );
		public event IssueEventHandler Issue;

		protected virtual void OnIssue( IssueEventArgs e )
		{
			if ( Issue != null )
			{
				Issue( this, e );	
			}
		}

		#endregion

		public long EstimateProgressTotalRequirement()
		{
			return 1;
		}

		public int Process()
		{
			bool bMisaligned;
			int testX = m_grid;
			int testY = m_grid;

			if(m_designerWrapper.Controls == null)
				return(0);//User didn't select any components
			
			//get all badly misaligned control pairs
			int maxRange = m_designerWrapper.Controls.Count;				
			// Each unordered pair is visited once because the inner loop starts at i+1; for n
			// controls that is n(n-1)/2 comparisons.
			for(int i=0; i < maxRange ;i++)
			{
				ControlWrapperRules controlX = (ControlWrapperRules)m_designerWrapper.Controls[i];
				if (controlX.HasSize
					&& controlX.HasLocation
					&& !AutoSizeTrue(controlX))
				{
					for( int j= i+1; j < maxRange ;j++)
					{
						ControlWrapperRules controlXX = (ControlWrapperRules)m_designerWrapper.Controls[j];
						if (controlXX.HasSize
							&& controlXX.HasLocation
							&& !AutoSizeTrue(controlXX))
						{
							bMisaligned = false;
							// With the option off every pair is compared; with it on, only pairs
							// whose components have the same runtime type.
							if(!m_bOnlyWarnIdentical || (m_bOnlyWarnIdentical && controlX.Component.GetType() == controlXX.Component.GetType()))
							{
								if(!controlX.Equals(controlXX))
								{
									int diffX = Math.Abs(controlX.Left - controlXX.Left);
									// Zero difference means aligned, and a difference above the
									// deviation is taken as deliberate; with deviation 4, lefts 10
									// and 13 give 3 and are reported, while lefts 10 and 20 are
									// not.
									if ((diffX > 0) && (diffX <= testX))
									{
										PairControls pair = new PairControls(controlX, controlXX, EDirection.eLeft);
										m_pairAlignCollection.Add(pair);
										bMisaligned = true;
									}
									// Edges are tried in the order left, top, right, bottom and
									// the first hit wins, so a pair is recorded at most once.
									if (!bMisaligned)
									{
										int diffY = Math.Abs(controlX.Top - controlXX.Top);
										if ((diffY > 0) && (diffY <= testY))
										{
											PairControls pair = new PairControls(controlX, controlXX, EDirection.eTop);
											m_pairAlignCollection.Add(pair);
											bMisaligned = true;
										}
									}

									if (!bMisaligned)
									{
										// Right edges are Left plus Width; two controls at left 10
										// with widths 50 and 53 pass the left test but end at 60
										// and 63, a difference of 3.
										int diffRight = Math.Abs(controlX.Left + controlX.Width - controlXX.Left - controlXX.Width);
										if ((diffRight > 0) && (diffRight <= testX))
										{
											PairControls pair = new PairControls(controlX, controlXX, EDirection.eRight);
											m_pairAlignCollection.Add(pair);
											bMisaligned = true;
										}
									}
									if (!bMisaligned)
									{
										// Bottom edges are Top plus Height, tested only when no
										// other edge matched.
										int diffY = Math.Abs(controlX.Top + controlX.Height - controlXX.Top - controlXX.Height);
										if ((diffY > 0) && (diffY <= testY))
										{
											PairControls pair = new PairControls(controlX, controlXX, EDirection.eBottom);
											m_pairAlignCollection.Add(pair);
											bMisaligned = true;
										}
									}
								}
							}
						}
					}
				}
			}
			//now output it to the output window
			
			for(int i = 0; i< m_pairAlignCollection.Count; i++)
			{
				string direction = "";
				PairControls pair = m_pairAlignCollection[i];
				if (pair!=null)
				{
					string s1 = pair.FirstControl.ComponentName;

					// The direction word fills the message; a value outside the four cases leaves
					// it empty.
					switch(pair.Direction)
					{
						case EDirection.eLeft:
							direction = "left";
							break;
						case EDirection.eTop:
							direction = "top";
							break;
						case EDirection.eRight:
							direction = "right";
							break;
						case EDirection.eBottom:
							direction = "bottom";
							break;
						default:
							//will not happen
							break;
					}
					string error = "Controls <" + s1 + "> and <" + pair.SecondControl.ComponentName;
					error += "> do not seem to be properly aligned on their '" + direction + "' values";
					// The issue is attributed to the first control of the pair, the one with the
					// lower index in Controls.
					IssueEventArgs issueAtLabel = new IssueEventArgs ( 
						m_designerWrapper.ProjectName, 
						m_designerWrapper.ProjectItemName, 
						m_designerWrapper.ProjectItemPath, 
						error,
						S_CATEGORY,
						ESeverity.Moderate,
						pair.FirstControl.ComponentName ); 
					OnIssue ( issueAtLabel );
				}
			}
			return(1);
		}

		#endregion

		/// <summary>
		/// Controls that size themselves are excluded from every comparison.
		/// </summary>
		private bool AutoSizeTrue(ControlWrapperRules controlX)
		{
			return (controlX.AutoSize);
		}
	}
}
