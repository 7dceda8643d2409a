using System;

namespace MetaDataServices
{
	// This class is an extension to the base all objects sorted buffer. It will not all doubplicate
	// Objects to be cached in the buffer. If dup objectes are present they will both be given the same
	// sort index, but will only exist once in the buffer
	public class MetaDataUniqueSortedBuffer : MetaDataSortedBuffer
	{
		// Default constructor. Calls base constructor
		public MetaDataUniqueSortedBuffer(MetaDatabase database) : base(database)
		{
			// Reassigning db repeats what the base constructor was given, keeping this class
			// working off the same database.
			try
			{
				this.db = database;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new unique data buffer",ex);
				throw ex;
			}
		}

		// Overload base functionality
		public int Add(MetaDataObject obj)
		{
			try
			{
				// Let user know if something is wrong
				if(obj == null)
				{
					throw new NullReferenceException("Null object passed to buffer add function");
				}

				// Flush the buffer when it is full
				if(this.bufferLimit > 0 && this.objArray.Count >= this.bufferLimit)
				{
					// A full buffer is flushed before searching, so the returned index refers to
					// the list after the flush.
					Flush();
				}

				// Make room for index = this is an extended version of the base objects sorted buffer add functionality-
				int insertIndex = -1;
				// Returns the index of an equal object with insertIndex -1, or -1 with insertIndex
				// set to where the new object keeps the list sorted.
				int objIndex = GetUniqueSortIndex(obj,ref insertIndex);
				if(objIndex >= 0)
				{
					//We have been given the index of the matching object
					return objIndex;
				}

				// We have a new index to insert at
				objArray.Insert(insertIndex,obj);
				// The returned index is where the object now sits; an equal existing object
				// returns its own index instead, so duplicates share a sort index.
				return insertIndex;
			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error adding objec to buffer",ex);
				throw ex;
			}
		}

		
		private int GetUniqueSortIndex(object currentObj, ref int insertIndex)
		{
			return GetUniqueSortIndex(currentObj, 0, this.objArray.Count - 1, ref insertIndex);
		}

		// Private search algorithm
		private int GetUniqueSortIndex(object currentObj, int start, int end, ref int insertIndex)
		{
			// Binary search over objArray from start to end inclusive, comparing each stored
			// object against currentObj through reflection.
			try
			{
				// List is empty
				if(this.objArray.Count == 0)
				{
					// An empty list always inserts at position 0.
					insertIndex = 0;
					return -1;
				}
				
				// Only one entry in the list
				if(start == end)
				{
					// Get the object
					object obj = objArray[start];
					int result = (int)MetaReflectionLibrary.InvokeDataObjectMethod(obj,"CompareTo",currentObj);
					// IF its the same object
					if(result == 0)
					{

						
						insertIndex = -1;
						return start;
					}
					else
					{
						if(result < 0)
						{
							// Add after
							insertIndex = end + 1;
							return -1;
						}
						else
						{
							// Add before
							insertIndex = start;
							return -1;
						}
					}
					
				}

				// This is the 1 + case
				if(end - start == 1)
				{
					// Cache both objects
					object obj_end = objArray[end]; 
					object obj_start = objArray[start];



					int compareStart = (int)MetaReflectionLibrary.InvokeDataObjectMethod(obj_start,"CompareTo",currentObj);
					if(compareStart > 0)
					{
						insertIndex = start;
						return -1;
					}
					else if(compareStart == 0)
					{
						insertIndex = -1;
						return start;
					}

					int compareEnd = (int)MetaReflectionLibrary.InvokeDataObjectMethod(obj_end,"CompareTo",currentObj);
	
					if(compareEnd < 0)
					{
						insertIndex = end + 1;
						return -1;
					}
					else if(compareEnd == 0)
					{
						insertIndex = -1;
						return end;
					}
					else
					{
						insertIndex = end;
						return -1;
					}
				}

				// Now if we got here we have multiple objects to search
				// We need to cut the search in half
				double temp = Math.Ceiling((double)((start + end)/2));
				// Get the int value from the above type
				int middle = Convert.ToInt32(temp);
				int middlePlus1 = middle + 1;

				// Now get object 
				object obj_middlePlus1 = objArray[middlePlus1];

				// Get object in the middle (lower)
				object obj_middle = objArray[middle];

				int compareMiddle = (int)MetaReflectionLibrary.InvokeDataObjectMethod(obj_middle,"CompareTo",currentObj);
				int compareMiddlePlus1 = (int)MetaReflectionLibrary.InvokeDataObjectMethod(obj_middlePlus1,"CompareTo",currentObj);



				// If >0 and < 0 insert at middlePlus1
				if(compareMiddlePlus1 > 0 && compareMiddle < 0)
				{
					insertIndex = middlePlus1;
					return -1;
				}

				// If mid > 0 
				if(compareMiddle > 0)
				{
					return GetUniqueSortIndex(currentObj,start,middle,ref insertIndex);
				}

				// if mid+1 < 0 
				if(compareMiddlePlus1 < 0)
				{
					return GetUniqueSortIndex(currentObj,middlePlus1,end,ref insertIndex);
				}

					// If mid == 0
				if(compareMiddle == 0)
				{
					insertIndex = -1;
					return middle;
				}

				// If mid + 1 == 0
				if(compareMiddlePlus1 == 0)
				{
					insertIndex = -1;
					return middlePlus1;
				}

				// End is always insert index
				insertIndex = end;
				return -1;


			}
			catch(Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting new unique sort index",ex);
				throw ex;
			}
		}





	}
}
