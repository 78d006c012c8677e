/*
 * Declares the managed view of a dual COM code-analysis object built on the EnvDTE automation
 * model. Init hands it the DTE2 and AddIn objects, two settings objects, a DAO workspace and
 * database, and five marker engines by reference. Later members mark or clear text documents,
 * report single problems with start and end positions, and run, prepare or finish commands
 * identified by a short id. No member has a managed body; each call is forwarded by the runtime to
 * the native object, whose vtable must match the declaration order here.
 */
using System;
using EnvDTE;
using EnvDTE80;
using DraraRen;
using DAO;
using SyvoRix.CodeSMART10.MarkerServer;
using Engine = SyvoRix.CodeSMART10.MarkerServer.Engine;

namespace QuadaRo {
    /// <summary>
    /// The TypeLibType flags only record type-library facts: hidden, dual, non-extensible and
    /// dispatchable. Binding comes from ComImport, the Guid and the default dual interface type,
    /// which places these methods after the IUnknown and IDispatch slots.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.Guid("740795C8-36A8-4993-B706-11ED029E4141")]
    public interface _CCodeAnalyzer
    {

        /// <summary>
        /// Every object argument crosses as a plain interface pointer. The five Engine arguments
        /// are in/out, so the callee may create or replace them, and the caller's variables then
        /// refer to whatever came back. They are positional, in the order complexity, coding
        /// standards, dead code, potential problems, speed optimization. EmptyGrid here is a plain
        /// in bool with no default.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809344)]
        void Init([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] DTE2 DTEObject, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] AddIn AddInObject, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] CAppSettings AppSettingsObject_HKCU, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] CAppSettings AppSettingsObject_HKLM, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] DAO.Workspace WorkspaceObject, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] DAO.Database dbTeam, [System.Runtime.InteropServices.In()] bool EmptyGrid, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref Engine markerCodeComplexity, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref Engine markerCodingStandards, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref Engine markerDeadCode, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref Engine markerPotentialProblems, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref Engine markerSpeedOptimization);

        /// <summary>
        /// The five flags are positional and in a different order from Init's engines: dead code,
        /// complexity, optimization, coding standards, potential problems. Swapping two arguments
        /// silently swaps the settings. Each flag is written back on return.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809345)]
        void ResetHighlightSettings([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref bool bMarkersDeadCode, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref bool bMarkersCodeComplexity, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref bool bMarkersCodeOptimization, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref bool bMarkersCodingStandards, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref bool bMarkersPotentialProblems);

        /// <summary>
        /// tdX is an in/out interface reference, so after the call the caller's variable may refer
        /// to a different document object than the one passed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809346)]
        void ClearMarkers([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TextDocument tdX);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809347)]
        void Shutdown();

        /// <summary>
        /// Takes no document, so the native side alone decides which document is marked.
        /// MarkAllInTextDocument below names the document explicitly.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809348)]
        void MarkAllInActiveTextDocument();

        /// <summary>
        /// As with ClearMarkers, the document reference is marshaled both ways and may be replaced
        /// on return.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809349)]
        void MarkAllInTextDocument([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TextDocument tdX);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809350)]
        void ProblemFound([System.Runtime.InteropServices.In()] int CategoryKind, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] CodeElement oCodeElement, [System.Runtime.InteropServices.In()] int Kind, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sName, [System.Runtime.InteropServices.In()] int iLine, [System.Runtime.InteropServices.In()] int iCol, [System.Runtime.InteropServices.In()] int iEndLine, [System.Runtime.InteropServices.In()] int iEndCol, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sAdditionalInfo);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809351)]
        bool IsVisible();

        /// <summary>
        /// The window comes back as an interface pointer wrapped in a runtime callable wrapper. The
        /// COM reference stays held until that wrapper is released.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809352)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        Window WindowObject();

        /// <summary>
        /// CommandID is a 16-bit short passed by value. ExecuteCommand, PrepareOperation and
        /// FinishOperation all take this same type, so one variable can feed all three.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809353)]
        void ExecuteCommand([System.Runtime.InteropServices.In()] short CommandID);

        /// <summary>
        /// Takes no argument, so it can report only one bool chosen on the native side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809354)]
        bool GetOption();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809355)]
        void ShowOptionsDialog();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809356)]
        void ShowResults();

        /// <summary>
        /// PrepareOperation and FinishOperation return nothing. Any failure reaches the caller only
        /// as a COMException raised from a failing HRESULT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809357)]
        void PrepareOperation([System.Runtime.InteropServices.In()] short CommandID);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809358)]
        void FinishOperation([System.Runtime.InteropServices.In()] short CommandID);

        /// <summary>
        /// Unlike the grid interfaces, the DispIds here run without gaps from Init to this last
        /// member, so each member's DispId and vtable position advance together.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809359)]
        void UpdateVisuals();
    }
}
