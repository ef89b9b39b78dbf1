using System;
using System.Collections;
using System.Runtime.InteropServices;
using ResponsiveInnovations;
namespace RIDevWrapper
{

	[ClassInterface(ClassInterfaceType.AutoDual), Guid("24B1DE24-89EE-11DA-8BDE-F66BAD1E3F3A")]
  public class RIDevWrapper
  {
    private RIDevice m_RIDevice;
    private Queue m_eventQueue;

    public RIDevWrapper()
    {
      m_eventQueue = Queue.Synchronized(new Queue());
    }

    // Open Device
    public bool Open()
    {
      m_RIDevice = new RIDevice();
      if (m_RIDevice.Initialize("RIDEVICE-LICENSE-KEY"))
			{
        // The handler is attached only after Initialize succeeds; on failure m_RIDevice still
        // holds the uninitialized object and no answers are queued.
        m_RIDevice.Response += new responseEventHandler(RIDevReceive);
        return true;
      }
      return false;

    }

    // Close Device
    public void Close()
    {
      if (m_RIDevice != null)
      {
        m_RIDevice.Close();
        m_RIDevice = null;
      }
    }

    // Reset Device
    public bool Reset()
    {
      // Close drops the old device before Open creates a new one and subscribes again. Queued
      // answers are kept across a reset.
      this.Close();
      return this.Open();
    }

    // Enumerate Device
    public int Enumerate()
    {
      // Enumerate, polling and the per-index getters assume Open succeeded; after Close,
      // m_RIDevice is null.
      return m_RIDevice.Enumerate();
    }

    // Start Polling
    public bool StartPolling()
    {
      // StartPolling uses NoPolling mode and StartXLPolling uses PrePolling mode; otherwise the
      // two are the same.
      return m_RIDevice.StartPolling(RIDevice.PollingMode.NoPolling);
    }

    // Start XL polling
    public bool StartXLPolling()
    {
      return m_RIDevice.StartPolling(RIDevice.PollingMode.PrePolling);
    }

    // End Polling
    public void EndPolling()
    {
      m_RIDevice.EndPolling();
    }

    // Is there a response event?
    public bool EventReady()
    {
      return ((m_eventQueue.Count > 0));
    }

    // Get response event 
    public bool GetEvent(out string strSerialNumber, out string strDeviceID, out string strControlNumber, out string strResponse)
    {
      // Out parameters must be assigned on every path, so an empty queue yields empty strings and
      // false rather than leaving them unset.
      if (!EventReady())
      {
        strSerialNumber="";
        strDeviceID="";
        strControlNumber="";
        strResponse="";
        return false;
      }
      else
      {
        // Events come out in the order the Response handler received them; each one is removed, so
        // a second call returns the next answer or false.
        var e=(ResponseEventArgs)m_eventQueue.Dequeue();
        strSerialNumber = e.SerialNumber;
				strDeviceID = e.DeviceId;
				strControlNumber = e.ControlNumber;
				strResponse = e.Response;
        return true;
      }
    }

    // Get count of supported ResponseCard 
    public int GetCount()
    {
      return m_RIDevice.Count;
    }

    // GetType
    public void GetType(int index, out string strType)
    {
      strType = m_RIDevice.get_Type(index);
    }

    // Get device description
    public void GetDescription(int index, out string strDescription)
    {
      strDescription = m_RIDevice.get_Description(index);
    }

    // Get device manufacturer
    public void GetManufacturer(int index, out string strManufacturer)
    {
      strManufacturer = m_RIDevice.get_Manufacturer(index);
    }

    // Get device manufacturer id
    public void GetManufacturerId(int index, out string strManufacturerId)
    {
      strManufacturerId = m_RIDevice.get_ManufacturerId(index);
    }
    

    // Get device USB serial number
    public void GetUSBSerialNumber(int index, out string strUSBSerialNumber)
    {
      strUSBSerialNumber = m_RIDevice.get_USBSerialNumber(index);
    }

    // Get device serial number
    public void GetSerialNumber(int index, out string strSerialNumber)
    {
      strSerialNumber = m_RIDevice.get_SerialNumber(index);
    }

    // Get device USER AREA
    public void GetUserArea(int index, out string strUserArea)
    {
      strUserArea = m_RIDevice.get_UserArea(index);
    }

    // Get device version
    public void GetVersion(int index, out string strVersion)
    {
      strVersion = m_RIDevice.get_Version(index);
    }

    // Set device Channel
    public void SetChannel(int index, string strChannel)
    {
      m_RIDevice.set_Channel(index, strChannel);
    }

    // Get device Channel
    public void GetChannel(int index, out string strChannel)
    {
      strChannel = m_RIDevice.get_Channel(index);
    }

    private void RIDevReceive(object sender, ResponseEventArgs e)
    {
      // This runs on whatever thread the RIDevice raises Response on, while GetEvent dequeues from
      // the caller's thread, so the Queue is a synchronized wrapper.
      m_eventQueue.Enqueue(e);
    }
  }
}
