/*
 * Turns COM connection-point callbacks from a source object into .NET add/remove handler calls for
 * four window events. The constructor only stores the source as an IConnectionPointContainer. The
 * first add looks up the connection point and creates the sink list. Each add advises a new sink
 * helper and keeps its cookie; each remove unadvises the first helper holding an equal delegate.
 * When that helper was the only one left, the connection point is released, so the next add starts
 * over. All four event pairs share one list and one connection point, under the lock on this
 * instance.
 */
namespace PelvoRio
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;
    using System.Threading;

    internal sealed partial class __CWindowHandler_EventProvider : __CWindowHandler_Event, IDisposable
    {

        /// <summary>
        /// Runs lazily from the first add, and again after the last remove has released the
        /// connection point. If FindConnectionPoint throws, neither field below is set, so the next
        /// add tries again.
        /// </summary>
        private void Init()
        {
            IConnectionPoint tmp = null;
            // Interface identifier of the outgoing event interface whose connection point is
            // requested from the source.
            Guid tmpEvent = new System.Guid(new byte[] { 
                            0x59, 0x90, 0x6a, 0xff, 0x65, 0x55, 0x94, 0x47, 0xba, 0x24, 0xd2, 0x57, 0x6a, 0x6e, 0x58, 0xb9 });
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpEvent, out tmp);

            m_ConnectionPoint = (IConnectionPoint) tmp;
            // A fresh list each time, because the last remove sets it to null along with the
            // connection point.
            m_aEventSinkHelpers = new ArrayList();
        }

        public  __CWindowHandler_EventProvider( object sourceObject ) 
        {
            // The cast throws InvalidCastException here, not at the first add, if the source does
            // not implement IConnectionPointContainer.
            m_ConnectionPointContainer = ( IConnectionPointContainer ) sourceObject;
        }

        public void Dispose()
        {
            // Only suppresses finalization. Sinks stay advised and the connection point stays held
            // until each handler is removed through its remove method.
            GC.SuppressFinalize(this);
        }

        // Register event handler as IConnectionPoint sink callback.

        // Arguments: 
        //      WindowActivated Delegates
        public void add_WindowActivated( __CWindowHandler_WindowActivatedEventHandler newDelegate )
        {
            // Locking on this instance serializes every add and remove across all four events,
            // since they share the list and the connection point.
            Monitor.Enter( this );
            try
            {
                if ( null == m_ConnectionPoint ) Init();
            	
                __CWindowHandler_SinkHelper helper = new __CWindowHandler_SinkHelper();
                int cookie = 0;
            	
                // If Advise throws, the helper is never added to the list and the finally block
                // still releases the lock.
                m_ConnectionPoint.Advise(helper, out cookie);
                // The cookie is the only key Unadvise accepts later, so it must be kept with the
                // helper.
                helper.m_dwCookie = cookie;
                helper.m_WindowActivatedDelegate = newDelegate;
				// One helper per added delegate: adding the same delegate twice gives two helpers
				// and two advised sinks, which need two removes.
				m_aEventSinkHelpers.Add( helper );
            }
            finally
            {
                Monitor.Exit( this );
            }
        }
        
        // Unregister the event handler as IConnectionPoint sink. 
        // By removing the last element, we will disconnect the connection between event source and event sink.
        public void remove_WindowActivated( __CWindowHandler_WindowActivatedEventHandler oldDelegate)
        {
            Monitor.Enter( this );
            try
            {
                // Null when no handler was ever added or after the last one was removed, so
                // removing then is a no-op.
                if ( m_aEventSinkHelpers == null ) return;

                // The count before removal is what the check after RemoveAt tests: it is 1 only
                // when this helper was the last one for any of the four events.
                int nItemCount = m_aEventSinkHelpers.Count;
                for ( int i = 0; i < nItemCount; i++ )
                {
				   __CWindowHandler_SinkHelper helper = (__CWindowHandler_SinkHelper)m_aEventSinkHelpers[ i ] ;
            		
    				// The helper's other delegate fields are null, so only helpers made by
    				// add_WindowActivated can match. Delegate Equals compares target and method,
    				// so an equivalent new delegate also matches.
    				if ( null != helper.m_WindowActivatedDelegate && helper.m_WindowActivatedDelegate.Equals(oldDelegate) ) 
    				{
                        m_aEventSinkHelpers.RemoveAt( i );
                        // Unadvise uses the cookie from the matching Advise and runs after the
                        // list removal. If it throws, the helper is already gone from the list.
                        m_ConnectionPoint.Unadvise( helper.m_dwCookie );
                        // Example: Activated handler A and Closing handler B give the list [hA,
                        // hB]. Removing A sees a count of 2 and keeps the connection. Removing B
                        // then sees 1, releases the connection and nulls both fields.
                        if ( nItemCount  <= 1 /* if last one, release connection point */ ) 
                        {
                            Marshal.ReleaseComObject( m_ConnectionPoint );
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        // Stops at the first match, so each call removes at most one helper. A
                        // delegate with no match changes nothing.
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit( this );
            }
        }
        
        // Register event handler as IConnectionPoint sink callback.

        // Arguments: 
        //      WindowClosing Delegates
        public void add_WindowClosing( __CWindowHandler_WindowClosingEventHandler newDelegate )
        {
            Monitor.Enter( this );
            try
            {
                if ( null == m_ConnectionPoint ) Init();
            	
                __CWindowHandler_SinkHelper helper = new __CWindowHandler_SinkHelper();
                int cookie = 0;
            	
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                // Same steps as add_WindowActivated, but only the closing delegate field is set on
                // the helper.
                helper.m_WindowClosingDelegate = newDelegate;
				m_aEventSinkHelpers.Add( helper );
            }
            finally
            {
                Monitor.Exit( this );
            }
        }
        
        // Unregister the event handler as IConnectionPoint sink. 
        // By removing the last element, we will disconnect the connection between event source and event sink.
        public void remove_WindowClosing( __CWindowHandler_WindowClosingEventHandler oldDelegate)
        {
            Monitor.Enter( this );
            try
            {
                if ( m_aEventSinkHelpers == null ) return;

                int nItemCount = m_aEventSinkHelpers.Count;
                for ( int i = 0; i < nItemCount; i++ )
                {
				   __CWindowHandler_SinkHelper helper = (__CWindowHandler_SinkHelper)m_aEventSinkHelpers[ i ] ;
            		
    				// Matches only helpers made by add_WindowClosing. Helpers for the other events
    				// fall through to the next index.
    				if ( null != helper.m_WindowClosingDelegate && helper.m_WindowClosingDelegate.Equals(oldDelegate) ) 
    				{
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( helper.m_dwCookie );
                        if ( nItemCount  <= 1 /* if last one, release connection point */ ) 
                        {
                            Marshal.ReleaseComObject( m_ConnectionPoint );
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit( this );
            }
        }
        
        // Register event handler as IConnectionPoint sink callback.

        // Arguments: 
        //      WindowCreated Delegates
        public void add_WindowCreated( __CWindowHandler_WindowCreatedEventHandler newDelegate )
        {
            Monitor.Enter( this );
            try
            {
                if ( null == m_ConnectionPoint ) Init();
            	
                __CWindowHandler_SinkHelper helper = new __CWindowHandler_SinkHelper();
                int cookie = 0;
            	
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                // Same steps as add_WindowActivated, but only the created delegate field is set on
                // the helper.
                helper.m_WindowCreatedDelegate = newDelegate;
				m_aEventSinkHelpers.Add( helper );
            }
            finally
            {
                Monitor.Exit( this );
            }
        }
        
        // Unregister the event handler as IConnectionPoint sink. 
        // By removing the last element, we will disconnect the connection between event source and event sink.
        public void remove_WindowCreated( __CWindowHandler_WindowCreatedEventHandler oldDelegate)
        {
            Monitor.Enter( this );
            try
            {
                if ( m_aEventSinkHelpers == null ) return;

                int nItemCount = m_aEventSinkHelpers.Count;
                for ( int i = 0; i < nItemCount; i++ )
                {
				   __CWindowHandler_SinkHelper helper = (__CWindowHandler_SinkHelper)m_aEventSinkHelpers[ i ] ;
            		
    				// Matches only helpers made by add_WindowCreated. The shared count check can
    				// still release the connection point once no helper of any kind is left.
    				if ( null != helper.m_WindowCreatedDelegate && helper.m_WindowCreatedDelegate.Equals(oldDelegate) ) 
    				{
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( helper.m_dwCookie );
                        if ( nItemCount  <= 1 /* if last one, release connection point */ ) 
                        {
                            Marshal.ReleaseComObject( m_ConnectionPoint );
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit( this );
            }
        }
        
        // Register event handler as IConnectionPoint sink callback.

        // Arguments: 
        //      WindowMoved Delegates
        public void add_WindowMoved( __CWindowHandler_WindowMovedEventHandler newDelegate )
        {
            Monitor.Enter( this );
            try
            {
                if ( null == m_ConnectionPoint ) Init();
            	
                __CWindowHandler_SinkHelper helper = new __CWindowHandler_SinkHelper();
                int cookie = 0;
            	
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                // Same steps as add_WindowActivated, but only the moved delegate field is set on
                // the helper.
                helper.m_WindowMovedDelegate = newDelegate;
				m_aEventSinkHelpers.Add( helper );
            }
            finally
            {
                Monitor.Exit( this );
            }
        }
        
        // Unregister the event handler as IConnectionPoint sink. 
        // By removing the last element, we will disconnect the connection between event source and event sink.
        public void remove_WindowMoved( __CWindowHandler_WindowMovedEventHandler oldDelegate)
        {
            Monitor.Enter( this );
            try
            {
                if ( m_aEventSinkHelpers == null ) return;

                int nItemCount = m_aEventSinkHelpers.Count;
                for ( int i = 0; i < nItemCount; i++ )
                {
				   __CWindowHandler_SinkHelper helper = (__CWindowHandler_SinkHelper)m_aEventSinkHelpers[ i ] ;
            		
    				// Matches only helpers made by add_WindowMoved. Other helpers are skipped
    				// untouched.
    				if ( null != helper.m_WindowMovedDelegate && helper.m_WindowMovedDelegate.Equals(oldDelegate) ) 
    				{
                        m_aEventSinkHelpers.RemoveAt( i );
                        m_ConnectionPoint.Unadvise( helper.m_dwCookie );
                        if ( nItemCount  <= 1 /* if last one, release connection point */ ) 
                        {
                            Marshal.ReleaseComObject( m_ConnectionPoint );
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit( this );
            }
        }


        /// <summary>
        /// Set once by the constructor and never cleared here, so Init can look up the connection
        /// point again after a release.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds sink helpers for all four events together. It is null exactly when the connection
        /// point below is null.
        /// </summary>
        private ArrayList  m_aEventSinkHelpers;
        /// <summary>
        /// Obtained lazily by Init. After Marshal.ReleaseComObject it is set to null, which makes
        /// the next add call Init again.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
    }
}
