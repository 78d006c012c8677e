/*
 * Declares the per-view actions the map exposes, and the service interface with a fixed COM GUID
 * through which commands drive those actions for a given text view.
 */
namespace SyvoRix.VS10X.CodeMap
{
    using System;
    using System.Runtime.InteropServices;
    using Microsoft.VisualStudio.Text.Editor;
    using Microsoft.VisualStudio.Text;
    public interface ICodeMapMenuActions
    {
        void Show();
        void ShowCustomize();
        void Hide();
        void SetFocus();
    }
    [Guid("D38E41FB-5EAE-4CD7-856F-98E025A95A6E")]
    public interface ICodeMapControllerService
    {
        void Show(IWpfTextView textView);
        void Hide(IWpfTextView textView);
        void SetFocus(IWpfTextView textView);
        void ShowCustomize(IWpfTextView textView);
    }
}
