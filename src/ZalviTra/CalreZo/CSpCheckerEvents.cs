namespace CalreZo
{
    using GridEX20;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interfaces that callers declare and create (new CSpCheckerClass()): the default
    /// interface joined with the events of its source interface.
    /// </summary>
    [ComImport, Guid("4BCB088B-564F-4A95-A8BD-4BBB5DC2C7AC"), CoClass(typeof(CSpCheckerClass))]
    public interface CSpChecker : _CSpChecker, __CSpChecker_Event
    {
    }

    [ComImport, Guid("954DB289-E029-44E1-BC69-513BBB756511"), CoClass(typeof(DocSpCheckerClass))]
    public interface DocSpChecker : _DocSpChecker, __DocSpChecker_Event
    {
    }

    /// <summary>
    /// The event interfaces that the coclass interfaces and the event providers name. No caller
    /// subscribes, so they declare no events.
    /// </summary>
    [ComEventInterface(typeof(__CSpChecker), typeof(__CSpChecker_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __CSpChecker_Event
    {
    }

    [ComEventInterface(typeof(__DocSpChecker), typeof(__DocSpChecker_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocSpChecker_Event
    {
    }

    /// <summary>
    /// Sink object the COM event source calls back on; each method hands the call to the delegate
    /// that the event provider stored, and a call with none set is dropped.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class __CSpChecker_SinkHelper : __CSpChecker
    {
        public __CSpChecker_CorrectionEndedEventHandler m_CorrectionEndedDelegate;
        public __CSpChecker_SpellActionEventHandler m_SpellActionDelegate;
        public __CSpChecker_SpellMenuPopupAskedEventHandler m_SpellMenuPopupAskedDelegate;
        public __CSpChecker_SelectInCodeEventHandler m_SelectInCodeDelegate;
        public int m_dwCookie;

        public void CorrectionEnded()
        {
            if (m_CorrectionEndedDelegate != null)
                m_CorrectionEndedDelegate();
        }

        public void SpellAction([In, Out] ref short Action, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ChangedWord, [In, Out] ref bool MoveNext, [In, Out] ref bool SkipIgnored)
        {
            if (m_SpellActionDelegate != null)
                m_SpellActionDelegate(ref Action, ref ChangedWord, ref MoveNext, ref SkipIgnored);
        }

        public void SpellMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo)
        {
            if (m_SpellMenuPopupAskedDelegate != null)
                m_SpellMenuPopupAskedDelegate(ref iHitTest, ref Docked, ref GroupByBoxVisible, ref RowCount, ref IsRowSelected, ref CanRefresh, ref HitExtraInfo);
        }

        public void SelectInCode([In] int Line)
        {
            if (m_SelectInCodeDelegate != null)
                m_SelectInCodeDelegate(Line);
        }
    }

    /// <summary>
    /// Sink object the COM event source calls back on; each method hands the call to the delegate
    /// that the event provider stored, and a call with none set is dropped.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class __DocSpChecker_SinkHelper : __DocSpChecker
    {
        public __DocSpChecker_SpellMenuPopupAskedEventHandler m_SpellMenuPopupAskedDelegate;
        public __DocSpChecker_SpellNewAskedEventHandler m_SpellNewAskedDelegate;
        public __DocSpChecker_NewFindSpellEventHandler m_NewFindSpellDelegate;
        public __DocSpChecker_RefreshEventHandler m_RefreshDelegate;
        public __DocSpChecker_CollapseAllEventHandler m_CollapseAllDelegate;
        public __DocSpChecker_ExpandAllEventHandler m_ExpandAllDelegate;
        public __DocSpChecker_HighlightEventHandler m_HighlightDelegate;
        public __DocSpChecker_ClearAllEventHandler m_ClearAllDelegate;
        public int m_dwCookie;

        public void SpellMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo)
        {
            if (m_SpellMenuPopupAskedDelegate != null)
                m_SpellMenuPopupAskedDelegate(ref iHitTest, ref GroupByBoxVisible, ref RowCount, ref IsRowSelected, ref HitExtraInfo);
        }

        public void SpellNewAsked()
        {
            if (m_SpellNewAskedDelegate != null)
                m_SpellNewAskedDelegate();
        }

        public void NewFindSpell()
        {
            if (m_NewFindSpellDelegate != null)
                m_NewFindSpellDelegate();
        }

        public void Refresh()
        {
            if (m_RefreshDelegate != null)
                m_RefreshDelegate();
        }

        public void CollapseAll()
        {
            if (m_CollapseAllDelegate != null)
                m_CollapseAllDelegate();
        }

        public void ExpandAll()
        {
            if (m_ExpandAllDelegate != null)
                m_ExpandAllDelegate();
        }

        public void Highlight([In, Out] ref bool bState)
        {
            if (m_HighlightDelegate != null)
                m_HighlightDelegate(ref bState);
        }

        public void ClearAll()
        {
            if (m_ClearAllDelegate != null)
                m_ClearAllDelegate();
        }
    }
}
