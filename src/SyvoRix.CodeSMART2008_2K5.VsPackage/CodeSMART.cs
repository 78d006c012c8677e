/*
 * Registers the package with the Visual Studio shell and publishes a set of text-marker type
 * providers as services other components can query. The class attributes declare the registry
 * root, the service GUIDs and the load key the shell reads at registration time. When the shell
 * loads the package, Initialize creates one provider per marker kind and adds it to the package's
 * service container before the base setup runs. Two event delegate types with the plain
 * sender-and-EventArgs shape are also declared for use elsewhere.
 */
using System;
using System.Runtime.InteropServices;
using SyvoRix.CodeSMART2008_2K5.Core;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.Package;
using IServiceProvider=System.IServiceProvider;
using VsShell = Microsoft.VisualStudio.Shell.Interop.IVsShell;
using SyvoRix.CodeSMART2008_2K5.VsPackage;
using SyvoRix.CodeSMART2008_2K5.Shared;
using System.Windows.Forms;
using Microsoft.VisualStudio.TextManager.Interop;
using Microsoft.Win32;
using SyvoRix.CodeSMART2008_2K5.CodeAnalyzerLib;

namespace SyvoRix.CodeSMART2008_2K5.VsPackage
{
    // Registration attributes are read when the package is registered, not at run time; the
    // fifteen ProvideService entries here match the fifteen providers Initialize adds, so a new
    // marker kind needs both an attribute and an AddService call.
    [DefaultRegistryRoot("Software\\Microsoft\\VisualStudio\\8.0")]
    [PackageRegistration(UseManagedResourcesOnly = true)]
    // Marker Services
    [ProvideService("5AC26C30-F07E-49f4-9C5A-1564E766D17B", ServiceName = "CodeSMART CodeAnalyzer Dead Code Marker Service")]
    [ProvideService("C2D81B5F-7633-414a-91FD-98E5124F1040", ServiceName = "CodeSMART Find References Marker Service")]
    [ProvideService("56058F32-6CFF-4bd0-9DC8-4F5942F4D195", ServiceName = "CodeSMART Find Bookmarks Marker Service")]
    [ProvideService("63BE0DCB-9D18-4db7-9242-E5C3B25E4B77", ServiceName = "CodeSMART Spelling Checker Marker Service")]
    [ProvideService("94321AFD-8A34-46c2-98AF-3FE6BBEF433F", ServiceName = "CodeSMART Review Strings Marker Service")]
    [ProvideService("EA35E820-E659-41d1-8F09-1495B0BA206B", ServiceName = "CodeSMART Names (Types) Marker Service")]
    [ProvideService("3E6813F5-AEFC-4365-A68D-39F313AA5FC5", ServiceName = "CodeSMART Names (Methods) Marker Service")]
    [ProvideService("909D8BD0-B4BC-4e43-9009-2EF047267F67", ServiceName = "CodeSMART Names (Namespaces) Marker Service")]
    [ProvideService("2CB13472-F38D-4105-AC1F-D169FCBF1DC3", ServiceName = "CodeSMART AutoText Marker Service")]
    // CodeAnalyzer Marker Services
    [ProvideService("851AAD92-9BE1-42e1-9202-9FBFA0E93608", ServiceName = "CodeSMART CodeAnalyzer Too Complex Code Marker Service")]
    [ProvideService("BAE477B9-0A30-4c69-86A7-0FBDE928F018", ServiceName = "CodeSMART CodeAnalyzer Coding Standard Issue Marker Service")]
    [ProvideService("AD9ACDF5-20C7-42f7-9FDA-5EBEFD4B8B56", ServiceName = "CodeSMART CodeAnalyzer Potential Problem Marker Service")]
    [ProvideService("9B043C72-5159-4f7a-9337-D3B4933A826F", ServiceName = "CodeSMART CodeAnalyzer Code Optimization Marker Service")]
    // Extended Find-and-Replace Marker Services
    [ProvideService("17749C5E-8B80-4d16-B9F7-38D886302D5F", ServiceName = "CodeSMART Find-and-Replace 1 Marker Service")]
    [ProvideService("AFBA13B4-E749-4bb8-9F8E-569442D5F04F", ServiceName = "CodeSMART Find-and-Replace 2 Marker Service")]
    [System.Runtime.InteropServices.Guid("9E9A5914-5BF4-436F-81B3-30E7F73DE9E9")]
    [InstalledProductRegistration(false, "#110", "#112", "2007", IconResourceID = 400)]
    [ProvideLoadKey("Standard", "2007", "CodeSMART", "SyvoRix", 120)]
    public sealed class CodeSMART : Package
    {
        // Kept empty because the package is not yet sited when constructed; service setup belongs
        // in Initialize, which the shell calls after siting.
        public CodeSMART()
        {
        }

        // Each provider is keyed by its concrete runtime type from GetType(), not by the
        // IVsTextMarkerTypeProvider interface, so a consumer must ask for that exact class type to
        // get the instance back; adding two providers of the same type would collide on one key.
        protected override void Initialize()
        {
          // Package implements IServiceContainer itself, so this cast exposes the package's own
          // container rather than a separate object.
          System.ComponentModel.Design.IServiceContainer serviceContainer = (System.ComponentModel.Design.IServiceContainer)this;
          IVsTextMarkerTypeProvider csMarkerProviderExtendeFind = new CsMarkerProviderExtendeFind();
          // The third argument, promote = true, makes the service visible beyond this package's
          // local container, so other packages and the editor can reach it through the shell.
          serviceContainer.AddService(csMarkerProviderExtendeFind.GetType(), csMarkerProviderExtendeFind, true);
          IVsTextMarkerTypeProvider csMarkerProviderExtendeFind2 = new CsMarkerProviderExtendeFind2();
          serviceContainer.AddService(csMarkerProviderExtendeFind2.GetType(), csMarkerProviderExtendeFind2, true);
          IVsTextMarkerTypeProvider csMarkerProviderFindReferences = new CsMarkerProviderFindReferences();
          serviceContainer.AddService(csMarkerProviderFindReferences.GetType(), csMarkerProviderFindReferences, true);
          IVsTextMarkerTypeProvider csMarkerProviderFindBookmarks = new CsMarkerProviderFindBookmarks();
          serviceContainer.AddService(csMarkerProviderFindBookmarks.GetType(), csMarkerProviderFindBookmarks, true);
          // The five code-analysis providers follow the same pattern; only the concrete class
          // differs, which is what keeps their service keys distinct.
          IVsTextMarkerTypeProvider csMarkerProviderCaDeadCode = new CsMarkerProviderCA_DeadCode();
          serviceContainer.AddService(csMarkerProviderCaDeadCode.GetType(), csMarkerProviderCaDeadCode, true);
          IVsTextMarkerTypeProvider csMarkerProviderCaCodeComplexity = new CsMarkerProviderCA_CodeComplexity();
          serviceContainer.AddService(csMarkerProviderCaCodeComplexity.GetType(), csMarkerProviderCaCodeComplexity, true);
          IVsTextMarkerTypeProvider csMarkerProviderCaCodingStandards = new CsMarkerProviderCA_CodingStandards();
          serviceContainer.AddService(csMarkerProviderCaCodingStandards.GetType(), csMarkerProviderCaCodingStandards, true);
          IVsTextMarkerTypeProvider csMarkerProviderCaPotentialProblems = new CsMarkerProviderCA_PotentialProblems();
          serviceContainer.AddService(csMarkerProviderCaPotentialProblems.GetType(), csMarkerProviderCaPotentialProblems, true);
          IVsTextMarkerTypeProvider csMarkerProviderCaSpeedOptimizations = new CsMarkerProviderCA_SpeedOptimizations();
          serviceContainer.AddService(csMarkerProviderCaSpeedOptimizations.GetType(), csMarkerProviderCaSpeedOptimizations, true);
          IVsTextMarkerTypeProvider csMarkerProviderReviewStrings = new CsMarkerProviderReviewStrings();
          serviceContainer.AddService(csMarkerProviderReviewStrings.GetType(), csMarkerProviderReviewStrings, true);
          IVsTextMarkerTypeProvider csMarkerProviderSpellingChecker = new CsMarkerProviderSpellingChecker();
          serviceContainer.AddService(csMarkerProviderSpellingChecker.GetType(), csMarkerProviderSpellingChecker, true);
          IVsTextMarkerTypeProvider csMarkerProviderNamesTypes = new CsMarkerProviderNamesTypes();
          serviceContainer.AddService(csMarkerProviderNamesTypes.GetType(), csMarkerProviderNamesTypes, true);
          IVsTextMarkerTypeProvider csMarkerProviderNamesMethods = new CsMarkerProviderNamesMethods();
          serviceContainer.AddService(csMarkerProviderNamesMethods.GetType(), csMarkerProviderNamesMethods, true);
          IVsTextMarkerTypeProvider csMarkerProviderNamesNamespaces = new CsMarkerProviderNamesNamespaces();
          serviceContainer.AddService(csMarkerProviderNamesNamespaces.GetType(), csMarkerProviderNamesNamespaces, true);
          // This is the last of the fifteen providers; every one is created eagerly here, so each
          // exists for the package's whole lifetime even if no marker of its kind is ever shown.
          IVsTextMarkerTypeProvider csMarkerProviderAutoText = new CsMarkerProviderAutoText();
          serviceContainer.AddService(csMarkerProviderAutoText.GetType(), csMarkerProviderAutoText, true);
          // The base call runs after every provider has been added, so the standard package setup
          // still happens once the services are already in the container.
          base.Initialize();
        }
    }

    /// <summary>
    /// Uses the plain EventArgs payload, so handlers get only the sender and must look up any
    /// command details themselves.
    /// </summary>
    public delegate void ExecCommandEventHandler( object sender, EventArgs e );

    /// <summary>
    /// Same sender-and-EventArgs shape as the command handler; it carries no detail about what was
    /// invalidated.
    /// </summary>
    public delegate void InvalidatedEventHandler( object sender, EventArgs e );
}
