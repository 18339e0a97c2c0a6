/*
 * Maps one cash drawer service-object entry under HKLM to an object. The constructor loads Port
 * and the log settings from the drawer's subkey, Save writes them back with fixed descriptive
 * values, Delete removes the subkey, and GetDrawers builds a Drawer for each subkey whose default
 * value names the USBPro service object. Nothing reaches the registry until Save is called.
 */
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace USBProConfigure
{
	public class Drawer
	{
		const string RegKey_CashDrawerServiceObjects = @"SOFTWARE\OLEforRetail\ServiceOPOS\CashDrawer";
		const string RegKey_ServiceObject = "APGUSBPro.OPOS.Cashdrawer.so";

		const string RegName_COMPort = "Port";
		const string RegName_LogPath = "LogPath";
		const string RegName_LogPathDisabled = "LogPathDisabled";

		const string DrawerName = "USBPro";
		const string DrawerNameProLite = "USBProLite";

		public string Name
		{
			get;
			protected set;
		}

		public string COMPort
		{
			get;
			set;
		}

		/// <summary>
		/// For example, LogEnabled true with LogLocation "C:\Logs" gives "Enabled, C:\Logs".
		/// </summary>
		public string LogString
		{
			get
			{
				if (LogEnabled)
				{
					return "Enabled, " + LogLocation;
				}
				else
				{
					return "{Disabled}";
				}
			}
		}

		public bool LogEnabled
		{
			get;
			set;
		}

		public string LogLocation
		{
			get;
			set;
		}

		/// <summary>
		/// If the subkey does not exist, every property except Name keeps its default: COMPort and
		/// LogLocation null, LogEnabled false.
		/// </summary>
		public Drawer(string name)
		{
			Name = name;

			RegistryKey key = Registry.LocalMachine.OpenSubKey(RegKey_CashDrawerServiceObjects + @"\" + Name);

			if (key != null)
			{
				COMPort = key.GetValue(RegName_COMPort) as string;
				// A key without a Port value leaves COMPort null too.
				COMPort = COMPort?.Trim();

				// Logging state is encoded by which value exists: LogPath means enabled; otherwise
				// LogPathDisabled holds the remembered folder, which may also be absent.
				LogLocation = key.GetValue(RegName_LogPath) as string;
				if (LogLocation == null)
				{
					LogEnabled = false;

					LogLocation = key.GetValue(RegName_LogPathDisabled) as string;
				}
				else
				{
					LogEnabled = true;
				}

				key.Close();
			}
		}

		public void Save()
		{
			// CreateSubKey opens or creates the key, so Save both adds new drawers and updates
			// existing ones; the default value links the entry to the service object.
			RegistryKey key = Registry.LocalMachine.CreateSubKey(RegKey_CashDrawerServiceObjects + @"\" + Name);
			key.SetValue("", RegKey_ServiceObject);

			key.SetValue(RegName_COMPort, COMPort.Trim());
			key.SetValue("Service", "OposCashDrawerUSBPro.dll");
			key.SetValue("Description", "RENLAVIO Cashdrawer USBPro OPOS Driver");
			// Written on the first save only and kept on later saves.
			if (key.GetValueNames().Contains("InstallDate") == false)
				key.SetValue("InstallDate", DateTime.Now.ToShortDateString());
			key.SetValue("Version", Assembly.GetExecutingAssembly().GetName().Version.ToString());
			key.SetValue("ServiceVersion", Assembly.GetExecutingAssembly().GetName().Version.ToString());
			key.SetValue("DeviceName", "RENLAVIO Cashdrawer USBPro");

			// At most one of LogPath and LogPathDisabled remains afterwards, matching how the
			// constructor decodes them; DeleteValue with false ignores an absent value.
			if (LogEnabled)
			{
				key.SetValue(RegName_LogPath, LogLocation);
				key.DeleteValue(RegName_LogPathDisabled, false);
			}
			else
			{
				if (LogLocation != null)
				{
					key.SetValue(RegName_LogPathDisabled, LogLocation);
				}

				key.DeleteValue(RegName_LogPath, false);
			}

			key.Close();
		}

		public static void Delete(string Name)
		{
			RegistryKey rootKey = Registry.LocalMachine.CreateSubKey(RegKey_CashDrawerServiceObjects, true);

			// Passing false means a missing name is not an error.
			rootKey.DeleteSubKeyTree(Name, false);
			rootKey.Close();
		}

		public static IEnumerable<Drawer> GetDrawers()
		{
			List<Drawer> drawers = new List<Drawer>();
			RegistryKey key = Registry.LocalMachine.CreateSubKey(RegKey_CashDrawerServiceObjects, true);
			foreach (string drawerName in key.GetSubKeyNames())
			{
				RegistryKey drawerKey = key.OpenSubKey(drawerName ?? "");
				string value = drawerKey.GetValue("") as string;
				drawerKey.Close();
				if (value != null)
				{
					// Matching is by substring: "APGUSBPro.OPOS.Cashdrawer.so", which Save writes,
					// contains "USBPro" but not "USBProLite", so such entries are kept while Lite
					// entries are skipped.
					if (value.Contains(DrawerName) && !value.Contains(DrawerNameProLite))
					{
						Drawer drawer = new Drawer(drawerName);
						drawers.Add(drawer);
					}
				}
			}
			key.Close();

			return drawers.AsEnumerable();
		}
	}
}
