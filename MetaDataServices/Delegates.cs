/*
 * Defines event handler signatures, each taking a sender and its own argument type, for database
 * insert status and for directory and file scan events.
 */
namespace MetaDataServices
{
	#region delegates
	public delegate void DatabaseInsertStatusEventHandler(object sender, DatabaseInsertStatusEventArgs e);
	public delegate void DirectoryScanStartHandler(object sender, DirectoryScanStartArgs e);
	public delegate void FileScanFinishedHandler(object sender, FileScanFinishedArgs e);
	public delegate void FileScanStartHandler(object sender, FileScanStartArgs e);
	#endregion delegates
}
