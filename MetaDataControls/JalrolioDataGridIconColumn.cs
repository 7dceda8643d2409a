using System;
using System.Drawing;
using System.Windows.Forms;

namespace MetaDataControls
{
	/// <summary>
	/// Summary description for JalrolioDataGridIconColumn.
	/// </summary>
	public class JalrolioDataGridIconColumn : System.Windows.Forms.DataGridTextBoxColumn
	{
		#region Fields
		public delegate void ColumnEditEventHandler(object sender, ColumnEditEventArgs e);
		public event ColumnEditEventHandler ColumnEdit;

		private ImageList imageList = null;
		private int SelectedRow = -1;
		#endregion Fields
		#region Properties
		/// <summary>
		/// Gets or sets image associated with the column.
		/// </summary>
		/// <returns>
		/// Payload returned from the called member.
		/// </returns>
		public System.Windows.Forms.ImageList ColumnImageList
		{
			set
			{
				imageList = value;
			}
			get
			{
				return imageList;
			}
		}
		#endregion Properties
		/// <summary>
		/// Initializes a new instance of the DataGridIconColumn class.
		/// </summary>
		/// <returns>
		/// A JalrolioDataGridIconColumn initialized with default values.
		/// </returns>
		public JalrolioDataGridIconColumn()
		{
		}
		#region Events
		/// <summary>
		/// Paints the specified bounds
		/// </summary>
		/// <param name="g">g</param>
		/// <param name="bounds">bounds</param>
		/// <param name="source">source</param>
		/// <param name="rowNum">rowNum</param>
		/// <param name="backBrush">backBrush</param>
		/// <param name="foreBrush">foreBrush</param>
		/// <param name="alignToRight">alignToRight</param>
		protected override void Paint(Graphics g, Rectangle bounds, CurrencyManager source,int rowNum, Brush backBrush, Brush foreBrush,bool alignToRight)
		{
			try
			{
				JalrolioSearchResultDataGrid grid = this.DataGridTableStyle.DataGrid as JalrolioSearchResultDataGrid;
				if (grid != null)
				{
					// Rows listed in the grid's own selectedRows set are painted with the grid's
					// selection colours, regardless of the current row passed in.
					if (grid.selectedRows.Contains(rowNum))
					{
						backBrush = new SolidBrush(this.DataGridTableStyle.DataGrid.SelectionBackColor);
						foreBrush = new SolidBrush(this.DataGridTableStyle.DataGrid.SelectionForeColor);
					}
				}

				if (imageList != null)
				{
					try
					{
						g.FillRectangle(backBrush, bounds);
						// The cell value is taken as an image index. A value that is not an int,
						// or an index outside the list, throws and falls back to the base text
						// paint below.
						int newImageIndex = (int)GetColumnValueAtRow(source, rowNum);
						Image img = imageList.Images[newImageIndex];
						// Icons are drawn at 16x16, offset 2 pixels from the cell's left edge.
						// Taller cells keep the background already filled above.
						bounds = new Rectangle(bounds.X+2,bounds.Y,16,16);
						g.DrawImage(img, bounds);

					}
					catch
					{
						// The fallback paints with bounds already narrowed to the icon rectangle
						// if the failure came after the line above.
						base.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight);
					}
				}
				else
				{
					base.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight);
				}
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error draying data grid icon column", e);
				throw e;
			}
		}
		/// <summary>
		/// Edits the specified source.
		/// </summary>
		/// <param name="source">source</param>
		/// <param name="rowNum">rowNum</param>
		/// <param name="bounds">bounds</param>
		/// <param name="readOnly">readOnly</param>
		/// <param name="instantText">instantText</param>
		/// <param name="cellIsVisible">cellIsVisible</param>
		protected override void Edit(CurrencyManager source, int rowNum, Rectangle bounds,bool readOnly, string instantText, bool cellIsVisible)
		{
			// Editing never opens the text box. It only raises ColumnEdit, so nothing happens when
			// no handler is attached.
			if(ColumnEdit != null)
			{
				ColumnEditEventArgs e = new ColumnEditEventArgs(source, rowNum, bounds, readOnly, instantText, cellIsVisible);
				ColumnEdit(this, e);
			}
		}
		
		/// <summary>
		/// ColumnEditEventArgs
		/// </summary>
		public class ColumnEditEventArgs
		{
			#region Fields
			private bool rdOnly = false;
			private string iText = null;
			private bool visible = false;
			private CurrencyManager cur;
			private int row;
			private Rectangle bnds;
			#endregion Fields
			#region Properties
			public CurrencyManager Source
			{
				get{ return cur; }
			}
			public int RowNum
			{
				get{ return row; }
			}
			public Rectangle Bounds
			{
				get{ return bnds; }
			}
			public bool ReadOnly
			{
				get{ return rdOnly; }
			}
			public string InstantText
			{
				get{ return iText; }
			}
			public bool CellIsVisible
			{
				get{ return visible; }
			}
			#endregion Properties
			public ColumnEditEventArgs(CurrencyManager source, int rowNum, Rectangle bounds, bool readOnly, string instantText, bool cellIsVisible)
			{
				cur = source;
				row = rowNum;
				bnds = bounds;
				rdOnly = readOnly;
				iText = instantText;
				visible = cellIsVisible;
			}
		}
		#endregion
	}
}
