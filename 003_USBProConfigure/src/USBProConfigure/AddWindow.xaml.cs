/*
 * Modal prompt for a new drawer name, prefilled with "ProDrawer" and selected so typing replaces
 * it; a non-empty name comes back through DrawerName with DialogResult true.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace USBProConfigure
{
	/// <summary>
	/// Interaction logic for AddWindow.xaml
	/// </summary>
	public partial class AddWindow : Window
	{
		public AddWindow(IEnumerable<Drawer> allDrawers)
		{
			InitializeComponent();

			txtName.Text = "ProDrawer";
			txtName.SelectAll();
			txtName.Focus();
		}

		public string DrawerName
		{
			get;
			protected set;
		}

		private void OK_Click(object sender, RoutedEventArgs e)
		{
			// Only the empty string is refused; whitespace-only names pass.
			if (txtName.Text.Length > 0)
			{
				DrawerName = txtName.Text;

				DialogResult = true;

				Close();
			}
			else
			{
				MessageBox.Show("Invalid Name");
			}
		}

		private void Cancel_Click(object sender, RoutedEventArgs e)
		{
			// DialogResult is left unset, so ShowDialog returns false.
			Close();
		}
	}
}
