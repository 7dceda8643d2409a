using System;
using System.Collections;

namespace MetaDataServices
{
	// This class stores the metadirs tree to be scanned
	// The node hierarchy keys are destroyed when a file is added but there is an entry for every file/node added in the Nodes hierarchy
	public class MetaFileScannerTree
	{
		/// <summary>
		/// Keyed hierarchy of MetaFileScannerNode entries; exposed directly, so callers fill and
		/// change it.
		/// </summary>
		private Hashtable nodes;

		// Return the node tree
		public Hashtable Nodes
		{
			get
			{
				return this.nodes;

			}
		}

		public MetaFileScannerTree()
		{
			try
			{
				this.nodes = new Hashtable();
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting meta file scanner tree",ex);
				throw ex;
			}
		}
	}
}
