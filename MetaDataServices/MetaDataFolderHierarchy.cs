using System;
using MetaDataExceptionManagement;
namespace MetaDataServices
{
	/// <summary>
	/// This class is used to capture a folder hierarchy link within m-schema. A m-schema 'folder' can have other sub-folders and all the folder links are captured within this class and stored on the MetaDataFolderHierarchy table.
	/// </summary>
	public class MetaDataFolderHierarchy : MetaDataObject
	{ 
		private string hId = null;
		private string pId = null;
		private string cId = null;
		
		/// <summary>
		/// Returns the unique identifier of the hierarchy link.
		/// </summary>
		public string HierarchyId {
			get { return hId; }
			set { hId = value; }
		}

		/// <summary>
		/// Returns the unique identifier of the parent folder.
		/// </summary>
		public string ParentId {
			get { return pId; }
			set { pId = value; }
		}

		/// <summary>
		/// Returns the unique identifier of the child folder.
		/// </summary>
		public string ChildId {
			get { return cId; }
			set { cId = value; }
		}

		/// <summary>
		/// This method creates the MetaDataFolderHierarchy.
		/// </summary>
		/// <param name="hierarchyId">The unique identifier of the hierarchy link.</param>
		/// <param name="parentId">The unique identifier of the parent folder.</param>
		/// <param name="childId">The unique identifier of the child folder.</param>
		public MetaDataFolderHierarchy(string hierarchyId, string parentId, string childId){
			try {
				hId = hierarchyId;
				pId = parentId;
				cId = childId;

			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error create new index element", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method compares the provided MetaDataFolderHierarchy to itself.
		/// </summary>
		/// <param name="value">The MetaDataFolderHierarchy to comare to.</param>
		/// <remarks>The row comparision is sorted according to the parent Id first, then on the child Id.</remarks>
		public int CompareTo(object value){
			try {
				int ret;
				// Types are matched by full type name, so a derived type never counts as equal and
				// is ordered by name against this one.
				if (value.GetType().ToString().Equals(GetType().ToString())) {
					MetaDataFolderHierarchy val = (MetaDataFolderHierarchy)value;
					// Orders by parent id, then child id; a null parent or child id here throws a
					// NullReferenceException, which is reported and rethrown.
					ret = pId.CompareTo(val.ParentId);
					if (ret == 0) {					
						ret = cId.CompareTo(val.ChildId);
					}
					return ret;		
				} else {
					// Compares the other type's name to this one's, the reverse of the usual
					// order, so mixed types sort by descending type name.
					return value.GetType().ToString().CompareTo(GetType().ToString());
				}
				
			} catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error comparing two index elements", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method returns the primry key for the MetaDataFolderHierarchy.
		/// </summary>
		public string GetKey() {
			try {
				// Key is the two ids joined with no separator, so parent "ab" with child "c" gives
				// the same key as parent "a" with child "bc".
				return pId + cId;
			} catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error getting key for " + GetType().ToString(), ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method updates the database value for the MetaDataFolderHierarchy.
		/// </summary>
		/// <param name="newObject">The new MetaDataFolderHierarchy to set the database value to.</param>
		/// <returns>int</returns>
		public int UpdateObject(MetaDataObject newObject){
			try {
				if (newObject.GetType().ToString().Equals(GetType().ToString())) {
					MetaDataFolderHierarchy val = (MetaDataFolderHierarchy)newObject;
					// HierarchyId is left as it was; only the parent and child links are copied.
					// Returns 1 on a copy and -1 when the type differs.
					ChildId = val.ChildId;
					ParentId = val.ParentId;
					return 1;
				}
				return -1;
			} catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error updating object", ex);
				throw ex;
			}
		}
	}
}
