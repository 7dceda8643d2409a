using System;
using Win32Library;
using Xunit;

namespace Win32Library.Tests
{
	public class LicenceTests
	{
		// Main's licence check: a period below 1 and a licence shorter than 10 characters is the
		// unregistered branch that shows the register dialog.
		[Fact]
		public void LicenceServerRefusesSoMainTakesTheUnregisteredBranch()
		{
			GetVol vol = new GetVol();
			Assert.True(vol.CheckReg() < 1);
			Assert.True(vol.GetLicense().Length < 10);
			Assert.False(vol.SetLicense("ABCDEFGHIJKL"));
		}

		[Fact]
		public void VolumeSerialComesFromThisMachine()
		{
			string serial = new GetVol().GetVolumeSerial("C");
			Assert.NotEqual("0", serial);
			Assert.Equal(serial, new GetVol().GetVolumeSerial("D"));
			Assert.True(Player.MessageBeep(0));
		}

		// The news date parser's zone table: the machine's zones keep their daylight time.
		[Fact]
		public void TimeZonesHaveTheirDaylightTime()
		{
			Win32TimeZone newYork = null;
			foreach (Win32TimeZone zone in new TimeZones().GetTimeZones())
			{
				if (zone.DaylightAbbreviation == "EDT")
				{
					newYork = zone;
				}
			}
			Assert.NotNull(newYork);
			Assert.Equal(TimeSpan.FromHours(-4), newYork.GetUtcOffset(new DateTime(2026, 7, 1)));
			Assert.Equal(TimeSpan.FromHours(-5), newYork.GetUtcOffset(new DateTime(2026, 12, 1)));
			Assert.Equal(new DateTime(2026, 3, 8, 2, 0, 0), newYork.GetDaylightChanges(2026).Start);
		}
	}
}
