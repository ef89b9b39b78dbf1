using Xunit;

// The COM-visible wrapper as a COM client calls it, over the device stand-in (one RF receiver).
public class RIDevWrapperTests
{
    [Fact]
    public void Open_IsRefusedByTheDeviceLicence_GettersReportTheReceivers_NoEventIsQueued()
    {
        var device = new RIDevWrapper.RIDevWrapper();
        Assert.False(device.Open());
        Assert.Equal(1, device.Enumerate());
        Assert.Equal(1, device.GetCount());
        device.GetType(0, out string type);
        device.GetSerialNumber(0, out string serial);
        device.SetChannel(0, "007");
        device.GetChannel(0, out string channel);
        Assert.Equal(new[] { "RF", "0A1B2C3D", "007" }, new[] { type, serial, channel });
        Assert.True(device.StartPolling());
        Assert.False(device.EventReady());
        Assert.False(device.GetEvent(out string s, out string id, out string control, out string response));
        Assert.Equal("", s + id + control + response);
        device.EndPolling();
        Assert.False(device.Reset());
        device.Close();
    }
}
