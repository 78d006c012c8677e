/*
 * Declares the COM dual interface of a combo box helper. Init binds it to a combo box passed as an
 * IDispatch object, along with persistence and predictive-text switches and optional settings. The
 * other members take no arguments and act on that setup.
 */
namespace DraraRen
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("5120B754-5726-4C34-BE86-BE0B106DA7CB"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual)]
    public interface _CSmartComboBox
    {
        /// <summary>
        /// AppSettings, KeyName and MaxCount may be omitted, and MaxCount, a 16-bit short, is then
        /// 10.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        void Init([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBox, [In, Out] ref bool Persistent, [In, Out] ref bool PredictiveText, [In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettings, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string KeyName, [In, Out, Optional, DefaultParameterValue((short) 10)] ref short MaxCount);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        void AddCurrentItem();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        void Load();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        void Save();
    }
}
