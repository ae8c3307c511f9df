' Defines the XML message types used by this program's web service calls. Each request class
' derives from XmlRequest, and each response class derives from XmlResponse or MultiEventResponse,
' adding only the child elements its own operation carries. XmlSerializer turns a request object
' into its element and rebuilds response objects from the reply, reading and writing only through
' these plain get/set properties, which store and return exactly what they are given with no
' checks or copies. Base-class members are serialized before derived ones, and in practice members
' follow declaration order, so the order of properties here sets the element order on the wire.
' Several classes share one shape and differ only in the element name they map to.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cyneniaService
    
    ''' <summary>
    ''' Every class in this namespace carries the same three attributes. AnonymousType:=true ties
    ''' the class to an element's inline type in cynenia.xsd, so the service matches the XML element
    ''' name, not the class name. Renaming the class leaves the wire format unchanged, but editing
    ''' the Namespace string does change it, and elements in any other namespace are not read.
    ''' DesignerCategory("code") opens the file in code view, and DebuggerStepThrough makes the
    ''' debugger step over these accessors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class DepartDomUloRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' Backing store for loadKey. No constructor sets it, so it keeps its type's default until
        ''' a caller assigns a key before the request is serialized.
        ''' </summary>
        Private loadKeyField As XmlLoadKey
        
        ''' <summary>
        ''' Timestamp sent with the request. How it renders in XML is decided by the XmlDateTime
        ''' type, not by this class.
        ''' </summary>
        Private eventTimeField As XmlDateTime
        
        ''' <summary>
        ''' Neither accessor validates, so a request with no key assigned still serializes. Any
        ''' check that a key is present has to happen before the call is made.
        ''' </summary>
        Public Property loadKey() As XmlLoadKey
            Get
                Return Me.loadKeyField
            End Get
            Set
                Me.loadKeyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written after loadKey because XmlSerializer emits members in declaration order. Swapping
        ''' these two properties would swap the element sequence the service receives.
        ''' </summary>
        Public Property eventTime() As XmlDateTime
            Get
                Return Me.eventTimeField
            End Get
            Set
                Me.eventTimeField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class GetInbdStatusRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' This is an Integer with no incrementalSpecified companion, so XmlSerializer always
        ''' writes the element. A request that never sets it sends 0 rather than leaving the element
        ''' out.
        ''' </summary>
        Private incrementalField As Integer
        
        Public Property incremental() As Integer
            Get
                Return Me.incrementalField
            End Get
            Set
                Me.incrementalField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class GetInbdStatusResponse
        Inherits XmlResponse
        
        ''' <summary>
        ''' The getter hands back this same array reference, so a caller that edits the entries
        ''' edits the response object itself.
        ''' </summary>
        Private pkgStatusesField() As XmlPkgStatus
        
        ''' <summary>
        ''' XmlElement on an array makes each entry a repeated pkgStatuses sibling element with no
        ''' wrapping container. Changing the name string changes which elements are read into this
        ''' array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("pkgStatuses")>  _
        Public Property pkgStatuses() As XmlPkgStatus()
            Get
                ' Returns Nothing when the field was never assigned, so code that loops over the
                ' statuses should check for Nothing first.
                Return Me.pkgStatusesField
            End Get
            Set
                Me.pkgStatusesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Adds no members. All of its content is inherited from MultiEventResponse, and only the
    ''' element this class maps to sets it apart from the other MultiEventResponse replies.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class AddToUld2Response
        Inherits MultiEventResponse
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class GetClosableMvmtsRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' The value is stored and returned unchanged. How the date is formatted on the wire is
        ''' left to the XmlDate type.
        ''' </summary>
        Private sortDateField As XmlDate
        
        Public Property sortDate() As XmlDate
            Get
                Return Me.sortDateField
            End Get
            Set
                Me.sortDateField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class GetClosableMvmtsResponse
        Inherits XmlResponse
        
        ''' <summary>
        ''' Filled by the deserializer with one XmlMovement per movements element in the reply, in
        ''' document order.
        ''' </summary>
        Private movementsField() As XmlMovement
        
        ''' <summary>
        ''' Flat array mapping: each movement is its own movements element directly under the
        ''' response element, with no list wrapper around them.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("movements")>  _
        Public Property movements() As XmlMovement()
            Get
                Return Me.movementsField
            End Get
            Set
                Me.movementsField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class GetSortTypesResponse
        Inherits XmlResponse
        
        ''' <summary>
        ''' One string per sortType element in the reply, kept in the order the elements appeared.
        ''' </summary>
        Private sortTypeField() As String
        
        ''' <summary>
        ''' DataType token declares each entry as an xs:token in the schema, while in code the
        ''' values stay ordinary Strings.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("sortType", DataType:="token")>  _
        Public Property sortType() As String()
            Get
                Return Me.sortTypeField
            End Get
            Set
                Me.sortTypeField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class WhseScanRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' Carries every scan for one call. Each array entry becomes a separate scans element in
        ''' array order, and an array left as Nothing writes no scans elements.
        ''' </summary>
        Private scansField() As XmlWhseEvent
        
        <System.Xml.Serialization.XmlElementAttribute("scans")>  _
        Public Property scans() As XmlWhseEvent()
            Get
                ' Returns the stored array itself, not a copy, so entries changed after assignment
                ' but before serialization are the ones sent.
                Return Me.scansField
            End Get
            Set
                Me.scansField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Inherits everything from MultiEventResponse. XcpScanResponse, ScanResponse,
    ''' ClearScanResponse, AddToUldResponse, AddToUld2Response and RemFromUld2Response do the same
    ''' and differ only in element name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class WhseScanResponse
        Inherits MultiEventResponse
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XcpScanRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' Uses the same scans element name as WhseScanRequest but holds XmlXcpEvent entries, so
        ''' the event type is fixed per request class and cannot be mixed within one request.
        ''' </summary>
        Private scansField() As XmlXcpEvent
        
        <System.Xml.Serialization.XmlElementAttribute("scans")>  _
        Public Property scans() As XmlXcpEvent()
            Get
                Return Me.scansField
            End Get
            Set
                Me.scansField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Content comes entirely from MultiEventResponse, so the code that reads it can be shared with
    ''' the other MultiEventResponse replies.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class XcpScanResponse
        Inherits MultiEventResponse
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class ScanRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' ScanRequest and WhseOutScanRequest both carry XmlScanEvent arrays under scans, so code
        ''' that builds one array can fill either request. Only the request element name differs.
        ''' </summary>
        Private scansField() As XmlScanEvent
        
        <System.Xml.Serialization.XmlElementAttribute("scans")>  _
        Public Property scans() As XmlScanEvent()
            Get
                Return Me.scansField
            End Get
            Set
                Me.scansField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class ScanResponse
        Inherits MultiEventResponse
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class GetLoadPlansResponse
        Inherits XmlResponse
        
        ''' <summary>
        ''' Filled with one XmlLoadPlan per loadPlans element found in the reply.
        ''' </summary>
        Private loadPlansField() As XmlLoadPlan
        
        ''' <summary>
        ''' Each plan is a repeated loadPlans sibling element, not a child of a list element.
        ''' Renaming the string here would leave this array unfilled on replies.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("loadPlans")>  _
        Public Property loadPlans() As XmlLoadPlan()
            Get
                Return Me.loadPlansField
            End Get
            Set
                Me.loadPlansField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class GetDepartableUloRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' Same shape as GetClosableMvmtsRequest: a single sortDate element after the XmlRequest
        ''' members.
        ''' </summary>
        Private sortDateField As XmlDate
        
        Public Property sortDate() As XmlDate
            Get
                Return Me.sortDateField
            End Get
            Set
                Me.sortDateField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class GetDepartableUloResponse
        Inherits XmlResponse
        
        ''' <summary>
        ''' Entries are XmlLoadKey, the same type that DepartDomUloRequest, ArriveDomUloRequest and
        ''' CloseDomUloRequest take as loadKey. A returned entry can therefore be assigned directly
        ''' to one of those requests.
        ''' </summary>
        Private departableLoadsField() As XmlLoadKey
        
        ''' <summary>
        ''' Each key arrives as its own departableLoads element, and the deserializer collects them
        ''' into this array in document order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("departableLoads")>  _
        Public Property departableLoads() As XmlLoadKey()
            Get
                Return Me.departableLoadsField
            End Get
            Set
                Me.departableLoadsField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class CurrentStatusRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' This is a Long with no Specified flag, so the highest element is always serialized. A
        ''' request that never sets it sends 0.
        ''' </summary>
        Private highestField As Long
        
        Public Property highest() As Long
            Get
                Return Me.highestField
            End Get
            Set
                Me.highestField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class CurrentStatusResponse
        Inherits XmlResponse
        
        ''' <summary>
        ''' Holds one XmlCurrentStatus per currentStatuses element returned.
        ''' </summary>
        Private currentStatusesField() As XmlCurrentStatus
        
        ''' <summary>
        ''' Flat array mapping: each status is a repeated currentStatuses element, so the reply
        ''' needs no wrapping list element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("currentStatuses")>  _
        Public Property currentStatuses() As XmlCurrentStatus()
            Get
                Return Me.currentStatusesField
            End Get
            Set
                Me.currentStatusesField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class DeleteUldRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' A token-typed String. Left as Nothing, the sealNumber element is omitted entirely,
        ''' because XmlSerializer skips null elements that are not marked nillable.
        ''' </summary>
        Private sealNumberField As String
        
        Private eventTimeField As XmlDateTime
        
        ''' <summary>
        ''' DataType token only changes the schema type the element is declared with. The property
        ''' still accepts and returns any String unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property sealNumber() As String
            Get
                Return Me.sealNumberField
            End Get
            Set
                Me.sealNumberField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized after sealNumber, which follows from the declaration order of the two
        ''' properties.
        ''' </summary>
        Public Property eventTime() As XmlDateTime
            Get
                Return Me.eventTimeField
            End Get
            Set
                Me.eventTimeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries only the XmlResponse members. The element name alone tells this reply apart from the
    ''' other bare responses.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class DeleteUldResponse
        Inherits XmlResponse
    End Class
    
    ''' <summary>
    ''' Adds no members, so the request element holds only what XmlRequest contributes.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class PingRequest
        Inherits XmlRequest
    End Class
    
    ''' <summary>
    ''' Has no members of its own. Its content is exactly the XmlResponse base.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class PingResponse
        Inherits XmlResponse
    End Class
    
    ''' <summary>
    ''' AddToUldRequest and RemFromUldRequest both inherit AddOrRemRequest1 unchanged, so they hold
    ''' identical data and only the element name tells them apart on the wire.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class AddToUldRequest
        Inherits AddOrRemRequest1
    End Class
    
    ''' <summary>
    ''' Returns the same MultiEventResponse content as the other scan and container replies.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class AddToUldResponse
        Inherits MultiEventResponse
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class OpenUldRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' The eight fields below map to eight child elements, written in this order after the
        ''' XmlRequest members. Reordering the properties reorders those elements.
        ''' </summary>
        Private sealNumberField As String
        
        Private uldNumberField As String
        
        Private mvmtNumField As String
        
        Private loadChartIdField As String
        
        Private sortDateField As XmlDate
        
        Private sortTypeField As String
        
        Private mvmtTypeField As String
        
        Private eventTimeField As XmlDateTime
        
        ''' <summary>
        ''' Each token-typed String in this class is left out of the XML when it is Nothing, so a
        ''' request can go out with any subset of these identifiers set. None of them is checked
        ''' here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property sealNumber() As String
            Get
                Return Me.sealNumberField
            End Get
            Set
                Me.sealNumberField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored and returned exactly as assigned. No trimming or case change is done before
        ''' serialization.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property uldNumber() As String
            Get
                Return Me.uldNumberField
            End Get
            Set
                Me.uldNumberField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property mvmtNum() As String
            Get
                Return Me.mvmtNumField
            End Get
            Set
                Me.mvmtNumField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property loadChartId() As String
            Get
                Return Me.loadChartIdField
            End Get
            Set
                Me.loadChartIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The only date-only member of OpenUldRequest. It sits between loadChartId and sortType in
        ''' the element order.
        ''' </summary>
        Public Property sortDate() As XmlDate
            Get
                Return Me.sortDateField
            End Get
            Set
                Me.sortDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property sortType() As String
            Get
                Return Me.sortTypeField
            End Get
            Set
                Me.sortTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property mvmtType() As String
            Get
                Return Me.mvmtTypeField
            End Get
            Set
                Me.mvmtTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Declared last, so this is the final child element of the request.
        ''' </summary>
        Public Property eventTime() As XmlDateTime
            Get
                Return Me.eventTimeField
            End Get
            Set
                Me.eventTimeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' No members beyond XmlResponse, so the reply carries only what the base defines.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class OpenUldResponse
        Inherits XmlResponse
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class CloseUldRequest
        Inherits XmlRequest
        
        Private sealNumberField As String
        
        ''' <summary>
        ''' An Integer with no range check: any value, for example 150 or -5, is stored and
        ''' serialized as given, and an unset value goes out as 0.
        ''' </summary>
        Private pctFullField As Integer
        
        Private eventTimeField As XmlDateTime
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property sealNumber() As String
            Get
                Return Me.sealNumberField
            End Get
            Set
                Me.sealNumberField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The setter accepts any Integer without clamping. Keeping the value in a sensible range
        ''' is up to the caller.
        ''' </summary>
        Public Property pctFull() As Integer
            Get
                Return Me.pctFullField
            End Get
            Set
                Me.pctFullField = value
            End Set
        End Property
        
        Public Property eventTime() As XmlDateTime
            Get
                Return Me.eventTimeField
            End Get
            Set
                Me.eventTimeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Content is just the XmlResponse base.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class CloseUldResponse
        Inherits XmlResponse
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class ArriveDomUloRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' Same two fields as DepartDomUloRequest in the same order, so both requests serialize
        ''' identically apart from their element name.
        ''' </summary>
        Private loadKeyField As XmlLoadKey
        
        Private eventTimeField As XmlDateTime
        
        Public Property loadKey() As XmlLoadKey
            Get
                Return Me.loadKeyField
            End Get
            Set
                Me.loadKeyField = value
            End Set
        End Property
        
        Public Property eventTime() As XmlDateTime
            Get
                Return Me.eventTimeField
            End Get
            Set
                Me.eventTimeField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class ClearScanRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' Scans of XmlClearEvent type. The element is still named scans, as in the other scan
        ''' requests.
        ''' </summary>
        Private scansField() As XmlClearEvent
        
        ''' <summary>
        ''' A Nothing array writes no scans elements, so the request is sent with only its
        ''' XmlRequest content.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("scans")>  _
        Public Property scans() As XmlClearEvent()
            Get
                Return Me.scansField
            End Get
            Set
                Me.scansField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class ClearScanResponse
        Inherits MultiEventResponse
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class WhseOutScanRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' The same XmlScanEvent type and scans element name as ScanRequest.
        ''' </summary>
        Private scansField() As XmlScanEvent
        
        <System.Xml.Serialization.XmlElementAttribute("scans")>  _
        Public Property scans() As XmlScanEvent()
            Get
                Return Me.scansField
            End Get
            Set
                Me.scansField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class GetFlexStatusRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' The same Integer shape as GetInbdStatusRequest, with the same rule: it is always
        ''' serialized, and 0 is sent when it is never set.
        ''' </summary>
        Private incrementalField As Integer
        
        Public Property incremental() As Integer
            Get
                Return Me.incrementalField
            End Get
            Set
                Me.incrementalField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class GetFlexStatusResponse
        Inherits XmlResponse
        
        ''' <summary>
        ''' Holds one XmlFlexStatus per flexStatuses element in the reply.
        ''' </summary>
        Private flexStatusesField() As XmlFlexStatus
        
        ''' <summary>
        ''' Repeated flexStatuses siblings are gathered into this array in document order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("flexStatuses")>  _
        Public Property flexStatuses() As XmlFlexStatus()
            Get
                Return Me.flexStatusesField
            End Get
            Set
                Me.flexStatusesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Identical in content to AddToUldRequest, since both inherit AddOrRemRequest1. Sending one
    ''' instead of the other changes only the element name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class RemFromUldRequest
        Inherits AddOrRemRequest1
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class CloseMovementRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' The five fields below serialize in declaration order: mvmtNum, mvmtType, sortDate,
        ''' mvmtDepartDate, eventTime.
        ''' </summary>
        Private mvmtNumField As String
        
        Private mvmtTypeField As String
        
        Private sortDateField As XmlDate
        
        ''' <summary>
        ''' A second XmlDate alongside sortDate. The two are independent, and nothing here checks
        ''' that either is set or that they agree.
        ''' </summary>
        Private mvmtDepartDateField As XmlDate
        
        Private eventTimeField As XmlDateTime
        
        ''' <summary>
        ''' Omitted from the XML when it is Nothing, because it is a non-nillable String element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property mvmtNum() As String
            Get
                Return Me.mvmtNumField
            End Get
            Set
                Me.mvmtNumField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property mvmtType() As String
            Get
                Return Me.mvmtTypeField
            End Get
            Set
                Me.mvmtTypeField = value
            End Set
        End Property
        
        Public Property sortDate() As XmlDate
            Get
                Return Me.sortDateField
            End Get
            Set
                Me.sortDateField = value
            End Set
        End Property
        
        Public Property mvmtDepartDate() As XmlDate
            Get
                Return Me.mvmtDepartDateField
            End Get
            Set
                Me.mvmtDepartDateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Declared last, so this timestamp is the final element of the request.
        ''' </summary>
        Public Property eventTime() As XmlDateTime
            Get
                Return Me.eventTimeField
            End Get
            Set
                Me.eventTimeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries only the XmlResponse members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class CloseMovementResponse
        Inherits XmlResponse
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class CloseDomUloRequest
        Inherits XmlRequest
        
        ''' <summary>
        ''' Takes an XmlLoadKey, as DepartDomUloRequest does, and adds pctFull between the key and
        ''' the timestamp.
        ''' </summary>
        Private loadKeyField As XmlLoadKey
        
        ''' <summary>
        ''' Always serialized, as an Integer with no Specified flag. It is not range-checked, so an
        ''' unset value sends 0.
        ''' </summary>
        Private pctFullField As Integer
        
        Private eventTimeField As XmlDateTime
        
        Public Property loadKey() As XmlLoadKey
            Get
                Return Me.loadKeyField
            End Get
            Set
                Me.loadKeyField = value
            End Set
        End Property
        
        Public Property pctFull() As Integer
            Get
                Return Me.pctFullField
            End Get
            Set
                Me.pctFullField = value
            End Set
        End Property
        
        Public Property eventTime() As XmlDateTime
            Get
                Return Me.eventTimeField
            End Get
            Set
                Me.eventTimeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Bare XmlResponse content under its own element name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class CloseDomUloResponse
        Inherits XmlResponse
    End Class
    
    ''' <summary>
    ''' Has no members of its own. Only the element name and the XmlRequest members are sent.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class LocationCfgRequest
        Inherits XmlRequest
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class LocationCfgResponse
        Inherits XmlResponse
        
        ''' <summary>
        ''' Holds one XmlMapItem per mapItems element returned.
        ''' </summary>
        Private mapItemsField() As XmlMapItem
        
        ''' <summary>
        ''' Each map item is a separate mapItems element directly under the response. Editing this
        ''' name would leave the array unfilled.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("mapItems")>  _
        Public Property mapItems() As XmlMapItem()
            Get
                Return Me.mapItemsField
            End Get
            Set
                Me.mapItemsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Inherits AddOrRemRequest2 rather than AddOrRemRequest1, so its content follows that base,
    ''' not the one shared by AddToUldRequest and RemFromUldRequest.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class RemFromUld2Request
        Inherits AddOrRemRequest2
    End Class
    
    ''' <summary>
    ''' Read like the other MultiEventResponse replies. Only the element name differs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://apps.parcel.example/cynenia/cynenia.xsd")>  _
    Public Class RemFromUld2Response
        Inherits MultiEventResponse
    End Class
End Namespace
