using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.InteropServices;
using System.ComponentModel.Design;
using Microsoft.Win32;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.Shell; // Do not upgrade
using Microsoft.VisualStudio.TextManager.Interop;
using Microsoft.VisualStudio.ComponentModelHost;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Text;
using EnvDTE;
using EnvDTE80;
using VSLangProj;
using VSLangProj2;
using VSLangProj80;
using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.MethodBlockMarker
{
  /// <summary>
  /// This is the class that implements the package exposed by this assembly.
  ///
  /// The minimum requirement for a class to be considered a valid package for Visual Studio
  /// is to implement the IVsPackage interface and register itself with the shell.
  /// This package uses the helper classes defined inside the Managed Package Framework (MPF)
  /// to do it: it derives from the Package class that provides the implementation of the 
  /// IVsPackage interface and uses the registration attributes defined in the framework to 
  /// register itself and its components with the shell.
  ///
  /// In addition to implementing IVsPackage, Package also provides the implementation of other
  /// interfaces that are useful for the Visual Studio integration.
  /// </summary>
  /// <remarks>
  /// The Package class will be instantiated and initialized by Visual Studio, when neede for use from 
  /// the IDE. You can easily change this behaviour by registering your package to be loaded per UI cotnext.
  /// For example, if you would like to have your package to be instantiated when the solution exists or
  /// is being viewed, you can use command UICONTEXT_SolutionExists found in the Microsoft.VisualStudio.Shell
  /// namespace instead of UICONTEXT_NoSolution (since it is empty there can be no solution :=) ).
  /// See the attributes defined in this file in the class declaration.
  /// </remarks>
  [PackageRegistration(UseManagedResourcesOnly = true)]
  [InstalledProductRegistration("VS10x Method Block Highlighter Package", "Highlight entire methods with a colored background (green, yellow, cyan, magenta)", "1.2")]
  [ProvideService(typeof(SID_MethodBlockHighlightService), ServiceName = "VS10x Method Block Highlighter Controller Service")]
  [ProvideMenuResource("Menus.ctmenu", 1)]
  [SuppressMessage("Microsoft.Interoperability", "CA1409:ComVisibleTypesShouldBeCreatable", Justification = "VSPackage")]
  [SuppressMessage("Microsoft.Usage", "CA2209:AssemblyInformationalVersionMustBeValid", Justification="VSPackage")]
  [Guid("BF1CC65D-F38C-49F2-9E7A-57529D2B66BF")]
  public sealed class VS10xMethodBlockMarkerPackage : Package
  {
    /// <summary>
    /// Default constructor of the package.
    /// Inside this method you can place any initialization code that does not require 
    /// any Visual Studio service because at this point the package object is created but 
    /// not sited yet inside Visual Studio environment. The place to do all the other 
    /// initialization is the Initialize method.
    /// </summary>
    public VS10xMethodBlockMarkerPackage()
    {
    }

    /////////////////////////////////////////////////////////////////////////////
    // Overriden Package Implementation

    #region Package Members

    /// <summary>
    /// Initialization of the package; this method is called right after the package is sited, so this is the place
    /// where you can put all the initialization code that rely on services provided by VisualStudio.
    /// </summary>
    protected override void Initialize()
    {
      // Must run first so the package is sited and GetService below can reach shell services.
      base.Initialize();

      // Any failure while wiring commands or the service is logged and swallowed, so a partial
      // setup leaves the package loaded rather than failing the IDE load.
      try
      {
        // Null when the menu command service is unavailable; commands are then skipped but the
        // highlight service is still registered.
        OleMenuCommandService mcs = GetService(typeof(System.ComponentModel.Design.IMenuCommandService)) as OleMenuCommandService;
        if (null != mcs)
        {
          // Create the command for the menu item.
          CommandID menuCommandIDYellow = new CommandID(Guids.guidMBHighlighterPkgCmdSet, CmdIDs.cmdidMBHighlighterYellow);
          // Each color gets its own command ID from the same command set; the IDs must match the
          // ones declared in the menu resource or the menu items stay unbound.
          OleMenuCommand yellowMenuItem = new OleMenuCommand(_MenuCallback_Yellow, menuCommandIDYellow);
          mcs.AddCommand(yellowMenuItem);

          CommandID menuCommandIDGreen = new CommandID(Guids.guidMBHighlighterPkgCmdSet, CmdIDs.cmdidMBHighlighterGreen);
          OleMenuCommand greenMenuItem = new OleMenuCommand(_MenuCallback_Green, menuCommandIDGreen);
          mcs.AddCommand(greenMenuItem);

          CommandID menuCommandIDCyan = new CommandID(Guids.guidMBHighlighterPkgCmdSet, CmdIDs.cmdidMBHighlighterCyan);
          OleMenuCommand cyanMenuItem = new OleMenuCommand(_MenuCallback_Cyan, menuCommandIDCyan);
          mcs.AddCommand(cyanMenuItem);

          CommandID menuCommandIDMagenta = new CommandID(Guids.guidMBHighlighterPkgCmdSet, CmdIDs.cmdidMBHighlighterMagenta);
          OleMenuCommand magentaMenuItem = new OleMenuCommand(_MenuCallback_Magenta, menuCommandIDMagenta);
          mcs.AddCommand(magentaMenuItem);

          // The "None" command clears the highlight instead of applying a color.
          CommandID menuCommandIDNone = new CommandID(Guids.guidMBHighlighterPkgCmdSet, CmdIDs.cmdidMBHighlighterNone);
          OleMenuCommand noneMenuItem = new OleMenuCommand(_MenuCallback_None, menuCommandIDNone);
          mcs.AddCommand(noneMenuItem);
        }

        // Create and register the service
        MethodBlockHighlightService bhs = new MethodBlockHighlightService();
        ((IServiceContainer)this).AddService(typeof(SID_MethodBlockHighlightService), bhs, true);
      }
      catch (Exception exc)
      {
        Xout.LogExc(exc);
      }
    }

    #endregion

    /////////////////////////////////////////////////////////////////////////////
    // Implementation

    private IVsTextView _GetActiveView()
    {
      // Returns null if the text manager service cannot be obtained; callers treat a null view as
      // "nothing to do".
      IVsTextManager textManager = this.GetService(typeof(VsTextManagerClass)) as IVsTextManager;
      IVsTextView view = null;

      if (textManager != null)
      {
        // The first argument asks for the view that must have focus; the out view may still be
        // null when no editor is active.
        textManager.GetActiveView(Convert.ToInt16(true), null, out view);
        return view;
      }
      else
      {
        Xout.LogInf("NULL VsTextManager");
      }
      return null;
    }

    /// <summary>
    /// Silently does nothing when there is no active view or the service is not registered, so menu
    /// clicks outside an editor are no-ops.
    /// </summary>
    private void _ApplyHighlight(HighlightColor color)
    {
      IVsTextView activeView = _GetActiveView();
      if (activeView != null)
      {
        // The service is fetched on each call through the package's own container, where
        // Initialize registered it with promotion to the shell.
        IMethodBlockHighlightService highlighter = GetService(typeof(SID_MethodBlockHighlightService)) as IMethodBlockHighlightService;
        if (highlighter != null)
        {
          highlighter.HighlightCurrentMethod(activeView, color);
        }
      }
    }


    #region Event Handlers

    private void _MenuCallback_Yellow(object caller, EventArgs args)
    {
      _ApplyHighlight(HighlightColor.Yellow);
    }

    private void _MenuCallback_Green(object caller, EventArgs args)
    {
      _ApplyHighlight(HighlightColor.Green);
    }

    private void _MenuCallback_Cyan(object caller, EventArgs args)
    {
      _ApplyHighlight(HighlightColor.Cyan);
    }

    private void _MenuCallback_Magenta(object caller, EventArgs args)
    {
      _ApplyHighlight(HighlightColor.Magenta);
    }

    /// <summary>
    /// Mirrors _ApplyHighlight but removes the mark, so it needs no color.
    /// </summary>
    private void _MenuCallback_None(object caller, EventArgs args)
    {
      IVsTextView activeView = _GetActiveView();
      if (activeView != null)
      {
        IMethodBlockHighlightService highlighter = GetService(typeof(SID_MethodBlockHighlightService)) as IMethodBlockHighlightService;
        if (highlighter != null)
        {
          highlighter.UnhighlightCurrentMethod(activeView);
        }
      }
    }

    #endregion
  }


}
