/*
 * Gets a Visual Studio service provider from a DTE object, an editor text buffer or a legacy text
 * view, and exposes services and editor state through it. Each constructor tries one route and, if
 * that route fails, logs through Xout and leaves ServiceProvider null. The DTE2 and OptionsService
 * properties look up their services lazily and cache any non-null result. The other members build
 * on DTE2 to inspect the active document or to fetch a file's code model.
 */
using System;
using EnvDTE;
using EnvDTE80;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.OLE.Interop;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Utilities;
using Microsoft.VisualStudio.TextManager.Interop;
using Microsoft.VisualStudio.Shell.Interop;
using Marshal = System.Runtime.InteropServices.Marshal;
using IOleServiceProvider = Microsoft.VisualStudio.OLE.Interop.IServiceProvider;

namespace SyvoRix.VS10X.Common
{
    /// <summary>
    /// An adapter whose ServiceProvider is null can still be used: every member then returns null
    /// or false instead of throwing.
    /// </summary>
    public class DteAdapter
    {
        /// <summary>
        /// Set only by the constructors; it is null when the chosen route failed.
        /// </summary>
        public System.IServiceProvider ServiceProvider { get; private set; }
        private DTE2 _dte2;
        private OptionsService _optionsService;

        public DteAdapter(DTE dte)
        {
            try
            {
                if (dte != null)
                {
                    ServiceProvider = _GetServiceProviderFromDTE(dte);
                }
                else
                {
                    Xout.LogInf("DteAdapter constructor, dte is null");
                }
            }
            catch (Exception exc)
            {
                Xout.LogExc(exc);
            }
        }

        public DteAdapter(ITextBuffer textBuffer)
        {
            try
            {
                if (textBuffer != null)
                {
                    ServiceProvider = _GetServiceProviderFromTextBuffer(textBuffer);
                }
                else
                {
                    Xout.LogInf("DteAdapter constructor, textBuffer is null");
                }
            }
            catch (Exception exc)
            {
                Xout.LogExc(exc);
            }
        }

        /// <summary>
        /// Converts the legacy view to its WPF view, then takes the same route as the text-buffer
        /// constructor through that view's buffer.
        /// </summary>
        public DteAdapter(IVsTextView vstextView)
        {
            try
            {
                if (vstextView != null)
                {
                    ITextView textView = Support.GetWpfTextView(vstextView);
                    if (textView != null)
                    {
                        ServiceProvider = _GetServiceProviderFromTextBuffer(textView.TextBuffer);
                    }
                    else
                    {
                        Xout.LogInf("DteAdapter constructor, textView is null");
                    }
                }
                else
                {
                    Xout.LogInf("DteAdapter constructor, vstextView is null");
                }
            }
            catch (Exception exc)
            {
                Xout.LogExc(exc);
            }
        }

        /// <summary>
        /// Walks from an editor buffer to the shell in four steps. The buffer's property bag, keyed
        /// by typeof(IVsTextBuffer), holds the adapter object. That object's COM site is asked for
        /// the OLE IServiceProvider. The raw pointer is turned into a managed object and wrapped in
        /// the Shell ServiceProvider. Any failed step yields null, and the tags "2", "3" and "4"
        /// show which step threw.
        /// </summary>
        private static System.IServiceProvider _GetServiceProviderFromTextBuffer(ITextBuffer textBuffer)
        {
            IObjectWithSite oleObjectWithSite = null;
            try
            {
                // GetProperty throws when the key is absent, and the empty catch turns that into a
                // null result.
                oleObjectWithSite = textBuffer.Properties.GetProperty<IObjectWithSite>(typeof(IVsTextBuffer));
            }
            catch
            {
                ;
            }

            if (oleObjectWithSite != null)
            {
                // The IID passed to GetSite selects the interface the site returns, so this
                // pointer is already an OLE service provider.
                Guid serviceGuid = typeof(IOleServiceProvider).GUID;
                IntPtr ppServiceProvider = IntPtr.Zero;
                try
                {
                    oleObjectWithSite.GetSite(ref serviceGuid, out ppServiceProvider);
                }
                catch (Exception exc)
                {
                    Xout.LogExc("2", exc);
                }
                if (ppServiceProvider != IntPtr.Zero)
                {
                    IOleServiceProvider oleInteropServiceProvider = null;
                    try
                    {
                        // Wraps the raw COM pointer in a runtime-callable wrapper so it can be
                        // cast to the managed interface.
                        oleInteropServiceProvider = (IOleServiceProvider)Marshal.GetObjectForIUnknown(ppServiceProvider);
                    }
                    catch (Exception exc)
                    {
                        Xout.LogExc("3", exc);
                    }
                    if (oleInteropServiceProvider != null)
                    {
                        try
                        {
                            return new ServiceProvider(oleInteropServiceProvider);
                        }
                        catch (Exception exc)
                        {
                            Xout.LogExc("4", exc);
                            return null;
                        }
                    }
                    else
                    {
                        Xout.LogInf("_GetServiceProviderFromTextBuffer - oleInteropServiceProvider is null");
                    }
                }
                else
                {
                    Xout.LogInf("_GetServiceProviderFromTextBuffer - ppServiceProvider is null");
                }
            }
            return null;
        }

        /// <summary>
        /// The DTE COM object implements the OLE IServiceProvider itself, so no site lookup is
        /// needed. A DTE that does not implement it yields null.
        /// </summary>
        private static System.IServiceProvider _GetServiceProviderFromDTE(DTE dte)
        {
            IOleServiceProvider oleInteropServiceProvider = dte as IOleServiceProvider;
            System.IServiceProvider serviceProvider;
            if (oleInteropServiceProvider != null)
            {
                try
                {
                    serviceProvider = new ServiceProvider(oleInteropServiceProvider);
                }
                catch (Exception exc)
                {
                    Xout.LogExc("4", exc);
                    serviceProvider = null;
                }
            }
            else
            {
                Xout.LogInf("_GetServiceProviderFromTextBuffer - oleInteropServiceProvider is null");
                return null;
            }
            return serviceProvider;
        }

        public DTE2 DTE2
        {
            get
            {
                try
                {
                    // Only a non-null result is cached, so a failed lookup is tried again on the
                    // next access.
                    if (_dte2 == null && ServiceProvider != null)
                    {
                        // The service is requested by the DTE type and cast to DTE2; the as-cast
                        // gives null if the returned object lacks DTE2.
                        _dte2 = ServiceProvider.GetService(typeof(DTE)) as DTE2;
                    }
                    return _dte2;
                }
                catch (Exception exc)
                {
                    Xout.LogExc(exc);
                    return null;
                }
            }
        }

        /// <summary>
        /// Unlike the other members, this getter does not catch exceptions.
        /// </summary>
        public IWpfTextView ActiveTextView
        {
            get
            {
                // The text manager is looked up by its class type and cast to IVsTextManager.
                var textManager = ServiceProvider != null ? ServiceProvider.GetService(typeof(VsTextManagerClass)) as IVsTextManager : null;
                if (textManager == null)
                {
                    Xout.LogInf("Could not get VsTextManager");
                    return null;
                }
                IVsTextView view;
                // The argument 1 requires the view to have focus, and the null buffer accepts a
                // view on any buffer.
                if (textManager.GetActiveView(1, null, out view) == VSConstants.S_OK)
                {
                    return Support.GetWpfTextView(view);
                }
                else
                {
                    Xout.LogInf("Could not get active VsTextView");
                    return null;
                }
            }
        }

        public OptionsService OptionsService
        {
            get
            {
                try
                {
                    // Keyed by SID_OptionsService, the same type VS10xCommonPackage registers its
                    // OptionsService under.
                    if (_optionsService == null && ServiceProvider != null)
                    {
                        _optionsService = ServiceProvider.GetService(typeof(SID_OptionsService)) as OptionsService;
                    }
                    return _optionsService;
                }
                catch (Exception exc)
                {
                    Xout.LogExc(exc);
                    return null;
                }
            }
        }

        /// <summary>
        /// True when the active window's caption contains "[from metadata]", or when the containing
        /// project has an empty file name. It is false with no DTE2 or no active document, and on
        /// any exception.
        /// </summary>
        public bool IsActiveDocFromMetadata
        {
            get
            {
                try
                {
                    if (DTE2 != null && DTE2.ActiveDocument != null)
                    {
                        if (DTE2.ActiveDocument.ActiveWindow.Caption.Contains("[from metadata]"))
                        {
                            return true;
                        }

                        Project proj = null;
                        try
                        {
                            // Documents without a project item or project throw here. The empty
                            // catch leaves proj null, so only the caption test decides.
                            proj = DTE2.ActiveDocument.ProjectItem.ContainingProject;
                        }
                        catch
                        {
                           ;
                        }
                        if (proj != null && proj.FileName.Length == 0)
                        {
                            return true;
                        }
                    }
                }
                catch (Exception exc)
                {
                    Xout.LogExc(exc);
                }
                return false;
            }
        }

#region mikroprogram
        /// <summary>
        /// Finds the ProjectItem matching the document's path, then reads its code model. A missing
        /// project item and a missing code model are logged separately.
        /// </summary>
        public FileCodeModel2 GetTextDocumentFcm(ITextDocument textDocument)
        {
            if (DTE2 != null)
            {
                ProjectItem pi = Support.ProjectItemByFilePath(textDocument.FilePath, DTE2);
                if (pi == null)
                {
                    Xout.LogInf("GetTextDocumentFcm: pi is null (maybe pi not added to project?)");
                    return null;
                }
                FileCodeModel2 fcm = null;
                try
                {
                    fcm = pi.FileCodeModel as FileCodeModel2;
                }
                catch (Exception exc)
                {
                    Xout.LogExc("GetTextDocumentFcm: Exception while extracting fcm from valid pi", exc);
                }
                if (fcm == null)
                {
                    Xout.LogInf("GetTextDocumentFcm: pi okay but fcm is null");
                }
                return fcm;
            }

            Xout.LogInf("GetTextDocumentFcm: DTE2 is null");
            return null;
        }

        /// <summary>
        /// Does the same lookup starting from the buffer's file path, without logging. If no
        /// project item is found, the member access throws inside the try and null is returned.
        /// </summary>
        public FileCodeModel2 GetTexBufferFcm(ITextBuffer textBuffer)
        {
            if (DTE2 != null)
            {
                ProjectItem pi = Support.ProjectItemByFilePath(Support.GetFilePathForTextBuffer(textBuffer), DTE2);
                FileCodeModel2 fcm = null;
                try
                {
                    fcm = pi.FileCodeModel as FileCodeModel2;
                }
                catch
                {
                    ;
                }
                return fcm;
            }
            return null;
        }
#endregion
    }
}
