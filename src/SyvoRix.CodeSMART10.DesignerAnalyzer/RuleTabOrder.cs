/*
 * Checks whether a designer's TabIndex values follow reading order: top to bottom, then left to
 * right. Process copies each control that has all needed properties into two parallel
 * TabOrderElement arrays. It sorts the working copy by Top, links neighbours whose Tops lie within
 * GRID_STEP into rows through ControlToControl pairs, snaps each row to one Top, then sorts by row
 * and Left. PerfectMatch compares each recorded TabIndex with the control's sorted position; any
 * mismatch raises a single Moderate issue for the designer. Static name fields carry search keys
 * into the predicates passed to List.Find.
 */
using System;
using System.Collections.Generic;

using EnvDTE80;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    internal class RuleTabOrder : IRule
    {
        private const String S_CATEGORY = "Designers that appear to have an incorrect tab order";

        /// <summary>
        /// Largest Top difference, in the same units as Top, for two neighbours to count as one
        /// row; also the divisor in CalculateCost.
        /// </summary>
        private const int GRID_STEP = 6;

        private DesignerWrapper m_designerWrapper;

        /// <summary>
        /// Controls as read from the designer; their TabIndex values are the ones checked.
        /// </summary>
        private TabOrderElement[] m_aExistingOrder;
        /// <summary>
        /// Controls lacking some required property, filled in by AddException.
        /// </summary>
        private TabOrderElement[] m_aException;
        /// <summary>
        /// Working copy that is sorted and has its Tops snapped to rows; a control's index here is
        /// its expected tab index.
        /// </summary>
        private TabOrderElement[] m_aAutoOrder;

        private int m_numException;
        private int m_numExisting;
        private int m_iGridStep;
        /// <summary>
        /// Cost given to entries stored by AddException.
        /// </summary>
        private const int DEFCOST = -2147483647;

        private bool m_bIsException;

        /// <summary>
        /// Static search key read by FindControl, shared by every instance; it must be set right
        /// before each Find that uses it.
        /// </summary>
        private static String m_sName = "";
        /// <summary>
        /// Static search key read by FindFromString, with the same sharing rule.
        /// </summary>
        private static String m_sName1 = "";

        public RuleTabOrder(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
            m_iGridStep = GRID_STEP;

            // Arrays are sized for every control; Process later trims them to the number of
            // controls that have all properties.
            int controlCount = m_designerWrapper.Controls == null ? 0 : m_designerWrapper.Controls.Count;
            m_aAutoOrder = new TabOrderElement[controlCount];
            m_aException = new TabOrderElement[controlCount];
            m_aExistingOrder = new TabOrderElement[controlCount];
        }

        public event IssueEventHandler Issue;

        protected virtual void OnIssue(IssueEventArgs e)
        {
            if (Issue != null)
                Issue(this, e);
        }

        public long EstimateProgressTotalRequirement()
        {
            return 1L;
        }

        public int Process()
        {
            if (m_designerWrapper.Controls == null)
                return 0;

            int upperLimit = -1;

            // With one control or none there is no order to check.
            if (m_designerWrapper.Controls.Count <= 1)
                return 0;

            PopulateArrays();
            // Trims the empty slots left by controls sent to AddException, so later loops never
            // read a null slot.
            Array.Resize(ref m_aAutoOrder, m_numExisting);
            Array.Resize(ref m_aExistingOrder, m_numExisting);
            upperLimit = m_aAutoOrder.GetUpperBound(0);
            // No control had all properties.
            if (upperLimit == -1)
                return 0;

            // Array.Sort is not stable, so controls with equal Top may come out in either order.
            SortElements(false);

            String controlName;
            String tabControlName;
            List<ControlToControl> order = null;

            order = new List<ControlToControl>();
            // Walks from the bottom up, pairing each element with the one before it. If neither is
            // the other's parent and their Tops differ by at most GRID_STEP, the pair is (self,
            // previous); otherwise it is (self, self), which marks a row start.
            for (int i = upperLimit; i > 0; i--)
            {
                controlName = m_aAutoOrder[i].Name;
                tabControlName = m_aAutoOrder[i - 1].Name;
                if (controlName != m_aAutoOrder[i - 1].ParentName && tabControlName != m_aAutoOrder[i].ParentName)
                {
                    if (Math.Abs(m_aAutoOrder[i].Top - m_aAutoOrder[i - 1].Top) <= m_iGridStep)
                    {
                        ControlToControl myControl1 = new ControlToControl(controlName, tabControlName);
                        order.Add(myControl1);
                    }
                    else
                    {
                        ControlToControl myControl2 = new ControlToControl(controlName, controlName);
                        order.Add(myControl2);
                    }
                }
                else
                {
                    ControlToControl myControl3 = new ControlToControl(controlName, controlName);
                    order.Add(myControl3);
                }
            }

            ControlToControl myControl4;
            // The first element always starts a row.
            controlName = m_aAutoOrder[0].Name;
            myControl4 = new ControlToControl(controlName, controlName);
            order.Add(myControl4);

            // Rows are snapped in ascending order, so a member takes the already snapped Top of
            // its predecessor and the whole row ends at its first member's Top. Example: Tops 10,
            // 13, 15 become 10, 10, 10. Links were set on the original Tops, so 10, 15, 20 also
            // merge into one row, although 10 and 20 differ by more than GRID_STEP.
            for (int i = 1; i <= upperLimit; i++)
            {
                tabControlName = m_aAutoOrder[i].Name;
                m_sName1 = tabControlName;
                // Find returns the first pair whose Name1 is this control.
                ControlToControl found = order.Find(FindFromString);
                if (found.Name2 != tabControlName)
                {
                    controlName = found.Name2;
                    int j = 0;
                    // Looks for the predecessor's index; if no earlier element has that name, j
                    // ends at i and Top stays as it is.
                    for (j = 0; j < i; j++)
                    {
                        String name = m_aAutoOrder[j].Name;
                        if (controlName == name)
                            break;
                    }
                    m_aAutoOrder[i].Top = m_aAutoOrder[j].Top;
                }
            }

            System.ComponentModel.IComponent c = null;
            // Stores a cost for each element from its snapped Top and Left, when its component is
            // found by name.
            for (int i = 0; i <= upperLimit; i++)
            {
                controlName = m_aAutoOrder[i].Name;
                m_sName = controlName;
                c = m_designerWrapper.Controls.Find(FindControl).Component;
                if (c != null)
                    m_aAutoOrder[i].Cost = CalculateCost(c, m_aAutoOrder[i].Left, m_aAutoOrder[i].Top);
            }

            // Sorting by row Top, then by Left, gives the expected tab order: top to bottom, then left to right.
            SortElements(true);
            if (!PerfectMatch())
            {
                IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                         m_designerWrapper.ProjectItemName,
                                                         m_designerWrapper.ProjectItemPath,
                                                         "The <" + m_designerWrapper.ProjectItemName + "> designer appears to have an incorrect tab order - make sure this is not the case",
                                                         S_CATEGORY, ESeverity.Moderate, "");
                OnIssue(args);
            }
            return 1;
        }

        /// <summary>
        /// Sorts m_aAutoOrder in place against a parallel key array: Top alone when byCost is
        /// false, otherwise a combined row-and-column key.
        /// </summary>
        private void SortElements(bool byCost)
        {
            int numElements;
            int[] tempArray;

            if (!byCost)
            {
                numElements = m_aAutoOrder.Length;
                tempArray = new int[numElements];

                for (int i = 0; i < numElements; i++)
                    tempArray[i] = m_aAutoOrder[i].Top;

                Array.Sort(tempArray, m_aAutoOrder);
            }
            else
            {
                numElements = m_aAutoOrder.Length;
                long[] costArray = new long[numElements];
                // Top goes in the high 32 bits and Left is added below it, which orders by Top,
                // then Left. Any two int Lefts differ by less than 2^32, so this holds for
                // negative Left too. Example: (Top 10, Left 5) sorts before (10, 30), which sorts
                // before (11, 0).
                for (int i = 0; i < numElements; i++)
                    costArray[i] = ((long)m_aAutoOrder[i].Top << 32) + m_aAutoOrder[i].Left;

                Array.Sort(costArray, m_aAutoOrder);
            }
        }

        /// <summary>
        /// True only when every control's TabIndex equals its position in the sorted order; TabIndex
        /// values must therefore run 0, 1, 2... with no gaps.
        /// </summary>
        private bool PerfectMatch()
        {
            int j;
            // Positions count every control that has all properties, whatever its parent, so
            // TabIndex values across containers are compared as one sequence.
            int iExistingUBound = m_aExistingOrder.Length;
            for (int i = 0; i < iExistingUBound; i++)
            {
                j = SearchPosition(m_aExistingOrder[i]);
                if (j == -1)
                    return false;

                if (m_aExistingOrder[i].TabIndex != j)
                    return false;
            }

            return true;
        }

        /// <summary>
        /// Linear search by name; returns the first match or -1.
        /// </summary>
        private int SearchPosition(TabOrderElement tabOrderElement)
        {
            int iAutoUBound = m_aAutoOrder.Length;
            for (int i = 0; i < iAutoUBound; i++)
            {
                if (tabOrderElement.Name == m_aAutoOrder[i].Name)
                    return i;
            }

            return -1;
        }

        /// <summary>
        /// Example: top 12, left 30 gives (12 - 12/6) * 16 + 30 = 190.
        /// </summary>
        private float CalculateCost(System.ComponentModel.IComponent component, int left, int top)
        {
            // Float division keeps the fraction: top 13 gives (13 - 2.1666...) * 16 = 173.33...,
            // plus left.
            long xweight = GRID_STEP;
            long yweight = 16;

            return  ((float)top - ((float)top / (float)xweight)) * (float)yweight + (float)left;
        }

        /// <summary>
        /// Predicate for List.Find: compares ComponentName with the static m_sName.
        /// </summary>
        private static bool FindControl(ControlWrapperRules controlWrapper)
        {
            if (controlWrapper.ComponentName == m_sName)
                return true;
            return false;
        }

        /// <summary>
        /// Compares Name1 with the static m_sName1; calling Equals on m_sName1 means a null Name1
        /// just fails to match.
        /// </summary>
        private static bool FindFromString(ControlToControl control)
        {
            if (m_sName1.Equals(control.Name1))
                return true;
            return false;
        }

        /// <summary>
        /// Sends each control either to the exception list or to the next slot of both order
        /// arrays; m_numExisting ends as the number of controls that have all properties.
        /// </summary>
        private void PopulateArrays()
        {
            TabOrderElement newElement;
            int iControls = m_designerWrapper.Controls.Count;
            for (int i = 0; i < iControls; i++)
            {
                // Reset for each control, so the flag reflects only the current one.
                m_bIsException = false;
                ControlWrapperRules controlW = m_designerWrapper.Controls[i];
                if (!controlW.HasAllProperties)
                {
                    AddException(controlW);
                }
                else
                {
                    // Two separate objects per control, so sorting and Top snapping in the working
                    // copy leave the recorded order untouched.
                    m_aExistingOrder[m_numExisting] = new TabOrderElement();
                    m_aAutoOrder[m_numExisting] = new TabOrderElement();
                    if (!m_bIsException)
                    {
                        m_aExistingOrder[m_numExisting].Cost = 0.0f;
                        m_aExistingOrder[m_numExisting].Name = controlW.ComponentName;
                        m_aExistingOrder[m_numExisting].ParentName = controlW.ParentName;

                        m_aExistingOrder[m_numExisting].TabIndex = controlW.TabIndex;
                        m_aExistingOrder[m_numExisting].Left = controlW.Left;
                        m_aExistingOrder[m_numExisting].Top = controlW.Top;

                        newElement = m_aAutoOrder[m_numExisting];
                        newElement.Cost = m_aExistingOrder[m_numExisting].Cost;
                        newElement.Left = m_aExistingOrder[m_numExisting].Left;
                        newElement.Name = m_aExistingOrder[m_numExisting].Name;
                        newElement.ParentName = m_aExistingOrder[m_numExisting].ParentName;
                        newElement.TabIndex = m_aExistingOrder[m_numExisting].TabIndex;
                        newElement.Top = m_aExistingOrder[m_numExisting].Top;

                        m_numExisting++;
                    }
                }
            }
        }
		
        /// <summary>
        /// Records a control that lacks some property, using -1 for a missing TabIndex and 0, 0 for
        /// a missing location; no name is stored.
        /// </summary>
        private void AddException(ControlWrapperRules controlW)
        {
            m_aException[m_numException] = new TabOrderElement();
            m_aException[m_numException].Cost = DEFCOST;
            if (controlW.HasTabIndex)
                m_aException[m_numException].TabIndex = controlW.TabIndex;
            else
                m_aException[m_numException].TabIndex = -1;

            if (controlW.HasLocation)
            {
                m_aException[m_numException].Left = controlW.Left;
                m_aException[m_numException].Top = controlW.Top;
            }
            else
            {
                m_aException[m_numException].Left = 0;
                m_aException[m_numException].Top = 0;
            }

            m_numException++;
            m_bIsException = true;
        }


        public delegate void IssueEventHandler(object sender, IssueEventArgs args);
    }
}
