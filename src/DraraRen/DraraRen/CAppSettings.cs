/*
 * Declares the settings component's COM interface, plus a coclass interface that names the class
 * to create. It also declares that class, whose extern members the runtime routes to the COM
 * object by DispId, and a read-only interface for one monitor's bounds. The branch properties and
 * Init name where values live. GetSetting and SaveSetting read and write them, and LastApiError
 * exposes an error code. The CoClass attribute lets C# code write new CAppSettings(), which the
 * compiler turns into creating a CAppSettingsClass.
 */
namespace DraraRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The settings store of the support library (a registry branch under RootKey\MainBranch\
    /// CompanyName\AppName), declared from what its callers use: the branch properties, Init,
    /// GetSetting, SaveSetting and LastApiError. Its IIDs are not in the files, so the GUIDs are new.
    /// The by-reference names are marked [In] only: the component doesn't change them, and Mono hands a
    /// managed COM object (a stand-in) an [In, Out] string empty: it marshals one only on the way back.
    /// </summary>
    [ComImport, Guid("F07BA0A9-1DFA-4C08-A8CD-53204B7F472F")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CAppSettings
    {
        /// <summary>
        /// Root of the branch as an ESettingsRoot value; it has a setter, so one object can be
        /// pointed at a different root.
        /// </summary>
        [DispId(0x68030000)]
        ESettingsRoot RootKey { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(0x68030001)]
        string MainBranch { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x68030002)]
        string CompanyName { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x68030003)]
        string AppName { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// Get-only: the component sets it and callers only read it.
        /// </summary>
        [DispId(0x68030004)]
        int LastApiError { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030005)]
        void Init([In, MarshalAs(UnmanagedType.BStr)] ref string CompanyName, [In, MarshalAs(UnmanagedType.BStr)] ref string AppName);

        /// <summary>
        /// Default is marked [Optional], so it can be left out; the result is a VARIANT, so the
        /// caller gets an object and has to convert it to the type it stored.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030006)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetSetting([In, MarshalAs(UnmanagedType.BStr)] ref string Section, [In, MarshalAs(UnmanagedType.BStr)] ref string Key, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Default);

        /// <summary>
        /// Setting goes over as a VARIANT by reference, so any automation-compatible value, such as
        /// a string, number or bool, can be saved under Section and Key.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        void SaveSetting([In, MarshalAs(UnmanagedType.BStr)] ref string Section, [In, MarshalAs(UnmanagedType.BStr)] ref string Key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Setting);
    }

    /// <summary>
    /// Shares _CAppSettings's GUID, so both names refer to one COM interface; with the CoClass
    /// attribute, new CAppSettings() creates a CAppSettingsClass.
    /// </summary>
    [ComImport, Guid("F07BA0A9-1DFA-4C08-A8CD-53204B7F472F"), CoClass(typeof(CAppSettingsClass))]
    public interface CAppSettings : _CAppSettings
    {
    }

    /// <summary>
    /// Every member is extern with InternalCall, so there is no managed body; each call reaches the
    /// COM object through the DispId it carries, which has to match the one on _CAppSettings.
    /// </summary>
    [ComImport, Guid("995A8947-D775-4BC8-BA3C-EB0B726CF1B9"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CAppSettingsClass : _CAppSettings, CAppSettings
    {
        [DispId(0x68030000)]
        public virtual extern ESettingsRoot RootKey { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(0x68030001)]
        public virtual extern string MainBranch { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x68030002)]
        public virtual extern string CompanyName { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x68030003)]
        public virtual extern string AppName { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0x68030004)]
        public virtual extern int LastApiError { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030005)]
        public virtual extern void Init([In, MarshalAs(UnmanagedType.BStr)] ref string CompanyName, [In, MarshalAs(UnmanagedType.BStr)] ref string AppName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030006)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetSetting([In, MarshalAs(UnmanagedType.BStr)] ref string Section, [In, MarshalAs(UnmanagedType.BStr)] ref string Key, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Default);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        public virtual extern void SaveSetting([In, MarshalAs(UnmanagedType.BStr)] ref string Section, [In, MarshalAs(UnmanagedType.BStr)] ref string Key, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Setting);
    }

    /// <summary>
    /// One monitor as CMultiMonitors hands it out; its callers read its bounds. The IID is not in the
    /// files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("5CC6DB7E-0E81-42E1-9663-A6BCBE637DAC")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface CMultiMonitor
    {
        /// <summary>
        /// Left and Top place the monitor's corner, and with Width and Height they give its far
        /// edges; for example, Left 1920 and Width 1280 put the right edge at 3200.
        /// </summary>
        [DispId(0x68030000)]
        int Left { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030001)]
        int Top { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030002)]
        int Width { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x68030003)]
        int Height { [MethodImpl(MethodImplOptions.InternalCall)] get; }
    }
}
