/*
 * Bridges COM connection-point events from a control to .NET events. Each handler added to
 * OnObjectClick or OnHyperlinkClick gets its own sink helper, which is advised on the source's
 * connection point and forwards COM calls to the stored delegate. The connection point is found
 * lazily on the first add. Removing the last helper, or calling Dispose, unadvises and releases
 * it, so a later add starts over. Every change to the helper list and the connection point happens
 * under lock(this).
 */
using System;
using System.Runtime.InteropServices;
using EVENGINE2Lib;
using System.Collections;
using System.Runtime.InteropServices.ComTypes;

namespace EVENGINE2Lib
{
	/// <summary>_IControlEvents_SinkHelper </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public sealed class _IControlEvents_SinkHelper : _IControlEvents 
	{
		/// <summary>
		/// The provider sets only one of the two delegates on a given helper, depending on which
		/// event was subscribed.
		/// </summary>
		public _IControlEvents_OnObjectClickEventHandler m_OnObjectClickDelegate = null; 
		public _IControlEvents_OnHyperlinkClickEventHandler m_OnHyperlinkClickDelegate = null; 
		/// <summary>
		/// Advise cookie, kept so that remove and Dispose can Unadvise this sink.
		/// </summary>
		public int m_dwCookie = 0;

		internal _IControlEvents_SinkHelper()
		{
		}

		/// <summary>
		/// Called by the COM source; a helper created for the other event has a null delegate here
		/// and ignores the call.
		/// </summary>
		public void OnObjectClick(System.Int32 ulObject, System.Int32 witchObject, System.Boolean ctrlDown)
		{
			if ( m_OnObjectClickDelegate != null )
				m_OnObjectClickDelegate(ulObject, witchObject, ctrlDown);
		}
		public void OnHyperlinkClick(System.String bstrHyperlink, System.Boolean ctrlDown)
		{
			if ( m_OnHyperlinkClickDelegate != null )
				m_OnHyperlinkClickDelegate(bstrHyperlink, ctrlDown);
		}
	}

	internal sealed class _IControlEvents_EventProvider : _IControlEvents_Event , IDisposable
	{
		/// <summary>
		/// Cast from the source in the constructor and used only by Init to look up the connection
		/// point.
		/// </summary>
		private IConnectionPointContainer m_ConnectionPointContainer = null;
		/// <summary>
		/// One helper per added handler; null until Init runs and again after the last helper is
		/// removed or Dispose runs.
		/// </summary>
		private ArrayList m_aEventSinkHelpers = null;
		private IConnectionPoint m_ConnectionPoint = null;

		/// <summary>
		/// Runs on the first add, or after a release: finds the connection point for the interface
		/// GUID built below and starts an empty helper list.
		/// </summary>
		private void Init()
		{
			IConnectionPoint pCP = null;
			Guid con_guidInterface = new Guid(new byte[16] {0x3a,0x6c,0xfd,0xea,0x57,0x29,0xd8,0x11,0x98,0x29,0x00,0x60,0x08,0xb0,0x66,0xac});
			m_ConnectionPointContainer.FindConnectionPoint(ref con_guidInterface, out pCP);
			m_ConnectionPoint = (IConnectionPoint)pCP;
			m_aEventSinkHelpers = new ArrayList();
		}

		public event _IControlEvents_OnObjectClickEventHandler OnObjectClick
		{
			add
			{
				// Serializes adds and removes, so Init runs once and the list and connection point
				// change together.
				lock(this) 
				{
					if( m_ConnectionPoint == null)
						Init();

					_IControlEvents_SinkHelper EventSink = new _IControlEvents_SinkHelper();
					int nCookie = 0;
					// Advise registers the new sink with the COM source and returns the cookie
					// needed to Unadvise it later.
					m_ConnectionPoint.Advise(EventSink, out nCookie);
					EventSink.m_dwCookie = nCookie;
					// Adding the same delegate twice creates two helpers, so the handler runs
					// twice until it is removed twice.
					EventSink.m_OnObjectClickDelegate += value;
					m_aEventSinkHelpers.Add(EventSink);
				}
			}
			remove
			{
				lock(this)
				{
					// Null when nothing was added or everything was removed, which makes remove a
					// no-op.
					if(m_aEventSinkHelpers != null)
					{
						int nHelperCount = m_aEventSinkHelpers.Count;
						for(int nHelper = 0; nHelper < nHelperCount; nHelper++)
						{
							// Helpers created for the other event fail the null check. Equals
							// compares target and method, so only the first matching helper is
							// removed.
							_IControlEvents_SinkHelper eventSinkHelper = (_IControlEvents_SinkHelper)m_aEventSinkHelpers[nHelper];
							if(eventSinkHelper.m_OnObjectClickDelegate != null)
							{
								if( eventSinkHelper.m_OnObjectClickDelegate.Equals(value))
								{
									// The loop breaks right after this removal, so the pre-removal
									// nHelperCount is never used to index the shortened list.
									m_aEventSinkHelpers.RemoveAt(nHelper);
									m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
									// nHelperCount was taken before the removal, so 1 means the
									// list is now empty and the next add runs Init again; with two
									// handlers, removing one leaves the connection open.
									if( nHelperCount == 1)
									{
										Marshal.ReleaseComObject(m_ConnectionPoint);
										m_ConnectionPoint = null;
										m_aEventSinkHelpers = null;
									}
									break;
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Same lifecycle as OnObjectClick, but each new helper stores the delegate in its
		/// hyperlink slot; both events share one connection point and one helper list.
		/// </summary>
		public event _IControlEvents_OnHyperlinkClickEventHandler OnHyperlinkClick
		{
			add
			{
				lock(this) 
				{
					if( m_ConnectionPoint == null)
						Init();

					_IControlEvents_SinkHelper EventSink = new _IControlEvents_SinkHelper();
					int nCookie = 0;
					m_ConnectionPoint.Advise(EventSink, out nCookie);
					EventSink.m_dwCookie = nCookie;
					EventSink.m_OnHyperlinkClickDelegate += value;
					m_aEventSinkHelpers.Add(EventSink);
				}
			}
			remove
			{
				lock(this)
				{
					if(m_aEventSinkHelpers != null)
					{
						int nHelperCount = m_aEventSinkHelpers.Count;
						for(int nHelper = 0; nHelper < nHelperCount; nHelper++)
						{
							_IControlEvents_SinkHelper eventSinkHelper = (_IControlEvents_SinkHelper)m_aEventSinkHelpers[nHelper];
							if(eventSinkHelper.m_OnHyperlinkClickDelegate != null)
							{
								if( eventSinkHelper.m_OnHyperlinkClickDelegate.Equals(value))
								{
									m_aEventSinkHelpers.RemoveAt(nHelper);
									m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
									if( nHelperCount == 1)
									{
										Marshal.ReleaseComObject(m_ConnectionPoint);
										m_ConnectionPoint = null;
										m_aEventSinkHelpers = null;
									}
									break;
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Only stores the source; nothing connects until the first handler is added. The cast
		/// throws InvalidCastException if obj is not a connection-point container.
		/// </summary>
		public _IControlEvents_EventProvider(Object obj)
		{
			m_ConnectionPointContainer = (IConnectionPointContainer)obj;
		}

		/// <summary>
		/// Dispose unadvises every sink still connected and releases the connection point.
		/// </summary>
		public void Dispose()
		{
			lock(this)
			{
				if(m_ConnectionPoint != null)
				{
					// Unadvises each remaining cookie before the release, so the COM source stops
					// calling the helpers.
					foreach(_IControlEvents_SinkHelper eventSinkHelper in m_aEventSinkHelpers)
						m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
					Marshal.ReleaseComObject(m_ConnectionPoint);
					m_ConnectionPoint = null;
					m_aEventSinkHelpers = null;
				}
			}
			// Runs even when nothing was connected.
			System.GC.SuppressFinalize(this);
		}
	}
}
