/*
 * Wraps two native sound calls: Beep from kernel32 plays a tone, and Play hands a sound file to
 * winmm's PlaySound.
 */
using System;
using System.Runtime.InteropServices;

namespace Win32Library
{
	public class Beeper
	{
		[DllImport("kernel32.dll")]
		public static extern bool Beep(int freq, int dur);
		[DllImport("winmm.dll", CharSet = CharSet.Auto)]
		private static extern bool PlaySound(string pszSound, IntPtr hmod, uint fdwSound);
		public static bool Play(string file)
		{
			return PlaySound(file, IntPtr.Zero, 0x00020000);
		}

	}
}
