// Start of the Outlook stand-in: installs it as the program looks for Outlook, by writing the App
// Paths key of OUTLOOK.EXE (HKLM, in Mono's registry files), and makes the store (see Store.cs).
using System;
using System.IO;
using Microsoft.Office.Interop.Outlook.StandIn;
using Microsoft.Win32;

namespace Microsoft.Office.Interop.Outlook
{
	internal static class Install
	{
		private static void Main()
		{
			string exe = typeof(Install).Assembly.Location;
			using (RegistryKey key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\OUTLOOK.EXE"))
			{
				key.SetValue("", exe);
				key.SetValue("Path", Path.GetDirectoryName(exe));
			}
			Console.WriteLine("Outlook stand-in installed; store: " + Store.Stores()[0]);
		}
	}
}
