/*
 * Edit dialog for one Drawer: LoadItems copies its properties into the controls, OK copies them
 * back through SyncItemsToDrawer and returns DialogResult true, and Cancel closes without touching
 * the Drawer. Only the in-memory object changes; nothing here calls Drawer.Save.
 */
using System.Windows;
using System.Windows.Input;
using BrileDex.MfgFramework;

namespace USBProConfigure
{
	/// <summary>
	/// Interaction logic for EditDrawerWindow.xaml
	/// </summary>
	public partial class EditDrawerWindow : Window
	{
		Drawer mDrawer;

		public EditDrawerWindow(Drawer drawer)
		{
			mDrawer = drawer;
			InitializeComponent();

			LoadItems();
		}

		private void LoadItems()
		{
			txtName.Text = mDrawer.Name;

			txtComPort.Text = mDrawer.COMPort;

			cbxLogEnabled.IsChecked = mDrawer.LogEnabled;
			txtLogPath.Text = mDrawer.LogLocation;
			// Called directly so the path box's enabled state matches the checkbox whether or not
			// setting IsChecked raised an event.
			cbxLogEnabled_Checked(null, null);
		}

		private void SyncItemsToDrawer()
		{
			mDrawer.COMPort = txtComPort.Text;

			// An indeterminate checkbox counts as disabled.
			mDrawer.LogEnabled = cbxLogEnabled.IsChecked.GetValueOrDefault(false);
			mDrawer.LogLocation = txtLogPath.Text;
		}

		private void cbxLogEnabled_Checked(object sender, RoutedEventArgs e)
		{
			txtLogPath.IsEnabled = cbxLogEnabled.IsChecked.GetValueOrDefault(false);
		}

		private void btnCancel_Click(object sender, RoutedEventArgs e)
		{
			Close();
		}

		private void btnOK_Click(object sender, RoutedEventArgs e)
		{
			SyncItemsToDrawer();

			DialogResult = true;
			Close();
		}

		private void txtComPort_MouseDoubleClick(object sender, MouseButtonEventArgs e)
		{
			// Passing null means no entry is preselected; the text changes only when the picker
			// returns true.
			ComPortSelector csSelector = new ComPortSelector(null);
			csSelector.Owner = this;
			if (csSelector.ShowDialog().GetValueOrDefault(false))
			{
				txtComPort.Text = csSelector.selectedPort;
			}
		}

		private void txtLogPath_MouseDoubleClick(object sender, MouseButtonEventArgs e)
		{
			System.Windows.Forms.FolderBrowserDialog logFolderDialog = new System.Windows.Forms.FolderBrowserDialog();
			logFolderDialog.Description = "Select Folder to save Diagnostic Logs";
			// The folder dialog opens at the path currently in the text box.
			logFolderDialog.SelectedPath = txtLogPath.Text;

			if (logFolderDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				txtLogPath.Text = logFolderDialog.SelectedPath;
			}
		}
	}
}
