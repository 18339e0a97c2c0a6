/*
 * Checks how Drawer stores entries under the OPOS cash drawer key. The tests cover saving and
 * reading back port and logging, keeping the install date across saves, which subkeys GetDrawers
 * accepts, and Delete. The constructor wipes the key tree before every test, so each starts from
 * an empty registry and no test sees another's entries.
 */
using System.Linq;
using Microsoft.Win32;
using USBProConfigure;
using Xunit;

/// <summary>
/// The registry rules under USBProConfigure's windows, each test in a clean registry.
/// </summary>
public class DrawerTests
{
    const string CashDrawerKey = @"SOFTWARE\OLEforRetail\ServiceOPOS\CashDrawer";

    public DrawerTests()
    {
        Registry.LocalMachine.DeleteSubKeyTree(CashDrawerKey, false);
    }

    static RegistryKey Entry(string name)
    {
        return Registry.LocalMachine.OpenSubKey(CashDrawerKey + @"\" + name);
    }

    [Fact]
    public void SaveThenReadBackKeepsPortAndLoggingState()
    {
        // The port is stored trimmed: " 5 " reads back as "5".
        Drawer drawer = new Drawer("ProDrawer") { COMPort = " 5 ", LogEnabled = true, LogLocation = "/tmp/logs" };
        drawer.Save();

        Drawer read = new Drawer("ProDrawer");
        Assert.Equal("5", read.COMPort);
        Assert.True(read.LogEnabled);
        Assert.Equal("Enabled, /tmp/logs", read.LogString);
        // While logging is enabled, the path is written as LogPath and LogPathDisabled is absent.
        Assert.Null(Entry("ProDrawer").GetValue("LogPathDisabled"));

        // Disabling must drop LogPath yet keep the location readable through LogLocation.
        read.LogEnabled = false;
        read.Save();

        Drawer disabled = new Drawer("ProDrawer");
        Assert.False(disabled.LogEnabled);
        Assert.Equal("/tmp/logs", disabled.LogLocation);
        Assert.Equal("{Disabled}", disabled.LogString);
        Assert.Null(Entry("ProDrawer").GetValue("LogPath"));
    }

    [Fact]
    public void SecondSaveKeepsTheFirstInstallDate()
    {
        new Drawer("ProDrawer") { COMPort = "5" }.Save();
        using (RegistryKey key = Registry.LocalMachine.OpenSubKey(CashDrawerKey + @"\ProDrawer", true))
        {
            // Sets a known date so the second save can be seen to keep it rather than write its
            // own.
            key.SetValue("InstallDate", "1/2/2003");
        }

        new Drawer("ProDrawer") { COMPort = "6" }.Save();

        Assert.Equal("1/2/2003", Entry("ProDrawer").GetValue("InstallDate"));
        Assert.Equal("6", new Drawer("ProDrawer").COMPort);
    }

    [Fact]
    public void GetDrawersTakesOnlyUSBProEntriesWithADefaultValue()
    {
        new Drawer("ProDrawer") { COMPort = "5" }.Save();
        using (RegistryKey lite = Registry.LocalMachine.CreateSubKey(CashDrawerKey + @"\LiteDrawer"))
        {
            // A USBProLite service name keeps this entry out of GetDrawers.
            lite.SetValue("", "APGUSBProLite.OPOS.Cashdrawer.so");
            lite.SetValue("Port", "7");
        }
        // This entry has no default value at all, so it is left out too.
        using (RegistryKey bare = Registry.LocalMachine.CreateSubKey(CashDrawerKey + @"\BareDrawer"))
        {
            bare.SetValue("Port", "8");
        }

        Drawer only = Assert.Single(Drawer.GetDrawers());
        // Names are compared lowercased, so the case the registry returns doesn't matter.
        Assert.Equal("prodrawer", only.Name.ToLowerInvariant());
        Assert.Equal("5", only.COMPort);

        using (RegistryKey noPort = Registry.LocalMachine.CreateSubKey(CashDrawerKey + @"\NoPortDrawer"))
        {
            noPort.SetValue("", "APGUSBPro.OPOS.Cashdrawer.so");
        }
        // An accepted entry without a Port value still appears, with a null COMPort.
        Assert.Null(Drawer.GetDrawers().Single(d => d.Name.ToLowerInvariant() == "noportdrawer").COMPort);
    }

    [Fact]
    public void DeleteRemovesTheEntry()
    {
        new Drawer("ProDrawer") { COMPort = "5" }.Save();
        new Drawer("SecondDrawer") { COMPort = "6" }.Save();

        Drawer.Delete("ProDrawer");

        Assert.Null(Entry("ProDrawer"));
        Assert.Equal("seconddrawer", Drawer.GetDrawers().Single().Name.ToLowerInvariant());
    }
}
