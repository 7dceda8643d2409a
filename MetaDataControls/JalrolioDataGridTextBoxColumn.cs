/*
 * Text box column that raises a ColumnEdit event instead of opening an editor, and that triggers
 * the drawing of a preview column's text under each row. While painting a cell, it checks whether
 * its right-hand neighbour lies outside the grid's display rectangle or whether it is the
 * second-to-last column. In either case it paints itself and then has the
 * JalrolioDataGridPreviewColumn in the last position draw that row's preview. Rows listed in a
 * JalrolioSearchResultDataGrid's selectedRows are painted in the grid's selection colours.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Win32Library;


namespace MetaDataControls
{
	public class JalrolioDataGridTextBoxColumn : DataGridTextBoxColumn
	{
		private bool overrideAutoWidth=false;

		/// <summary>
		/// Position of this column in the table style, found on the first Paint. It stays -1 until
		/// then, or if the lookup fails.
		/// </summary>
		private int ColumnIndex=-1;
		private int SelectedRow=-1;

		public JalrolioDataGridTextBoxColumn() : base()
		{
		}
		protected override void Edit(CurrencyManager source
										,int rowNum
										,Rectangle bounds
										,bool readOnly
										,string instantText
										,bool cellIsVisible)
		{
			// Moves the grid's current cell to column 0 of the row and does not call base Edit, so
			// no text box editor opens; ColumnEdit handlers receive the edit arguments instead.
			base.DataGridTableStyle.DataGrid.CurrentCell=new DataGridCell(rowNum,0);
			
			if (ColumnEdit != null)
			{
				ColumnEditEventArgs e=new ColumnEditEventArgs(source,rowNum,bounds,readOnly,instantText,cellIsVisible);
				ColumnEdit(this, e);
			}

		}


		public delegate void ColumnEditEventHandler(object sender, ColumnEditEventArgs e);

		public event ColumnEditEventHandler ColumnEdit;


		/// <summary>
		/// Carries Edit's arguments unchanged to ColumnEdit handlers through read-only properties.
		/// </summary>
		public class ColumnEditEventArgs 
		{

			public ColumnEditEventArgs(CurrencyManager source
										,int rowNum
										,Rectangle bounds
										,bool readOnly
										,string instantText
										,bool cellIsVisible)
			{
				cur=source;
				row=rowNum;
				bnds=bounds;
				rdOnly=readOnly;
				iText=instantText;
				visible=cellIsVisible;
			}

			// Readonly properties  
			public CurrencyManager Source
			{
				get
				{ 
					return cur; 
				}
			}
			public int RowNum
			{
				get
				{ 
					return row; 
				}
			}
			public Rectangle Bounds
			{
				get
				{ 
					return bnds; 
				}
			}
			public bool ReadOnly 
			{
				get
				{ 
					return rdOnly; 
				}
			}
			public string InstantText 
			{
				get
				{ 
					return iText; 
				}
			}
			public bool CellIsVisible 
			{
				get
				{ 
					return visible; 
				}
			}

			private CurrencyManager cur;
			private int row;
			private Rectangle bnds;
			private bool rdOnly=false;
			private string iText=null;
			private bool visible=false;
		}

		public bool OverrideAutoWidth
		{
			get
			{
				return overrideAutoWidth;
			}
			set
			{
				overrideAutoWidth=value;
			}
		}


		protected override void Paint(System.Drawing.Graphics g
			,System.Drawing.Rectangle bounds
			,CurrencyManager source
			,int rowNum
			,Brush backBrush
			,Brush foreBrush
			,bool alignToRight)
		{
			if(ColumnIndex < 0)
			{
				try
				{
					ColumnIndex=this.DataGridTableStyle.GridColumnStyles.IndexOf(this);
				}
				catch{}
			}
			// Selected rows on a JalrolioSearchResultDataGrid are looked up in its selectedRows
			// collection and get the grid's selection colours. Other grids use the brushes passed
			// in.
			JalrolioSearchResultDataGrid vDataGrid=base.DataGridTableStyle.DataGrid as JalrolioSearchResultDataGrid;
			if(vDataGrid!=null)
			{
				if(vDataGrid.selectedRows.Contains(rowNum))
				{
					backBrush=new SolidBrush(base.DataGridTableStyle.DataGrid.SelectionBackColor);
					foreBrush=new SolidBrush(base.DataGridTableStyle.DataGrid.SelectionForeColor);
				}
			}
			if( ColumnIndex >= 0
				&& (ColumnIndex+1 < base.DataGridTableStyle.GridColumnStyles.Count))
			{
				Rectangle recPreviewColumn=base.DataGridTableStyle.DataGrid.GetCellBounds(new DataGridCell(rowNum,ColumnIndex+1));
				// Triggers the preview when the next cell is outside the display rectangle or only
				// the preview column follows; with five columns, for example, column 3 always
				// triggers it.
				if(!base.DataGridTableStyle.DataGrid.DisplayRectangle.IntersectsWith(recPreviewColumn) || (ColumnIndex == base.DataGridTableStyle.GridColumnStyles.Count - 2))
				{
					base.Paint(g,bounds,source,rowNum,backBrush,foreBrush,alignToRight);
					DataGridColumnStyle columnStyle=base.DataGridTableStyle.GridColumnStyles[base.DataGridTableStyle.GridColumnStyles.Count-1];
					// The preview is drawn only when the last column style's type is exactly
					// JalrolioDataGridPreviewColumn, not a subclass. It receives the last column's
					// cell bounds, which set the preview's right edge.
					if(columnStyle.GetType().Equals(typeof(JalrolioDataGridPreviewColumn)))
					{
						JalrolioDataGridPreviewColumn col=(JalrolioDataGridPreviewColumn)columnStyle;
						Rectangle bnds=base.DataGridTableStyle.DataGrid.GetCellBounds(new DataGridCell(rowNum,base.DataGridTableStyle.GridColumnStyles.Count-1));
						col.PaintColumn(g,bnds,source,rowNum,backBrush,foreBrush,alignToRight,SelectedRow);
					}
					return;
				}
			}
			base.Paint(g,bounds,source,rowNum,backBrush,foreBrush,alignToRight);
		}

		/// <summary>
		/// Handles markers as the preview column does: runs after &lt;b&gt; are drawn bold, in dark
		/// blue if the brush is blue, and a tail without markers is drawn in the regular font.
		/// Errors are rethrown without logging.
		/// </summary>
		private void DrawTextWithBoldFlags(Graphics g
			,string stringValue
			,Font stringFont
			,SolidBrush defaultBrush
			,int xCoord
			,int yCoord)
		{
			try
			{
				int startFlagIndex=stringValue.IndexOf("<b>");
				int endFlagIndex=stringValue.IndexOf("</b>");
				int xPos=xCoord;
				while(startFlagIndex>=0 || endFlagIndex>=0)
				{
					if(endFlagIndex<0 || (startFlagIndex>=0 && startFlagIndex<endFlagIndex))
					{
						string firstStringPart=stringValue.Substring(0,startFlagIndex);
						if(firstStringPart.Length>0)
						{
							int displayStringWidth=Win32Functions.MeasureDisplayStringWidth(g,firstStringPart,stringFont);
							g.DrawString(firstStringPart,stringFont,defaultBrush,xPos,yCoord);
							xPos+=displayStringWidth;
						}
						if(stringValue.Length>startFlagIndex+3)
						{
							stringValue=stringValue.Substring(startFlagIndex+3);
						}
						else
						{
							stringValue="";
						}
					}
					else 
					{
						string secondStringPart=stringValue.Substring(0,endFlagIndex);
						if(secondStringPart.Length>0)
						{
							Font boldFont=new Font(stringFont.FontFamily,stringFont.Size,FontStyle.Bold);
							SolidBrush brush=null;
							if(defaultBrush.Color==Color.Blue)
							{
								brush=new SolidBrush(Color.DarkBlue);
							}
							else
							{
								brush=defaultBrush;
							}

							int displayStringWidth=Win32Functions.MeasureDisplayStringWidth(g,secondStringPart,stringFont);
							g.DrawString(secondStringPart,boldFont,brush,xPos,yCoord);
							xPos+=displayStringWidth;
						}
						if(stringValue.Length>endFlagIndex+4)
						{
							stringValue=stringValue.Substring(endFlagIndex+4);
						}
						else
						{
							stringValue="";
						}
					}
					startFlagIndex=stringValue.IndexOf("<b>");
					endFlagIndex=stringValue.IndexOf("</b>");
				}
				if(stringValue.Trim().Length>0)
					g.DrawString(stringValue,stringFont,defaultBrush,xPos,yCoord);
			}
			catch(Exception ex)
			{

				throw ex;
			}
		}

		private string GetText(CurrencyManager source, int rowNum)
		{
			try
			{
				// DBNull becomes an empty string and any other value gives its ToString text;
				// errors are rethrown.
				object obj=GetColumnValueAtRow(source, rowNum);
				if(obj==System.DBNull.Value)
				{
					return "";
				}
				else
				{
					return obj.ToString();
				}
			}
			catch(Exception ex)
			{

				throw ex;
			}
		}
	}
}
