/*
 * Registers a Visual Studio package that loads automatically, publishes a controller service and
 * binds the Customize menu command. When the command fires, the package finds the active WPF text
 * view and fetches its own service back. The service then looks up an actions object stored in
 * that view's properties under a fixed key and calls it. Most failures along this path are logged
 * through Xos instead of thrown. A missing view gets a message box, and a missing service or
 * actions object gets no response.
 */
using System;
using System.Windows;
using System.Runtime.InteropServices;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.TextManager.Interop;
using Css = SyvoRix.VS10X.Common.Support;
using Xos = SyvoRix.VS10X.Common.Xout;

namespace SyvoRix.VS10X.EditorViewEnhancer
{
#region Package Members

    /// <summary>
    /// These attributes register the service name, the command menu resource and the auto-load
    /// context with the shell.
    /// </summary>
    [PackageRegistrationAttribute(UseManagedResourcesOnly = true)]
    [InstalledProductRegistration("VS10x Editor View Enhancer Package", "Enhance the code editor with class and member name highlighting, member type images, end-of-block details, hotspots etc", "1.3")]
    [ProvideServiceAttribute(typeof(SID_DefinitionsHighlightService), ServiceName = "VS10x Editor View Enhancer Controller Service")]
    [ProvideMenuResource("Menus.ctmenu", 1)]
    [Guid(Guids.guidEvePkgString)]
    [ProvideAutoLoad("{f1536ef8-92ec-443c-9ed7-fdadf150da82}")] //  UICONTEXT_SolutionExists
    public sealed class VS10xDefinitionsHighlightPackage : Microsoft.VisualStudio.Shell.Package
    {
    #region Construction

        public VS10xDefinitionsHighlightPackage()
        {
        }

        /// <summary>
        /// Publishes the controller service and wires the Customize command.
        /// </summary>
        protected override void Initialize()
        {
            base.Initialize();
            // The service is added with promotion on, so it is offered through the parent
            // container as well as this package. If AddService throws, the command below is never
            // registered.
            try
            {
                ((System.ComponentModel.Design.IServiceContainer)this).AddService(typeof(SID_DefinitionsHighlightService), new DefinitionsHighlightService(), true);
                // The 'as' cast yields null when the command service is absent or of another type,
                // and then the Customize command is simply not bound.
                var mcs = base.GetService(typeof(System.ComponentModel.Design.IMenuCommandService)) as OleMenuCommandService;
                if (mcs != null)
                    mcs.AddCommand(new OleMenuCommand(_MenuCallback_Customize, new System.ComponentModel.Design.CommandID(Guids.guidVS10xCmdSet, CmdIDs.cmdidCustomizeEve)));
            }
            catch (Exception ex)
            {
                // Exceptions are logged and swallowed so a registration failure does not abort
                // package loading.
                Xos.LogExc(ex);
            }
        }

    #endregion

    #region Misc Methods

        /// <summary>
        /// Handles Customize. A null view shows a hand-icon warning. A null service is ignored
        /// without any message.
        /// </summary>
        void _MenuCallback_Customize(object caller, EventArgs args)
        {
            var textView = this._GetWpfTextView();
            if (textView != null)
            {
                var defHighlightService = base.GetService(typeof(SID_DefinitionsHighlightService)) as IDefinitionsHighlightService;
                if (defHighlightService != null)
                    defHighlightService.ShowCustomize(textView);
            }
            else
                System.Windows.MessageBox.Show("No code document currently active. Please open or switch to a supported code document and try again.",
                    "VS10x Editor View Enhancer", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand);
        }

        /// <summary>
        /// Returns null in three cases: the text manager is missing, no view is active, or
        /// converting the view throws.
        /// </summary>
        Microsoft.VisualStudio.Text.Editor.IWpfTextView _GetWpfTextView()
        {
            var textManager = base.GetService(typeof(Microsoft.VisualStudio.TextManager.Interop.VsTextManagerClass)) as IVsTextManager;
            if (textManager == null)
            {
                Xos.LogExc("Null IVsTextManager in VS10xDefinitionsHighlightPackage._GetWpfTextView", null);
                return(null);
            }
            IVsTextView vsActiveTextView = null;
            Microsoft.VisualStudio.Text.Editor.IWpfTextView wpfActiveTextView = null;
            
            // The 1 requires the view to have focus, and the null buffer accepts a view on any
            // buffer.
            textManager.GetActiveView(1, null, out vsActiveTextView);
            if(vsActiveTextView != null)
            {
                // Conversion failures are swallowed without logging. The caller then treats the
                // result as no active document.
                try
                {
                    wpfActiveTextView = Css.GetWpfTextView(vsActiveTextView);
                } 
                catch
                {
                    /* Do nothing */
                }
            }
            return(wpfActiveTextView);            
        }
        
    #endregion
    }

#endregion
    
#region Application Member Classes

    /// <summary>
    /// The package string feeds the Guid attribute. The command-set GUID pairs with
    /// CmdIDs.cmdidCustomizeEve to form the command's CommandID.
    /// </summary>
    static class Guids
    {
        public const string guidEvePkgString = "D109A7C9-3C09-4280-A988-47F8F5C7331D";        
        public const string guidVS10xCmdSetString = "70052096-E95E-4FAA-8BA8-DE1B0EB21B62";
        
        public static readonly Guid guidEvePkg = new Guid(guidEvePkgString);
        public static readonly Guid guidVS10xCmdSet = new Guid(guidVS10xCmdSetString);
    }

    /// <summary>
    /// Holds no state. Every call resolves the actions object fresh from the given view.
    /// </summary>
    class DefinitionsHighlightService : IDefinitionsHighlightService
    {
        IDefinitionsHighlightMenuActions  _GetMenuActions(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView)
        {
            IDefinitionsHighlightMenuActions  retVal = null;
            
            try
            {
                // The actions object must be stored under exactly this key. If the key is absent,
                // retVal stays null and only an info entry is logged.
                textView.Properties.TryGetProperty("DefinitionsHighlightMenuActions377", out retVal);
                if (retVal == null)
                    Xos.LogInf("Cannot get menuActions object for Editor View Enhancer");
            }
            catch(Exception ex)
            {
                Xos.LogExc("Exception while getting menuActions object for Editor View Enhancer", ex);
            }
        
            return(retVal);
        }
        
        #region IDefinitionsHighlightService Members
        
        /// <summary>
        /// Forwards to the view's actions object. Exceptions from the lookup or the action are
        /// logged rather than propagated.
        /// </summary>
        public void  ShowInfo(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView)
        {
            try
            {
                var menuActions = this._GetMenuActions(textView);
                if (menuActions != null) 
                    menuActions.ShowInfo(textView);
            }
            catch(Exception ex)
            {
                Xos.LogExc(ex);
            }
        }
        
        public void  ShowCustomize(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView)
        {
            try
            {
                var menuActions = this._GetMenuActions(textView);
                if (menuActions != null)
                    menuActions.ShowCustomize(textView);
            }
            catch(Exception ex)
            {
                Xos.LogExc(ex);
            }
        }
        #endregion
    }

    static class CmdIDs
    {
        /// <summary>
        /// Combined with Guids.guidVS10xCmdSet to identify the Customize command bound in
        /// Initialize.
        /// </summary>
        public const int cmdidCustomizeEve = 0x300;
    }
}

#endregion
