/*
 * Declares the delegate types for the watcher's error, site-check and finished events and for the
 * reader error and scanner start-of-scan events; each handler takes the sender and an
 * EventArgs-derived argument.
 */
using System;

namespace RssScannerLibraries
{
	/// <summary>
	/// Summary description for RssReaderErrorEventHandler.
	/// </summary>
	public delegate void RssReaderErrorEventHandler(object sender,  RssReaderErrorEventArgs e);

	public delegate void RssWatcherErrorEventHandler(object sender,  RssWatcherErrorEventArgs e);
	public delegate void RssWatcherCheckSiteEventHandler(object sender, RssWatcherCheckSiteArgs e);
	/// <summary>
	/// FinishedEvent is raised with EventArgs.Empty, so handlers receive no data.
	/// </summary>
	public delegate void RssWatcherFinishedCheckEventHandler(object sender, EventArgs e);

	/// <summary>
	/// Summary description for RssScannerScanSiteEventHandler.
	/// </summary>
	public delegate void RssScannerScanSiteEventHandler(object sender, RssScannerScanSiteEventArgs e);
}
