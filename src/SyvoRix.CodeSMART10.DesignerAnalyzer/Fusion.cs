/*
 * Enumerates the global assembly cache through fusion.dll and reads each entry's name, version,
 * culture and public key token. CreateGACEnum builds the enumerator, GetNextAssembly is then
 * called until it returns non-zero, and each IAssemblyName it yields is passed to the getters.
 * Creation and the value reads turn a failing HRESULT into an exception, while the enumeration
 * result is handed back as a raw code.
 */
using System;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    /// <summary>
    /// The Fusion (global assembly cache) enumeration that GACAssemblyForCOM reads: the cache's
    /// COM interfaces, in their native vtable order, and the helper over fusion.dll.
    /// </summary>
    [ComImport, Guid("21B8916C-F28E-11D2-A473-00C04F8EF448"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    interface IAssemblyEnum
    {
        /// <summary>
        /// PreserveSig makes each method return its HRESULT as an int instead of throwing, so a
        /// non-zero end-of-list code reaches the caller.
        /// </summary>
        [PreserveSig]
        int GetNextAssembly(IntPtr pvReserved, out IAssemblyName ppName, uint dwFlags);
        [PreserveSig]
        int Reset();
        [PreserveSig]
        int Clone(out IAssemblyEnum ppEnum);
    }

    /// <summary>
    /// Members take values 0 to 8 by position, and those numbers are the property ids sent to
    /// GetProperty, so reordering them reads different properties.
    /// </summary>
    internal enum ASM_NAME
    {
        ASM_NAME_PUBLIC_KEY,
        ASM_NAME_PUBLIC_KEY_TOKEN,
        ASM_NAME_HASH_VALUE,
        ASM_NAME_NAME,
        ASM_NAME_MAJOR_VERSION,
        ASM_NAME_MINOR_VERSION,
        ASM_NAME_BUILD_NUMBER,
        ASM_NAME_REVISION_NUMBER,
        ASM_NAME_CULTURE
    }

    [ComImport, Guid("CD193BC0-B4BC-11D2-9833-00C04FC31D2E"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    interface IAssemblyName
    {
        [PreserveSig]
        int SetProperty(ASM_NAME PropertyId, IntPtr pvProperty, uint cbProperty);
        [PreserveSig]
        int GetProperty(ASM_NAME PropertyId, IntPtr pvProperty, ref uint pcbProperty);
        [PreserveSig]
        int Finalize();
        [PreserveSig]
        int GetDisplayName([Out, MarshalAs(UnmanagedType.LPWStr)] StringBuilder szDisplayName, ref uint pccDisplayName, uint dwDisplayFlags);
        [PreserveSig]
        int BindToObject(ref Guid refIID, [MarshalAs(UnmanagedType.IUnknown)] object pUnkSink, [MarshalAs(UnmanagedType.IUnknown)] object pUnkContext,
            [MarshalAs(UnmanagedType.LPWStr)] string szCodeBase, long llFlags, IntPtr pvReserved, uint cbReserved, out IntPtr ppv);
        [PreserveSig]
        int GetName(ref uint lpcwBuffer, [Out, MarshalAs(UnmanagedType.LPWStr)] StringBuilder pwzName);
        [PreserveSig]
        int GetVersion(out uint pdwVersionHi, out uint pdwVersionLow);
    }

    internal static class AssemblyCache
    {
        private const uint ASM_CACHE_GAC = 0x2;

        [DllImport("fusion.dll")]
        private static extern int CreateAssemblyEnum(out IAssemblyEnum ppEnum, IntPtr pUnkReserved, IAssemblyName pName, uint dwFlags, IntPtr pvReserved);

        public static IAssemblyEnum CreateGACEnum()
        {
            IAssemblyEnum ae;
            // A null name applies no filter, so every entry in the cache is enumerated.
            Marshal.ThrowExceptionForHR(CreateAssemblyEnum(out ae, IntPtr.Zero, null, ASM_CACHE_GAC, IntPtr.Zero));
            return ae;
        }

        /// <summary>
        /// 0 while an entry was returned; any other value ends the enumeration.
        /// </summary>
        public static int GetNextAssembly(IAssemblyEnum enumerator, out IAssemblyName name)
        {
            return enumerator.GetNextAssembly(IntPtr.Zero, out name, 0);
        }

        public static string GetName(IAssemblyName name)
        {
            // The length is passed by reference as the buffer size in characters, and the
            // StringBuilder is sized to match.
            uint length = 1024;
            StringBuilder text = new StringBuilder((int)length);
            Marshal.ThrowExceptionForHR(name.GetName(ref length, text));
            return text.ToString();
        }

        public static Version GetVersion(IAssemblyName name)
        {
            uint high, low;
            Marshal.ThrowExceptionForHR(name.GetVersion(out high, out low));
            // Each half packs two 16-bit parts, high word first. Example: high 0x00020003 and low
            // 0x00040005 give 2.3.4.5.
            return new Version((int)(high >> 16), (int)(high & 0xFFFF), (int)(low >> 16), (int)(low & 0xFFFF));
        }

        public static CultureInfo GetCulture(IAssemblyName name)
        {
            byte[] data = GetProperty(name, ASM_NAME.ASM_NAME_CULTURE);
            // The culture comes as UTF-16 with a two-byte terminator, which is dropped. "en"
            // arrives as 6 bytes and decodes 4. Two bytes or fewer give "", the invariant culture.
            string culture = data.Length > 2 ? Encoding.Unicode.GetString(data, 0, data.Length - 2) : "";
            return new CultureInfo(culture);
        }

        public static byte[] GetPublicKeyToken(IAssemblyName name)
        {
            return GetProperty(name, ASM_NAME.ASM_NAME_PUBLIC_KEY_TOKEN);
        }

        private static byte[] GetProperty(IAssemblyName name, ASM_NAME property)
        {
            uint size = 0;
            // This first call passes no buffer and only learns the size needed.
            name.GetProperty(property, IntPtr.Zero, ref size);
            byte[] data = new byte[size];
            // An empty property returns a zero-length array without allocating.
            if (size == 0) return data;
            IntPtr buffer = Marshal.AllocHGlobal((int)size);
            try
            {
                Marshal.ThrowExceptionForHR(name.GetProperty(property, buffer, ref size));
                Marshal.Copy(buffer, data, 0, (int)size);
            }
            finally
            {
                // Freed in finally so the unmanaged buffer is released even when
                // ThrowExceptionForHR throws.
                Marshal.FreeHGlobal(buffer);
            }
            return data;
        }
    }
}
