/*
 * Declares the document solution explorer as a runtime-forwarded COM object whose extern members
 * mirror _DocSolExplorer with matching DispIds. ComSourceInterfaces names __DocSolExplorer as its
 * event source. It also implements JalviTraTimer._ISubclass, whose MsgResponse property and
 * WindowProc carry no DispId, so they map to that interface by name and signature.
 */
namespace RalbeVel
{
    using JalviTraTimer;

    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    /// <summary>
    ///A class to represent com DocSolExplorerClass .
    ///</summary>
    [GuidAttribute("94A4FC03-6B66-40BC-866A-20CDCE3CDFCA")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [ComSourceInterfacesAttribute("RalbeVel.__DocSolExplorer\0\0")]
    [ComImport()]
    public partial class DocSolExplorerClass : _DocSolExplorer, DocSolExplorer, __DocSolExplorer_Event, JalviTraTimer._ISubclass
    {

        /// <summary>
        /// Pressed is optional and defaults to false, so a caller may set just the button and its
        /// visibility. All three values are in/out and may come back changed.
        /// </summary>
        [DispIdAttribute(1610809436)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void SetToolbarButtonVisibility(
            [In] [Out] ref short WhichButton, 
            [In] [Out] ref bool bVisible, 
            [In] [Out] [Optional] [DefaultParameterValue(false)] ref bool Pressed);
        
        [DispIdAttribute(1610809437)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void Resize();
        
        [DispIdAttribute(1610809477)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void ExpandOrCollapseAllProjects([In] [Out] ref bool Expand);
        
        [DispIdAttribute(1610809478)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void SetControlsState();
        
        [DispIdAttribute(1610809479)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   void ToggleResultPanes();
        
        /// <summary>
        /// MsgResponse and WindowProc below come from JalviTraTimer._ISubclass, not from
        /// _DocSolExplorer.
        /// </summary>
        public virtual extern   JalviTraTimer.EMsgResponse MsgResponse
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// The window handle, message and both parameters are passed as 32-bit ints, and the result
        /// is an int.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern   int WindowProc(
            [In] int hwnd, 
            [In] int iMsg, 
            [In] int wParam, 
            [In] int lParam);
    }
}
