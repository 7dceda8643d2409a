/*
 * Draws each row's text as a wrapped preview underneath the row's ordinary cells, and sizes rows
 * so that the preview fits. The column is zero-width, and JalrolioDataGridTextBoxColumn calls
 * PaintColumn with this column's cell bounds. Paint breaks the text into lines with GetArrayList,
 * which measures the text through the Graphics object one character at a time.
 * DrawTextWithBoldFlags then draws each line and turns <b>…</b> markers into bold runs. Row height
 * comes from GetMinimumHeight, which walks the rows through the shared currentRow counter, or from
 * GetColumnMinimumHeight for an explicit row.
 */
using System;
using System.Collections;
using System.Diagnostics;
using System.Drawing;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Win32Library;
using MetaDataExceptionManagement;


namespace MetaDataControls
{
	public class JalrolioDataGridPreviewColumn : DataGridTextBoxColumn
	{
		/// <summary>
		/// Index of the row whose height the next GetMinimumHeight call measures. Each call
		/// advances it, and it returns to 0 after the last row or when the add-new row is measured,
		/// so calls must arrive one per row in row order.
		/// </summary>
		private int currentRow=0;
		private int sRow=0;
		/// <summary>
		/// Width in pixels used for wrapping. -1 means not yet set, in which case GetMinimumHeight
		/// derives it once from the column style widths; each Paint overwrites it from cell bounds.
		/// </summary>
		private int columnWidth=-1;
		/// <summary>
		/// Distance from the left edge of the row's first cell to where preview text starts. The
		/// width calculations use pixelOffset - 16 as the left margin.
		/// </summary>
		private int pixelOffset=40;

		public int PixelOffset
		{
			get
			{
				return pixelOffset;

			}
			set
			{
				pixelOffset=value;
			}
		}
		public JalrolioDataGridPreviewColumn() : base()
		{
			// Zero width keeps the column from taking space among the cells, because its text is
			// painted under the row instead.
			base.Width=0;
		}

		public void ResetCurrentRow()
		{
			currentRow=0;
		}
		protected override int GetMinimumHeight()
		{
			try
			{
				// Looks four frames up the call stack to tell whether the grid is sizing its
				// add-new row. The right depth depends on how the framework calls this override.
				StackFrame frame = new StackFrame(4);
				MethodBase method = frame.GetMethod();
				string callingClass = method.DeclaringType.FullName;

				string newRowName="DataGridAddNewRow";
				// The add-new row has no data item and follows the last data row, so the counter
				// restarts there.
				if(callingClass.EndsWith(newRowName))
				{
					ResetCurrentRow();
					return base.GetMinimumHeight();
				}
				CurrencyManager cur=null;
				// The grid's CurrencyManager for its DataSource and DataMember supplies the row
				// count and the value at currentRow.
				cur=(CurrencyManager)(base.DataGridTableStyle.DataGrid.BindingContext[base.DataGridTableStyle.DataGrid.DataSource,base.DataGridTableStyle.DataGrid.DataMember]);
				if(cur==null || cur.Count==0)
				{
					return base.GetMinimumHeight();
				}
				
				int height=base.GetMinimumHeight();
				string dataString=GetColumnValueAtRow(cur,this.currentRow).ToString();
				
				if(dataString!=null)
				{
					// Computed only on the first call, as the sum of all column style widths minus
					// 54; for example, widths 100, 300 and 0 give 346. Later calls reuse the
					// field, which Paint may have replaced.
					if(columnWidth<0)
					{
						columnWidth=0;
						foreach(DataGridColumnStyle dataColumn in base.DataGridTableStyle.GridColumnStyles)
						{
							columnWidth+=dataColumn.Width;
						}
						columnWidth-=54;
					}
					
					try
					{
						Graphics g=base.TextBox.CreateGraphics();
						string newDataString=GetReformatedString(dataString,g,base.TextBox.Font,columnWidth);
						g.Dispose();

						// The wrapped text has CRLF between its lines, so one MeasureString call
						// covers all of them. CalcStringHeight adds 4 pixels, and 4 more are added
						// here.
						height+=CalcStringHeight(newDataString)+4;


					}
					catch(Exception ex)
					{
						ExceptionHandler.HandleMethodException("Error getting new graphics object",ex);
						return base.GetMinimumHeight();
					}
				}
				// Moves on to the next row for the next call, and back to 0 after the last row so
				// the next layout pass starts at row 0.
				currentRow++;
				if(currentRow==cur.Count)
				{
					ResetCurrentRow();							
				}
				return height;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting minimum height",ex);
				return base.GetMinimumHeight();
			}
		}

		/// <summary>
		/// Returns the measured height of s plus 4 pixels, or the base minimum height if creating
		/// or measuring with the Graphics object fails.
		/// </summary>
		private int CalcStringHeight(string s)
		{
			try
			{
				Graphics g=base.TextBox.CreateGraphics();
				int height=(int)g.MeasureString(s,base.TextBox.Font).Height+4;
				g.Dispose();
				return height;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error calculating string height",ex);
				return base.GetMinimumHeight();
			}
		}
		public int GetColumnMinimumHeight(int row)
		{
			try
			{
				CurrencyManager cur=null;
				try
				{
					cur=(CurrencyManager)(base.DataGridTableStyle.DataGrid.BindingContext[base.DataGridTableStyle.DataGrid.DataSource,base.DataGridTableStyle.DataGrid.DataMember]);
					// Out-of-range rows, and any failure to get the CurrencyManager, fall back to
					// the base minimum height instead of throwing.
					if(row < 0 || row >= cur.Count)
					{
						return base.GetMinimumHeight();
					}
				}
				catch
				{
					return base.GetMinimumHeight();
				}
				
			
				int height=base.DataGridTableStyle.DataGrid.PreferredRowHeight;
				System.Drawing.Rectangle recLeft=base.DataGridTableStyle.DataGrid.GetCellBounds(new DataGridCell(row,0));
				System.Drawing.Rectangle recRight=base.DataGridTableStyle.DataGrid.GetCellBounds(new DataGridCell(row,base.DataGridTableStyle.GridColumnStyles.Count-1));
				// Width runs from pixelOffset-16 right of the first cell to the left edge of the
				// last column. For example, first cell X 0, last X 500 and pixelOffset 40 give 500
				// - 24 = 476.
				int columnWidth=recRight.X-(recLeft.X+(pixelOffset-16)); //Added -16 because of the 16 pixel magnification button

				string dataString=GetColumnValueAtRow(cur,row).ToString();
				if(dataString!=null && dataString.Trim().Length > 0)
				{
					dataString=dataString.Trim();
					try
					{
						Graphics g=base.TextBox.CreateGraphics();
						// A sample of upper and lower case letters and digits gives one line's
						// height in this font, and every wrapped line is counted at that height.
						SizeF size=g.MeasureString("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz1234567890",base.TextBox.Font);
						float stringHeight=size.Height;


						ArrayList list=GetArrayList(g,dataString,base.TextBox.Font,columnWidth);
						g.Dispose();

						// For example, PreferredRowHeight 16 and three wrapped lines at 13 px give
						// 16 + 39 + 4 = 59. Empty or whitespace-only text leaves
						// PreferredRowHeight.
						height+=list.Count*Convert.ToInt32(stringHeight)+4;
					}
					catch(Exception ex)
					{
						ExceptionHandler.HandleMethodException("Error getting new graphics object",ex);
						return base.GetMinimumHeight();
					}


				
				}

				return height;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting minimum column height",ex);
				throw ex;
			}
		}
		public int GetColumnMinimumHeight()
		{
			return base.GetMinimumHeight();
		}
		public void PaintColumn(System.Drawing.Graphics g
					,System.Drawing.Rectangle bounds
					,CurrencyManager source
					,int rowNum
					,Brush backBrush
					,Brush foreBrush
					,bool alignToRight,int selectedRow)
		{
			try
			{
				sRow=selectedRow;
				Paint(g,bounds,source,rowNum,backBrush,foreBrush,alignToRight);
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error painting column",ex);
				throw ex;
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
			try
			{
				SizeF size=g.MeasureString("    ",base.TextBox.Font);
				int xSpace=Convert.ToInt32(size.Width);

				int dataGridXPos=base.DataGridTableStyle.DataGrid.Bounds.X;
				//The right solution was to get the cell bounds of the first screen column in the selected row
				System.Drawing.Rectangle recLeft=base.DataGridTableStyle.DataGrid.GetCellBounds(new DataGridCell(rowNum,0));
				// Here bounds are the preview column's cell bounds, so the text area spans from
				// the first cell plus pixelOffset-16 to the preview column's left edge. The result
				// is stored in the shared columnWidth field.
				columnWidth=bounds.X - (recLeft.X + (pixelOffset - 16));
				// The rectangle starts PreferredRowHeight + 4 below the row's top, so the preview
				// lies under the row's ordinary cells.
				bounds=new Rectangle(recLeft.X + pixelOffset,   //Start in the first display column and offset by the pixel offset
									bounds.Y+base.DataGridTableStyle.PreferredRowHeight+4,
									columnWidth     //make as wide as the first display column - the offset-the size of the magnifying glass icon button
									,bounds.Height+4); //Add room for the cell boarder (4 pixels)
				g.FillRectangle(backBrush,bounds);

				Font dataGridFont=base.DataGridTableStyle.DataGrid.Font;
				size=g.MeasureString("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz1234567890",dataGridFont);
				float stringHeight=size.Height;

				string dataString=GetText(source, rowNum);
				
				ArrayList displayArrayList=GetArrayList(g,dataString,dataGridFont,columnWidth);
				// foreBrush must be a SolidBrush; any other Brush makes the cast throw, and that
				// exception is logged and rethrown.
				SolidBrush fg=(SolidBrush)foreBrush;
				SolidBrush fgBrush=null;
				// The default ControlText foreground is replaced with blue, while any other
				// colour, such as a selection colour, is kept.
				if(fg.Color==SystemColors.ControlText)
				{
					fgBrush=new SolidBrush(Color.Blue);
				}
				else
				{
					fgBrush=new SolidBrush(fg.Color);
				}
				
				for (int i=0;i<displayArrayList.Count;i++) 
				{
					// Lines are stacked one sample-line height apart, starting from the top of the
					// preview rectangle.
					int yOffset=bounds.Y+i*Convert.ToInt32(stringHeight);
					String stringVal=(string)displayArrayList[i];
					DrawTextWithBoldFlags(g,stringVal,dataGridFont,fgBrush,bounds.X,Convert.ToInt32(yOffset));

				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error painting preview row",ex);
				throw ex;
			}
		}

		private string GetText(CurrencyManager source, int rowNum)
		{
			try
			{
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
				ExceptionHandler.HandleMethodException("Error getting text from column",ex);
				throw ex;
			}
		}


		private string GetReformatedString(string stringValue,Graphics g,Font stringFont,int columnWidth)
		{
			try
			{
				ArrayList list=GetArrayList(g,stringValue,stringFont,columnWidth);
				// Joins the wrapped lines with CRLF and adds no trailing break. A single line is
				// returned as is, and empty input gives an empty string.
				if(list.Count>1)
				{
					StringBuilder newString=new StringBuilder();
					for(int i=0;i<list.Count-1;i++)
					{
						newString.Append(list[i]+"\r\n");
					}
					newString.Append(list[list.Count-1]);
					return newString.ToString();
				}
				else
				{
					if(list.Count==1)
					{
						return list[0] as string;
					}
					else
					{
						return "";
					}
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting reformatted string",ex);
				throw ex;
			}
		}

		/// <summary>
		/// Greedy wrap that grows a line one character at a time and measures it with g. When the
		/// next character would exceed columnWidth, the line breaks after its last space, or at
		/// that character if the line has no space. Each pass restarts on the remaining text, so
		/// positions in newString match positions in stringValue. Empty input gives an empty list,
		/// and null input throws.
		/// </summary>
		private ArrayList GetArrayList(Graphics g,string stringValue,Font stringFont,int columnWidth)
		{
			try
			{
				//g.MeasureString is used to get true wrap behaviour instead of adding line feeds
				int x;
				string subString;
				string newString="";
				int lastSpaceIndex;
				SizeF newSize;
				ArrayList returnList=new ArrayList();

				while(!stringValue.Equals(""))
				{
					for(x=0;x<stringValue.Length;x++) 
					{
						subString=stringValue.Substring(x,1);
						newSize=g.MeasureString(newString+subString,stringFont);
						// A character that fits is appended, and at the last character the line is
						// finished and the outer loop ends.
						if(newSize.Width<=columnWidth)
						{
							newString=newString+subString;
							if(x==stringValue.Length-1)
							{
								returnList.Add(newString);
								newString="";
								stringValue="";
							}
						} 
						else 
						{
							// Breaks after the last space and keeps that space at the line end.
							// For example, if "hello wor" fits but "hello worl" does not, "hello "
							// is added and "world" is wrapped next.
							lastSpaceIndex=newString.LastIndexOf(" ");
							if(lastSpaceIndex>=0) //Try to find the next word
							{
								x=lastSpaceIndex+1;

								newString=newString.Substring(0,lastSpaceIndex+1);
								returnList.Add(newString);
								newString="";
								stringValue=stringValue.Substring(x);
								break;
							}
							else
							{
								// Without a space the line is cut at the current character. A
								// character wider than the column gets a line of its own, so each
								// pass consumes at least one character, and with columnWidth 0 or
								// less every character becomes a separate line.
								if(newString.Length==0)
								{
									newString=subString;
									x++;
								}
								returnList.Add(newString);
								newString="";
								stringValue=stringValue.Substring(x);
								break;
							}
						}
					}
				}
				return returnList;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting array list of strings fro column",ex);
				throw ex;
			}
		}
		private void DrawTextWithBoldFlags(Graphics g
											,string stringValue
											,Font stringFont
											,SolidBrush defaultBrush
											,int xCoord
											,int yCoord)
		{
			try
			{
				// Draws the runs between markers from left to right and advances xPos by each
				// run's measured width. Text after <b> and before </b> is bold and the markers are
				// not drawn; for example, "a <b>key</b> b" draws "a " regular, "key" bold and " b"
				// regular.
				int startFlagIndex=stringValue.IndexOf("<b>");
				int endFlagIndex=stringValue.IndexOf("</b>");
				int xPos=xCoord;
				while(startFlagIndex>=0 || endFlagIndex>=0)
				{
					// Whichever marker comes first decides the branch: an opening marker (or a
					// missing closing marker) ends a regular run, and a closing marker ends a bold
					// run.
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
							// Bold text on the default blue is drawn in dark blue, while other
							// colours keep the given brush.
							if(defaultBrush.Color==Color.Blue)
							{
								brush=new SolidBrush(Color.DarkBlue);
							}
							else
							{
								brush=defaultBrush;
							}

							int displayStringWidth=Win32Functions.MeasureDisplayStringWidth(g,secondStringPart,boldFont);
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
				// Text after the last marker is drawn in the regular font, and whitespace-only
				// tails are skipped.
				if(stringValue.Trim().Length>0)
					g.DrawString(stringValue,stringFont,defaultBrush,xPos,yCoord);
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error drawing text with bold flags",ex);
				throw ex;
			}
		}
	}
}
