namespace MetaDataServices
{
	/// <summary>
	/// The names of the program's database and of its data file, as CreateDB makes them.
	/// </summary>
	public class MetaDataGlobals
	{
		public const string DATABASENAME = "MetaDataDB";
		public const string DATABASE_DATA = "MDDB_Data";
	}
}
