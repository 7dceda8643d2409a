using System;
using System.IO;
using System.Reflection;
using System.Diagnostics;
using System.Collections;


namespace MetaDataServices
{
	// This class is a wrapper around repgrep application
	// An ednfile is passed in and the object looks for hier templates

	public class MetaFastMultiPatternSearch
	{
		/// <summary>
		/// The token file must be written before the index is built, since the index is built from
		/// that file.
		/// </summary>
		public MetaFastMultiPatternSearch(string[] tokens)
		{
			try
			{
				// Write the tokens to a file
				WriteTokensToFile(tokens);

				// Create token index
				CreateTokenIndex();

			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating meta fast multi pattern search class",ex);
				throw ex;
			}
		}

		// This function takes in a file to be scanned find all occurances of the tokens used to create the index earlier
		public string[] ScanFileForTokens(string filePath)
		{
			try
			{
				FileInfo fi = new FileInfo(filePath);
				if(fi.Exists)
				{

					// Command line syntax for repgrep = [OPTIONS] (TOKFILE|-p PATTERN) FILE...
					ProcessStartInfo psi = new ProcessStartInfo("repgrep.exe", "-s -p \"FileIoInp=" + fi.FullName + "\"");
					psi.CreateNoWindow = true;
					psi.UseShellExecute = false;
					psi.RedirectStandardOutput = true;

					Process tokenProcess = Process.Start(psi);

					// Read the standad output of the spawned process.
					string output = tokenProcess.StandardOutput.ReadToEnd();
					tokenProcess.WaitForExit();


					// Sort out all matched tokens. 
//					NOTE! Must write out tokens to the index and the file in the same order otherwise this code will break!
					string line = null;
					ArrayList tokensArr = new ArrayList(100);
					StringReader sr = new StringReader(output);
					while((line = sr.ReadLine()) != null)
					{
						string token = line.Trim();
						// Blank lines are dropped, so only lines naming a matched token are
						// returned.
						if(token != null && token.Trim().Length > 0)
						{
							tokensArr.Add(token);
						}
					}

					return (string[])tokensArr.ToArray(typeof(string));


				}
				else
				{
					// A missing file gives null, not an empty array, so callers must check for
					// both.
					return null;
				}
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error scanning file for tokens",ex);
				throw ex;
			}
		}

		private void WriteTokensToFile(string[] tokens)
		{
			try
			{
				// The token file sits in the assembly folder as tokens.txt, overwritten on every
				// construction.
				string filePath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\tokens.txt";
				StreamWriter sw = new StreamWriter(filePath);

				// Write the contents out
				foreach(string token in tokens)
				{
					sw.WriteLine(token);
				}
				sw.Close();
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error writing tokens to file",ex);
				throw ex;
			}
		}

		// This function calls the repgrep application to create a repgrep index from the file that has been written out by WriteTokensToFile
		private void CreateTokenIndex()
		{
			try
			{
				// The path is quoted so a folder with spaces still starts the program.
				ProcessStartInfo psi = new ProcessStartInfo("\"" + Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\repgrep.exe\"","-x tokenindex");
				psi.CreateNoWindow = true;
				psi.UseShellExecute = false;
				psi.RedirectStandardOutput = true;

				Process indexProcess = Process.Start(psi);
				// Drain the redirected output so the indexer never blocks on a full pipe.
				indexProcess.StandardOutput.ReadToEnd();
				// Waits for the index to be built so scans never run against a partial index.
				indexProcess.WaitForExit();
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating token index",ex);
				throw ex;
			}
		}
	
	}
}
