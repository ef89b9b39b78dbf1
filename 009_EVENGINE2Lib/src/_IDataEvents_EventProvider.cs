/*
 * Turns COM connection-point notifications for data load and unload into .NET events. Each handler
 * subscribed to OnLoadData or OnUnLoadData is wrapped in its own sink helper, advised on the
 * connection point and kept in a list with its cookie. The connection point is looked up on the
 * first subscription. Removing the last helper, or calling Dispose, unadvises and releases it, so
 * a later subscription starts over. Adds, removes and Dispose all lock on the provider instance.
 */
using System;
using System.Runtime.InteropServices;
using EVENGINE2Lib;
using System.Collections;
using System.Runtime.InteropServices.ComTypes;

namespace EVENGINE2Lib
{
	/// <summary>_IDataEvents_SinkHelper </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public sealed class _IDataEvents_SinkHelper : _IDataEvents 
	{
		/// <summary>
		/// Each helper carries one delegate and the other stays null, so a helper ignores the event
		/// it was not created for.
		/// </summary>
		public _IDataEvents_OnLoadDataEventHandler m_OnLoadDataDelegate = null; 
		public _IDataEvents_OnUnLoadDataEventHandler m_OnUnLoadDataDelegate = null; 
		/// <summary>
		/// Cookie returned by Advise, needed later to Unadvise this sink.
		/// </summary>
		public int m_dwCookie = 0;

		internal _IDataEvents_SinkHelper()
		{
		}

		/// <summary>
		/// Invoked by the COM source on every advised helper; the null check keeps helpers created
		/// for OnUnLoadData silent here.
		/// </summary>
		public void OnLoadData()
		{
			if ( m_OnLoadDataDelegate != null )
				m_OnLoadDataDelegate();
		}
		public void OnUnLoadData()
		{
			if ( m_OnUnLoadDataDelegate != null )
				m_OnUnLoadDataDelegate();
		}
	}

	internal sealed class _IDataEvents_EventProvider : _IDataEvents_Event , IDisposable
	{
		private IConnectionPointContainer m_ConnectionPointContainer = null;
		/// <summary>
		/// Non-null exactly while m_ConnectionPoint is non-null: Init sets both, and remove and
		/// Dispose clear both.
		/// </summary>
		private ArrayList m_aEventSinkHelpers = null;
		private IConnectionPoint m_ConnectionPoint = null;

		/// <summary>
		/// Looks up the connection point for the interface GUID built from the bytes below and
		/// starts an empty helper list; called on the first add.
		/// </summary>
		private void Init()
		{
			IConnectionPoint pCP = null;
			Guid con_guidInterface = new Guid(new byte[16] {0x31,0x6c,0xfd,0xea,0x57,0x29,0xd8,0x11,0x98,0x29,0x00,0x60,0x08,0xb0,0x66,0xac});
			m_ConnectionPointContainer.FindConnectionPoint(ref con_guidInterface, out pCP);
			m_ConnectionPoint = (IConnectionPoint)pCP;
			m_aEventSinkHelpers = new ArrayList();
		}

		public event _IDataEvents_OnLoadDataEventHandler OnLoadData
		{
			add
			{
				// Keeps Init, Advise and the list append together, so concurrent adds cannot each
				// create a connection point.
				lock(this) 
				{
					if( m_ConnectionPoint == null)
						Init();

					_IDataEvents_SinkHelper EventSink = new _IDataEvents_SinkHelper();
					int nCookie = 0;
					// Advise hands the sink to the COM source and returns the cookie that is
					// stored on the helper.
					m_ConnectionPoint.Advise(EventSink, out nCookie);
					EventSink.m_dwCookie = nCookie;
					EventSink.m_OnLoadDataDelegate += value;
					m_aEventSinkHelpers.Add(EventSink);
				}
			}
			remove
			{
				lock(this)
				{
					// A null list means no helpers are connected, so removing an unknown handler
					// does nothing.
					if(m_aEventSinkHelpers != null)
					{
						int nHelperCount = m_aEventSinkHelpers.Count;
						for(int nHelper = 0; nHelper < nHelperCount; nHelper++)
						{
							_IDataEvents_SinkHelper eventSinkHelper = (_IDataEvents_SinkHelper)m_aEventSinkHelpers[nHelper];
							if(eventSinkHelper.m_OnLoadDataDelegate != null)
							{
								// Delegate.Equals matches on target and method; only the first
								// matching helper is removed, because the loop then breaks.
								if( eventSinkHelper.m_OnLoadDataDelegate.Equals(value))
								{
									m_aEventSinkHelpers.RemoveAt(nHelper);
									m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
									// The count was read before RemoveAt, so 1 means the last
									// helper is gone; the connection point is released and the
									// next add calls Init again.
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
		/// Mirrors OnLoadData but fills the unload slot of a new helper; both events share one
		/// connection point and one list.
		/// </summary>
		public event _IDataEvents_OnUnLoadDataEventHandler OnUnLoadData
		{
			add
			{
				lock(this) 
				{
					if( m_ConnectionPoint == null)
						Init();

					_IDataEvents_SinkHelper EventSink = new _IDataEvents_SinkHelper();
					int nCookie = 0;
					m_ConnectionPoint.Advise(EventSink, out nCookie);
					EventSink.m_dwCookie = nCookie;
					EventSink.m_OnUnLoadDataDelegate += value;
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
							_IDataEvents_SinkHelper eventSinkHelper = (_IDataEvents_SinkHelper)m_aEventSinkHelpers[nHelper];
							if(eventSinkHelper.m_OnUnLoadDataDelegate != null)
							{
								if( eventSinkHelper.m_OnUnLoadDataDelegate.Equals(value))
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
		/// Stores the source as a connection-point container; the cast throws InvalidCastException
		/// for any other object.
		/// </summary>
		public _IDataEvents_EventProvider(Object obj)
		{
			m_ConnectionPointContainer = (IConnectionPointContainer)obj;
		}

		/// <summary>
		/// Unadvises every sink that is still attached and releases the connection point.
		/// </summary>
		public void Dispose()
		{
			lock(this)
			{
				if( m_ConnectionPoint != null)
				{
					// Walks by index up to the captured count; nothing is removed during the walk,
					// so the count stays valid.
					int nHelperCount = m_aEventSinkHelpers.Count;
					for(int nHelper = 0; nHelper < nHelperCount; nHelper++)
					{
						_IDataEvents_SinkHelper eventSinkHelper = (_IDataEvents_SinkHelper)m_aEventSinkHelpers[nHelper];
						m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
					}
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
