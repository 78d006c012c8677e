/*
 * Declares the dual call interface of the document solution explorer, whose methods the runtime
 * reaches through vtable slots in declaration order.
 */
namespace RalbeVel
{
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    [GuidAttribute("5DB16F2A-7A56-466D-BC19-1E12A1FC3100")]
    [ComConversionLoss()]
    [TypeLibTypeAttribute(((short)(4304)))]
    [ComImport()]
    public interface _DocSolExplorer
    {

        /// <summary>
        /// This placeholder holds the vtable slots ahead of SetToolbarButtonVisibility so that each
        /// declared method lands on its own slot. It must stay first, and renaming or removing it
        /// shifts every later call.
        /// </summary>
        [SpecialName]
        void _VtblGap7_472();
        
        /// <summary>
        /// The DispIds from here on must match DocSolExplorerClass and the COM object.
        /// </summary>
        [DispIdAttribute(1610809436)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void SetToolbarButtonVisibility(
            [In] [Out] ref short WhichButton, 
            [In] [Out] ref bool bVisible, 
            [In] [Out] [Optional] [DefaultParameterValue(false)] ref bool Pressed);
        
        [DispIdAttribute(1610809437)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void Resize();
        
        [DispIdAttribute(1610809477)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void ExpandOrCollapseAllProjects([In] [Out] ref bool Expand);
        
        [DispIdAttribute(1610809478)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void SetControlsState();
        
        [DispIdAttribute(1610809479)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void ToggleResultPanes();
    }
}
