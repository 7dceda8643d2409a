// Stand-in for the licence server's client class JalrolioLicense.VPLicenseCheckClass (a COM server that
// is not to be had). It always refuses: there is no licence, no key is made, and every check
// returns a period that every caller reads as unlicensed (below 1 for Main, at or below -7 for
// GetVol.SetLicense).
namespace JalrolioLicense
{
	public class VPLicenseCheckClass
	{
		public string GetLicense()
		{
			return "";
		}

		public void SetLicense(ref string license)
		{
		}

		public int CheckReg(ref string key)
		{
			return -30;
		}

		public string SerialToKey(ref string serial, ref bool needEmptyString)
		{
			return "";
		}
	}
}
