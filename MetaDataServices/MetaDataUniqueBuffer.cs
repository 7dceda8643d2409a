using System;
using System.Collections;

namespace MetaDataServices
{
	// This class is used to add date unique objects to the data store. This class uses hash tables as the main data store
	// It will check to see which object to remain in the buffer if two objects have the same key || name.
	// This function is used mainly for models which only have one individual of a certain object like ednfile.txt objects 
	// That only has one master per ednfile.tct file
	public class MetaDataUniqueBuffer
	{
		// Hash table of all added keys. This is used to keep track of which old objects have been updated
		private Hashtable updatedKeys = null;

		// Caches old objects raw from the database
		protected Hashtable oldObjHash;

		// Caches all ojects which has not been added to the old objects yet. This hash will be emptied everytime a call to
		// Flush has been made
		protected Hashtable newObjHash;

		// Caches the database object
		protected MetaDatabase db;

		/// <summary>
		/// The default gives the new-object hash an initial capacity of 10000.
		/// </summary>
		public MetaDataUniqueBuffer(MetaDatabase database) : this(database, 10000)
		{
		}

		// Keep track of which objects are cached in this buffer. Used in the reload function
		private string bufferType = null;

		// Default constructor. Initial size is the initial size of the hash tables
		public MetaDataUniqueBuffer(MetaDatabase database, int initialSize)
		{
			try
			{
				this.db = database;
				this.newObjHash = new Hashtable(initialSize);
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error create new meta data buffer",ex);	
				throw ex;
			}
		}

		// This function is used to add an object to the unique buffer
		public MetaDataObject Add(MetaDataObject obj)
		{
			// Keys are uppercased so lookups ignore case; Get and Remove must uppercase the same
			// way or they will miss entries.
			try
			{
				// Let user know if null object has been passed to us
				if(obj == null)
				{
					throw new NullReferenceException("Null object passed to buffer add function");
				}
				
				// Uppercase the key
				string objKey = obj.GetKey().ToUpper();

				
				object existingObj;

				MetaDataObject cachedObj;
				// First see if there is an old version of the object or a new one
				if(oldObjHash != null)
				{
					// Any error in the old-object lookup is swallowed and the object is then
					// handled as if it were new.
					try
					{
						existingObj = oldObjHash[objKey];
						if(existingObj != null)
						{
							// There was a match, see if we need to update this object
							if(obj.CompareTo(existingObj) > 0)
							{
								// An old object wins unless the incoming one compares greater, in
								// which case the cached instance is updated in place and its key
								// marked so Flush writes it back.
								cachedObj = (MetaDataObject)oldObjHash[objKey];
								cachedObj.UpdateObject(obj);
								oldObjHash[objKey] = cachedObj;
								if(!updatedKeys.Contains(objKey))
								{
									updatedKeys.Add(objKey,objKey);
								}
								// The caller gets back the object passed in, not the updated
								// cached instance.
								return obj;
							}
							else
							{
								return (MetaDataObject)existingObj;
							}
						}
					}
					catch
					{
					}
				}

			
				// Only reached when no old version exists, so an object lives in either the old or
				// the new hash, never both.
				try
				{
					// Now see if there is a new version of the object
					existingObj = newObjHash[objKey];
					if(existingObj == null)
					{
						// Hash was null so obj is definately the newest
						newObjHash.Add(objKey,obj);
						return obj;
					}
					else
					{
						cachedObj = (MetaDataObject)existingObj;
						// A newer incoming object is merged into the cached one, so callers always
						// get back the single buffered instance.
						if(cachedObj.CompareTo(obj) < 0)
						{
							cachedObj.UpdateObject(obj);
						}
						return cachedObj;
					}
				}
				catch 
				{
					// If the lookup throws, the object is added directly; this Add can itself
					// throw on a duplicate key and reach the outer handler.
					newObjHash.Add(objKey,obj);
					return obj;
				}
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error adding objec to buffer",ex);	
				throw ex;
			}
		}

		// This function can be used to get an obect from the ojb store
		public MetaDataObject Get(string key)
		{
			try
			{
				// Old objects are checked first, so a loaded record hides a new entry with the
				// same key.
				object cachedObj = null;
				// First see if in old obj cache
				if(oldObjHash != null)
				{
					try
					{
						cachedObj = oldObjHash[key.ToUpper()];
						if(cachedObj != null)
						{
							return (MetaDataObject)cachedObj;
						}
					}
					catch{}
				}

				return (MetaDataObject)(newObjHash[key.ToUpper()]);
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting data from buffer",ex);
				throw ex;
			}
		}

		// Function used to remove an object from the new object cache
		public void Remove(string key)
		{
			try
			{
				// Only new objects can be removed; anything already loaded or flushed stays in the
				// old-object hash.
				newObjHash.Remove(key.ToUpper());
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error removing object from data buffer",ex);
				throw ex;
			}
		}

		// This function removes all entries from this buffer
		public void Clear()
		{
			// Both the old hash and the updated-key table are null until Load or Flush has run,
			// hence the checks.
			try
			{
				if(this.oldObjHash != null)
				{
					this.oldObjHash.Clear();
				}
				if(this.updatedKeys != null)
				{
					this.updatedKeys.Clear();
				}
				this.newObjHash.Clear();
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error clearing buffer",ex);
				throw ex;
			}
		}

		// This function removes all entries from this buffer and loads then
		public int ReLoad()
		{
			try
			{
				// Clear runs first so no pending new objects or updates survive the reload; they
				// are discarded unwritten.
				Clear();
				if(bufferType != null)
				{
					return Load(bufferType);
				}
				else
				{
					return 0;
				}
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error reloading buffer",ex);
				throw ex;
			}
		}

		// This function is used to load objects of a certain type into the unique buffer from the database
		public int Load(string objectType)
		{
			try
			{
				// The type is remembered so ReLoad can repeat this load.
				bufferType = objectType;
				// The buffer will be of the size equal to whatever the maximum number of rows there are of this object
				oldObjHash = this.db.LoadHashtable(objectType);

				// This is the size of the updated key buffer
				this.updatedKeys = new Hashtable(this.oldObjHash.Count);
				
				// Return the number of objects cached
				return this.oldObjHash.Count;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error loading objects into unique buffer",ex);
				throw ex;
			}
		}

		// This method represents a call to the database and writes the object into all of its constitunets
		public int Flush()
		{
			// New objects are inserted before updates are written, and numProcessed adds both
			// counts.
			try
			{
				int numProcessed = 0;
				// First create all the new objects
				if(this.newObjHash.Count > 0)
				{
					numProcessed = this.db.InsertObjects(this.newObjHash);
					// When nothing was loaded, the old hash is created here so flushed objects are
					// still found as old on later adds.
					if(this.oldObjHash == null)
					{
						this.oldObjHash = new Hashtable(this.newObjHash.Count);
						this.updatedKeys = new Hashtable();
					}
					IDictionaryEnumerator et = this.newObjHash.GetEnumerator();
					while(et.MoveNext())
					{
						// Remove before Add because Hashtable.Add throws on an existing key.
						if(this.oldObjHash.Contains(et.Key))
						{
							this.oldObjHash.Remove(et.Key);
						}
						this.oldObjHash.Add(et.Key,et.Value);
					}
					
					// Clear New Objects now that we have guaranteed space for these records in the database
					this.newObjHash.Clear();
				}
				
				// Updated objects are gathered from the old hash by key, so each changed record is
				// written once however many times it was updated.
				if(this.updatedKeys != null && this.updatedKeys.Count > 0)
				{
					// Cache all objects which have been updated
					ArrayList updatedObjs = new ArrayList(this.updatedKeys.Count);
					IDictionaryEnumerator et = this.updatedKeys.GetEnumerator();
					while(et.MoveNext())
					{
						updatedObjs.Add(this.oldObjHash[et.Key]);
					}

					// Create all updates as a transaction and add to counter
					numProcessed += this.db.UpdateObjects(updatedObjs);

					// Update data store
					IDictionaryEnumerator et2 = this.updatedKeys.GetEnumerator();
					while(et2.MoveNext())
					{
						object updatedObj = this.oldObjHash[et2.Key];
						this.oldObjHash.Remove(et2.Key);
						this.oldObjHash.Add(et2.Key, updatedObj);
					}



					// The keys are cleared only after UpdateObjects returns; on an exception they
					// stay marked for the next Flush.
					this.updatedKeys.Clear();
				}
				return numProcessed;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error flushing data object buffer",ex);
				throw ex;
			}
		}




	}
}
