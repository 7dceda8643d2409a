using System;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// This class provides a rule server enabled data manager. The internals of m-schema are insulated from the outside world by this manager class. Use this class to add data to m-schema.
	/// </summary>
	public class MetaDataManager {
		private MetaDatabase db;
		/// <summary>
		/// Batch size used when none is given; the same value is used for every buffer.
		/// </summary>
		private static int DEFAULTINSERTCOUNT=10000;
		private MetaDataRuleServer ruleServer;

		MetaDataBuffer fldrBuffer=null;
		MetaDataBuffer itemBuffer=null;
		MetaDataUniqueBuffer attrBuffer=null;
		MetaDataBuffer hierarchyBuffer=null;
		MetaDataBuffer indexBuffer=null;
		MetaDataBuffer indexAttrBuffer=null;
		MetaDataBuffer indexItemBuffer=null;
		MetaDataBuffer fldrIndexBuffer=null;
		System.Collections.ArrayList updatedIndexList=null;
		/// <summary>
		/// Off by default, so Create methods never look for an existing row until a caller turns
		/// this on.
		/// </summary>
		bool queryData=false;
		bool bufferData=true;
		bool updateAllIndexes=false;

		/// <summary>
		/// Determines wether data is queried from the database during attempted insert operations.  In certain data loading scenarios, the operator knows for certain that the data does not exist and querying the database is not needed.
		/// </summary>
		public bool QueryDatabaseForData {
			get { return queryData; }
			// Also turns the existence check on or off in the four link buffers; the item, folder,
			// index and attribute buffers are left untouched.
			set {
				queryData=value;
				if (queryData==true) {
					if (hierarchyBuffer!=null) hierarchyBuffer.CheckForExistence=true;
					if (indexAttrBuffer!=null) indexAttrBuffer.CheckForExistence=true;
					if (indexItemBuffer!=null) indexItemBuffer.CheckForExistence=true;
					if (fldrIndexBuffer!=null) fldrIndexBuffer.CheckForExistence=true;
				} else {
					if (hierarchyBuffer!=null) hierarchyBuffer.CheckForExistence=false;
					if (indexAttrBuffer!=null) indexAttrBuffer.CheckForExistence=false;
					if (indexItemBuffer!=null) indexItemBuffer.CheckForExistence=false;
					if (fldrIndexBuffer!=null) fldrIndexBuffer.CheckForExistence=false;
				}
			}
		}

		/// <summary>
		/// Holds the batch insert number, once this number is reached an insert is performed. Use this method to tune the insert performance of the rule server. Default is 10,000.
		/// </summary>
		public int InsertBatchSize {
			get {
				// Returns -1 when the manager was built without buffers, meaning direct writes.
				if (itemBuffer!=null)
					return itemBuffer.BufferSize;
				else
					return -1;
			}
			// Zero writes out everything first and then switches to direct writes. The buffers
			// stay allocated, so a later positive value switches buffering back on.
			set {
				if (value<0)
					throw new ApplicationException("Invalid value set for insert batch size");
				else if (value==0) {
					FlushAll();
					bufferData=false;
				} else {
					bufferData=(itemBuffer!=null);
					// indexBuffer is never resized here and keeps the size it was built with.
					if (fldrBuffer!=null)
						fldrBuffer.BufferSize=value;
					if (itemBuffer!=null)
						itemBuffer.BufferSize=value;
					if (hierarchyBuffer!=null)
						hierarchyBuffer.BufferSize=value;
					if (indexAttrBuffer!=null)
						indexAttrBuffer.BufferSize=value;
					if (indexItemBuffer!=null)
						indexItemBuffer.BufferSize=value;
					if (fldrIndexBuffer!=null)
						fldrIndexBuffer.BufferSize=value;				
				}
			}
		}

		/// <summary>
		/// This method returns the MetaDataRuleServer instance.  The rule server is used to perform the rule logic.  In general you do not need to access the rule server.  See the rule server sample provided with the m-schema.
		/// </summary>
		public MetaDataRuleServer RuleServer {
			get { return ruleServer; }
		}

		/// <summary>
		/// This method returns the MetaDatabase instance.  
		/// </summary>
		public MetaDatabase Database {
			get { return db; }
		}		

		/// <summary>
		/// This method creates a MetaDataManager instance using the defaults insert count.
		/// </summary>
		/// <param name="database">The MetaDatabase this manager will use to insert and query rows.</param>
		/// <param name="metaDataRuleServer">The MetaDataRuleServer instance the manager will use to perfrom the rule logic.</param>
		public MetaDataManager(MetaDatabase database, MetaDataRuleServer metaDataRuleServer) : this(database, metaDataRuleServer, DEFAULTINSERTCOUNT) { }

		/// <summary>
		/// This method creates a MetaDataManager instance using the defaults insert count.
		/// </summary>
		/// <param name="database">The MetaDatabase this manager will use to insert and query rows.</param>
		/// <param name="metaDataRuleServer">The MetaDataRuleServer instance the manager will use to perfrom the rule logic.</param>
		/// <param name="insertCount">The number of rows to buffer before inserting.  This number can be tune to maximize insert performace.</param>
		public MetaDataManager(MetaDatabase database, MetaDataRuleServer metaDataRuleServer, int insertCount) {
			try {
				// A null database raises a NullReferenceException rather than an
				// ArgumentNullException.
				if (database==null)
					throw new NullReferenceException("Null database reference passed to data manager");
				else if (metaDataRuleServer==null)
					throw new ArgumentNullException("metaDataRuleManager");
				else {
					db=database;
					ruleServer=metaDataRuleServer;
					bufferData=true;
					// A count of zero or less builds no buffers, and every call writes straight to
					// the database.
					if (insertCount<=0)
						bufferData=false;
					if (bufferData) {
						fldrBuffer=new MetaDataBuffer(db, insertCount);
						itemBuffer=new MetaDataBuffer(db, insertCount);
						attrBuffer=new MetaDataUniqueBuffer(db);
						// The attribute buffer is loaded with the existing attributes up front and
						// has no batch size.
						attrBuffer.Load("MetaDataAttr");
						hierarchyBuffer=new MetaDataBuffer(db, insertCount);
						indexBuffer=new MetaDataBuffer(db, insertCount);
						indexAttrBuffer=new MetaDataBuffer(db, insertCount);
						indexItemBuffer=new MetaDataBuffer(db, insertCount);
						fldrIndexBuffer=new MetaDataBuffer(db, insertCount);
						// updateAllIndexes is always false when this runs, so updatedIndexList
						// stays null.
						if (updateAllIndexes)
							updatedIndexList=new System.Collections.ArrayList(insertCount);
					}
				}
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error creating meta data manager", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method attaches the specified item to the specified index.
		/// </summary>
		/// <param name="index">The attribute index to attach to.</param>
		/// <param name="item">The item to attach to the index.</param>
		public void AttachItemToIndex(string index, MetaDataItem item) {
			try {
				// The item must already have an id; in buffered mode it may not yet be in the
				// database.
				MetaDataIndexItem indexItem=new MetaDataIndexItem(index, item.ItemId);
				if (bufferData==true) {
					indexItemBuffer.Add(indexItem);
				} else {
					// Delete before insert so that attaching twice leaves a single row rather than
					// raising a key clash.
					db.DeleteObject(indexItem);
					db.InsertObject(indexItem);
				}
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error attaching item to index", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method attaches the specified item to the specified index.
		/// </summary>
		/// <param name="index">The attribute index to attach to.</param>
		/// <param name="item">The item to attach to the index.</param>
		public void AttachItemToIndex(MetaDataAttrIndex index, MetaDataItem item) {
			AttachItemToIndex(index.AttrIndexId, item);
		}

		/// <summary>
		/// This method attaches the specified attribute index to the specified folder.
		/// </summary>
		/// <param name="index">The attribute index to attach to the folder.</param>
		/// <param name="folder">The folder to attach to the index.</param>
		public void AttachIndexToFolder(MetaDataAttrIndex index, MetaDataFolder folder) {
			try {
				MetaDataFolderIndex fldrIndex=new MetaDataFolderIndex(index.AttrIndexId, folder.FolderId);
				if (bufferData==true) {
					fldrIndexBuffer.Add(fldrIndex);
				} else {
					db.DeleteObject(fldrIndex);
					db.InsertObject(fldrIndex);
				}
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error attaching index to folder", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method attaches the specified folder to the specified folder.  This call establishes a folder hierarchy.
		/// </summary>
		/// <param name="parentFolder">The parent folder of the hierarchy.</param>
		/// <param name="childFolder">The child folder of the hierarchy.</param>
		public void AttachSubFolderToFolder(MetaDataFolder parentFolder, MetaDataFolder childFolder) {
			try {
				AttachSubFolderToFolder(parentFolder.FolderId,childFolder.FolderId);
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error attaching item to index", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method attaches the specified folder to the specified folder.  This call establishes a folder hierarchy.
		/// </summary>
		/// <param name="parentFolderId">The parent folder id of the hierarchy.</param>
		/// <param name="childFolderId">The child folder id of the hierarchy.</param>
		public void AttachSubFolderToFolder(string parentFolderId, string childFolderId) {
			try {
				// Each link gets a new GUID, so without buffering the delete before the insert
				// matches no earlier link for the same folders.
				string id=System.Guid.NewGuid().ToString();
				MetaDataFolderHierarchy fldrHier=new MetaDataFolderHierarchy(id, parentFolderId, childFolderId);
				if (bufferData==true) {
					hierarchyBuffer.Add(fldrHier);
				} else {
					db.DeleteObject(fldrHier);
					db.InsertObject(fldrHier);
				}		
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error attaching item to index", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method attaches the specified folder to the ROOT level of the folder hierarchy.  All root level folders are displayed.
		/// </summary>
		/// <param name="folder">The folder to attach to the root.</param>
		public void AttachFolderToRoot(MetaDataFolder folder) {
			try {
				string id=System.Guid.NewGuid().ToString();
				// "ROOT" stands in for the parent id of top-level folders.
				MetaDataFolderHierarchy fldrHier=new MetaDataFolderHierarchy(id, "ROOT", folder.FolderId);
				if (bufferData==true) {
					hierarchyBuffer.Add(fldrHier);
				} else {
					db.DeleteObject(fldrHier);
					db.InsertObject(fldrHier);
				}
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error attaching folder to root", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method files the folders that a scan attached to the ROOT level under the start folder, where the folder creation files them: disk folders under Jalrolio\Scanned Content, the Outlook Items folder under Jalrolio (a scan that added to it found it there).  Before the first folder creation they stay at the ROOT level.
		/// </summary>
		public void AttachRootFoldersToStart() {
			try {
				FlushAll();
				MetaDataFolder start=db.GetFolderByPath("ROOT", "Jalrolio");
				MetaDataFolder scanned=db.GetFolderByPath("ROOT", @"Jalrolio\Scanned Content");
				if (start==null || scanned==null) return;
				foreach (MetaDataFolder folder in db.GetRootFolders()) {
					MetaDataFolder parent=null;
					if (folder.FolderType==MetaDataFolderType.OS_Drive || folder.FolderType==MetaDataFolderType.OS_Directory) parent=scanned;
					else if (folder.FolderType==MetaDataFolderType.Outlook) parent=start;
					else continue;
					db.UpdateFolderRoot(folder.FolderId, false);
					bool attached=false;
					foreach (MetaDataFolder sub in db.GetSubFolders(parent.FolderId))
						attached=attached || sub.FolderId==folder.FolderId;
					if (!attached) AttachSubFolderToFolder(parent.FolderId, folder.FolderId);
				}
				FlushAll();
			} catch (Exception ex) {
				ExceptionHandler.HandleMethodException("Error attaching root folders to the start folder", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method attaches the specified attr to the specified index with the relevance that is located within the specified attr.
		/// </summary>
		/// <param name="index">The attribute index to attach to.</param>
		/// <param name="attr">The attribute to attach.</param>
		public void AttachAttrToIndex(MetaDataAttrIndex index, MetaDataAttr attr) {
			if (index==null) throw new ArgumentNullException("Null attr index passed to attach attr to index");
			else if (attr==null) throw new ArgumentNullException("Null attr passed to attach attr to index");
			AttachAttrToIndex(index.AttrIndexId, attr.AttrId, attr.AttrRelevance);
		}

		/// <summary>
		/// This method attaches the attr to the index with the specific relevance.  
		/// </summary>
		/// <param name="index">The attribute index to attach to.</param>
		/// <param name="attrId">The attribute to attach.</param>
		/// <param name="attrRelevance">The attribute relevance assigned to the attached attr.</param>
		public void AttachAttrToIndex(MetaDataAttrIndex index, string attrId, AttrIndexRelevance attrRelevance) {
			// An empty attribute id also raises ArgumentNullException.
			if (index==null) throw new ArgumentNullException("Null attr index passed to attach attr to index");
			else if (attrId==null||attrId.Length==0) throw new ArgumentNullException("Null attr id passed to attach attr to index");
			AttachAttrToIndex(index.AttrIndexId, attrId, attrRelevance);
		}

		/// <summary>
		/// This method attaches the attr to the index with the specific relevance. 		
		/// </summary>
		/// <param name="indexId">The attribute index id to attach to.</param>
		/// <param name="attrId">The attr id to attach to the index.</param>
		/// <param name="attrRelevance">The attribute index to attach.</param>
		public void AttachAttrToIndex(string indexId, string attrId, AttrIndexRelevance attrRelevance) {
			if (indexId==null||indexId.Length==0) throw new ArgumentNullException("Null attr index passed to attach attr to index");
			else if (attrId==null||attrId.Length==0) throw new ArgumentNullException("Null attr id passed to attach attr to index");
			try {
				MetaDataIndexElement indexElement=new MetaDataIndexElement(indexId, attrId, attrRelevance);
				if (bufferData==true) {
					// Records the index so FlushAll can recount it later; only used when
					// updateAllIndexes is set.
					if (updateAllIndexes) updatedIndexList.Add(indexId);
					indexAttrBuffer.Add(indexElement);
				} else {
					db.DeleteObject(indexElement);
					db.InsertObject(indexElement);
					// The index's attribute counts are refreshed after each direct write, since no
					// batch flush will do it.
					db.UpdateIndexAttrCounts(indexId);
				}
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error attaching item to index", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method creates an item in m-schema. If the item already exists no new item is created and the pre-existing item is returned.
		/// </summary>
		/// <param name="path">The qualified path of the item (Ex. c:/temp/myFile.txt).</param>
		/// <param name="name">The name of the item (Ex. myFile.txt).</param>
		/// <param name="size">The item's numeric attribute (ex. for a file, this value could represent file size).</param>
		/// <param name="modified">The item's date attribute (ex. for a file, this value could represent file modified date).</param>
		/// <param name="type">The item's type designator (ex. for a file, the type would equal FILE).</param>
		public MetaDataItem CreateItem(string path, string name, long size, DateTime modified, string type) {
			return CreateItem(path, name, size, modified, type, null);
		}

		/// <summary>
		/// This method creates an item in m-schema. If the item already exists no new item is created and the pre-existing item is returned.
		/// </summary>
		/// <param name="path">The qualified path of the item (Ex. c:/temp/myFile.txt).</param>
		/// <param name="name">The name of the item (Ex. myFile.txt).</param>
		/// <param name="size">The item's numeric attribute (ex. for a file, this value could represent file size).</param>
		/// <param name="modified">The item's date attribute (ex. for a file, this value could represent file modified date).</param>
		/// <param name="type">The item's type designator (ex. for a file, the type would equal FILE).</param>
		/// <param name="applicationId">The item's primary unique identifier.</param>
		public MetaDataItem CreateItem(string path, string name, long size, DateTime modified, string type, string applicationId) {
			return CreateItem(path, name, size, modified, type, applicationId, null);
		}

		/// <summary>
		/// This method creates an item in m-schema. If the item already exists no new item is created and the pre-existing item is returned.
		/// </summary>
		/// <param name="path">The qualified path of the item (Ex. c:/temp/myFile.txt).</param>
		/// <param name="name">The name of the item (Ex. myFile.txt).</param>
		/// <param name="size">The item's numeric attribute (ex. for a file, this value could represent file size).</param>
		/// <param name="modified">The item's date attribute (ex. for a file, this value could represent file modified date).</param>
		/// <param name="type">The item's type designator (ex. for a file, the type would equal FILE).</param>
		/// <param name="firstApplicationId">The item's primary unique identifier.</param>
		/// <param name="secondApplicationId">The item's secondary unique identifier.</param>
		public MetaDataItem CreateItem(string path, string name, long size, DateTime modified, string type, string firstApplicationId, string secondApplicationId) {
			try {
				string id=System.Guid.NewGuid().ToString();
				MetaDataItem item=null;
				if (queryData) {
					// FILE and URL items, and items without a first application id, are looked up
					// by path; all others by their application ids. Type must not be null when
					// queryData is set.
					if (type.Equals("FILE")||type.Equals("URL"))
						item=db.GetObjectFromPath(path);
					else if (firstApplicationId==null || firstApplicationId.Trim().Length==0)
						item=db.GetObjectFromPath(path);
					else
						item=db.GetObjectFromApplicationIds(firstApplicationId, secondApplicationId);
				}
				// When no existing item is found or queryData is off, a new item is always
				// created, so repeated calls without querying create duplicates.
				if (item==null) {
					item=new MetaDataItem(id, path, name, size, modified, type, firstApplicationId, secondApplicationId);
					if (bufferData==true) 
						itemBuffer.Add(item);
					else {
						db.DeleteObject(item);
						db.InsertObject(item);
					}
					return item;
				} else {
					return item;
				}
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error inserting attr value", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method creates an attribute index with the specified list of attributes.  All attributes in the index have their index relevance set to active.  To change specifc attribute relevance wthin the index, use the specicalized goverance package meta-manager.  If the index already exists no new index is created and the pre-existing attribute index is returned.
		/// </summary>
		/// <param name="attrList">The list of attributes to include in the newly created index.  To create an empty ad-hoc mulit-dimensional bucket, create an index with an empty attribute list.</param>
		public MetaDataAttrIndex CreateIndex(System.Collections.Hashtable attrList) {
			return this.CreateIndex(attrList, null);
		}

		/// <summary>
		/// This method creates an attribute index with the specified list of attributes.  All attributes in the index have their index relevance set to active.  To change specifc attribute relevance wthin the index, use the specicalized goverance package meta-manager.  If the index already exists no new index is created and the pre-existing attribute index is returned.
		/// </summary>
		/// <param name="attrList">The list of attributes to include in the newly created index.  To create an empty ad-hoc mulit-dimensional bucket, create an index with an empty attribute list.</param>
		/// <param name="itemList">The list of items to be attached to the index.</param>
		public MetaDataAttrIndex CreateIndex(System.Collections.Hashtable attrList, System.Collections.ArrayList itemList) {
			try {
				if (itemList==null) itemList=new System.Collections.ArrayList();
				MetaDataAttrIndex index=null;
				// The attributes are taken in Hashtable order, which is not defined; the index
				// lookup receives them in that order.
				MetaDataAttr[] attrs=new MetaDataAttr[attrList.Count];
				attrList.Values.CopyTo(attrs, 0);
				if (queryData)
					index=db.GetIndexFromAttrs(attrs);
				if (index==null) {
					string id=System.Guid.NewGuid().ToString();
					index=new MetaDataAttrIndex(id, attrList);
					if (bufferData==true) 
						this.indexBuffer.Add(index);
					else
						db.InsertObject(index);
					// Attributes are attached only to a new index; an existing index keeps its
					// attribute list.
					foreach (System.Collections.DictionaryEntry attr in attrList) {
						AttachAttrToIndex(index, (MetaDataAttr)attr.Value);
					}
				}
				// Items are attached whether the index is new or was found.
				if (itemList!=null && itemList.Count>0) {
					for (int i=0;i<itemList.Count;i++) {
						AttachItemToIndex(index, (MetaDataItem)itemList[i]);
					}
				}				
				return index;
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error inserting attr value", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This metdod creates a new folder within  the supplied attribute index.  If the folder already exists no new folder is created and the pre-existing folder is returned.
		/// </summary>
		/// <param name="folderName">The name of the folder.</param>
		/// <param name="folderType">The folder type.</param>
		/// <param name="index">The attribute index to associate to the folder.  The folder will be populated when data facts are presented (M-Instances).</param>
		public MetaDataFolder CreateFolder(string folderName, MetaDataFolderType folderType, MetaDataAttrIndex index) {
			return CreateFolder(folderName, folderType, index.AttrIndexId);
		}

		/// <summary>
		/// This metdod creates a new folder within the specified attribute index.  If the folder already exists no new folder is created and the pre-existing folder is returned.
		/// </summary>
		/// <param name="folderName">The name of the folder.</param>
		/// <param name="folderType">The folder type.</param>
		/// <param name="indexId">The attribute index id to associate to the folder.  The folder will be populated when data facts are presented (M-Instances).</param>
		public MetaDataFolder CreateFolder(string folderName, MetaDataFolderType folderType, string indexId) {
			return CreateFolder(null, folderName, folderType, indexId);
		}

		/// <summary>
		/// This metdod creates a new folder within the supplied attribute index.  If the folder already exists no new folder is created and the pre-existing folder is returned.
		/// </summary>
		/// <param name="folderId">The id of the folder.</param>
		/// <param name="folderName">The name of the folder.</param>
		/// <param name="folderType">The folder type.</param>
		/// <param name="index">The attribute index to associate to the folder.  The folder will be populated when data facts are presented (M-Instances).</param>
		public MetaDataFolder CreateFolder(string folderId, string folderName, MetaDataFolderType folderType, MetaDataAttrIndex index) {
			return CreateFolder(folderId, folderName, folderType, index.AttrIndexId);
		}

		/// <summary>
		/// This metdod creates a new folder within  the specified attribute index.  If the folder already exists no new folder is created and the pre-existing folder is returned.
		/// </summary>
		/// <param name="folderId">The id of the folder.</param>
		/// <param name="folderName">The name of the folder.</param>
		/// <param name="folderType">The folder type.</param>
		/// <param name="indexId">The attribute index id to associate to the folder.  The folder will be populated when data facts are presented (M-Instances).</param>
		public MetaDataFolder CreateFolder(string folderId, string folderName, MetaDataFolderType folderType, string indexId) {
			try {
				// A generated id is used only when none is given; lookup is by name and index id,
				// not by this id.
				if (folderId==null) folderId=System.Guid.NewGuid().ToString();
				MetaDataFolder folder=null;
				if (queryData) folder=db.GetFolderByNameAndIndex(folderName, indexId);
				if (folder==null) {
					folder=new MetaDataFolder(folderId, folderName, folderType, indexId);
					if (bufferData==true) {
						// The folder is returned from the buffer by the id Add gives back, so the
						// caller receives the copy the buffer holds.
						int id=fldrBuffer.Add(folder);
						return (MetaDataFolder)fldrBuffer.Get(id);
					} else {
						db.DeleteObject(folder);
						db.InsertObject(folder);
						return folder;
					}
				} else {
					return folder;
				}
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error inserting attr value", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method ceates a new attribute.  If the attribute already exists no new attribute is created and the pre-existing attr is returned.
		/// </summary>
		/// <param name="attrName">The name of the attribute to create.</param>
		/// <param name="attrType">The type of the attribute to create.</param>
		/// <param name="relevance">The relevance of this attribute if it is to be placed in an attribute index.</param>
		public MetaDataAttr CreateAttr(string attrName, MetaDataAttr.AttrTypes attrType, AttrIndexRelevance relevance) {
			string status="";
			return CreateAttr(attrName, attrType, relevance, ref status);
		}
		
		/// <summary>
		/// This method ceates a new attribute.  If the attribute already exists no new attribute is created and the pre-existing attr is returned.
		/// </summary>
		/// <param name="attrName">The name of the attribute to create.</param>
		/// <param name="attrType">The type of the attribute to create.</param>
		/// <param name="relevance">The relevance of this attribute if it is to be placed in an attribute index.</param>
		/// <param name="status">A return field that indicates whether the attr was queried, created, or updated.</param>
		public MetaDataAttr CreateAttr(string attrName, MetaDataAttr.AttrTypes attrType, AttrIndexRelevance relevance, ref string status) {
			try {
				status="QUERIED";
				//Call rule server
				MetaDataAttr newAttr=ruleServer.GetAttrByMergeAttr(attrName);
				MetaDataAttr attr=null;
				if (newAttr!=null) {
					attr=newAttr;
				} else {
					// Attributes are looked up by name only when there is no buffer; when
					// buffering, the preloaded unique buffer settles duplicates in Add.
					if (bufferData==false)
						attr=db.GetAttrByName(attrName);
					if (attr==null) {
						string id=System.Guid.NewGuid().ToString();
						attr=new MetaDataAttr(id, attrName, attrType);
						status="CREATED";
						if (bufferData==false)
							db.InsertObject(attr);
					} else {
						// The stored row is rewritten only when the stored type ranks lower than
						// the requested one, and it is written with the requested type.
						if (bufferData==false && ((int)attr.AttrType)<((int)attrType)) {
							attr.AttrType=attrType;
							db.UpdateObject(attr);
							status="UPDATED";
						}
					}
				}
				// Relevance is set on whatever object is returned, including one shared through
				// the rule server or the buffer.
				attr.AttrRelevance=relevance;
				if (bufferData==true)
					return (MetaDataAttr)attrBuffer.Add(attr);
				else
					return attr;
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error inserting attr value", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method clears the data node buffers.  
		/// </summary>
		public void ClearAll() {
			try {
				if (bufferData==true) {
					fldrBuffer.Clear();						
					itemBuffer.Clear();
					hierarchyBuffer.Clear();		
					indexBuffer.Clear();
					indexAttrBuffer.Clear();
					indexItemBuffer.Clear();
					fldrIndexBuffer.Clear();		
					attrBuffer.Clear();
					// After clearing, the attribute buffer is reloaded from the database so
					// existing attributes still count as duplicates.
					attrBuffer.ReLoad();
				}
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error clearing data manager buffers", ex);
				throw ex;
			}
		}

		/// <summary>
		/// This method flushes (i.e., writes to the database) all the buffers contain data that has not yet been written to the database.  This method must be called prior to releasing the data manager.
		/// </summary>
		public void FlushAll() {
			try {
				if (bufferData==true) {
					// Items, attributes and indexes are written before the index links, then index
					// codes and counts are refreshed, and folders and their links are written
					// last.
					if (itemBuffer!=null) itemBuffer.Flush();
					if (attrBuffer!=null) attrBuffer.Flush();
					if (indexBuffer!=null) indexBuffer.Flush();
					if (indexAttrBuffer!=null) indexAttrBuffer.Flush();
					if (indexItemBuffer!=null) indexItemBuffer.Flush();
					if (this.updateAllIndexes) {
						if (updatedIndexList!=null && updatedIndexList.Count>0) {
							string[] indexes=new string[updatedIndexList.Count];
							updatedIndexList.CopyTo(indexes, 0);
							if (indexes!=null) {
								foreach (string index in indexes) {
									db.UpdateIndexAttrCodeAndCount(index);
								}
							}
							updatedIndexList.Clear();
						}
					} else {
						// Without a list of changed indexes, every index's codes and counts are
						// checked.
						db.CheckIndexCodesAndCounts();
					}
					// Folders are written after the index recount and before the hierarchy and
					// folder-index links that refer to them.
					if (fldrBuffer!=null) fldrBuffer.Flush();
					if (hierarchyBuffer!=null) hierarchyBuffer.Flush();
					if (fldrIndexBuffer!=null) fldrIndexBuffer.Flush();
				}
			} catch (Exception ex) {				
				ExceptionHandler.HandleMethodException("Error flushing data manager buffers", ex);
				throw ex;
			}
		}	
	}
}
