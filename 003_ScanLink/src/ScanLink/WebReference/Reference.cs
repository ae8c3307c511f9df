namespace ScanLink.WebReference {
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    /// <summary>
    /// The cynenia service's SOAP client and its messages, in the shapes and XML namespace of
    /// TechConsole's cyneniaService reference: document/literal, one request element in and one
    /// response element out. Only the operations and members that ScanLink uses are here.
    /// </summary>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="cyneniaSoap", Namespace="http://apps.parcel.example/cynenia/cynenia.wsdl")]
    public partial class cyneniaService : SoapHttpClientProtocol {

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/Ping", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("PingResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public PingResponse Ping([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] PingRequest PingRequest) {
            return (PingResponse)this.Invoke("Ping", new object[] { PingRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/OpenUld", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("OpenUldResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public OpenUldResponse OpenUld([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] OpenUldRequest OpenUldRequest) {
            return (OpenUldResponse)this.Invoke("OpenUld", new object[] { OpenUldRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/CloseUld", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("CloseUldResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public CloseUldResponse CloseUld([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] CloseUldRequest CloseUldRequest) {
            return (CloseUldResponse)this.Invoke("CloseUld", new object[] { CloseUldRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/DeleteUld", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("DeleteUldResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public DeleteUldResponse DeleteUld([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] DeleteUldRequest DeleteUldRequest) {
            return (DeleteUldResponse)this.Invoke("DeleteUld", new object[] { DeleteUldRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/GetOpenUlds", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("GetOpenUldsResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public GetOpenUldsResponse GetOpenUlds([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] GetOpenUldsRequest GetOpenUldsRequest) {
            return (GetOpenUldsResponse)this.Invoke("GetOpenUlds", new object[] { GetOpenUldsRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/GetLoadPlans", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("GetLoadPlansResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public GetLoadPlansResponse GetLoadPlans([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] GetLoadPlansRequest GetLoadPlansRequest) {
            return (GetLoadPlansResponse)this.Invoke("GetLoadPlans", new object[] { GetLoadPlansRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/GetSortTypes", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("GetSortTypesResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public GetSortTypesResponse GetSortTypes([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] GetSortTypesRequest GetSortTypesRequest) {
            return (GetSortTypesResponse)this.Invoke("GetSortTypes", new object[] { GetSortTypesRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/CurrentStatus", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("CurrentStatusResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public CurrentStatusResponse CurrentStatus([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] CurrentStatusRequest CurrentStatusRequest) {
            return (CurrentStatusResponse)this.Invoke("CurrentStatus", new object[] { CurrentStatusRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/AddToUld2", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("AddToUld2Response", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public AddToUld2Response AddToUld2([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] AddToUld2Request AddToUld2Request) {
            return (AddToUld2Response)this.Invoke("AddToUld2", new object[] { AddToUld2Request })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/RemFromUld2", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("RemFromUld2Response", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public RemFromUld2Response RemFromUld2([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] RemFromUld2Request RemFromUld2Request) {
            return (RemFromUld2Response)this.Invoke("RemFromUld2", new object[] { RemFromUld2Request })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/WhseScan", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("WhseScanResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public WhseScanResponse WhseScan([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] WhseScanRequest WhseScanRequest) {
            return (WhseScanResponse)this.Invoke("WhseScan", new object[] { WhseScanRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/Scan", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("ScanResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public ScanResponse Scan([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] ScanRequest ScanRequest) {
            return (ScanResponse)this.Invoke("Scan", new object[] { ScanRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/XcpScan", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("XcpScanResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public XcpScanResponse XcpScan([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] XcpScanRequest XcpScanRequest) {
            return (XcpScanResponse)this.Invoke("XcpScan", new object[] { XcpScanRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/ClearScan", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("ClearScanResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public ClearScanResponse ClearScan([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] ClearScanRequest ClearScanRequest) {
            return (ClearScanResponse)this.Invoke("ClearScan", new object[] { ClearScanRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/WhseOutScan", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("WhseOutScanResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public WhseOutScanResponse WhseOutScan([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] WhseOutScanRequest WhseOutScanRequest) {
            return (WhseOutScanResponse)this.Invoke("WhseOutScan", new object[] { WhseOutScanRequest })[0];
        }

        [SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/LocationCfg", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Bare)]
        [return: XmlElementAttribute("LocationCfgResponse", Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
        public LocationCfgResponse LocationCfg([XmlElementAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")] LocationCfgRequest LocationCfgRequest) {
            return (LocationCfgResponse)this.Invoke("LocationCfg", new object[] { LocationCfgRequest })[0];
        }

    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlRequest {
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string appVersion { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string deviceName { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string location { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string userName { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string key { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlResponse {
        public bool success { get; set; }

        public string msgName { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class MultiEventResponse : XmlResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlDate {
        public int year { get; set; }

        public int month { get; set; }

        public int day { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlDateTime {
        public int year { get; set; }

        public int month { get; set; }

        public int day { get; set; }

        public int hour { get; set; }

        public int minute { get; set; }

        public int second { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlEvent {
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string item { get; set; }

        public XmlDateTime time { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlUld {
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string mvmtNum { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string loadChartId { get; set; }

        public XmlDate sortDate { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string sortType { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string uldNumber { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string sealNumber { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlLoadPlan {
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string location { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string mvmtNum { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string mvmtType { get; set; }

        public XmlDate startDate { get; set; }

        public XmlDate endDate { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string loadChartId { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string sortType { get; set; }

        public bool onSunday { get; set; }

        public bool onMonday { get; set; }

        public bool onTuesday { get; set; }

        public bool onWednesday { get; set; }

        public bool onThursday { get; set; }

        public bool onFriday { get; set; }

        public bool onSaturday { get; set; }

        public bool dataCaptReq { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlCurrentStatus {
        public long changeId { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string trkNum { get; set; }

        public string status { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string reason { get; set; }

        public bool fl3 { get; set; }

        public bool fl8 { get; set; }

        public bool fl9 { get; set; }

        public bool fl10 { get; set; }

        public bool fl14 { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlMapItem {
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string key { get; set; }

        public string value { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlScanEvent {
        public XmlDate sortDate { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string sortType { get; set; }

        public string statusCode { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string item { get; set; }

        public XmlDateTime time { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlWhseEvent {
        public XmlDate sortDate { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string sortType { get; set; }

        public string statusCode { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string item { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string whseLoc { get; set; }

        public XmlDateTime time { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlXcpEvent {
        public XmlDate sortDate { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string sortType { get; set; }

        public string statusCode { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string item { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string shipper { get; set; }

        public string remark { get; set; }

        public XmlDateTime time { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XmlClearEvent {
        public XmlDate sortDate { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string sortType { get; set; }

        public string scanCode { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string item { get; set; }

        public XmlDateTime time { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class AddOrRemRequest2 : XmlRequest {
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string parentSeal { get; set; }

        [System.Xml.Serialization.XmlElementAttribute("events")]
        public XmlEvent[] events { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class PingRequest : XmlRequest {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class PingResponse : XmlResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class OpenUldRequest : XmlRequest {
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string sealNumber { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string uldNumber { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string mvmtNum { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string loadChartId { get; set; }

        public XmlDate sortDate { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string sortType { get; set; }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string mvmtType { get; set; }

        public XmlDateTime eventTime { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class OpenUldResponse : XmlResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class CloseUldRequest : XmlRequest {
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string sealNumber { get; set; }

        public int pctFull { get; set; }

        public XmlDateTime eventTime { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class CloseUldResponse : XmlResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class DeleteUldRequest : XmlRequest {
        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string sealNumber { get; set; }

        public XmlDateTime eventTime { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class DeleteUldResponse : XmlResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class GetOpenUldsRequest : XmlRequest {
        public XmlDate sortDate { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class GetOpenUldsResponse : XmlResponse {
        [System.Xml.Serialization.XmlElementAttribute("ulds")]
        public XmlUld[] ulds { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class GetLoadPlansRequest : XmlRequest {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class GetLoadPlansResponse : XmlResponse {
        [System.Xml.Serialization.XmlElementAttribute("loadPlans")]
        public XmlLoadPlan[] loadPlans { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class GetSortTypesRequest : XmlRequest {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class GetSortTypesResponse : XmlResponse {
        [System.Xml.Serialization.XmlElementAttribute("sortType", DataType="token")]
        public string[] sortType { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class CurrentStatusRequest : XmlRequest {
        public long highest { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class CurrentStatusResponse : XmlResponse {
        [System.Xml.Serialization.XmlElementAttribute("currentStatuses")]
        public XmlCurrentStatus[] currentStatuses { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class AddToUld2Request : AddOrRemRequest2 {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class AddToUld2Response : MultiEventResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class RemFromUld2Request : AddOrRemRequest2 {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class RemFromUld2Response : MultiEventResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class WhseScanRequest : XmlRequest {
        [System.Xml.Serialization.XmlElementAttribute("scans")]
        public XmlWhseEvent[] scans { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class WhseScanResponse : MultiEventResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class ScanRequest : XmlRequest {
        [System.Xml.Serialization.XmlElementAttribute("scans")]
        public XmlScanEvent[] scans { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class ScanResponse : MultiEventResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XcpScanRequest : XmlRequest {
        [System.Xml.Serialization.XmlElementAttribute("scans")]
        public XmlXcpEvent[] scans { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class XcpScanResponse : MultiEventResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class ClearScanRequest : XmlRequest {
        [System.Xml.Serialization.XmlElementAttribute("scans")]
        public XmlClearEvent[] scans { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class ClearScanResponse : MultiEventResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class WhseOutScanRequest : XmlRequest {
        [System.Xml.Serialization.XmlElementAttribute("scans")]
        public XmlScanEvent[] scans { get; set; }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class WhseOutScanResponse : MultiEventResponse {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class LocationCfgRequest : XmlRequest {
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://apps.parcel.example/cynenia/cynenia.xsd")]
    public partial class LocationCfgResponse : XmlResponse {
        [System.Xml.Serialization.XmlElementAttribute("mapItems")]
        public XmlMapItem[] mapItems { get; set; }
    }

}
