/*
 * Declares the contract a popup events object exposes: six button-click events, each paired with a
 * method that raises it; SelectionPopupEventsService finds this object in a text view's properties
 * and subscribes to all six.
 */
namespace SyvoRix.VS10X.SelectionPopup
{
    using System;

    public interface ISelectionPopupEvents
    {
        event EventHandler FindExtendedClicked;
        void OnFindExtendedClicked();

        event EventHandler FindLocallyClicked;
        void OnFindLocallyClicked();

        event EventHandler FindLocally2Clicked;
        void OnFindLocally2Clicked();

        event EventHandler FindLocallySolClicked;
        void OnFindLocallySolClicked();

        event EventHandler FindRefsClicked;
        void OnFindRefsClicked();

        event EventHandler AddAutoTextItemClicked;
        void OnAddAutoTextItemClicked();
    }
}
