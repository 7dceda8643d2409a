/*
 * A ListViewItem that also carries a result URL and a Google search result type.
 */
using System;
using System.Windows.Forms;
using GoogleSearchLibraries;

using MetaDataExceptionManagement;

namespace MetaDataForms
{
	public class GoogleListViewItem: ListViewItem
	{
		private string sUrl;

		private GoogleSearchResultType gsrt;
		public GoogleSearchResultType GoogleResultType
		{
			get {return gsrt;}
			set {gsrt = value;}
		}


		public string Url
		{
			get {return sUrl;}
			set
			{
				// Rejects null or whitespace-only values; the three-argument constructor writes
				// the field directly, so it accepts any url.
				if (value == null || value.Trim().Length == 0) {throw new ArgumentNullException("Null value passed to Url property");}
				sUrl = value;
			}
		}

		public GoogleListViewItem()
		{

		}

		public GoogleListViewItem(string text, string url, GoogleSearchResultType resultType): base(text)
		{
			try
			{				
				sUrl = url;
				gsrt = resultType;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating new google list view item", e);
				throw e;
			}
		}
	}
}
