using System.Runtime.InteropServices;

namespace MsComCtl.AxtIop
{
    
    /// <summary>
    /// Constants for position state of an object entering, leaving, or over a target.
    /// </summary>
    [Guid("D8898464-742F-11CF-8AEA-00AA00C00905")]
    public enum DragOverConstants : int
    {
        
        /// <summary>
        /// Source object is within the target's valid drag range.
        /// </summary>
        ccEnter = 0,
        
        /// <summary>
        /// Source object has just left the target's valid drag range.
        /// </summary>
        ccLeave = 1,
        
        /// <summary>
        /// Source object is moving over the target.
        /// </summary>
        ccOver = 2
    }
}
