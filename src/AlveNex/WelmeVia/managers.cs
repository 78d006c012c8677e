using System;
using System.Runtime.InteropServices;


namespace WelmeVia
{
#pragma warning disable
	/// <summary>
	/// Définition d'un provider d'événement pour un événement avec multiple handlers
	/// </summary>
	[ComVisible(false)]
	internal sealed partial class __CCodeLibraryManager_EventProvider : __CCodeLibraryManager_Event, IDisposable
	{
		/// <summary>
		/// The cast queries the RCW for IConnectionPointContainer and throws InvalidCastException
		/// if the object lacks it. The weak reference does not keep the COM object alive.
		/// </summary>
		public __CCodeLibraryManager_EventProvider(object RCWConnectionPointContainer)
		{
			// Récupère la connection point container de l'objet RCW
			m_wkConnectionPointContainer = new System.WeakReference((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) RCWConnectionPointContainer,
																	false);
		}

		/// <summary>
		/// Initialisation de l'objet
		/// </summary>
		private void Init()
		{
			// This is the interface ID asked of the container; FindConnectionPoint returns the
			// connection point for this ID only.
			System.Guid g= new Guid(0x97957E5B, 0x5501, 0x42EB, 0x8A, 0x5D, 0x16, 0x4F, 0x81, 0xF2, 0xD7, 0x99);
			// Target is null once the container has been collected. The call below is then made on
			// null and throws NullReferenceException, so Init needs the RCW to still be alive.
			System.Runtime.InteropServices.ComTypes.IConnectionPoint cpCCodeLibraryManagerLateBoundTypeTemp = null ;

            // Récupère la référence à la connection point relative à l'interface spécifiée
			((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref g,
				out cpCCodeLibraryManagerLateBoundTypeTemp);
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)(cpCCodeLibraryManagerLateBoundTypeTemp);
			// Initialise le tableau devant contenir chaque sink helper
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		/// <summary>
		/// Ajoute un souscripteur pour l'événement InsertIterativeCodeAsked
		/// </summary>
		/// <param name="value">Référence à la fonction à associer à l'événement</param>
		public void add_InsertIterativeCodeAsked(__CCodeLibraryManager_InsertIterativeCodeAskedEventHandler value)
		{
			// Each add makes its own sink and cookie, so adding the same handler twice advises
			// twice.
			__CCodeLibraryManager_SinkHelper EventSinkHelperTemp;
			int				iCookieTemp;

			// Lock the instance of this class
			lock(this)
			{
				// The connection point is looked up on the first add, and again after the last
				// remove has released it. If Advise throws, the sink is never added to the list.
				if(m_ConnectionPoint == null)
					Init();

				// Create a new sink
				EventSinkHelperTemp = new __CCodeLibraryManager_SinkHelper();

				// Subscribe to the event
				m_ConnectionPoint.Advise(EventSinkHelperTemp, out iCookieTemp);
				// The cookie from Advise is the only key Unadvise accepts, so it is stored on the
				// sink it belongs to.
				EventSinkHelperTemp.m_dwCookie = iCookieTemp;

				// Add the new event handler
				EventSinkHelperTemp.m_InsertIterativeCodeAskedDelegate = value;

				// Add the new SinkHelper to the event sink helper list
				m_aEventSinkHelpers.Add(EventSinkHelperTemp);
			}
		}

		/// <summary>
		/// Retire un souscripteur pour l'événement InsertIterativeCodeAsked
		/// </summary>
		/// <param name="value">Référence à la fonction à retirer</param>
		public void remove_InsertIterativeCodeAsked(__CCodeLibraryManager_InsertIterativeCodeAskedEventHandler value)
		{
			int							iCount,i;
			__CCodeLibraryManager_SinkHelper	SinkHelperTemp;

			// Lock the instance of this class
			lock(this)
			{
				// This is null before the first add and after the last subscriber leaves. Removing
				// then, or removing a handler that was never added, does nothing.
				if(m_aEventSinkHelpers != null)
				{
					// Find the matching sink
					iCount = m_aEventSinkHelpers.Count;
					// iCount is read before RemoveAt, so iCount > 1 below means another sink is
					// still advised after this one goes. The list holds sinks for both events, so
					// the connection point stays open while any subscriber of either event
					// remains. For example, with two sinks, removing one finds iCount at 2 and
					// breaks. With one sink, iCount is 1 and the connection point is released.
					for(i = 0 ; i < iCount ; i++)
					{
						SinkHelperTemp = (__CCodeLibraryManager_SinkHelper)(m_aEventSinkHelpers[i]);
						// Delegate equality compares target and method, so an equal delegate built
						// separately still matches. Each sink carries only one event's delegate,
						// so sinks of the other event are skipped here. Only the first match is
						// removed, so a handler added twice needs two removals.
						if(SinkHelperTemp.m_InsertIterativeCodeAskedDelegate != null && SinkHelperTemp. m_InsertIterativeCodeAskedDelegate.Equals(value) == true)
						{
							// Remove the SinkHelper from the EventSinkHelpers
							m_aEventSinkHelpers.RemoveAt(i);

							// Unsubscribe the sink
							m_ConnectionPoint.Unadvise(SinkHelperTemp.m_dwCookie);

							// Spécifie que ce n'est pas le dernier souscripteur
							if(iCount > 1)
								break;

							// Release the connection point if it's not used anymore
							System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
							// With this field null, the next add runs Init again, which looks up a
							// fresh connection point and creates a new list.
							m_ConnectionPoint = null;
							// Empty the sink helper table
							m_aEventSinkHelpers = null;

							// The loop must stop after RemoveAt, since the indices past i have
							// shifted and iCount is now stale.
							break;
						}
					}
				}
			}
		}

		/// <summary>
		/// Ajoute un souscripteur pour l'événement MenuPopupAsked
		/// </summary>
		/// <param name="value">Référence à la fonction à associer à l'événement</param>
		public void add_MenuPopupAsked(__CCodeLibraryManager_MenuPopupAskedEventHandler value)
		{
			__CCodeLibraryManager_SinkHelper EventSinkHelperTemp;
			int				iCookieTemp;

			// Lock the instance of this class
			lock(this)
			{
				// The lazy lookup and the re-lookup after the last removal work as in the
				// InsertIterativeCodeAsked add.
				if(m_ConnectionPoint == null)
					Init();

				// Create a new sink
				EventSinkHelperTemp = new __CCodeLibraryManager_SinkHelper();

				// Subscribe to the event
				m_ConnectionPoint.Advise(EventSinkHelperTemp, out iCookieTemp);
				EventSinkHelperTemp.m_dwCookie = iCookieTemp;

				// Add the new event handler
				EventSinkHelperTemp.m_MenuPopupAskedDelegate = value;

				// Add the new SinkHelper to the event sink helper list
				m_aEventSinkHelpers.Add(EventSinkHelperTemp);
			}
		}

		/// <summary>
		/// Retire un souscripteur pour l'événement MenuPopupAsked
		/// </summary>
		/// <param name="value">Référence à la fonction à retirer</param>
		public void remove_MenuPopupAsked(__CCodeLibraryManager_MenuPopupAskedEventHandler value)
		{
			int							iCount,i;
			__CCodeLibraryManager_SinkHelper	SinkHelperTemp;

			// Lock the instance of this class
			lock(this)
			{
				if(m_aEventSinkHelpers != null)
				{
					// Find the matching sink
					iCount = m_aEventSinkHelpers.Count;
					for(i = 0 ; i < iCount ; i++)
					{
						SinkHelperTemp = (__CCodeLibraryManager_SinkHelper)(m_aEventSinkHelpers[i]);
						// Only sinks holding a MenuPopupAsked delegate can match here.
						if(SinkHelperTemp.m_MenuPopupAskedDelegate != null && SinkHelperTemp. m_MenuPopupAskedDelegate.Equals(value) == true)
						{
							// Remove the SinkHelper from the EventSinkHelpers
							m_aEventSinkHelpers.RemoveAt(i);

							// Unsubscribe the sink
							m_ConnectionPoint.Unadvise(SinkHelperTemp.m_dwCookie);

							// Spécifie que ce n'est pas le dernier souscripteur
							if(iCount > 1)
								break;

							// Release the connection point if it's not used anymore
							System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							// Empty the sink helper table
							m_aEventSinkHelpers = null;

							break;
						}
					}
				}
			}
		}

		/// <summary>
		/// Libère les ressources utilisées par cet objet
		/// </summary>
		public void Dispose()
		{
			// Finalize is defined in the other part of this class. SuppressFinalize keeps the GC
			// from running it a second time.
			Finalize();
			System.GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Référence sur la connection point container de l'objet RCW. Weak Reference car
		/// il ne faut pas empêcher le GC de libérer la ressource si aucun singans n'y référence
		/// </summary>
		private System.WeakReference		m_wkConnectionPointContainer;

		/// <summary>
		/// Certaines des ressources doivent être libérées explicitement quand elles ne sont
		/// plus utilisées. La liste des souscripteurs est nécessaire pour ôter chaque souscripteur
		/// un à un. Quand il ne reste plus de souscripteur, la liste est relachée.
		/// </summary>
		private System.Collections.ArrayList 		m_aEventSinkHelpers;

		/// <summary>
		/// Optimise l'accès à l'Interface qui supporte l'événement
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
	}

	/// <summary>
	/// Définition d'un provider d'événement pour un événement avec multiple handlers
	/// </summary>
	[ComVisible(false)]
	internal sealed partial class __DocCodeLibrary_EventProvider : __DocCodeLibrary_Event, IDisposable
	{
		/// <summary>
		/// This provider follows the same scheme as the one above, with another interface ID and
		/// sink helper type, so the notes there apply here.
		/// </summary>
		public __DocCodeLibrary_EventProvider(object RCWConnectionPointContainer)
		{
			// Récupère la connection point container de l'objet RCW
			m_wkConnectionPointContainer = new System.WeakReference((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) RCWConnectionPointContainer,
																	false);
		}

		/// <summary>
		/// Initialisation de l'objet
		/// </summary>
		private void Init()
		{
			// This ID differs from the one above, so the two providers advise different outgoing
			// interfaces.
			System.Guid g= new Guid(0x50AE5FEF, 0x79F5, 0x49E3, 0x88, 0x01, 0x17, 0x5F, 0x24, 0xD7, 0xFC, 0x56);
			System.Runtime.InteropServices.ComTypes.IConnectionPoint cpDocCodeLibraryLateBoundTypeTemp = null ;

            // Récupère la référence à la connection point relative à l'interface spécifiée
			((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref g,
				out cpDocCodeLibraryLateBoundTypeTemp);
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)(cpDocCodeLibraryLateBoundTypeTemp);
			// Initialise le tableau devant contenir chaque sink helper
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		/// <summary>
		/// Ajoute un souscripteur pour l'événement InsertIterativeCodeAsked
		/// </summary>
		/// <param name="value">Référence à la fonction à associer à l'événement</param>
		public void add_InsertIterativeCodeAsked(__DocCodeLibrary_InsertIterativeCodeAskedEventHandler value)
		{
			__DocCodeLibrary_SinkHelper EventSinkHelperTemp;
			int				iCookieTemp;

			// Lock the instance of this class
			lock(this)
			{
				if(m_ConnectionPoint == null)
					Init();

				// Create a new sink
				EventSinkHelperTemp = new __DocCodeLibrary_SinkHelper();

				// Subscribe to the event
				m_ConnectionPoint.Advise(EventSinkHelperTemp, out iCookieTemp);
				EventSinkHelperTemp.m_dwCookie = iCookieTemp;

				// Add the new event handler
				EventSinkHelperTemp.m_InsertIterativeCodeAskedDelegate = value;

				// Add the new SinkHelper to the event sink helper list
				m_aEventSinkHelpers.Add(EventSinkHelperTemp);
			}
		}

		/// <summary>
		/// Retire un souscripteur pour l'événement InsertIterativeCodeAsked
		/// </summary>
		/// <param name="value">Référence à la fonction à retirer</param>
		public void remove_InsertIterativeCodeAsked(__DocCodeLibrary_InsertIterativeCodeAskedEventHandler value)
		{
			int							iCount,i;
			__DocCodeLibrary_SinkHelper	SinkHelperTemp;

			// Lock the instance of this class
			lock(this)
			{
				if(m_aEventSinkHelpers != null)
				{
					// Find the matching sink
					iCount = m_aEventSinkHelpers.Count;
					for(i = 0 ; i < iCount ; i++)
					{
						SinkHelperTemp = (__DocCodeLibrary_SinkHelper)(m_aEventSinkHelpers[i]);
						if(SinkHelperTemp.m_InsertIterativeCodeAskedDelegate != null && SinkHelperTemp. m_InsertIterativeCodeAskedDelegate.Equals(value) == true)
						{
							// Remove the SinkHelper from the EventSinkHelpers
							m_aEventSinkHelpers.RemoveAt(i);

							// Unsubscribe the sink
							m_ConnectionPoint.Unadvise(SinkHelperTemp.m_dwCookie);

							// Spécifie que ce n'est pas le dernier souscripteur
							if(iCount > 1)
								break;

							// Release the connection point if it's not used anymore
							System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							// Empty the sink helper table
							m_aEventSinkHelpers = null;

							break;
						}
					}
				}
			}
		}

		/// <summary>
		/// Ajoute un souscripteur pour l'événement MenuPopupAsked
		/// </summary>
		/// <param name="value">Référence à la fonction à associer à l'événement</param>
		public void add_MenuPopupAsked(__DocCodeLibrary_MenuPopupAskedEventHandler value)
		{
			__DocCodeLibrary_SinkHelper EventSinkHelperTemp;
			int				iCookieTemp;

			// Lock the instance of this class
			lock(this)
			{
				if(m_ConnectionPoint == null)
					Init();

				// Create a new sink
				EventSinkHelperTemp = new __DocCodeLibrary_SinkHelper();

				// Subscribe to the event
				m_ConnectionPoint.Advise(EventSinkHelperTemp, out iCookieTemp);
				EventSinkHelperTemp.m_dwCookie = iCookieTemp;

				// Add the new event handler
				EventSinkHelperTemp.m_MenuPopupAskedDelegate = value;

				// Add the new SinkHelper to the event sink helper list
				m_aEventSinkHelpers.Add(EventSinkHelperTemp);
			}
		}

		/// <summary>
		/// Retire un souscripteur pour l'événement MenuPopupAsked
		/// </summary>
		/// <param name="value">Référence à la fonction à retirer</param>
		public void remove_MenuPopupAsked(__DocCodeLibrary_MenuPopupAskedEventHandler value)
		{
			int							iCount,i;
			__DocCodeLibrary_SinkHelper	SinkHelperTemp;

			// Lock the instance of this class
			lock(this)
			{
				if(m_aEventSinkHelpers != null)
				{
					// Find the matching sink
					iCount = m_aEventSinkHelpers.Count;
					for(i = 0 ; i < iCount ; i++)
					{
						SinkHelperTemp = (__DocCodeLibrary_SinkHelper)(m_aEventSinkHelpers[i]);
						if(SinkHelperTemp.m_MenuPopupAskedDelegate != null && SinkHelperTemp. m_MenuPopupAskedDelegate.Equals(value) == true)
						{
							// Remove the SinkHelper from the EventSinkHelpers
							m_aEventSinkHelpers.RemoveAt(i);

							// Unsubscribe the sink
							m_ConnectionPoint.Unadvise(SinkHelperTemp.m_dwCookie);

							// Spécifie que ce n'est pas le dernier souscripteur
							if(iCount > 1)
								break;

							// Release the connection point if it's not used anymore
							System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							// Empty the sink helper table
							m_aEventSinkHelpers = null;

							break;
						}
					}
				}
			}
		}

		/// <summary>
		/// Libère les ressources utilisées par cet objet
		/// </summary>
		public void Dispose()
		{
			Finalize();
			System.GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Référence sur la connection point container de l'objet RCW. Weak Reference car
		/// il ne faut pas empêcher le GC de libérer la ressource si aucun singans n'y référence
		/// </summary>
		private System.WeakReference		m_wkConnectionPointContainer;

		/// <summary>
		/// Certaines des ressources doivent être libérées explicitement quand elles ne sont
		/// plus utilisées. La liste des souscripteurs est nécessaire pour ôter chaque souscripteur
		/// un à un. Quand il ne reste plus de souscripteur, la liste est relachée.
		/// </summary>
		private System.Collections.ArrayList 		m_aEventSinkHelpers;

		/// <summary>
		/// Optimise l'accès à l'Interface qui supporte l'événement
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
	}
#pragma warning restore
}
