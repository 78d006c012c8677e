using System;
using System.Windows.Forms;
using System.Collections.Generic;
using SyvoRix.CodeSMART2008_2K5.Globals;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer  {
  /// <summary>
  /// Pairs two control names; Name1 is used as the lookup key and Name2 as the control it is to be
  /// aligned with, the same name when no swap is needed.
  /// </summary>
  internal class ControlToControl {
    private string controlName1;
    private string controlName2;

    public ControlToControl(string sControlName1, string sControlName2) {
      controlName1 = sControlName1;
      controlName2 = sControlName2;
    }

    public string Name1 {
      get { return controlName1; }
    }
    public string Name2 {
      get { return controlName2; }
    }
  }
  /// <summary>
  /// Snapshot of one control's name, parent, tab index and position, plus a computed ordering cost.
  /// </summary>
  internal class TabOrderElement {
    private string m_name = "";
    private float m_cost = 0;
    private int m_tabIndex = -1;
    private int m_left = 0;
    private int m_top = 0;
    private string m_parent = "";

    public TabOrderElement() {
      this.m_name = "";
      this.m_tabIndex = -1;
      this.m_cost = 0;
      this.m_left = 0;
      this.m_top = 0;
      this.m_parent = "";
    }
    #region --- Public Read/Write Properties --------------------------
    public string ParentName {
      get { return (m_parent); }
      set { m_parent = value; }
    }
    public int Left {
      get { return (m_left); }
      set { m_left = value; }
    }
    public int Top {
      get { return (m_top); }
      set { m_top = value; }
    }
    public float Cost {
      get { return (m_cost); }
      set { m_cost = value; }
    }
    public int TabIndex {
      get { return (m_tabIndex); }
      set { m_tabIndex = value; }
    }
    public string Name {
      get { return (m_name); }
      set { m_name = value; }
    }
    #endregion
  }

  /// <summary>
  /// Builds an expected tab order from control positions (rows, then left to right) and reports
  /// when the designer's TabIndex values differ from it.
  /// </summary>
  internal class RuleTabOrder : IRule {
    public delegate void IssueEventHandler(object sender, IssueEventArgs args);
    public event IssueEventHandler Issue;

    protected virtual void OnIssue(IssueEventArgs e) {
      if (Issue != null)
        Issue(this, e);
    }

    private const string S_CATEGORY = "Designers that appear to have an incorrect tab order";
    private const int GRID_STEP = 6;
    /// <summary>
    /// Cost given to controls lacking tab or location data; they are kept apart and never compared.
    /// </summary>
    private const int DEFCOST = -2147483647;
    //the following 2 static variable are used by the static find methods on the generic List class
    static string m_sName = "";   //the control name we are searching the tab order index for
    static string m_sName1 = "";    //the control name (outer control) of the ControlToControl record
    private DesignerWrapper m_designerWrapper;
    private TabOrderElement[] m_aExistingOrder;
    private TabOrderElement[] m_aException;
    private TabOrderElement[] m_aAutoOrder;
    #region --- local helper counters and variables
    int m_numException = 0;       //the following 2 values are used for holding the number of controls without required properties present and those eligible for testing
    int m_numExisting = 0;
    int m_iGridStep;
    bool m_bIsException = false;
    #endregion
    public RuleTabOrder(DesignerWrapper designerWrapper) {
      m_designerWrapper = designerWrapper;
      m_iGridStep = GRID_STEP;
      // Controls is read here without a null check, so the later null test in Process cannot
      // protect construction.
      int iControlsCount = m_designerWrapper.Controls.Count;
      m_aAutoOrder = new TabOrderElement[iControlsCount];
      m_aException = new TabOrderElement[iControlsCount];
      m_aExistingOrder = new TabOrderElement[iControlsCount];
    }
    public long EstimateProgressTotalRequirement() {
      return 1;
    }

    /// <summary>
    /// Returns 0 when there are fewer than two controls or none with full properties, otherwise 1.
    /// </summary>
    public int Process() {
      if (m_designerWrapper.Controls == null) // Check to see if controls exist
        return 0;
      int max = -1;
      if (m_designerWrapper.Controls.Count <= 1)
        return 0;
      PopulateArrays();     //the first 2 steps fill up the arrays, count the exceptions and non exceptions
                            //populate the arrays (2 of them)
      Array.Resize(ref m_aAutoOrder, m_numExisting);
      Array.Resize(ref m_aExistingOrder, m_numExisting);
      max = m_aAutoOrder.GetUpperBound(0);
      if (max == -1) {
        return 0;
      }
      SortElements(false);      //now sort the elements in the array by Top
      List<ControlToControl> lstCtl = null;
      string sControl = "";
      string sNextControl = "";
      lstCtl = new List<ControlToControl>();             //prepare the sorted list
      // Walks neighbours from the lowest to the highest on the form; two controls within GRID_STEP
      // pixels vertically are treated as one row unless one is the other's parent.
      for (int i = max; i > 0; i--) {
        sControl = m_aAutoOrder[i].Name;
        sNextControl = m_aAutoOrder[i - 1].Name;
        if (sControl != m_aAutoOrder[i - 1].ParentName && sNextControl != m_aAutoOrder[i].ParentName) {
          //do not worry if the parent on the one in the front is the same as the parent of the one being tested and the other way around
          if (Math.Abs(m_aAutoOrder[i].Top - m_aAutoOrder[i - 1].Top) <= m_iGridStep) {
            //we need to swap the 1st 2 properly
            ControlToControl rSwap = new ControlToControl(sControl, sNextControl);
            lstCtl.Add(rSwap);
          } else {
            //normal order, so add them on the list
            ControlToControl rCtl = new ControlToControl(sControl, sControl);
            lstCtl.Add(rCtl);
          }          //close of inner if
        } else {
          //the other values are already swapped, add them as they are
          ControlToControl rNoSwap = new ControlToControl(sControl, sControl);
          lstCtl.Add(rNoSwap);
        }            //close of outer if
      }              //close of for ii loop

      // The topmost control has no predecessor, so it is always mapped to itself.
      sControl = m_aAutoOrder[0].Name;
      ControlToControl rSimple = new ControlToControl(sControl, sControl);
      lstCtl.Add(rSimple);

      // For each control paired with another, snaps its Top to that partner's Top so both fall in
      // the same row before costing; e.g. tops 100 and 104 both become 104's partner value.
      for (int i = 1; i <= max; i++) {
        sNextControl = m_aAutoOrder[i].Name;
        m_sName1 = sNextControl;
        // Find returns the first pair with this Name1, so duplicate control names would resolve to
        // the earliest entry.
        ControlToControl sFoundCtl = lstCtl.Find(new Predicate<ControlToControl>(FindFromString));
        if (sFoundCtl.Name2 != sNextControl) {
          // Uses the partner of the pair just found.
          sControl = sFoundCtl.Name2;
          int j;
          for (j = 0; j < i; j++) {
            sNextControl = m_aAutoOrder[j].Name;
            if (sControl == sNextControl) {
              break;
            }
          }
          m_aAutoOrder[i].Top = m_aAutoOrder[j].Top;
        }
      }                       //close of for ii loop

      System.ComponentModel.IComponent wrapControl = null;
      // Computes each control's cost from its possibly snapped Top and its Left.
      for (int i = 0; i <= max; i++) {
        sControl = m_aAutoOrder[i].Name;
        m_sName = sControl;
        wrapControl = m_designerWrapper.Controls.Find(new Predicate<ControlWrapperRules>(FindControl)).Component;
        if (wrapControl != null) {
          m_aAutoOrder[i].Cost = CalculateCost(wrapControl, m_aAutoOrder[i].Left, m_aAutoOrder[i].Top);
        }
      }                      //close of for ii loop
      // Sorting by row Top, then by Left, gives the expected order, so the array index becomes the
      // expected tab index.
      SortElements(true);      //sort the elements after calculating the costs
      if (!PerfectMatch()) {
        IssueEventArgs issToLog = new IssueEventArgs(m_designerWrapper.ProjectName,
          m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
         "The <" + m_designerWrapper.ProjectItemName + "> designer appears to have an incorrect tab order - make sure this is not the case",
          S_CATEGORY, ESeverity.Moderate, "");
        OnIssue(issToLog);
      }
      return 1;
    }

    /// <summary>
    /// Sorts m_aAutoOrder in place with Array.Sort keyed on a parallel array of tops, or of tops then lefts.
    /// </summary>
    private void SortElements(bool byCost) {
      //this code is different for sorting array by cost or top since
      //we use a tricky way of sorting
      //since TabOrderElement is a class, its element cannot be used as keys for sorts hence
      //we copy first the search element into arrays which correspond to the maximum number of
      //tab controlw

      if (!byCost) {
        int iNumEl = m_aAutoOrder.Length;
        int[] iTops = new int[iNumEl];
        for (int i = 0; i < iNumEl; i++) {
          iTops[i] = m_aAutoOrder[i].Top;
        }
        System.Array.Sort(iTops, m_aAutoOrder);
      } else {
        int iNumEl = m_aAutoOrder.Length;
        long[] iCosts = new long[iNumEl];
        for (int i = 0; i < iNumEl; i++) {
          iCosts[i] = ((long)m_aAutoOrder[i].Top << 32) + m_aAutoOrder[i].Left;
        }
        System.Array.Sort(iCosts, m_aAutoOrder);
      }
    }

    /// <summary>
    /// True only if every control's TabIndex equals its position in the sorted order; any gap
    /// or offset in TabIndex values fails the match.
    /// </summary>
    private bool PerfectMatch() {
      // Test for exact sorting
      int idx = 0;
      int numberOfItems = m_aExistingOrder.Length;
      for (int i = 0; i < numberOfItems; i++) {
        idx = SearchPosition(m_aExistingOrder[i]);
        if (idx == -1) {
          return false;
        }
        if (m_aExistingOrder[i].TabIndex != idx) {
          return false;
        }
      }
      return true;
    }

    private int SearchPosition(TabOrderElement tabOrderElement) {
      //searches an element in a sorted array, based on element unique name
      //if the element was found, it returns its position in the array
      //it it was not found it returns -1
      int numberOfItems = m_aAutoOrder.Length;
      for (int i = 0; i < numberOfItems; i++) {
        if ((tabOrderElement.Name == m_aAutoOrder[i].Name)) {
          return i;
        }
      }
      return -1;
    }

    /// <summary>
    /// Example: top 12, left 30 gives (12 - 2) * 16 + 30 = 190.
    /// </summary>
    private float CalculateCost(System.ComponentModel.IComponent component, int left, int top) {
      // Calculates cost
      long divider = GRID_STEP;
      long multiplier = 16;
      return (top - (float)top / (float)divider) * multiplier + left;
    }
    private static bool FindControl(ControlWrapperRules controlWrapper) {
      if (controlWrapper.ComponentName == m_sName) {
        return true;
      }
      return false;
    }
    private static bool FindFromString(ControlToControl control) {
      if (m_sName1 == control.Name1) {
        return true;
      }
      return false;
    }

    /// <summary>
    /// Splits controls into exceptions (missing tab index or location) and candidates, which are
    /// copied into both the existing and auto-order arrays.
    /// </summary>
    private void PopulateArrays() {
      // Populates array for exceptions along with Existing tabs
      //improved version, with updated data colletion system for 2005 (generic lists rock)
      int iControlsCount = m_designerWrapper.Controls.Count; //dimension the collection by the number of controls
      for (int i = 0; i < iControlsCount; i++) {
        m_bIsException = false;
        ControlWrapperRules rule = m_designerWrapper.Controls[i];
        if (!rule.HasAllProperties) {
          //send it to the exception array
          AddException(rule);
        } else {
          //both property data values are present, send it to the existing control array
          m_aExistingOrder[m_numExisting] = new TabOrderElement();
          m_aAutoOrder[m_numExisting] = new TabOrderElement();
          // m_bIsException is only set by AddException in the other branch, so this condition
          // always holds here.
          if (!m_bIsException) {
            m_aExistingOrder[m_numExisting].Cost = 0;
            m_aExistingOrder[m_numExisting].Name = rule.ComponentName;
            m_aExistingOrder[m_numExisting].ParentName = rule.ParentName;
            m_aExistingOrder[m_numExisting].TabIndex = rule.TabIndex;
            m_aExistingOrder[m_numExisting].Left = rule.Left;
            m_aExistingOrder[m_numExisting].Top = rule.Top;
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
    }
    private void AddException(ControlWrapperRules controlW) {
      m_aException[m_numException] = new TabOrderElement();
      m_aException[m_numException].Cost = DEFCOST;
      if (controlW.HasTabIndex) {
        m_aException[m_numException].TabIndex = controlW.TabIndex;
      } else {
        m_aException[m_numException].TabIndex = -1;
      }
      if (controlW.HasLocation) {
        m_aException[m_numException].Left = controlW.Left;
        m_aException[m_numException].Top = controlW.Top;
      } else {
        m_aException[m_numException].Left = 0;
        m_aException[m_numException].Top = 0;
      }
      m_numException++;
      m_bIsException = true;
    }
  }
}
