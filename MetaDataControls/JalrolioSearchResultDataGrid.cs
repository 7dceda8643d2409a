using System;
using System.Data;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Reflection;
using System.Security.Cryptography;
using MetaDataExceptionManagement;
using Win32Library;

namespace MetaDataControls
{
    /// <summary>
    /// Overrode ReadOnly to allow column sorting
    /// </summary>
    [ToolboxItemFilter("System.Windows.Forms"), ToolboxItem(true)]
    public class JalrolioSearchResultDataGrid : System.Windows.Forms.DataGrid
    {
        #region Private Vars

        /// <summary>
        /// Right-click menu for column show/hide and the reset actions; its items are built in
        /// InitializeComponent.
        /// </summary>
        private ContextMenu columnSelectMenu = null;
        private MenuItem showHideItem = null;
        private MenuItem resetItem = null;
        private MenuItem resetAutoSizeItem = null;
        private MenuItem resetWidthItem = null;

        /// <summary>
        /// Set to true for the duration of ResizeGrid and cleared at its end. Because ResizeGrid
        /// returns early when GetGridWidth gives -1, the flag can remain true afterwards.
        /// </summary>
        private bool inAutoSizing = false;
        private bool doAutoSizing = true;

        /// <summary>
        /// Positions of the items within their own menu. The top-level menu holds show/hide at 0
        /// and reset at 1, and the reset submenu holds auto width at 0 and column widths at 1, so
        /// indexes are reused between the two levels.
        /// </summary>
        private int IDX_SHOWHIDE = 0;
        private int IDX_RESET = 1;
        private int IDX_RESET_AUTOSIZE = 0;
        private int IDX_RESET_WIDTH = 1;

        /// <summary>
        /// Starts at -1. Nothing in this class assigns it.
        /// </summary>
        private int minimumGridSize = -1;
        /// <summary>
        /// Key is the grid row index and value is the DataRow that was captured when that row was
        /// selected. The constructor creates it, so it is only null if a subclass clears it.
        /// </summary>
        protected internal Hashtable selectedRows = null;
        /// <summary>
        /// Anchor row for a Shift range. It is -1 when Shift is not held and is set on the first
        /// ShiftKey down only, so key repeat does not move the anchor.
        /// </summary>
        private int firstShiftRow = -1;

        /// <summary>
        /// Mouse-down position used to detect a drag. OnMouseUp sets it to (-1,-1) so that a move
        /// with no button press after it cannot start a drag.
        /// </summary>
        private Point mDown;
        private bool itemDragging = false;
        public event ItemDragEventHandler ItemDrag;
        #endregion

        #region Public Properties

        /// <summary>
        /// Determines if autosizing should ever occur on this control.
        /// Solely dependent on host control. (Generally is always true. If false, scrollbars will be default.)
        /// </summary>
        public bool DoAutoSizing
        {
            // This is only read by ResizeGrid. Changing it does not resize the grid immediately.
            get{ return this.doAutoSizing; }
            set{ this.doAutoSizing = value; }
        }

        /// <summary>
        /// Always read-only; setting this has no effect.
        /// </summary>
        public bool ReadOnly
        {
            // This hides DataGrid.ReadOnly rather than overriding it, so code holding a base
            // DataGrid reference still reads the base value. InitializeComponent sets
            // base.ReadOnly to true.
            get 
            { 
                return true; 
            }
            set
            {
                // Do nothing
            }
        }

        public int SelectedRowCount
        {
            get
            {
                // Returns 0 instead of throwing when no table exists.
                if(this.selectedRows == null)
                {
                    return 0;
                }
                else
                {
                    return this.selectedRows.Count;
                }
            }
        }
        #endregion

        public JalrolioSearchResultDataGrid()
        {
            InitializeComponent();

            // The table is created after InitializeComponent, so the setup code must not touch
            // selectedRows.
            this.selectedRows = new Hashtable();
        }

        #region UI Event Overrides
        protected override void OnMouseMove(MouseEventArgs e)
        {

            // A drag starts once the Manhattan distance from the mouse-down point reaches 4
            // pixels, for example a move of (2,2). Each further move above that threshold raises
            // ItemDrag again, because nothing resets mDown here.
            if (e.Button == MouseButtons.Left && mDown.X > -1 && mDown.Y > -1 && Math.Abs(e.X - mDown.X) + Math.Abs(e.Y - mDown.Y) >= 4)
            {
                
                System.Windows.Forms.DataGrid.HitTestInfo hit = this.HitTest(new Point(e.X, e.Y));
                if (hit.Type == System.Windows.Forms.DataGrid.HitTestType.Cell)
                {
                    // Control.MouseButtons gives the buttons held at this moment, not the button
                    // carried in e.
                    ItemDragEventArgs arg = new ItemDragEventArgs(Control.MouseButtons);
                    if (ItemDrag != null)
                    {
                        ItemDrag(this, arg);
                    }
                }
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            mDown = new Point(e.X, e.Y);
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            System.Windows.Forms.DataGrid.HitTestInfo hit = this.HitTest(new Point(e.X, e.Y));
            if (hit.Type == System.Windows.Forms.DataGrid.HitTestType.Cell)
            {
                // Selection bookkeeping runs only on a cell hit. Clicks on headers or empty space
                // leave selectedRows as it is.
                CheckRowOnMouseUp(hit.Row);
            }
            // The reset happens after the hit test and before base handling, so every mouse-up
            // ends drag detection whatever was clicked.
            mDown.X = -1;
            mDown.Y = -1;
            base.OnMouseUp (e);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if(e.KeyCode == Keys.ShiftKey && this.firstShiftRow < 0)
            {
                // This throws if CurrentCell is read while there is no data.
                this.firstShiftRow = this.CurrentCell.RowNumber;
            }

            base.OnKeyDown (e);
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            if(e.KeyCode == Keys.ShiftKey)
            {
                // Releasing Shift ends the range, and the next Shift press takes a new anchor.
                this.firstShiftRow = -1;
            }

            base.OnKeyUp (e);
        }

        /// <summary>
        /// Autoresizes on DataSourceChange
        /// </summary>
        /// <param name="e"></param>
        protected override void OnDataSourceChanged(EventArgs e)
        {
            // Columns are resized before base handling so that the new table style's widths fit
            // the client width.
            this.ResizeGrid();
            base.OnDataSourceChanged (e);
        }

        /// <summary>
        /// Autoresizes on Size change
        /// </summary>
        /// <param name="e"></param>
        protected override void OnSizeChanged(EventArgs e)
        {
            this.ResizeGrid();
            base.OnSizeChanged (e);
        }
        #endregion

        #region Layout Methods

        /// <summary>
        /// This method resizes the grid columns to fit the size of the grid. No horizontal scrolling.
        /// </summary>
        public virtual void ResizeGrid()
        {
            // When DoAutoSizing is false, nothing is changed and the default horizontal scrolling
            // applies.
            if(this.DoAutoSizing)
            {
                this.inAutoSizing = true;
                DataGridTableStyle currentStyle = this.GetCurrentTableStyle();

                // dont resize if there are no columns
                if(currentStyle != null && currentStyle.GridColumnStyles.Count > 0)
                {
                    int defWidth;
                    int gridWidth;
                    int remainder;
                    int sectionSize;
                    int visibleColumns;
                
                    //Get the width of the grid
                    defWidth = GetGridWidth();
                    // A value of -1 means there is no current table style. The method returns
                    // before inAutoSizing is cleared.
                    if(defWidth == -1)
                    {
                        return;
                    }

                    //Retreive the clientsize of the grid
                    gridWidth = (this.ClientSize).Width; 

                    //Determine the remainder of the extra space of the grid
                    remainder = gridWidth - defWidth;

                    //Get the number of visible columns
                    visibleColumns = 0;

                    // Only JalrolioDataGridTextBoxColumn instances without OverrideAutoWidth count
                    // as sharing the slack. Hidden columns (width 0) are counted here too.
                    foreach(DataGridColumnStyle dc in currentStyle.GridColumnStyles)
                    {
                        if( (dc is JalrolioDataGridTextBoxColumn) && ! ((JalrolioDataGridTextBoxColumn) dc).OverrideAutoWidth)
                        {
                            visibleColumns++;
                        }
                    }

                    // dont resize if there are no visible columns
                    if(visibleColumns > 0)
                    {
                        //Determine the size of each additional piece if you split the remainder into sections
                        sectionSize =  remainder / visibleColumns;

                        //Run through columns and add a proportionate amount
                        foreach(DataGridColumnStyle dc in currentStyle.GridColumnStyles)
                        {
                            //Skip the ignored columns
                            if( !(dc is JalrolioDataGridTextBoxColumn) || ! ((JalrolioDataGridTextBoxColumn) dc).OverrideAutoWidth)
                            {
                                //Skip invisible columns
                                if(dc.Width != 0 && !(dc is JalrolioDataGridIconColumn))
                                {
                                    // Hidden columns (width 0) and icon columns keep their width.
                                    dc.Width += sectionSize;

                                    //While we're here, make sure all the columns fit the minimum preferred width
                                    if(dc.Width < this.PreferredColumnWidth)
                                    {
                                        // Raising a column to the minimum does not reduce
                                        // remainder, so the total can end up wider than the client
                                        // area.
                                        dc.Width = this.PreferredColumnWidth;
                                    }

                                    remainder -= sectionSize;
                                }
                            }
                        }

                        //Now all the columns have been resized, but there may be some remainder left over
                        //due to rounding.
                        //Find the last visible column and add whatever is left.
                        for(int i = visibleColumns -1; i >= 0; i--)
                        {
                            if(currentStyle.GridColumnStyles[i].Width > 0)
                            {
                                currentStyle.GridColumnStyles[i].Width += remainder;
                                break;
                            }
                        }
                    }
                }

                this.inAutoSizing = false;
            }
        }

        /// <summary>
        /// Creates a DataGridTableStyle for the given table, with a preview column as the last column.
        /// </summary>
        /// <param name="table"></param>
        /// <param name="addToCollection"></param>
        public virtual DataGridTableStyle CreateAutoSizeTableStyle(DataTable table, bool addToCollection)
        {
            // A null table gives null and makes no change to the grid.
            if(table == null)
            {
                return null;
            }

            // Caption and row headers are turned off on the grid itself, as a side effect of
            // building the style.
            this.CaptionVisible = false;
            this.RowHeadersVisible = false;
            
            DataGridTableStyle tStyle = new DataGridTableStyle();

            tStyle.MappingName = table.TableName;
            tStyle.BackColor = System.Drawing.SystemColors.Window; 
            tStyle.GridLineStyle = DataGridLineStyle.None;
            tStyle.RowHeadersVisible = false;

            //COLUMN VISIBILITY RULES:
            //1 - Preview Column cannot be the only visible column. This causes a runtime exception.
            //    Sort and Filter columns can appear by themselves due to ability to move them.
            for(int i = 0; i < table.Columns.Count; i++)
            {
                DataColumn column = table.Columns[i];
                // Every column except the last becomes a text column at the preferred width. The
                // last one is always the preview column. A table with a single column therefore
                // gets only the preview column.
                if(i < table.Columns.Count - 1)
                {
                    JalrolioDataGridTextBoxColumn colAssy = new JalrolioDataGridTextBoxColumn();

                    colAssy.MappingName = column.ColumnName;
                    colAssy.HeaderText = column.ColumnName;
                    colAssy.Width = this.PreferredColumnWidth;

                    tStyle.GridColumnStyles.Add(colAssy);
                }
                else
                {
                    JalrolioDataGridPreviewColumn prvColumn = new JalrolioDataGridPreviewColumn();

                    prvColumn.MappingName = column.ColumnName;
                    prvColumn.HeaderText = column.ColumnName;

                    tStyle.GridColumnStyles.Add(prvColumn);
                }
            }

            // dont always add to the collection (this is sometimes reflected later)
            if(addToCollection)
            {
                // When this is false, the caller must add the style itself before
                // GetCurrentTableStyle can find it.
                this.TableStyles.Add(tStyle);
            }
            return tStyle;
        }

        /// <summary>
        /// Sets the rowHeight of a grid without having to create the table style.
        /// </summary>
        /// <param name="row"></param>
        /// <param name="height"></param>
        public virtual void SetRowHeight(int row, int height)
        {
            try
            {
                // grab the object typeof DataGrid and get the private member DataGridRows
                DataGrid dg = new DataGrid();
                // The private DataGridRows property is looked up by reflection through a throwaway
                // DataGrid, only to obtain its PropertyInfo. It is then read on this instance.
                PropertyInfo pi = dg.GetType().GetProperty("DataGridRows", BindingFlags.IgnoreCase | BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.FlattenHierarchy);

                //Note: this must be cast to an object[] or a DataGridRow.
                // get the object
                object[] o = (object[])pi.GetValue(this, BindingFlags.SuppressChangeType | BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Static | BindingFlags.Instance, null, null, null);

                // if the row is in the list
                if (row < o.GetLength(0))
                {
                    // get rowheight of the datagridrow[]
                    object dataGridRow = o[row];
                    PropertyInfo rowHeight = dataGridRow.GetType().GetProperty("Height");

                    //Get and invoke the set method
                    MethodInfo pMethInfo = rowHeight.GetSetMethod();
                    pMethInfo.Invoke(dataGridRow, new object[] { height});
                }
            }
            catch (Exception e)
            {
                //this shouldnt happen unless the framework changes the internal structure of DataGridRows
                throw new Exception("Error while reflecting. Framework version might be wrong.");
            }

        }

        #endregion

        #region UI Handlers
        private void InitializeComponent()
        {
            this.columnSelectMenu = new System.Windows.Forms.ContextMenu();
            this.showHideItem = new System.Windows.Forms.MenuItem();
            this.resetItem = new System.Windows.Forms.MenuItem();
            this.resetAutoSizeItem = new System.Windows.Forms.MenuItem();
            this.resetWidthItem = new System.Windows.Forms.MenuItem();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            // 
            // showHideItem
            // 
            this.showHideItem.Text = "Show / Hide";
            this.showHideItem.Index = this.IDX_SHOWHIDE;
            this.columnSelectMenu.MenuItems.Add(this.showHideItem);
            // 
            // resetItem
            // 
            this.resetItem.Text = "Reset";
            this.resetItem.Index = this.IDX_RESET;
            this.columnSelectMenu.MenuItems.Add(this.resetItem);

            // resetAutoSizeItem
            this.resetAutoSizeItem.Text = "Auto Width Columns";
            this.resetAutoSizeItem.Index = this.IDX_RESET_AUTOSIZE;
            this.resetItem.MenuItems.Add(this.resetAutoSizeItem);

            // resetwidthitem
            this.resetWidthItem.Text = "Column Widths";
            this.resetWidthItem.Index = this.IDX_RESET_WIDTH ;
            this.resetItem.MenuItems.Add(this.resetWidthItem);

            base.ReadOnly = true;

            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
        }

        private DataGridTableStyle GetCurrentTableStyle()
        {

            // Resolution order is DataTable name, then a DataView's table name, then DataMember.
            // Returns null if there is no source or no style is registered under that name.
            if (this.DataSource == null)
            {
                return null;
            }
            
            if(this.DataSource is DataTable)
            {
                return this.TableStyles[((DataTable)this.DataSource).TableName];
            }
            else if(this.DataSource is DataView && ((DataView)this.DataSource).Table != null)
            {
                return this.TableStyles[((DataView)this.DataSource).Table.TableName];
            }
            else
            {
                return this.TableStyles[this.DataMember];
            }
        }

        /// <summary>
        /// Toggles visibility on a column and adjusts the grid columns to the window.
        /// </summary>
        /// <param name="currentStyle"></param>
        /// <param name="menuItem"></param>
        private void ShowHideColumn(DataGridTableStyle currentStyle, MenuItem menuItem)
        {
            // The column is looked up by the menu item's text, so the menu text must match a
            // column MappingName.
            DataGridColumnStyle currentColumn = currentStyle.GridColumnStyles[menuItem.Text];
            if (!menuItem.Checked)
            {
                // Showing a column restores it to the preferred width. If no visible column
                // follows it, the nearest visible column before it is also reset.
                currentColumn.Width = this.PreferredColumnWidth;
                int curIdx = currentStyle.GridColumnStyles.IndexOf(currentColumn);

                //Add this column's width to the heighest measurable index
                bool finalIndex = true;
                if(curIdx < currentStyle.GridColumnStyles.Count - 1)
                {
                    for (int i = curIdx + 1; i < currentStyle.GridColumnStyles.Count; i++)
                    {
                        if (currentStyle.GridColumnStyles[i].Width > 0)
                        {   
                            finalIndex = false;
                        }
                    }
                }
                if (finalIndex == true)
                {
                    for (int i = curIdx - 1; i >= 0; i--)
                    {
                        if (currentStyle.GridColumnStyles[i].Width > 0)
                        {   
                            currentStyle.GridColumnStyles[i].Width = this.PreferredColumnWidth;
                            break;
                        }
                    }
                }
            }
            else
            {
                // Hiding a column means setting its width to 0. ResizeGrid then skips it.
                currentColumn.Width = 0;
            }

            // The check mark is flipped after the width change, so Checked means the column is now
            // visible.
            menuItem.Checked = !menuItem.Checked;
            this.ResizeGrid();
            this.Invalidate();
        }

        /// <summary>
        /// Resets the rules for autosizing the grid
        /// </summary>
        /// <param name="currentStyle"></param>
        private void ResetAutoSizeOverride(DataGridTableStyle currentStyle)
        {
            if (currentStyle != null)
            {
                // The loop variable is typed as DataGridTextBoxColumn. A column style that is not
                // a text column throws InvalidCastException during the loop.
                foreach (DataGridTextBoxColumn currentColumn in currentStyle.GridColumnStyles)
                {
                    if (currentColumn is JalrolioDataGridTextBoxColumn)
                    {
                        JalrolioDataGridTextBoxColumn newColumn = (JalrolioDataGridTextBoxColumn)currentColumn;
                        newColumn.OverrideAutoWidth = false;
                    }
                }
            }
        }

        /// <summary>
        /// Resets the column widths to their default (width computed per column)
        /// </summary>
        /// <param name="currentStyle"></param>
        private void ResetWidth(DataGridTableStyle currentStyle)
        {
            if (currentStyle != null)
            {
                foreach (DataGridTextBoxColumn currentColumn in currentStyle.GridColumnStyles)
                {
                    if (currentColumn is JalrolioDataGridTextBoxColumn)
                    {
                        JalrolioDataGridTextBoxColumn newColumn = (JalrolioDataGridTextBoxColumn)currentColumn;
                        newColumn.Width = this.PreferredColumnWidth;
                    }
                }
            }
            // Widths are reset to the preferred value first and then spread to fill the grid
            // again.
            ResizeGrid();
        }

        #endregion

        #region Rendering Methods

        /// <summary>
        /// This method goes through all of the columnstyles, adds their width.
        /// Then it determines the width of the vertical scrollbar IF it is visible.
        /// </summary>
        /// <returns></returns>
        private int GetGridWidth()
        {
            DataGridTableStyle currentStyle = GetCurrentTableStyle();

            if(currentStyle != null)
            {
                int width = 0;

                // Hidden columns contribute 0, so only shown widths are added up.
                foreach(DataGridColumnStyle col in currentStyle.GridColumnStyles)
                {
                    width += col.Width;;
                }

                // add the border size 
                try
                {
                    // The X of the first cell gives the left border offset. GetCellBounds throws
                    // when there are no rows, and then a fixed 4 px is used.
                    Rectangle rect = this.GetCellBounds(0, 0);
                    width += rect.X + 2;
                }
                catch
                {
                    width += 4;
                }

                // add the scrollbar width, if visible
                if( this.VertScrollBar.Visible)
                {
                    width += this.VertScrollBar.Width;
                }
                return width;
            }
            else
            {
                return -1;
            }
        }
        #endregion

        #region Array Passthrough Methods

        // All indexing operations go off the DataTables so the DataGrid's
        // index doesn't matter.  The Hashtable Key is the user index, and the value
        // is a reference to the DataRow which will not change no matter how
        // the DataGrid is sorted.
        public void CheckRowOnMouseUp(int row)
        {
            try
            {
                // bManager.Current is the position of the current row, and its Row is what gets
                // stored. This assumes the clicked row has already become current in the base
                // grid.
                CurrencyManager bManager = (CurrencyManager)this.BindingContext[this.DataSource, this.DataMember];
                
                // just in case for some reason the index is out of bound
                if (row > ((DataRowView)bManager.Current).DataView.Count || row < 0)
                {
                    return;
                }

                // if the control key is selected, just add to what is already there
                if (Control.ModifierKeys == Keys.Control)
                {
                    // if already selected, deselect it
                    if (selectedRows.Contains(row))
                    {
                        // Ctrl-click toggles the row. The key is the view index, so sorting the
                        // view afterwards does not update the keys.
                        this.selectedRows.Remove(row);
                        this.UnSelect(row);
                    }
                    else
                    {
                        selectedRows.Add(row, ((DataRowView)bManager.Current).Row);
                        this.Select(row);
                    }
                }

                // if we are in shift mode, we are doing a register shortcut select, dont touch it
                else if (Control.ModifierKeys == Keys.Shift)
                {
                    
                }

                // otherwise, if there is more than one selected, they are overriding
                // the selection. deselect the rest
                else if (selectedRows.Contains(row) && selectedRows.Count > 1)
                {
                    // UnSelect is called while enumerating and the table is not changed until
                    // Clear has run, which keeps the enumerator valid.
                    foreach (int oldRow in selectedRows.Keys)
                    {
                        // dont deselect ourselves
                        if (oldRow != row)
                        {
                            this.UnSelect(oldRow);
                        }
                    }

                    // remove all but the new row. just add the new row
                    this.selectedRows.Clear();
                    selectedRows.Add(row, ((DataRowView)bManager.Current).Row);
                }
            }
            catch (Exception e)
            {
                ExceptionHandler.HandleMethodException("Error checking row on mouse up", e);
                // Using throw e resets the stack trace, after the handler has logged the
                // exception.
                throw e;
            }
        }

        /// <summary>
        /// added so i dont have to change genealogy
        /// </summary>
        /// <param name="row"></param>
        public void SelectRow(int row)
        {
            CurrencyManager bManager = (CurrencyManager)this.BindingContext[this.DataSource, this.DataMember];
            this.SelectRow(bManager, row);
        }

        /// <summary>
        /// For some reason, windows.forms.datagrid highlights the 2nd row down from asked.
        /// suspect it is a bug in the framework, but simple fix:
        /// for some reason it doesnt highlight when started at -1.
        /// </summary>
        /// <param name="row"></param>
        public void SelectRow(CurrencyManager source, int row)
        {
            try
            {
                // DataSource may be a DataTable or a DataView. A DataView source is resolved to
                // its underlying table.
                DataTable table = this.DataSource is DataView ? ((DataView)this.DataSource).Table : (DataTable)this.DataSource;

                //check to see if row is out of bounds
                if (row > table.DefaultView.Count)
                {
                    return;
                }

                // clear selections if we are unselecting everything
                if (row < 0 || Control.ModifierKeys != Keys.Control)
                {
                    if (!selectedRows.Contains(row))
                    {
                        foreach (int oldRow in selectedRows.Keys)
                        {
                            try
                            {
                                if(oldRow >= 0 && oldRow < table.DefaultView.Count)
                                {
                                    this.UnSelect(oldRow);
                                }
                            }
                            catch
                            {
                                //dont worry about attempts to unselect when necessary (occurs in some cases)
                            }
                        }

                        // dump it all if not found
                        this.selectedRows.Clear();
                        if (row < 0)
                        {
                            return;
                        }
                    }
                }

                //if we are using shift, select everything between here and then
                if (Control.ModifierKeys == Keys.Shift && this.firstShiftRow >= 0)
                {
                    // A Shift range replaces the selection with every row between the anchor and
                    // row, inclusive, in either direction. For example, anchor 5 and click 2 gives
                    // rows 2, 3, 4 and 5.
                    this.selectedRows.Clear();
                    if (row < this.firstShiftRow)
                    {
                        for (int i = row; i <= this.firstShiftRow; i++)
                        {
                            selectedRows.Add(i, ((DataRowView)source.Current).DataView[i].Row);
                            this.Select(i);
                        }
                    }
                    else if (row > this.firstShiftRow)
                    {
                        for (int i = this.firstShiftRow; i <= row; i++)
                        {
                            selectedRows.Add(i, ((DataRowView)source.Current).DataView[i].Row);
                            this.Select(i);
                        }
                    }
                    else
                    {
                        selectedRows.Add(row, ((DataRowView)source.Current).Row);
                        this.Select(row);
                    }
                }
                else
                {
                    // this may be for the case where other code calls the first time, or to select on a select change
                    if (!selectedRows.Contains(row) && Control.ModifierKeys != Keys.Control)
                    {
                        // Without Ctrl the row is added if it is missing. Every stored row is then
                        // highlighted again.
                        selectedRows.Add(row, ((DataRowView)source.Current).Row);
                    }

                    // now we are guaranteed to have atleast 1 row. select it and anything that may be there
                    foreach (int key in selectedRows.Keys)
                    {
                        this.Select(key);
                    }
                }
            }
            catch (Exception e)
            {
                ExceptionHandler.HandleMethodException("Error selecting row in datagrid", e);
                throw e;
            }
        }

        /// <summary>
        /// returns an array of datarows to add/delete
        /// </summary>
        /// <returns></returns>
        public DataRow[] GetSelectedRows()
        {
            try
            {
                // An empty selection gives null rather than an empty array, so callers must check
                // for null.
                if (selectedRows == null || selectedRows.Count == 0)
                {
                    return null;
                }
    
                DataTable table = this.DataSource is DataView ? ((DataView)this.DataSource).Table : (DataTable)this.DataSource;

                DataRow[] rows = new DataRow[selectedRows.Count];
                int i = 0;
                foreach (int row in selectedRows.Keys)
                {
                    // The rows come out in Hashtable key order, not grid order.
                    rows[i++] = (DataRow)selectedRows[row];
                }

                return rows;
            }
            catch (Exception e)
            {
                ExceptionHandler.HandleMethodException("Error getting selected rows", e);
                throw e;
            }

        }

        public void UnSelectAllRows()
        {
            try
            {
                // Only the bookkeeping and a repaint happen here. The rows are not unselected
                // through UnSelect. Exceptions are logged and swallowed.
                this.selectedRows.Clear();
                this.Invalidate();
            }
            catch (Exception e)
            {
                ExceptionHandler.HandleMethodException("Error unselecting all rows", e);
            }
        }

        #endregion
    }
}
