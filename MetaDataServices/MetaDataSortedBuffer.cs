using System;
using System.Collections;
using System.Data.SqlClient;

using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// Maintains an ordered buffer of objects that are interarrayed upon insertion
	/// </summary>
	public class MetaDataSortedBuffer
	{

		/// <summary>
		/// Kept sorted in ascending order by MetaDataObject.CompareTo, so a flush inserts the
		/// objects in that order.
		/// </summary>
		protected ArrayList		objArray;
		protected Hashtable		objHash;
		protected MetaDatabase	db;
		/// <summary>
		/// A limit of 0 means the buffer is never flushed automatically by Add.
		/// </summary>
		protected int			bufferLimit = 0;

		public int BufferSize
		{
			set
			{
				if (value < 0)
				{
					throw new ApplicationException("Invalid value passed to Buffer Size");
				}
				else
				{
					bufferLimit = value;
				}
			}

			get
			{
				return bufferLimit;
			}

		}

		/// <summary>
		/// The default constructor for the sorted buffer
		/// </summary>
		/// <param name="database"></param>
		public MetaDataSortedBuffer(MetaDatabase database)
		{

			try
			{

				db = database;
				objArray = new ArrayList(10000);
				BufferSize = 0;

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error create new meta data buffer", e);
				throw e;
			}

		}

		/// <summary>
		/// An initial size overloaded constructor
		/// </summary>
		/// <param name="database"></param>
		/// <param name="initialSize"></param>
		public MetaDataSortedBuffer( MetaDatabase database, int initialSize )
		{

			try
			{

				db = database;
				objArray = new ArrayList(initialSize);
				BufferSize = 0;

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error create new meta data buffer", e);
				throw e;
			}

		}

		/// <summary>
		/// Adds a meta data object to the buffer
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public int Add(MetaDataObject obj)
		{

			try
			{

				if (obj == null)
					throw new NullReferenceException("Null object passed to buffer add function");

				// if buffer limit exceeds capacity, then flush before add
				if (bufferLimit > 0 && objArray.Count >= bufferLimit)
				{
					Flush();
				}

				// Determine index to insert object by sorted order
				// We are doing this because Arrays are so slow with search inserts

				int sortIndex = GetSortIndex(obj);

				// Insert object into arraylist at appropriate location
				objArray.Insert(sortIndex, obj);

				return sortIndex;

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding objec to buffer", e);
				throw e;
			}

		}

		/// <summary>
		/// Given a meta data object, the method returns the array sort index to insert the 
		/// object. This method determines the insert index based upon recursive
		/// binary sorting.
		/// </summary>
		/// <param name="currentObj"></param>
		/// <returns></returns>
		private int GetSortIndex(MetaDataObject currentObj)
		{
			// For an empty buffer, end is -1; the count check in the overload returns 0 before
			// that value is used.
			return GetSortIndex(currentObj, 0, (objArray.Count-1));
		}


		/// <summary>
		/// Given a meta data object, the method returns the array sort index to insert the 
		/// object. This method determines the insert index based upon recursive
		/// binary sorting.
		/// </summary>
		/// <param name="currentObj"></param>
		/// <param name="start"></param>
		/// <param name="end"></param>
		/// <returns></returns>
		private int GetSortIndex(MetaDataObject currentObj, int start, int end)
		{

			try
			{

				// if no objects in array, then send index to insert at 0pos
				if (objArray.Count == 0)
				{
					return 0;
				}

				// single object range - insert before or after it
				if (start == end)
				{
					if (((MetaDataObject)objArray[end]).CompareTo(currentObj) < 0)
						return (end+1);
					return end;
				}

				// With two elements, the new object goes before, between or after them.
				if ((end-start) == 1)
				{

					MetaDataObject upperObj = (MetaDataObject)objArray[end];
					MetaDataObject lowerObj = (MetaDataObject)objArray[start];

					if (lowerObj.CompareTo(currentObj) > 0)
					{
						return start;
					}
					else if (upperObj.CompareTo(currentObj) < 0)
					{
						return (end+1);
					}
					else
					{
						return end;
					}

				}
				else
				{

					// do binary search
					double mid = Math.Ceiling((double)((start + end)/2));

					int midInt = Convert.ToInt32(mid);
					int midIntPlus1 = midInt + 1;

					MetaDataObject midObj = (MetaDataObject)objArray[midIntPlus1];
					MetaDataObject midObjBefore = (MetaDataObject)objArray[midInt];

					// Check if current object should go in between
					if (midObj.CompareTo(currentObj) > 0 && midObjBefore.CompareTo(currentObj) < 0)
					{
						return midIntPlus1;
					}
					else if (midObjBefore.CompareTo(currentObj) > 0)
					{
						return GetSortIndex(currentObj, start, midInt);

					}
					else if (midObj.CompareTo(currentObj) < 0)
					{
						return GetSortIndex(currentObj, midIntPlus1, end);
					}
					else
					{
						// Reached when the object equals one of the two middle elements; it is
						// placed between them.
						return midIntPlus1;
					}


				}

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting sort index for sorted buffer", e);
				throw e;
			}

		}

		/// <summary>
		/// Flushes the buffer to database
		/// </summary>
		public int Flush()
		{

			try
			{

				if (objArray.Count > 0)
				{
					// The buffer is cleared only after the insert succeeds, so on failure the
					// objects stay buffered for a retry.
					int retTemp = db.InsertObjects(objArray);
					objArray.Clear();
					return retTemp;
				}

				return 0;

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error flushing data object buffer", e);
				throw e;
			}


		}

	}
}
