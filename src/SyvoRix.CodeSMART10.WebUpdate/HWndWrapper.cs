using System;
using System.Windows.Forms;
using IntPtr = System.IntPtr;

namespace SyvoRix.CodeSMART10.WebUpdate
{
      /// <summary>
      /// Provides a wrapper class for a Win32 handle
      /// that can be used with the Windows Forms framework
      /// that implements IWin32Window.
      /// </summary>
      internal class HWndWrapper : IWin32Window
      {
            private IntPtr _hwnd = IntPtr.Zero;

            /// <summary>
            /// Instantiates a new instance of the HWndWrapper,
            /// setting the Handle to the specified handle.
            /// </summary>
            /// <param name="handle">
            /// The window handle (HWND) to wrap as an IWin32Window.
            /// </param>
            public HWndWrapper(IntPtr handle)
            {
                  _hwnd = handle;
            }

            /// <summary>
            /// Instantiates a new instance of the HWndWrapper,
            /// setting the Handle to the specified handle.
            /// </summary>
            /// <param name="handle">
            /// The window handle (HWND) to wrap as an IWin32Window.
            /// </param>
            public HWndWrapper(int handle)
            {
                  _hwnd = (IntPtr)handle;
            }

            #region IWin32Window Members

            /// <summary>
            /// Returns the window handle (HWND) to this ws/object.
            /// </summary>
            public IntPtr Handle
            {
                  get { return _hwnd; }
            }

            #endregion
      }

}
