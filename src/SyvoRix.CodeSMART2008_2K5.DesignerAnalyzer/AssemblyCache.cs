/*
 * Declares the COM enumerator interface, native structures and flag enums for fusion.dll. It also
 * provides static helpers that enumerate the global assembly cache and read each entry's name,
 * version, culture and public key token. A caller creates the enumerator with CreateGACEnum, calls
 * GetNextAssembly until it returns non-zero, and reads each IAssemblyName with the getters.
 * Failing HRESULTs from enumerator creation and from the getters become exceptions through
 * ThrowExceptionForHR.
 */
using System;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    /// <summary>
    /// The Fusion declarations that Fusion.cs uses and doesn't hold (the cache enumerator, the
    /// structures and flags, in their native layout), and the global assembly cache enumeration
    /// over fusion.dll that GACAssemblyForCOM reads.
    /// </summary>
    [ComImport, Guid("21B8916C-F28E-11D2-A473-00C04F8EF448"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    interface IAssemblyEnum
    {
        /// <summary>
        /// PreserveSig keeps the native HRESULT as the int return value instead of throwing. The
        /// methods must stay in this order, because COM calls them by vtable slot.
        /// </summary>
        [PreserveSig]
        int GetNextAssembly(IntPtr pvReserved, out IAssemblyName ppName, uint dwFlags);
        [PreserveSig]
        int Reset();
        [PreserveSig]
        int Clone(out IAssemblyEnum ppEnum);
    }

    /// <summary>
    /// Sequential layout with Unicode strings makes these structures match the native ones field by
    /// field, so fields must not be reordered or retyped.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
    internal struct FUSION_INSTALL_REFERENCE
    {
        public uint cbSize;
        public uint dwFlags;
        public Guid guidScheme;
        [MarshalAs(UnmanagedType.LPWStr)]
        public string szIdentifier;
        [MarshalAs(UnmanagedType.LPWStr)]
        public string szNonCannonicalData;
    }

    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
    internal struct ASSEMBLY_INFO
    {
        public uint cbAssemblyInfo;
        public uint dwAssemblyFlags;
        public ulong uliAssemblySizeInKB;
        [MarshalAs(UnmanagedType.LPWStr)]
        public string pszCurrentAssemblyPathBuf;
        public uint cchBuf;
    }

    [Flags]
    internal enum ASM_CMP_FLAGS
    {
        NAME = 0x1,
        MAJOR_VERSION = 0x2,
        MINOR_VERSION = 0x4,
        BUILD_NUMBER = 0x8,
        REVISION_NUMBER = 0x10,
        PUBLIC_KEY_TOKEN = 0x20,
        CULTURE = 0x40,
        CUSTOM = 0x80,
        DEFAULT = 0x100
    }

    [Flags]
    internal enum ASM_DISPLAY_FLAGS
    {
        VERSION = 0x1,
        CULTURE = 0x2,
        PUBLIC_KEY_TOKEN = 0x4,
        PUBLIC_KEY = 0x8,
        CUSTOM = 0x10,
        PROCESSORARCHITECTURE = 0x20,
        LANGUAGEID = 0x40
    }

    /// <summary>
    /// Native property IDs, from 0 in this order.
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

    internal static class AssemblyCache
    {
        [DllImport("fusion.dll")]
        private static extern int CreateAssemblyEnum(out IAssemblyEnum ppEnum, IntPtr pUnkReserved, IAssemblyName pName, ASM_CACHE_FLAGS dwFlags, IntPtr pvReserved);

        /// <summary>
        /// Passing null as the name applies no filter, so every assembly in the global cache is
        /// enumerated.
        /// </summary>
        public static IAssemblyEnum CreateGACEnum()
        {
            IAssemblyEnum ae;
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
            // The buffer holds 1024 characters, and length passes that capacity in. There is no
            // retry with a larger buffer, so a failing call throws instead.
            uint length = 1024;
            StringBuilder text = new StringBuilder((int)length);
            Marshal.ThrowExceptionForHR(name.GetName(ref length, text));
            return text.ToString();
        }

        public static Version GetVersion(IAssemblyName name)
        {
            uint high, low;
            Marshal.ThrowExceptionForHR(name.GetVersion(out high, out low));
            // Each 32-bit half packs two 16-bit parts, with the high word first. For high
            // 0x00010003 and low 0x00050007 the version is 1.3.5.7.
            return new Version((int)(high >> 16), (int)(high & 0xFFFF), (int)(low >> 16), (int)(low & 0xFFFF));
        }

        public static CultureInfo GetCulture(IAssemblyName name)
        {
            byte[] data = GetProperty(name, ASM_NAME.ASM_NAME_CULTURE);
            // The culture comes back as UTF-16 with a two-byte terminator, which is dropped. For
            // example, "en" arrives as 6 bytes and is decoded from the first 4. Two bytes or fewer
            // give an empty name, and new CultureInfo("") is the invariant culture.
            string culture = data.Length > 2 ? Encoding.Unicode.GetString(data, 0, data.Length - 2) : "";
            return new CultureInfo(culture);
        }

        public static byte[] GetPublicKeyToken(IAssemblyName name)
        {
            return GetProperty(name, ASM_NAME.ASM_NAME_PUBLIC_KEY_TOKEN);
        }

        private static byte[] GetProperty(IAssemblyName name, ASM_NAME property)
        {
            // The first call only asks for the size, so its result is not checked. A size of 0
            // returns an empty array without allocating. Otherwise the unmanaged buffer is freed
            // in finally, even when the second call throws.
            uint size = 0;
            name.GetProperty(property, IntPtr.Zero, ref size);
            byte[] data = new byte[size];
            if (size == 0) return data;
            IntPtr buffer = Marshal.AllocHGlobal((int)size);
            try
            {
                Marshal.ThrowExceptionForHR(name.GetProperty(property, buffer, ref size));
                Marshal.Copy(buffer, data, 0, (int)size);
            }
            finally
            {
                Marshal.FreeHGlobal(buffer);
            }
            return data;
        }
    }
}
