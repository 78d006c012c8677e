using System;
using System.Runtime.InteropServices;

namespace CyvaTor
{
	internal sealed partial class __CCodeEngine_EventProvider : __CCodeEngine_Event, System.IDisposable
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
			//  __CCodeEngine. Generate the Guid here as a byte[] 
			//  then make it into a temporary variable (also of type System.Guid) and use 
			//  that as the vehicle to locate the connection point we want 
			byte[] interfaceBytes = new byte[]{252,173,242,49,175,148,205,65,145,251,67,5,42,108,146,169};
			// Guid(byte[]) takes exactly sixteen bytes and reads the first three fields
			// little-endian; any reordering names another interface.
			tempGuid = new System.Guid(interfaceBytes);
			// Throws when the container has no such connection point; m_ConnectionPoint and the
			// list then stay null, so a later add retries.
			m_ConnectionPointContainer.FindConnectionPoint(ref tempGuid, out tempConnectionPoint);

			// The list exists only once this is set, and remove clears both at once, so under the
			// lock either both are null or both are set.
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)tempConnectionPoint;


			// allocate the list here for keeping track of the event subscriptions 
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}





		/// <summary>
		/// Every subscription gets a separate sink and cookie on one shared connection point,
		/// whichever of the four events it is for.
		/// </summary>
		public void add_ElementAdded(__CCodeEngine_ElementAddedEventHandler NewDelegate)
		{
			// only allow one thread at a time to 
			// add EventSubscriptionHelpers to the collection 
			System.Threading.Monitor.Enter(this);
			// Locking on this instance serializes all adds and removes of this provider, including
			// Init.
			try
			{
				// do process to initialize connection point if it is not set up yet 
				if (this.m_ConnectionPoint == null)
				{
					// Also runs again after the last remove has released the connection point.
					this.Init();
				}

				// create new EventSinkHelper that will be used to 
				//  set up the connection point for us as below 
				__CCodeEngine_SinkHelper NewSink = new __CCodeEngine_SinkHelper();
				// Replaced by Advise; if Advise throws, nothing is added and finally still
				// releases the lock.
				int NewCookie = -1;

				// get the connection point advising us... 
				m_ConnectionPoint.Advise(NewSink, out NewCookie);

				// set the handler that it will callback and set the event cookie 
				NewSink.m_dwCookie = NewCookie;
				// The delegate is set after Advise returns; only this one field is filled on this
				// sink.
				NewSink.m_ElementAddedDelegate = NewDelegate;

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
		/// Drops only the first matching sink, so a delegate added twice needs two removes; an
		/// unknown delegate or an empty provider is ignored.
		/// </summary>
		public void remove_ElementAdded(__CCodeEngine_ElementAddedEventHandler OldDelegate)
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
					// Read once before the loop; the loop breaks right after RemoveAt, so the
					// shrinking list is never indexed past its end.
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
						__CCodeEngine_SinkHelper TempItem = (__CCodeEngine_SinkHelper)m_aEventSinkHelpers[i];
						// Sinks for ElementChanged, ElementRemoved and DocumentRefreshed have this
						// field null and are skipped. A null OldDelegate throws once an
						// ElementAdded sink is present.
						if ((TempItem.m_ElementAddedDelegate != null) && OldDelegate.Equals(TempItem.m_ElementAddedDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							// Removed from the list first, so if Unadvise throws the sink is
							// already gone and the connection point is kept.
							m_ConnectionPoint.Unadvise(TempItem.m_dwCookie);

							// if we just removed the last one, clean up the collection object 
							if (Count == 1)
							{
								// Count of 1 means this was the last sink; with 3 sinks, 2 remain
								// and the connection point is kept.
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								// Nulling both fields together brings the next add back through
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
				// Unadvise and release errors reach the caller after finally has unlocked.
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
		/// Same as add_ElementAdded but fills m_ElementChangedDelegate.
		/// </summary>
		public void add_ElementChanged(__CCodeEngine_ElementChangedEventHandler NewDelegate)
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
				__CCodeEngine_SinkHelper NewSink = new __CCodeEngine_SinkHelper();
				int NewCookie = -1;

				// get the connection point advising us... 
				m_ConnectionPoint.Advise(NewSink, out NewCookie);

				// set the handler that it will callback and set the event cookie 
				NewSink.m_dwCookie = NewCookie;
				NewSink.m_ElementChangedDelegate = NewDelegate;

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
		/// Same search as remove_ElementAdded, keyed on m_ElementChangedDelegate.
		/// </summary>
		public void remove_ElementChanged(__CCodeEngine_ElementChangedEventHandler OldDelegate)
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
						__CCodeEngine_SinkHelper TempItem = (__CCodeEngine_SinkHelper)m_aEventSinkHelpers[i];
						// Only sinks added through add_ElementChanged have this field set.
						if ((TempItem.m_ElementChangedDelegate != null) && OldDelegate.Equals(TempItem.m_ElementChangedDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(TempItem.m_dwCookie);

							// if we just removed the last one, clean up the collection object 
							if (Count == 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								// The last sink of any of the four events releases the shared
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

		
		/// <summary>
		/// Fills m_ElementRemovedDelegate; otherwise identical to add_ElementAdded.
		/// </summary>
		public void add_ElementRemoved(__CCodeEngine_ElementRemovedEventHandler NewDelegate)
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
				__CCodeEngine_SinkHelper NewSink = new __CCodeEngine_SinkHelper();
				int NewCookie = -1;

				// get the connection point advising us... 
				m_ConnectionPoint.Advise(NewSink, out NewCookie);

				// set the handler that it will callback and set the event cookie 
				NewSink.m_dwCookie = NewCookie;
				NewSink.m_ElementRemovedDelegate = NewDelegate;

				// add the sink to the collection of sinks we already know about 
				m_aEventSinkHelpers.Add(NewSink);
			}
			finally
			{
				// release the lock on this object 
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_ElementRemoved(__CCodeEngine_ElementRemovedEventHandler OldDelegate)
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
						__CCodeEngine_SinkHelper TempItem = (__CCodeEngine_SinkHelper)m_aEventSinkHelpers[i];
						// A sink is matched by delegate equality, not identity, so an equal
						// delegate removes it.
						if ((TempItem.m_ElementRemovedDelegate != null) && OldDelegate.Equals(TempItem.m_ElementRemovedDelegate))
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
		/// Fills m_DocumentRefreshedDelegate; the sink shares the connection point with the other
		/// three events.
		/// </summary>
		public void add_DocumentRefreshed(__CCodeEngine_DocumentRefreshedEventHandler NewDelegate)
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
				__CCodeEngine_SinkHelper NewSink = new __CCodeEngine_SinkHelper();
				int NewCookie = -1;

				// get the connection point advising us... 
				m_ConnectionPoint.Advise(NewSink, out NewCookie);

				// set the handler that it will callback and set the event cookie 
				NewSink.m_dwCookie = NewCookie;
				NewSink.m_DocumentRefreshedDelegate = NewDelegate;

				// add the sink to the collection of sinks we already know about 
				m_aEventSinkHelpers.Add(NewSink);
			}
			finally
			{
				// release the lock on this object 
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_DocumentRefreshed(__CCodeEngine_DocumentRefreshedEventHandler OldDelegate)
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
						__CCodeEngine_SinkHelper TempItem = (__CCodeEngine_SinkHelper)m_aEventSinkHelpers[i];
						// Skips sinks of the other three events by their null field.
						if ((TempItem.m_DocumentRefreshedDelegate != null) && OldDelegate.Equals(TempItem.m_DocumentRefreshedDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(TempItem.m_dwCookie);

							// if we just removed the last one, clean up the collection object 
							if (Count == 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								// Also clearing the list keeps remove from touching the released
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
		public __CCodeEngine_EventProvider(Object ConnectionPointContainerObject)
		{
			// remember the pointer to the connection point container 
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)ConnectionPointContainerObject;
		}


		public void Dispose()
		{
			// Finalize is called directly; SuppressFinalize then keeps the runtime from calling it
			// a second time.
			Finalize();
			System.GC.SuppressFinalize(this);
		}

	};
}
