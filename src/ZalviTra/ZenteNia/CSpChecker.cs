/*
 * Exposes this class to COM as ZenteNia.CSpChecker, with _CSpChecker as its default dual interface
 * and __CSpChecker as its event source.
 */
using System;
using Microsoft.Win32;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using DAO;
using EnvDTE;
using EnvDTE80;

using DraraRen;
using SyvoRix.CodeSMART10.MarkerServer;

namespace ZenteNia
{
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ProgId("ZenteNia.CSpChecker")]
    [Guid(ZenteNia.AxtIopGlobalDefs.CSPCHECKER_CLASSID)]

	[ComVisible(true)]
	[ComDefaultInterface(typeof(_CSpChecker))]
	[ComSourceInterfaces(typeof(__CSpChecker))]
	
	public class CSpChecker
	{
	}
}
