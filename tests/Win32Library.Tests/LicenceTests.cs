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
	}
}
