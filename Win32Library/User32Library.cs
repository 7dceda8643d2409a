using System;
using System.Runtime.InteropServices;

namespace Win32Library
{
	public class User32Library
	{
		[DllImport("user32.dll")]
		public static extern bool SetForegroundWindow(IntPtr hWnd);
	}
}
