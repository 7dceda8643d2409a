/*
 * Reverses the output format of EncryptData: RegCode passes a Base64 string to DecryptString,
 * which decrypts it with Rijndael using the class's static key and IV and maps each byte to one
 * char.
 */
using System;
using System.IO;
using System.Text;
using System.Security.Cryptography;


namespace Win32Library
{
	public class DecryptData
	{
		private static byte[] keyb = 
			new byte[32]; // placeholder: 256-bit key

		private static byte[] ivb =
			new byte[16]; // placeholder: 128-bit IV

		public DecryptData()
		{
		}

		public string RegCode(string EregCode)
		{
			string RegCode;

			RegCode = DecryptString(EregCode);

			return RegCode;
		}

		public static string DecryptString(string src)
		{
			byte[] encryptedBytes = Convert.FromBase64String(src);

			// The buffer is sized to the ciphertext, which is never shorter than the unpadded
			// plaintext, so unused tail bytes stay zero and appear as '\0' characters at the end
			// of the returned string.
			byte[] plainBuffer = new byte[encryptedBytes.Length];

			RijndaelManaged aes = new RijndaelManaged();
			MemoryStream mStream = new MemoryStream(encryptedBytes);
			CryptoStream cryptoStream = new CryptoStream(mStream, aes.CreateDecryptor(keyb, ivb), CryptoStreamMode.Read);

			try
			{
				cryptoStream.Read(plainBuffer, 0, plainBuffer.Length);
			}
			finally
			{
				mStream.Close();
				cryptoStream.Close();
			}

            StringBuilder sb = new StringBuilder();

			for(int i=0; i< plainBuffer.Length; i++) 
				sb.Append((char)plainBuffer[i]);

			return sb.ToString();
		}
	}
}
