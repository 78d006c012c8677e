namespace ZenteNia
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interfaces that callers declare and create (new CSpCheckerClass()): the default
    /// interface joined with the events of its source interface.
    /// </summary>
    [ComImport, Guid("660FAFDB-10C5-459E-AD93-E79D3786E427"), CoClass(typeof(CSpCheckerClass))]
    public interface CSpChecker : _CSpChecker, __CSpChecker_Event
    {
    }

    [ComImport, Guid("3C5DAA1F-AC96-4804-B67A-F01B10041B64"), CoClass(typeof(DocSpCheckerClass))]
    public interface DocSpChecker : _DocSpChecker, __DocSpChecker_Event
    {
    }

    /// <summary>
    /// The managed events of the source interfaces; the runtime hands each subscription to the
    /// event provider named here. Mono has no event providers: it calls the component's own
    /// implementation of this interface, found by the Guid.
    /// </summary>
    [ComEventInterface(typeof(__CSpChecker), typeof(__CSpChecker_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("07C027E9-C44A-492D-9410-106420D85007")]
    public interface __CSpChecker_Event
    {
        event __CSpChecker_SpellMenuPopupAskedEventHandler SpellMenuPopupAsked;
        event __CSpChecker_SelectInCodeEventHandler SelectInCode;
    }

    /// <summary>
    /// No caller subscribes to the document checker's events, so it declares none.
    /// </summary>
    [ComEventInterface(typeof(__DocSpChecker), typeof(__DocSpChecker_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocSpChecker_Event
    {
    }

    public partial class CSpCheckerClass
    {
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CSpChecker_SpellMenuPopupAskedEventHandler SpellMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CSpChecker_SelectInCodeEventHandler SelectInCode;
    }

    internal sealed partial class __CSpChecker_EventProvider
    {
        event __CSpChecker_SpellMenuPopupAskedEventHandler __CSpChecker_Event.SpellMenuPopupAsked { add { add_SpellMenuPopupAsked(value); } remove { remove_SpellMenuPopupAsked(value); } }
        event __CSpChecker_SelectInCodeEventHandler __CSpChecker_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }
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

        public void SpellAction(ref short Action, [MarshalAs(UnmanagedType.BStr)] ref string ChangedWord, ref bool MoveNext, ref bool SkipIgnored)
        {
            if (m_SpellActionDelegate != null)
                m_SpellActionDelegate(ref Action, ref ChangedWord, ref MoveNext, ref SkipIgnored);
        }

        public void SpellMenuPopupAsked(ref GridEX20.jgexHitTestConstants iHitTest, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo)
        {
            if (m_SpellMenuPopupAskedDelegate != null)
                m_SpellMenuPopupAskedDelegate(ref iHitTest, ref Docked, ref GroupByBoxVisible, ref RowCount, ref IsRowSelected, ref CanRefresh, ref HitExtraInfo);
        }

        public void SelectInCode(int Line)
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

        public void SpellMenuPopupAsked(ref GridEX20.jgexHitTestConstants iHitTest, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo)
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

        public void Highlight(ref bool bState)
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
