/*
 * Holds one folder of an attribute hierarchy: its name, attribute id, hierarchy index id, folder
 * type and child count, all readable and settable through properties. The four-argument
 * constructor turns a type string into a MetaDataFolderType, and the five-argument one chains to
 * it before setting the child count.
 */
using System;

namespace MetaDataServices
{
	// This class represents an attributes virtual hierarchy
	public class MetaDataVirtualFolder
	{
		private string fldrName = null;

		// The attr id of the root of this folder
		private string atId = null;

		// This attr id in the attr hierarchy index
		private string iId = null;

		// The root folder type
		private MetaDataFolderType atType = MetaDataFolderType.None;

		// The child folder count
		private int childCount = 0;

		// Properties
		public string FolderName
		{
			get
			{
				return this.fldrName;
			}
			set
			{
				this.fldrName = value;
			}
		}

		public MetaDataFolderType FolderType
		{
			get
			{
				return this.atType;
			}
			set
			{
				this.atType = value;
			}
		}

		public string AttrId
		{
			get
			{
				return this.atId;
			}
			set
			{
				this.atId = value;
			}
		}

		public string IndexId
		{
			get
			{
				return this.iId;
			}
			set
			{
				this.iId = value;
			}
		}

		/// <summary>
		/// Stays zero unless the five-argument constructor or this setter supplies a count.
		/// </summary>
		public int ChildAttrCount
		{
			get
			{
				return this.childCount;
			}
			set
			{
				this.childCount = value;
			}
		}
		/// <summary>
		/// The chained constructor runs first, so if the type string fails to parse, the child
		/// count is never set.
		/// </summary>
		public MetaDataVirtualFolder(string folderName, string attrId, string indexId, string attrType, int childFolderCount) : this(folderName, attrId, indexId, attrType)
		{
			try
			{
				this.childCount = childFolderCount;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating meta data virtual folder",ex);
				throw ex;
			}
		}

		public MetaDataVirtualFolder(string folderName, string attrId, string indexId, string attrType)
		{
			try
			{
				this.fldrName = folderName;
				this.atId = attrId;
				this.iId = indexId;
				// Prefixes the text with "MDAttr_" and matches it to an enum member ignoring case;
				// text that matches no member makes Enum.Parse throw, which is reported and
				// rethrown.
				this.atType = (MetaDataFolderType)Enum.Parse(typeof(MetaDataFolderType), "MDAttr_" + attrType,true);
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error create meta data virtual folder",ex);
				throw ex;
			}
		}
	}
}
