/*
 * Tests the AxOPOSCashDrawer wrapper against the control it hosts. Members called before the
 * control exists throw. Once a shown form holds the wrapper, drawer and DirectIO activity reaches
 * the wrapper's own events. HostedDrawer resets the registry and registers one drawer before the
 * wrapper is created. OpenClaimEnable must run before OpenDrawer or DirectIO, which need a
 * claimed, enabled device.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using AxOposCashDrawer_CCO;
using Microsoft.Win32;
using Xunit;

public class AxOPOSCashDrawerTests
{
    const string CashDrawerKey = @"SOFTWARE\OLEforRetail\ServiceOPOS\CashDrawer";

    /// <summary>
    /// A clean registry holding one USBPro drawer, and a form that hosts the wrapper with its
    /// control created, as a shown form has it.
    /// </summary>
    static AxOPOSCashDrawer HostedDrawer(Form form)
    {
        // Passing false lets the delete succeed when the key is absent, so a first run needs no
        // setup.
        Registry.LocalMachine.DeleteSubKeyTree(CashDrawerKey, false);
        using (RegistryKey key = Registry.LocalMachine.CreateSubKey(CashDrawerKey + @"\ProDrawer"))
        {
            // The empty name writes the key's default value.
            key.SetValue("", "APGUSBPro.OPOS.Cashdrawer.so");
            key.SetValue("DeviceName", "RENLAVIO Cashdrawer USBPro");
        }
        AxOPOSCashDrawer drawer = new AxOPOSCashDrawer();
        form.Controls.Add(drawer);
        // Showing the form creates the wrapper's handle, which creates and attaches the control;
        // without it members throw, as the first test checks.
        form.Show();
        return drawer;
    }

    static void OpenClaimEnable(AxOPOSCashDrawer drawer)
    {
        Assert.Equal(0, drawer.Open("ProDrawer"));
        Assert.Equal(0, drawer.ClaimDevice(1000));
        drawer.DeviceEnabled = true;
        Assert.Equal(0, drawer.ResultCode);
    }

    [Fact]
    public void MembersThrowWhileNoControlIsAttached()
    {
        AxOPOSCashDrawer drawer = new AxOPOSCashDrawer();
        Assert.Throws<AxHost.InvalidActiveXStateException>(() => drawer.Open("ProDrawer"));
        Assert.Throws<AxHost.InvalidActiveXStateException>(() => drawer.DeviceEnabled = true);
        Assert.Throws<AxHost.InvalidActiveXStateException>(() => drawer.CtlState);
    }

    [Fact]
    public void OpenDrawerRaisesStatusUpdateWithOpen()
    {
        using (Form form = new Form())
        {
            AxOPOSCashDrawer drawer = HostedDrawer(form);
            List<int> status = new List<int>();
            drawer.StatusUpdateEvent += (sender, e) => status.Add(e.data);
            OpenClaimEnable(drawer);

            // 2 is the idle state that Open leaves.
            Assert.Equal(2, drawer.CtlState);
            Assert.Equal(0, drawer.OpenDrawer());
            Assert.True(drawer.DrawerOpened);
            // Exactly one StatusUpdateEvent, with data 1 for an open drawer.
            Assert.Equal(new[] { 1 }, status);
        }
    }

    [Fact]
    public void DirectIOHandlerRepliesThroughTheRefArguments()
    {
        using (Form form = new Form())
        {
            AxOPOSCashDrawer drawer = HostedDrawer(form);
            int called = 0;
            _IOPOSCashDrawerEvents_DirectIOEventEventHandler reply = (sender, e) =>
            {
                called++;
                Assert.Same(drawer, sender);
                // With command 7 and data 2 this leaves 9 in data, as asserted below.
                e.pData = e.eventNumber + e.pData;
                e.pString = "reply to " + e.pString;
            };
            drawer.DirectIOEvent += reply;
            OpenClaimEnable(drawer);

            int data = 2;
            string text = "ask";
            Assert.Equal(0, drawer.DirectIO(7, ref data, ref text));
            Assert.Equal(9, data);
            Assert.Equal("reply to ask", text);

            // With the handler removed nothing answers, so data and text come back as sent and
            // called stays at 1.
            drawer.DirectIOEvent -= reply;
            data = 2;
            text = "ask";
            drawer.DirectIO(7, ref data, ref text);
            Assert.Equal(1, called);
            Assert.Equal(2, data);
            Assert.Equal("ask", text);
        }
    }
}
