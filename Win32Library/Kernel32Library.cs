using System.Runtime.InteropServices;
using System.Text;

namespace Win32Library
{
	public class Kernel32Library
	{
		[DllImport("kernel32.dll")]
		public static extern int GetPrivateProfileString(string section, string key, string defaultValue,
			StringBuilder returnedString, int size, string fileName);
	}
}
