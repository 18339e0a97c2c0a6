/*
 * Modal picker that lists detected cash drawer HID devices by the decimal serial strings from
 * USBProCashDrawerComm.FindPossibleHidDrawers and returns the chosen entry through selectedPort
 * with DialogResult true.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

using USBProConfigure;

namespace BrileDex.MfgFramework
{
	/// <summary>
	/// Interaction logic for ComPortSelector.xaml
	/// </summary>
	public partial class ComPortSelector : Window
	{
		/// <summary>
		/// Set only by OK; stays null after Cancel.
		/// </summary>
		public string selectedPort;
		
		public ComPortSelector(String portName)
		{
			InitializeComponent();
			
			PopulatePorts();
			
			buttonOK.IsEnabled = false;

			// Preselects the entry equal to portName; a null portName matches nothing, and among
			// duplicate entries the last match wins.
			for (int i = 0; i < listBox.Items.Count; i++)
			{
				if (portName == listBox.Items[i].ToString())
				{
					listBox.SelectedIndex = i;
				}
			}
		}
		
		private void PopulatePorts()
		{
			List<string> allPorts = USBProCashDrawerComm.FindPossibleHidDrawers();
			
			listBox.Items.Clear();
			
			foreach (String p in allPorts)
			{
				listBox.Items.Add(p);
			}
		}

		private void listBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			// OK is enabled only while SelectedIndex is 0 or more, which buttonOK_Click relies on
			// when it indexes Items.
			buttonOK.IsEnabled = (listBox.SelectedIndex >= 0);
		}

		private void buttonOK_Click(object sender, RoutedEventArgs e)
		{
			selectedPort = listBox.Items[listBox.SelectedIndex].ToString();
			
			DialogResult = true;
			Close();
		}

		private void buttonCancel_Click(object sender, RoutedEventArgs e)
		{
			DialogResult = false;
			Close();
		}

		private void buttonRefresh_Click(object sender, RoutedEventArgs e)
		{
			PopulatePorts();
		}
	}
}
