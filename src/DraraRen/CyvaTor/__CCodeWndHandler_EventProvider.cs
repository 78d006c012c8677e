using System;
using System.Runtime.InteropServices;

namespace CyvaTor
{
	internal sealed partial class __CCodeWndHandler_EventProvider : __CCodeWndHandler_Event, System.IDisposable
	{
		// This is the connection point container, it is set during connect 
		// processing and only used during subscribe event 
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

		// Dynamically allocate a list of handle/EventSinkHelper pairs as the 
		//  event subscriptions come in. Wire off the initial reference to null 
		//  so we can keep track of whether or not we initialized yet. 
		private System.Collections.ArrayList m_aEventSinkHelpers = null;

		// This is the connection point object itself we wish to get to. 
		//  It is allocated during the init method. 
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;


		// Init
		//  This method initializes this object for event processing. The only 
		//  input it needs is the object on the endpoint of the connection point 
		//  unless the source interface is known in which case that interface can 
		//  be passed in from the EventProvider constructor on some cast 
		//  of the object to get at the connection point container. 
		private void Init()
		{

			// set up some temporary variables 
			System.Runtime.InteropServices.ComTypes.IConnectionPoint tempConnectionPoint = null;
			System.Guid tempGuid;

			// grab the connection point for this object that is of type 
			//  __CCodeWndHandler. Generate the Guid here as a byte[] 
			//  then make it into a temporary variable (also of type System.Guid) and use 
			//  that as the vehicle to locate the connection point we want 
			byte[] interfaceBytes = new byte[]{75,30,211,107,91,150,254,74,149,49,200,220,8,38,200,230};
			// The bytes follow the layout Guid(byte[]) reads, with the first three fields
			// little-endian, so their order must stay as is.
			tempGuid = new System.Guid(interfaceBytes);
			// With no connection point for this interface the call throws; both fields then stay
			// null and the next add tries Init again.
			m_ConnectionPointContainer.FindConnectionPoint(ref tempGuid, out tempConnectionPoint);

			// The list is made only after the connection point is found, so a non-null list always
			// means a live connection point, which is why remove tests only the list.
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)tempConnectionPoint;

			// allocate the list here for keeping track of the event subscriptions 
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}



		/// <summary>
		/// Each call advises its own sink with its own cookie, so adding one delegate twice needs
		/// two removes.
		/// </summary>
		public void add_CodeWindowMessageEx(__CCodeWndHandler_CodeWindowMessageExEventHandler NewDelegate)
		{
			// only allow one thread at a time to 
			// add EventSubscriptionHelpers to the collection 
			System.Threading.Monitor.Enter(this);
			// Enter comes before try so finally exits only a lock that is held; the lock is this
			// instance, shared by every add and remove here.
			try
			{
				// do process to initialize connection point if it is not set up yet 
				if (this.m_ConnectionPoint == null)
				{
					// Runs on the first add and again after the last remove has dropped the
					// connection point.
					this.Init();
				}

				// create new EventSinkHelper that will be used to 
				//  set up the connection point for us as below 
				__CCodeWndHandler_SinkHelper NewSink = new __CCodeWndHandler_SinkHelper();
				// Advise overwrites this value; if Advise throws, the sink never enters the list.
				int NewCookie = -1;

				// get the connection point advising us... 
				m_ConnectionPoint.Advise(NewSink, out NewCookie);

				// set the handler that it will callback and set the event cookie 
				NewSink.m_dwCookie = NewCookie;
				// Only one delegate field is set per sink, which is how remove tells sinks of
				// different events apart.
				NewSink.m_CodeWindowMessageExDelegate = NewDelegate;

				// add the sink to the collection of sinks we already know about 
				m_aEventSinkHelpers.Add(NewSink);
			}
			finally
			{
				// release the lock on this object 
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first sink holding OldDelegate; with no match, or before any add, nothing
		/// changes.
		/// </summary>
		public void remove_CodeWindowMessageEx(__CCodeWndHandler_CodeWindowMessageExEventHandler OldDelegate)
		{
			// keep other threads out while we're rifling through the list 
			// of delegates to find the one that is to be removed 
			System.Threading.Monitor.Enter(this);
			try
			{
				// go through the list of sinkhelpers to find the event 
				// handler as given and pull that object off the 
				// list, Unadvise that connection, and adjust 
				// the aEventSinkHelper object accordingly 
				if (m_aEventSinkHelpers != null)
				{
					int Count = m_aEventSinkHelpers.Count;
					// look for the event handler in the list of handlers. When found, 
					//  remove it from the collection then unadvise the object on the other end 
					//  of the connection to break the connection. Also, clean up 
					//  the array list if we just removed the last entry. 
					for (int i = 0; i < Count; i++)
					{
						// Go through the list of sink helpers to see if the event handler 
						// they have is the one we are trying to remove. When found, 
						// unadvise the connection on the object that we are trying 
						// to sink events from. Also clean up the EventSinkHelper's 
						// collection and set it to null when it contains no more items 
						__CCodeWndHandler_SinkHelper TempItem = (__CCodeWndHandler_SinkHelper)m_aEventSinkHelpers[i];
						// A null OldDelegate throws here once any CodeWindowMessageEx sink is in
						// the list.
						if ((TempItem.m_CodeWindowMessageExDelegate != null) && OldDelegate.Equals(TempItem.m_CodeWindowMessageExDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							// The sink leaves the list before Unadvise, so it stays out even if
							// Unadvise throws.
							m_ConnectionPoint.Unadvise(TempItem.m_dwCookie);

							// if we just removed the last one, clean up the collection object 
							if (Count == 1)
							{
								// Count was read before RemoveAt, so 1 means the list is now
								// empty; with 2 sinks one remains and the connection stays.
								// Clearing both fields together makes the next add run Init again.
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			} // get out of the context of the synchronous processing here  
			catch (Exception exception1)
			{
				System.Exception e = exception1;
				throw e;
			}
			finally
			{
				// release the lock on this object 
				System.Threading.Monitor.Exit(this);
			}
		}


		
		/// <summary>
		/// Same steps as add_CodeWindowMessageEx; only m_CodeWindowMessageDelegate is filled.
		/// </summary>
		public void add_CodeWindowMessage(__CCodeWndHandler_CodeWindowMessageEventHandler NewDelegate)
		{
			// only allow one thread at a time to 
			// add EventSubscriptionHelpers to the collection 
			System.Threading.Monitor.Enter(this);
			try
			{
				// do process to initialize connection point if it is not set up yet 
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}

				// create new EventSinkHelper that will be used to 
				//  set up the connection point for us as below 
				__CCodeWndHandler_SinkHelper NewSink = new __CCodeWndHandler_SinkHelper();
				int NewCookie = -1;

				// get the connection point advising us... 
				m_ConnectionPoint.Advise(NewSink, out NewCookie);

				// set the handler that it will callback and set the event cookie 
				NewSink.m_dwCookie = NewCookie;
				NewSink.m_CodeWindowMessageDelegate = NewDelegate;

				// add the sink to the collection of sinks we already know about 
				m_aEventSinkHelpers.Add(NewSink);
			}
			finally
			{
				// release the lock on this object 
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_CodeWindowMessage(__CCodeWndHandler_CodeWindowMessageEventHandler OldDelegate)
		{
			// keep other threads out while we're rifling through the list 
			// of delegates to find the one that is to be removed 
			System.Threading.Monitor.Enter(this);
			try
			{
				// go through the list of sinkhelpers to find the event 
				// handler as given and pull that object off the 
				// list, Unadvise that connection, and adjust 
				// the aEventSinkHelper object accordingly 
				if (m_aEventSinkHelpers != null)
				{
					int Count = m_aEventSinkHelpers.Count;
					// look for the event handler in the list of handlers. When found, 
					//  remove it from the collection then unadvise the object on the other end 
					//  of the connection to break the connection. Also, clean up 
					//  the array list if we just removed the last entry. 
					for (int i = 0; i < Count; i++)
					{
						// Go through the list of sink helpers to see if the event handler 
						// they have is the one we are trying to remove. When found, 
						// unadvise the connection on the object that we are trying 
						// to sink events from. Also clean up the EventSinkHelper's 
						// collection and set it to null when it contains no more items 
						__CCodeWndHandler_SinkHelper TempItem = (__CCodeWndHandler_SinkHelper)m_aEventSinkHelpers[i];
						// The null test skips sinks added for CodeWindowMessageEx.
						if ((TempItem.m_CodeWindowMessageDelegate != null) && OldDelegate.Equals(TempItem.m_CodeWindowMessageDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(TempItem.m_dwCookie);

							// if we just removed the last one, clean up the collection object 
							if (Count == 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			} // get out of the context of the synchronous processing here  
			catch (Exception exception1)
			{
				System.Exception e = exception1;
				throw e;
			}
			finally
			{
				// release the lock on this object 
				System.Threading.Monitor.Exit(this);
			}
		}




		// constructor
		public __CCodeWndHandler_EventProvider(Object ConnectionPointContainerObject)
		{
			// remember the pointer to the connection point container 
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)ConnectionPointContainerObject;
		}


		public void Dispose()
		{
			Finalize();
			// This stops the runtime from running the finalizer again after the direct Finalize
			// call.
			System.GC.SuppressFinalize(this);
		}

	};
}
