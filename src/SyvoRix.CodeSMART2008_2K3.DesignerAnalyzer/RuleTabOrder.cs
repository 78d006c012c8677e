/*
 * Checks whether a designer's tab order follows its on-screen layout, and raises the Issue event
 * when it does not. Process copies each control that has all properties into two parallel arrays
 * and sends the rest to an exceptions array. It then sorts one copy by Top and moves controls that
 * sit close below their neighbour onto a shared row Top. Next it sorts that copy by Top and then
 * Left. Each existing TabIndex must equal that control's position in this layout order. Otherwise
 * one Moderate issue is raised for the whole designer.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Diagnostics;


namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	internal class RuleTabOrder: SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer.IRule
	{
		#region Constants

		private const string	S_CATEGORY = "Designers that appear to have an incorrect tab order";
		/// <summary>
		/// This is the largest vertical gap at which two neighbouring controls still count as the
		/// same row.
		/// </summary>
		private const int		GRID_STEP = 6;
		private const int		DEFCOST = -2147483647;

		#endregion

		#region Private members

		private DesignerWrapper m_designerWrapper = null;
		/// <summary>
		/// These arrays are sized to the full control count in the constructor; PopulateArrays
		/// later shrinks the existing and auto arrays to the complete controls only.
		/// </summary>
		private TabOrderElement[] m_aExistingOrder = null;
		private TabOrderElement[] m_aException = null;
		private TabOrderElement[] m_aAutoOrder = null;
		private int m_numException = 0;
		private int m_numExisting = 0;
		private int m_iGridStep;
		private bool m_bIsException;
		/// <summary>
		/// These are static search keys shared by every instance: FindControl reads m_sName and
		/// FindFromString reads m_sName1, so each must be set before its scan.
		/// </summary>
		private static String m_sName = "";
		private static String m_sName1 = "";

		#endregion

		// Constructor
		public RuleTabOrder(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
			m_iGridStep = GRID_STEP;

			//Set matrices
			int iSize;
			// All arrays are sized for every control up front, because how many controls are
			// complete is known only after PopulateArrays.
			iSize = m_designerWrapper.Controls.Count;
			m_aAutoOrder = new TabOrderElement[( uint ) iSize];
			m_aException = new TabOrderElement[( uint ) iSize];
			m_aExistingOrder = new TabOrderElement[( uint ) iSize];
		}

		// Create Event
		public delegate void IssueEventHandler(object sender, IssueEventArgs args);
		public event IssueEventHandler Issue;

		#region IRule Members

		// Raise Event
		protected virtual void OnIssue(IssueEventArgs e)
		{
			// Skipping the call when no handler is attached keeps raising from throwing.
			if (this.Issue != null)
			{
				Issue(this, e);
			}
		}


		public long EstimateProgressTotalRequirement()
		{
			return 1;
		}


		/// <summary>
		/// Returns 0 when the designer is skipped and 1 once the check has run, whether or not an
		/// issue was raised.
		/// </summary>
		public int Process()
		{
			int iHigher = -1;

			//if No controls return	
			if ( m_designerWrapper.Controls == null )
			{
				return 0;
			}
			//If Less than 2 controls return
			if ( m_designerWrapper.Controls.Count <=1 )
			{
				return 0;
			}

			//Populate arrays
			PopulateArrays();

			//Return if no value to compare
			iHigher = m_aAutoOrder.GetUpperBound(0);
			// The upper bound is -1 when no control had all properties, which leaves nothing to
			// order.
			if ( iHigher == -1 )
			{
				return 0;
			}

			//Calculate the aproximate Control position (Based in Top value)
			//******************************************************************
			SortElements(false);
			String sControl = "";
			String sPrevControl = "";
			ArrayList arrControlList = null;
			arrControlList = new ArrayList();
			// Working bottom-up in Top order, each control is paired with its predecessor when
			// neither is the other's parent and their original Tops differ by at most the grid
			// step; otherwise it is paired with itself and starts a new row.
			for ( var i = iHigher; i > 0; i-- )
			{
				sControl = m_aAutoOrder[i].Name;
				sPrevControl = m_aAutoOrder[i - 1].Name;

				if ( sControl != m_aAutoOrder[i - 1].ParentName && sPrevControl != m_aAutoOrder[i].ParentName )
				{
					if ( Math.Abs( m_aAutoOrder[i].Top - m_aAutoOrder[i - 1].Top ) <= m_iGridStep )
					{
						ControlToControl o = new ControlToControl( sControl, sPrevControl );
						arrControlList.Add( o );
					}
					else
					{
						ControlToControl o1 = new ControlToControl( sControl, sControl );
						arrControlList.Add( o1 );
					}
				}
				else
				{
					ControlToControl o2 = new ControlToControl( sControl, sControl );
					arrControlList.Add( o2 );
				}
			}

			// Index 0 has no predecessor, so it always starts its own row.
			sControl = m_aAutoOrder[0].Name;
			ControlToControl o3 = new ControlToControl( sControl, sControl );
			arrControlList.Add( o3 );

			String sControlParent = "";
			String sControlChild = "";
			// Ascending order lets the snapping chain. With Tops 10, 14 and 19, the pairs are
			// (14,10) and (19,14). So 14 becomes 10, then 19 copies the already updated 10, and
			// all three controls share one row.
			for ( var i1 = 1; i1 <= iHigher; i1++ )
			{
				sControlChild = m_aAutoOrder[i1].Name;
				m_sName1 = sControlChild;

				ControlToControl oControl = null;
				foreach ( ControlToControl o4 in arrControlList )
				{
					// The first pair whose first name matches is used, so duplicate names resolve
					// to the earliest pair added.
					if ( FindFromString( o4 ) )
					{
						oControl = o4;
						break;
					}
				}

				if ( oControl.Name2 != sControlChild )
				{
					sControlParent = oControl.Name2;

					int lastIndex = 0;
					// The partner is searched only among earlier entries; if it is not found, the
					// loop stops at i1 and the control keeps its own Top.
					for ( lastIndex = 0; lastIndex < i1; ++lastIndex )
					{
						string sTemp = m_aAutoOrder[lastIndex].Name;
						if ( sControlParent == sTemp )
						{
							break;
						}
					}
					m_aAutoOrder[i1].Top = m_aAutoOrder[lastIndex].Top;
				}
			}

			//END Tops Calculation
			//************************************************************

			//Calculate cost for each Element
			IComponent iComponent = null;
			// The component is found by name through FindControl. iComponent is not reset between
			// elements, so an unmatched name reuses the last component found.
			for ( var i2 = 0; i2 <= iHigher; i2++ )
			{
				sControl = m_aAutoOrder[i2].Name;
				m_sName = sControl;

				foreach ( object o5 in m_designerWrapper.Controls )
				{
					if ( FindControl( ( ControlWrapperRules ) o5 ) )
					{
						iComponent = ( ( ControlWrapperRules ) o5 ).Component;
						break;
					}
				}

				//the iComponent could have not been found
				if ( iComponent != null )
				{
					m_aAutoOrder[i2].Cost = CalculateCost(iComponent, m_aAutoOrder[i2].Left, m_aAutoOrder[i2].Top);
				}
			}

			//Sort by row Top, then by Left, and setup tabindexes
			SortElements(true);

			//If no perfect match report the error
			if (PerfectMatch() == false)
			{
				//**************************************
                IssueEventArgs	iIssueProp = new IssueEventArgs(
					m_designerWrapper.ProjectName,
					m_designerWrapper.ProjectItemName,
					m_designerWrapper.ProjectItemPath,
					"The <" + m_designerWrapper.ProjectItemName + "> designer appears to have an incorrect tab order - make sure this is not the case",
					S_CATEGORY,
					ESeverity.Moderate,
					"");
				// Only one issue is raised per designer, however many controls are out of place.
				OnIssue(iIssueProp);
			}
			//**************************************

			return 1;
		}

		#endregion

		//Universal Quicksort interface. Sorts by Top then Left, or by Top
		private void SortElements(bool byCost)
		{
			int iSize;
			// Array.Sort reorders m_aAutoOrder by the parallel key array and is not stable, so
			// controls with equal keys may end up in either order.
			if (byCost == false)
			{
				//Sort by Top
				iSize = m_aAutoOrder.Length;
				int[] temp = new int[( uint ) iSize];

				for (var i = 0; i < iSize; i++)
				{
					temp[i] = m_aAutoOrder[i].Top;
				}

				Array.Sort(temp, m_aAutoOrder);
			}
			else
			{
				//Sort by Top, then Left
				iSize = m_aAutoOrder.Length;
				long[] temp = new long[( uint ) iSize];

				for (var i = 0; i < iSize; i++)
				{
					// Top fills the high 32 bits, so it decides first. For example, Top 10 and
					// Left 30 give 10 × 2^32 + 30, which sorts before every control with Top 11.
					temp[i] = ( ( long ) m_aAutoOrder[i].Top << 32 ) + m_aAutoOrder[i].Left;
				}

				Array.Sort(temp, m_aAutoOrder);
			}
		}

		//Check for perfect match
		private bool PerfectMatch()
		{
			// Each TabIndex must equal its control's index in the layout order, so the indexes
			// must run 0, 1, 2 without gaps. Values 1, 2, 3 fail at the first control. An empty
			// array counts as a match.
			int iSize = m_aExistingOrder.Length;
			int iPos;

			for (var i = 0; i < iSize; i++)
			{
				iPos = SearchPosition(m_aExistingOrder[i]);
				if (iPos == -1)
				{
					return false;
				}
				else
				{
					if (m_aExistingOrder[i].TabIndex != iPos)
					{
						return false;
					}
				}
			}

			return true;
		}

		//Search position
		private int SearchPosition(TabOrderElement tabOrderElement)
		{
			// This is a linear search by name that returns the first match, or -1 when the name is
			// absent.
			int iSize = m_aAutoOrder.Length;

			for (var i = 0; i < iSize; i++)
			{
				if (tabOrderElement.Name == m_aAutoOrder[i].Name)
				{
					return i;
				}
			}
			return -1;
		}

		//Cost function
		private float CalculateCost(IComponent component, int left, int top)
		{
			long lMay;
			long lMen;

			lMay = GRID_STEP;
			lMen = 16;

			// For example, top 12 and left 30 give 12 / 6 = 2, then (12 - 2) * 16 + 30 = 190; the
			// component argument does not change the result.
			float fTemp = ( float ) top / ( float ) lMay;

			return ( top - fTemp ) * lMen + left;
		}
		
		//Match control by component name
		private static bool FindControl(ControlWrapperRules controlWrapper)
		{
			if( controlWrapper.ComponentName == m_sName )
			{
				return true;
			}
			return false;
		}

		//Match control pair by first name
		private static bool FindFromString(ControlToControl control)
		{
			if( m_sName1.Equals( control.Name1 ))
			{
				return true;
			}
			return false;
		}

		private void PopulateArrays()
		{
			//Matrix fill 
			int iCtrl;
			ControlWrapperRules ctrlWrapper;
			iCtrl = m_designerWrapper.Controls.Count;
			for (var i = 0; i < iCtrl; i++)
			{
				// The flag is reset for each control because AddException sets it, and it must not
				// carry over to the next control.
				m_bIsException = false;
				ctrlWrapper = (ControlWrapperRules)m_designerWrapper.Controls[i];
				// Controls missing any property go only to the exceptions array and are left out
				// of the order check.
				if (ctrlWrapper.HasAllProperties == false)
				{
					AddException(ctrlWrapper);
				}
				else
				{
					m_aExistingOrder[m_numExisting] = new TabOrderElement();
					m_aAutoOrder[m_numExisting] = new TabOrderElement();

					if (m_bIsException == false)
					{
						m_aExistingOrder[m_numExisting].Cost = 0;
						m_aExistingOrder[m_numExisting].Name = ctrlWrapper.ComponentName;
						m_aExistingOrder[m_numExisting].ParentName = ctrlWrapper.ParentName;
						m_aExistingOrder[m_numExisting].TabIndex = ctrlWrapper.TabIndex;
						m_aExistingOrder[m_numExisting].Left = ctrlWrapper.Left;
						m_aExistingOrder[m_numExisting].Top = ctrlWrapper.Top;

						m_aAutoOrder[m_numExisting].Cost = m_aExistingOrder[m_numExisting].Cost;
						m_aAutoOrder[m_numExisting].Left = m_aExistingOrder[m_numExisting].Left;
						m_aAutoOrder[m_numExisting].Name = m_aExistingOrder[m_numExisting].Name;
						m_aAutoOrder[m_numExisting].ParentName = m_aExistingOrder[m_numExisting].ParentName;
						m_aAutoOrder[m_numExisting].TabIndex = m_aExistingOrder[m_numExisting].TabIndex;
						m_aAutoOrder[m_numExisting].Top = m_aExistingOrder[m_numExisting].Top;

						m_numExisting++;
					}

				}
			}

			//Keep only the filled elements
			Array.Resize(ref m_aExistingOrder, m_numExisting);
			// Trimming the unfilled trailing slots makes later loops and Length see only complete
			// controls.
			Array.Resize(ref m_aAutoOrder, m_numExisting);
		}

		//Add Elements to the exceptions vector
		private void AddException(ControlWrapperRules controlW)
		{
			m_aException[m_numException] = new TabOrderElement();
			m_aException[m_numException].Cost = DEFCOST;

			if (controlW.HasTabIndex == true)
			{
				m_aException[m_numException].TabIndex = controlW.TabIndex;
			}
			else
			{
				// A value of -1 marks a control with no TabIndex.
				m_aException[m_numException].TabIndex = -1;
			}


			if (controlW.HasLocation == true)
			{
				m_aException[m_numException].Left = controlW.Left;
				m_aException[m_numException].Top = controlW.Top;
			}
			else
			{
				// Controls without a location are placed at 0, 0.
				m_aException[m_numException].Left = 0;
				m_aException[m_numException].Top = 0;
			}

			m_numException++;
			m_bIsException = true;
		}

	}
}
