/*
 * Defines the Visual Studio package that, when initialized, creates an InsertDebugNamesService and
 * adds it to the package's service container under the SID_InsertDebugNamesService type. The class
 * attributes register the package, its product description and the provided service with the
 * shell. The service does no work itself until a caller hands it a text view.
 */
#region --- NameSpaces ---

using System;
using System.Runtime.InteropServices;
using System.ComponentModel.Design;
using System.Diagnostics;

using Microsoft.Win32;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;

#endregion NameSpaces --- //(COMMENT_BANNER)

namespace SyvoRix.VS10X.InsertDebugNames
{
    // 176 (.NET Visual Studio Service Definitions)
    [PackageRegistration(UseManagedResourcesOnly = true)]
    [InstalledProductRegistration("VS10x Insert Debug Names Package", 
                                  "Press Ctrl+\" to insert position-related strings " 
                                  + "(class name, member name and params) at the cursor location", "1.0")]
    [ProvideService(typeof(SID_InsertDebugNamesService), ServiceName = "VS10x Insert Debug Names Service")]
    [Guid("3DED629D-0ABE-4839-AE1F-E70EA37B6CEF")]
    public sealed class VS10xInsertDebugNamesPackage : Package
    {
        public VS10xInsertDebugNamesPackage()
        {
        }

        protected override void Initialize()
        {
            // Base package setup runs before the service is added to the container.
            base.Initialize();

            try
            {
                InsertDebugNamesService service = new InsertDebugNamesService();
                // Passing true to AddService promotes the registration to parent service
                // containers, making the service reachable from outside this package.
                if (service != null)
                {
                    ((IServiceContainer)this).AddService(
                        typeof(SID_InsertDebugNamesService),
                        service,
                        true);
                }
                else
                {
                    SyvoRix.VS10X.Common.Xout.LogInf("VS10xInsertDebugNamesPackage.Initialize - InsertDebugNamesService is null");
                }
            }
            catch (Exception excep)
            {
                // Failures are logged rather than thrown, so Initialize returns normally and the
                // service is left unregistered.
                SyvoRix.VS10X.Common.Xout.LogExc(excep);
            }
        }

    }

}
