/*
 * Turns on visual styles for a Windows Forms app in two ways. Manifest writes a manifest declaring
 * a dependency on Common Controls 6.0 when none sits next to the running executable, and FormLoad
 * switches button-type controls on a form, including nested ones, to FlatStyle.System so the OS
 * draws them. Manifest sets fileName and executableName before CreateManifest reads them.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Reflection;
namespace Win32Library
{
	public sealed class WinXpStyle 
	{ 
		private static string fileName; 
		private static string executableName; 
		private WinXpStyle() 
		{} 

		public static void Manifest(string ExeFile) 
		{ 
			executableName = ExeFile; 
			fileName = executableName + ".exe.manifest"; 
			// The check uses Application.ExecutablePath, while the file written is ExeFile plus
			// ".exe.manifest" relative to the current directory, so both name the same file only
			// when ExeFile is the executable path without ".exe".
			if (!File.Exists(Application.ExecutablePath + ".manifest")) 
				CreateManifest(); 
		} 

		private static void CreateManifest() 
		{ 

			// AppendText adds to an existing file rather than replacing it.
			StreamWriter sw = File.AppendText(fileName); 

			try 
			{ 

				sw.WriteLine("<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?>"); 
				sw.WriteLine("<assembly xmlns=\"urn:schemas-microsoft-com:asm.v1\" manifestVersion=\"1.0\">"); 
				string version = Assembly.GetExecutingAssembly().GetName().Version.ToString(); 
				sw.WriteLine("<assemblyIdentity  version=\"" + version + "\" processorArchitecture=\"X86\""); 
				sw.WriteLine("name=\"Microsoft." + executableName + "." + executableName + "\""); 
				sw.WriteLine(" type=\"win32\"/>"); 
				sw.WriteLine("<description>.NET control deployment tool</description>"); 
				sw.WriteLine("<dependency>"); 
				sw.WriteLine("<dependentAssembly>"); 
				sw.WriteLine("<assemblyIdentity type=\"win32\" name=\"Microsoft.Windows.Common-Controls\" version=\"6.0.0.0\" processorArchitecture=\"X86\" publicKeyToken=\"6595b64144ccf1df\" language=\"*\"/>"); 
				sw.WriteLine("</dependentAssembly>"); 
				sw.WriteLine("</dependency>"); 
				sw.WriteLine("</assembly>"); 

			} 
			catch (Exception e) 
			{ 
				// Write errors go to the console and are not rethrown; finally still closes the
				// writer.
				Console.WriteLine(e.Message); 
			} 
			finally 
			{ 
				sw.Close(); 
			} 

		} 


		private static void RecursivelyFormatForWinXP(Control control) 
		{ 
			for (int index = 0; index < control.Controls.Count; index++) 
			{ 
				// Only controls whose immediate base class is ButtonBase match, so Button
				// qualifies but a class derived from Button does not.
				if (control.Controls[index].GetType().BaseType == typeof(ButtonBase)) 

				{ 
					((ButtonBase)control.Controls[index]).FlatStyle = FlatStyle.System; 
				} 
				if (control.Controls.Count > 0) 
				{ 
					RecursivelyFormatForWinXP(control.Controls[index]); 
				} 
			} 
		} 


		public static void FormLoad(object sender, EventArgs e, Form thisForm) 
		{ 

			// Runs only when major > 4 and minor > 0: version 5.1 passes, while 5.0 and 6.0 do
			// not.
			if (Environment.OSVersion.Version.Major > 4 & Environment.OSVersion.Version.Minor > 0) 
			{ 
				for (int index = 0; index < thisForm.Controls.Count; index++) 
				{ 
					if (thisForm.Controls[index].GetType().BaseType == typeof(ButtonBase)) 

					{ 
						((ButtonBase)thisForm.Controls[index]).FlatStyle = FlatStyle.System; 
					} 
					RecursivelyFormatForWinXP(thisForm.Controls[index]); 
				} 
			} 
		} 
	} 
}
