// Example client of 010_RIDevWrapper: does a COM client's part. It opens the device, enumerates
// the receivers, prints what the getters report, polls once for an event and closes.
using System;

static class Program
{
    static void Main()
    {
        var device = new RIDevWrapper.RIDevWrapper();
        Console.WriteLine("Open: " + device.Open());
        int count = device.Enumerate();
        Console.WriteLine("Receivers: " + count);
        for (int i = 0; i < count; i++)
        {
            device.GetType(i, out string type);
            device.GetSerialNumber(i, out string serial);
            device.GetChannel(i, out string channel);
            device.GetUserArea(i, out string userArea);
            Console.WriteLine(i + ": " + type + " " + serial + " channel " + channel + " user area '" + userArea + "'");
        }
        Console.WriteLine("StartPolling: " + device.StartPolling());
        bool got = device.GetEvent(out string s, out string id, out string control, out string response);
        Console.WriteLine("Event: " + (got ? s + " " + id + " " + control + " " + response : "none"));
        device.EndPolling();
        device.Close();
    }
}
