/*
 * Lets .NET code attach delegates to events raised by a COM object through one of its connection
 * points. The constructor stores the object as a connection-point container. The first add_ call
 * runs Init, which looks up the connection point by a fixed interface id and creates the helper
 * list. Each add_ advises a fresh sink helper that holds one delegate and keeps its cookie. The
 * matching remove_ finds the first helper holding an equal delegate, unadvises it and drops it;
 * when the last helper goes, the connection point is released and both fields reset to null. Every
 * add_ and remove_ locks this instance, because all of them share that list and connection point.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Threading;
namespace PVPROPBROWSERLib
{
	internal sealed partial class _IPVPropertyBrowserEvents_EventProvider : _IPVPropertyBrowserEvents_Event, IDisposable
	{

		/// <summary>
		/// Set once by the constructor; Init queries it each time the connection point has to be
		/// found again after a full teardown.
		/// </summary>
		private UCOMIConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Holds one sink helper per successful add_ call, in subscription order. It is null before
		/// the first add_ and again after the last remove_, and remove_ methods treat null as zero
		/// entries.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// Null means not connected. add_ methods call Init when they see null, and the remove_
		/// that empties the list releases the connection point and sets this back to null.
		/// </summary>
		private UCOMIConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Callers already hold the lock. If the lookup throws, neither field is assigned, so
		/// m_ConnectionPoint stays null and the next add_ tries Init again.
		/// </summary>
		private void Init()
		{
			UCOMIConnectionPoint pCP;
			Guid tmp_guid;
			byte[] tmp_guid_bytes = new byte[16];
			tmp_guid_bytes[0] = 15;
			tmp_guid_bytes[1] = 22;
			tmp_guid_bytes[2] = 159;
			tmp_guid_bytes[3] = 235;
			tmp_guid_bytes[4] = 189;
			tmp_guid_bytes[5] = 138;
			tmp_guid_bytes[6] = 211;
			tmp_guid_bytes[7] = 17;
			tmp_guid_bytes[8] = 171;
			tmp_guid_bytes[9] = 182;
			tmp_guid_bytes[10] = 0;
			tmp_guid_bytes[11] = 160;
			tmp_guid_bytes[12] = 204;
			tmp_guid_bytes[13] = 58;
			tmp_guid_bytes[14] = 39;
			tmp_guid_bytes[15] = 140;
			// The Guid(byte[]) constructor requires exactly 16 bytes, and it reads the first eight
			// bytes as little-endian fields.
			tmp_guid = new Guid(tmp_guid_bytes);
			m_ConnectionPointContainer.FindConnectionPoint(ref tmp_guid, out pCP);
			m_ConnectionPoint = pCP;
			// Any earlier list was already set to null by the remove_ that released the connection
			// point, so nothing live is replaced here.
			m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Each call advises a new helper. Adding the same delegate twice therefore creates two
		/// helpers with separate cookies, and each remove_ call undoes only one of them.
		/// </summary>
		public void add_MouseMove(_IPVPropertyBrowserEvents_MouseMoveEventHandler eventSink)
		{
			// Locking on this instance serializes every add_ and remove_ across all event kinds,
			// because they share m_aEventSinkHelpers and m_ConnectionPoint.
			Monitor.Enter(this);
			try
			{
				
				// The connection point is looked up only when a first subscriber arrives, or when
				// one arrives after the last subscriber was removed.
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = new _IPVPropertyBrowserEvents_SinkHelper();
				int tmp_cookie = 0;
				// Advise registers the helper as a sink with the COM source and returns the cookie
				// that Unadvise needs later. If Advise throws, the helper is never stored, so the
				// list matches the sinks actually advised.
				m_ConnectionPoint.Advise(tmp_sinkHelper, out tmp_cookie);
				tmp_sinkHelper.m_dwCookie = tmp_cookie;
				// Only this one delegate field is set. The helper's other delegate fields stay
				// null, which is why every remove_ checks for null before comparing.
				tmp_sinkHelper.m_MouseMoveDelegate = eventSink;
				m_aEventSinkHelpers.Add(tmp_sinkHelper);
			}
			finally
			{
				// This runs even when Init or Advise throws, so an exception never leaves the lock
				// held.
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first helper whose MouseMove delegate equals eventSink. Removing a delegate
		/// that was never added, or calling before any add_, finds no match and changes nothing.
		/// </summary>
		public void remove_MouseMove(_IPVPropertyBrowserEvents_MouseMoveEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				// A null list means nothing is subscribed; counting it as zero skips the loop and
				// avoids touching the null connection point.
				int tmp_count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for (int tmp_index = 0; tmp_index < tmp_count; tmp_index++)
				{
					_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = (_IPVPropertyBrowserEvents_SinkHelper) m_aEventSinkHelpers[tmp_index];
					// Delegate equality compares target and method, so a newly built delegate for
					// the same method on the same object still matches. Helpers made for other
					// events hold null here and are skipped.
					if (tmp_sinkHelper.m_MouseMoveDelegate != null && tmp_sinkHelper.m_MouseMoveDelegate.Equals(eventSink))
					{
						// Removing an item during the loop is harmless only because the loop
						// breaks right after; tmp_count is not refreshed.
						m_aEventSinkHelpers.RemoveAt(tmp_index);
						// The cookie saved at add_ time picks out this helper's advise, so other
						// sinks on the same connection point stay attached.
						m_ConnectionPoint.Unadvise(tmp_sinkHelper.m_dwCookie);
						// tmp_count was read before RemoveAt, so a value of 1 means the list is
						// now empty. For example, a single MouseMove helper gives a count of 1; it
						// is removed and the connection point is released. With a count of 3, the
						// other two helpers stay and the connection remains.
						if (tmp_count == 1)
						{
							// Drops the runtime wrapper's reference to the COM connection point;
							// the field is then cleared so the released wrapper is not used again.
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							// Clearing the list as well leaves both fields null, so the next add_
							// rebuilds them together through Init.
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}

			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Follows the same steps as add_MouseMove but fills the helper's MouseUp slot. Subscribers
		/// of every kind share one connection point and one helper list.
		/// </summary>
		public void add_MouseUp(_IPVPropertyBrowserEvents_MouseUpEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = new _IPVPropertyBrowserEvents_SinkHelper();
				int tmp_cookie = 0;
				m_ConnectionPoint.Advise(tmp_sinkHelper, out tmp_cookie);
				tmp_sinkHelper.m_dwCookie = tmp_cookie;
				tmp_sinkHelper.m_MouseUpDelegate = eventSink;
				m_aEventSinkHelpers.Add(tmp_sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Matches only helpers created by add_MouseUp, since only those have a non-null MouseUp
		/// delegate.
		/// </summary>
		public void remove_MouseUp(_IPVPropertyBrowserEvents_MouseUpEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				int tmp_count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for (int tmp_index = 0; tmp_index < tmp_count; tmp_index++)
				{
					_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = (_IPVPropertyBrowserEvents_SinkHelper) m_aEventSinkHelpers[tmp_index];
					if (tmp_sinkHelper.m_MouseUpDelegate != null && tmp_sinkHelper.m_MouseUpDelegate.Equals(eventSink))
					{
						m_aEventSinkHelpers.RemoveAt(tmp_index);
						m_ConnectionPoint.Unadvise(tmp_sinkHelper.m_dwCookie);
						// The list can hold helpers of several kinds. For example, with one
						// MouseUp and one KeyDown helper the count is 2, so removing the MouseUp
						// helper keeps the connection for the KeyDown one.
						if (tmp_count == 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}

			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Stores the delegate in the MouseDown slot of a freshly advised helper.
		/// </summary>
		public void add_MouseDown(_IPVPropertyBrowserEvents_MouseDownEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = new _IPVPropertyBrowserEvents_SinkHelper();
				int tmp_cookie = 0;
				m_ConnectionPoint.Advise(tmp_sinkHelper, out tmp_cookie);
				tmp_sinkHelper.m_dwCookie = tmp_cookie;
				tmp_sinkHelper.m_MouseDownDelegate = eventSink;
				m_aEventSinkHelpers.Add(tmp_sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Scans in subscription order, so with duplicates the earliest matching MouseDown helper
		/// is the one unadvised.
		/// </summary>
		public void remove_MouseDown(_IPVPropertyBrowserEvents_MouseDownEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				int tmp_count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for (int tmp_index = 0; tmp_index < tmp_count; tmp_index++)
				{
					_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = (_IPVPropertyBrowserEvents_SinkHelper) m_aEventSinkHelpers[tmp_index];
					if (tmp_sinkHelper.m_MouseDownDelegate != null && tmp_sinkHelper.m_MouseDownDelegate.Equals(eventSink))
					{
						m_aEventSinkHelpers.RemoveAt(tmp_index);
						m_ConnectionPoint.Unadvise(tmp_sinkHelper.m_dwCookie);
						if (tmp_count == 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}

			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Each KeyPress subscriber gets its own helper and cookie, just as the other event kinds
		/// do.
		/// </summary>
		public void add_KeyPress(_IPVPropertyBrowserEvents_KeyPressEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = new _IPVPropertyBrowserEvents_SinkHelper();
				int tmp_cookie = 0;
				m_ConnectionPoint.Advise(tmp_sinkHelper, out tmp_cookie);
				tmp_sinkHelper.m_dwCookie = tmp_cookie;
				tmp_sinkHelper.m_KeyPressDelegate = eventSink;
				m_aEventSinkHelpers.Add(tmp_sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// The connection point is released only when this removal empties a list that may also
		/// hold helpers for other event kinds.
		/// </summary>
		public void remove_KeyPress(_IPVPropertyBrowserEvents_KeyPressEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				int tmp_count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for (int tmp_index = 0; tmp_index < tmp_count; tmp_index++)
				{
					_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = (_IPVPropertyBrowserEvents_SinkHelper) m_aEventSinkHelpers[tmp_index];
					if (tmp_sinkHelper.m_KeyPressDelegate != null && tmp_sinkHelper.m_KeyPressDelegate.Equals(eventSink))
					{
						m_aEventSinkHelpers.RemoveAt(tmp_index);
						m_ConnectionPoint.Unadvise(tmp_sinkHelper.m_dwCookie);
						if (tmp_count == 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}

			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// If Init already ran for another event kind, this reuses that connection point and only
		/// adds a new advise.
		/// </summary>
		public void add_KeyUp(_IPVPropertyBrowserEvents_KeyUpEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = new _IPVPropertyBrowserEvents_SinkHelper();
				int tmp_cookie = 0;
				m_ConnectionPoint.Advise(tmp_sinkHelper, out tmp_cookie);
				tmp_sinkHelper.m_dwCookie = tmp_cookie;
				tmp_sinkHelper.m_KeyUpDelegate = eventSink;
				m_aEventSinkHelpers.Add(tmp_sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removing from an already emptied list is safe because the null check on the list yields
		/// a count of zero.
		/// </summary>
		public void remove_KeyUp(_IPVPropertyBrowserEvents_KeyUpEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				int tmp_count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for (int tmp_index = 0; tmp_index < tmp_count; tmp_index++)
				{
					_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = (_IPVPropertyBrowserEvents_SinkHelper) m_aEventSinkHelpers[tmp_index];
					if (tmp_sinkHelper.m_KeyUpDelegate != null && tmp_sinkHelper.m_KeyUpDelegate.Equals(eventSink))
					{
						m_aEventSinkHelpers.RemoveAt(tmp_index);
						m_ConnectionPoint.Unadvise(tmp_sinkHelper.m_dwCookie);
						if (tmp_count == 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}

			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// The lock is held across Advise, so a concurrent remove_ cannot release the connection
		/// point between the null check and the advise.
		/// </summary>
		public void add_KeyDown(_IPVPropertyBrowserEvents_KeyDownEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = new _IPVPropertyBrowserEvents_SinkHelper();
				int tmp_cookie = 0;
				m_ConnectionPoint.Advise(tmp_sinkHelper, out tmp_cookie);
				tmp_sinkHelper.m_dwCookie = tmp_cookie;
				tmp_sinkHelper.m_KeyDownDelegate = eventSink;
				m_aEventSinkHelpers.Add(tmp_sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Equality again decides the match: a different delegate instance wrapping the same method
		/// and target is removed.
		/// </summary>
		public void remove_KeyDown(_IPVPropertyBrowserEvents_KeyDownEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				int tmp_count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for (int tmp_index = 0; tmp_index < tmp_count; tmp_index++)
				{
					_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = (_IPVPropertyBrowserEvents_SinkHelper) m_aEventSinkHelpers[tmp_index];
					if (tmp_sinkHelper.m_KeyDownDelegate != null && tmp_sinkHelper.m_KeyDownDelegate.Equals(eventSink))
					{
						m_aEventSinkHelpers.RemoveAt(tmp_index);
						m_ConnectionPoint.Unadvise(tmp_sinkHelper.m_dwCookie);
						if (tmp_count == 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}

			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Adds a PropertySelectionChanged subscriber through the shared lazy connection and advise
		/// path.
		/// </summary>
		public void add_PropertySelectionChanged(_IPVPropertyBrowserEvents_PropertySelectionChangedEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = new _IPVPropertyBrowserEvents_SinkHelper();
				int tmp_cookie = 0;
				m_ConnectionPoint.Advise(tmp_sinkHelper, out tmp_cookie);
				tmp_sinkHelper.m_dwCookie = tmp_cookie;
				tmp_sinkHelper.m_PropertySelectionChangedDelegate = eventSink;
				m_aEventSinkHelpers.Add(tmp_sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// A match is removed from the list before Unadvise runs. If Unadvise throws, the helper is
		/// already gone, and the lock is still released by finally.
		/// </summary>
		public void remove_PropertySelectionChanged(_IPVPropertyBrowserEvents_PropertySelectionChangedEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				int tmp_count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for (int tmp_index = 0; tmp_index < tmp_count; tmp_index++)
				{
					_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = (_IPVPropertyBrowserEvents_SinkHelper) m_aEventSinkHelpers[tmp_index];
					if (tmp_sinkHelper.m_PropertySelectionChangedDelegate != null && tmp_sinkHelper.m_PropertySelectionChangedDelegate.Equals(eventSink))
					{
						m_aEventSinkHelpers.RemoveAt(tmp_index);
						m_ConnectionPoint.Unadvise(tmp_sinkHelper.m_dwCookie);
						if (tmp_count == 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}

			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Adds a Change subscriber, storing its cookie for the matching remove_.
		/// </summary>
		public void add_Change(_IPVPropertyBrowserEvents_ChangeEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = new _IPVPropertyBrowserEvents_SinkHelper();
				int tmp_cookie = 0;
				m_ConnectionPoint.Advise(tmp_sinkHelper, out tmp_cookie);
				tmp_sinkHelper.m_dwCookie = tmp_cookie;
				tmp_sinkHelper.m_ChangeDelegate = eventSink;
				m_aEventSinkHelpers.Add(tmp_sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// As in the other remove_ methods, a helper holds only one delegate, so only Change
		/// helpers can match.
		/// </summary>
		public void remove_Change(_IPVPropertyBrowserEvents_ChangeEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				int tmp_count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for (int tmp_index = 0; tmp_index < tmp_count; tmp_index++)
				{
					_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = (_IPVPropertyBrowserEvents_SinkHelper) m_aEventSinkHelpers[tmp_index];
					if (tmp_sinkHelper.m_ChangeDelegate != null && tmp_sinkHelper.m_ChangeDelegate.Equals(eventSink))
					{
						m_aEventSinkHelpers.RemoveAt(tmp_index);
						m_ConnectionPoint.Unadvise(tmp_sinkHelper.m_dwCookie);
						if (tmp_count == 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}

			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Adds a GroupChanged subscriber; this may trigger Init if no other subscriber exists.
		/// </summary>
		public void add_GroupChanged(_IPVPropertyBrowserEvents_GroupChangedEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = new _IPVPropertyBrowserEvents_SinkHelper();
				int tmp_cookie = 0;
				m_ConnectionPoint.Advise(tmp_sinkHelper, out tmp_cookie);
				tmp_sinkHelper.m_dwCookie = tmp_cookie;
				tmp_sinkHelper.m_GroupChangedDelegate = eventSink;
				m_aEventSinkHelpers.Add(tmp_sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Once this removes the last helper of any kind, the next subscription of any kind re-runs
		/// Init.
		/// </summary>
		public void remove_GroupChanged(_IPVPropertyBrowserEvents_GroupChangedEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				int tmp_count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for (int tmp_index = 0; tmp_index < tmp_count; tmp_index++)
				{
					_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = (_IPVPropertyBrowserEvents_SinkHelper) m_aEventSinkHelpers[tmp_index];
					if (tmp_sinkHelper.m_GroupChangedDelegate != null && tmp_sinkHelper.m_GroupChangedDelegate.Equals(eventSink))
					{
						m_aEventSinkHelpers.RemoveAt(tmp_index);
						m_ConnectionPoint.Unadvise(tmp_sinkHelper.m_dwCookie);
						if (tmp_count == 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}

			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Adds a CustomButtonClicked subscriber with its own advise cookie.
		/// </summary>
		public void add_CustomButtonClicked(_IPVPropertyBrowserEvents_CustomButtonClickedEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = new _IPVPropertyBrowserEvents_SinkHelper();
				int tmp_cookie = 0;
				m_ConnectionPoint.Advise(tmp_sinkHelper, out tmp_cookie);
				tmp_sinkHelper.m_dwCookie = tmp_cookie;
				tmp_sinkHelper.m_CustomButtonClickedDelegate = eventSink;
				m_aEventSinkHelpers.Add(tmp_sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unadvises the first CustomButtonClicked helper equal to eventSink and tears the
		/// connection down if none remain.
		/// </summary>
		public void remove_CustomButtonClicked(_IPVPropertyBrowserEvents_CustomButtonClickedEventHandler eventSink)
		{
			Monitor.Enter(this);
			try
			{
				int tmp_count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for (int tmp_index = 0; tmp_index < tmp_count; tmp_index++)
				{
					_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper = (_IPVPropertyBrowserEvents_SinkHelper) m_aEventSinkHelpers[tmp_index];
					if (tmp_sinkHelper.m_CustomButtonClickedDelegate != null && tmp_sinkHelper.m_CustomButtonClickedDelegate.Equals(eventSink))
					{
						m_aEventSinkHelpers.RemoveAt(tmp_index);
						m_ConnectionPoint.Unadvise(tmp_sinkHelper.m_dwCookie);
						if (tmp_count == 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}

			}
			finally
			{
				Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Only casts the given object to the container interface; no connection is made until the
		/// first add_. For a COM object that lacks the interface, the cast throws
		/// InvalidCastException.
		/// </summary>
		public _IPVPropertyBrowserEvents_EventProvider(object pIUnkCP)
		{
			m_ConnectionPointContainer = (UCOMIConnectionPointContainer) pIUnkCP;
		}
		/// <summary>
		/// Calls the class's Finalize logic directly, then tells the garbage collector not to run
		/// the finalizer for this instance afterwards.
		/// </summary>
		public void Dispose()
		{
			Finalize();
			System.GC.SuppressFinalize(this);
		}

	}
}
