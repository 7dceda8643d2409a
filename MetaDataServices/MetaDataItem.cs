using System;
using MetaDataExceptionManagement;
namespace MetaDataServices
{
	/// <summary>
	/// This class is used to capture an item within m-schema, an item can corespond to any data object within an organization. Common items can be files, application instances, xml documents, database objects. The definition of an item is open ended and the framework supports other item types.
	/// </summary>
	public class MetaDataItem : MetaDataObject
	{
		/// <summary>
		/// The sortable struct for a MetaDataItem.
		/// </summary>
		public struct MetaDataItemSort {
			/// <summary>
			/// The property name to sort on.
			/// </summary>
			public string PropertyName;

			/// <summary>
			/// The sort direction.
			/// </summary>
			public string ColumnSort;

			/// <summary>
			/// Creates a MetaDataItemSort.
			/// </summary>
			/// <param name="propertyName">The property name to sort on.</param>
			/// <param name="sort">The sort direction.</param>
			public MetaDataItemSort(string propertyName, string sort){
				PropertyName=propertyName;
				ColumnSort=sort;
			}
		}

		private string itemId = null;
		private string itemDesc = null;
		private string itemName = null;
		private long itemNum = 0;
		private DateTime itemModified;
		private string itemType = null;
		private string itemAppId1 = null;
		private string itemAppId2 = null;
	
		/// <summary>
		/// Returns the unique identifier of the item.
		/// </summary>
		public string ItemId {
			get { return itemId; }
			set { itemId = value; }
		}

		/// <summary>
		/// Returns the qualified item description (Ex. c:/temp/myFile.txt)
		/// </summary>
		public string ItemDescription {
			get { return itemDesc; }
			set {
				// Values longer than the column width are cut to VPOBJECT_OBJPATH characters, so
				// two long paths sharing that prefix end up equal.
				if (value != null && value.Length > MetaDataServices.MetaDatabase.VPOBJECT_OBJPATH) {
					itemDesc = value.Substring(0, MetaDataServices.MetaDatabase.VPOBJECT_OBJPATH);
				} else {
					itemDesc = value;
				}
			}
		}

		/// <summary>
		/// Returns the name of the item (Ex. myFile.txt)
		/// </summary>
		public string ItemName {
			get { return itemName; }
			set {
				// Names are cut to VPOBJECT_OBJNAME characters; the cut name is also what GetKey
				// and CompareTo see.
				if (value != null && value.Length > MetaDataServices.MetaDatabase.VPOBJECT_OBJNAME) {
					itemName = value.Substring(0, MetaDataServices.MetaDatabase.VPOBJECT_OBJNAME);
				} else {
					itemName = value;
				}
			}
		}

		/// <summary>
		/// Returns the extra numeric attribute for the item. This numeric value can hold any metric the item supports (Ex. file can have file size, url can have connection time as a metric).
		/// </summary>
		public long ItemNumeric {
			get { return itemNum; }
			set { itemNum = value; }
		}

		/// <summary>
		/// Returns the extra date attribute for the item. This date property can hold any date the item supports (Ex. file can have date modified as a date, database tables can have the last update date as the date).
		/// </summary>
		public DateTime ItemDate {
			get { return itemModified; }
			set { itemModified = value; }
		}

		/// <summary>
		/// Returns the item type for the item. Currently supported object types are application instance, file, url.
		/// </summary>
		public string ItemType {
			get { return itemType; }
			set { itemType = value; }
		}

		/// <summary>
		/// Returns a unique primary identifier for the item. The item firstApplicationId along with the item type must be unique within the entire meta-data schema.
		/// </summary>
		public string ItemFirstApplicationId {
			get { return itemAppId1; }
			set {
				// Cut to VPOBJECT_OBJAPPID characters; ids that differ only past that length
				// become the same id.
				if (value != null && value.Length > MetaDataServices.MetaDatabase.VPOBJECT_OBJAPPID) {
					itemAppId1 = value.Substring(0, MetaDataServices.MetaDatabase.VPOBJECT_OBJAPPID);
				} else {
					itemAppId1 = value;
				}
			}

		}
		
		/// <summary>
		/// Returns an optional secondary unique identifier for the item. The item secondApplicationId and the firstApplicationId (with item type must be unque) provides the ability to have a composite primary key for a given item.
		/// </summary>
		public string ItemSecondApplicationId {
			get { return itemAppId2; }
			set {
				if (value != null && value.Length > MetaDataServices.MetaDatabase.VPOBJECT_OBJAPPID2) {
					itemAppId2 = value.Substring(0, MetaDataServices.MetaDatabase.VPOBJECT_OBJAPPID2);
				} else {
					itemAppId2 = value;
				}
			}
		}

		/// <summary>
		/// This method creates the MetaDataItem.
		/// </summary>
		/// <param name="path">The qualified path of the item (Ex. c:/temp/myFile.txt).</param>
		/// <param name="name">The name of the item (Ex. myFile.txt).</param>
		/// <param name="size">The item's numeric attribute (ex. for a file, this value could represent file size).</param>
		/// <param name="modified">The item's date attribute (ex. for a file, this value could represent file modified date).</param>
		/// <param name="type">The item's type designator (ex. for a file, the type would equal FILE).</param>
		/// <param name="appId">The item's primary unique identifier.</param>
		public MetaDataItem(string path, string name, long size, DateTime modified, string type, string appId) : this(null, path, name, size, modified, type, appId, null) {}

		/// <summary>
		/// This method creates the MetaDataItem.
		/// </summary>
		/// <param name="id">The item's unique identifier.</param>
		/// <param name="path">The qualified path of the item (Ex. c:/temp/myFile.txt).</param>
		/// <param name="name">The name of the item (Ex. myFile.txt).</param>
		/// <param name="size">The item's numeric attribute (ex. for a file, this value could represent file size).</param>
		/// <param name="modified">The item's date attribute (ex. for a file, this value could represent file modified date).</param>
		/// <param name="type">The item's type designator (ex. for a file, the type would equal FILE).</param>
		/// <param name="appId">The item's primary unique identifier.</param>
		public MetaDataItem(string id, string path, string name, long size, DateTime modified, string type, string appId) : this(id, path, name, size, modified, type, appId, null) {}
		
		/// <summary>
		/// This method creates the MetaDataItem.
		/// </summary>
		/// <param name="path">The qualified path of the item (Ex. c:/temp/myFile.txt).</param>
		/// <param name="name">The name of the item (Ex. myFile.txt).</param>
		/// <param name="size">The item's numeric attribute (ex. for a file, this value could represent file size).</param>
		/// <param name="modified">The item's date attribute (ex. for a file, this value could represent file modified date).</param>
		/// <param name="type">The item's type designator (ex. for a file, the type would equal FILE).</param>
		/// <param name="firstAppId">The item's primary unique identifier.</param>
		/// <param name="secondAppId">The item's secondary unique identifier.</param>
		public MetaDataItem(string path, string name, long size, DateTime modified, string type, string firstAppId, string secondAppId) : this (null, path, name, size, modified, type, firstAppId, secondAppId) {}

		/// <summary>
		/// This method creates the MetaDataItem.
		/// </summary>
		/// <param name="id">The item's unique identifier.</param>
		/// <param name="path">The qualified path of the item (Ex. c:/temp/myFile.txt).</param>
		/// <param name="name">The name of the item (Ex. myFile.txt).</param>
		/// <param name="size">The item's numeric attribute (ex. for a file, this value could represent file size).</param>
		/// <param name="modified">The item's date attribute (ex. for a file, this value could represent file modified date).</param>
		/// <param name="type">The item's type designator (ex. for a file, the type would equal FILE).</param>
		/// <param name="firstAppId">The item's primary unique identifier.</param>
		/// <param name="secondAppId">The item's secondary unique identifier.</param>
		public MetaDataItem(string id, string path, string name, long size, DateTime modified, string type, string firstAppId, string secondAppId){
			// The id may be null; the manager always passes a new GUID.
			try {
				itemId = id;
				// Same truncation as the property setters, repeated here because the fields are
				// set directly rather than through the setters.
				if (path != null && path.Length > MetaDataServices.MetaDatabase.VPOBJECT_OBJPATH) {
					itemDesc = path.Substring(0, MetaDataServices.MetaDatabase.VPOBJECT_OBJPATH);
				} else {
					itemDesc = path;
				}
				if (name != null && name.Length > MetaDataServices.MetaDatabase.VPOBJECT_OBJNAME) {
					itemName = name.Substring(0, MetaDataServices.MetaDatabase.VPOBJECT_OBJNAME);
				} else {
					itemName = name;
				}
				itemNum = size;
				itemModified = modified;
				itemType = type;

				if (firstAppId != null && firstAppId.Length > MetaDataServices.MetaDatabase.VPOBJECT_OBJAPPID) {
					itemAppId1 = firstAppId.Substring(0, MetaDataServices.MetaDatabase.VPOBJECT_OBJAPPID);
				} else {
					itemAppId1 = firstAppId;
				}
				if (secondAppId != null && secondAppId.Length > MetaDataServices.MetaDatabase.VPOBJECT_OBJAPPID2) {
					itemAppId2 = secondAppId.Substring(0, MetaDataServices.MetaDatabase.VPOBJECT_OBJAPPID2);
				} else {
					itemAppId2 = secondAppId;
				}
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error creating new MetaDataItem", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method compares the provided MetaDataItem to itself.
		/// </summary>
		/// <param name="value">The MetaDataItem to comare to.</param>
		/// <remarks>The row comparision is sorted according to the item name first, then on the item description.</remarks>
		public int CompareTo(object value){
			try {
				int ret;
				if (value.GetType().ToString().Equals(GetType().ToString())) {
					MetaDataItem val = (MetaDataItem)value;
					// Orders by name, then by description; a null name or description on this side
					// throws.
					ret = itemName.CompareTo(val.ItemName);
					if (ret == 0) {					
						ret = itemDesc.CompareTo(val.ItemDescription);
						return ret;
					}
					
					return ret;		
				} else {
					return value.GetType().ToString().CompareTo(GetType().ToString());
				}
				
			} catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error comparing two data items", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method returns the primry key for the item.
		/// </summary>
		public string GetKey() {
			try {
				string aName = itemName;
				string aType = itemType;
				string afirst = itemAppId1;
				string asecond = itemAppId2;

				// Null parts count as empty, so the key is name, type and both application ids
				// joined with no separator; a null part and an empty part give the same key.
				if (aName == null) aName = "";
				if (aType == null) aType = "";
				if (afirst == null) afirst = "";
				if (asecond == null) asecond = "";

				return aName + aType + afirst + asecond;
			} catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error getting key for " + GetType().ToString(), ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method updates the database value for the MetaDataItem.
		/// </summary>
		/// <param name="newObject">The new MetaDataItem to set the database value to.</param>
		/// <returns>int</returns>
		public int UpdateObject(MetaDataObject newObject){
			try {
				if (newObject.GetType().ToString().Equals(GetType().ToString())) {
					MetaDataItem val = (MetaDataItem)newObject;						
					// Every field except ItemId is copied through the setters, so truncation
					// applies again. Returns 1 on a copy and -1 when the type differs.
					ItemDate = val.ItemDate;
					ItemDescription = val.ItemDescription;
					ItemFirstApplicationId = val.ItemFirstApplicationId;
					ItemName = val.ItemName;
					ItemNumeric = val.ItemNumeric;
					ItemSecondApplicationId = val.ItemSecondApplicationId;
					ItemType = val.ItemType;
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
