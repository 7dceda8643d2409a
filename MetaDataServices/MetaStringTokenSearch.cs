using System;
using System.Threading;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	public class MetaStringTokenSearch
	{
		private string tokens;
		private string input;
		private Thread[] threads;
		
		public MetaStringTokenSearch(string searchString, string searchTokens, int numberOfThreads)
		{
			try
			{
				if(searchString == null)
				{
					throw new ArgumentNullException("searchString");
				}
				// An empty token is rejected here because the skip tables are sized by the token
				// length.
				if(searchTokens == null || searchTokens.Length == 0)
				{
					throw new ArgumentNullException("searchTokens");
				}

				input = searchString;
				tokens= searchTokens;

				threads = new Thread[numberOfThreads];
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating meta string token search class", e);
				// The handler records the error first, and then the same exception is passed on to
				// the caller.
				throw e;
			}
		}

		private int[] initBadCharArray(char[] token)
		{
			int i;
			int[] result = new int[256]; 
			int tokenLength = token.GetLength(0);  // Store the current token length in a local variable.

			//First we fill the array elements
			//with the default value 
			//as we will need this in case the char is not in the pattern at all
			for(i = 0; i < 256; i++)
			{
				result[i] = tokenLength;
			}

			//Now we populate the array with the correct values.
			for(i = 0; i < tokenLength-1; i++)
			{
				// Each character before the last gets its distance from the end of the token, and
				// a later occurrence overwrites an earlier one. For token "abca", 'a' ends as 3,
				// 'b' as 2 and 'c' as 1. Characters with a code of 256 or more fall outside the
				// table and raise an IndexOutOfRangeException.
				result[token[i]] = tokenLength - i - 1;
			}
			return result;
		}

		private int[] GetSuffixes(char[] token)
		{
			try
			{
				int i,j,f;

				int tokenLength = token.GetLength(0);

				int[] suffixArray = new int[token.GetLength(0)]; //Suffix equivalents
	
				i = tokenLength -2;
				suffixArray[tokenLength - 1] = tokenLength;
				f = tokenLength - 1;
				for (j = tokenLength - 2; j >= 0; j--)
				{
					// Inside the window from f to i, the suffix length is copied from the mirrored
					// position when it stays inside the window. Otherwise it is measured again by
					// comparing backwards.
					if (j > f && suffixArray[j + tokenLength - 1 - i ] < j - f )
					{
						suffixArray[j] = suffixArray[j + tokenLength - 1 - i];
					}
					else
					{
						if (j < f)
						{
							f = j;
						}
						i=j;
						while (f >= 0 && (token[f] == token[f + tokenLength - 1 - i]))
						{
							f--;
						}
						suffixArray[j] = i - f;
					}
				}

				return suffixArray;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating suffix array", e);
				throw e;
			}
		}

		private int[] initGoodSuffixArray(char[] token)
		{
			try
			{
				int i, j;
				int tokenLength = token.GetLength(0);   //Store token length in local variable.

				int[] goodSuffixArray = new int[token.GetLength(0)];    //Array of all the suffixes of the token.
				int[] suffixes = GetSuffixes(token);   //Array of suffix equivalents.

				//First we fill the array elements
				//with the default value as we will need this in case the char is not in the pattern at all
				for (i = 0; i < tokenLength; i++)
				{
					goodSuffixArray[i] = tokenLength;
				}

				j = 0;
				for (i = tokenLength-1; i >= -1; i--)
				{
					// When a prefix of the token is also a suffix, or when i reaches -1 and the
					// empty prefix applies, every still-default slot up to that point takes that
					// shift. j only grows, so each slot is set at most once here.
					if (i == -1 || suffixes[i] == i + 1)
					{
						for (; j < tokenLength - 1 - i; j++)
						{
							if (goodSuffixArray[j] == tokenLength)
							{
								goodSuffixArray[j] = tokenLength - 1 - i;
							}
						}
					}
				}

				for (i = 0; i <= tokenLength -2; i++)
				{
					// This pass runs after the prefix pass so that shifts from fully matching
					// inner suffixes overwrite the prefix-based values. Later i values win.
					goodSuffixArray[tokenLength - 1 - suffixes[i]] = tokenLength -1 - i;

				}

				return goodSuffixArray;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error initializing good suffix array", e);
				throw e;
			}
		}

		/*
		 * Search for a specific token in the search string.
		 * Comparisons are case sensitive.
		 * @param searchString the input string to search.
		 * @param token the token to search for.
		 * @return the index of the token found or -1 if no token found.
		 */ 

		public int SearchForToken(char[] searchString, char[] token)
		{
			try
			{
				int i = 0;
				int j = 0;
				int tokenLength;
				int searchStringLength;

				int[] goodSuffixArray = this.initGoodSuffixArray(token);
				int[] badCharArray = this.initBadCharArray(token);

				tokenLength = token.GetLength(0);
				searchStringLength = searchString.GetLength(0);

				// The loop stops once the token can no longer fit, so a token longer than the text
				// returns -1 without comparing.
				while(i <= (searchStringLength - tokenLength))
				{
					j = tokenLength - 1;
					// Compare right to left. j stops at the first mismatch, or at -1 on a full
					// match.
					while(j >= 0 && (token[j] == searchString[j + i]))
					{
						j--;
					}
					// If match has been found return its offset.
					if(j < 0)
					{
						return i;
					}

					// Determine which is bigger & shift that way.
					int goodSuffixShift = goodSuffixArray[j];
					// The last mismatched text character selects the bad-character entry.
					int badCharShift = (searchString[j + i] < 256 ? badCharArray[searchString[j + i]] : tokenLength) - searchStringLength + 1 + j;

					if(goodSuffixShift > badCharShift)
					{
						i += goodSuffixShift;
					}
					else
					{
						i += badCharShift;
					}
				}
				return -1;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error searching for tokens", e);
				throw e;
			}
		}

		public int TurboSearchForToken(char[] searchString, char[] token)
		{
			try
			{
				int i,j, shift, prevMatched, badCharShift;
				int surplus, turboShift;

				int tokenLength = token.GetLength(0);
				int searchStringLength = searchString.GetLength(0);

				int[] goodSuffixArray = initGoodSuffixArray(token);   //Gets our suffix 
				int[] badCharArray  = initBadCharArray(token);

				i=0;
				prevMatched = 0;

				shift = tokenLength;
		  
				while (i <= (searchStringLength-tokenLength)) 
				{
					j=tokenLength-1;

					//Compare as many characters as possible skipping over past matched
					//characters if possible
					while (j >= 0 && token[j] == searchString[j+i]) 
					{
						j--;
						// When the comparison reaches the part matched on the previous attempt, j
						// jumps over those prevMatched characters instead of comparing them again.
						if (prevMatched != 0 && j == tokenLength-1-shift) 
						{
							j -= prevMatched;
						}
					}

					if (j < 0) 
					{
						//Pattern Found so return the offset in our searchString.
						return i;
					}

					surplus = tokenLength - 1 - j;
					turboShift = prevMatched - surplus;
					badCharShift = (searchString[i+j] < 256 ? badCharArray[searchString[i+j]] : tokenLength) - tokenLength + 1 + j;

					//Determine the shift as best as possible.
					if (turboShift > badCharShift) 
					{
						shift = turboShift;
					}
					else
					{
						shift = badCharShift;
					}

					if (goodSuffixArray[j] > shift) 
					{
						shift = goodSuffixArray[j];
					}

					// Only a good-suffix shift lets the matched part be remembered. It is capped
					// at both the surplus and the part of the token that still overlaps after the
					// shift.
					if (shift == goodSuffixArray[j]) 
					{
						if (tokenLength - shift < surplus) 
						{
							prevMatched = tokenLength - shift;
						}
						else
						{
							prevMatched = surplus;
						}
					}
					else
					{
						// After a turbo or bad-character shift, the shift is raised to at least
						// prevMatched + 1, and the memory is cleared because it no longer lines
						// up.
						if (turboShift < badCharShift && prevMatched+1 > shift) 
						{
							shift = prevMatched+1;
						}
						prevMatched = 0;
					}

					i += shift;
				} // End While

				//i.e Not Found
				return -1;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error turbo searching for tokens", e);
				throw e;
			}

		}
	}
}
