using System.Linq;
using System.Windows;
using BrileDex.MfgFramework;

namespace USBProConfigure
{
	/// <summary>
	/// Interaction logic for App.xaml
	/// </summary>
	public partial class App : Application
	{
		private void Application_Startup(object sender, StartupEventArgs e)
		{
			//  If we put the commandline option "/automaticsetup" on the Configuration Tool, it
			//  won't actually listen for user events, etc., it'll just silently install the 
			//  Service Object if it's not present for this computer, and then exit.
			if (e.Args != null && e.Args.Length > 0 && e.Args[0] == "/automaticsetup")
			{
				AutomaticSetup();

				// Shuts down before StartupUri's main window is used, so no UI appears.
				Shutdown(0);
			}
		}

		/// <summary>
		/// If the OLE Drawer wasn't installed for some reason, we would like for it to be installed the
		/// next time the application is run.  This routine allows for that.
		/// </summary>
		internal static void AutomaticSetup()
		{
			// Adds an entry only when no USBPro drawer is registered. Existing entries are never
			// changed.
			if (Drawer.GetDrawers().Count() == 0)
			{
				Drawer newDrawer = new Drawer("RENLAVIO_USBPro_Default");
				// Save calls Trim on COMPort, so it must not be null.
				newDrawer.COMPort = "";

				newDrawer.Save();
			}
		}
	}
}
