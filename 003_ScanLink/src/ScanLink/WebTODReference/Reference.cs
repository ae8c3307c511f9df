/*
 * A SOAP client and the XML-serialized message types it exchanges. TODService derives from
 * SoapHttpClientProtocol, and each of its two methods hands one request object to Invoke and casts
 * the first returned value to the matching response type. The request classes carry a key and a
 * location code, and CommissionRequest adds device details. The response classes report a success
 * flag and an optional ErrorDetails. CommissionResponse also returns a key, and UpdateResponse
 * returns a binary payload.
 */
namespace ScanLink.WebTODReference {
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    /// <summary>
    /// The TOD service's SOAP client: commissioning a device, and the updates of a commissioned one.
    /// </summary>
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.Web.Services.WebServiceBindingAttribute(Name="TODServiceSoap")]
    public partial class TODService : global::System.Web.Services.Protocols.SoapHttpClientProtocol {

        /// <remarks/>
        [global::System.Web.Services.Protocols.SoapDocumentMethodAttribute("Commission", Use=global::System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=global::System.Web.Services.Protocols.SoapParameterStyle.Bare)]
        [return: global::System.Xml.Serialization.XmlElementAttribute("CommissionResponse", Namespace="http://upsapps.ups.com/tod/tod.xsd")]
        public CommissionResponse Commission([global::System.Xml.Serialization.XmlElementAttribute(Namespace="http://upsapps.ups.com/tod/tod.xsd")] CommissionRequest CommissionRequest) {
            // Because the parameter style is Bare, Invoke writes CommissionRequest directly as the
            // body element with no wrapper named after the method, and sends "Commission" as the
            // SOAP action. It returns the decoded return values as an array, and element 0 is the
            // CommissionResponse read from the CommissionResponse element.
            return ((CommissionResponse)(this.Invoke("Commission", new object[] { CommissionRequest })[0]));
        }

        /// <remarks/>
        [global::System.Web.Services.Protocols.SoapDocumentMethodAttribute("Update", Use=global::System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=global::System.Web.Services.Protocols.SoapParameterStyle.Bare)]
        [return: global::System.Xml.Serialization.XmlElementAttribute("UpdateResponse", Namespace="http://upsapps.ups.com/tod/tod.xsd")]
        public UpdateResponse Update([global::System.Xml.Serialization.XmlElementAttribute(Namespace="http://upsapps.ups.com/tod/tod.xsd")] UpdateRequest UpdateRequest) {
            // This follows the same path as Commission. The UpdateRequest is sent as the bare
            // body, and index 0 of the result array is cast to UpdateResponse.
            return ((UpdateResponse)(this.Invoke("Update", new object[] { UpdateRequest })[0]));
        }
    }
    
    /// <remarks/>
    [global::System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://upsapps.ups.com/tod/tod.xsd")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class UpdateRequest {
        
        /// <summary>
        /// The key is serialized as an xs:token element named key. It is the same kind of value
        /// that CommissionResponse returns and DecommissionRequest sends.
        /// </summary>
        private string keyField;
        
        /// <summary>
        /// The location code is serialized as an xs:token element named locCode.
        /// </summary>
        private string locCodeField;

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string key {
            get {
                return this.keyField;
            }
            set {
                this.keyField = value;
            }
        }
        
        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string locCode {
            get {
                return this.locCodeField;
            }
            set {
                this.locCodeField = value;
            }
        }
    }
    
    /// <remarks/>
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://upsapps.ups.com/tod/tod.xsd")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class ErrorDetails {
        
        /// <summary>
        /// The transaction identifier is an xs:token element, while reason below has no DataType
        /// and is written as a plain string.
        /// </summary>
        private string txIdField;

        private string reasonField;

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string txId {
            get {
                return this.txIdField;
            }
            set {
                this.txIdField = value;
            }
        }

        /// <remarks/>
        public string reason {
            get {
                return this.reasonField;
            }
            set {
                this.reasonField = value;
            }
        }
    }

    /// <remarks/>
    [global::System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://upsapps.ups.com/tod/tod.xsd")]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public partial class UpdateResponse {
        
        /// <summary>
        /// If the response has no success element, the field keeps the bool default of false, so a
        /// missing flag reads as failure.
        /// </summary>
        private bool successField;
        
        /// <summary>
        /// This field stays null when the response carries no error element, so callers must check
        /// for null before reading txId or reason.
        /// </summary>
        private ErrorDetails errorField;
        
        /// <summary>
        /// The serializer decodes the base64Binary element into raw bytes. The field is null if the
        /// element is absent.
        /// </summary>
        private byte[] updateField;
        public bool success {
            get {
                return this.successField;
            }
            set {
                this.successField = value;
            }
        }
        
        /// <remarks/>
        public ErrorDetails error {
            get {
                return this.errorField;
            }
            set {
                this.errorField = value;
            }
        }
        
        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")]
        public byte[] update {
            get {
                return this.updateField;
            }
            set {
                this.updateField = value;
            }
        }
    }

    /// <remarks/>
    [global::System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://upsapps.ups.com/tod/tod.xsd")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class CommissionRequest {
        
        /// <summary>
        /// Each of the six fields is written as an xs:token element named after its property.
        /// </summary>
        private string keyField;

        private string locCodeField;
        
        private string appAbbrField;
        
        private string modelField;
        
        private string osField;

        private string serialNumField;

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string key {
            get {
                return this.keyField;
            }
            set {
                this.keyField = value;
            }
        }
        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string locCode {
            get {
                return this.locCodeField;
            }
            set {
                this.locCodeField = value;
            }
        }
        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string appAbbr {
            get {
                return this.appAbbrField;
            }
            set {
                this.appAbbrField = value;
            }
        }
        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string model {
            get {
                return this.modelField;
            }
            set {
                this.modelField = value;
            }
        }
        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string os {
            get {
                return this.osField;
            }
            set {
                this.osField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string serialNum {
            get {
                return this.serialNumField;
            }
            set {
                this.serialNumField = value;
            }
        }
    }

    /// <remarks/>
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://upsapps.ups.com/tod/tod.xsd")]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class CommissionResponse {
        
        private bool successField;
        
        private ErrorDetails errorField;

        /// <summary>
        /// This is the key handed back by a commission call. It has the same token type as the key
        /// field in UpdateRequest and DecommissionRequest.
        /// </summary>
        private string keyField;

        /// <remarks/>
        public bool success {
            get {
                return this.successField;
            }
            set {
                this.successField = value;
            }
        }
        /// <remarks/>
        public ErrorDetails error {
            get {
                return this.errorField;
            }
            set {
                this.errorField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string key {
            get {
                return this.keyField;
            }
            set {
                this.keyField = value;
            }
        }
    }

    /// <remarks/>
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://upsapps.ups.com/tod/tod.xsd")]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class DecommissionRequest {
        
        /// <summary>
        /// The message holds only the key and no location or device details, unlike
        /// CommissionRequest.
        /// </summary>
        private string keyField;

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string key {
            get {
                return this.keyField;
            }
            set {
                this.keyField = value;
            }
        }
    }

    /// <remarks/>
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://upsapps.ups.com/tod/tod.xsd")]
    public partial class DecommissionResponse {
        
        /// <summary>
        /// As in the other responses, an absent element leaves this at false.
        /// </summary>
        private bool successField;
        
        /// <summary>
        /// This field is null unless the response includes an error element.
        /// </summary>
        private ErrorDetails errorField;
        /// <remarks/>
        public bool success {
            get {
                return this.successField;
            }
            set {
                this.successField = value;
            }
        }
        /// <remarks/>
        public ErrorDetails error {
            get {
                return this.errorField;
            }
            set {
                this.errorField = value;
            }
        }
    }
}
