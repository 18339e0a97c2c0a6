/*
 * Interactive test bench for one drawer through a COM cash drawer control object created from a
 * fixed CLSID. The buttons walk the device through Open, Claim, enabling, OpenDrawer, Release and
 * Close, and each step is enabled only after the step before it returned 0. Every call's result
 * and each status update event are appended to txtLog, and closing the window closes the device.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace USBProConfigure
{
	/// <summary>
	/// Interaction logic for TestWindow.xaml
	/// </summary>
	public partial class TestWindow : Window
	{
		/// <summary>
		/// One control object shared by all handlers for the window's lifetime.
		/// </summary>
		OposCashDrawer_CCO.OPOSCashDrawer mDevice;
		string mName;
		bool eventHooked = false;

		public TestWindow(string name)
		{
			mName = name;
			
			// Activator.CreateInstance throws if this COM class is not registered on the machine.
			Type posType = Type.GetTypeFromCLSID(new Guid("CCB90042-B81E-11D2-AB74-0040054C3719"));
			mDevice = (OposCashDrawer_CCO.OPOSCashDrawer)Activator.CreateInstance(posType);
			
			InitializeComponent();

			// Initial state: only Open is available.
			btnCloseDriver.IsEnabled = false;

			BtnOpen.IsEnabled = true;
			BtnClaim.IsEnabled = false;
			BtnRelease.IsEnabled = false;

			BtnOpenDrawer.IsEnabled = false;

			cbxDeviceEnabled.IsEnabled = false;
			cbxDeviceEnabled.IsChecked = false;

			btnProperties.IsEnabled = false;

			Title = "Test - " + mName;
		}

		void AddLog(string msg)
		{
			// No separator is added, so each caller ends its message with "\n".
			txtLog.Text += msg;
		}

		private void BtnOpen_Click(object sender, RoutedEventArgs e)
		{
			// A return of 0 is treated as success here and in every other handler.
			int ret = mDevice.Open(mName);

			AddLog(string.Format("Open() = {0}\n", ret));

			if (ret == 0)
			{
				// Reopening after a close must not hook the handler a second time.
				if (!eventHooked)
				{
					mDevice.StatusUpdateEvent += MDevice_StatusUpdateEvent;
					eventHooked = true;
				}

				BtnOpen.IsEnabled = false;

				btnCloseDriver.IsEnabled = true;
				BtnClaim.IsEnabled = true;
				btnProperties.IsEnabled = true;
				cbxDeviceEnabled.IsEnabled = true;
			}
		}

		private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Closes the device so no claim is left held.
			mDevice.Close();
		}

		private void btnCloseDriver_Click(object sender, RoutedEventArgs e)
		{
			int ret = mDevice.Close();
			
			AddLog(string.Format("Driver Close, result={0}\n", ret));
			
			if (ret == 0)
			{
				// Restores the same control state as after construction, so the sequence can start
				// again from Open.
				btnCloseDriver.IsEnabled = false;

				BtnClaim.IsEnabled = false;
				btnProperties.IsEnabled = false;
				BtnOpen.IsEnabled = true;
				BtnRelease.IsEnabled = false;

				BtnOpenDrawer.IsEnabled = false;

				cbxDeviceEnabled.IsEnabled = false;
				cbxDeviceEnabled.IsChecked = false;
			}
		}

		private void BtnClaim_Click(object sender, RoutedEventArgs e)
		{
			// 1000 is the claim timeout in milliseconds.
			int ret = mDevice.ClaimDevice(1000);

			AddLog(string.Format("Claim() = {0}\n", ret));


			if (ret == 0)
			{
				BtnClaim.IsEnabled = false;
				// OpenDrawer becomes available only if the device was already enabled before the
				// claim.
				BtnOpenDrawer.IsEnabled = mDevice.DeviceEnabled;
				BtnRelease.IsEnabled = true;
			}
		}

		private void BtnOpenDrawer_Click(object sender, RoutedEventArgs e)
		{
			int ret = mDevice.OpenDrawer();

			AddLog(string.Format("OpenDrawer() = {0}\n", ret));
		}

		private void cbxDeviceEnabled_Checked(object sender, RoutedEventArgs e)
		{
			// The service object may refuse the change, so DeviceEnabled is read back and the
			// checkbox is reverted to the actual value.
			mDevice.DeviceEnabled = (cbxDeviceEnabled.IsChecked == true);

			AddLog(string.Format("DeviceEnabled : {0}\n", (cbxDeviceEnabled.IsChecked == true)));

			if (mDevice.DeviceEnabled != cbxDeviceEnabled.IsChecked)
			{
				cbxDeviceEnabled.IsChecked = mDevice.DeviceEnabled;
				AddLog("Reverted DeviceEnabled status due to SO\n");
			}

			BtnOpenDrawer.IsEnabled = mDevice.DeviceEnabled;
		}

		private void BtnRelease_Click(object sender, RoutedEventArgs e)
		{
			int ret = mDevice.ReleaseDevice();

			AddLog(string.Format("Release() = {0}\n", ret));

			if (ret == 0)
			{
				BtnClaim.IsEnabled = true;
				BtnRelease.IsEnabled = false;

				BtnOpenDrawer.IsEnabled = false;
			}
		}

		private void btnProperties_Click(object sender, RoutedEventArgs e)
		{
			AddLog(string.Format("Service Object Version: {0}\n", mDevice.ServiceObjectVersion));
			AddLog("Service Object Desc: " + mDevice.ServiceObjectDescription + "\n");

			string stats = "";
			// RetrieveStatistics fills stats through the ref argument, starting from an empty
			// string.
			mDevice.RetrieveStatistics(ref stats);
			AddLog("Stats: " + stats + "\n");
		}

		void MDevice_StatusUpdateEvent(int Data)
		{
			string status = null;
			// Known codes get readable text; any other value, for example 2002, is logged as
			// "Status : 2002".
			switch (Data)
			{
				case 0:
					status = "Drawer Closed\n";
					break;

				case 1:
					status = "Drawer Open\n";
					break;

				case 2001:
					status = "Drawer Online\n";
					break;

				case 2004:
					status = "Drawer Offline\n";
					break;

				default:
					status = "Status : " + Data.ToString() + "\n";
					break;
			}

			// Dispatcher.Invoke runs AddLog on the window's thread, because WPF controls may only
			// be touched from there and the event is not guaranteed to arrive on it.
			this.Dispatcher.Invoke(new Action(() => { AddLog(status); }));
		}
	}
}
