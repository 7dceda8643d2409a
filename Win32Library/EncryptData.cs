/*
 * Builds an encrypted registration code: RegCode joins date, version and serial in that order and
 * passes them to EncryptString, which ASCII-encodes the text, encrypts it with Rijndael under the
 * static key and IV, and returns Base64, the input format DecryptData.DecryptString takes.
 */
using System;
using System.IO;
using System.Text;
using System.Security.Cryptography;

namespace Win32Library
{
	public class EncryptData
	{
		private static byte[] keyb = 
			new byte[32]; // placeholder: 256-bit key

		private static byte[] ivb =
			new byte[16]; // placeholder: 128-bit IV

		public EncryptData()
		{}

		public string RegCode(string Version, string SerialNum, string strRegDate)
		{
			string DataToString;

			// No separator is inserted, so field boundaries are not marked in the joined text.
			DataToString = strRegDate + Version + SerialNum;

			string eReg = EncryptString(DataToString);
 
			return eReg;
		}

	   	/// <summary>
		/// Encrypt a pass string.
		/// </summary>
		/// <param name="src">Pass string</param>
		/// <returns>Return encrypted string</returns>
		public static string EncryptString(string src)
		{
			// ASCII encoding turns non-ASCII characters into '?', so they cannot be recovered
			// after decryption.
			byte[] plainText = Encoding.ASCII.GetBytes(src.ToCharArray());
			byte[] encryptedBytes;
			MemoryStream mStream = new MemoryStream();
			RijndaelManaged aes = new RijndaelManaged();
			CryptoStream cryptoStream = new CryptoStream(mStream, aes.CreateEncryptor(keyb, ivb), CryptoStreamMode.Write);
			byte[] buffer =   new byte[0];

			encryptedBytes = buffer;

			try
			{
				cryptoStream.Write(plainText, 0, plainText.Length);
				// FlushFinalBlock writes the padded last block; without it mStream.ToArray would
				// lack the final ciphertext bytes.
				cryptoStream.FlushFinalBlock();

				encryptedBytes = mStream.ToArray();

			}finally
			{
				mStream.Close();
				cryptoStream.Close();
			}

			return Convert.ToBase64String(encryptedBytes);
		}

		/// <summary>
		/// Convert byte array to string
		/// </summary>
		/// <param name="bArray">Byte array</param>
		/// <returns>Return string</returns>
		public static string ConvertByteArrayToString(byte[] bArray)
		{
			try
			{
				string sValue="";   
				// Stops at the first zero byte, so {72,105,0,65} yields "Hi"; a null array fails
				// and is rethrown as ApplicationException.
				for ( int i=0; i<bArray.Length;++i)
				{
					if (bArray[i]==0)
						break;
					sValue = sValue + Convert.ToChar(bArray[i]);
				}
				return sValue;
			}
			catch(Exception)
			{
				throw new ApplicationException("Error converting byte array to string");
			}

		}		
	}
}
