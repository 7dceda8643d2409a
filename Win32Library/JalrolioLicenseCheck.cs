using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;

namespace Win32Library
{
	/// <summary>
	/// Jalrolio License Check
	/// </summary>
	public class JalrolioLicenseCheck
	{

		private SymmetricAlgorithm encCP;

		/// <summary>
		/// Default constructor
		/// </summary>
		public JalrolioLicenseCheck()
		{
			encCP = new RijndaelManaged();
		}

		/// <summary>
		/// Set the license to the date
		/// </summary>
		public void VPSetLicense( DateTime licdate, JalrolioLicenseType lt)
		{
			try
			{
				//right now only works for trial type
				string datestr = Encrypt( licdate.ToString() );
				JalrolioLicense.VPLicenseCheckClass lc = new JalrolioLicense.VPLicenseCheckClass();
				lc.SetLicense( ref datestr );
			}
			catch ( Exception )
			{
				//ignore errors
			}
		}

		/// <summary>
		/// Check the local system to see if machine has a valid license.
		/// If the license value does not exist, the return value is false
		/// If the license value = start, a trial license is created and true is returned
		/// If the license value contains a date, the date is examined. If this is >14 days, false is returned, if < 15 days, true is returned
		/// </summary>
		public bool CheckLicense()
		{
			try
			{
				JalrolioLicense.VPLicenseCheckClass lc = new JalrolioLicense.VPLicenseCheckClass();

				//read license key
				string lic = lc.GetLicense();
				if ( lic == null || lic.Trim().Length == 0 || lic.ToUpper().Equals("NONE") || lic.ToUpper().Equals("NO LICENSE") )
				{
					return false;
				}
				else if ( lic.ToUpper().Equals("START") )
				{
					//create new trial license
					DateTime dt = DateTime.Now;
					string datesr = dt.ToString();
					string encryptd = Encrypt( datesr );
					lc.SetLicense( ref encryptd );

					return true;
				}
				else
				{
					//decrypt the license
					string licclear = null;
					DateTime licdate;
					
					try
					{
						licclear = Decrypt(lic);
						licdate = DateTime.Parse( licclear );
						TimeSpan ts = DateTime.Now.Subtract( licdate );
						if ( ts.Days < 15 )
						{
							return true;
						}
						else
							return false;
					}
					catch	
					{
						//decryption error
						return false;
					}

				}


			}
			catch ( Exception x )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error checking for license through jalrolio license check", x );
				//since our program is already up and running, and we don't know how long
				//the license check will continue to give errors, we don't want to just 
				//shut down the whole program - throw this exception and let
				//mplusframework decide what to do
				throw x;
			}

		}

		/// <summary>
		/// If the license is a demo, get the number of days left in the license
		/// If the machine doesnt have a license, return -2
		/// If the license has expired or cannot be read, return -1
		/// If license is a trial, return the number of days left before license expires
		/// </summary>
		/// <returns></returns>
		public int GetDaysLeft()
		{
			try
			{
				JalrolioLicense.VPLicenseCheckClass lc = new JalrolioLicense.VPLicenseCheckClass();

				//read license key
				string lic = lc.GetLicense();
				if ( lic == null || lic.Trim().Length == 0 || lic.ToUpper().Equals("NONE") || lic.ToUpper().Equals("NO LICENSE") )
				{
					return -2;
				}
				else if ( lic.ToUpper().Equals("START") )
				{
					//no license, let's get it started
					//create new trial license
					DateTime dt = DateTime.Now;
					string datesr = dt.ToString();
					string encryptd = Encrypt( datesr );
					lc.SetLicense( ref encryptd );

					return 14;
				}
				else
				{
					//decrypt the license
					string licclear = null;
					DateTime licdate;
					
					try
					{
						licclear = Decrypt(lic);
						licdate = DateTime.Parse( licclear );
						TimeSpan ts = DateTime.Now.Subtract( licdate );
						if ( ts.Days < 15 )
						{
							//license hasnt expired
							return (15 - ts.Days);

						}
						else
							return -1;
					}
					catch	
					{
						//decryption error
						return -1;
					}

				}
			}
			catch ( Exception x )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error getting days left on demo license", x );
				throw x;

			}

		}

		/// <summary>
		/// Get the harddrive id
		/// </summary>
		/// <returns></returns>
		private string GetHDId()
		{
			try
			{
				string volserial = null;
				try
				{
					GetVol gv = new GetVol();
					volserial = gv.GetVolumeSerial("C");
				}
				catch
				{
					GetVol gv = new GetVol();
					volserial = gv.GetVolumeSerial("D");
				}
				return volserial;
			}
			catch ( Exception x)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting hdid", x);
				throw x;
			}
		}

		/// <summary>
		/// Encrypt the value passed in
		/// </summary>
		private string Encrypt(string unencryptedValue)
		{
			try
			{

				//gets value string as ascii encoded byte[]
				byte[] bytearray = System.Text.Encoding.ASCII.GetBytes(unencryptedValue);

				MemoryStream msEncrypt = new MemoryStream();

				//gets the hardrive ID, then converts this string into an 
				//ascii encoded byte array for use as an encryption key
				string hdid = GetHDId();
				byte[] keyarray = GetLegalKey(hdid);

				encCP.Key = keyarray;
				encCP.IV = keyarray;
				
				ICryptoTransform encryptor = encCP.CreateEncryptor();

				CryptoStream csEncrypt = new CryptoStream(msEncrypt, encryptor, CryptoStreamMode.Write);
				csEncrypt.Write(bytearray,0,bytearray.Length);
				csEncrypt.FlushFinalBlock();

				//only the bytes actually written to the stream
				byte[] bytes = msEncrypt.ToArray();

				return Convert.ToBase64String(bytes, 0, bytes.Length);
			}
			catch(Exception x)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error encrypting string value", x);
				throw x;
			}
		}

		private byte[] GetLegalKey(string Key)
		{
			string sTemp;
			if (encCP.LegalKeySizes.Length > 0)
			{
				int moreSize = encCP.LegalKeySizes[0].MinSize;
				// key sizes are in bits

				while (Key.Length*8 > moreSize)
				{
					moreSize += encCP.LegalKeySizes[0].SkipSize;
				}

				sTemp = Key.PadRight(moreSize/8, ' ');

			}
			else 
				sTemp = Key;

			// convert the secret key to byte array
			return System.Text.Encoding.ASCII.GetBytes(sTemp);

		}
        
		/// <summary>
		/// Decrypt the value passed in
		/// </summary>
		private string Decrypt(string encryptedValue)
		{
			try
			{
				//decode the string into a byte array
				byte[] encryptedData = Convert.FromBase64String(encryptedValue);

				MemoryStream msDecrypt = new MemoryStream(encryptedData,0,encryptedData.Length);

				//get the hdid, and generate a key byte array from that
				string hdid = GetHDId();
				byte[] KeyArray = GetLegalKey(hdid);

				encCP.Key = KeyArray;
				encCP.IV = KeyArray;

				ICryptoTransform decryptor = encCP.CreateDecryptor();

				CryptoStream csDecrypt = new CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read);

				StreamReader srDecrypt = new StreamReader(csDecrypt);

				return ( srDecrypt.ReadToEnd() );
			}
			catch(Exception x)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error decrypting string value", x);
				throw x;
			}
		}



	}
}
