/*
 * Retrieves news XML for a topic from a SOAP service and loads it into a DataSet. The constructor
 * only stores the endpoint URL. Consume points a GetCustomNewsClass proxy at that URL, calls
 * GetCustomNews and parses the returned string into dsWSResults. Both report failures to the
 * exception handler and then rethrow.
 */
using System;
using System.IO;
using System.Data;
using System.Xml;

using WebServiceLibraries.com.xmlme.www;  //proxy references

namespace WebServiceLibraries
{
	public class WebServiceManager
	{
		public string webServiceURL;	
		/// <summary>
		/// This DataSet is reused by every Consume call on the instance, and ReadXml adds to what
		/// it already holds, so results from several calls accumulate.
		/// </summary>
		public DataSet dsWSResults = new DataSet();
		public WebServiceManager(string wsURL)
		{
			//********************
			//
			//Constructor
			//
			//********************
			try
			{
				webServiceURL = wsURL;
			}
			catch(Exception ex)
			{
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating web service manager class", ex);
                throw ex;
            }
		}

		
		public DataSet Consume(string wsParameter)
		{
			//********************
			//
			// Main method exposed by this class
			//
			//********************
			try
			{
				//----get xml from web service into string-----------										      
				GetCustomNewsClass wsGetCustomNews = new GetCustomNewsClass();	
				// Replaces the default endpoint that the proxy's constructor sets.
				wsGetCustomNews.Url = webServiceURL;
				string strWSResults;  //xml retrieved from web service
				strWSResults = wsGetCustomNews.GetCustomNews(wsParameter);
				
				//--------Create dataset from xml retrieved---------------
				StringReader strReader = new StringReader(strWSResults);
				XmlReaderSettings xmlSettings = new XmlReaderSettings();
				// With DTDs prohibited and no resolver, the reader neither processes DTD content
				// nor fetches external resources named in the XML.
				xmlSettings.DtdProcessing = DtdProcessing.Prohibit;
				xmlSettings.XmlResolver = null;
				dsWSResults.ReadXml(XmlReader.Create(strReader, xmlSettings)); 

							
				return dsWSResults;	
			}	
			catch(Exception ex)
			{
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error consuming web service", ex);
                throw ex;
            }		
		}		
		
	
	}
}
