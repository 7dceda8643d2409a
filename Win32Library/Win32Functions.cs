using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using Microsoft.Win32;

namespace Win32Library
{
	/// <summary>
	/// Shell, drive, drawing and memory helpers used across the program.
	/// </summary>
	public class Win32Functions
	{
		public enum DriveTypes
		{
			DRIVE_UNKNOWN = 0,
			DRIVE_NO_ROOT_DIR = 1,
			DRIVE_REMOVABLE = 2,
			DRIVE_FIXED = 3,
			DRIVE_REMOTE = 4,
			DRIVE_CDROM = 5,
			DRIVE_RAMDISK = 6
		}

		/// <summary>Width in pixels of a string as drawn, trailing spaces included.</summary>
		public static int MeasureDisplayStringWidth(Graphics graphics, string text, Font font)
		{
			if (text == null || text.Length == 0)
			{
				return 0;
			}
			StringFormat format = new StringFormat(StringFormat.GenericTypographic);
			format.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces;
			format.SetMeasurableCharacterRanges(new CharacterRange[] { new CharacterRange(0, text.Length) });
			RectangleF layout = new RectangleF(0, 0, 10000, 1000);
			Region[] regions = graphics.MeasureCharacterRanges(text, font, layout, format);
			RectangleF bounds = regions[0].GetBounds(graphics);
			return (int)(bounds.Right + 1.0f);
		}

		/// <summary>The registered type name of an extension such as ".doc"; null when none is registered.</summary>
		public static string GetExtensionType(string extension)
		{
			string progId = ReadClassValue(extension, "");
			return progId == null ? null : ReadClassValue(progId, "");
		}

		/// <summary>The icon of a file or folder; zero when it has none.</summary>
		public static IntPtr GetIconHandle(string path, bool smallIcon, bool openIcon)
		{
			if (File.Exists(path))
			{
				return GetHandle(Icon.ExtractAssociatedIcon(path), smallIcon);
			}
			return IntPtr.Zero;
		}

		/// <summary>The icon registered for an extension; zero when none is registered.</summary>
		public static IntPtr GetIconHandleFromExt(string extension, bool smallIcon, bool openIcon)
		{
			string progId = ReadClassValue(extension, "");
			string iconFile = progId == null ? null : ReadClassValue(progId + "\\DefaultIcon", "");
			if (iconFile != null && iconFile.IndexOf(',') > 0)
			{
				iconFile = iconFile.Substring(0, iconFile.LastIndexOf(','));
			}
			return iconFile == null ? IntPtr.Zero : GetIconHandle(iconFile.Trim('"'), smallIcon, openIcon);
		}

		/// <summary>Shows the shell's Open With dialog for a file.</summary>
		public static int ShowOpenWithDialog(string path)
		{
			Process.Start("rundll32.exe", "shell32.dll,OpenAs_RunDLL " + path);
			return 0;
		}

		public static DriveTypes GetTypeOfDrive(string root)
		{
			try
			{
				return (DriveTypes)(int)new DriveInfo(root).DriveType;
			}
			catch (ArgumentException)
			{
				return DriveTypes.DRIVE_NO_ROOT_DIR;
			}
		}

		private static string ReadClassValue(string keyName, string valueName)
		{
			using (RegistryKey key = Registry.ClassesRoot.OpenSubKey(keyName))
			{
				return key == null ? null : key.GetValue(valueName) as string;
			}
		}

		private static IntPtr GetHandle(Icon icon, bool smallIcon)
		{
			if (icon == null)
			{
				return IntPtr.Zero;
			}
			return smallIcon ? new Icon(icon, 16, 16).Handle : icon.Handle;
		}
	}
}
