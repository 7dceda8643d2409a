using System;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// This class is used to capture a folder index attribute link within m-schema. A m-schema 'folder' has a set of contextual attributes within an index and all those attributes are captured within this class and stored on the MetaDataFolderIndex table.
	/// </summary>
	public class MetaDataFolderIndex : MetaDataObject
	{
		private string aiId = null;
		private string fldrId = null;

		/// <summary>
		/// Returns the unique identifier of the attribute index.
		/// </summary>
		public string AttrIndexId {
			get { return aiId; }
			set { aiId = value; }
		}

		/// <summary>
		/// Returns the unique identifier of the folder.
		/// </summary>
		public string FolderId {
			get { return fldrId; }
			set { fldrId = value; }
		}

		/// <summary>
		/// This method creates the MetaDataFolderIndex.
		/// </summary>
		/// <param name="attrIndexId">The unique identifier of the attribute index.</param>
		/// <param name="folderId">The unique identifier of the folder.</param>
		public MetaDataFolderIndex(string attrIndexId, string folderId){
			try {
				aiId = attrIndexId;
				fldrId = folderId;

			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error create new folder index", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method compares the provided MetaDataFolderIndex to itself.
		/// </summary>
		/// <param name="value">The MetaDataFolderIndex to comare to.</param>
		/// <remarks>The row comparision is sorted according to the attribute index id first, then on the folder id.</remarks>
		public int CompareTo(object value){
			try {
				int ret;
				// A different type never compares equal and is ordered by its type name.
				if (value.GetType().ToString().Equals(GetType().ToString())) {
					MetaDataFolderIndex val= (MetaDataFolderIndex)value;
					// Orders by attribute index id, then folder id; either being null on this side
					// throws.
					ret = aiId.CompareTo(val.AttrIndexId);
					if (ret == 0) {					
						ret = fldrId.CompareTo(val.FolderId);
					}
					return ret;		
				} else {
					return value.GetType().ToString().CompareTo(GetType().ToString());
				}
				
			} catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error comparing two folder indexes", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method returns the primry key for the MetaDataFolderIndex.
		/// </summary>
		public string GetKey() {
			try {
				// Key joins the two ids with no separator, so "ab"+"c" and "a"+"bc" give the same
				// key.
				return aiId + fldrId;
			} catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error getting key for " + GetType().ToString(), ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method updates the database value for the MetaDataFolderIndex.
		/// </summary>
		/// <param name="newObject">The new MetaDataFolderIndex to set the database value to.</param>
		/// <returns>int</returns>
		public int UpdateObject(MetaDataObject newObject){
			// Not needed
			return -1;
		}
	}
}
