using System;
using MetaDataExceptionManagement;
namespace MetaDataServices
{
	/// <summary>
	/// This class is used to capture an index attribute link within m-schema. A m-schema 'folder' has a set of contextual attributes within an index and all those attributes are captured within this class and stored on the MetaDataIndexElement table.
	/// </summary>
	public class MetaDataIndexElement : MetaDataObject
	{
		private string aiId = null;
		private string aId = null;
		private AttrIndexRelevance rel = AttrIndexRelevance.NotSet;

		/// <summary>
		/// Returns the attribute relevance within the index.
		/// </summary>
		public AttrIndexRelevance AttrRelevance {
			get { return rel; }
			set { rel = value; }
		}

		/// <summary>
		/// Returns the unique identifier of the attribute index.
		/// </summary>
		public string AttrIndexId {
			get { return aiId; }
			set { aiId = value; }
		}

		/// <summary>
		/// Returns the unique identifier of the attribute.
		/// </summary>
		public string AttrId {
			get { return aId; }
			set { aId = value; }
		}

		/// <summary>
		/// This method creates the MetaDataIndexElement.
		/// </summary>
		/// <param name="attrIndexId">The unique identifier of the attribute index.</param>
		/// <param name="attrId">The unique identifier of the folder.</param>
		/// <param name="relevance">The attribute relevance in the index.</param>
		public MetaDataIndexElement(string attrIndexId, string attrId, AttrIndexRelevance relevance){
			try {
				aiId = attrIndexId;
				aId = attrId;
				rel = relevance;
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error create new index element", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method compares the provided MetaDataIndexElement to itself.
		/// </summary>
		/// <param name="value">The MetaDataIndexElement to comare to.</param>
		/// <remarks>The row comparision is sorted according to the attribute index id first, then on the attribute id.</remarks>
		public int CompareTo(object value){
			try {
				int ret;
				// A different type never compares equal and is ordered by its type name.
				if (value.GetType().ToString().Equals(GetType().ToString())) {
					MetaDataIndexElement val = (MetaDataIndexElement)value;
					// Orders by attribute index id, then attribute id; relevance takes no part in
					// ordering or in the key.
					ret = aiId.CompareTo(val.AttrIndexId);
					if (ret == 0) {					
						ret = aId.CompareTo(val.AttrId);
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
		/// This method returns the primry key for the MetaDataIndexElement.
		/// </summary>
		public string GetKey() {
			try {
				// Key joins index id and attribute id with no separator, so two elements that
				// differ only in relevance share a key.
				return aiId + aId;
			} catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error getting key for " + GetType().ToString(), ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method updates the database value for the MetaDataIndexElement.
		/// </summary>
		/// <param name="newObject">The new MetaDataIndexElement to set the database value to.</param>
		/// <returns>int</returns>
		public int UpdateObject(MetaDataObject newObject){
			// Not needed
			return -1;
		}
	}
}
