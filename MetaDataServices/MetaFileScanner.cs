/*
 * Walks one or more starting directories, given either as a list of paths or as a
 * MetaFileScannerTree of nodes, and records each directory as a folder and each accepted file as
 * an item through a MetaDataManager. Scan is the entry point: it prepares an optional content
 * search, then calls the matching ScanDirectories overload, which seeds an attribute table with
 * the names of every ancestor directory and recurses through ScanDirectory. ScanFiles filters each
 * file by extension, attributes and date, then files it under year, month and day indexes via
 * AssignToDateIndex. It also groups matched content tokens and shortcut websites into shared
 * indexes. Attribute tables are Hashtables keyed by upper-case names, cloned for each subdirectory
 * and each file. Events report directory and file starts, completion with the file count, and
 * errors.
 */
using System;
using System.IO;
using System.Data;
using System.Text;
using System.Collections;

using Microsoft.ApplicationBlocks.ExceptionManagement;

using static MetaDataServices.MetaUtilityLibrary;
using MetaDataExceptionManagement;

using Win32Library;

namespace MetaDataServices
{
	public class MetaFileScanner
	{
		private DataTable dtFiles;
		public ArrayList aLRows;
		/// <summary>
		/// Extension filter passed to ScanFiles; keys are upper-case extensions with the dot, and
		/// null accepts every file.
		/// </summary>
		private Hashtable fileExts;
		/// <summary>
		/// Starting paths for the path-based walk; only read when useTree is false.
		/// </summary>
		private string[] dirsToScan;
		private Hashtable alphaHash;

		/// <summary>
		/// Year-level date cache keyed by four-digit year or "No Date"; each value's SubItems holds
		/// months, whose SubItems hold days. It is replaced with an empty table whenever a
		/// directory is scanned with no parent, so date indexes are not shared between starting
		/// directories.
		/// </summary>
		private Hashtable dateList;
		private Hashtable dateAttrList;
		private MetaDataManager dataMgr;
		/// <summary>
		/// Set only by the tree constructors; Scan uses it to choose which ScanDirectories overload
		/// runs.
		/// </summary>
		private Boolean useTree = false;
		/// <summary>
		/// Set when a parentless directory is scanned; AssignToDateIndex records years in its
		/// SubItems. Being a struct it is copied when passed, but SubItems is a shared Hashtable
		/// reference, so additions made through a copy are still seen here.
		/// </summary>
		private DateFolderObject rootFolder;
		/// <summary>
		/// Built in Scan from the keys of attrTokens; ScanFileForTokens returns the tokens found in
		/// a file.
		/// </summary>
		private MetaFastMultiPatternSearch contentSearch;
		/// <summary>
		/// Maps search tokens to MetaDataAttr objects; ScanFiles looks them up with
		/// token.ToUpper(), so only upper-case keys can match. A non-null table turns on content
		/// scanning in every constructor.
		/// </summary>
		private Hashtable attrTokens;
		/// <summary>
		/// Extensions whose files are read for tokens, filled in Scan and compared with
		/// Extension.ToUpper().
		/// </summary>
		private Hashtable searchExtTokens;
		private bool bScanContents = false;
		/// <summary>
		/// Reset at the start of Scan and raised per directory by the number of files accepted
		/// there; passed to the scan events.
		/// </summary>
		private int fileCount = 0;
		/// <summary>
		/// Set only by the constructors that take a DateTime; files last written strictly before
		/// restrictionDate are then skipped.
		/// </summary>
		private bool restrictFilesByDate = false;
		private DateTime restrictionDate = DateTime.Now;
		/// <summary>
		/// The path-based ScanDirectory descends into subdirectories only while this is true; the
		/// tree-based one sets it to true when a node asks for its subdirectories.
		/// </summary>
		private bool includeSubs = false;
		private MetaFileScannerTree fileTree;

		/// <summary>
		/// Only the path-based walk reads this, so for a tree scan each node's own
		/// IncludeSubDirectories decides instead.
		/// </summary>
		public bool IncludeSubDirectories
		{
			get { return includeSubs; }
			set { includeSubs = value; }
		}

		/// <summary>
		/// Setting true without search tokens has no effect, because Scan turns it back off when
		/// attrTokens is null or empty.
		/// </summary>
		public bool ScanContents
		{
			get { return bScanContents; }	
			set { bScanContents = value; }
		}

		public Hashtable FileExtensions
		{
			get{ return fileExts;}
		}

		/// <summary>
		/// Readable during a scan; counts accepted files only, not ones rejected by filter,
		/// attributes or date.
		/// </summary>
		public int ScannedFiles
		{
			get { return fileCount;}		
		}

		/// <summary>
		/// File Scanning Events
		/// </summary>
		public event FileScanStartHandler FileScanStart;
		/// <summary>
		/// Raised before a directory's attributes are checked, so it also fires for hidden or
		/// system directories that are then skipped.
		/// </summary>
		public event DirectoryScanStartHandler DirectoryScanStart;	
		/// <summary>
		/// Raised after a successful scan and from AbortScan on thread abort, but not when another
		/// exception ends the scan; that case raises ThreadError.
		/// </summary>
		public event FileScanFinishedHandler FinishedScan;

		/// <summary>
		/// Thread Error Event
		/// </summary>
		public event ThreadErrorHandler ThreadError;
		#region Constructors

		/// <summary>
		/// The shorter constructors chain to fuller ones with no extension filter, no search tokens
		/// and subdirectories included.
		/// </summary>
		public MetaFileScanner(MetaDataManager dataManager, string directoryToScan)
			:this(dataManager, directoryToScan, null)
		{}
		
		public MetaFileScanner(MetaDataManager dataManager, string directoryToScan, Hashtable fileExtensions)
			:this(dataManager, directoryToScan, fileExtensions, null)
		{}
		
		public MetaFileScanner(MetaDataManager dataManager, string directoryToScan, Hashtable fileExtensions, Hashtable searchTokens)
			:this(dataManager, directoryToScan, fileExtensions, searchTokens, true)
		{}
		
		/// <summary>
		/// Wraps the single path in a one-element array so both forms share the array constructor.
		/// </summary>
		public MetaFileScanner(MetaDataManager dataManager, string directoryToScan, Hashtable fileExtensions, Hashtable searchTokens, bool includeSubDirectories)
			:this(dataManager, new string[] {directoryToScan}, fileExtensions, searchTokens, includeSubDirectories)
		{}
		
		public MetaFileScanner(MetaDataManager dataManager, string[] directoriesToScan)
			:this(dataManager, directoriesToScan, null)
		{}
		
		public MetaFileScanner(MetaDataManager dataManager, string[] directoriesToScan, Hashtable fileExtensions)
			:this(dataManager, directoriesToScan, fileExtensions, null)
		{}
		
		public MetaFileScanner(MetaDataManager dataManager, string[] directoriesToScan, Hashtable fileExtensions, Hashtable searchTokens)
			:this(dataManager, directoriesToScan, fileExtensions, searchTokens, true)
		{}
		
		/// <summary>
		/// Checks only that the array is non-empty and that its first entry is non-empty; failures
		/// are published through ExceptionManager before being rethrown.
		/// </summary>
		public MetaFileScanner(MetaDataManager dataManager, string[] directoriesToScan, Hashtable fileExtensions, Hashtable searchTokens, bool includeSubDirectories)
		{
			try
			{
				if (directoriesToScan == null || directoriesToScan.Length == 0)
				{
					throw new NullReferenceException("List of directories to process cannot be null");
				}

				if (directoriesToScan[0] == null || directoriesToScan[0].Length == 0)
				{
					throw new NullReferenceException("List of directories to process cannot be null");
				}

				this.fileExts = fileExtensions;
				this.dirsToScan = directoriesToScan;
				this.alphaHash = new Hashtable();
				this.dateList = new Hashtable(100);
				this.attrTokens = searchTokens;
				this.dataMgr = dataManager;
				this.includeSubs = includeSubDirectories;
				
				if (this.attrTokens != null)
				{
					this.bScanContents = true;
				}
				else
				{
					this.bScanContents = false;
				}
				
			}
			catch(Exception e)
			{
			    ExceptionManager.Publish(new ApplicationException("Error creating file scanning object",e));	
				throw e;
			}
		}
		
		/// <summary>
		/// Same as the array constructor above, plus enabling the last-write date restriction.
		/// </summary>
		public MetaFileScanner(MetaDataManager dataManager, string[] directoriesToScan, Hashtable fileExtensions, Hashtable searchTokens, bool includeSubDirectories, DateTime restrictToDate)
		{
			try
			{
				if (directoriesToScan == null || directoriesToScan.Length == 0)
				{
					throw new NullReferenceException("List of directories to process cannot be null");
				}

				if (directoriesToScan[0] == null || directoriesToScan[0].Length == 0)
				{
					throw new NullReferenceException("List of directories to process cannot be null");
				}

				this.fileExts = fileExtensions;
				this.dirsToScan = directoriesToScan;
				this.alphaHash = new Hashtable();
				this.dateList = new Hashtable(100);
				this.attrTokens = searchTokens;
				this.dataMgr = dataManager;
				this.includeSubs = includeSubDirectories;
				this.restrictFilesByDate = true;
				this.restrictionDate = restrictToDate;
				
				if (this.attrTokens != null)
				{
					this.bScanContents = true;
				}
				else
				{
					this.bScanContents = false;
				}
				
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error creating file scanning object",e));	
				throw e;
			}
		}

		/// <summary>
		/// Tree-based scan: includeSubs starts false because each node says whether to read files
		/// and subdirectories. A tree with no nodes is rejected.
		/// </summary>
		public MetaFileScanner(MetaDataManager dataManager, MetaFileScannerTree fileScanTree, Hashtable fileExtensions, Hashtable searchTokens)
		{
			try
			{
				if (fileScanTree == null || fileScanTree.Nodes.Count == 0)
				{
					throw new NullReferenceException("List of directories to process cannot be null");
				}

				this.fileExts = fileExtensions;
				this.alphaHash = new Hashtable();
				this.dateList = new Hashtable(100);
				this.attrTokens = searchTokens;
				this.dataMgr = dataManager;
				this.includeSubs = false;
				this.fileTree =  fileScanTree;
				this.useTree = true;
				
				if (this.attrTokens != null)
				{
					this.bScanContents = true;
				}
				else
				{
					this.bScanContents = false;
				}
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error creating file scanning object",e));	
				throw e;
			}
		}

		/// <summary>
		/// Tree-based scan with the last-write date restriction enabled.
		/// </summary>
		public MetaFileScanner(MetaDataManager dataManager, MetaFileScannerTree fileScanTree, Hashtable fileExtensions, Hashtable searchTokens, DateTime restrictToDate)
		{
			try
			{
				if (fileScanTree == null || fileScanTree.Nodes.Count == 0)
				{
					throw new NullReferenceException("List of directories to process cannot be null");
				}

				this.fileExts = fileExtensions;
				this.alphaHash = new Hashtable();
				this.dateList = new Hashtable(100);
				this.attrTokens = searchTokens;
				this.dataMgr = dataManager;
				this.includeSubs = false;
				this.fileTree =  fileScanTree;
				this.useTree = true;
				this.restrictFilesByDate = true;
				this.restrictionDate = restrictToDate;
				
				if (this.attrTokens != null)
				{
					this.bScanContents = true;
				}
				else
				{
					this.bScanContents = false;
				}
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error creating file scanning object",e));	
				throw e;
			}
		}
		#endregion

		#region Public Methods

		public DataTable GetReturnedFileTable()
		{
			try
			{
				return this.dtFiles;
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error returning file tables",e));	
				throw e;
			}
		}
		
		/// <summary>
		/// A ThreadAbortException is caught so that an aborted run still reports its partial count
		/// through FinishedScan. Any other exception is published and raised as ThreadError rather
		/// than passed to the caller.
		/// </summary>
		public void Scan()
		{
			try
			{
				fileCount = 0;
				
				if (this.bScanContents == true)
				{	
					if (this.attrTokens != null && this.attrTokens.Count > 0)
					{
						// The token keys are copied into an array because the pattern search is
						// built from a string list.
						string[] sKeys = new string[this.attrTokens.Count];
						this.attrTokens.Keys.CopyTo(sKeys,0);

						//set file extensions to filter on contents scap
						MetaUtilityLibrary.CommonFileExtensions extObject = new CommonFileExtensions();
								this.searchExtTokens = extObject.GetContentScanningExtenstions();

						this.contentSearch = new MetaFastMultiPatternSearch(sKeys);
					}
					else
					{
						this.bScanContents = false;
					}	
				}

				// dataMgr.FlushAll and FinishedScan come only after the walk returns, so both are
				// skipped when it throws.
				if (this.useTree)
				{
					ScanDirectories(this.fileTree, fileExts);
				}
				else
				{
				ScanDirectories(this.dirsToScan, fileExts);
				}

				//Flush any unfinished
				dataMgr.FlushAll();

				//Return  Finished Scanning Function
				if (this.FinishedScan!=null) 
					this.FinishedScan(this, new FileScanFinishedArgs(fileCount));
			}
			catch (System.Threading.ThreadAbortException ex)
			{
				AbortScan(ex);
			}
			catch(Exception ex)
			{
				HandleThreadError("Error scanning file directories",ex);
			}
		}
		
		#endregion

		#region Private Methods

		/// <summary>
		/// For each starting path, gathers every ancestor directory name as a Directory attribute,
		/// so items under that root carry their full path. For C:\Data\Photos the table gets "C:\"
		/// and "DATA"; ScanDirectory then adds "PHOTOS".
		/// </summary>
		private int ScanDirectories(string[] asDirs, Hashtable fileFilters)
		{
			try
			{
				if (asDirs == null)
				{
					throw new NullReferenceException("No directories listed to scan.");
				}

				int iFIN = 0;
				
				for(int x=0;x<asDirs.Length;x++)
				{					
					string sStartDir = asDirs[x];

					//get starting path structure to include in scan

					Hashtable pathAttr = new Hashtable();
					DirectoryInfo di = new DirectoryInfo(sStartDir);

					// Climbs until Parent is null at the drive root; a name repeated along the
					// path, as in C:\a\a, is stored once.
					while (di.Parent != null)
					{
						MetaDataAttr at = dataMgr.CreateAttr(di.Parent.Name, MetaDataAttr.AttrTypes.Directory, AttrIndexRelevance.Normal);

						if (!pathAttr.Contains(at.AttrName.ToUpper()))
						{
							pathAttr.Add(at.AttrName.ToUpper(), at);
						}

						di = di.Parent;

					}

					iFIN = ScanDirectory(sStartDir, fileFilters, null, pathAttr);
				}

				return iFIN;
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error processing list of drives",e));	
				throw e;
			}
		}
		
		/// <summary>
		/// Same ancestor gathering as the path overload, once per top-level node of the tree.
		/// </summary>
		private int ScanDirectories(MetaFileScannerTree fileTree, Hashtable fileFilters)
		{
			try
			{
				if (fileTree == null)
				{
					throw new NullReferenceException("No directories listed to scan.");
				}

				int iFIN = 0;

				foreach (MetaFileScannerNode node in fileTree.Nodes.Values)
				{					
					string sStartDir = node.FullName;

					//get starting path structure to include in scan

					Hashtable pathAttr = new Hashtable();
					DirectoryInfo di = new DirectoryInfo(sStartDir);

					while (di.Parent != null)
					{
						MetaDataAttr at = dataMgr.CreateAttr(di.Parent.Name, MetaDataAttr.AttrTypes.Directory, AttrIndexRelevance.Normal);

						if (!pathAttr.Contains(at.AttrName.ToUpper()))
						{
							pathAttr.Add(at.AttrName.ToUpper(), at);
						}

						di = di.Parent;

					}

					iFIN = ScanDirectory(node, fileFilters, null, pathAttr);
				}

				return iFIN;
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error processing list of drives",e));	
				throw e;
			}
		}

		/// <summary>
		/// Tree variant of the directory walk: the node decides whether files are read, and if it
		/// has SubNodes only those are visited. Otherwise, when the node asks for subdirectories,
		/// every real subdirectory is walked by the path overload. Unlike that overload, failures
		/// listing files or subdirectories are not caught here.
		/// </summary>
		public int ScanDirectory(MetaFileScannerNode fileNode, Hashtable fileFilters, MetaDataFolder parent, Hashtable attrList)
		{
			try
			{
				int iFIN = 0;
				int iError = 0;
				
				//Dont scan system volume info
				string sDirToScan = fileNode.FullName;
				// Directories whose path ends with "System Volume Information" are skipped
				// together with their subtree.
				if (sDirToScan != null && !sDirToScan.EndsWith("System Volume Information"))
				{
					//Return directory scanning function
					if (this.DirectoryScanStart!=null) 
						this.DirectoryScanStart(this, new DirectoryScanStartArgs(sDirToScan, fileCount) );

					DirectoryInfo dirInfo = new DirectoryInfo(sDirToScan);

					//determine directory attributes
					FileAttributes dirAttr = dirInfo.Attributes;
					// Hidden, system or temporary directories are skipped with their whole
					// subtree, except a path equal to its own root such as C:\.
					ListAttributes(dirAttr);

					//Dont scan hidden, system, or temp directories
					if ((((dirAttr & FileAttributes.Hidden) == 0) 
						&& ((dirAttr & FileAttributes.System) == 0)
						&& ((dirAttr & FileAttributes.Temporary) == 0)) 
						|| (System.IO.Path.GetPathRoot(sDirToScan)).Equals(sDirToScan))
					{						
						//Get Directory Contents
						string[] aDirFiles = null;
						if (fileNode.IncludeFiles == true)
						{
							aDirFiles = Directory.GetFiles(sDirToScan);
						}
						ArrayList aFileList = new ArrayList();

						//Create unique attribute name
						string sAttrName = dirInfo.Name;
						// Drops a trailing backslash so the root "C:\" becomes the attribute name
						// "C:".
						if (sAttrName.EndsWith("\\"))
							sAttrName = sAttrName.Substring(0,sAttrName.Length -1);

						int iFolderSequence = 1;
						string sUniqueAttrName = sAttrName;
                        
						// Makes the name unique within the inherited attributes: in
						// C:\Photos\Photos the inner directory finds "PHOTOS" already present and
						// becomes "Photos (1)", then "Photos (2)" if that is taken too.
						while (attrList.Contains(sUniqueAttrName.ToUpper()))
						{
							sUniqueAttrName = sAttrName + " (" + iFolderSequence.ToString() + ")";
							iFolderSequence++;
						}

						// This mutates attrList, which is the caller's clone for subdirectories or
						// the ancestor table for a starting directory.
						attrList.Add(sUniqueAttrName.ToUpper(),dataMgr.CreateAttr(sUniqueAttrName, MetaDataAttr.AttrTypes.Directory, AttrIndexRelevance.NotSet));
						
						//Create Attribute Index for Directory Folder
						MetaDataAttrIndex dirIndex = dataMgr.CreateIndex( attrList);

						//Create Directory Folder Object
						MetaDataFolderType folType = MetaDataFolderType.OS_Directory;

						// A drive needs its path to equal its own root and to match a
						// GetLogicalDrives entry exactly, such as "C:\".
						if (((System.IO.Path.GetPathRoot(dirInfo.FullName)).Equals(dirInfo.FullName)) && this.IsDrive(dirInfo.FullName))
						{
							folType = MetaDataFolderType.OS_Drive;
						}

						MetaDataFolder newFolder = dataMgr.CreateFolder(dirInfo.Name, folType, dirIndex);

						//assign root folder, and initialize hashtables
						if (parent != null)
						{
							dataMgr.AttachSubFolderToFolder(parent, newFolder);
						}
						else
						{
							// A parentless directory starts a new date hierarchy: rootFolder is
							// rebuilt and the date caches cleared before any file of this root is
							// dated.
							this.rootFolder = new DateFolderObject();
							this.rootFolder.DateValue = dirInfo.Name.ToUpper();
							this.rootFolder.DateFolderId = newFolder.FolderId;
							this.rootFolder.DateAttr = (MetaDataAttr)attrList[sAttrName.ToUpper()];
							this.rootFolder.DateIndexId = dirIndex.AttrIndexId;
							this.rootFolder.SubItems = new Hashtable();
							this.dateList = new Hashtable();
							this.dateAttrList = new Hashtable();
							dataMgr.AttachFolderToRoot(newFolder);
						}
											
						//if files exist in directory then scan files
						if (aDirFiles != null && aDirFiles.Length > 0) 
							aFileList = this.ScanFiles(aDirFiles, fileFilters, attrList);
						
						//Add Items to directory index
						foreach (MetaDataItem newItem in aFileList)
						{
							// Each accepted file ends up in its date index, attached inside
							// ScanFiles, and in this directory's index.
							dataMgr.AttachItemToIndex(dirIndex.AttrIndexId, newItem);
						}

						//Add # of files to Finished Collecting Count
						iFIN = iFIN + aFileList.Count;
						fileCount += aFileList.Count;

						//Process subdirectories					
						if (fileNode.SubNodes.Count > 0)
						{
							// Listed SubNodes take priority; the node's IncludeSubDirectories is
							// consulted only when it has none.
							foreach (MetaFileScannerNode node in fileNode.SubNodes.Values)
							{
								// Each child gets its own shallow clone, so sibling names don't
								// leak between branches while the MetaDataAttr objects stay
								// shared.
								Hashtable attrListTemp = (Hashtable)attrList.Clone();
								iFIN = iFIN + ScanDirectory(node, fileFilters, newFolder, attrListTemp);
							}
						}
						else
						{
							if (fileNode.IncludeSubDirectories == true)
							{
								// Must be set before calling the path overload, because that
								// overload only descends while includeSubs is true; without it
								// just one level below this node would be read.
								this.includeSubs = true;

								string[] aDirSubDirs = Directory.GetDirectories(fileNode.FullName);

								if ( aDirSubDirs != null && aDirSubDirs.GetLength(0) > 0)
								{
									//scan sub dirs
									for (int i=0; i<aDirSubDirs.Length; i++)
									{
										//Clone Attribute List
										Hashtable attrListTemp = (Hashtable)attrList.Clone();

										iFIN = iFIN + ScanDirectory(aDirSubDirs[i], fileFilters, newFolder, attrListTemp);
									}

								}
							}
						}
					}
				}
								
				return iError;
			}
			catch(Exception e)
			{
				// The directory path is published and the exception rethrown, so one failing
				// directory ends the whole walk and Scan reports it through ThreadError.
				ExceptionManager.Publish(new ApplicationException("Error processing directory " + fileNode.FullName,e));
				throw e;
			}			
		}

		/// <summary>
		/// Path variant of the directory walk: a too-long path returns 0 and is skipped, and
		/// failures listing files or subdirectories are treated as an empty list, so the directory
		/// is still recorded as a folder.
		/// </summary>
		public int ScanDirectory(string asDir, Hashtable fileFilters, MetaDataFolder parent, Hashtable attrList)
		{

			try
			{
				int iFIN = 0;
				int iError = 0;
				
				//Dont scan system volume info
				if (asDir != null && !asDir.EndsWith("System Volume Information"))
				{
					//Return directory scanning function
					if (this.DirectoryScanStart!=null) 
						this.DirectoryScanStart(this, new DirectoryScanStartArgs(asDir, fileCount) );

					DirectoryInfo dirInfo = null;
					try
					{
						dirInfo = new DirectoryInfo(asDir);
					}
					catch(Exception exDFN)
					{
						if (exDFN is System.IO.PathTooLongException)
						{
							return 0;
						}
						else
						{
							throw exDFN;
						}
					}

					//determine directory attributes
					FileAttributes dirAttr = dirInfo.Attributes;
					ListAttributes(dirAttr);

					//Dont scan hidden, system, or temp directories
					if ((((dirAttr & FileAttributes.Hidden) == 0) 
						&& ((dirAttr & FileAttributes.System) == 0)
						&& ((dirAttr & FileAttributes.Temporary) == 0))
						|| (System.IO.Path.GetPathRoot(asDir)).Equals(asDir))
					{						
						//Get Directory Contents
						string[] aDirFiles = null;
						try
						{
							// Any exception here leaves aDirFiles null, so the folder is created
							// with no items instead of ending the scan.
							aDirFiles = Directory.GetFiles(asDir);
						}
						catch 
						{
							aDirFiles = null;
						}

						string[] aDirSubDirs = null;
						try
						{
							aDirSubDirs = Directory.GetDirectories(asDir);
						}
						catch 
						{
							aDirSubDirs = null;
						}

						ArrayList aFileList = new ArrayList();

						//Create unique attribute name
						string sAttrName = dirInfo.Name;
						if (sAttrName.EndsWith("\\"))
							sAttrName = sAttrName.Substring(0,sAttrName.Length -1);

						int iFolderSequence = 1;
						string sUniqueAttrName = sAttrName;
                        
						while (attrList.Contains(sUniqueAttrName.ToUpper()))
						{
							sUniqueAttrName = sAttrName + " (" + iFolderSequence.ToString() + ")";
							iFolderSequence++;
						}

						attrList.Add(sUniqueAttrName.ToUpper(),dataMgr.CreateAttr(sUniqueAttrName, MetaDataAttr.AttrTypes.Directory, AttrIndexRelevance.NotSet));
						
						//Create Attribute Index for Directory Folder
						MetaDataAttrIndex dirIndex = dataMgr.CreateIndex( attrList);

						//Create Directory Folder Object

						MetaDataFolderType folType = MetaDataFolderType.OS_Directory;

						// The same drive test as the tree variant, applied to the path exactly as
						// it was passed in.
						if (((System.IO.Path.GetPathRoot(asDir)).Equals(asDir)) && this.IsDrive(asDir))
						{
							folType = MetaDataFolderType.OS_Drive;
						}

						MetaDataFolder newFolder = dataMgr.CreateFolder(dirInfo.Name, folType, dirIndex);

						//assign root folder, and initialize hashtables
						if (parent != null)
						{
							dataMgr.AttachSubFolderToFolder(parent, newFolder);
						}
						else
						{
							this.rootFolder = new DateFolderObject();
							this.rootFolder.DateValue = dirInfo.Name.ToUpper();
							this.rootFolder.DateFolderId = newFolder.FolderId;
							this.rootFolder.DateAttr = (MetaDataAttr)attrList[sAttrName.ToUpper()];
							this.rootFolder.DateIndexId = dirIndex.AttrIndexId;
							this.rootFolder.SubItems = new Hashtable();
							this.dateList = new Hashtable();
							this.dateAttrList = new Hashtable();
							dataMgr.AttachFolderToRoot(newFolder);
						}
											
						//if files exist in directory then scan files
						if (aDirFiles != null && aDirFiles.Length > 0) 
							aFileList = this.ScanFiles(aDirFiles, fileFilters, attrList);
						
						//Add Items to directory index
						foreach (MetaDataItem newItem in aFileList)
						{
							dataMgr.AttachItemToIndex(dirIndex.AttrIndexId, newItem);
						}

						//Add # of files to Finished Collecting Count
						iFIN = iFIN + aFileList.Count;
						fileCount += aFileList.Count;

						//Process subdirectories					
						if (this.includeSubs == true && aDirSubDirs!= null && aDirSubDirs.GetLength(0) > 0)
						{
							//scan sub dirs
							for (int i=0; i<aDirSubDirs.Length; i++)
							{
								//Clone Attribute List
								Hashtable attrListTemp = (Hashtable)attrList.Clone();

								// Recursion reaches here only while includeSubs is true, whether
								// set by the caller, a constructor or a tree node.
								iFIN = iFIN + ScanDirectory(aDirSubDirs[i], fileFilters, newFolder, attrListTemp);
							}

						}
					}
				}
								
				return iError;
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error processing directory " + asDir,e));
				throw e;
			}
		}

		/// <summary>
		/// Turns one directory's file paths into items and returns those accepted. htIndexesAdded
		/// lives for one call, so only files in the same directory with identical attribute sets
		/// share a content or website index.
		/// </summary>
		private ArrayList ScanFiles(string[] asFiles, Hashtable fileFilters, Hashtable attrList)
		{
			try
			{
				FileInfo fiFile;
				ArrayList aFileArray = new ArrayList();
					
				Hashtable htIndexesAdded = new Hashtable();
		
				foreach (string sfiFile in asFiles)
				{
					//convert string to 
					//formatting errors occur here converting string to fileinfo object
					try
					{					
						fiFile = new FileInfo(sfiFile);
					}
					catch(Exception exFN)
					{
						// Files whose paths are too long are skipped; any other FileInfo failure
						// ends the whole directory.
						if (exFN is System.IO.PathTooLongException)
						{
							continue;
						}
						else
						{
							throw exFN;
						}
					}

					// Filter keys must be upper case and include the dot, such as ".TXT", because
					// they are matched against Extension.ToUpper(). No filter table accepts every
					// extension.
					if (fileFilters == null || fileFilters.Contains(fiFile.Extension.ToUpper()))
					{

						//Return File Scanning Event
						if (this.FileScanStart!=null) 
							this.FileScanStart(this, new FileScanStartArgs(fiFile));
			
						//Determine file attributes
						FileAttributes fileAttrib = fiFile.Attributes;

						// FileScanStart has already fired for hidden, system and temporary files,
						// even though they are skipped here.
						if ((fileAttrib & FileAttributes.Hidden) == 0 
							&& (fileAttrib & FileAttributes.System) == 0
							&& (fileAttrib & FileAttributes.Temporary) == 0 )
						{
							//continue if restriciting scan to files newer than restriction date
							if (!this.restrictFilesByDate
								|| !(fiFile.LastWriteTime < this.restrictionDate) )
							{
								// Per-file copy of the directory attributes; AssignToDateIndex
								// adds year, month and day keys to it, so any content or website
								// index built below also carries the date attributes without
								// touching the directory table.
								Hashtable fileAttrList = (Hashtable)attrList.Clone();

								//Create Object for file(s)
								MetaDataItem fileItem = null;

								// Shortcut files are created with type "URL" and lower-case
								// ".url"; others get "FILE" and the extension as it appears on
								// disk.
								if (fiFile.Extension.ToUpper().Equals(".URL"))
								{
									fileItem = dataMgr.CreateItem(fiFile.FullName, fiFile.Name, fiFile.Length, fiFile.LastWriteTime, "URL", ".url");
								}
								else
								{
									fileItem = dataMgr.CreateItem(fiFile.FullName,fiFile.Name,fiFile.Length, fiFile.LastWriteTime, "FILE", fiFile.Extension);
								}

								// One-item list so that a newly created content or website index
								// is made already holding this file.
								ArrayList itemList = new ArrayList(1);
								itemList.Add(fileItem);

								// Returns the index id for the file's last-write day, or the year
								// index for an undated file.
								string indexID = this.AssignToDateIndex(this.rootFolder,fileItem,fileAttrList, false);
								dataMgr.AttachItemToIndex(indexID,fileItem);


								aFileArray.Add(fileItem);

								// compare file extension to tokens list
								if (this.bScanContents == true)
								{
									//added to prevent orhpaned extra attributes
									int nBaseAttrCount = fileAttrList.Count;

									// Only files whose extension is in the content-scanning list
									// are opened and searched.
									if (this.searchExtTokens.Contains(fiFile.Extension.ToUpper()))
									{
										string[] tokenColl = contentSearch.ScanFileForTokens(fiFile.FullName);

										//build file attribute index
										if (tokenColl != null && tokenColl.GetLength(0) > 0)
										{
											foreach (string token in tokenColl)
											{
												//add file attribute to hashtable
												if (token != null && token.Trim().Length > 0 && this.attrTokens.Contains(token.ToUpper()))
												{
													MetaDataAttr tokenAttr = (MetaDataAttr)attrTokens[token.ToUpper()];
													// This changes the shared attribute object stored in
													// attrTokens, so the Low relevance holds for every
													// later file that matches the token.
													tokenAttr.AttrRelevance = AttrIndexRelevance.Low;

													if (!fileAttrList.Contains(tokenAttr.AttrName.ToUpper()))
													{
														fileAttrList.Add(tokenAttr.AttrName.ToUpper(), tokenAttr);
													}
												}
											}

											if (fileAttrList.Count > nBaseAttrCount)
											{
												//skip over empty indexes

												//seek common index instead of creating unique indexes for every file
												//This should help preven bloating the database with unique index records for every file

												//needed to track a non nulled index variable outside the if block
												//if not, a new index was created twice for some files
												MetaDataAttrIndex aaIndex = null;
												// The code string identifies the attribute set;
												// files in this directory with the same set reuse
												// the index instead of each creating its own.
												string sAttrKeys = MetaDataAttrIndex.GetAttrIndexCodeString(fileAttrList,dataMgr);

												if (htIndexesAdded.Contains(sAttrKeys))
												{
													//use existing index
													aaIndex = (MetaDataAttrIndex)htIndexesAdded[MetaDataAttrIndex.GetAttrIndexCodeString(fileAttrList,dataMgr)];
													//flushed
													dataMgr.AttachItemToIndex(aaIndex,fileItem);
												}
												else
												{
													aaIndex = dataMgr.CreateIndex( fileAttrList, itemList);
													htIndexesAdded.Add(aaIndex.AttrIndexCodeString, aaIndex);
												}
												
											}
											
										}
									}
								}

								//added get shortcut target
								if (fiFile.Extension.ToUpper().Equals(".URL"))
								{
									// Reads the URL value from the [InternetShortcut] section of
									// the shortcut with the Win32 profile-string call, into a
									// 500-character buffer, defaulting to "EMPTY".
									StringBuilder stTargetPath = new StringBuilder(500);

									Kernel32Library.GetPrivateProfileString("InternetShortcut", "URL","EMPTY",stTargetPath,500, fiFile.FullName);

									if (stTargetPath != null)
									{
										string sTargetPath = stTargetPath.ToString();

										if (!sTargetPath.Equals("EMPTY"))
										{
											int slashStart = sTargetPath.IndexOf("//");
											if (slashStart >= 0)
											{
												sTargetPath = sTargetPath.Substring(slashStart+2);

												int slashEnd = sTargetPath.IndexOf("/");
												if (slashEnd >= 0)
												{										
													string sTargetSite = sTargetPath;
													sTargetPath = sTargetPath.Substring(0, slashEnd);

													int periodEnd = sTargetPath.IndexOf(".");
													if (periodEnd >= 0)
													{
														sTargetSite = sTargetPath.Substring(periodEnd+1);

														// A single-character site name is upper-cased;
														// longer names get an upper-case first letter and a
														// lower-case rest.
														if (sTargetSite.Length > 1)
														{
															sTargetSite = sTargetSite.Substring(0,1).ToUpper() + sTargetSite.Substring(1).ToLower();}
														else
														{
															sTargetSite = sTargetSite.ToUpper();
														}
													}

													if (sTargetSite != null && sTargetSite.Trim().Length > 0)
													{
														MetaDataAttr aAttr = dataMgr.CreateAttr(sTargetSite, MetaDataAttr.AttrTypes.Website, AttrIndexRelevance.NotSet);

														// Skipped when the attribute set already has that
														// name, for example from a directory or token of the
														// same name.
														if (!fileAttrList.Contains(sTargetSite.ToUpper()))
														{
															fileAttrList.Add(sTargetSite.ToUpper(), aAttr);

															// Same reuse of a shared index as for content
															// tokens; the set includes any token attributes
															// added above.
															MetaDataAttrIndex aaIndex = null;

															//skip over empty indexes

															//seek common index instead of creating unique indexes for every file
															//This should help preven bloating the database with unique index records for every file
															string sAttrKeys = MetaDataAttrIndex.GetAttrIndexCodeString(fileAttrList,dataMgr);

															if (htIndexesAdded.Contains(sAttrKeys))
															{
																//use existing index
																aaIndex = (MetaDataAttrIndex)htIndexesAdded[MetaDataAttrIndex.GetAttrIndexCodeString(fileAttrList,dataMgr)];
																dataMgr.AttachItemToIndex(aaIndex,fileItem);
															}
															else
															{
																aaIndex = dataMgr.CreateIndex( fileAttrList, itemList);
																htIndexesAdded.Add(sAttrKeys, aaIndex);
															}

														}
													}
												}
											}
										}										
									}
								}
								//end get shortcut target
							}
						}
					}
				}

				return aFileArray;
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error processing group of files",e));
				throw e;
			}
		}

		/// <summary>
		/// Matches an extension against a plain string list ignoring case; a null or empty list
		/// accepts every extension.
		/// </summary>
		private bool FilterContains(string[] fileFilters, String fileExt)
		{
			try
			{
				//Include all extensions when no filter list is included
				if (fileFilters == null || fileFilters.Length == 0)
				{
					return true;
				}

				foreach (string vFilter in fileFilters)
				{
					if (vFilter.ToUpper().Equals (fileExt.ToUpper()))
					{
						return true;
					}
				}

				return false;
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error checking for filter", e));
				throw e;
			}
		}

		/// <summary>
		/// Reports the files counted so far; an exception from a handler is routed to ThreadError
		/// rather than thrown.
		/// </summary>
		private void AbortScan(System.Threading.ThreadAbortException threadException)
		{
			try
			{
				//Return File Scanning Event with the files scanned so far
				if (this.FinishedScan!=null) 
					this.FinishedScan(this, new FileScanFinishedArgs(fileCount));
			}
			catch(Exception e)
			{
				HandleThreadError("Error processing abort command", e);
			}
		}

		//Determines if filepath is a Drive
		private bool IsDrive(string dirPath)
		{
			// Exact string comparison with the GetLogicalDrives entries, so "C:" without the
			// trailing backslash is not a drive.
			try
			{
				//Determine if current dir is a drive
				string[] Drives = System.Environment.GetLogicalDrives();

				for (int y = 0; y < Drives.Length; y++ )
				{
					if (dirPath.Equals(Drives[y]))
						return true;
				}

				return false;
			}
			catch (Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error determine if filepath is a drive",e));	
				throw e;
			}
		}
		
		//List directory/file attributes
		private string ListAttributes(System.IO.FileAttributes dirAttr)
		{
			// Builds a colon-terminated list in the order checked here, so Directory plus Hidden
			// gives "DIRECTORY:HIDDEN:".
			try
			{
				string sFileAttributes = "";
				//Output Attributes
				if ((dirAttr & FileAttributes.Archive) > 0 ) {sFileAttributes += "ARCHIVE:";}
				if ((dirAttr & FileAttributes.Compressed) > 0 ) {sFileAttributes += "COMPRESSED:";}
				if ((dirAttr & FileAttributes.Device) > 0 ) {sFileAttributes += "DEVICE:";}
				if ((dirAttr & FileAttributes.Directory) > 0 ) {sFileAttributes += "DIRECTORY:";}
				if ((dirAttr & FileAttributes.Encrypted) > 0 ) {sFileAttributes += "ENCRYPTED:";}
				if ((dirAttr & FileAttributes.Hidden) > 0 ) {sFileAttributes += "HIDDEN:";}
				if ((dirAttr & FileAttributes.Normal) > 0 ) {sFileAttributes += "NORMAL:";}
				if ((dirAttr & FileAttributes.NotContentIndexed) > 0 ) {sFileAttributes += "NOTCONTENTINDEXED:";}
				if ((dirAttr & FileAttributes.Offline) > 0 ) {sFileAttributes += "OFFLINE:";}
				if ((dirAttr & FileAttributes.ReadOnly) > 0 ) {sFileAttributes += "READONLY:";}
				if ((dirAttr & FileAttributes.ReparsePoint) > 0 ) {sFileAttributes += "REPARSEPOINT:";}
				if ((dirAttr & FileAttributes.SparseFile) > 0 ) {sFileAttributes += "SPARSEFILE:";}
				if ((dirAttr & FileAttributes.System) > 0 ) {sFileAttributes += "SYSTEM:";}
				if ((dirAttr & FileAttributes.Temporary) > 0 ) {sFileAttributes += "TEMPORARY:";}
	
				return sFileAttributes;
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error listing file attributes", e));
				throw e;
			}
		}

		/// <summary>
		/// Dates the item by its own ItemDate.
		/// </summary>
		private string AssignToDateIndex(DateFolderObject parentFolder, MetaDataItem item, Hashtable attrList, bool createFolder)
		{
			return AssignToDateIndex(parentFolder, item, attrList, item.ItemDate, createFolder);
		}

		/// <summary>
		/// Finds or creates the year, month and day levels in the date cache. For each level it
		/// creates an attribute, adds it to attrList (the caller's table), and builds an index from
		/// attrList as it stands, with no items. A level's index therefore holds the attributes of
		/// the first file to reach it, and later files from other directories reuse it. Folders are
		/// built only when createFolder is true, which ScanFiles never passes. The result is the
		/// day index id, the year index id for "No Date", or null when the date is null or not a
		/// DateTime.
		/// </summary>
		private string AssignToDateIndex(DateFolderObject parentFolder, MetaDataItem item, Hashtable attrList, object itemDate, bool createFolder)
		{
			try
			{
				if (itemDate == null)
				{
					return null;
				}

				//get item date
				DateTime dtTime;
				try
				{
					dtTime = (DateTime)itemDate;
				}
				catch
				{
					return null;
				}

				//Develop string variables for item time
				string sYr = null;
				string sMo = null;
				string sDy = null;
				
				//Verify datetim string is valid
				if (dtTime.ToShortDateString().StartsWith(System.DateTime.Parse("1/1/4501").ToShortDateString()))
				{
					sYr = "No Date";
				}
				else
				{
					// Keys are a four-digit year, the full month name in the current culture and a
					// two-digit day, so days are counted separately under each month.
					sYr = dtTime.ToString("yyyy");
					sMo = dtTime.ToString("MMMM");
					sDy = dtTime.ToString("dd");
				}

				//Connect item to Date Index

				//Initialize hastable to reference date attr's
				Hashtable processHash = attrList;

				DateFolderObject dYr;
				if (!dateList.Contains(sYr))
				{
					dYr = new DateFolderObject();
					dYr.DateValue = sYr;

					//create Year attribute
					dYr.DateAttr = dataMgr.CreateAttr(sYr, MetaDataAttr.AttrTypes.Year, AttrIndexRelevance.NotSet);

					if (!processHash.Contains(sYr))
					{
						processHash.Add(sYr, dYr.DateAttr);
					}

					//Create base year index, with no sub folders
					MetaDataAttrIndex yrIndex = dataMgr.CreateIndex( processHash,new ArrayList());

					dYr.DateIndexId = yrIndex.AttrIndexId;
					if (createFolder)
					{
						//Create base year folder
						MetaDataFolder yrFolder = dataMgr.CreateFolder(sYr, MetaDataFolderType.MDAttr_Year_Attributes, dYr.DateIndexId);
						dYr.DateFolderId = yrFolder.FolderId;
						dataMgr.AttachSubFolderToFolder(parentFolder.DateFolderId, dYr.DateFolderId);
					}

					dYr.SubItems = new Hashtable();					

					//Add new year to year hashtable
					dateList.Add(sYr, dYr);

				}
				else
				{
					dYr = (DateFolderObject)dateList[sYr];
					if (!processHash.Contains(sYr))
					{
						processHash.Add(sYr, dYr.DateAttr);
					}
				}

				// Undated items are attached straight to the "No Date" year index and stop there.
				if (sYr.Equals("No Date"))
				{
					dataMgr.AttachItemToIndex(dYr.DateIndexId, item);
					parentFolder.SubItems[sYr] = dYr;
					return dYr.DateIndexId;
				}

				//Process month for year
				Hashtable yrSubItems = dYr.SubItems;
						
				//Does the current month exist in the yearIndex?
				DateFolderObject dMo;
				// Months are stored with upper-cased names as keys, and the same upper-cased key
				// is used for the attribute table.
				if (!yrSubItems.Contains(sMo.ToUpper()))
				{

					dMo = new DateFolderObject();
					dMo.DateValue = sMo;
					//create Mo attribute
					//add unique attribute name
					//mod-changed to low relevance so only one similar should show
					dMo.DateAttr = dataMgr.CreateAttr(sMo, MetaDataAttr.AttrTypes.Month, AttrIndexRelevance.Low);

					if (!processHash.Contains(sMo.ToUpper()))
					{
						processHash.Add(sMo.ToUpper(), dMo.DateAttr);
					}

					//Create month attribute index and month folder
					//mod-clear index items to minimize memory use
					MetaDataAttrIndex moIndex = dataMgr.CreateIndex( processHash, new ArrayList());

					dMo.DateIndexId = moIndex.AttrIndexId;

					if (createFolder)
					{
						MetaDataFolder moFolder = dataMgr.CreateFolder(sMo, MetaDataFolderType.MDAttr_Month_Attributes, dMo.DateIndexId);
						dMo.DateFolderId = moFolder.FolderId;
						dataMgr.AttachSubFolderToFolder(dYr.DateFolderId, dMo.DateFolderId);
					}

					dMo.SubItems = new Hashtable();

					//Add new month to month hashtable
					yrSubItems.Add(sMo.ToUpper(), dMo);

				}
				else
				{
					dMo = (DateFolderObject)yrSubItems[sMo];

					//add month attribute
					if (!processHash.Contains(sMo.ToUpper()))
					{
						processHash.Add(sMo.ToUpper(), dMo.DateAttr);
					}
				}

				//get month subfolder hashtable
				Hashtable moSubItems = dMo.SubItems;

				//Does the current day exist in the yearIndex Structure?
				DateFolderObject dDy;
				if (!moSubItems.Contains(sDy))
				{
					
					dDy = new DateFolderObject();
					dDy.DateValue = sDy;

					//Create day attribute
					//changed Mod- set relevance to low
					dDy.DateAttr = dataMgr.CreateAttr(sDy, MetaDataAttr.AttrTypes.Day, AttrIndexRelevance.Low);

					//Add day to process hash

					if (!processHash.Contains(sDy))
					{
						processHash.Add(sDy, dDy.DateAttr);
					}

					//mod-clear index items to minimize memory use
					MetaDataAttrIndex dyIndex = dataMgr.CreateIndex( processHash, new ArrayList());
					
					dDy.DateIndexId = dyIndex.AttrIndexId;

					//Create folder for day (not really necessary except to drilldown to day levels by clicking a folder)
					// needed to change architecture to include day folders to support current design
					if (createFolder)
					{
						MetaDataFolder dyFolder = dataMgr.CreateFolder(sDy, MetaDataFolderType.MDAttr_Day_Attributes, dDy.DateIndexId);
						dDy.DateFolderId = dyFolder.FolderId;
						dataMgr.AttachSubFolderToFolder(dMo.DateFolderId, dDy.DateFolderId);
					}

					dDy.SubItems = new Hashtable();

					//Add new day to day hashtable
					moSubItems.Add(sDy, dDy);

				}
				else
				{
					dDy = (DateFolderObject)moSubItems[sDy];

					//add day attribute
					if (!processHash.Contains(sDy))
					{
						processHash.Add(sDy, dDy.DateAttr);
					}

				}

				// Stores the struct copies back into the parent tables; the nested SubItems tables
				// are shared references, so entries added through any copy stay visible from
				// rootFolder.
				dMo.SubItems[sDy] = dDy;
				dYr.SubItems[sMo] = dMo;
				parentFolder.SubItems[sYr] = dYr;
				return dDy.DateIndexId;

			}
			catch(Exception e)
			{
				ExceptionManager.Publish(new ApplicationException("Error processing datarow scan", e));
				throw e;
			}
		}

		/// <summary>
		/// Publishes the exception, wrapped with the message when one is given, then raises
		/// ThreadError so a caller on another thread learns of the failure.
		/// </summary>
		private void HandleThreadError(String errorMessage, Exception exception)
		{
			if (errorMessage != null)
			{
				ExceptionManager.Publish(new ApplicationException(errorMessage, exception));
			}
			else
			{
				ExceptionManager.Publish(exception);
			}
		
			if (this.ThreadError != null)
			{
				ThreadErrorArgs e = new ThreadErrorArgs(errorMessage, exception);
				this.ThreadError(this, e);
			}

		}

		/// <summary>
		/// A value type: each read from a Hashtable or assignment makes a copy, and only the
		/// SubItems table is shared between copies.
		/// </summary>
		private struct DateFolderObject
		{
			public string DateValue;
			public MetaDataAttr DateAttr;
			public string DateIndexId;
			public string DateFolderId;
			public Hashtable SubItems;
		}
				
		
		#endregion

	}
}
