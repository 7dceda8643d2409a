/*
 * Client proxy for the GetCustomNews SOAP operation, built on SoapHttpClientProtocol, with warning
 * 1591 (missing XML doc comments) silenced for the file. Callers use either the blocking
 * GetCustomNews or the BeginGetCustomNews/EndGetCustomNews pair, where End must be given the
 * IAsyncResult that Begin returned.
 */
#pragma warning disable 1591

namespace WebServiceLibraries.com.xmlme.www {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="GetCustomNewsSoap", Namespace="http://xmlme.com/WebServices")]
    public class GetCustomNewsClass : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        public GetCustomNewsClass() {
            // Default endpoint, which WebServiceManager.Consume overwrites before each call.
            this.Url = "http://www.xmlme.com/WSCustNews.asmx";
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlme.com/WebServices/GetCustomNews", RequestNamespace="http://xmlme.com/WebServices", ResponseNamespace="http://xmlme.com/WebServices", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetCustomNews(string Topic) {
            // Invoke sends Topic as a wrapped, literal document request, using the action and
            // namespaces from the attribute above. It returns the response values, and element 0
            // is the string result.
            object[] results = this.Invoke("GetCustomNews", new object[] {
                        Topic});
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetCustomNews(string Topic, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetCustomNews", new object[] {
                        Topic}, callback, asyncState);
        }
        
        /// <remarks/>
        public string EndGetCustomNews(System.IAsyncResult asyncResult) {
            // Blocks until the call started by BeginGetCustomNews finishes, then unwraps the
            // result the same way the synchronous method does.
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
    }
}

#pragma warning restore 1591
