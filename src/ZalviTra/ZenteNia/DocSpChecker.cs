/*
 * Exposes a Windows Forms UserControl to COM as ZenteNia.DocSpChecker, with _DocSpChecker as its
 * default dual interface and __DocSpChecker as its event source.
 */
using System;
using Microsoft.Win32;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using DAO;
using DraraRen;

namespace ZenteNia
{
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ProgId("ZenteNia.DocSpChecker")]
    [Guid(ZenteNia.AxtIopGlobalDefs.DOCSPCHECKER_CLASSID)]
	[ComVisible(true)]
	[ComDefaultInterface(typeof(_DocSpChecker))]
	[ComSourceInterfaces(typeof(__DocSpChecker))]
	public class DocSpChecker : System.Windows.Forms.UserControl
	{
	}
}
