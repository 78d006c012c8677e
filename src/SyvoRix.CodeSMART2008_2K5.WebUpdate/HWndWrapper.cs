using System;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K5.WebUpdate
{
	// A window handle (the IDE's main window) as the owner of a form or message box.
	internal class HWndWrapper : IWin32Window
	{
		private IntPtr _hwnd;

		public HWndWrapper(IntPtr handle)
		{
			_hwnd = handle;
		}

		public IntPtr Handle
		{
			get { return _hwnd; }
		}
	}
}
