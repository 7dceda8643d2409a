using System.Runtime.InteropServices;

namespace Win32Library
{
	public class Beeper
	{
		[DllImport("kernel32.dll")]
		public static extern bool Beep(int freq, int dur);
		[DllImport("kernel32.dll")] 
		public static extern bool Play(string file);

	}
}
