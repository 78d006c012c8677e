/*
 * Walks the global assembly cache through fusion.dll. CreateGACEnum opens an enumerator and
 * GetNextAssembly advances it. The other helpers read the name, version, culture or public key
 * token of one IAssemblyName. Properties are read in two calls: the first gets the size, the
 * second fills an unmanaged buffer.
 */
using System;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
    /// <summary>
    /// The global assembly cache enumeration that GACAssemblyForCOM reads, over fusion.dll and the
    /// Fusion interfaces of Assembly.cs.
    /// </summary>
    internal static class AssemblyCache
    {
        [DllImport("fusion.dll")]
        private static extern int CreateAssemblyEnum(out IAssemblyEnum ppEnum, IntPtr pUnkReserved, IAssemblyName pName, ASM_CACHE_FLAGS dwFlags, IntPtr pvReserved);

        public static IAssemblyEnum CreateGACEnum()
        {
            IAssemblyEnum ae;
            // A failure HRESULT is thrown as an exception instead of being returned.
            Marshal.ThrowExceptionForHR(CreateAssemblyEnum(out ae, IntPtr.Zero, null, ASM_CACHE_FLAGS.ASM_CACHE_GAC, IntPtr.Zero));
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
            // The buffer starts at 1024 characters. The length is passed by ref so the call can
            // report the size it needs.
            uint length = 1024;
            StringBuilder text = new StringBuilder((int)length);
            Marshal.ThrowExceptionForHR(name.GetName(ref length, text));
            return text.ToString();
        }

        public static Version GetVersion(IAssemblyName name)
        {
            uint high, low;
            Marshal.ThrowExceptionForHR(name.GetVersion(out high, out low));
            // Each 32-bit value packs two 16-bit parts: high holds major and minor, low holds
            // build and revision. For example, high 0x00020005 gives 2.5.
            return new Version((int)(high >> 16), (int)(high & 0xFFFF), (int)(low >> 16), (int)(low & 0xFFFF));
        }

        public static CultureInfo GetCulture(IAssemblyName name)
        {
            byte[] data = GetProperty(name, ASM_NAME.ASM_NAME_CULTURE);
            // The culture is UTF-16 text ending in a two-byte terminator, which is cut off. Two
            // bytes or fewer gives "", the invariant culture.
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
            // This first call passes no buffer, only to learn the size.
            name.GetProperty(property, IntPtr.Zero, ref size);
            byte[] data = new byte[size];
            // A zero size returns an empty array without allocating.
            if (size == 0) return data;
            IntPtr buffer = Marshal.AllocHGlobal((int)size);
            try
            {
                Marshal.ThrowExceptionForHR(name.GetProperty(property, buffer, ref size));
                Marshal.Copy(buffer, data, 0, (int)size);
            }
            finally
            {
                // The buffer is freed even when the HRESULT check or the copy throws.
                Marshal.FreeHGlobal(buffer);
            }
            return data;
        }
    }
}
