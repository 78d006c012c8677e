/*
 * Holds a native window handle so it can be passed where Windows Forms expects an IWin32Window.
 */
using System;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K3.WebUpdate
{
	internal class HWndWrapper : IWin32Window
	{
		private IntPtr	_hwnd;

		public HWndWrapper( IntPtr handle )
		{
			_hwnd	=	handle;
		}

		public HWndWrapper( int handle )
		{
			// An int can only carry a 32-bit handle value, which is then widened to IntPtr.
			_hwnd	=	(IntPtr) handle;
		}

		public IntPtr Handle
		{
			get { return _hwnd; }
		}
	}
}
