using System;
using System.Data;
using System.Collections;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	public partial class MetaDatabase
	{
		/// <summary>
		/// This function returns all attribute indexes matching all
		/// the supplied attributes
		/// </summary>
		/// <param name="indexId"></param>
		/// <returns></returns>
		public MetaDataAttrIndex[] GetCommonIndexes( string indexId )
		{
			#region Safety Exception Management Place Holder

			try
			{
				#endregion Safety Exception Management Place Holder

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				string[] attrIds = GetAttrIdsByIndexId( indexId );

				// build a query joining and repeat clauses based on attribute ids
				string whereClause = null;
				// Each attribute id adds one IN subquery joined with AND, so an index is returned
				// only when it has an element for every supplied attribute. With ids A and B the
				// clause reads "WHERE I.ATCID IN (... ATID = 'A') AND I.ATCID IN (... ATID =
				// 'B')".
				for( int i = 0; i < attrIds.GetLength( 0 ); i++ )
				{
					string attrId = CheckData( attrIds[ i ] );
				
					if( i == 0 )
						whereClause = "WHERE ";
					else
						whereClause += "AND ";

					whereClause = whereClause + "I.ATCID IN (" +
						"SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + attrId + "') ";
				}

				// The clause stays null only when the attribute id array is empty; no query is run
				// then and the caller gets null rather than every index.
				if( whereClause == null )
					return null;

				// build the full query
				string queryText = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT " +
					"FROM VPATTRINDEX I " + whereClause;

				// open the query
				gIDbCommand.CommandText = queryText;
				gIDReader = gIDbCommand.ExecuteReader();

				MetaDataAttrIndex index;
				ArrayList resultValue = new ArrayList();
				while( gIDReader.Read() )
				{
					// Columns 2 and 3 are read with GetInt32 while the constructor argument order
					// follows the select list; changing the column order of the query shifts these
					// reads.
					index = new MetaDataAttrIndex( gIDReader.GetString( 0 ),
						gIDReader.GetString( 1 ), gIDReader.GetInt32( 2 ),
						gIDReader.GetInt32( 3 ) );

					resultValue.Add( index );
				}
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;

				// An empty result is returned as null, not as an empty array, so callers must
				// check for null.
				if( resultValue.Count == 0 )
					return null;

				MetaDataAttrIndex[] attrIndexes = (MetaDataAttrIndex[])resultValue.ToArray( typeof( MetaDataAttrIndex ) );
				return attrIndexes;

			#region Safety Exception Management Place Holder
			}
			catch( Exception ex )
			{
				// the exception needs to be logged
				if( gIDReader != null && gIDReader.IsClosed == false )
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error getting common indexes for index", ex );
				
				throw ex;
			}
			#endregion Safety Exception Management Place Holder
		}

		/// <summary>
		/// Returns a preference from the database
		/// </summary>
		/// <param name="preferenceName">The preference name</param>
		/// <returns>The preference object (if found,
		/// otherwise null)</returns>
		public MetaDataPrefValue GetPreference( string preferenceName )
		{
			#region Safety Exception Management Place Holder

			try
			{
				#endregion Safety Exception Management Place Holder

				// check the arguments
				if( preferenceName == null || preferenceName.Trim().Length == 0 )
					throw new ArgumentNullException( "preferenceName" );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// avoid sql injection errors
				preferenceName = CheckData( preferenceName );

				// query the db for the preference
				string queryText = "SELECT P.PREFID, P.PREFNAME, P.PREFVALUE, P.PREFTYPE " +
					"FROM VPPREF P WHERE P.PREFNAME = '" + preferenceName + "'";

				// hacks ensure thread safety
				lock( this )
				{
					// The command and reader are shared fields of this instance, so setting the
					// text and opening the reader happen inside the lock to keep another caller
					// from replacing them mid-read.
					gIDbCommand.CommandText = queryText;
					gIDReader = gIDbCommand.ExecuteReader();

					// populate the return value
					MetaDataPrefValue resultValue = new MetaDataPrefValue();
					// When no preference row matches, an empty MetaDataPrefValue is returned
					// rather than null, with PrefId and PrefName left unset; callers tell "not
					// found" apart by those fields.
					if( gIDReader.Read() )
					{
						resultValue.PrefId = gIDReader.GetString( 0 );
						resultValue.PrefName = gIDReader.GetString( 1 );

						// check for null
						if( !gIDReader.IsDBNull( 2 ) )
							resultValue.PrefValue = gIDReader.GetString( 2 );
						else
							resultValue.PrefValue = null;

						if( !gIDReader.IsDBNull( 3 ) )
							resultValue.PrefType = gIDReader.GetString( 3 );
						else
							resultValue.PrefType = null;

						// status update
						gIDReader.Close();
						// The first reader is closed before the list query runs because the same
						// command object executes the second query, and most providers allow only
						// one open reader per connection.
						gIDReader.Dispose();
						gIDReader = null;

						// query the db for the preference values
						queryText = "SELECT PL.PREFKEY, PL.PREFVALUE1, PL.PREFVALUE2, " +
							"PL.PREFVALUE3, PL.PREFVALUE4, PL.PREFVALUE5 FROM VPPREFLIST PL " +
							"WHERE PL.PREFID = '" + resultValue.PrefId + "'";

						// query the database
						gIDbCommand.CommandText = queryText;
						gIDReader = gIDbCommand.ExecuteReader();

						// create list
						ArrayList prefValues = new ArrayList();
						while( gIDReader.Read() )
						{
							MetaDataPrefListValue prefValue = new MetaDataPrefListValue();

							// check nulls
							if( !gIDReader.IsDBNull( 0 ) )
								prefValue.PrefKey = gIDReader.GetString( 0 );
							else
								prefValue.PrefKey = null;

							if( !gIDReader.IsDBNull( 1 ) )
								prefValue.PrefValue1 = gIDReader.GetString( 1 );
							else
								prefValue.PrefValue1 = null;

							if( !gIDReader.IsDBNull( 2 ) )
								prefValue.PrefValue2 = gIDReader.GetString( 2 );
							else
								prefValue.PrefValue2 = null;

							if( !gIDReader.IsDBNull( 3 ) )
								prefValue.PrefValue3 = gIDReader.GetString( 3 );
							else
								prefValue.PrefValue3 = null;

							if( !gIDReader.IsDBNull( 4 ) )
								prefValue.PrefValue4 = gIDReader.GetString( 4 );
							else
								prefValue.PrefValue4 = null;

							if( !gIDReader.IsDBNull( 5 ) )
								prefValue.PrefValue5 = gIDReader.GetString( 5 );
							else
								prefValue.PrefValue5 = null;

							prefValues.Add( prefValue );
						}

						// status change
						gIDReader.Close();
						gIDReader.Dispose();
						gIDReader = null;

						// fill in lists if exists
						resultValue.PrefList = (MetaDataPrefListValue[])
							prefValues.ToArray( typeof( MetaDataPrefListValue ) );

					} // end if read
					else
					{
						// status change
						gIDReader.Close();
						gIDReader.Dispose();
						gIDReader = null;
					}

					return resultValue;
				}
			#region Safety Exception Management Place Holder
			}
			catch( Exception ex )
			{
				// the exception needs to be logged
				if( gIDReader != null && gIDReader.IsClosed == false )
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Errro getting preferences from database", ex );
				
				throw ex;
			}
			#endregion Safety Exception Management Place Holder
		}

		/// <summary>
		/// Creates or updates a preference in the database
		/// </summary>
		/// <param name="preferenceName">The preference name</param>
		/// <param name="prefListValue">The preference list value to
		/// create or update in the database</param>
		/// <returns>True if the preference list value was created or updated,
		/// otherwise false</returns>
		public bool SetPreferenceListValue( string preferenceName, ref MetaDataPrefListValue prefListValue )
		{
			return this.ChangePreferenceListValue( preferenceName, ref prefListValue, true );
		}

		/// <summary>
		/// Updates an existing a preference in the database
		/// </summary>
		/// <param name="preferenceName">The preference name</param>
		/// <param name="prefListValue">The preference list value to
		/// update in the database</param>
		/// <returns>True if the preference list value was updated,
		/// otherwise false</returns>
		public bool UpdatePreferenceListValue( string preferenceName, ref MetaDataPrefListValue prefListValue )
		{
			return this.ChangePreferenceListValue( preferenceName, ref prefListValue, false );
		}

		/// <summary>
		/// Removes a preference in the database
		/// </summary>
		/// <param name="preferenceName">The preference name</param>
		/// <param name="prefListKey">The key of the preference list value to
		/// remove in the database</param>
		/// <returns>True if the preference list value was removed,
		/// otherwise false</returns>
		public bool RemovePreferenceListValue( string preferenceName, string prefListKey )
		{
			try
			{
				// check the arguments
				if( preferenceName == null || preferenceName.Trim().Length == 0 )
					throw new ArgumentNullException( "preferenceName" );
				if( prefListKey == null || prefListKey.Trim().Length == 0 )
					throw new ArgumentNullException( "prefListKey" );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// avoid sql injection errors
				preferenceName = CheckData( preferenceName );
				prefListKey = CheckData( prefListKey );

				// create the text of the remove statement
				string commandText = "DELETE FROM VPPREFLIST WHERE PREFKEY = '" +
					prefListKey + "' AND PREFID IN (SELECT PREFID FROM VPPREF WHERE " +
					"PREFNAME = '" + preferenceName + "')";

				// execute the command locally
				this.RunNonQuery( commandText );

				return true;
			}
			catch( Exception ex )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error changing preference list value", ex );

				throw ex;
			}
		}

		/// <summary>
		/// Creates or updates a preference in the database
		/// </summary>
		/// <param name="preferenceName">The preference name</param>
		/// <param name="prefListValue">The preference list value to
		/// create or update in the database</param>
		/// <param name="createNotFound">If the preference list value should be
		/// created</param>
		/// <returns>True if the preference list value was created or updated,
		/// otherwise false</returns>
		private bool ChangePreferenceListValue( string preferenceName,
			ref MetaDataPrefListValue prefListValue, bool createNotFound )
		{
			try
			{
				// check the arguments
				if( preferenceName == null || preferenceName.Trim().Length == 0 )
					throw new ArgumentNullException( "preferenceName" );
				// PrefKey is required, so the later null branch for prefKeyText never runs; the
				// key is always quoted.
				if( prefListValue.PrefKey == null || prefListValue.PrefKey.Trim().Length == 0 )
					throw new ArgumentNullException( "prefListValue.PrefKey" );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// avoid sql injection errors
				preferenceName = CheckData( preferenceName );
				// The key is passed through CheckData once here into a local, so the caller's
				// object keeps its original key.
				string prefKey = CheckData( prefListValue.PrefKey );

				// default
				string prefKeyText = "NULL";
				string prefValueText1 = "NULL";
				string prefValueText2 = "NULL";
				string prefValueText3 = "NULL";
				string prefValueText4 = "NULL";
				string prefValueText5 = "NULL";

				// avoid sql injection errors - check nulls
				if( prefListValue.PrefKey != null && prefListValue.PrefKey.Trim().Length > 0 )
					prefKeyText = "'" + prefKey + "'";
				// Blank or whitespace-only values are stored as SQL NULL rather than as empty
				// strings, so reading them back yields null.
				if( prefListValue.PrefValue1 != null && prefListValue.PrefValue1.Trim().Length > 0 )
					prefValueText1 = "'" + CheckData( prefListValue.PrefValue1 ) + "'";
				if( prefListValue.PrefValue2 != null && prefListValue.PrefValue2.Trim().Length > 0 )
					prefValueText2 = "'" + CheckData( prefListValue.PrefValue2 ) + "'";
				if( prefListValue.PrefValue3 != null && prefListValue.PrefValue3.Trim().Length > 0 )
					prefValueText3 = "'" + CheckData( prefListValue.PrefValue3 ) + "'";
				if( prefListValue.PrefValue4 != null && prefListValue.PrefValue4.Trim().Length > 0 )
					prefValueText4 = "'" + CheckData( prefListValue.PrefValue4 ) + "'";
				if( prefListValue.PrefValue5 != null && prefListValue.PrefValue5.Trim().Length > 0 )
					prefValueText5 = "'" + CheckData( prefListValue.PrefValue5 ) + "'";

				// create the text of the statement
				string commandText = null;
				// Create mode deletes any existing row with this key and then inserts, so it
				// behaves as an upsert and never leaves two rows for one key under one preference.
				if( createNotFound )
				{
					// create query text - first remove old one
					commandText = "DELETE FROM VPPREFLIST WHERE PREFKEY = " + prefKeyText +
						" AND PREFID IN (SELECT PREFID FROM VPPREF WHERE PREFNAME = '" + preferenceName + "')";

					this.RunNonQuery( commandText );

					// create query text - second create new one
					commandText = "INSERT INTO VPPREFLIST (PREFID, PREFKEY, PREFVALUE1, " +
						"PREFVALUE2, PREFVALUE3, PREFVALUE4, PREFVALUE5) " +
						"SELECT MAX(PREFID), " + prefKeyText + "," + prefValueText1 +
						"," + prefValueText2 + "," + prefValueText3 + "," + prefValueText4 +
						"," + prefValueText5 + " FROM VPPREF " +
						"WHERE PREFNAME = '" + preferenceName + "'";
				}
				else
				{
					// create query text
					commandText = "UPDATE VPPREFLIST SET PREFVALUE1 = " + prefValueText1 +
						", PREFVALUE2 = " + prefValueText2 +
						", PREFVALUE3 = " + prefValueText3 +
						", PREFVALUE4 = " + prefValueText4 +
						", PREFVALUE5 = " + prefValueText5 +
						" WHERE PREFKEY = " + prefKeyText +
						" AND PREFID IN (SELECT PREFID FROM VPPREF WHERE " +
						"PREFNAME = '" + preferenceName + "')";
				}

				// execute the command locally
				this.RunNonQuery( commandText );

				return true;
			}
			catch( Exception ex )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error changing preference list value", ex );

				throw ex;
			}
		}

		/// <summary>
		/// Gets a list of preference values from the database
		/// </summary>
		/// <param name="preferenceName">The preference name</param>
		/// <param name="prefListKey">The preference list value key</param>
		/// <returns>The preference list value if found,
		/// otherwise null</returns>
		public MetaDataPrefListValue GetPreferenceListValue( string preferenceName,
			string prefListKey )
		{
			try
			{
				// check the arguments
				if( preferenceName == null || preferenceName.Trim().Length == 0 )
					throw new ArgumentNullException( "preferenceName" );
				if( prefListKey == null || prefListKey.Trim().Length == 0 )
					throw new ArgumentNullException( "prefListKey" );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				preferenceName = CheckData( preferenceName );
				prefListKey = CheckData( prefListKey );

				// query the database
				string queryText = "SELECT PL.PREFKEY, PL.PREFVALUE1, PL.PREFVALUE2, " +
					"PL.PREFVALUE3, PL.PREFVALUE4, PL.PREFVALUE5 FROM VPPREFLIST PL " +
					"WHERE PL.PREFKEY = '" + prefListKey + "' AND PL.PREFID IN " +
					"(SELECT P.PREFID FROM VPPREF P WHERE P.PREFNAME = '" +
					preferenceName + "')";

				// hacks ensure thread safety
				lock( this )
				{
					gIDbCommand.CommandText = queryText;
					gIDReader = gIDbCommand.ExecuteReader();

					// create list
					ArrayList prefValues = new ArrayList();
					// A fresh, all-null value is returned when no row matches, not null, so a
					// missing key cannot be told apart from a key whose fields are all null except
					// by PrefKey.
					MetaDataPrefListValue result = new MetaDataPrefListValue();
					if( gIDReader.Read() )
					{
						// check nulls
						if( !gIDReader.IsDBNull( 0 ) )
							result.PrefKey = gIDReader.GetString( 0 );
						else
							result.PrefKey = null;

						if( !gIDReader.IsDBNull( 1 ) )
							result.PrefValue1 = gIDReader.GetString( 1 );
						else
							result.PrefValue1 = null;

						if( !gIDReader.IsDBNull( 2 ) )
							result.PrefValue2 = gIDReader.GetString( 2 );
						else
							result.PrefValue2 = null;

						if( !gIDReader.IsDBNull( 3 ) )
							result.PrefValue3 = gIDReader.GetString( 3 );
						else
							result.PrefValue3 = null;

						if( !gIDReader.IsDBNull( 4 ) )
							result.PrefValue4 = gIDReader.GetString( 4 );
						else
							result.PrefValue4 = null;

						if( !gIDReader.IsDBNull( 5 ) )
							result.PrefValue5 = gIDReader.GetString( 5 );
						else
							result.PrefValue5 = null;
					}

					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;

					return result;
				}
			}
			catch( Exception ex )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error getting preference list value", ex );
				
				throw ex;
			}
		}

		/// <summary>
		/// Sets a preference in the database (if the preference doesn't exist, it is
		/// inserted in the database)
		/// </summary>
		/// <param name="preference">The preference object to set, with preference id</param>
		/// <returns>True if the operation succeeded, otherwise false</returns>
		public bool SetPreference( ref MetaDataPrefValue preference )
		{
			try
			{
				// check the arguments
				if( preference.PrefName == null || preference.PrefName.Trim().Length == 0 )
					throw new ArgumentNullException( "preference.PrefName" );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// avoid sql injection errors
				preference.PrefName = CheckData( preference.PrefName );

				// first, remove all settings
				string commandText = "DELETE FROM VPPREFLIST WHERE PREFID IN " +
					"(SELECT PREFID FROM VPPREF WHERE PREFNAME = '" + preference.PrefName + "')";
				// The list rows are deleted before the parent row, and the subquery needs the
				// parent to still exist, so these two deletes must stay in this order.
				this.RunNonQuery( commandText );
				commandText = "DELETE FROM VPPREF WHERE PREFNAME = '" + preference.PrefName + "'";
				this.RunNonQuery( commandText );

				// check guid
				if( preference.PrefId == null || preference.PrefId.Trim().Length == 0 )
					preference.PrefId = Guid.NewGuid().ToString();

				// create the text of the insert statement
				string prefValueText = "NULL";
				string prefTypeText = "NULL";
				if( preference.PrefValue != null && preference.PrefValue.Trim().Length > 0 )
					prefValueText = "'" + CheckData( preference.PrefValue ) + "'";
				if( preference.PrefType != null && preference.PrefType.Trim().Length > 0 )
					prefTypeText = "'" + CheckData( preference.PrefType ) + "'";

				// execute the command locally
				commandText = "INSERT INTO VPPREF (PREFID, PREFNAME, PREFVALUE, PREFTYPE) VALUES ('" +
					CheckData( preference.PrefId ) + "','" + preference.PrefName + "'," +
					prefValueText + "," + prefTypeText + ")";
				this.RunNonQuery( commandText );

				// now update the lists
				if( preference.PrefList != null &&
					preference.PrefList.GetLength( 0 ) > 0 )
				{
					// must avoid sql injection errors
					foreach( MetaDataPrefListValue prefListValueEntry in preference.PrefList )
					{
						// default
						string prefKeyText = "NULL";
						string prefValueText1 = "NULL";
						string prefValueText2 = "NULL";
						string prefValueText3 = "NULL";
						string prefValueText4 = "NULL";
						string prefValueText5 = "NULL";

						// avoid sql injection errors - check nulls
						if( prefListValueEntry.PrefKey != null && prefListValueEntry.PrefKey.Trim().Length > 0 )
							prefKeyText = "'" + CheckData( prefListValueEntry.PrefKey ) + "'";
						if( prefListValueEntry.PrefValue1 != null && prefListValueEntry.PrefValue1.Trim().Length > 0 )
							prefValueText1 = "'" + CheckData( prefListValueEntry.PrefValue1 ) + "'";
						if( prefListValueEntry.PrefValue2 != null && prefListValueEntry.PrefValue2.Trim().Length > 0 )
							prefValueText2 = "'" + CheckData( prefListValueEntry.PrefValue2 ) + "'";
						if( prefListValueEntry.PrefValue3 != null && prefListValueEntry.PrefValue3.Trim().Length > 0 )
							prefValueText3 = "'" + CheckData( prefListValueEntry.PrefValue3 ) + "'";
						if( prefListValueEntry.PrefValue4 != null && prefListValueEntry.PrefValue4.Trim().Length > 0 )
							prefValueText4 = "'" + CheckData( prefListValueEntry.PrefValue4 ) + "'";
						if( prefListValueEntry.PrefValue5 != null && prefListValueEntry.PrefValue5.Trim().Length > 0 )
							prefValueText5 = "'" + CheckData( prefListValueEntry.PrefValue5 ) + "'";

						// create the text of the statement
						commandText = "INSERT INTO VPPREFLIST (PREFID, PREFKEY, PREFVALUE1, " +
							"PREFVALUE2, PREFVALUE3, PREFVALUE4, PREFVALUE5) VALUES ('" +
							CheckData( preference.PrefId ) + "'," + prefKeyText + "," + prefValueText1 +
							"," + prefValueText2 + "," + prefValueText3 + "," + prefValueText4 +
							"," + prefValueText5 + ")";

						// execute the command locally
						this.RunNonQuery( commandText );

					} // end for each
				} // end if prefs exist

				return true;
			}
			catch( Exception ex )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error setting preferences", ex );
				
				throw ex;
			}
		}

		/// <summary>
		/// Deletes a preference from the database
		/// </summary>
		/// <param name="preferenceName">The preference name</param>
		public void DeletePreference( string preferenceName )
		{
			#region Safety Exception Management Place Holder

			try
			{
				#endregion Safety Exception Management Place Holder

				// check the arguments
				if( preferenceName == null || preferenceName.Trim().Length == 0 )
					throw new ArgumentNullException( "preferenceName" );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// avoid sql injection errors
				preferenceName = CheckData( preferenceName );

				// query the db for the preference
				string queryText = "DELETE FROM VPPREFLIST WHERE PREFID IN " +
					"(SELECT PREFID FROM VPPREF WHERE PREFNAME = '" + preferenceName + "')";

				// Children are removed first; the subquery finds them through the parent's name,
				// which would no longer resolve once the parent is deleted.
				this.RunNonQuery( queryText );

				// delete parent
				queryText = "DELETE FROM VPPREF WHERE PREFNAME = '" + preferenceName + "'";

				this.RunNonQuery( queryText );

			#region Safety Exception Management Place Holder
			}
			catch( Exception ex )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error deleting preference from database", ex );
				
				throw ex;
			}
			#endregion Safety Exception Management Place Holder
		}

		/// <summary>
		/// Inserts a rule into the database
		/// </summary>
		/// <param name="rule">The rule to be inserted</param>
		public void InsertRule( MetaDataRule rule )
		{
			#region Safety Exception Management Place Holder

			try
			{
				#endregion Safety Exception Management Place Holder

				// check the arguments
				if( rule == null )
					throw new ArgumentNullException( "rule" );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// remove old rule(s)
				if( rule.RuleType == MetaDataRuleTypes.Synonym )
					this.DeleteRuleByAttr( rule.SourceAttrName, rule.RuleType, rule.TargetAttrName );
				else
					this.DeleteRuleByAttr( rule.SourceAttrName, rule.RuleType );

				// avoid sql injection errors
				string sourceAttrName = "NULL";
				if( rule.SourceAttrName != null )
					sourceAttrName = "'" + CheckData( rule.SourceAttrName ) + "'";
				string sourceAttrId = "NULL";
				if( rule.SourceAttrId != null )
					sourceAttrId = "'" + CheckData( rule.SourceAttrId ) + "'";

				string targetAttrName = "NULL";
				if( rule.TargetAttrName != null )
					targetAttrName = "'" + CheckData( rule.TargetAttrName ) + "'";
				string targetAttrId = "NULL";
				if( rule.TargetAttrId != null )
					targetAttrId = "'" + CheckData( rule.TargetAttrId ) + "'";

				// query
				string queryText = "INSERT INTO VPRULES (RULETYPE, SOURCEATTR, SOURCEATTRID, " +
					"SOURCEATTRTYPE, TARGETATTR, TARGETATTRID, TARGETATTRTYPE) VALUES (" +
					((int)rule.RuleType).ToString() + "," +
					sourceAttrName + "," + sourceAttrId + ",'" + rule.SourceAttrType.ToString( "G" ) + "'," +
					targetAttrName + "," + targetAttrId + ",'" + rule.TargetAttrType.ToString( "G" ) + "'); ";

				// query identity 
				int ruleIndex = 0;
				if( this.gDbType == JalrolioDbType.MSDE )
				{
					// SCOPE_IDENTITY must run in the same batch as the insert to return the id of
					// this insert and not one from another scope.
					queryText += "SELECT SCOPE_IDENTITY()";
					gIDbCommand.CommandText = queryText;
					object resultValue = gIDbCommand.ExecuteScalar();

					ruleIndex = Convert.ToInt32( resultValue );
				}
				else
				{
					this.RunNonQuery( queryText );

					// get generated identity
					queryText = "SELECT GEN_ID(VPGEN,0) " + gdbFromTableSQL;
					gIDbCommand.CommandText = queryText;
					object resultValue = gIDbCommand.ExecuteScalar();

					ruleIndex = Convert.ToInt32( resultValue );
				}

				// populate rule
				rule.RuleIndex = ruleIndex;

			#region Safety Exception Management Place Holder
			}
			catch( Exception ex )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error adding rule to database", ex );
				
				throw ex;
			}
			#endregion Safety Exception Management Place Holder
		}

		/// <summary>
		/// Deletes a rule from the database
		/// </summary>
		/// <param name="attrName">The rule name to be deleted</param>
		public void DeleteRuleByAttr( string attrName )
		{
			this.DeleteRuleByAttr( attrName, MetaDataRuleTypes.None );
		}

		/// <summary>
		/// Deletes a rule from the database
		/// </summary>
		/// <param name="attrName">The rule name to be deleted</param>
		/// <param name="ruleType">The rule type to be deleted</param>
		public void DeleteRuleByAttr( string attrName, MetaDataRuleTypes ruleType )
		{
			this.DeleteRuleByAttr( attrName, ruleType, null );
		}

		/// <summary>
		/// Deletes a rule from the database
		/// </summary>
		/// <param name="attrName">The rule name to be deleted</param>
		/// <param name="ruleType">The rule type to be deleted</param>
		/// <param name="targetName">The target attribute name</param>
		public void DeleteRuleByAttr( string attrName, MetaDataRuleTypes ruleType,
			string targetName )
		{
			#region Safety Exception Management Place Holder

			try
			{
				#endregion Safety Exception Management Place Holder

				// check the arguments
				if( attrName == null || attrName.Trim().Length == 0 )
					throw new ArgumentNullException( "rule" );

				// avoid sql injection errors
				attrName = CheckData( attrName );

				// targetName can't exist in this kind of prod
				if( targetName != null && targetName.Trim().Length > 0 )
					targetName = CheckData( targetName );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// query the db - delete all rules of any type with this name
				if( ruleType == MetaDataRuleTypes.None )
				{
					// RuleType None works as a wildcard here: every rule for the source attribute
					// is removed, whatever its type.
					string queryText = "DELETE FROM VPRULES WHERE SOURCEATTR = '" + attrName + "'";
					this.RunNonQuery( queryText );
				}
				// query the db - delete all rules of a type with this name
				else
				{
					// targetName can't exist in this kind of prod
					if( targetName != null && targetName.Trim().Length > 0 )
					{
						string queryText = "DELETE FROM VPRULES WHERE SOURCEATTR = '" +
							attrName + "' AND RULETYPE = " + ((int)ruleType).ToString() +
							" AND TARGETATTR = '" + targetName + "'";
						this.RunNonQuery( queryText );
					}
					else
					{
						string queryText = "DELETE FROM VPRULES WHERE SOURCEATTR = '" +
							attrName + "' AND RULETYPE = " + ((int)ruleType).ToString();
						this.RunNonQuery( queryText );
					}
				}

			#region Safety Exception Management Place Holder
			}
			catch( Exception ex )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error delete rule from database", ex );
						
				throw ex;
			}
			#endregion Safety Exception Management Place Holder
		}

		/// <summary>
		/// Deletes a rule from the database
		/// </summary>
		/// <param name="rule">The rule to be deleted</param>
		public void DeleteRule( MetaDataRule rule )
		{
			#region Safety Exception Management Place Holder

			try
			{
				#endregion Safety Exception Management Place Holder

				// check the arguments
				if( rule == null )
					throw new ArgumentNullException( "rule" );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// query the db
				string queryText = "DELETE FROM VPRULES WHERE RULEID = " +
					rule.RuleIndex;
				this.RunNonQuery( queryText );

			#region Safety Exception Management Place Holder
			}
			catch( Exception ex )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error delete rule from database", ex );
				
				throw ex;
			}
			#endregion Safety Exception Management Place Holder
		}

		/// <summary>
		/// Deletes all rules from the database
		/// </summary>
		public void ClearAllRules()
		{
			#region Safety Exception Management Place Holder

			try
			{
				#endregion Safety Exception Management Place Holder

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// query the db
				string queryText = "DELETE FROM VPRULES";
				// The no-timeout variant is used because an unbounded delete over the whole table
				// may run longer than the normal command timeout.
				this.RunNonQueryWithoutTimeout( queryText );

			#region Safety Exception Management Place Holder
			}
			catch( Exception ex )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error clearing all rules from database", ex );

				throw ex;
			}
			#endregion Safety Exception Management Place Holder
		}

		/// <summary>
		/// Deletes all preferences from the database
		/// </summary>
		public void ClearAllPreferences()
		{
			#region Safety Exception Management Place Holder

			try
			{
				#endregion Safety Exception Management Place Holder

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// query the db
				string queryText = "DELETE FROM VPPREF";
				// VPPREF is cleared before VPPREFLIST, unlike the per-name deletes; this depends
				// on the schema allowing list rows to outlive their parent for a moment.
				this.RunNonQueryWithoutTimeout( queryText );

				queryText = "DELETE FROM VPPREFLIST";
				this.RunNonQueryWithoutTimeout( queryText );

				#region Safety Exception Management Place Holder
			}
			catch( Exception ex )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error clearing all rules from database", ex );
				
				throw ex;
			}
			#endregion Safety Exception Management Place Holder
		}

		/// <summary>
		/// Gets a list of attributes that are source attributes from a rule
		/// </summary>
		/// <param name="attrName">The attribute name</param>
		/// <param name="ruleType">The rule type</param>
		/// <returns>A list of attributes</returns>
		public MetaDataAttr[] GetAttrsByRuleAttr( string attrName, MetaDataRuleTypes ruleType )
		{
			#region Safety Exception Management Place Holder

			try
			{
				#endregion Safety Exception Management Place Holder

				// check the arguments
				if( attrName == null || attrName.Trim().Length == 0 )
					throw new ArgumentNullException( "attrName" );

				// avoid sql injection errors
				attrName = CheckData( attrName );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// no attributes returned with remove or None
				if( ruleType == MetaDataRuleTypes.None ||
					ruleType == MetaDataRuleTypes.Delete )
					return null;

				// query the db
				string queryText = "SELECT R.TARGETATTR, R.TARGETATTRID, R.TARGETATTRTYPE " +
					"FROM VPRULES R WHERE R.SOURCEATTR = '" + attrName + "' AND R.RULETYPE = " +
					((int)ruleType).ToString();

				gIDbCommand.CommandText = queryText;
				gIDReader = gIDbCommand.ExecuteReader();

				// create list
				ArrayList theAttrs = new ArrayList();
				while( gIDReader.Read() )
				{
					// GetString throws on DBNull, and InsertRule can store NULL names or ids, so
					// such rows make the whole call fail.
					string theAttrName = gIDReader.GetString( 0 );
					string theAttrId = gIDReader.GetString( 1 );
					string theAttrType = gIDReader.GetString( 2 );

					MetaDataAttr theAttr = new MetaDataAttr( theAttrId, theAttrName,
						theAttrType );

					theAttrs.Add( theAttr );
				}

				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				// No match returns null, not an empty array.
				if( theAttrs.Count == 0 )
					return null;

				// convert to array and return
				MetaDataAttr[] attrs = (MetaDataAttr[])theAttrs.ToArray( typeof( MetaDataAttr ) );
				return attrs;
			#region Safety Exception Management Place Holder
			}
			catch( Exception ex )
			{
				// the exception needs to be logged
				if( gIDReader != null && gIDReader.IsClosed == false )
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error getting attrs by rule attrs", ex );
				
				throw ex;
			}
			#endregion Safety Exception Management Place Holder
		}

		/// <summary>
		/// Gets the first attribute that is a source attributes from a rule
		/// </summary>
		/// <param name="attrName">The attribute name</param>
		/// <param name="attrType">The target attribute type</param>
		/// <param name="ruleType">The rule type</param>
		/// <returns>The attribute if found, otherwise null</returns>
		public MetaDataAttr GetFirstAttrByRuleAttr( string attrName, MetaDataAttr.AttrTypes attrType, MetaDataRuleTypes ruleType )
		{
			#region Safety Exception Management Place Holder

			try
			{
				#endregion Safety Exception Management Place Holder

				// check the arguments
				if( attrName == null || attrName.Trim().Length == 0 )
					throw new ArgumentNullException( "attrName" );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// avoid sql injection errors
				attrName = CheckData( attrName );

				// no attributes returned with remove or None
				if( ruleType == MetaDataRuleTypes.None ||
					ruleType == MetaDataRuleTypes.Delete )
					return null;

				// query the db
				string topFirstText = "";
				// Firebird limits rows with FIRST(n) and MSDE with TOP n; any other engine value
				// falls back to the TOP syntax.
				switch( this.gDbType )
				{
					case JalrolioDbType.Firebird:
						topFirstText = "FIRST(1)";
						break;
					case JalrolioDbType.MSDE:
					default:
						topFirstText = "TOP 1";
						break;
				}

				string queryText = "SELECT " + topFirstText + " R.TARGETATTR, R.TARGETATTRID, R.TARGETATTRTYPE " +
					"FROM VPRULES R WHERE R.SOURCEATTR = '" + attrName + "' AND R.RULETYPE = " +
					((int)ruleType).ToString();

				// append attr type
				if( attrType != MetaDataAttr.AttrTypes.None )
					queryText += " AND R.TARGETATTRTYPE = '" + attrType.ToString( "G" ) + "'";

				// hacks ensure thread safety
				lock( this )
				{
					gIDbCommand.CommandText = queryText;
					gIDReader = gIDbCommand.ExecuteReader();

					// create list
					ArrayList theAttrs = new ArrayList();
					MetaDataAttr theAttr = null;
					if( gIDReader.Read() )
					{
						string theAttrName = gIDReader.GetString( 0 );
						string theAttrId = gIDReader.GetString( 1 );
						string theAttrType = gIDReader.GetString( 2 );

						theAttr = new MetaDataAttr( theAttrId, theAttrName,
							theAttrType );
					}

					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;

					return theAttr;
				}
			#region Safety Exception Management Place Holder
			}
			catch( Exception ex )
			{
				// the exception needs to be logged
				if( gIDReader != null && gIDReader.IsClosed == false )
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error getting attrs by rule attrs", ex );
				
				throw ex;
			}
			#endregion Safety Exception Management Place Holder
		}

		/// <summary>
		/// Gets whether a rule matching all parameters of the rule, regardless of index,
		/// exists in the database
		/// </summary>
		/// <param name="attrName">The attribute name</param>
		/// <param name="targetAttrName">The target attribute name</param>
		/// <param name="ruleType">The rule type</param>
		/// <returns>True if the rule exists otherwise false</returns>
		public bool IsRuleInDatabase( string attrName, string targetAttrName, MetaDataRuleTypes ruleType )
		{
			#region Safety Exception Management Place Holder

			try
			{
				#endregion Safety Exception Management Place Holder

				// check the arguments
				if( attrName == null || attrName.Trim().Length == 0 )
					throw new ArgumentNullException( "attrName" );
				if( targetAttrName == null || targetAttrName.Trim().Length == 0 )
					throw new ArgumentNullException( "targetAttrName" );

				// avoid sql injection errors
				attrName = CheckData( attrName );
				targetAttrName = CheckData( targetAttrName );

				// ensure the db is open
				if( !IsDbOpen() )
					Open();

				// query db
				string queryText = "SELECT COUNT(*) FROM VPRULES R WHERE R.SOURCEATTR = '" +
					attrName + "' AND R.TARGETATTR = '" + targetAttrName + "' AND R.RULETYPE = " +
					((int)ruleType).ToString();

				gIDbCommand.CommandText = queryText;
				// The direct (int) cast needs the provider to return COUNT(*) as a boxed Int32; a
				// provider that returns a wider integer makes this cast throw.
				int resultValue = (int)gIDbCommand.ExecuteScalar();

				if( resultValue > 0 )
					return true;

				return false;
			#region Safety Exception Management Place Holder
			}
			catch( Exception ex )
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException( "Error occurred in does rule exist", ex );

				// "throw ex" resets the stack trace to this line, so the original location
				// survives only in what HandleMethodException records.
				throw ex;
			}
			#endregion Safety Exception Management Place Holder
		}
	}
}
