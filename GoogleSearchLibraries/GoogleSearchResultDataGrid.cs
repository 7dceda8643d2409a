/*
 * Shows search results in a read-only grid bound to a GoogleResultDataTable.
 * CreateAutoSizeTableStyle builds the column styles from the table's column names and hides
 * columns it does not recognise. Clicks on the text and icon columns are routed to SelectRow.
 * AddGooglePageResults appends pages of rows and rebinds when the grid had no current row.
 * OnResize sizes each row to the height its description preview column needs, so it relies on that
 * preview column being the last style in the first table style.
 */
using System;
using System.Collections; 
using System.Windows.Forms; 
using System.Data;
using MetaDataControls;
using MetaDataExceptionManagement;

namespace GoogleSearchLibraries
{
	/// <summary>
	/// Grid that displays Google search results.
	/// </summary>
	public class GoogleSearchResultDataGrid : JalrolioSearchResultDataGrid
	{

        #region ----------------callback for services
        /// <summary>
        /// Its signature matches AddGooglePageResults, so that method can be wrapped in this
        /// delegate and invoked on the grid's thread.
        /// </summary>
        public delegate void AddGooglePageResultsHandler(ArrayList rows);
        #endregion -------------callback for services

        /// <summary>
        /// The list is read only while column styles are being built: icon columns keep the
        /// reference they got then, so a list set later affects only styles created afterwards.
        /// </summary>
        private System.Windows.Forms.ImageList imageList = null;
        /// <summary>
        /// When true, OnPaint skips base painting entirely.
        /// </summary>
        private bool suppressPaint = false;


        public ImageList GridImageList
        {
            get { return this.imageList; }
            set { this.imageList = value; }
        }


        /// <summary>
        /// Cell edits on text columns are turned into row selection of the clicked row; an error is
        /// logged and rethrown.
        /// </summary>
        private void GridColumn_ColumnEdit(object sender, JalrolioDataGridTextBoxColumn.ColumnEditEventArgs e)
        {
            try
            {
                SelectRow(e.Source, e.RowNum);
            }
            catch (Exception exc)
            {
                ExceptionHandler.HandleMethodException("Error handling grid column edit", exc); 
                throw exc; 
            }
        }
        private void IconColumn_ColumnEdit(object sender, JalrolioDataGridIconColumn.ColumnEditEventArgs e)
        {
            try
            {
                SelectRow(e.Source ,  e.RowNum);
            }
            catch (Exception exc)
            {
                ExceptionHandler.HandleMethodException("Error handling grid column edit", exc); 
                throw exc; 
            }
        }
        


        /// <summary>
        /// Row heights are recomputed before base.OnResize, once per row, from the preview column's
        /// minimum height; the cast throws if the last column style of the first table style is not
        /// a preview column.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            DataTable dtData = this.DataSource as DataTable;

            if (dtData != null)
            {
                if (dtData.Rows.Count > 0)
                {
                    JalrolioDataGridPreviewColumn previewColumn = (JalrolioDataGridPreviewColumn)(this.TableStyles[0].GridColumnStyles[this.TableStyles[0].GridColumnStyles.Count - 1]);

                    for (int i = 0; i < dtData.Rows.Count; i++)
                    {
                        int iRowHeight = previewColumn.GetColumnMinimumHeight(i);
                        SetRowHeight(i, iRowHeight);
                    }
                }
            }

            base.OnResize (e);
        }

        protected override void OnPaint(PaintEventArgs pe)
        {
            if(!suppressPaint)
                base.OnPaint (pe);
        }

        /// <summary>
        /// A null list is ignored, and rows are appended inside BeginLoadData/EndLoadData and a
        /// suspended layout, so a whole page arrives as one update.
        /// </summary>
        public void AddGooglePageResults(ArrayList rows)
        {
            try
            {
                if (rows == null)
                { return; }

                this.SuspendLayout();

                GoogleResults.GoogleResultDataTable dTable = (GoogleResults.GoogleResultDataTable)this.DataSource;
                BindingManagerBase manager = this.BindingContext[this.DataSource, this.DataMember];
                // A position below zero means there is no current row; this is read before the
                // rows are added, so it reflects the grid before this page.
                bool empty = manager.Position < 0;

                dTable.BeginLoadData();

                foreach (GoogleResults.GoogleResultRow row in rows)
                {
                    dTable.AddGoogleResultRow(row);
                }

                // Mono's read-only grid breaks its current cell for good when rows come into its
                // bound list while that is empty (no current row): it is bound to an empty copy
                // while the load ends, never to nothing, as the page label read from the search
                // thread needs a table, and bound again after it, on the first row.
                if (empty)
                {
                    this.DataSource = dTable.Clone();
                }
                dTable.EndLoadData();
                if (empty)
                {
                    this.DataSource = dTable;
                    if (manager.Count > 0)
                    {
                        manager.Position = 0;
                    }
                }

                this.ResumeLayout();
            }
            catch (Exception exc)
            {
                ExceptionHandler.HandleMethodException("Error adding search results to datagrid", exc); 
                throw exc; 
            }
        }

        /// <summary>
        /// A null table returns null, and a table of any type other than GoogleResultDataTable
        /// makes the cast throw, after which the error is logged and rethrown.
        /// </summary>
        public override DataGridTableStyle CreateAutoSizeTableStyle(DataTable table, bool addToCollection)
        {
            try
            {
                if (table == null)
                { return null; }

                GoogleResults.GoogleResultDataTable googleResultDataTable = (GoogleResults.GoogleResultDataTable)table;

                // These settings change the grid itself, not just the returned style, so they
                // apply even when addToCollection is false.
                this.CaptionVisible = false;
                this.RowHeadersVisible = false;

                //get table style
                DataGridTableStyle tableStyle = new DataGridTableStyle();
                tableStyle.MappingName = googleResultDataTable.TableName;
                tableStyle.BackColor = System.Drawing.SystemColors.Window;
                tableStyle.GridLineStyle = DataGridLineStyle.None;
                tableStyle.RowHeadersVisible = false;
                tableStyle.ReadOnly = true;

                //create individual column styles
                for(int i=0;i<googleResultDataTable.Columns.Count;i++)
                {
                    DataColumn column = googleResultDataTable.Columns[i];
                    JalrolioDataGridPreviewColumn previewColumn = null;

                    // Styles are added in the table's column order, and a column matching no case
                    // gets no style and is not shown.
                    switch(column.ColumnName)
                    {
                        case "ResultTitle":
                        case "ResultSource":
                            //add Title Column Style
                            JalrolioDataGridTextBoxColumn titleColumn = new JalrolioDataGridTextBoxColumn();
                            titleColumn.MappingName = column.ColumnName;
                            // Substring(6) drops the six-letter "Result" prefix, so "ResultTitle"
                            // becomes "Title" and "ResultSource" becomes "Source".
                            titleColumn.HeaderText  = column.ColumnName.Substring(6);
                            titleColumn.Width = this.PreferredColumnWidth;
                            titleColumn.ColumnEdit  += new JalrolioDataGridTextBoxColumn.ColumnEditEventHandler(GridColumn_ColumnEdit);
                            titleColumn.ReadOnly = true;

                            //add column style to table style
                            tableStyle.GridColumnStyles.Add(titleColumn);
                            break ;

                        case "ResultDate":
                            JalrolioDataGridTextBoxColumn dateColumn = new JalrolioDataGridTextBoxColumn();
                            dateColumn.MappingName = column.ColumnName;
                            dateColumn.HeaderText  = column.ColumnName.Substring(6);
                            dateColumn.Width = this.PreferredColumnWidth;
                            dateColumn.ColumnEdit  += new JalrolioDataGridTextBoxColumn.ColumnEditEventHandler(GridColumn_ColumnEdit);
                            dateColumn.ReadOnly = true;
                            dateColumn.OverrideAutoWidth = true;
                            // Dates are shown as month/day/year without leading zeros, for example
                            // 3/7/2005.
                            dateColumn.Format = "M/d/yyyy";

                            //add column style to table style
                            tableStyle.GridColumnStyles.Add(dateColumn);
                            break ;

                        case "ResultIcon":
                            JalrolioDataGridIconColumn iconColumn = new JalrolioDataGridIconColumn();
                            iconColumn.ColumnImageList = this.imageList;
                            iconColumn.MappingName = column.ColumnName;
                            // The icon column is a fixed 20 pixels wide and has no header text.
                            iconColumn.Width = 20 ;
                            iconColumn.ColumnEdit  += new JalrolioDataGridIconColumn.ColumnEditEventHandler(IconColumn_ColumnEdit);

                            //add column style to table style
                            tableStyle.GridColumnStyles.Add(iconColumn);
                            break ;

                        case "ResultDescription":
                            //add Preview Column Style
                            previewColumn = new JalrolioDataGridPreviewColumn();
                            previewColumn.MappingName = column.ColumnName;
                            previewColumn.HeaderText = column.ColumnName;
                            // The description column keeps its full name as its header, and its
                            // style is added after the switch.
                            break ;
                    }

                    //add column style to table style
                    if (previewColumn != null)
                    {
                        tableStyle.GridColumnStyles.Add(previewColumn);
                    }
                }

                // When false, the style is only returned, and the caller must add it to
                // TableStyles for it to take effect.
                if (addToCollection)
                {
                    this.TableStyles.Add(tableStyle);
                }
    
                return tableStyle;
            }
            catch (Exception exc)
            {
                ExceptionHandler.HandleMethodException("Error creating new auto size table style", exc); 
                throw exc; 
            }
        }
	}
}
