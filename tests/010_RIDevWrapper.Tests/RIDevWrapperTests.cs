using Xunit;

// The COM-visible wrapper as a COM client calls it, over the device stand-in.
public class RIDevWrapperTests
{
    [Fact]
    public void Open_IsRefusedByTheDeviceLicence_NoEventIsQueued()
    {
        var device = new RIDevWrapper.RIDevWrapper();
        Assert.False(device.Open());
        Assert.True(device.StartPolling());
        Assert.False(device.EventReady());
        Assert.False(device.GetEvent(out string s, out string id, out string control, out string response));
        Assert.Equal("", s + id + control + response);
        device.EndPolling();
        Assert.False(device.Reset());
        device.Close();
    }
}
