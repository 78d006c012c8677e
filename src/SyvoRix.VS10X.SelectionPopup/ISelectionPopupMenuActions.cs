namespace SyvoRix.VS10X.SelectionPopup
{
    /// <summary>
    /// ISelectionPopupMenuActions exposes methods called by the buttons in the popup toolbar
    /// </summary>
    public interface ISelectionPopupMenuActions
    {
        /// <summary>
        /// Implemented by the popup and reached through the SelectionPopupMenuActions487 view
        /// property.
        /// </summary>
        void ShowInfo();
    }
}
