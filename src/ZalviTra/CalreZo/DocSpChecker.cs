using System;
using System.Windows.Forms;
using AxHost = System.Windows.Forms.AxHost;

namespace CalreZo
{
	/// <summary>
	/// Delegate declaration.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public delegate void __DocSpChecker_NewFindSpellEventHandler();

	/// <summary>
	/// Delegate declaration.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public delegate void __DocSpChecker_RefreshEventHandler();

	/// <summary>
	/// Delegate declaration.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public delegate void __DocSpChecker_SpellMenuPopupAskedEventHandler(ref GridEX20.jgexHitTestConstants iHitTest, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string HitExtraInfo);

	/// <summary>
	/// Delegate declaration.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public delegate void __DocSpChecker_SpellNewAskedEventHandler();
}
