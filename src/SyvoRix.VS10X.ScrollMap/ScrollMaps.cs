using System;
using System.Windows.Controls;
using System.Windows;
using System.Collections.Generic;

using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.TextManager.Interop;

using SyvoRix.VS10X.Common;
using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.ScrollMap
{
    /// <summary>
    /// None is zero, the default of an uninitialized value; the other kinds take 1 to 6 in
    /// declaration order.
    /// </summary>
    public enum ScrollMapKind 
    {
        None = 0,
        ExtFind1,
        ExtFind2,
        FindRefs,
        CodeAnalyzer,
        SpellingChecker,
        ReviewStrings
    };

    // These functions are available for external use
    [Guid("49C78F8D-2FB8-40F6-B85F-135BEBCF72FA")]
    public interface IScrollMapService
    {
        /// <summary>
        /// start and length are passed through unchecked to the view's accessor.
        /// </summary>
        void AddItem(IVsTextView vstextView, int start, int length, ScrollMapKind kind);
        void Clear(IVsTextView vstextView, ScrollMapKind kind);
        void ShowInfo(IVsTextView vstextView);
    }

    public class ScrollMapService : IScrollMapService
    {
        /// <summary>
        /// Keyed by WPF view, so each editor view has at most one accessor cached here.
        /// </summary>
        Dictionary<IWpfTextView, IScrollMapAccessor> _scrollMaps;

        public ScrollMapService()
        {
            try
            {
                // If this throws, the map stays null and later lookups receive null.
                _scrollMaps = new Dictionary<IWpfTextView, IScrollMapAccessor>();
            }
            catch (Exception Exc)
            {
                Xout.LogExc(Exc);
            }
        }

        /// <summary>
        /// Get the scroll map accessor for the specified text view
        /// </summary>
        /// <param name="vstextView">the vs text view</param>
        /// <returns>the scroll map accessor </returns>
        private IScrollMapAccessor _GetScrollMapAccessor(IVsTextView vstextView)
        {
            // Resolves the WPF view behind the COM view and looks up its accessor under the
            // "ScrollMap72" key, using the cache.
            return Support.TryGetObjectFromTextView<IScrollMapAccessor>(vstextView, _scrollMaps, "ScrollMap72");
        }

        /// <summary>
        /// Create an item in the ScrollMap
        /// </summary>
        /// <param name="vstextView">the vs text view</param>
        /// <param name="start">the start offset</param>
        /// <param name="length">the length of the text to highlight</param>
        /// <param name="kind">the kind of the item</param>
        public void AddItem(IVsTextView vstextView, int start, int length, ScrollMapKind kind)
        {
            IScrollMapAccessor accessor = _GetScrollMapAccessor(vstextView);

            // Views without a scroll map are ignored silently, so callers get no error.
            if (accessor == null)
                return;

            accessor.AddItem(start, length, kind);
        }

        public void Clear(IVsTextView vstextView, ScrollMapKind kind)
        {
            IScrollMapAccessor accessor = _GetScrollMapAccessor(vstextView);

            // Clearing a view with no map is a no-op.
            if (accessor == null)
                return;

            accessor.Clear(kind);
        }

        public void ShowInfo(IVsTextView vstextView)
        {
            IScrollMapAccessor accessor = _GetScrollMapAccessor(vstextView);

            if (accessor == null)
                return;

            accessor.ShowInfo();
        }
    }

    /// <summary>
    /// Per-view side of the service; each call here already targets one view.
    /// </summary>
    public interface IScrollMapAccessor
    {
        void AddItem(int start, int length, ScrollMapKind kind);
        void Clear(ScrollMapKind kind);
        void ShowInfo();
    }
}
