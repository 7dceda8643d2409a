/*
 * Turns a search result that points at an Outlook mail message into metadata items. When Outlook
 * is installed, it first sets up the shared connection oc if there isn't one yet, preferring a
 * running Outlook instance, and then polls until the Sent Items folder can be read. Next it takes
 * the message id from the result URL, loads the item, and fills a change record that marks the
 * message as Added. That record goes to a synchronizer set up from user preferences. The result is
 * null when Outlook is missing, no id is found or the item can't be loaded.
 */
using System;
using System.Data;
using MetaDataServices;
using OutlookLibraries;
using MetaDataExceptionManagement;
using GoogleSearchLibraries;

namespace MetaDataForms
{
	public partial class DragDropManager
	{
		#region File/IE Builder
		//=====================================================================================
		// adds the mail message a search result points to
		//=====================================================================================
		private MetaDataItem[] ProcessGoogleOutlookItem(GoogleResults.GoogleResultRow gItem)
		{
			try
			{
				MetaDataItem[] retVal = null;

				if (OutlookUtilityLibrary.IsOutlookInstalled())
				{
					if (oc == null)
					{
						Microsoft.Office.Interop.Outlook.Application app = null;

						try
						{
							// GetActiveObject throws when no Outlook instance is running, and the
							// catch below then opens a fresh connection instead.
							app = (Microsoft.Office.Interop.Outlook.Application)System.Runtime.InteropServices.Marshal.GetActiveObject("Outlook.Application");
							if (app != null) { oc = new OutlookConnection(app); }
							else { oc = new OutlookConnection(); }
						}
						catch { oc = new OutlookConnection(); }

						//OutlookConnection and Outlook itself occassionaly collide
						// so add a wait
						oc.Open();
						bool isValid = false;
						int waitIter=0;
						// waitIter counts milliseconds, so this allows about thirty one-second
						// retries; after that the code goes on even if the folder never became
						// readable.
						while (!isValid && waitIter < 30000)
						{
							try
							{
								// The folder is fetched only as a probe: the first call that
								// doesn't throw shows the connection is usable.
								oc.GetSpecialFolder(OutlookSpecialFolders.SENT_ITEMS);
								isValid = true;
							}
							catch
							{
								System.Threading.Thread.Sleep(1000);
								waitIter += 1000;
							}
						}
					}

					string msgId = GoogleSearchResult.GetId(gItem.ResultUrl, (GoogleSearchResultType)gItem.ResultType);
					if (msgId != null)
					{
						OutlookItem oi = oc.GetOutlookItem(msgId, null);

						OutlookItemChangedInfo emailInfo = new OutlookItemChangedInfo();

						if (oi != null)
						{
							// The row is built from the item's own schema so that the EntryID and
							// StoreID columns can be read by name.
							DataTable oiTbl = oi.CreateTableFromSchema();
							DataRow oiRow = oiTbl.NewRow();
							oi.FillDataRow(oiRow);

							string entry = (string)oiRow["EntryID"];
							string store = (string)oiRow["StoreID"];

							OutlookFolderInfo ofi = oi.GetParentFolderInfo();
							emailInfo.FolderStoreId = store;
							emailInfo.ItemChangeType = OutlookLibraries.OutlookChangeType.Added;
							emailInfo.ItemEntryId = entry;
							emailInfo.ItemType = typeof(Microsoft.Office.Interop.Outlook.MailItem);
							emailInfo.FolderName = ofi.FolderName;
							emailInfo.FolderEntryId = ofi.EntryId;

							OutlookScannerLibraries.OutlookSynchronizer sync = new OutlookScannerLibraries.OutlookSynchronizer(
								oc,
								new MetaDataManager(db, ruleServer, 0)
							);

							MetaDataPref mdPref = MetaDataPref.GetMetaDataPref();
							sync.LimitEmailsToContacts = mdPref.GetPrefBool("LIMIT EMAILS TO OUTLOOK CONTACTS", true);
							sync.IncludeAttachments = mdPref.GetPrefBool("INCLUDE OUTLOOK ATTACHMENTS", true);
							sync.IncludeAllAddresses = mdPref.GetPrefBool("OUTLOOK CC INCLUDE", false);

							return sync.ProcessOutlookMailAdd(emailInfo);
						}
					}
				}
				// The only non-null result comes from the synchronizer call above.
				return retVal;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error processing google outlook list view item", e);
				throw e;
			}
		}
		#endregion
	}
}
