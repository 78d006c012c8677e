using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace MsComCtl.AxtIop
{
    
    /// <summary>
    /// Constants for Common Control specific error handling.
    /// </summary>
    [Guid("76B523C5-8579-11D1-B16A-00C0F0283628")]
    public enum ErrorConstants : int
    {
        
        /// <summary>
        /// Invalid procedure call.
        /// </summary>
        ccInvalidProcedureCall = 5,
        
        /// <summary>
        /// Out of memory.
        /// </summary>
        ccOutOfMemory = 7,
        
        /// <summary>
        /// Type mismatch.
        /// </summary>
        ccTypeMismatch = 13,
        
        /// <summary>
        /// Object variable or With block variable not set.
        /// </summary>
        ccObjectVariableNotSet = 91,
        
        /// <summary>
        /// Invalid property value.
        /// </summary>
        ccInvalidPropertyValue = 380,
        
        /// <summary>
        /// Property cannot be set at run time.
        /// </summary>
        ccSetNotSupportedAtRuntime = 382,
        
        /// <summary>
        /// Property is read-only.
        /// </summary>
        ccSetNotSupported = 383,
        
        /// <summary>
        /// Property or method is not available at this time.
        /// </summary>
        ccSetNotPermitted = 387,
        
        /// <summary>
        /// Property is write-only.
        /// </summary>
        ccGetNotSupported = 394,
        
        /// <summary>
        /// Invalid picture.
        /// </summary>
        ccInvalidPicture = 481,
        
        /// <summary>
        /// This object is being destroyed; it cannot be referenced.
        /// </summary>
        ccInvalidObjectUse = 425,
        
        /// <summary>
        /// The Clipboard does not contain data in that format
        /// </summary>
        ccWrongClipboardFormat = 461,
        
        /// <summary>
        /// DataObject is locked.
        /// </summary>
        ccDataObjectLocked = 672,
        
        /// <summary>
        /// Argument not optional or missing.
        /// </summary>
        ccExpectedAnArgument = 673,
        
        /// <summary>
        /// Recursive OLE drag operation attempted.
        /// </summary>
        ccRecursiveOleDrag = 674,
        
        /// <summary>
        /// ''format'' can only be SF_Byte if data is an array.
        /// </summary>
        ccFormatNotByteArray = 675,
        
        /// <summary>
        /// Data hasn't been set for the format specified.
        /// </summary>
        ccDataNotSetForFormat = 676,
        
        /// <summary>
        /// Subscript out of range.
        /// </summary>
        ccIndexOutOfBounds = 35600,
        
        /// <summary>
        /// Element not found.
        /// </summary>
        ccElemNotFound = 35601,
        
        /// <summary>
        /// There is already an element in the collection with this key value.
        /// </summary>
        ccNonUniqueKey = 35602,
        
        /// <summary>
        /// Error codes sit in two bands: small ones that reuse the host's run-time error numbers,
        /// and a control-specific band starting at 35600. The values are fixed by the COM library.
        /// Renumbering any of them breaks matching against the error numbers it raises.
        /// </summary>
        ccInvalidKey = 35603,
        
        /// <summary>
        /// Codes in the 35600 band are not consecutive or ordered. This entry is 35605 and the next
        /// one is 35606, but 35614 is declared before 35607. Look codes up by name, not by position
        /// or range.
        /// </summary>
        ccElemNotPartOfCollection = 35605,
        
        /// <summary>
        /// Collection has been modified since the enumerator was initialized. Enumeration operation can't be executed.
        /// </summary>
        ccCollectionChangedDuringEnum = 35606,
        
        /// <summary>
        /// This assignment would introduce a cycle in the parent-child relationship.
        /// </summary>
        ccWouldIntroduceCycle = 35614,
        
        /// <summary>
        /// The member names stand as given. This one shares its meaning with ccExpectedAnArgument
        /// (673) but has its own number, and the two are never interchangeable.
        /// </summary>
        ccMissingRequiredArg = 35607,
        
        /// <summary>
        /// Object references are not valid in different components.
        /// </summary>
        ccBadObjectReference = 35610,
        
        /// <summary>
        /// Circular reference detected.
        /// </summary>
        ccCircularReference = 35700,
        
        /// <summary>
        /// A left-aligned column must be inserted first.
        /// </summary>
        ccCol1MustBeLeftAligned = 35604,
        
        /// <summary>
        /// Panel and button limits (35616, 35619) sit out of order with the image-list codes. Add
        /// any new member by its exact value, not by appending the next number.
        /// </summary>
        ccReadOnlyIfHasImages = 35611,
        
        /// <summary>
        /// ImageList must be initialized.
        /// </summary>
        ccImageListMustBeInitialized = 35613,
        
        /// <summary>
        /// Images must all be the same size.
        /// </summary>
        ccNotSameSize = 35615,
        
        /// <summary>
        /// ImageList is locked.
        /// </summary>
        ccImageListLocked = 35617,
        
        /// <summary>
        /// Maximum number of panels exceeded.
        /// </summary>
        ccMaxPanelsExceeded = 35616,
        
        /// <summary>
        /// Maximum number of buttons exceeded.
        /// </summary>
        ccMaxButtonsExceeded = 35619,
        
        /// <summary>
        /// Value 680 belongs with the small band, even though it is declared last.
        /// </summary>
        ccInvalidSafeModeProcCall = 680
    }
}
