/*
 * Reads the C drive's volume serial number and ties license checks to it through
 * VPLicenseCheckClass. GetVolumeSerial appends ":\" to a drive letter and returns the serial as a
 * decimal string. The license methods each create a fresh VPLicenseCheckClass and append that
 * serial to a prefix or value before checking or converting. SetLicense stores the trimmed key and
 * then runs the same check as CheckReg().
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using JalrolioLicense;

namespace Win32Library
{
	public class GetVol
	{
		[DllImport("kernel32.dll")] 
		private static extern long GetVolumeInformation( 
			string PathName, 
			StringBuilder VolumeNameBuffer,
			UInt32 VolumeNameSize, 
			ref UInt32 VolumeSerialNumber,
			ref UInt32 MaximumComponentLength, 
			ref UInt32 FileSystemFlags, 
			StringBuilder FileSystemNameBuffer, 
			UInt32 FileSystemNameSize );

		public string GetVolumeSerial(string strDriveLetter)
		{
			UInt32 serNum = 0;
			UInt32 maxCompLen=0;
			StringBuilder VolLabel = new StringBuilder(256);	// Label
			UInt32  VolFlags=0;
			StringBuilder FSName = new StringBuilder(256);	// File System Name
			strDriveLetter = strDriveLetter + @":\";
			long Ret = GetVolumeInformation(strDriveLetter, VolLabel, (UInt32)VolLabel.Capacity, 
				ref serNum,	ref maxCompLen,	ref VolFlags, FSName, (UInt32)FSName.Capacity);

			// The UInt32 serial is printed unsigned, so 0x1A2B3C4D gives "439041101".
			return Convert.ToString(serNum);
		}

		public string GetLicense()
		{
			VPLicenseCheckClass licenseData = new VPLicenseCheckClass();
			return licenseData.GetLicense();
		}
		public bool SetLicense(string keyval)
		{
			VPLicenseCheckClass licenseData = new VPLicenseCheckClass();
			string val;
			val = keyval.Trim().ToString();
			licenseData.SetLicense(ref val);
			string key = "A1" + GetVolumeSerial("C");
			int RetVal = licenseData.CheckReg(ref key);
			// Any check result above -7 counts as success, so -6 returns true and -7 returns
			// false.
			if (RetVal > -7)
			{
				return true;
			}
			return false;
		}

		public string SerialToKey(string val)
		{
			VPLicenseCheckClass licenseData = new VPLicenseCheckClass();
			string key = val + GetVolumeSerial("C");
			// Passed by reference as false to SerialToKey.
			bool needemptystring = false;
			return licenseData.SerialToKey(ref key, ref needemptystring);
		}

		private static bool isDate(string testdate) 
		{
			try 
			{
				DateTime dDate = DateTime.Parse(testdate);
				return true;
			}
			catch 
			{
				return false;
			}

		}

		public int CheckReg()
		{
			VPLicenseCheckClass licenseData = new VPLicenseCheckClass();
			string key = "A1" + GetVolumeSerial("C");
			return licenseData.CheckReg(ref key);
		}

		public int CheckReg(string prodcode)
		{
			GetVol mine = new GetVol();
			string SerNum = mine.GetVolumeSerial("C");

			return mine.CheckReg(SerNum);
		}
	}
}
