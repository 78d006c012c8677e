/*
 * Declares two interfaces with the same pair of operations on an editor view. The package's
 * controller service forwards each call to a per-view actions object that it finds in the view's
 * property bag.
 */
using System;
using System.Resources;
using System.Runtime.InteropServices;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Utilities;
using Microsoft.VisualStudio.Shell.Interop;


#region Public Interfaces
#region IDefinitionsHighlightMenuActions
namespace SyvoRix.VS10X.EditorViewEnhancer
{
    public interface IDefinitionsHighlightMenuActions
    {
        void ShowInfo(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView);
        void ShowCustomize(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView);
    }
}
#endregion
#region IDefinitionsHighlightService
namespace SyvoRix.VS10X.EditorViewEnhancer
{
    /// <summary>
    /// The fixed Guid attribute gives the service interface a stable identity that does not depend
    /// on its name.
    /// </summary>
    [Guid("14C3668E-773A-4F39-8F2A-C2C3499A25CE")]
    public interface IDefinitionsHighlightService
    {
        void ShowInfo(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView);
        void ShowCustomize(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView);
    }
}
#endregion
#endregion
