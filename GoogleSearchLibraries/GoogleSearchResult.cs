/*
 * Holds one search result as read-only values, and opens a result or derives an ID from it. Plain
 * results open through the shell, and their URL is their ID. Email results go down one of two
 * browser paths, chosen by GoogleSearch.GetGoogleVersion. OriginalVersion drives the shared hidden
 * Internet Explorer directly. Any other version loads the page into a standalone HTML document and
 * then scans it for the "view in outlook" anchor. Open and GetId share that browser. GetId may
 * quit it and clear the field, and the next call then makes a new one.
 */
using System;
using System.Windows.Forms; 
using MetaDataControls;
using MetaDataExceptionManagement; 
using System.Web ; //for HttpUtility
using SHDocVw ;
using mshtml ;
using System.Threading ;
using System.Diagnostics ;

namespace GoogleSearchLibraries
{
	/// <summary>
	/// A single Google search result.
	/// </summary>
	public class GoogleSearchResult
	{
        //private data members
        private GoogleSearchResultType gsrType ;
        /// <summary>
        /// These fields are set only by the constructor and read through getter-only properties, so
        /// a result never changes once it is built; null arguments are stored as given.
        /// </summary>
        private string sTitle ;
        private string sSource ;
        private string sDate ;
        private string sDescrip ;
        private string sUrl ;

        public GoogleSearchResultType ResultType { get { return gsrType ; } }
        public string ResultTitle { get { return sTitle ; } }
        public string ResultSource { get { return sSource ; } }
        public string ResultDate { get { return sDate ; } }
        public string ResultDescription { get { return sDescrip ; } }
        public string ResultUrl { get { return sUrl ; } }

        /// <summary>
        /// Argument order differs from field order (description comes before date), so callers must
        /// match this signature, not the property list.
        /// </summary>
        public GoogleSearchResult(string resultTitle, string resultSource, string resultDescrip, string resultDate, GoogleSearchResultType resultType, string resultUrl)
        {
            try
            {
                sTitle = resultTitle;
                sSource = resultSource;
                sDescrip = resultDescrip;
                sDate = resultDate;
                gsrType = resultType;
                sUrl = resultUrl; 
            }
            catch (Exception exc)
            {
                // The failure is logged through the shared handler and then rethrown, so the
                // caller still sees the exception.
                ExceptionHandler.HandleMethodException("Error creating new googlesearchresult object", exc);
                throw exc;
            }
        }


        /// <summary>
        /// Shared by Open and GetId across all results, so one hidden Internet Explorer instance is
        /// created lazily and then reused; GetId clears the field when it calls Quit on it.
        /// </summary>
        private static SHDocVw.IWebBrowserApp iBrowserApp ;

        /// <summary>
        /// Returns true when the steps finish, even if no matching link was found, and false only
        /// when an exception was caught and logged.
        /// </summary>
        public static bool Open(string sUrl, GoogleSearchResultType gsrType)
        {
            try
            {
                // This local is always true, so every WriteLineIf below acts as a plain
                // Trace.WriteLine.
                bool blnDebug = true;

                #region ---------Desktop
                // Only the two email types use the browser; every other type, None included, falls
                // through to Process.Start.
                if ((gsrType == GoogleSearchResultType.EmailRead) || (gsrType == GoogleSearchResultType.EmailReadWithAttachment))
                {
                    GoogleVersion gv = GoogleSearch.GetGoogleVersion();
                    // DesktopVersion is an alias of OriginalVersion, so it also takes this
                    // direct-browser branch.
                    if (gv == GoogleVersion.OriginalVersion)
                    {
                        if (iBrowserApp == null)
                        {
                            iBrowserApp = new InternetExplorerClass();
                            iBrowserApp.Visible = false;
                        }
                        // The null object is passed by reference for Navigate's optional flags,
                        // target frame, post data and headers.
                        object escFlag = null;
                        iBrowserApp.Navigate(sUrl, ref escFlag, ref escFlag, ref escFlag, ref escFlag);

                        mshtml.IHTMLDocument2 htmlDoc = null;
                        int i = 0;
                        // Each pass sleeps 20 ms and adds 20 to i, so i tracks elapsed
                        // milliseconds, and the loop gives up after about 30 seconds (1500
                        // passes).
                        while (i < 30000)
                        {
                            Thread.Sleep(20);
                            htmlDoc = (mshtml.IHTMLDocument2)iBrowserApp.Document;
                            bool busy = iBrowserApp.Busy;
                            // Until a document with a body exists, the wait is counted and
                            // skipped, so the diagnostics below never read a missing body.
                            if (htmlDoc == null || htmlDoc.body == null)
                            {
                                i += 20;
                                continue;
                            }
                            // The page counts as ready when the browser is idle, the body has
                            // HTML, and the document URL equals the requested one, ignoring case;
                            // a redirected URL keeps polling until the time runs out.
                            if (!busy && htmlDoc.body.innerHTML != null && sUrl.ToLower().Equals(htmlDoc.url.ToLower()))
                            {
                                break;
                            }
                            i += 20;
                            // i grows in steps of 20, so this is true every 50th pass (i = 1000,
                            // 2000, …), giving about one progress trace per second.
                            if (i % 1000 == 0)
                            {
                                Trace.WriteLineIf(blnDebug, "Waiting for page to load: " + DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
                                Trace.Indent();
                                if (busy) { Trace.WriteLineIf(blnDebug, "Browser is busy"); }
                                if (htmlDoc.body.innerHTML == null) { Trace.WriteLineIf(blnDebug, "Doc body is null"); }
                                if (!sUrl.ToLower().Equals(htmlDoc.url.ToLower()))
                                {
                                    Trace.WriteLineIf(blnDebug, "Url is: " + sUrl);
                                    Trace.WriteLineIf(blnDebug, "Doc Url is: " + htmlDoc.url);
                                }
                                Trace.Unindent();
                            }
                        }

                        // The first anchor whose trimmed, lower-cased text is "view in outlook" is
                        // clicked, and the 100 ms pause gives the click time to act before Stop.
                        mshtml.IHTMLElementCollection links = htmlDoc.links;
                        foreach (mshtml.IHTMLElement link in links)
                        {
                            if (link != null && link.innerText != null && link.innerText.Trim().ToLower().Equals("view in outlook"))
                            {
                                mshtml.IHTMLAnchorElement viewInOutlookLink = (mshtml.IHTMLAnchorElement)link;
                                link.click();
                                System.Threading.Thread.Sleep(100);
                                break;
                            }
                        }
                        // Stop halts pending navigation, but the browser is kept in the static
                        // field for the next call.
                        iBrowserApp.Stop();
                    }
                    else
                    {
                        // No browser is used to read this page; GetDocumentFromUrl fills a
                        // standalone document, and only the extracted link is navigated.
                        mshtml.IHTMLDocument2 htmlDoc = null;
                        htmlDoc = new HTMLDocumentClass();

                        GoogleSearch.GetDocumentFromUrl(ref htmlDoc, sUrl);

                        IHTMLElementCollection links = htmlDoc.links;
                        foreach (IHTMLElement link in links)
                        {
                            if (link != null && link.innerText != null && link.innerText.Trim().ToLower().Equals("view in outlook"))
                            {
                                mshtml.IHTMLAnchorElement viewInOutlookLink = (mshtml.IHTMLAnchorElement)link;
                                string sOutlookFetchURL = viewInOutlookLink.href;

                                // The about:blank prefix is swapped for a fixed local HTTP base so
                                // the hidden browser can fetch it; an href without that prefix is
                                // left unchanged.
                                sOutlookFetchURL = sOutlookFetchURL.Replace("about:blank", "http://127.0.0.1:4664");

                                if (iBrowserApp == null)
                                {
                                    iBrowserApp = new InternetExplorerClass();
                                    iBrowserApp.Visible = false;
                                }
                                object escFlag = null;
                                iBrowserApp.Navigate(sOutlookFetchURL, ref escFlag, ref escFlag, ref escFlag, ref escFlag);

                                // This wait has no time limit: it polls every 20 ms for as long as
                                // the browser reports Busy.
                                while (iBrowserApp.Busy)
                                {
                                    System.Threading.Thread.Sleep(20);
                                }
                                break;
                            }
                        }
                    }
                }
                #endregion ---------Desktop
                else
                {
                    // A URL or file path is handed to the shell, which opens it with its default
                    // handler.
                    System.Diagnostics.Process.Start(sUrl);
                }
                return true;
            }
            catch (Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error opening google search result", ex);
                return false;
            }
        }


        /// <summary>
        /// Returns the URL itself for non-email types, the ID parsed from the "view in outlook"
        /// link for email types, and null when no usable link is found; exceptions are rethrown
        /// after logging.
        /// </summary>
        public static string GetId(string sUrl, GoogleSearchResultType gsrType)
        {
            try
            {
                #region ---------Desktop
                if ((gsrType == GoogleSearchResultType.EmailRead) || (gsrType == GoogleSearchResultType.EmailReadWithAttachment))
                {
                    GoogleVersion gv = GoogleSearch.GetGoogleVersion();
                    if (gv == GoogleVersion.OriginalVersion)
                    {
                        if (iBrowserApp == null)
                        {
                            iBrowserApp = new InternetExplorerClass();
                            iBrowserApp.Visible = false;
                        }
                        object escFlag = null;
                        iBrowserApp.Navigate(sUrl, ref escFlag, ref escFlag, ref escFlag, ref escFlag);

                        mshtml.IHTMLDocument2 htmlDoc = null;
                        // Same wait as in Open, but in 10 ms steps; an exception while reading a
                        // document that is still loading counts as time spent instead of ending
                        // the loop.
                        int i = 0;
                        while (i < 30000)
                        {
                            Thread.Sleep(10);
                            bool busy = iBrowserApp.Busy;
                            try
                            {
                                htmlDoc = (mshtml.IHTMLDocument2)iBrowserApp.Document;
                                if (!busy && htmlDoc.body.innerHTML != null && sUrl.ToLower().Equals(htmlDoc.url.ToLower()))
                                {
                                    Trace.WriteLine("Found Desktop link: " + DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss:ffff"));
                                    break;
                                }
                                i += 10;
                            }
                            catch
                            {
                                i += 10;
                            }
                        }

                        int iLength = htmlDoc.links.length;
                        foreach (mshtml.IHTMLElement link in htmlDoc.links)
                        {
                            if (link.innerText != null && link.innerText.Trim().ToLower().Equals("view in outlook"))
                            {
                                mshtml.IHTMLAnchorElement viewInOutlookLink = (mshtml.IHTMLAnchorElement)link;

                                string sOutlookFetchURL = viewInOutlookLink.href;

                                if (sOutlookFetchURL == null)
                                { break; }
                                string id = null;

                                // Example: a decoded href ending "?id=123_45" gives "id=" at ind,
                                // the next underscore at ind2, and the text between them, "123".
                                sOutlookFetchURL = System.Web.HttpUtility.UrlDecode(sOutlookFetchURL);
                                int ind = sOutlookFetchURL.ToLower().IndexOf("id=");
                                // ind > 0 needs "id=" somewhere after the first character; if it
                                // is missing, null is returned.
                                if (ind > 0)
                                {
                                    int ind2 = sOutlookFetchURL.ToLower().IndexOf("_", ind);
                                    sOutlookFetchURL = sOutlookFetchURL.Substring(ind + 3, ind2 - (ind + 3));
                                    return sOutlookFetchURL;
                                }
                                return id;
                            }
                        }
                        // This is reached only when no matching link exists or its href is null;
                        // quitting and clearing the field makes the next call build a fresh
                        // browser.
                        iBrowserApp.Quit();
                        iBrowserApp = null;
                    }
                    else
                    {
                        // Same extraction on a page fetched into a standalone document, so there
                        // is no browser to quit here.
                        mshtml.IHTMLDocument2 htmlDoc = null;
                        htmlDoc = new HTMLDocumentClass();

                        GoogleSearch.GetDocumentFromUrl(ref htmlDoc, sUrl);
                        foreach (mshtml.IHTMLElement link in htmlDoc.links)
                        {
                            if (link.innerText != null && link.innerText.Trim().ToLower().Equals("view in outlook"))
                            {
                                mshtml.IHTMLAnchorElement viewInOutlookLink = (mshtml.IHTMLAnchorElement)link;

                                string sOutlookFetchURL = viewInOutlookLink.href;

                                if (sOutlookFetchURL == null)
                                { break; }
                                string id = null;

                                sOutlookFetchURL = System.Web.HttpUtility.UrlDecode(sOutlookFetchURL);
                                int ind = sOutlookFetchURL.ToLower().IndexOf("id=");
                                if (ind > 0)
                                {
                                    int ind2 = sOutlookFetchURL.ToLower().IndexOf("_", ind);
                                    sOutlookFetchURL = sOutlookFetchURL.Substring(ind + 3, ind2 - (ind + 3));
                                    return sOutlookFetchURL;
                                }
                                return id;
                            }
                        }
                    }
                }
                #endregion ---------Desktop
                else
                {
                    return sUrl;
                }
                // Reached only for email results whose page had no matching link or whose link had
                // no href.
                return null;
            }
            catch (Exception ex)
            {
                // Unlike Open, which returns false, GetId logs the failure and rethrows it.
                ExceptionHandler.HandleMethodException("Error getting id for google search result", ex);
                throw ex;
            }
        }
        
        /// <summary>
        /// Applies the static lookup to this result's own URL and type.
        /// </summary>
        public string GetId()
        {
            return GetId(sUrl, gsrType);
        }
	}
}
