/*
 * Declares the COM contract for the grid's printer and page-layout settings: copies, collation,
 * quality, color, orientation, paper, margins, page header and footer text and fonts, and several
 * print-behavior flags. Every member is an InternalCall stub, so each get, set or call goes to the
 * native COM object, which holds all the state; nothing here stores or checks values. Strings
 * cross as BSTRs and fonts as interface pointers. Besides the properties, ChangePrinter and
 * PageSetup are the two operations, and PageSetup takes an owner window handle.
 */
namespace GridEX20;

using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using stdole;

/// <summary>
/// ComImport with this Guid binds the interface to the existing native interface. With no
/// InterfaceType attribute it is treated as dual, so declaration order defines the vtable slots,
/// and members must not be reordered, inserted or removed. FHidden keeps the interface out of
/// normal type-library browsing.
/// </summary>
[ComImport]
[TypeLibType(TypeLibTypeFlags.FHidden)]
[Guid("87C24983-7C8F-4EBC-BA3D-8551003CDF5E")]
public interface JSPrinterProperties___v0
{
    /// <summary>
    /// The property and both its accessors carry the same DispId, which keeps late-bound IDispatch
    /// calls and early-bound accessor calls on one COM property.
    /// </summary>
    [DispId(1745027112)] short Copies { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027112)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027112)][param: In] set; }
    [DispId(1745027107)] bool Collate { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027107)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027107)][param: In] set; }
    [DispId(1745027106)] short PrintQuality { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027106)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027106)][param: In] set; }
    /// <summary>
    /// ColorMode, Orientation and PaperBin use the library's enum types, which are marshaled as
    /// their underlying integers.
    /// </summary>
    [DispId(1745027105)] jgexPPColorModeConstants ColorMode { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027105)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027105)][param: In] set; }
    /// <summary>
    /// DeviceName and DriverName have getters only; in this interface, ChangePrinter is the one
    /// member that takes new values for them.
    /// </summary>
    [DispId(1745027104)] string DeviceName { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027104)][return: MarshalAs(UnmanagedType.BStr)] get; }
    [DispId(1745027103)] string DriverName { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027103)][return: MarshalAs(UnmanagedType.BStr)] get; }
    [DispId(1745027102)] jgexPPOrientationConstants Orientation { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027102)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027102)][param: In] set; }
    [DispId(1745027101)] jgexPPPaperBinConstants PaperBin { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027101)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027101)][param: In] set; }
    [DispId(1745027100)] short PaperSize { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027100)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027100)][param: In] set; }
    [DispId(1745027099)] int PaperWidth { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027099)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027099)][param: In] set; }
    [DispId(1745027098)] int PaperHeight { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027098)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027098)][param: In] set; }
    /// <summary>
    /// Both names cross as BSTRs, and the native object's bool result is returned as is. A failing
    /// HRESULT from the call surfaces as a managed exception rather than as false.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809400)]
    bool ChangePrinter([In][MarshalAs(UnmanagedType.BStr)] string DeviceName, [In][MarshalAs(UnmanagedType.BStr)] string DriverName);
    /// <summary>
    /// The owner window handle is declared as a 32-bit int, and the call itself returns nothing.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809402)]
    void PageSetup([In] int hWndOwner);
    /// <summary>
    /// The four margins are plain ints whose signatures state no unit; MeasurementUnits is a
    /// separate property on the same object.
    /// </summary>
    [DispId(1745027096)] int LeftMargin { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027096)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027096)][param: In] set; }
    [DispId(1745027095)] int TopMargin { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027095)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027095)][param: In] set; }
    [DispId(1745027094)] int RightMargin { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027094)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027094)][param: In] set; }
    [DispId(1745027093)] int BottomMargin { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027093)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027093)][param: In] set; }
    [DispId(1745027092)] int ClientWidth { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027092)] get; }
    [DispId(1745027091)] int ClientHeight { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027091)] get; }
    [DispId(1745027090)] bool RepeatHeaders { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027090)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027090)][param: In] set; }
    [DispId(1745027089)] bool FitColumns { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027089)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027089)][param: In] set; }
    [DispId(1745027088)] bool TranslateColors { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027088)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027088)][param: In] set; }
    [DispId(1745027086)] int HeaderDistance { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027086)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027086)][param: In] set; }
    [DispId(1745027085)] int FooterDistance { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027085)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027085)][param: In] set; }
    /// <summary>
    /// IndexerName renames the default indexer to HeaderString, so COM and other .NET languages see
    /// get_HeaderString and set_HeaderString, each taking a header/footer position. From C# it is
    /// used as props[position].
    /// </summary>
    [IndexerName("HeaderString")]
    [DispId(1745027084)]
    string this[[In] jgexHeaderFooterPositionConstants Position] { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027084)][return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027084)][param: In][param: MarshalAs(UnmanagedType.BStr)] set; }
    /// <summary>
    /// FooterString has the same parameter type as HeaderString, and C# allows only one indexer per
    /// parameter list. It is therefore declared as explicit get_ and set_ methods marked
    /// SpecialName, and both share DispId 1745027083, so COM sees one parameterized property.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1745027083)]
    [return: MarshalAs(UnmanagedType.BStr)]
    [SpecialName]
    string get_FooterString([In] jgexHeaderFooterPositionConstants Position);
    /// <summary>
    /// The new text arrives as p1 after the position, following the COM rule that a property
    /// setter's value is its last argument.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1745027083)]
    [SpecialName]
    void set_FooterString([In] jgexHeaderFooterPositionConstants Position, [In][MarshalAs(UnmanagedType.BStr)] string p1);
    [DispId(1745027082)] string DocumentName { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027082)][return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027082)][param: In][param: MarshalAs(UnmanagedType.BStr)] set; }
    [DispId(1745027081)] bool RepeatFrozenCols { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027081)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027081)][param: In] set; }
    [DispId(1745027080)] bool PrintPreviewRows { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027080)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027080)][param: In] set; }
    [DispId(1745027079)] int CardColumnsPerPage { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027079)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027079)][param: In] set; }
    /// <summary>
    /// Header and footer fonts are marshaled as stdole StdFont interface pointers.
    /// </summary>
    [DispId(1745027078)] StdFont PageHeaderFont { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027078)][return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027078)][param: In][param: MarshalAs(UnmanagedType.Interface)] set; }
    [DispId(1745027077)] StdFont PageFooterFont { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027077)][return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027077)][param: In][param: MarshalAs(UnmanagedType.Interface)] set; }
    [DispId(1745027076)] bool PrintProgressDialog { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027076)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027076)][param: In] set; }
    [DispId(1745027073)] bool TransparentBackground { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027073)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027073)][param: In] set; }
    [DispId(1745027072)] jgexMeasurementUnitsConstants MeasurementUnits { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027072)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027072)][param: In] set; }
    /// <summary>
    /// PageSetupCanceled is read-only. Because it is declared last, it takes the final vtable slot
    /// of this interface, even though its DispId is out of sequence with its neighbors.
    /// </summary>
    [DispId(1745027134)] bool PageSetupCanceled { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1745027134)] get; }
}
