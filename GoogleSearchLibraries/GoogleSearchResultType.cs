using System;
using MetaDataExceptionManagement;
using mshtml;
using System.Windows.Forms;

namespace GoogleSearchLibraries	{
	/// <summary>
	/// Type of Google search result
	/// </summary>
	public enum GoogleSearchResultType	{
		/// <summary>
		/// The default value is None; Open and GetId treat any kind other than EmailRead and
		/// EmailReadWithAttachment as a plain URL.
		/// </summary>
		None,
		File,
		TextFile,
		WordFile,
		ExcelFile,
		PowerPointFile,
		PDFFile,
		EmailRead,
		EmailReadWithAttachment,
		Chat,
		Web,
		// The names the desktop search pane (GoogleListViewHandler) uses.
		Musicfile, Picturefile, Videofile, Folder,
		Excelfile = ExcelFile, Ppt = PowerPointFile, Pdffile = PDFFile, Word = WordFile, Text = TextFile, Mail = EmailRead, Vmail = EmailReadWithAttachment
	}
}
