/*
 * Presents a MetaDataServices.MetaDataItem under mail-oriented property names, reading and writing
 * straight through to the wrapped item. Size maps to its numeric field, and EntryId and StoreId
 * map to its first and second application ids. A new base item can be built from parts, which
 * requires non-blank entry and store ids. Alternatively, an existing item can be adopted. Either
 * constructor publishes any failure through the exception manager before rethrowing it.
 */
namespace OutlookScannerLibraries {
   public class OutlookMetaDataItem {      
      // private variables
      private MetaDataServices.MetaDataItem baseItem;

      /// <summary>
      /// Name
      /// </summary>
      public string Name {
         get {
            return baseItem.ItemName;
         }
         set {
            baseItem.ItemName = value;
         }
      }
      
      /// <summary>
      /// Description
      /// </summary>
      public string Description {
         get {
            return baseItem.ItemDescription;
         }
         set {
            baseItem.ItemDescription = value;
         }
      }

      /// <summary>
      /// ItemType
      /// </summary>
      public string ItemType {
         get {
            return baseItem.ItemType;
         }
         set {
            baseItem.ItemType = value;
         }
      }

      /// <summary>
      /// Size
      /// </summary>
      public long Size {
         get {
            // Size is kept in the base item's generic ItemNumeric field rather than a dedicated
            // size field.
            return baseItem.ItemNumeric;
         }
         set {
            baseItem.ItemNumeric = value;
         }
      }
      
      /// <summary>
      /// ItemDate
      /// </summary>
      public System.DateTime ItemDate {
         get {
            return baseItem.ItemDate;
         }
         set {
            baseItem.ItemDate = value;
         }
      }
      
      /// <summary>
      /// EntryId
      /// </summary>
      public string EntryId {
         get {
            // EntryId uses the first application id slot, matching the constructor, which passes
            // entryId just before storeId.
            return baseItem.ItemFirstApplicationId;
         }
         set {
            baseItem.ItemFirstApplicationId = value;
         }
      }

      /// <summary>
      /// StoreId
      /// </summary>
      public string StoreId {
         get {
            // StoreId uses the second application id slot, the last argument given to the base
            // item's constructor.
            return baseItem.ItemSecondApplicationId;
         }
         set {
            baseItem.ItemSecondApplicationId = value;
         }
      }

      /// <summary>
      /// Base Item
      /// </summary>
      public MetaDataServices.MetaDataItem BaseItem {
         // There is no setter, so the wrapped item is fixed once a constructor has run.
         get {
            return baseItem;
         }
      }

      // Common constructor wrapper
      public OutlookMetaDataItem(string name,
                                 string description,
                                 System.DateTime itemdate,
                                 long   itemsize,
                                 string entryId,
                                 string storeId) :
         this(null,
              name,
              description,
              itemdate,
              itemsize,
              entryId,
              storeId) {
 
      }

      /// <summary>
      /// uniqueId may be null, as the constructor without it passes null here. Entry and store ids
      /// are checked before the base item is created.
      /// </summary>
      public OutlookMetaDataItem(string uniqueId,
                                 string name,
                                 string description,
                                 System.DateTime itemdate,
                                 long   itemsize,
                                 string entryId,
                                 string storeId) {
         try {
            // Blank text counts as missing. For example, "  " trims to length 0 and is rejected
            // just like null.
            if ( (entryId == null) || (entryId.Trim().Length == 0) ) {
               throw new System.ArgumentNullException("Null entry Id passed to outlook mail data item constructor");
            }
            if ( (storeId == null) || (storeId.Trim().Length == 0) ) {
               throw new System.ArgumentNullException("Null store Id passed to outlook mail data item constructor");
            }
            // The base item's constructor takes its arguments in a different order from this
            // constructor: description, size, date, name, entryId, storeId.
            baseItem = new MetaDataServices.MetaDataItem(uniqueId,
                                                         description,
                                                         itemsize,
                                                         itemdate,
                                                         name,
                                                         entryId,
                                                         storeId);
         }
         catch(System.Exception e) {
            // The failure is logged wrapped in an ApplicationException, but the caller receives
            // the original exception object.
            Microsoft.ApplicationBlocks.ExceptionManagement.ExceptionManager.Publish(new System.ApplicationException("Error creating new outlook meta data item",e));
            throw e;
         }
      }

      public OutlookMetaDataItem(MetaDataServices.MetaDataItem item) {
         try {
            // Only null is rejected. The given item's fields are not checked and are used as they
            // are.
            if (item == null) {
               throw new System.ArgumentNullException("Null MetaDataItem passed to constructor");
            }
            baseItem = item;
         }
         catch(System.Exception e) {
            Microsoft.ApplicationBlocks.ExceptionManagement.ExceptionManager.Publish(new System.ApplicationException("Error creating new outlook meta data item",e));
            throw e;
         }
      }
   }
}
