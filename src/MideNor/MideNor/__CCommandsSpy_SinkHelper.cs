/*
 * Receives callbacks from the native object through __CCommandsSpy. It forwards each one to the
 * matching public delegate field, or does nothing if that field is null.
 */
using System;
namespace MideNor
{
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __CCommandsSpy_SinkHelper : __CCommandsSpy
    {
        public __CCommandsSpy_BeforeExecuteEventHandler m_BeforeExecuteDelegate;
        public __CCommandsSpy_AfterExecuteEventHandler m_AfterExecuteDelegate;
        /// <summary>
        /// Public int that the constructor zeroes; nothing else in this class reads or writes it.
        /// </summary>
        public int m_dwCookie;
        public void BeforeExecute(string Guid, int ID, object CustomIn, object CustomOut, ref bool CancelDefault)
        {
            // With no handler, CancelDefault goes back to the caller as it came in.
            if (m_BeforeExecuteDelegate != null)
            {
                // The handler gets CancelDefault by ref, so its change returns through this method
                // to COM.
                m_BeforeExecuteDelegate(Guid, ID, CustomIn, CustomOut, ref CancelDefault);
            }
        }
        public void AfterExecute(string Guid, int ID, object CustomIn, object CustomOut)
        {
            if (m_AfterExecuteDelegate != null)
            {
                m_AfterExecuteDelegate(Guid, ID, CustomIn, CustomOut);
            }
        }
		/// <summary>
		/// Internal, so only code in this assembly can create a sink, with no handlers and a zero
		/// m_dwCookie.
		/// </summary>
		internal __CCommandsSpy_SinkHelper()
		{
			m_dwCookie = 0;
			m_BeforeExecuteDelegate = null;
			m_AfterExecuteDelegate = null;
		}
	}
}
