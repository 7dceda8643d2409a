using System;

using MetaDataExceptionManagement;
namespace MetaDataServices
{
	/// <summary>
	/// This class is used to capture an index item link within m-schema. A m-schema 'index item' is a reference to a folder within a given index and all those entries are captured within this class and stored on the MetaDataIndexItem table.
	/// </summary>
	public class MetaDataIndexItem : MetaDataObject
	{
		private string aiId = null;
		private string iId = null;

		/// <summary>
		/// Returns the unique identifier of the attribute index.
		/// </summary>
		public string AttrIndexId {
			get { return aiId; }
			set { aiId = value; }
		}

		/// <summary>
		/// Returns the unique identifier of the datastore item.
		/// </summary>
		public string ItemId {
			get { return iId; }
			set { iId = value; }
		}

		/// <summary>
		/// This method creates the MetaDataIndexElement.
		/// </summary>
		/// <param name="attrIndexId">The unique identifier of the attribute index.</param>
		/// <param name="itemId">The unique identifier of the datastore item.</param>
		public MetaDataIndexItem(string attrIndexId, string itemId){
			try {
				aiId = attrIndexId;
				iId = itemId;
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error create new index element", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method compares the provided MetaDataIndexItem to itself.
		/// </summary>
		/// <param name="value">The MetaDataIndexItem to comare to.</param>
		/// <remarks>The row comparision is sorted according to the attribute index id first, then on the item id.</remarks>
		public int CompareTo(object value){
			try {
				int ret;
				if (value.GetType().ToString().Equals(GetType().ToString())) {
					MetaDataIndexItem val = (MetaDataIndexItem)value;
					// Orders by attribute index id, then item id; a null id on this side throws.
					ret = aiId.CompareTo(val.AttrIndexId);
					if (ret == 0) {					
						ret = iId.CompareTo(val.ItemId);
					}
					return ret;		
				} else {
					return value.GetType().ToString().CompareTo(GetType().ToString());
				}
				
			} catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error comparing two index elements", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method returns the primry key for the MetaDataIndexItem.
		/// </summary>
		public string GetKey() {
			try {
				// Key joins index id and item id with no separator, so "ab"+"c" and "a"+"bc"
				// collide.
				return aiId + iId;
			} catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error getting key for " + GetType().ToString(), ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method updates the database value for the MetaDataIndexItem.
		/// </summary>
		/// <param name="newObject">The new MetaDataIndexItem to set the database value to.</param>
		/// <returns>int</returns>
		public int UpdateObject(MetaDataObject newObject){
			// Not needed
			return -1;
		}
	}
}
