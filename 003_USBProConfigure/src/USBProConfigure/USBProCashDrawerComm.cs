using HidSharp;
using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Management;
using System.Threading;

namespace USBProConfigure
{
	class USBProCashDrawerComm : IDisposable
	{
		SerialPort mSP;

		// Constants
		const int USB_VID_RENLAVIO = 0x07c5;
		const int USB_PID_Cashdrawer = 0x0500;

		//  Constructor
		internal USBProCashDrawerComm(string comPort)
		{
			 mSP = new SerialPort(comPort, 9600, Parity.None, 8, StopBits.One);
		}

		internal bool isCashdrawerPresent()
		{
			// Probe sent to the port. A present drawer answers with four bytes ending 00 00 0F,
			// and the first byte is 0x14 or 0x10.
			byte[] cmd = { 0x1D, 0x61 };

			// A short read timeout keeps a silent port from stalling the probe. The timeout
			// exception is swallowed in the loop.
			mSP.ReadTimeout = 100;

			try
			{
				// If the port is busy or gone, the drawer counts as absent.
				mSP.Open();
			}
			catch
			{
				return false;
			}

			bool retVal = false;

			//  Do this twice...if it fails the first time, then the second time, it seems
			//  to pick up the Cash Drawer.
			for (int x = 0; x < 2; x++)
			{
				try
				{
					mSP.BaseStream.Flush();

					byte[] rsp = new byte[4];
					mSP.Write(cmd, 0, cmd.Length);

					System.Threading.Thread.Sleep(250);

					// A short read or any other reply counts as a miss, and the probe is tried
					// again.
					if (mSP.Read(rsp, 0, rsp.Length) ==  4 && rsp[1] == 0x00 && rsp[2] == 0x00 && rsp[3] == 0x0f)
					{
						if (rsp[0] == 0x14 || rsp[0] == 0x10)
						{
							retVal = true;
							break;
						}
					}
				}
				catch
				{
				}
			}

			mSP.Close();

			return retVal;
		}

		internal static List<string> FindPossibleHidDrawers()
		{
			IEnumerable<HidDevice> HidDevices = DeviceList.Local.GetHidDevices(USB_VID_RENLAVIO, USB_PID_Cashdrawer);
			List<string> serialNums = new List<string>();

			foreach (HidDevice device in HidDevices)
			{
				// The first four characters of the serial number are skipped, and the rest is read
				// as one hex byte. For example, "0000" followed by "1A" gives "26". Anything over
				// two hex digits makes byte.Parse throw.
				string serialNumHex = device.GetSerialNumber().Substring(4);
				string serialNumDecimal = byte.Parse(serialNumHex, System.Globalization.NumberStyles.HexNumber).ToString();

				serialNums.Add(serialNumDecimal);
			}

			// The sort is by string, so "10" comes before "9".
			serialNums.Sort();

			return serialNums;
		}

		//
		//  We can't just search the Registry to find which ports have drawers, because they might not be present.
		//  So, we have to search Windows itself to find the Serial Ports on the system with the USBPro USB VID, and
		//  PID
		//
		internal static List<String> FindPossibleDrawerSerialPorts()
		{
			List<String> retVal = new List<string>();

			String searchString = "VID_067B&PID_23D3";

			//  First search the Device Management subsystem of the Windows Management Environment (WMI)
			//  to see if there are any Virtual Serial ports that use the RENLAVIO path.  This will find BOTH
			//  present and non-present virtual serial ports.
			try
			{
				using (ManagementObjectSearcher searcher = new ManagementObjectSearcher("root\\WMI", "SELECT * FROM MSSerial_PortName"))
				using (ManagementObjectCollection ports = searcher.Get())
				foreach (ManagementObject queryObj in ports)
				{
					// Inactive ports are skipped, so only present ports are probed.
					Boolean active = (System.Boolean)queryObj["Active"];  //  Active ports only
					String instanceName = (System.String)queryObj["InstanceName"];
					String portName = (System.String)queryObj["PortName"];

					if (active && instanceName.Contains(searchString))
					{
						retVal.Add(portName);
					}
				}
			}
			catch (ManagementException)
			{
			}

			return retVal;
		}

		internal static List<String> FindDrawers()
		{
			List<String> cashdrawerPorts = new List<string>();

			//  First, get a list of Virtual Serial Ports installed in the Windows OS installation.
			//  The advantage of this is that we don't have to ping each serial port on the system, 
			//  assuming any serial ports are even present.  This step might return some serial ports
			//  that are not actually present.
			List<string> serialPorts = FindPossibleDrawerSerialPorts();

			List<Thread> threadList = new List<Thread>();

			foreach (string port in serialPorts)
			{
				// Each port gets its own thread so the 250 ms waits run in parallel, not one after
				// another.
				Thread thread = new Thread(
				() =>
				{
					USBProCashDrawerComm comm = new USBProCashDrawerComm(port);

					if (comm.isCashdrawerPresent())
					{
						// Probe threads add to a shared list, so adds are locked. The order of the
						// results depends on which thread finishes first.
						lock (cashdrawerPorts)
						{
							cashdrawerPorts.Add(port);
						}
					}

					comm.Dispose();
				});

				threadList.Add(thread);
			}

			foreach (Thread thread in threadList)
			{
				thread.Start();
			}

			foreach (Thread thread in threadList)
			{
				// Returns only after every probe is done.
				thread.Join();
			}

			return cashdrawerPorts;
		}

		public void Dispose()
		{
			mSP.Dispose();
		}
	}
}
