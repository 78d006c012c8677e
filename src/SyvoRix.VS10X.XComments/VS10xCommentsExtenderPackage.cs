namespace SyvoRix.VS10X.XComments
{
   #region Using_Directives section

   using System;
   using System.Runtime.InteropServices;
   using System.Runtime.Versioning;
   using Microsoft.VisualStudio;
   using Microsoft.VisualStudio.Shell;
   using Microsoft.VisualStudio.TextManager.Interop;
   using Microsoft.VisualStudio.Text.Editor;
   using System.Windows;
   using SyvoRix.VS10X.Common;

   #endregion


   /// <summary>
   /// This is the class that implements the package exposed by this assembly.
   /// </summary>
   /// <remarks>
   /// <para>
   /// The minimum requirement for a class to be considered a valid package for Visual Studio
   /// is to implement the IVsPackage interface and register itself with the shell. This package 
   /// uses the helper classes defined inside the Managed Package Framework (MPF) to do it: 
   /// it derives from the Package class that provides the implementation of the 
   /// IVsPackage interface and uses the registration attributes defined in the framework to 
   /// register itself and its components with the shell. These attributes tell the pkgdef creation
   /// utility what data to put into .pkgdef file.
   /// </para>
   /// <para>
   /// To get loaded into VS, the package must be referred by &lt;Asset Type="Microsoft.VisualStudio.VsPackage" ...&gt; in .vsixmanifest file.
   /// </para>
   /// </remarks>
   [PackageRegistration( UseManagedResourcesOnly = true )]
   [InstalledProductRegistration( "VS10x Comments Extender Package", "A simple way to highlight certain comments (C#, VB, C++, F#, HTML/ASP/XML/XAML)", "1.2" )]
   [ProvideService( typeof( SID_CommentsExtenderService ), ServiceName = "VS10x Comments Extender Controller Service" )]
   [Guid( Guids.guidCommentsExtenderPkgString )]
   [ProvideMenuResource( "Menus.ctmenu", 1 )]
   [ProvideAutoLoad( "{F1536EF8-92EC-443C-9ED7-FDADF150DA82}" )]
   public sealed class VS10xCommentsExtenderPackage : Package
   {
       /// <summary>
       /// Default constructor of the package.
       /// Inside this method you can place any initialization code that does not require 
       /// any Visual Studio service because at this point the package object is created but 
       /// not sited yet inside Visual Studio environment. The place to do all the other 
       /// initialization is the Initialize method.
       /// </summary>
       public VS10xCommentsExtenderPackage()
       {
       }


       /// <summary>
       /// Binds the customize command and registers the service, promoted to the shell.
       /// </summary>
       protected override void Initialize()
       {
           base.Initialize();
           try
           {
               var mcs = GetService(typeof(System.ComponentModel.Design.IMenuCommandService)) as OleMenuCommandService;
               if (mcs != null)
                   mcs.AddCommand(new OleMenuCommand(_MenuCallback_Customize, new System.ComponentModel.Design.CommandID(Guids.guidVS10xCmdSet, CmdIDs.cmdidCustomizeCommentsExtender)));

               ((System.ComponentModel.Design.IServiceContainer)this).AddService(typeof(SID_CommentsExtenderService), new CommentsExtenderService(), true);
           }
           catch (Exception exc)
           {
               Xout.LogExc(exc);
           }
       }


       /// <summary>
       /// Menu handler for the customize command. With no active WPF text view it shows a warning
       /// box instead. When the view exists but the service lookup fails, it returns with no
       /// message.
       /// </summary>
       void _MenuCallback_Customize( object caller, EventArgs args )
       {        // --- command to customize comments extender
           IWpfTextView wpftextView = _GetWpfTextView();
           if (wpftextView != null)
           {
               // The service is fetched by its SID type, as the package registers it with
               // ProvideService. A failed lookup yields null through the "as" cast rather than
               // throwing.
               ICommentsExtenderService service = GetService(typeof(SID_CommentsExtenderService))
                   as ICommentsExtenderService;

               if (service != null)
                   service.ShowCustomize(wpftextView);
           }
           else
               MessageBox.Show("No code document currently active. Please open or switch to a supported code document and try again.", "VS10x Comments Extender", MessageBoxButton.OK, MessageBoxImage.Hand);
       }


       /// <summary>
       /// Returns null when the text manager is missing, when there is no active view, or when
       /// converting the view fails. Callers must treat null as "no supported document".
       /// </summary>
       IWpfTextView _GetWpfTextView()
       {
           var txtMan = GetService(typeof(VsTextManagerClass)) as IVsTextManager;
           if (txtMan == null)
           {
               // A missing text manager is logged as an exception, because it points to an
               // environment problem and not to a user state.
               Xout.LogExc("Null IVsTextManager in VS10xCommentsExtenderPackage._GetWpfTextView", null);
               return null;
           }

           IVsTextView vTextView = null;
           IWpfTextView wpftextView = null;
           // Passing 1 as the first argument asks for the view that has the focus. A null buffer
           // means the view is not restricted to one buffer.
           txtMan.GetActiveView(1, null, out vTextView);
           if (vTextView != null)
           {
               // Conversion failures are swallowed on purpose, so the caller sees null and shows
               // the user warning instead of an error.
               try
               {
                   wpftextView = SyvoRix.VS10X.Common.Support.GetWpfTextView(vTextView);
               }
               catch {}
           }

           return wpftextView;
       }

    }
}
