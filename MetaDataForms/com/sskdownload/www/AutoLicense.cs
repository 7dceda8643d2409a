/*
 * Client-side SOAP proxy for a remote licensing web service, plus the request and response classes
 * that are serialized as its message bodies. AutoLicense inherits HTTP transport and XML
 * serialization from SoapHttpClientProtocol. Each of its three operations comes as a blocking call
 * and as a Begin/End pair that drive the same remote method. Arguments travel as literal,
 * document-style XML in the service namespace, and each return value comes back as the first
 * element of the results array. The instance's Url, set in the constructor, is the only state the
 * calls share, so to reach another endpoint it must be changed before a call is made.
 */
namespace MetaDataForms.com.sskdownload.www {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="AutoLicenseSoap", Namespace="http://www.smartsoftkey.com/Services")]
    public class AutoLicense : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        public AutoLicense() {
            // Default endpoint. The base class reads Url on every call, so a caller can overwrite
            // it after construction to send every operation to another server.
            this.Url = "http://www.sskdownload.com/SSKAutoLicenseWS/SSKLicensing.asmx";
        }
        
        /// <summary>
        /// The action URI, namespaces, literal use and wrapped style here fix the envelope's shape.
        /// Invoke finds this attribute through the method-name string, so that string and this
        /// method's name must stay identical.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.smartsoftkey.com/Services/sendAcknowledgement", RequestNamespace="http://www.smartsoftkey.com/Services", ResponseNamespace="http://www.smartsoftkey.com/Services", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void sendAcknowledgement(structAcknowledgement ack) {
            // The results array is discarded because the operation returns nothing. A SOAP fault
            // from the server surfaces as an exception thrown by Invoke.
            this.Invoke("sendAcknowledgement", new object[] {
                        ack});
        }
        
        /// <summary>
        /// Starts the same operation without blocking. BeginInvoke looks up metadata under the
        /// synchronous method's name, so renaming sendAcknowledgement would break this call as
        /// well.
        /// </summary>
        public System.IAsyncResult BeginsendAcknowledgement(structAcknowledgement ack, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("sendAcknowledgement", new object[] {
                        ack}, callback, asyncState);
        }
        
        /// <summary>
        /// Takes the IAsyncResult returned by BeginsendAcknowledgement. It blocks until the reply
        /// arrives and rethrows any failure of the call.
        /// </summary>
        public void EndsendAcknowledgement(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.smartsoftkey.com/Services/getLicenseFile", RequestNamespace="http://www.smartsoftkey.com/Services", ResponseNamespace="http://www.smartsoftkey.com/Services", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public structLicenseFile getLicenseFile(structReqParam req) {
            object[] results = this.Invoke("getLicenseFile", new object[] {
                        req});
            // The reply's single return value is element zero. The cast relies on the serializer
            // having produced a structLicenseFile from the response.
            return ((structLicenseFile)(results[0]));
        }
        
        public System.IAsyncResult BegingetLicenseFile(structReqParam req, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getLicenseFile", new object[] {
                        req}, callback, asyncState);
        }
        
        public structLicenseFile EndgetLicenseFile(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((structLicenseFile)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.smartsoftkey.com/Services/synchronizeAccessLog", RequestNamespace="http://www.smartsoftkey.com/Services", ResponseNamespace="http://www.smartsoftkey.com/Services", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public structAccessLog synchronizeAccessLog() {
            // The array is empty because the operation takes no parameters, so the request body is
            // only the wrapper element.
            object[] results = this.Invoke("synchronizeAccessLog", new object[0]);
            return ((structAccessLog)(results[0]));
        }
        
        public System.IAsyncResult BeginsynchronizeAccessLog(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("synchronizeAccessLog", new object[0], callback, asyncState);
        }
        
        public structAccessLog EndsynchronizeAccessLog(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((structAccessLog)(results[0]));
        }
    }
    
    /// <summary>
    /// XmlSerializer maps each public field to an element of the same name in this namespace, so
    /// renaming a field changes what is sent on the wire.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.smartsoftkey.com/Services")]
    public class structAcknowledgement {
        
        public string transactionID;
        
        public string userName;
        
        public string password;
        
        public string licenseStat;
        
        /// <summary>
        /// Serialized as xsd:unsignedInt, so the value ranges from 0 to 4294967295 and cannot be
        /// negative.
        /// </summary>
        public uint hostID;
        
        public int productID;
    }
    
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.smartsoftkey.com/Services")]
    public class structAccessLog {
        
        public int errorCode;
        
        public uint accessCode;
        
        public uint parity;
    }
    
    /// <summary>
    /// Filled from the elements of the getLicenseFile reply. An element absent from the reply
    /// leaves its field at the default: null, false or 0.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.smartsoftkey.com/Services")]
    public class structLicenseFile {
        
        public string fileData;
        
        public bool authenticationStatus;
        
        public int errorCode;
        
        public string errorReason;
        
        public int numberOfDays;
    }
    
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.smartsoftkey.com/Services")]
    public class structReqParam {
        
        public string userName;
        
        public string password;
        
        public string transactionID;
        
        public uint hostID;
        
        public int productID;
        
        public string licenseFileName;
        
        public string productPassword;
        
        public string programName;
        
        public string versionNumber;
    }
}
