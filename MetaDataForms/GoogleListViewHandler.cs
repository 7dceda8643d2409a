/*
 * Runs a Google search page by page, turns each returned result into a row of a typed results
 * table bound to a search-result grid, and provides grid event handlers for opening and dragging
 * those rows. The constructor binds the table to the grid and loads or stores the search id in
 * preferences. Search then fetches pages until they run out, the result limit is reached or
 * CancelQuery sets the shared flag. For each page it posts the rows to the grid's thread and
 * raises page and finish events. DoubleClick and ItemDrag read back the rows the grid holds.
 */
using System;
using System.Collections;

using MetaDataExceptionManagement;

using MetaDataServices;
using GoogleSearchLibraries;
using System.Data;
using System.Windows.Forms;
using MetaDataControls;

namespace MetaDataForms
{

	public class GoogleListViewHandler
	{
		/// <summary>
		/// Carries the running count of rows processed so far in the current Search, not the size
		/// of the latest page; with 50 results per page the second event reports 100.
		/// </summary>
		public class GoogleSearchPageRetrievedEventArgs: EventArgs
		{
			private int rowsRetrieved;

			public int RowsRetrieved
			{
				get {return rowsRetrieved;}
			}

			public GoogleSearchPageRetrievedEventArgs(int rows)
			{
				try
				{
					rowsRetrieved = rows;
				}
				catch (Exception e)
				{
					ExceptionHandler.HandleMethodException("Error creating new google search page retrieved event args", e);
					throw e;
				}
			}
		}

		#region Delegates

		public delegate void GoogleSearchFinishedHandler(object sender, System.EventArgs e);
		public delegate void GoogleSearchPageRetrievedHandler(object sender, GoogleSearchPageRetrievedEventArgs e);

		#endregion

		#region Events

		/// <summary>
		/// Synchronized applies to the add and remove accessors, so subscribing and unsubscribing
		/// lock on this handler instance.
		/// </summary>
		[method: System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		public event GoogleSearchFinishedHandler GoogleSearchFinished;

		[method: System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		public event GoogleSearchPageRetrievedHandler GoogleSearchPageRetrieved;

		#endregion

		#region Properties

		/// <summary>
		/// Search does nothing while this is null, and setting it to null during a search ends the
		/// page loop at its next pass without raising GoogleSearchFinished.
		/// </summary>
		public string SearchText
		{
			get {return searchString;}
			set {searchString = value;}
		}

		#endregion

		#region Private Variables
		private GoogleSearchResultDataGrid dataGrid = null;
		private GoogleSearchLibraries.GoogleResults dataSet = null;
		private GoogleSearchLibraries.GoogleResults.GoogleResultDataTable dataTable = null;
		private GoogleSearchLibraries.GoogleSearch gs = null;

		private string searchString = null;
		/// <summary>
		/// Set by CancelQuery, reset at the start of each Search, and read after each page is
		/// posted to the grid.
		/// </summary>
		private bool cancelQuery = false;

		private FileImageHandler imageHandler = null;
		/// <summary>
		/// Used as a set: keys are the result types seen and values are always null; nothing here
		/// clears it, so it accumulates across every Search on this instance.
		/// </summary>
		private Hashtable resultTypes = null;

		private MetaDataPref mdPref = null;
		#endregion

		#region Constructors
		/// <summary>
		/// Binds a fresh GoogleResults table to the grid and creates the GoogleSearch from the id
		/// stored under GOOGLE SEARCH ID, writing back whatever id the search object reports so
		/// later runs reuse it.
		/// </summary>
		public GoogleListViewHandler(GoogleSearchLibraries.GoogleSearchResultDataGrid resultDataGrid, FileImageHandler fileImageHandler)
		{
			try
			{
				//set the datagrid of results
				if (resultDataGrid != null)
				{
					dataGrid = resultDataGrid;
				}

				//setup the result set 
				dataSet = new GoogleResults();
				dataTable = dataSet.GoogleResult;
				dataGrid.DataSource = dataTable;

				dataGrid.CreateAutoSizeTableStyle(dataTable, true);

				//set the image manager here
				if (fileImageHandler != null)
				{
					imageHandler = fileImageHandler;
				}

				//setup the google search here
				mdPref = MetaDataPref.GetMetaDataPref();
				string searchId = mdPref.GetPref("GOOGLE SEARCH ID");

				gs = new GoogleSearch(searchId);
				if (gs.SearchId != null)
				{
					mdPref.SetPref("GOOGLE SEARCH ID", gs.SearchId);
				}

				resultTypes = new Hashtable(10);

			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating new google list view handler", e);
				throw e;
			}
		}
		#endregion

		#region Public methods

		/// <summary>
		/// Returns the distinct result types seen so far, in Hashtable key order rather than any
		/// sorted order; the array is empty before any search.
		/// </summary>
		public GoogleSearchResultType[] ReturnResultTypes()
		{
			try
			{
				GoogleSearchResultType[] types = new GoogleSearchResultType[resultTypes.Count];
				resultTypes.Keys.CopyTo(types, 0);

				return types;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting google search result types", e);
				throw e;
			}
		}

		/// <summary>
		/// Only sets a flag; Search notices it after the current page has been posted, so that page
		/// still appears in the grid and GoogleSearchFinished is still raised.
		/// </summary>
		public void CancelQuery()
		{
			try
			{
				cancelQuery = true;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error canceling query", e);
				throw e;
			}
		}

		/// <summary>
		/// Returns at once, with no events raised, when SearchText is null.
		/// </summary>
		public void Search()
		{
			try
			{
				int cnt = 0;

				if (searchString == null) {return;}

				cancelQuery = false;

				GoogleResultSet rs = gs.CreateSearch(searchString);

				//find the appropriate chunk size from the preferences
				int chunkSize = mdPref.GetPrefInt("GOOGLE RESULT CHUNK SIZE");
				// A missing or non-positive preference is replaced by 50 and saved, so the default
				// persists for later searches.
				if (chunkSize <= 0)
				{
					mdPref.SetPref("GOOGLE RESULT CHUNK SIZE", 50);
					chunkSize = 50;
				}

				rs.NumberOfResultsPerPage = chunkSize;

				bool idExpired = false;
				GoogleSearchResult[] results = rs.MoveNextPage(ref idExpired);

				// On an expired id the search is rebuilt once with a new GoogleSearch, its id is
				// saved to preferences, and the first page is fetched again.
				if (idExpired)
				{
					//create a new search id and store it in the preferences
					rs = null;
					gs = null;
					gs = new GoogleSearch();
					mdPref.SetPref("GOOGLE SEARCH ID", gs.SearchId);

					rs = gs.CreateSearch(searchString);
					results = rs.MoveNextPage(ref idExpired);
				}

				//find the appropriate limit of records
				int limit = mdPref.GetPrefInt("GOOGLE SEARCH RESULT LIMIT");
				// Same rule as the chunk size, with 1000 as the saved default.
				if (limit <= 0)
				{
					mdPref.SetPref("GOOGLE SEARCH RESULT LIMIT", 1000);
					limit = 1000;
				}

				int totalRecords = 0;
				// Stops when MoveNextPage returns null, on cancel, or once the running total
				// reaches the limit; the check runs after a whole page, so with chunk 50 and limit
				// 120 the totals go 50, 100, 150 and the loop ends having kept 150 rows.
				while (results != null)
				{
					if (searchString == null) 
					{
						return;
					}
					else
					{
						//setup an array of rows to add
						ArrayList rows = new ArrayList(10);
						foreach (GoogleSearchResult result in results)
						{
							cnt ++;

							GoogleResults.GoogleResultRow row = dataTable.NewGoogleResultRow();

							//we need to do some cleaning on the results before them being set 
							string cleanResultTitle = result.ResultTitle;
							// Removes only <b> and </b> markup from non-blank titles; other tags
							// and blank or null titles pass through unchanged.
							if (cleanResultTitle != null && cleanResultTitle.Trim().Length > 0)
							{
								cleanResultTitle = cleanResultTitle.Replace("<b>","");
								cleanResultTitle = cleanResultTitle.Replace("</b>","");
							}

							//then set 
							row.ResultTitle = cleanResultTitle;
							row.ResultUrl = result.ResultUrl;
							row.ResultType = (int)result.ResultType;
							row.ResultSource = result.ResultSource;
							row.ResultDescription = result.ResultDescription;
							
							//some handling on the date to be correct
							try
							{
								// DateTime.Parse throws on null or unparsable text; such rows get
								// the current time instead.
								row.ResultDate = DateTime.Parse(result.ResultDate);
							}
							catch
							{
								row.ResultDate = DateTime.Now;
							}

							// 4 is the default index; for types resolved through imageHandler, a
							// returned 4 is swapped for a type-specific index, and types with no
							// case keep 4.
							int imageIndex = 4;
							switch (result.ResultType)
							{
								case GoogleSearchResultType.Musicfile:
									imageIndex = 71;
									break;
								case GoogleSearchResultType.Picturefile:
									imageIndex = 69;
									break;
								case GoogleSearchResultType.Videofile:
									imageIndex = 70;
									break;
								case GoogleSearchResultType.Excelfile:
									imageIndex = imageHandler.GetImageIndex(".xls", result.ResultUrl);
									if (imageIndex == 4) {imageIndex = 64;}
									break;
								case GoogleSearchResultType.File:
									string extn = null;
									try
									{
										// Path.GetExtension can throw on URL characters that are
										// invalid in paths; any failure here falls back to the
										// generic file index.
										extn = System.IO.Path.GetExtension(result.ResultUrl);
										imageIndex = imageHandler.GetImageIndex(extn, result.ResultUrl);
										if (imageIndex == 4) {imageIndex = 62;}
									}
									catch
									{
										imageIndex = 62;
									}
									break;
								case GoogleSearchResultType.Folder:
									imageIndex = 61;
									break;
								case GoogleSearchResultType.Ppt:
									imageIndex = imageHandler.GetImageIndex(".ppt", result.ResultUrl);
									if (imageIndex == 4) {imageIndex = 66;}
									break;
								case GoogleSearchResultType.Pdffile:
									imageIndex = imageHandler.GetImageIndex(".pdf", result.ResultUrl);
									if (imageIndex == 4) {imageIndex = 65;}
									break;
								case GoogleSearchResultType.Web:
									imageIndex = imageHandler.GetImageIndex(".html", "test.html");
									if (imageIndex == 4) {imageIndex = 68;}
									break;
								case GoogleSearchResultType.Word:
									imageIndex = imageHandler.GetImageIndex(".doc", result.ResultUrl);
									if (imageIndex == 4) {imageIndex = 63;}
									break;
								case GoogleSearchResultType.Text:
									imageIndex = imageHandler.GetImageIndex(".txt", result.ResultUrl);
									if (imageIndex == 4) {imageIndex = 67;}
									break;
							}

							//append this results type to our total list of search types
							if (!resultTypes.Contains(result.ResultType))
							{
								resultTypes.Add(result.ResultType, null);
							}

							row.ResultIcon = imageIndex;
							rows.Add(row);

						}

						// BeginInvoke posts the page's rows to the grid's UI thread without
						// waiting; DoEvents then runs queued messages, which lets the grid update
						// and lets a CancelQuery from a UI handler set the flag before it is
						// checked below.
						dataGrid.BeginInvoke(new GoogleSearchResultDataGrid.AddGooglePageResultsHandler(dataGrid.AddGooglePageResults), new object[] {rows});

						Application.DoEvents();

						if (cancelQuery)
						{
							break;
						}

						//send back our event saying specific rows were retrieved
						if (GoogleSearchPageRetrieved != null)
						{
							// cnt counts every result processed since Search began, so this
							// reports the cumulative total.
							GoogleSearchPageRetrievedEventArgs ev = new GoogleSearchPageRetrievedEventArgs(cnt);
							GoogleSearchPageRetrieved(this, ev);
						}

                        // Grows by the page size, like cnt, but only this value drives the limit
                        // check.
                        totalRecords += results.GetLength(0);
						if (totalRecords >= limit)
						{
							break;
						}

						results = rs.MoveNextPage(ref idExpired);
					} //end else

				}

				//send back our event saying query is completed
				if (GoogleSearchFinished != null)
				{
					// Raised after a normal end, a cancel or the limit, but not after the
					// null-SearchText returns above.
					GoogleSearchFinished(this, EventArgs.Empty);
				}

			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error searching for search string", e);
				throw e;
			}
		}
		#endregion
		#region Control manipulation event handlers

		/// <summary>
		/// Opens the current row's item through GoogleSearchResult.Open. Clicks on column headers
		/// or resize borders are ignored; otherwise the row comes from the grid's CurrencyManager
		/// position, and a false result from Open shows an information message. The cursor is
		/// restored on both the normal and the exception path.
		/// </summary>
		public virtual void DoubleClick(object sender, System.EventArgs e)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				DataGrid dg = (DataGrid)sender;
				
				//obtain the point for the data grid - only interested in the Y value
				System.Drawing.Point clickPoint = dg.PointToClient(Cursor.Position);
				DataGrid.HitTestInfo info = dg.HitTest(clickPoint);

				if (info.Type != DataGrid.HitTestType.ColumnResize && info.Type != DataGrid.HitTestType.ColumnHeader)
				{
					int row = dg.CurrentRowIndex;

					CurrencyManager cm = (CurrencyManager)dg.BindingContext[dg.DataSource, dg.DataMember];
					DataRowView drv = (DataRowView)cm.Current;

					string url = (string)drv["ResultUrl"];
					int resultType = (int)drv["ResultType"];
					
					if (!GoogleSearchResult.Open(url, (GoogleSearchResultType)resultType))
					{
						MessageBox.Show("This item cannot be found by Google Desktop. This may happen if you renamed or deleted the file or email.", "Error opening item", MessageBoxButtons.OK, MessageBoxIcon.Information);
					}
				}

				Cursor.Current = Cursors.Default;
			}
			catch (Exception ex)
			{
				Cursor.Current = Cursors.Default;
				ExceptionHandler.HandleMethodException("Error processing double click on listview", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Builds a DataObject from the selected rows and starts a drag from the grid; with no
		/// selection nothing happens.
		/// </summary>
		public void ItemDrag(object sender, ItemDragEventArgs e)
		{
			try
			{
				ObjectDragTypes oType = ObjectDragTypes.None;

				Hashtable htFiles = new Hashtable(dataGrid.SelectedRowCount);

				ArrayList files = new ArrayList();
				ArrayList rtfs = new ArrayList();
				ArrayList urls = new ArrayList();
				
				if (dataGrid.SelectedRowCount > 0)
				{
					DataRow[] rows = dataGrid.GetSelectedRows();

					foreach (GoogleResults.GoogleResultRow row in rows)
					{
						//first check to see if this is a local file or folder
						if (row.ResultType == ((int)GoogleSearchResultType.File) || 
							row.ResultType == ((int)GoogleSearchResultType.Excelfile) ||
							row.ResultType == ((int)GoogleSearchResultType.Ppt) ||
							row.ResultType == ((int)GoogleSearchResultType.Word) ||
							row.ResultType == ((int)GoogleSearchResultType.Web))
						{
							string file = GoogleSearchResult.GetId(row.ResultUrl, (GoogleSearchResultType)row.ResultType);
							
							if (file.StartsWith("http://"))
							{
								urls.Add(file);
							}
							else
							{
								files.Add(file);
							}

							oType = oType | ObjectDragTypes.FileObject | ObjectDragTypes.GoogleSearchItem;
						}
							//check to see if this is an outlook msg
						else if (row.ResultType == ((int)GoogleSearchResultType.Mail) || 
							row.ResultType == ((int)GoogleSearchResultType.Vmail))
						{
							oType = oType | ObjectDragTypes.OutlookMail | ObjectDragTypes.GoogleSearchItem;
						}
					}

					DataObject d = new DataObject();

					if (files.Count > 0)
					{
						//store local file system items
						string[] fileNames = (string[])files.ToArray(typeof(string));
						// FileDrop lets drop targets such as the shell receive the local paths.
						d.SetData(DataFormats.FileDrop, fileNames);
					}

					if (rtfs.Count > 0)
					{
						//these are desktop search emails
						System.Text.StringBuilder sb = new System.Text.StringBuilder();
						foreach (string rtf in rtfs)
						{
							sb.Append(rtf);
						}
						d.SetData(DataFormats.Html, sb.ToString());
					}

					if (urls.Count > 0)
					{
						//urls
						System.Text.StringBuilder sb = new System.Text.StringBuilder();
						foreach (string url in urls)
						{
							sb.Append(url);
							sb.Append("\r\n");
						}
						// URLs are joined one per line, each followed by CRLF.
						d.SetData(DataFormats.StringFormat, sb.ToString());
					}
					
					GoogleSelectedClipboardCollection googleSelectedClipboardCollection;

					// The selected rows are also stored as typed result rows in a collection,
					// keyed by the collection's type.
					if (dataGrid.GetSelectedRows() != null)
					{
						googleSelectedClipboardCollection = new GoogleSelectedClipboardCollection();
						GoogleResults.GoogleResultRow [] tmp = new GoogleResults.GoogleResultRow[dataGrid.GetSelectedRows().GetLength(0)];

						for (int i = 0; i < tmp.GetLength(0); i++)
						{
							tmp[i] = (GoogleResults.GoogleResultRow) dataGrid.GetSelectedRows()[i];
						}

						googleSelectedClipboardCollection.SelectedRows = tmp;
						d.SetData(googleSelectedClipboardCollection.GetType(), googleSelectedClipboardCollection);
					}

					// oType and htFiles are stored under their runtime types, so a target reads
					// them with GetData using the same types.
					d.SetData(oType.GetType(), oType);
					d.SetData(htFiles.GetType(),htFiles);
					dataGrid.DoDragDrop(d, DragDropEffects.Scroll | DragDropEffects.Copy | DragDropEffects.Move);
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error dragging item", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Setting None on every DragOver makes the grid accept no drop, including its own rows.
		/// </summary>
		public void DragOver(object sender, DragEventArgs e)
		{
			//we don't allow a target like this
			e.Effect = DragDropEffects.None;
		}
		#endregion
	}
}
