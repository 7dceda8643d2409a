using System;
using System.IO;
using System.Text;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// Summary description for MetaSeeker.
	/// </summary>
	public class MetaSeeker
	{

		/// <summary>
		/// One row per token, holding upper-case ASCII codes, for comparison byte by byte with the
		/// file.
		/// </summary>
		private int[][] iSearchTokens;
		private object[] oTokenKeys;
		private System.Collections.Hashtable hSearchTokens;
		private System.Collections.ArrayList aFileList;
		private string sFile;
		private bool bCaseMatters = false;
		/// <summary>
		/// The preference is read in units of 1024 bytes, then replaced by the exact file length
		/// when the file is smaller.
		/// </summary>
		private decimal iMaxChars = 0;
		public MetaSeeker()
		{

		}

		public MetaSeeker(System.Collections.Hashtable hTokens, System.Collections.ArrayList aFileList) : this()
		{
			try
			{
				this.SearchTokens= hTokens;
				this.FileList = aFileList;
			}
			catch( Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating file seeker.", e);
			}
		}
		public MetaSeeker(System.Collections.Hashtable hTokens, String sOneFile) : this()
		{
			try
			{
				this.SearchTokens= hTokens;
				this.sFile = sOneFile;
			}
			catch( Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating file seeker.", e);
			}
		}

		public System.Collections.Hashtable SearchTokens
		{
			get
			{
				return hSearchTokens;
			}
			set
			{
				hSearchTokens = value;
				bool lowercase = false;

				System.Collections.IDictionaryEnumerator te = hSearchTokens.GetEnumerator();
			
				// The array has as many rows as the table has entries, so Seek's matched-count
				// check can stop once every token has been found.
				iSearchTokens = new int[this.hSearchTokens.Count][];
				oTokenKeys = new object[this.hSearchTokens.Count];

				string sTokenName;
				int arr_loc = 0;

				while( te.MoveNext())
				{


					try
					{
						sTokenName = Convert.ToString( te.Entry.Key);
						oTokenKeys[arr_loc] = te.Entry.Key;
						byte[] bInput2 = new System.Byte[sTokenName.Length];
						bInput2 = System.Text.Encoding.ASCII.GetBytes(sTokenName);
						iSearchTokens[arr_loc] = new int[bInput2.Length];
						
						if (lowercase==false)
							iSearchTokens[arr_loc] = uppercase(bInput2);
						
						else
					
							for (int x =0;x<bInput2.Length;x++)
								iSearchTokens[arr_loc][x] = Convert.ToInt16(bInput2[x]);


					arr_loc++;
					}
					catch( Exception e)
					{
						ExceptionHandler.HandleMethodException("Error reading hashtable into seeker.", e);
						throw(e);
					}


				}

			}

		}

		public System.Collections.ArrayList FileList
		{
			get
			{
				return aFileList;
			}
			set
			{
				this.aFileList = value;
			}
		}

		private int[] uppercase( byte[] binput)
		{
			try
			{
				int[] iUpperCase = new int[binput.Length];
			
				for (int x=0;x<binput.Length;x++)

					
					if (Convert.ToInt16(binput[x])> 96)
						iUpperCase[x] = Convert.ToInt16(binput[x]) -32;

					else

						iUpperCase[x] = Convert.ToInt16((binput[x]));

			
				return iUpperCase;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error converting byte array to uppercase", e);
				throw(e);
			}
	
	


		}
	
		/// <summary>
		/// Seek clears each matched token's row, so a second call on the same instance matches only
		/// tokens not yet found.
		/// </summary>
		public string[] Seek()
		{
			try
			{
				System.Collections.ArrayList alValues = new System.Collections.ArrayList();
				int numMatches = 0;
				int caseDiff = 32;      // Case difference between uppercase and lowercase char
				int currentByte=0;
				long currentPos=0;
				if (bCaseMatters) 
					caseDiff = 0;
				Boolean endSeeking = false;
				StreamReader file = File.OpenText(this.sFile);

				// Set the max number of chars we want to look at, and cap it
				// around the filesize...
				MetaDataPref dPref = MetaDataPref.GetMetaDataPref();

				iMaxChars = dPref.GetPrefInt("MaxChars") * 1024;
				// MaxChars 4 and a 10,000 byte file give a limit of 4096 bytes; a 3,000 byte file
				// gives a limit of 3000.
				if (file.BaseStream.Length <= iMaxChars)
				{
					iMaxChars = file.BaseStream.Length;
				}

				while (file.BaseStream.Position < iMaxChars) 
				{
					try
					{
						// Read one char in
						currentByte=file.BaseStream.ReadByte();
						currentPos=file.BaseStream.Position;
					
						// cut off if goes beyond our max chars	
						if( iMaxChars > 0 && currentPos > iMaxChars)
						{
							break;
						}
				

						// Search through all Search Tokens
						for (int x=0;x < iSearchTokens.Length;x++)
						{
							if( iSearchTokens[x] != null)
							{
							
		

								// If we're at the beginning of the Metatag...
								// Set the file position back to match the match
								// in our stream.
								file.BaseStream.Position=currentPos;
								// A file byte equal to the upper-case code or to that code plus 32
								// matches, so the search ignores case.
								if( currentByte == iSearchTokens[x][0] || currentByte == iSearchTokens[x][0] + caseDiff)
								{
									int tagMatches = 1;

									// Check the rest of the characters for the match
									for (int y =1; y < iSearchTokens[x].Length;y++)
									{
										currentByte=file.BaseStream.ReadByte();
										if (currentByte != iSearchTokens[x][y] && currentByte != iSearchTokens[x][y] + caseDiff)
										{
											break;
										}
										tagMatches ++;
									} // end for each char in the string

									// If we got a full match on the current search string
									if (tagMatches.Equals(iSearchTokens[x].Length))
									{
										String sKeywordValue="";
										numMatches ++;
									
										// Rebuilds the key text from the upper-case codes; the
										// table entry is looked up by the original key.
										for (int z=0;z<iSearchTokens[x].Length;z++)
											sKeywordValue +=  (char) iSearchTokens[x][z];
								
										alValues.Add(this.hSearchTokens[oTokenKeys[x]]);
									
										iSearchTokens[x] = null;
									
										if (numMatches >= this.iSearchTokens.Length)
										{
												endSeeking = true;
										} // end if this is the last search token
										break;
									} // end if number matches equals length of tag
								} // end if first character matches
							
							} // end if this token hasn't been matched yet

						} // end for each search tag
						if (endSeeking == true)
							break;
					
					}
					catch( Exception e)
					{
						ExceptionHandler.HandleMethodException("Error seeking through a file.", e);
						throw(e);
					}	
				} // end while position is less than max chars

				file.Close();
				if( numMatches > 0)
				{
					// convert the arraylist to a string array
					alValues.TrimToSize();
					// After TrimToSize, Capacity equals Count, so the array holds only the matches
					// found.
					string[] sValues = new string[alValues.Capacity];
					alValues.CopyTo(sValues);
					return sValues;
				}
				else
				{
					// No match gives a one-element array whose only item is null, never an empty
					// array.
					string[] s = new string[1];
					return s;
				}
		

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error searching for tokens", e);
				throw(e);
			}
	
		} //end seek
	
	} //end mseeker

}
