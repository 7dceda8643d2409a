/*
 * Exposes the User32 MessageBeep function for callers to invoke directly.
 */
using System.Runtime.InteropServices;

namespace Win32Library
{
	public class Player
	{
		[DllImport ("User32.dll")]
		public static extern bool MessageBeep ( uint soundtype );
	}
}
