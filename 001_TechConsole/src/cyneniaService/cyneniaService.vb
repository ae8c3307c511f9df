Namespace cyneniaService

    ''' <summary>
    ''' The base types that the messages in Reference.vb build on, and the service's SOAP client.
    ''' They carry only what TechConsole's own calls use; the service ignores what they leave out.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlRequest

        Private keyField As String

        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlResponse
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class MultiEventResponse
        Inherits XmlResponse
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class AddOrRemRequest1
        Inherits XmlRequest
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class AddOrRemRequest2
        Inherits XmlRequest
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlLoadKey
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlDate
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlDateTime
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlPkgStatus
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlMovement
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlWhseEvent
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlXcpEvent
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlScanEvent
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlLoadPlan
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlCurrentStatus
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlClearEvent
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlFlexStatus
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XmlMapItem
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Web.Services.WebServiceBindingAttribute(Name:="cyneniaSoap", [Namespace]:="http://apps.parcel.example/cynenia/cynenia.wsdl")>  _
    Public Class cyneniaService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.Settings.TechConsole_cyneniaService_cyneniaService
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://apps.parcel.example/cynenia/Ping", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function Ping(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")> ByVal PingRequest As PingRequest) As <System.Xml.Serialization.XmlElementAttribute("PingResponse", [Namespace]:="http://apps.parcel.example/cynenia/cynenia.xsd")> PingResponse
            Dim results() As Object = Me.Invoke("Ping", New Object() {PingRequest})
            Return CType(results(0), PingResponse)
        End Function
    End Class
End Namespace
