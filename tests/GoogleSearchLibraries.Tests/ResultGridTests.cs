using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using GoogleSearchLibraries;
using MetaDataControls;
using Xunit;

namespace GoogleSearchLibraries.Tests
{
	public class ResultGridTests
	{
		private class Grid : GoogleSearchResultDataGrid
		{
			public int Drags;

			public Grid()
			{
				ItemDrag += delegate { Drags++; };
			}

			public void Drag(Point from)
			{
				OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, from.X, from.Y, 0));
				OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, from.X + 10, from.Y, 0));
				OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, from.X + 10, from.Y, 0));
			}
		}

		private static GoogleResults.GoogleResultRow Row(GoogleResults.GoogleResultDataTable table, string title, string description)
		{
			GoogleResults.GoogleResultRow row = table.NewGoogleResultRow();
			row.ResultTitle = title;
			row.ResultUrl = "/home/user/" + title;
			row.ResultType = (int)GoogleSearchResultType.File;
			row.ResultSource = "/home/user/" + title;
			row.ResultDescription = description;
			row.ResultDate = new DateTime(2005, 3, 1);
			row.ResultIcon = 1;
			return row;
		}

		// The search pane's grid, set up as GoogleListViewHandler does, shows a page of
		// results with the icon, text and preview columns; a result can be dragged more than once.
		[Fact]
		public void GridShowsResultsAndStartsADragEachTime()
		{
			using (Form form = new Form())
			{
				Grid grid = new Grid();
				grid.Size = new Size(600, 360);
				grid.GridImageList = new ImageList();
				grid.GridImageList.Images.Add(new Bitmap(16, 16));
				grid.GridImageList.Images.Add(new Bitmap(16, 16));
				form.Controls.Add(grid);
				form.Size = new Size(600, 400);
				form.Show();

				GoogleResults results = new GoogleResults();
				grid.DataSource = results.GoogleResult;
				grid.CreateAutoSizeTableStyle(results.GoogleResult, true);
				ArrayList page = new ArrayList();
				page.Add(Row(results.GoogleResult, "budget.txt", "The quarterly <b>budget</b> report for Acme, with the figures for every department and the notes of the finance meeting that approved it."));
				page.Add(Row(results.GoogleResult, "minutes.doc", "<b>budget</b>"));
				grid.AddGooglePageResults(page);
				grid.Size = new Size(620, 360);
				grid.Refresh();
				Application.DoEvents();

				GridColumnStylesCollection columns = grid.TableStyles[0].GridColumnStyles;
				Assert.IsType<JalrolioDataGridIconColumn>(columns[0]);
				Assert.Equal(new[] { "Title", "Source", "Date" }, new[] { columns[1].HeaderText, columns[2].HeaderText, columns[3].HeaderText });
				Assert.IsType<JalrolioDataGridPreviewColumn>(columns[4]);
				Assert.Equal("minutes.doc", grid[1, 1]);
				Rectangle first = grid.GetCellBounds(0, 1);
				Assert.True(first.Height > grid.GetCellBounds(1, 1).Height);

				Point cell = new Point(first.X + 5, first.Y + 5);
				grid.Drag(cell);
				grid.Drag(cell);
				Assert.Equal(2, grid.Drags);
			}
		}
	}
}
