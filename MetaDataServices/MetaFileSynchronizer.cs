using System;
using System.Collections;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// Brings folders that were scanned before up to date in the database: it scans them again
	/// with MetaFileScanner, which reuses the items already stored and adds the new files.
	/// FullSyncFolders reads every file, FastSyncFolders only those changed since LastSyncDate.
	/// The scanner's events are raised through this object's events; before FinishedScan the new
	/// top folders are filed under Scanned Content, where MetaDataFolderCreate puts them.
	/// </summary>
	public class MetaFileSynchronizer
	{
		private MetaDataManager dataMgr;
		private Hashtable fileExtensions;
		private MetaFileScannerNode[] scanFolders;
		private DateTime lastSyncDate = DateTime.MinValue;

		public event FileScanStartHandler FileScanStart;
		public event DirectoryScanStartHandler DirectoryScanStart;
		public event FileScanFinishedHandler FinishedScan;
		public event ThreadErrorHandler ThreadError;

		/// <summary>
		/// The folders come in through ScanFolders and the filter through fileExtensions, so the
		/// preferences are not read.
		/// </summary>
		public MetaFileSynchronizer(MetaDataManager dataManager, Hashtable fileExtensions, MetaDataPref preferences)
		{
			this.dataMgr = dataManager;
			this.fileExtensions = fileExtensions;
		}

		public MetaFileScannerNode[] ScanFolders
		{
			get { return scanFolders; }
			set { scanFolders = value; }
		}

		public DateTime LastSyncDate
		{
			get { return lastSyncDate; }
			set { lastSyncDate = value; }
		}

		public void FullSyncFolders()
		{
			Synchronize(false);
		}

		public void FastSyncFolders()
		{
			Synchronize(true);
		}

		private void Synchronize(bool onlyChangedFiles)
		{
			MetaFileScannerTree tree = new MetaFileScannerTree();
			foreach (MetaFileScannerNode node in scanFolders)
			{
				tree.Nodes[node.FullName] = node;
			}
			MetaFileScanner scanner = onlyChangedFiles
				? new MetaFileScanner(dataMgr, tree, fileExtensions, null, lastSyncDate)
				: new MetaFileScanner(dataMgr, tree, fileExtensions, null);
			scanner.FileScanStart += this.FileScanStart;
			scanner.DirectoryScanStart += this.DirectoryScanStart;
			scanner.FinishedScan += delegate(object sender, FileScanFinishedArgs e)
			{
				dataMgr.AttachRootFoldersToStart();
				if (FinishedScan != null)
					FinishedScan(sender, e);
			};
			scanner.ThreadError += this.ThreadError;
			scanner.Scan();
		}
	}
}
