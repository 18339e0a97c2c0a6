/*
 * Main window listing the registered drawers, with buttons to add, edit, delete and test one. Add
 * and edit both go through EditAndSave, which saves only when the edit dialog returns true and
 * then reloads the list. Edit, delete and test do nothing when no row is selected.
 */
using System.Windows;

namespace USBProConfigure
{
	/// <summary>
	/// Interaction logic for MainWindow.xaml
	/// </summary>
	public partial class MainWindow : Window
	{
		public MainWindow()
		{
			InitializeComponent();

			LoadDrawers();
		}

		private void LoadDrawers()
		{
			lvDrawers.ItemsSource = Drawer.GetDrawers();
		}

		private void btnAdd_Click(object sender, RoutedEventArgs e)
		{
			AddWindow addWindow = new AddWindow(Drawer.GetDrawers());
			addWindow.Owner = this;
			// A dialog closed without a result gives null, which counts as cancel.
			if (addWindow.ShowDialog().GetValueOrDefault(false))
			{
				EditAndSave(new Drawer(addWindow.DrawerName));
			}
		}

		private void btnEdit_Click(object sender, RoutedEventArgs e)
		{
			Drawer drawer = lvDrawers.SelectedItem as Drawer;
			if (drawer != null)
			{
				EditAndSave(drawer);
			}
		}

		private void EditAndSave(Drawer drawer)
		{
			EditDrawerWindow editWindow = new EditDrawerWindow(drawer);
			editWindow.Owner = this;
			if (editWindow.ShowDialog().GetValueOrDefault(false))
			{
				drawer.Save();
				LoadDrawers();
			}
		}

		private void btnDelete_Click(object sender, RoutedEventArgs e)
		{
			Drawer drawer = lvDrawers.SelectedItem as Drawer;
			if (drawer != null)
			{
				// Deletes by name, then rebuilds the whole list rather than removing the one item.
				Drawer.Delete(drawer.Name);
				LoadDrawers();
			}
		}

		private void btnTest_Click(object sender, RoutedEventArgs e)
		{
			Drawer drawer = lvDrawers.SelectedItem as Drawer;
			if (drawer != null)
			{
				TestWindow testWindow = new TestWindow(drawer.Name);
				testWindow.Owner = this;
				testWindow.ShowDialog();
			}
		}
	}
}
