using System;
using System.Collections;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Reflection;
using System.Web;
using System.Xml;
using MetaDataExceptionManagement;
using mshtml;
using SHDocVw;

namespace GoogleSearchLibraries
{
	/// <summary>
	/// Represents the results of a search made via GoogleSearch
	/// </summary>
	public class GoogleResultSet
	{
		#region public members

		/// <summary>
		/// Number of search results per page
		/// </summary>
		public int NumberOfResultsPerPage
		{
			get
			{
				return resultsPerPage;
			}
			set
			{
				// Only the XML path reads this; a value of zero or less leaves the num parameter
				// out of the request URL.
				resultsPerPage = value;
			}
		}
		/// <summary>
		/// Number of email results
		/// This is only valid with GoogleDesktop results
		/// </summary>
		public int NumberOfEmails
		{
			get
			{
				// Set only while the first desktop page's totals table is parsed; it stays 0
				// otherwise, and also when its number fails to parse. The other three counts work
				// the same way.
				return numberOfEmails;
			}
		}
		/// <summary>
		/// Number of file results
		/// This is only valid with GoogleDesktop results
		/// </summary>
		public int NumberOfFiles
		{
			get
			{
				return numberOfFiles;
			}
		}
		/// <summary>
		/// Number of chat results
		/// This is only valid with GoogleDesktop results
		/// </summary>
		public int NumberOfChats
		{
			get
			{
				return numberOfChats;
			}
		}
		/// <summary>
		/// Number of web results
		/// This is only valid with GoogleDesktop results
		/// </summary>
		public int NumberOfWebPages
		{
			get
			{
				return numberOfWeb;
			}
		}
		/// <summary>
		/// Total Number of results
		/// </summary>
		public int TotalNumberOfResults
		{
			get
			{
				// On the desktop path this is the sum of the four counts; on the XML path it is
				// the count attribute of the results element, replaced on every page.
				return totalResults;
			}
		}
		#endregion 

		#region private members

		private int numberOfEmails = 0;
		private int numberOfFiles = 0;
		private int numberOfChats = 0;
		private int numberOfWeb = 0;

		private int totalResults = 0;
		/// <summary>
		/// Still true during the first desktop GetResults call, which is how GetResults knows to
		/// load the given URL and read the totals table; MoveNextPage clears it only after that
		/// call returns.
		/// </summary>
		private bool firstPage = true;
		/// <summary>
		/// Set to the desktop total minus 10 when the totals are read, e.g. 25 results give 15.
		/// </summary>
		private int resultsLeft =0;

		private string searchText = null;
		/// <summary>
		/// Cleared at the start of every desktop GetResults call and set only when the page has a
		/// nav_next.gif link, so null after a page tells MoveNextPage there is no further page.
		/// </summary>
		private string nextUrl = null;

		/// <summary>
		/// The desktop HTML page currently loaded; later pages are reached through the Next link
		/// inside it, so it must live across calls.
		/// </summary>
		private mshtml.IHTMLDocument2 doc = null;
		private object oDoc = null;
		private string searchId = null;
		/// <summary>
		/// Fixed at false here, so the listener setup in the constructor and every
		/// Trace.WriteLineIf call do nothing unless this value changes.
		/// </summary>
		private bool traceOn = false;
		private GoogleVersion googleVersion = GoogleVersion.OriginalVersion;
		/// <summary>
		/// -1 means no XML page has been requested yet; afterwards it counts the XML results
		/// received so far and serves as the next start offset.
		/// </summary>
		private int currentPos = -1;

		private int resultsPerPage = 50;
		#endregion


		#region constructor
		internal GoogleResultSet(string queryText, string googleSearchId, GoogleVersion version)
		{
			try
			{
				// Trace.Listeners is process-wide, so the listener is looked up by name first to
				// avoid adding another file writer for each new result set.
				if (traceOn)
				{
					bool hasListener = false;
					foreach (TraceListener listener in 
						Trace.Listeners)
					{
					
						if (listener.Name != null && listener.Name.Equals("GoogleSearch_Trace"))
						{
							hasListener = true;
							break;
						}
					}
					
					if (hasListener == false)
					{
						//add trace file
						string fileName = Path.GetDirectoryName(
							Assembly.GetExecutingAssembly().Location) 
							+ @"\GoogleSearch_Trace.log";
						// The log file is written next to the executing assembly.
						TextWriterTraceListener debugTracer = new 
							TextWriterTraceListener(fileName,"GoogleSearch_Trace");
						Trace.Listeners.Add(debugTracer);    
					}
					Trace.IndentSize=7;
					// AutoFlush writes each trace line to the file at once.
					Trace.AutoFlush=true;
				}
			
				searchText	= queryText;
				searchId = googleSearchId;
				googleVersion = version;
			}
			catch(Exception ex)
			{
				// Failures are reported through ExceptionHandler and then rethrown, so the caller
				// still receives them; the other methods here do the same.
				ExceptionHandler.HandleMethodException("Error creating new google result set",ex);
				throw ex;
			}
		
		
		
		}

		#endregion

		#region public methods
		/// <summary>
		/// Returns the next page of results as an array, or null when no page is left or the
		/// desktop page has no usable body. invalidResult becomes true only when the first desktop
		/// page is an Invalid Request page. Each call moves the internal position forward, so pages
		/// come in order and cannot be revisited.
		/// </summary>
		public GoogleSearchResult[] MoveNextPage(ref bool invalidResult)
		{
			try
			{

				if(googleVersion == GoogleVersion.DesktopVersion)
				{
					if(firstPage)
					{			
						
					
						// The desktop query URL is the fixed local host and port, then searchId as
						// the path, then the URL-encoded query.
						string url = "http://127.0.0.1:4664" + this.searchId + "?q=";
				
						// UrlEncode turns spaces into plus signs, e.g. "annual report" becomes
						// annual+report.
						string reqText	= HttpUtility.UrlEncode(searchText);
						url = url + reqText + "&ie=UTF-8";
						ArrayList resultsItems = GetResults(url, 
							ref invalidResult);
						// Cleared only after GetResults returns, because GetResults relies on
						// firstPage being true to load this URL and parse the totals.
						firstPage = false;
						if(resultsItems==null)
						{
							return null;
						}
						else
						{
						
							GoogleSearchResult[] results = 
								(GoogleSearchResult[])resultsItems.ToArray(typeof(GoogleSearchResult));
							return results;
						}
					
					
					}
					else if( nextUrl != null)
					{
						// GetResults does not load nextUrl on later pages; it follows the anchor
						// with the text Next in the current doc. Here nextUrl only signals that
						// such a page exists.
						ArrayList resultsItems =  GetResults(nextUrl);
						if(resultsItems==null)
						{
							return null;
						}
						else
						{
						
							GoogleSearchResult[] results = 
								(GoogleSearchResult[])resultsItems.ToArray(typeof(GoogleSearchResult));
							return results;
						}
					
					
					}
					else
					{
					
						return null;
					}
				}
				else
				{
				
					// totalResults is 0 before any XML request and currentPos is -1, so the first
					// call always proceeds; later calls stop once the received count reaches the
					// reported total.
					if(currentPos >= totalResults)
					{
					
						return null;
					}
					else
					{
						string tmpUrl = this.searchId;
						
						string reqText	= HttpUtility.UrlEncode(searchText);
						// The first request therefore carries start=-1 and later ones the running
						// count, e.g. start=50 after a first page of 50.
						tmpUrl = tmpUrl + reqText + "&format=xml&start=" + 
							currentPos.ToString();
						if(resultsPerPage>0)
						{
							tmpUrl = tmpUrl + "&num=" + resultsPerPage.ToString();
						}
						ArrayList resultsItems = GetResults(tmpUrl, 
							ref invalidResult);

				
						// Example with 120 reported results and 50 per page: currentPos goes -1,
						// 50, 100, 120, and the fourth call returns null at the check above.
						if(currentPos == -1)
						{
							currentPos = 0;
						}
						currentPos = currentPos + resultsItems.Count;
						// An empty page moves currentPos to the total, so the next call stops even
						// if fewer results than reported arrived.
						if(resultsItems.Count == 0)
						{
							currentPos = totalResults;
						}

						if(resultsItems==null)
						{
							return null;
						}
						else
						{
						
							GoogleSearchResult[] results = 
								(GoogleSearchResult[])resultsItems.ToArray(typeof(GoogleSearchResult));
							
							return results;
						}
					
					}
					
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error moving to next page",ex);
				throw ex;

			}
		}

		#endregion

		#region private methods

		/// <summary>
		/// Used for later desktop pages, where an Invalid Request flag is not passed back to the
		/// caller.
		/// </summary>
		private ArrayList GetResults(string url)
		{
			bool invalidRequest = false;
			return (GetResults(url, ref invalidRequest));
		}

		/// <summary>
		/// Fetches one page and parses it. The desktop branch walks the HTML body's children in
		/// order and returns null for an empty body or an Invalid Request page. The XML branch
		/// returns a list, possibly empty, unless reading fails.
		/// </summary>
		private ArrayList GetResults(string url, ref bool invalidRequest)
		{
			try
			{
			
				ArrayList resultsItems = new ArrayList();
				if(googleVersion == GoogleVersion.DesktopVersion)
				{
									
					// Reset here so it stays null unless this page's navigation div holds a next
					// link.
					this.nextUrl = null;
					if(firstPage)
					{
						Trace.WriteLineIf(traceOn,"Getting search results: " + 
							DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
				
						Trace.WriteLineIf(traceOn,"Url is: " + url);
						doc = new HTMLDocumentClass();
						GoogleSearch.GetDocumentFromUrl(ref doc, url);
					
					}
					else
					{
						int linkCount = doc.links.length;
						
						foreach(mshtml.IHTMLElement link in doc.links)
						{
				
							// Later pages come from the anchor whose trimmed text is exactly Next.
							// Any about:blank in its href is replaced with the local host and
							// port, and the old document is closed before the new one replaces it.
							if(link.innerText!=null && link.innerText.Trim().Equals("Next"))
							{
					
								url = ((mshtml.IHTMLAnchorElement)link).href;
								url = url.Replace("about:blank","http://127.0.0.1:4664");
								Trace.WriteLineIf(traceOn,"Url is: " + url);
								doc.close();
								doc = null;
								doc = new HTMLDocumentClass();
								GoogleSearch.GetDocumentFromUrl(ref doc, url);
								break;
							}
						}
					}
			

					mshtml.IHTMLElement body = doc.body;

					if(body== null || body.children == null)
					{
						Trace.WriteLineIf(traceOn,"No children");
						return null;
					}
					else if(body.innerText.Trim().StartsWith("Invalid Request"))
					{
						invalidRequest=true;
						return null;
					}
					else
					{
						mshtml.IHTMLElementCollection children = (mshtml.IHTMLElementCollection)body.children;
						// Tables before the one containing Sort by relevance are header tables,
						// one of which holds the totals. Each table after it is one result, until
						// the first div with text ends the list.
						bool inResults = false;
						foreach(mshtml.IHTMLElement child in children)
						{
				
							if(child.tagName.ToLower().Equals("table") && child.innerText!=null)
							{
					
								if(inResults)
								{
									GoogleSearchResultType resultType = GoogleSearchResultType.None;
									string title = null;
									string cachedUrl	= null;
									string snippets		= null;
									string date			= null;
									string url2			= null;
									bool imageFileTypeFound = false;
									#region read the result row and add it to the results

									if(child.children != null)
									{
									
										// Each result table is read by position: the first cell of
										// its first row, the first span in that cell, and the
										// first image in that span, whose src names the icon that
										// decides the result type.
										mshtml.IHTMLElement tr = (mshtml.IHTMLElement )( ((mshtml.IHTMLElementCollection)child.children).item(0,0) );
										mshtml.IHTMLElement td = (mshtml.IHTMLElement) ((mshtml.IHTMLElementCollection)tr.children).item(0,0);
										string innerText = td.innerText;
										mshtml.IHTMLElement span = (mshtml.IHTMLElement) ((mshtml.IHTMLElementCollection)td.children).item(0,0);
										mshtml.IHTMLElement img = (mshtml.IHTMLElement)((mshtml.IHTMLElementCollection)span.children).item(0,0);

										string src = (string)img.getAttribute("src",0);
										if (src!=null)
										{
											//as the current version of google desktop remote
											//API includes the domain, removing here
											if(src.StartsWith("about:blank/"))
											{
												src = src.Substring(12);
											}

											if(src.StartsWith("http://127.0.0.1:4664/"))
											{
												src = src.Substring(22);
											}
											
											//built in version of google desktop differes
											if(src.StartsWith("icon?id=")) 
											{
												string newsrc = src.Substring(8);
												newsrc = HttpUtility.UrlDecode(newsrc);
												src = newsrc;

												// Any icon?id= image ends up as html.gif, so it maps
												// to Web below.
												src = "html.gif";
												
											}



											// Icons not listed fall to File, and email.gif and
											// read.gif both give EmailRead.
											switch(src)
											{
												case "read_att.gif":
													resultType = GoogleSearchResultType.EmailReadWithAttachment;
													break;
												case "read.gif":
													resultType = GoogleSearchResultType.EmailRead;
													break;
												case "email.gif":
													resultType = GoogleSearchResultType.EmailRead;
													break;
												case "txt.gif":
													resultType = GoogleSearchResultType.File;
													break;
												case "doc.gif":
													resultType = GoogleSearchResultType.WordFile;
													break;
												case "ppt.gif":
													resultType = GoogleSearchResultType.PowerPointFile;
													break;
												case "pdf.gif":
													resultType = GoogleSearchResultType.PDFFile;
													break;
												case "xls.gif":
													resultType = GoogleSearchResultType.ExcelFile;
													break;
												case "html.gif":
													resultType = GoogleSearchResultType.Web;
													break;
												case "aim.gif":
													resultType = GoogleSearchResultType.Chat;
													break;
												case "file.gif":
													resultType = GoogleSearchResultType.File;
													break;
												case "jpg.gif":
													resultType = GoogleSearchResultType.File;
													break;
												default:
													resultType = GoogleSearchResultType.File;
													break;
									
											}

										}

										span = null;
										img = null;
									

										// Cell text with a line break after its first character is
										// read as a title line, an optional snippet line, then a
										// location and a date separated by " - ".
										if(innerText.IndexOf("\r\n")>0)
										{
							
											int newLineIndex = innerText.IndexOf("\r\n");
											title = innerText.Substring(0,newLineIndex).Trim();
											innerText = innerText.Substring(newLineIndex+2);
											int newLineIndex2 = innerText.IndexOf("\r\n");
											if(newLineIndex2>0)
											{
												snippets = innerText.Substring(0, newLineIndex2).Trim();
												innerText = innerText.Substring(newLineIndex2+2);
											}
											// Example: after title and snippet, "notes.txt -
											// cached - 3:15pm" gives date "3:15pm" and cachedUrl
											// "notes.txt", because the part after the inner " - "
											// contains cached. Without cached, everything before
											// the date becomes cachedUrl.
											int lastDashSpaceIndex = innerText.LastIndexOf(" - ");
											date = innerText.Substring(lastDashSpaceIndex+3);
											innerText = innerText.Substring(0,lastDashSpaceIndex);
											int internalDashSpaceIndex = innerText.LastIndexOf(" - ");
											if(internalDashSpaceIndex>=0) 
											{
												string maybeCached = innerText.Substring(internalDashSpaceIndex+3);
												if(maybeCached != null && maybeCached.IndexOf("cached")>=0)
												{
													cachedUrl = innerText.Substring(0,internalDashSpaceIndex).Trim();
												}
												else
												{

													cachedUrl = innerText.Trim();
												}
											}else{
												cachedUrl = innerText.Trim();
											}

											// A date that starts with a digit is taken as a time
											// of day, so today's date in MMM dd, yyyy form is put
											// in front of it.
											if(char.Parse(date.Substring(0,1))>='0' && char.Parse(date.Substring(0,1))<='9')
											{
												// digit
												date = DateTime.Now.ToString("MMM dd, yyyy") + 
													" " + date;
											}
											else if(date.IndexOf(",")<0)
											{
												// didn't have year
												int originalMonth = -1;
												date = date.Trim();
												// Only 5- and 6-character forms such as "Feb 1" or
												// "Feb 14" are parsed for their month, using the
												// current culture. Any other length leaves
												// originalMonth at -1 and takes the current year. A
												// month later than the current one gets last year,
												// e.g. "Nov 3" read in March.
												if(date.Trim().Length==5)
												{
													// single digit day (e.g. Feb 1)
													originalMonth = 
														DateTime.ParseExact(date,"MMM d",null).Month;
												}
												else if(date.Trim().Length==6)
												{
													// single digit day of "14"
													originalMonth = 
														DateTime.ParseExact(date,"MMM dd",null).Month;
												}

												// figure out if last year or not
												if(originalMonth>DateTime.Now.Month)
												{
											
													date = date + ", " + DateTime.Now.AddYears(-1).ToString("yyyy");
												}
												else
												{
											
													date = date + ", " + DateTime.Now.ToString("yyyy");
												}

											}

											// Marks that title, snippet, location and date all
											// came from the first cell, so the second-cell parsing
											// below is skipped.
											imageFileTypeFound = true;

											// The link is taken from the lowercased HTML: from the
											// first "a href" on, the text between the first two
											// double quotes. Because of ToLower, url2 is all
											// lowercase.
											string inner = td.innerHTML.ToLower();
											int aIndex = inner.IndexOf("a href");
											if(aIndex>=0) 
											{
												inner = inner.Substring(aIndex);
										
											}
											int firstQuote = inner.IndexOf("\"");
											int secondQuote = inner.IndexOf("\"",firstQuote+1);
											if(!(firstQuote<0 || secondQuote<0))
											{
												url2 = inner.Substring(firstQuote+1,secondQuote-(firstQuote+1));

												// /redir?url= is 11 characters; removing it leaves
												// the encoded target, which UrlDecode turns back
												// into a plain URL.
												if(url2.StartsWith("/redir?url="))
													url2 = url2.Substring(11);

												url2 = HttpUtility.UrlDecode(url2);

												// For non-http targets, everything from the first
												// "&amp" on is cut off. For http targets, only a
												// trailing "&amp;src" or "&src" parameter is cut.
												if(!url2.StartsWith("http"))
												{
													int truncIndex2 = url2.IndexOf("&amp");
													if(truncIndex2>0)
													{
														url2 = url2.Substring(0,truncIndex2);
													}
												}
												else
												{
												
													int truncIndex2 = url2.IndexOf("&amp;src");
													if( truncIndex2 > 0)
													{
														url2 = url2.Substring(0,truncIndex2);
													}
													else
													{
														truncIndex2 = url2.IndexOf("&src");
														if( truncIndex2 > 0)
														{
															url2 = url2.Substring(0,truncIndex2);
														}
													}
												}
											}
											else
											{
												// broken link, skip the result
												continue;
											}
										
										}
										// stuff to do with built in search
										else
										{
											// Single-line text is read as the title alone;
											// snippet, location and date then come from the second
											// cell below.
											title = innerText.Trim();
									
									

											string inner = td.innerHTML.ToLower();
											int aIndex = inner.IndexOf("a href");
											if(aIndex>=0) 
											{
												inner = inner.Substring(aIndex);
										
											}
											int firstQuote = inner.IndexOf("\"");
											int secondQuote = inner.IndexOf("\"",firstQuote+1);
											if(!(firstQuote<0 || secondQuote<0))
											{
												url2 = inner.Substring(firstQuote+1,secondQuote-(firstQuote+1));

												if(url2.StartsWith("/redir?url="))
													url2 = url2.Substring(11);

												url2 = HttpUtility.UrlDecode(url2);

												// filter out if not http (probably upper & sometimes this 
												// would strip off http %3a//..

												if(!url2.StartsWith("http"))
												{
													int truncIndex2 = url2.IndexOf("&amp");
													if(truncIndex2>0)
													{
														url2 = url2.Substring(0,truncIndex2);
													}
												}
												else
												{
												
													int truncIndex2 = url2.IndexOf("&amp;src");
													if( truncIndex2 > 0)
													{
														url2 = url2.Substring(0,truncIndex2);
													}
													else
													{
														truncIndex2 = url2.IndexOf("&src");
														if( truncIndex2 > 0)
														{
															url2 = url2.Substring(0,truncIndex2);
														}
													}
												}

												// upper case the escape sequences
												int searchStart = 0;
												// Example: "a%3a" becomes "a%3A". The loop runs only
												// while the found index is above 0, so a % as the
												// very first character ends it.
												int percentIndex = url2.IndexOf("%",searchStart);
												while(percentIndex>0)
												{
													string escape = url2.Substring(percentIndex,3).ToUpper();
													url2 = url2.Substring(0,percentIndex) + escape + 
														url2.Substring(percentIndex+3);
													searchStart = percentIndex+1;
													percentIndex = url2.IndexOf("%",searchStart);
												}
											}
											else
											{
												// broken link, skip the result
												continue;
											}
										}

										td = null;


									
										
										if(!imageFileTypeFound)
										{
											// The second cell holds the snippet line, then a
											// location, a dash and the date after a second dash.
											// E.g. "text\r\nnotes.txt - 2 KB - Feb 3" gives
											// cachedUrl "notes.txt" and date "Feb 3"; with no
											// second dash the whole remainder becomes the date.
											mshtml.IHTMLElement td2 = (mshtml.IHTMLElement) ((mshtml.IHTMLElementCollection)tr.children).item(1,0);
											string innerText2 = td2.innerText;
											
											int breakIndex = innerText2.IndexOf("\r\n");
											if(breakIndex>0)
											{
												snippets = innerText2.Substring(0,breakIndex).Trim();
											}
											innerText2 = innerText2.Substring(breakIndex+2);
											int dashIndex = innerText2.IndexOf("-");
											if(dashIndex>0)
											{
												cachedUrl = innerText2.Substring(0,dashIndex).Trim();
											}
											innerText2 = innerText2.Substring(dashIndex+1);
											int secondDash = innerText2.IndexOf("-");
											if(secondDash>0)
											{
												innerText2 = innerText2.Substring(secondDash+1);
												date = innerText2.Trim();
											}
											else
											{
												date = innerText2.Trim();
											}

											//for some reason it often excludes year

											if( (char.Parse(date.Substring(0,1))>='0' && 
												char.Parse(date.Substring(0,1))<='9') )
											{
												// digit
												date = DateTime.Now.ToString("MMM dd, yyyy") +
													" " + date;
											}
											else if(date.IndexOf(",")<0)
											{
												// didn't have year
												int originalMonth = -1;
												date = date.Trim();
												if(date.Length==5)
												{
													// single digit day (e.g. Feb 1)
													originalMonth = 
														DateTime.ParseExact(date,"MMM d",null).Month;
												}
												else if(date.Length==6)
												{
													// single digit day of "14"
													originalMonth = 
														DateTime.ParseExact(date,"MMM dd",null).Month;
												}
										
												// figure out if last year or not
												if(originalMonth>DateTime.Now.Month)
												{
											
													date = date + ", " + DateTime.Now.AddYears(-1).ToString("yyyy");
												}
												else
												{
											
													date = date + ", " + DateTime.Now.ToString("yyyy");
												}

											}

										
											td2 = null;

											


										
										}

										// cachedUrl holds the location text parsed from the cell,
										// and url2 holds the link taken from its anchor.
										GoogleSearchResult searchResult = new 
											GoogleSearchResult(
											title, cachedUrl,
											snippets, date,
											resultType,url2);

										resultsItems.Add(searchResult);

									}


									#endregion
							
								}
								else
								{
									#region get totals
									// Example: "Desktop: - 3 emails - 12 files - 0 chats - 5 web"
									// gives 3, 12, 0 and 5, each being the text between a dash and
									// the next kind word. That makes totalResults 20 and
									// resultsLeft 10. The firstPage check keeps later pages from
									// rereading totals.
									string totals = child.innerText;
									if( totals.Trim().ToLower().StartsWith("desktop:") && 
										firstPage)
									{
							
										Trace.WriteLineIf(traceOn,"Found totals: " + DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
										int indexEmail = totals.IndexOf("-") + 1;
										int indexEmail2 = totals.ToLower().IndexOf("email");
										string emails = totals.Substring(
											indexEmail,indexEmail2-indexEmail);
										int indexFiles = totals.IndexOf("-",indexEmail2) + 1;
										int indexFiles2 = totals.ToLower().IndexOf("file");
										string files = totals.Substring(indexFiles,indexFiles2-indexFiles);

										int indexChats = totals.IndexOf("-",indexFiles2) + 1;
										int indexChats2 = totals.ToLower().IndexOf("chat");
										string chats = totals.Substring(indexChats,indexChats2-indexChats);

										int indexWeb = totals.IndexOf("-",indexChats2) + 1;
										int indexWeb2 = totals.ToLower().IndexOf("web");
										string webs = totals.Substring(indexWeb,indexWeb2-indexWeb);
										// A count that does not parse as an integer becomes 0
										// instead of failing the page.
										try
										{
											this.numberOfEmails = int.Parse(emails.Trim());
										}
										catch
										{
											numberOfEmails = 0;
										}
										try
										{
											this.numberOfFiles = int.Parse(files.Trim());
										}
										catch
										{
											numberOfFiles = 0;
										}
										try
										{
											this.numberOfChats = int.Parse(chats.Trim());
										}
										catch
										{
											numberOfChats = 0;
										}
										try
										{
											this.numberOfWeb = int.Parse(webs.Trim());
										}
										catch
										{
											numberOfWeb = 0;
										}

										this.totalResults = 
											numberOfEmails + numberOfFiles +
											numberOfChats + numberOfWeb;

										resultsLeft = totalResults - 10;
									}
									else if(totals.IndexOf("Sort by relevance")>=0)
									{
										inResults = true;
										Trace.WriteLineIf(traceOn,"Start reading results: " + 
											DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
									}

									#endregion
								}
							}
							else if(inResults && 
								child.innerText!=null && 
								child.innerText.ToLower().IndexOf("indexing in progress")>=0)
							{
								// message to let you know results are still indexing
								// THIS MESSAGE IS IGNORED
							}
							else if(inResults && child.tagName.ToLower().Equals("div")
								&& child.innerText!=null)
							{
								// only get the first one
								inResults = false;
								Trace.WriteLineIf(traceOn,"Found next: " + DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
								// Only the first div after the results is examined. The next-page
								// URL is the quoted href of the last anchor before nav_next.gif,
								// cut before "><img" and prefixed with the local host and port;
								// since the HTML was lowercased, so is nextUrl.
								string innerHTML = child.innerHTML;
								innerHTML = innerHTML.ToLower();
								int nextIndex = innerHTML.IndexOf("nav_next.gif");
								if(nextIndex>0)
								{
									// get url 
									innerHTML = innerHTML.Substring(0,nextIndex);
									int aIndex = innerHTML.LastIndexOf("a href");
									if(aIndex>=0) 
									{
										innerHTML = innerHTML.Substring(aIndex);
										int nextIndex2 = innerHTML.LastIndexOf("><img");
										if(nextIndex2>=0)
										{
											innerHTML = innerHTML.Substring(0,nextIndex2);
											int firstQuote = innerHTML.IndexOf("\"");
											int lastQuote = innerHTML.LastIndexOf("\"");
											if(firstQuote>=0 && lastQuote>=0)
											{
												this.nextUrl = innerHTML.Substring(firstQuote+1,lastQuote-(firstQuote+1));

												this.nextUrl = 
													"http://127.0.0.1:4664" + nextUrl;

											}
										}
									}
								}
							}

						}
					}
				}
                else
                {
					// The XML branch requests the URL over HTTP and reads the response as an XML
					// stream.
					System.Net.HttpWebRequest wr = (System.Net.HttpWebRequest)
						WebRequest.Create(url);

					wr.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; Q312461; .NET CLR 1.0.3705)"; 

					HttpWebResponse ws = (HttpWebResponse) wr.GetResponse(); 
					XmlTextReader r = new XmlTextReader(ws.GetResponseStream());
					// With no resolver the reader does not fetch external DTDs or entities.
					// Skipping whitespace lets Read land directly on elements.
					r.XmlResolver = null;
					r.WhitespaceHandling = WhitespaceHandling.None;

					while(r.Read())
					{
						if(r.NodeType.Equals(XmlNodeType.Element) && r.Name.Equals("results"))
						{
						
							string count = r.GetAttribute("count");
							// Convert.ToInt32 turns a missing count attribute into 0, and then
							// MoveNextPage stops after this page.
							this.totalResults = Convert.ToInt32(count);
						
							r.MoveToContent();
							while(r.Read())
							{
								if(r.NodeType.Equals(XmlNodeType.EndElement) &&
									r.Name.Equals("results"))
								{
									break;
								}
								else if(r.NodeType.Equals(XmlNodeType.Element) &&
									r.Name.Equals("result"))
								{
									r.MoveToContent();
									string location = null;
									string category = null;
									string url2 = null;
									string snippets = null;
									string cachedUrl = null;
									string title = null;
									string icon = null;
									string from = null;
									string time = null;
									GoogleSearchResultType resultType = 
										GoogleSearchResultType.None;

									// Collects the child elements of one result into the locals
									// until its end tag; element names not listed below are
									// ignored.
									while(r.Read())
									{
										if(r.NodeType.Equals(XmlNodeType.EndElement) &&
											r.Name.Equals("result"))
										{
											break;
										}
										else if(r.NodeType.Equals(XmlNodeType.Element))
										{
											switch(r.Name)
											{
												case "category":
													category = r.ReadString();
													break;
												case "url":
													url2 = r.ReadString();
													break;
												case "snippet":
													
													// If ReadString throws, one character is consumed
													// with ReadChars and the read is tried again,
													// looping until it succeeds.
													bool done = false;
													while(!done)
													{
														try
														{
															snippets = r.ReadString();
															done = true;

														}
														catch
														{
															r.ReadChars(new char[10],0,1);
														}
													}
													break;
												
												case "cache_url":
													cachedUrl = r.ReadString();
													break;
												case "title":
													title = r.ReadString();
													break;
												case "icon":
													icon = r.ReadString();
													// Drops the first character, e.g. "/doc.gif" becomes
													// "doc.gif", then maps it the same way as the
													// desktop HTML path.
													if(icon.Length>1)
														icon = icon.Substring(1);

													switch(icon)
													{
														case "read_att.gif":
															resultType = GoogleSearchResultType.EmailReadWithAttachment;
															break;
														case "read.gif":
															resultType = GoogleSearchResultType.EmailRead;
															break;
														case "email.gif":
															resultType = GoogleSearchResultType.EmailRead;
															break;
														case "txt.gif":
															resultType = GoogleSearchResultType.File;
															break;
														case "doc.gif":
															resultType = GoogleSearchResultType.WordFile;
															break;
														case "ppt.gif":
															resultType = GoogleSearchResultType.PowerPointFile;
															break;
														case "pdf.gif":
															resultType = GoogleSearchResultType.PDFFile;
															break;
														case "xls.gif":
															resultType = GoogleSearchResultType.ExcelFile;
															break;
														case "html.gif":
															resultType = GoogleSearchResultType.Web;
															break;
														case "aim.gif":
															resultType = GoogleSearchResultType.Chat;
															break;
														case "file.gif":
															resultType = GoogleSearchResultType.File;
															break;
														case "jpg.gif":
															resultType = GoogleSearchResultType.File;
															break;
														default:
															resultType = GoogleSearchResultType.File;
															break;
									
													}

													break;
												case "from":
													from = r.ReadString();
													break;
												case "time":
													time = r.ReadString();
													
													// time holds a Windows file time (100-nanosecond
													// ticks since 1601 UTC); FromFileTime converts it to
													// local time before formatting.
													long timeLong = Convert.ToInt64(time);
													DateTime dateTime = DateTime.FromFileTime(timeLong);
													time = dateTime.ToString("MMM dd, yyyy hh:mm tt");
													break;
											}
									}
								
									}
									// have all attributes
									if(category.Equals("email"))
									{
										// For email, the sender becomes the location and the cache
										// URL becomes the link.
										location = from;
										url2 = cachedUrl;
									}
									else if(category.Equals("web") &&
										resultType != GoogleSearchResultType.Web)
									{
										// any web file type is marked as 
										// web by category
										resultType = GoogleSearchResultType.Web;
										// A web category overrides whatever the icon gave, so
										// every web hit is typed Web.
										location = url2;
									}
									else
									{
										location = url2;
									}
									GoogleSearchResult result = new GoogleSearchResult(title,
										location,snippets,time,resultType,url2);
									resultsItems.Add(result);


							
								}

							}
							// Only the first results element is read; the outer loop stops after
							// it.
							break;
						}

					}
					r.Close();
					
					r = null;
				}
				Trace.WriteLineIf(traceOn,"Returning " + resultsItems.Count.ToString() + " items: " + 
					DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
				Trace.Flush();
				return resultsItems;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting results from google search",ex);
				throw ex;
			}
		}




		#endregion

	}
}
