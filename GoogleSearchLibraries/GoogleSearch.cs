/*
 * Wraps a desktop search install so callers can run a query page by page or discover its search
 * endpoint. The constructor picks the install style from the registry through GetGoogleVersion and
 * resolves the search id, which is the URL every GoogleResultSet is built with. Search builds a
 * result set from SearchString and pulls pages until none remain, raising
 * GoogleSearchPageRetrieved for each page and GoogleSearchFinished at the end. CancelSearch is
 * shared state that a page handler can set to stop the loop. The static helpers read registry keys
 * under the current user or check for the running process.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Net;
using System.Web;
using System.IO;
using System.Threading;
using MetaDataExceptionManagement;
using Microsoft.Win32;
using SHDocVw;
using mshtml;

namespace GoogleSearchLibraries
{
	/// <summary>
	/// Summary description for GoogleSearch.
	/// </summary>
	public class GoogleSearch
	{
		/// <summary>
		/// Carries one page of results to GoogleSearchPageRetrieved handlers; the array is handed
		/// over as is.
		/// </summary>
		public class GoogleSearchPageRetrievedEventArgs:EventArgs
		{
			private GoogleSearchResult[] results=null;
			public GoogleSearchPageRetrievedEventArgs(GoogleSearchResult[] searchResults)
			{
				try
				{
					results=searchResults;
				}
				catch(Exception ex)
				{
					ExceptionHandler.HandleMethodException("Error creating new google search page retrieved event args",ex);
					throw ex;
				}
			}

			public GoogleSearchResult[] SearchResults
			{
				get
				{
					return results;
				}
			}
		}

		public delegate void GoogleSearchFinishedHandler(object sender,EventArgs e);
		public event GoogleSearchFinishedHandler GoogleSearchFinished;
		public delegate void GoogleSearchPageRetrievedHandler(object sender,GoogleSearchPageRetrievedEventArgs e);
		public event GoogleSearchPageRetrievedHandler GoogleSearchPageRetrieved;
		private string searchId=null;
		public string SearchId
		{
			get
			{
				return searchId;
			}
			set
			{
				searchId=value;
			}
		}

		/// <summary>
		/// The flag that decides whether to stop paging: Search reads it after each page event.
		/// </summary>
		private bool traceOn=false;
		private bool cancel=false;

		private string searchString=null;
		public string SearchString
		{
			get
			{
				return searchString;
			}
			set
			{
				searchString=value;
			}
		}

		public bool CancelSearch
		{
			get
			{
				return cancel;
			}
			set
			{
				cancel=value;
			}
		}

		/// <summary>
		/// Set by the constructor and passed into every result set, so it decides how pages are
		/// fetched.
		/// </summary>
		public GoogleVersion googleVersion=GoogleVersion.OriginalVersion;
		public GoogleSearch():this(null)
		{
		}

		/// <summary>
		/// A caller-supplied id is kept only for OriginalVersion; in API mode the registry URL
		/// always replaces it.
		/// </summary>
		public GoogleSearch(string googleSearchId)
		{
			try
			{
				googleVersion=GoogleSearch.GetGoogleVersion();
				if(googleVersion==GoogleVersion.OriginalVersion)
				{
					// A null, empty or whitespace id makes the constructor fetch one through the
					// browser.
					if(googleSearchId==null || googleSearchId.Trim().Length==0)
					{
						searchId=GoogleSearch.GetSearchId(googleVersion);
					}
					else
					{
						searchId=googleSearchId;
					}
				}
				else
				{
					searchId=GoogleSearch.GetSearchId(googleVersion);
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error creating new google search object",ex);
				throw ex;
			}
		}

		public GoogleResultSet CreateSearch(string searchQuery)
		{
			try
			{
				GoogleResultSet results=new GoogleResultSet(searchQuery,searchId,googleVersion);
				return results;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error searching for string in google",ex);
				throw ex;
			}
		}

		public void Search()
		{
			try
			{
				GoogleResultSet results=CreateSearch(searchString);
				bool newSearchId=false;
				// The flag is read only after this first page; if it comes back true, searchId is
				// fetched again so later searches get a fresh id.
				GoogleSearchResult[] searchResults=results.MoveNextPage(ref newSearchId);
				if(newSearchId)
				{
					searchId=GetSearchId(googleVersion);
				}
				// A null page ends the loop; pages are raised in the order MoveNextPage returns
				// them.
				while(searchResults!=null)
				{
					if(this.GoogleSearchPageRetrieved!=null)
					{
						GoogleSearchPageRetrievedEventArgs e=new GoogleSearchPageRetrievedEventArgs(searchResults);
						this.GoogleSearchPageRetrieved(this,e);
					}
					// Cancel is checked after the handler runs, so a handler can stop the search
					// from inside the event; the page it just got is still delivered.
					if(cancel)
					{
						break;
					}
					searchResults=results.MoveNextPage(ref newSearchId);
				}
				// Raised after a normal end or a cancel, but not when an exception leaves the
				// method.
				if(this.GoogleSearchFinished!=null)
				{
					this.GoogleSearchFinished(this,new EventArgs());
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error running search using google desktop",ex);
				throw ex;
			}
		}

		/// <summary>
		/// Returns the form action URL in OriginalVersion mode, or the registry search_url in API
		/// mode.
		/// </summary>
		internal static string GetSearchId(GoogleVersion googleVersion)
		{
			try
			{
				if(googleVersion==GoogleVersion.OriginalVersion)
				{
					// This local hides the field, so these trace lines only print when it is set
					// true here.
					bool traceOn=false;
					string action=null;
					object obj=null;
					Trace.WriteLineIf(traceOn,"Start Google Search: "+DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
					InternetExplorerClass ieClass=new InternetExplorerClass();
					IWebBrowserApp ie=(IWebBrowserApp)ieClass;
					ie.Navigate("www.google.com",ref obj,ref obj,ref obj,ref obj);
					// Polls every 10 ms until the page finishes loading; there is no timeout.
					while(ie.Busy)
						Thread.Sleep(10);
					Trace.WriteLineIf(traceOn,"Loaded google page: "+DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
					// Get the document object
					mshtml.IHTMLDocument2 doc=(IHTMLDocument2)ie.Document;
					foreach(IHTMLElement el in doc.links)
					{
						// Only a link whose trimmed text is exactly "Desktop" is followed; if none
						// exists, action stays null and null is returned.
						if(el.innerText!=null && el.innerText.Trim().Equals("Desktop"))
						{
							Trace.WriteLineIf(traceOn,"Found Desktop link: "+DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
							el.click();
							while(ie.Busy)
								Thread.Sleep(10);
							Trace.WriteLineIf(traceOn,"Loaded Desktop link: "+DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
							doc=(IHTMLDocument2)ie.Document;
							string url=doc.url;
							foreach(IHTMLFormElement form in doc.forms)
							{
								// The form is matched by name, case-insensitively; its action
								// becomes the search id.
								if(form!=null && form.name!=null && form.name.ToLower().Equals("f"))
								{
									Trace.WriteLineIf(traceOn,"Found Search string: "+DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
									action=form.action;
									break;
								}
							}	
							break;
						}
					}
					// The browser is shut down whether or not a form was found.
					ie.Quit();
					ie=null;
					ieClass=null;
					return action;
				}
				else
				{
					// If the API key is missing, desktopKey is null and the call below throws,
					// which is reported and rethrown.
					RegistryKey cuKey=Registry.CurrentUser;
					RegistryKey desktopKey=cuKey.OpenSubKey(@"Software\Google\Google Desktop\API");
					string searchUrl=(string)desktopKey.GetValue("search_url");
					return searchUrl;
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting search id for google search",ex);
				throw ex;
			}
		}

		/// <summary>
		/// Any registry failure counts as OriginalVersion, so this never throws.
		/// </summary>
		public static GoogleVersion GetGoogleVersion()
		{
			try
			{
				RegistryKey cuKey=Registry.CurrentUser;
				RegistryKey desktopKey=cuKey.OpenSubKey(@"Software\Google\Google Desktop\API");
				if(desktopKey==null)
					return GoogleVersion.OriginalVersion;
				string searchUrl=(string)desktopKey.GetValue("search_url");
				if(searchUrl==null)
					return GoogleVersion.OriginalVersion;
				return GoogleVersion.APIVersion;
			}
			catch(Exception ex)
			{
				return GoogleVersion.OriginalVersion;
			}
		}

		public static bool IsGoogleInstalled()
		{
			try
			{
				RegistryKey cuKey=Registry.CurrentUser;
				// A missing key gives a null desktopKey; the exception is swallowed and false is
				// returned.
				RegistryKey desktopKey=cuKey.OpenSubKey(@"Software\Google\Google Desktop");
				string val=(string)desktopKey.GetValue("install_dir");
				if(val!=null && val.Trim().Length>0)
					return true;
				return false;
			}
			catch
			{
				return false;
			}
		}

		public static bool IsGoogleRunning()
		{
			try
			{
				// Matches by process name only, with no path check.
				Process[] processes=Process.GetProcessesByName("GoogleDesktop");
				if(processes!=null && processes.GetLength(0)>0)
				{
					processes=null;
					return true;
				}
				return false;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error checking if google is running",ex);
				throw ex;
			}
		}

		public static void StartGoogleDesktop()
		{
			try
			{
				RegistryKey cuKey=Registry.CurrentUser;
				RegistryKey desktopKey=cuKey.OpenSubKey(@"Software\Google\Google Desktop");
				string val=(string)desktopKey.GetValue("install_dir");
				// install_dir is joined with no separator, so it must end in one; "C:\X\" gives
				// "C:\X\GoogleDesktop.exe".
				Process.Start(val+"GoogleDesktop.exe");
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error starting google desktop",ex);
				throw ex;
			}
		}

		/// <summary>
		/// Downloads url and writes the whole body into the caller's document; any failure is
		/// reported and yields false instead of an exception.
		/// </summary>
		public static bool GetDocumentFromUrl(ref IHTMLDocument2 doc,string url)
		{
			try
			{
				HttpWebRequest req=(HttpWebRequest)HttpWebRequest.Create(url);
				req.UserAgent="Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; Q312461; .NET CLR 1.0.3705)";
				HttpWebResponse resp=(HttpWebResponse)req.GetResponse();
				StreamReader sr=new StreamReader(resp.GetResponseStream());
				doc.write(sr.ReadToEnd());
				sr.Close();
				sr=null;
				return true;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting document from url",ex);
				return false;
			}
		}
	}
}
