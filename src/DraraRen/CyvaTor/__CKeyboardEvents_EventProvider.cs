using System;
using System.Runtime.InteropServices;

namespace CyvaTor
{
	internal sealed partial class __CKeyboardEvents_EventProvider : __CKeyboardEvents_Event, System.IDisposable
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
			//  __CKeyboardEvents. Generate the Guid here as a byte[] 
			//  then make it into a temporary variable (also of type System.Guid) and use 
			//  that as the vehicle to locate the connection point we want 
			byte[] interfaceBytes = new byte[]{59,141,82,224,111,198,251,75,141,137,52,220,232,44,55,144};
			// The byte-array Guid constructor needs exactly sixteen bytes, taking the first four,
			// two and two as little-endian fields.
			tempGuid = new System.Guid(interfaceBytes);
			// A container without this connection point makes the call throw before the list is
			// made, so both fields remain null.
			m_ConnectionPointContainer.FindConnectionPoint(ref tempGuid, out tempConnectionPoint);

			// From here on m_ConnectionPoint is non-null while the list is non-null; remove checks
			// the list alone for that reason.
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)tempConnectionPoint;

			// allocate the list here for keeping track of the event subscriptions 
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}


		/// <summary>
		/// Each add costs one Advise and one cookie; four keyboard events share one connection
		/// point and one list.
		/// </summary>
		public void add_KeyDown(__CKeyboardEvents_KeyDownEventHandler NewDelegate)
		{
			// only allow one thread at a time to 
			// add EventSubscriptionHelpers to the collection 
			System.Threading.Monitor.Enter(this);
			// All adds and removes lock this same instance, so two adds never both run Init for
			// the same empty provider.
			try
			{
				// do process to initialize connection point if it is not set up yet 
				if (this.m_ConnectionPoint == null)
				{
					// Reached on the first add and after the last remove has released the
					// connection point.
					this.Init();
				}

				// create new EventSinkHelper that will be used to 
				//  set up the connection point for us as below 
				__CKeyboardEvents_SinkHelper NewSink = new __CKeyboardEvents_SinkHelper();
				// Overwritten by Advise; an Advise failure leaves the list unchanged and the lock
				// released.
				int NewCookie = -1;

				// get the connection point advising us... 
				m_ConnectionPoint.Advise(NewSink, out NewCookie);

				// set the handler that it will callback and set the event cookie 
				NewSink.m_dwCookie = NewCookie;
				// Only the KeyDown field is set, which lets remove_KeyDown ignore KeyUp, KeyDownEx
				// and KeyUpEx sinks.
				NewSink.m_KeyDownDelegate = NewDelegate;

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
		/// Only the first sink holding an equal delegate is removed; duplicates need one call each,
		/// and no match changes nothing.
		/// </summary>
		public void remove_KeyDown(__CKeyboardEvents_KeyDownEventHandler OldDelegate)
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
					// Read once: after RemoveAt the loop breaks at once, so the shortened list is
					// never indexed past its end.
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
						__CKeyboardEvents_SinkHelper TempItem = (__CKeyboardEvents_SinkHelper)m_aEventSinkHelpers[i];
						// A null OldDelegate throws here only when some KeyDown sink is present.
						if ((TempItem.m_KeyDownDelegate != null) && OldDelegate.Equals(TempItem.m_KeyDownDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							// RemoveAt runs first, so an Unadvise failure still leaves the sink
							// out of the list.
							m_ConnectionPoint.Unadvise(TempItem.m_dwCookie);

							// if we just removed the last one, clean up the collection object 
							if (Count == 1)
							{
								// With Count 1 the list is now empty; with, say, 2 sinks one stays
								// advised and nothing is released.
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								// Both fields are cleared together so the next add goes through
								// Init.
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			} // get out of the context of the synchronous processing here  
			catch (Exception exception1)
			{
				// The exception reaches the caller after finally has released the lock.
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
		/// Same as add_KeyDown but fills m_KeyUpDelegate.
		/// </summary>
		public void add_KeyUp(__CKeyboardEvents_KeyUpEventHandler NewDelegate)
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
				__CKeyboardEvents_SinkHelper NewSink = new __CKeyboardEvents_SinkHelper();
				int NewCookie = -1;

				// get the connection point advising us... 
				m_ConnectionPoint.Advise(NewSink, out NewCookie);

				// set the handler that it will callback and set the event cookie 
				NewSink.m_dwCookie = NewCookie;
				NewSink.m_KeyUpDelegate = NewDelegate;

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
		/// Same as remove_KeyDown, matching on m_KeyUpDelegate.
		/// </summary>
		public void remove_KeyUp(__CKeyboardEvents_KeyUpEventHandler OldDelegate)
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
						__CKeyboardEvents_SinkHelper TempItem = (__CKeyboardEvents_SinkHelper)m_aEventSinkHelpers[i];
						if ((TempItem.m_KeyUpDelegate != null) && OldDelegate.Equals(TempItem.m_KeyUpDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(TempItem.m_dwCookie);

							// if we just removed the last one, clean up the collection object 
							if (Count == 1)
							{
								// Released only when the last sink of any of the four events
								// leaves.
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
		/// Fills m_KeyDownExDelegate; KeyDown and KeyDownEx subscriptions never share a sink.
		/// </summary>
		public void add_KeyDownEx(__CKeyboardEvents_KeyDownExEventHandler NewDelegate)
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
				__CKeyboardEvents_SinkHelper NewSink = new __CKeyboardEvents_SinkHelper();
				int NewCookie = -1;

				// get the connection point advising us... 
				m_ConnectionPoint.Advise(NewSink, out NewCookie);

				// set the handler that it will callback and set the event cookie 
				NewSink.m_dwCookie = NewCookie;
				NewSink.m_KeyDownExDelegate = NewDelegate;

				// add the sink to the collection of sinks we already know about 
				m_aEventSinkHelpers.Add(NewSink);
			}
			finally
			{
				// release the lock on this object 
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_KeyDownEx(__CKeyboardEvents_KeyDownExEventHandler OldDelegate)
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
						__CKeyboardEvents_SinkHelper TempItem = (__CKeyboardEvents_SinkHelper)m_aEventSinkHelpers[i];
						// Only sinks made by add_KeyDownEx carry this field.
						if ((TempItem.m_KeyDownExDelegate != null) && OldDelegate.Equals(TempItem.m_KeyDownExDelegate))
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

		
		/// <summary>
		/// Fills m_KeyUpExDelegate; otherwise identical to add_KeyDown.
		/// </summary>
		public void add_KeyUpEx(__CKeyboardEvents_KeyUpExEventHandler NewDelegate)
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
				__CKeyboardEvents_SinkHelper NewSink = new __CKeyboardEvents_SinkHelper();
				int NewCookie = -1;

				// get the connection point advising us... 
				m_ConnectionPoint.Advise(NewSink, out NewCookie);

				// set the handler that it will callback and set the event cookie 
				NewSink.m_dwCookie = NewCookie;
				NewSink.m_KeyUpExDelegate = NewDelegate;

				// add the sink to the collection of sinks we already know about 
				m_aEventSinkHelpers.Add(NewSink);
			}
			finally
			{
				// release the lock on this object 
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_KeyUpEx(__CKeyboardEvents_KeyUpExEventHandler OldDelegate)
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
						__CKeyboardEvents_SinkHelper TempItem = (__CKeyboardEvents_SinkHelper)m_aEventSinkHelpers[i];
						// Delegates match by Equals, so an equal delegate built elsewhere removes
						// this sink.
						if ((TempItem.m_KeyUpExDelegate != null) && OldDelegate.Equals(TempItem.m_KeyUpExDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(TempItem.m_dwCookie);

							// if we just removed the last one, clean up the collection object 
							if (Count == 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								// Nulling the list keeps later removes from reaching the released
								// connection point.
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
		public __CKeyboardEvents_EventProvider(Object ConnectionPointContainerObject)
		{
			// remember the pointer to the connection point container 
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)ConnectionPointContainerObject;
		}

		public void Dispose()
		{
			// Called directly; SuppressFinalize below stops the runtime from running the finalizer
			// again.
			Finalize();
			System.GC.SuppressFinalize(this);
		}

	};
}
