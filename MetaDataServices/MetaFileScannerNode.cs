using System;
using System.Collections;

namespace MetaDataServices
{
	// This class is an extended/different version of the MetaPathTree object found in production library.
	// It is used to store tree data as a hash table
	public class MetaFileScannerNode
	{
		// "Unqualified" name of the folder/node
		private string name;

		// The path will be a fully qualified path to the currentn node
		private string fName;

		private bool doFiles;

		private bool doSubs;

		// This hashtable is the complete tree with every node being a sub node to this one
		private Hashtable subNodes;

		// Read only props
		public string FullName
		{
			get
			{
				return this.fName;
			}
		}

		public string NodeName
		{
			get
			{
				return this.name;
			}
		}

		public bool IncludeFiles
		{
			get
			{
				return this.doFiles;
			}
			set
			{
				this.doFiles = value;
			}
		}

		public bool IncludeSubDirectories
		{
			get
			{
				return this.doSubs;
			}
			set
			{
				this.doSubs = value;
			}
		}

		public Hashtable SubNodes
		{
			get
			{
				return this.subNodes;
			}
		}

		// This is the creator function.it is only called to set nodes. Cannot reset their init attribs
		public MetaFileScannerNode(string nodeName, string nodeFullName, bool includeFiles, bool includeSubDirectories)
		{
			// Name and full name must be non-blank; name and full name cannot change after
			// construction, though the include flags can.
			try
			{
				if(nodeName == null || nodeName.Trim().Length == 0)
				{
					throw new ArgumentNullException("nodeName");

				}

				if(nodeFullName == null || nodeFullName.Trim().Length == 0)
				{
					throw new ArgumentNullException("nodeFullName");
				}

				this.name = nodeName;
				this.fName = nodeFullName;
				this.doFiles = includeFiles;
				this.doSubs = includeSubDirectories;
				// Sub hash will be the new node hash
				this.subNodes = new Hashtable(); 

			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new MetaFileFolderTree object",ex);
				throw ex;
			}
		}
	}
}
