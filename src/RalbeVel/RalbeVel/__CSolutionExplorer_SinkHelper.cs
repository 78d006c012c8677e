#pragma warning disable 1591

namespace RalbeVel
{
    using System.Runtime.InteropServices;

    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    internal sealed class __CSolutionExplorer_SinkHelper : RalbeVel.__CSolutionExplorer 
    {
        
        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_OptionsChangedEventHandler m_OptionsChangedDelegate;

        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_NaviAreaMenuAskedEventHandler m_NaviAreaMenuAskedDelegate;

        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_EmptyAreaMenuAskedEventHandler m_EmptyAreaMenuAskedDelegate;

        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_NodeClickEventHandler m_NodeClickDelegate;

        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_ImplementMemberOverrideEventHandler m_ImplementMemberOverrideDelegate;

        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_ImplementCommonObjOpsEventHandler m_ImplementCommonObjOpsDelegate;

        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_ImplementObjConstrDestrEventHandler m_ImplementObjConstrDestrDelegate;

        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_ImplementInterfaceEventHandler m_ImplementInterfaceDelegate;

        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_InsertCustomExcClassEventHandler m_InsertCustomExcClassDelegate;

        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_InsertCustomAttrClassEventHandler m_InsertCustomAttrClassDelegate;

        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_AddItemToWorkbenchEventHandler m_AddItemToWorkbenchDelegate;

        /// <summary>
        /// Holds the value of the event multicast delegate
        /// </summary>
        public RalbeVel.__CSolutionExplorer_PopupAskedEventHandler m_PopupAskedDelegate;
        
        /// <summary>
        /// Connection cookie for this sink; it stays 0 here and is set and read only by code
        /// outside this class.
        /// </summary>
        public int m_dwCookie;
        
        public void OptionsChanged()
        {
            // A null check stands in for "no handlers attached", so an event raised before anyone
            // subscribes, or after every handler is removed, is silently dropped rather than
            // throwing.
            if (m_OptionsChangedDelegate != null) 
            {
                m_OptionsChangedDelegate();
            }
        }

   

        /// <summary>
        /// The five arguments are passed on unchanged, in the same order; the delegate's signature
        /// must match this member of __CSolutionExplorer exactly or the sink no longer implements
        /// it.
        /// </summary>
        public void NaviAreaMenuAsked(bool a, short b, short c, bool d, short e)
        {
            if (m_NaviAreaMenuAskedDelegate != null) 
            {
                m_NaviAreaMenuAskedDelegate(a, b, c, d, e);
            }
        }

   

        public void EmptyAreaMenuAsked()
        {
            if (m_EmptyAreaMenuAskedDelegate != null) 
            {
                m_EmptyAreaMenuAskedDelegate();
            }
        }

   

        /// <summary>
        /// The CodeElement is passed by ref, so a handler may replace it and the control sees the
        /// new reference once the call returns.
        /// </summary>
        public void NodeClick(ref EnvDTE.CodeElement a)
        {
            if (m_NodeClickDelegate != null) 
            {
                // Passing ref a, not a copy, is what lets a handler's assignment reach the caller;
                // dropping ref would break that two-way contract.
                m_NodeClickDelegate(ref a);
            }
        }

   

        public void ImplementMemberOverride()
        {
            if (m_ImplementMemberOverrideDelegate != null) 
            {
                m_ImplementMemberOverrideDelegate();
            }
        }

   

        public void ImplementCommonObjOps()
        {
            if (m_ImplementCommonObjOpsDelegate != null) 
            {
                m_ImplementCommonObjOpsDelegate();
            }
        }

   

        public void ImplementObjConstrDestr()
        {
            if (m_ImplementObjConstrDestrDelegate != null) 
            {
                m_ImplementObjConstrDestrDelegate();
            }
        }

   

        public void ImplementInterface()
        {
            if (m_ImplementInterfaceDelegate != null) 
            {
                m_ImplementInterfaceDelegate();
            }
        }

   

        public void InsertCustomExcClass()
        {
            if (m_InsertCustomExcClassDelegate != null) 
            {
                m_InsertCustomExcClassDelegate();
            }
        }

   

        public void InsertCustomAttrClass()
        {
            if (m_InsertCustomAttrClassDelegate != null) 
            {
                m_InsertCustomAttrClassDelegate();
            }
        }

   

        /// <summary>
        /// All four parameters are by ref: handlers may rewrite any of them, and the updated values
        /// flow back to the control after the call.
        /// </summary>
        public void AddItemToWorkbench(ref object a, ref object b, ref short c, ref string d)
        {
            if (m_AddItemToWorkbenchDelegate != null) 
            {
                // A handler that throws is not caught here, so the exception goes back to the code
                // that raised the event.
                m_AddItemToWorkbenchDelegate(ref a, ref b, ref c, ref d);
            }
        }

   

        public void PopupAsked()
        {
            if (m_PopupAskedDelegate != null) 
            {
                m_PopupAskedDelegate();
            }
        }

   

        /// <summary>
        /// Internal so only code in this assembly creates sinks. Every delegate starts null,
        /// meaning no handler is attached, and the cookie starts at 0.
        /// </summary>
        internal __CSolutionExplorer_SinkHelper()
        {
            m_dwCookie = 0;
            m_OptionsChangedDelegate = null;
            m_NaviAreaMenuAskedDelegate = null;
            m_EmptyAreaMenuAskedDelegate = null;
            m_NodeClickDelegate = null;
            m_ImplementMemberOverrideDelegate = null;
            m_ImplementCommonObjOpsDelegate = null;
            m_ImplementObjConstrDestrDelegate = null;
            m_ImplementInterfaceDelegate = null;
            m_InsertCustomExcClassDelegate = null;
            m_InsertCustomAttrClassDelegate = null;
            m_AddItemToWorkbenchDelegate = null;
            m_PopupAskedDelegate = null;
        }
   
    }
}
#pragma warning restore 1591
