' Maps GPX 1.0 documents to objects for XmlSerializer. gpxType is the root gpx element and carries
' optional metadata, a boundsType box, and arrays of gpxWpt waypoints, gpxRte routes and gpxTrk
' tracks; each gpxRte holds its own gpxRteRtept array. Reading a file with a serializer built for
' gpxType fills this tree, and writing walks the same tree back out. Each optional value-type
' element pairs with an XmlIgnore'd ...Specified flag, which the serializer sets on read and
' checks on write. Elements these classes do not model are kept in the Any arrays, so they survive
' a read followed by a write.
Namespace gpx10

''' <summary>
''' Marks gpxType as the gpx document root in the GPX 1.0 namespace, so an XmlSerializer created for
''' this type reads and writes whole files. AnonymousType reflects that the schema declares this
''' element's type inline rather than by name.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 Global.System.SerializableAttribute(),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.topografix.com/GPX/1/0"),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.Xml.Serialization.XmlRootAttribute("gpx", [Namespace]:="http://www.topografix.com/GPX/1/0", IsNullable:=false)>  _
Public Class gpxType
    
    Private nameField As String
    
    Private descField As String
    
    Private authorField As String
    
    Private emailField As String
    
    Private urlField As String
    
    Private urlnameField As String
    
    ''' <summary>
    ''' Date cannot be Nothing, so a document without a time element still leaves Date.MinValue
    ''' here; only timeFieldSpecified tells an absent time from a present one.
    ''' </summary>
    Private timeField As Date
    
    ''' <summary>
    ''' Backs timeSpecified and starts False, so a new gpxType writes no time element until both
    ''' time and this flag are set.
    ''' </summary>
    Private timeFieldSpecified As Boolean
    
    Private keywordsField As String
    
    Private boundsField As boundsType
    
    ''' <summary>
    ''' The waypoint, route and track arrays may be Nothing when the document has none of that
    ''' element, and a Nothing array writes nothing. Callers looping over them should handle both
    ''' Nothing and empty.
    ''' </summary>
    Private wptField() As gpxWpt
    
    Private rteField() As gpxRte
    
    Private trkField() As gpxTrk
    
    ''' <summary>
    ''' Holds child elements of gpx that match no other property, such as extension elements from
    ''' other namespaces, so that reading and then writing a file keeps them.
    ''' </summary>
    Private anyField() As System.Xml.XmlElement
    
    Private versionField As String
    
    Private creatorField As String
    
    ''' <summary>
    ''' Only version gets a default. A new object is written with version 1.0, and reading a file
    ''' overwrites it with the file's own attribute, leaving 1.0 if the attribute is absent.
    ''' </summary>
    Public Sub New()
        Me.versionField = "1.0"
    End Sub
    
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    Public Property desc() As String
        Get
            Return Me.descField
        End Get
        Set
            Me.descField = value
        End Set
    End Property
    
    Public Property author() As String
        Get
            Return Me.authorField
        End Get
        Set
            Me.authorField = value
        End Set
    End Property
    
    Public Property email() As String
        Get
            Return Me.emailField
        End Get
        Set
            Me.emailField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The anyURI data type only sets the schema type used for this element; the value itself stays
    ''' a plain String.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI")>  _
    Public Property url() As String
        Get
            Return Me.urlField
        End Get
        Set
            Me.urlField = value
        End Set
    End Property
    
    Public Property urlname() As String
        Get
            Return Me.urlnameField
        End Get
        Set
            Me.urlnameField = value
        End Set
    End Property
    
    Public Property time() As Date
        Get
            Return Me.timeField
        End Get
        Set
            Me.timeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps this flag out of the XML, but XmlSerializer still finds it through its
    ''' timeSpecified name. It writes time only when the flag is True and sets the flag True when a
    ''' time element is read. Setting time without this flag means the time is dropped on write.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property timeSpecified() As Boolean
        Get
            Return Me.timeFieldSpecified
        End Get
        Set
            Me.timeFieldSpecified = value
        End Set
    End Property
    
    Public Property keywords() As String
        Get
            Return Me.keywordsField
        End Get
        Set
            Me.keywordsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' A Nothing bounds writes no bounds element, and reading creates a boundsType only when the
    ''' file has one.
    ''' </summary>
    Public Property bounds() As boundsType
        Get
            Return Me.boundsField
        End Get
        Set
            Me.boundsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Naming the element on an array property makes each waypoint a direct wpt child of gpx, with
    ''' no wrapping element. rte and trk below follow the same pattern.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("wpt")>  _
    Public Property wpt() As gpxWpt()
        Get
            Return Me.wptField
        End Get
        Set
            Me.wptField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlElementAttribute("rte")>  _
    Public Property rte() As gpxRte()
        Get
            Return Me.rteField
        End Get
        Set
            Me.rteField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlElementAttribute("trk")>  _
    Public Property trk() As gpxTrk()
        Get
            Return Me.trkField
        End Get
        Set
            Me.trkField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Receives child elements from any namespace that no other property claims, and writes them
    ''' back on serialization.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlAnyElementAttribute()>  _
    Public Property Any() As Global.System.Xml.XmlElement()
        Get
            Return Me.anyField
        End Get
        Set
            Me.anyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' version and creator are attributes of gpx rather than child elements. version starts at 1.0
    ''' from the constructor, while creator starts as Nothing and is left out of the output until
    ''' set.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property version() As String
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property creator() As String
        Get
            Return Me.creatorField
        End Get
        Set
            Me.creatorField = value
        End Set
    End Property
End Class

''' <summary>
''' A named schema type, unlike the anonymous ones here. It holds the four edges of a
''' latitude/longitude box as attributes of a bounds element.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.topografix.com/GPX/1/0")>  _
Public Class boundsType
    
    ''' <summary>
    ''' Decimal stores the decimal digits of the text exactly, so an edge such as 46.5547 is held as
    ''' written rather than as the nearest binary fraction.
    ''' </summary>
    Private minlatField As Decimal
    
    Private minlonField As Decimal
    
    Private maxlatField As Decimal
    
    Private maxlonField As Decimal
    
    ''' <summary>
    ''' With no Specified flags, all four attributes are written whenever bounds is set, so an edge
    ''' left unset appears as 0 rather than being omitted.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property minlat() As Decimal
        Get
            Return Me.minlatField
        End Get
        Set
            Me.minlatField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property minlon() As Decimal
        Get
            Return Me.minlonField
        End Get
        Set
            Me.minlonField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property maxlat() As Decimal
        Get
            Return Me.maxlatField
        End Get
        Set
            Me.maxlatField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property maxlon() As Decimal
        Get
            Return Me.maxlonField
        End Get
        Set
            Me.maxlonField = value
        End Set
    End Property
End Class

''' <summary>
''' Used for each wpt element under gpx. lat and lon are attributes, while every other member is an
''' optional child element.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.topografix.com/GPX/1/0")>  _
Public Class gpxWpt
    
    ''' <summary>
    ''' ele and the other Decimal children below each pair with a Specified flag, because Decimal
    ''' defaults to 0, which could not otherwise be told apart from a missing value.
    ''' </summary>
    Private eleField As Decimal
    
    Private eleFieldSpecified As Boolean
    
    Private timeField As Date
    
    Private timeFieldSpecified As Boolean
    
    Private magvarField As Decimal
    
    Private magvarFieldSpecified As Boolean
    
    Private geoidheightField As Decimal
    
    Private geoidheightFieldSpecified As Boolean
    
    Private nameField As String
    
    Private cmtField As String
    
    Private descField As String
    
    Private srcField As String
    
    Private urlField As String
    
    Private urlnameField As String
    
    Private symField As String
    
    Private typeField As String
    
    ''' <summary>
    ''' fix likewise pairs with fixSpecified, so a fix element is written only when that flag is
    ''' True.
    ''' </summary>
    Private fixField As fixType
    
    Private fixFieldSpecified As Boolean
    
    Private satField As String
    
    Private hdopField As Decimal
    
    ''' <summary>
    ''' hdop, vdop, pdop and ageofdgpsdata each follow the same value-plus-flag pattern as ele.
    ''' </summary>
    Private hdopFieldSpecified As Boolean
    
    Private vdopField As Decimal
    
    Private vdopFieldSpecified As Boolean
    
    Private pdopField As Decimal
    
    Private pdopFieldSpecified As Boolean
    
    Private ageofdgpsdataField As Decimal
    
    Private ageofdgpsdataFieldSpecified As Boolean
    
    Private dgpsidField As String
    
    Private anyField() As System.Xml.XmlElement
    
    ''' <summary>
    ''' Backing fields for the lat and lon attributes; unlike the optional children, they have no
    ''' Specified partner.
    ''' </summary>
    Private latField As Decimal
    
    Private lonField As Decimal
    
    Public Property ele() As Decimal
        Get
            Return Me.eleField
        End Get
        Set
            Me.eleField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Trace: reading &lt;ele&gt;0&lt;/ele&gt; gives ele 0 with eleSpecified True, while a waypoint
    ''' with no ele gives ele 0 with eleSpecified False. Writing reproduces whichever state is held.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property eleSpecified() As Boolean
        Get
            Return Me.eleFieldSpecified
        End Get
        Set
            Me.eleFieldSpecified = value
        End Set
    End Property
    
    Public Property time() As Date
        Get
            Return Me.timeField
        End Get
        Set
            Me.timeField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property timeSpecified() As Boolean
        Get
            Return Me.timeFieldSpecified
        End Get
        Set
            Me.timeFieldSpecified = value
        End Set
    End Property
    
    Public Property magvar() As Decimal
        Get
            Return Me.magvarField
        End Get
        Set
            Me.magvarField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property magvarSpecified() As Boolean
        Get
            Return Me.magvarFieldSpecified
        End Get
        Set
            Me.magvarFieldSpecified = value
        End Set
    End Property
    
    Public Property geoidheight() As Decimal
        Get
            Return Me.geoidheightField
        End Get
        Set
            Me.geoidheightField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property geoidheightSpecified() As Boolean
        Get
            Return Me.geoidheightFieldSpecified
        End Get
        Set
            Me.geoidheightFieldSpecified = value
        End Set
    End Property
    
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    Public Property cmt() As String
        Get
            Return Me.cmtField
        End Get
        Set
            Me.cmtField = value
        End Set
    End Property
    
    Public Property desc() As String
        Get
            Return Me.descField
        End Get
        Set
            Me.descField = value
        End Set
    End Property
    
    Public Property src() As String
        Get
            Return Me.srcField
        End Get
        Set
            Me.srcField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI")>  _
    Public Property url() As String
        Get
            Return Me.urlField
        End Get
        Set
            Me.urlField = value
        End Set
    End Property
    
    Public Property urlname() As String
        Get
            Return Me.urlnameField
        End Get
        Set
            Me.urlnameField = value
        End Set
    End Property
    
    Public Property sym() As String
        Get
            Return Me.symField
        End Get
        Set
            Me.symField = value
        End Set
    End Property
    
    Public Property type() As String
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
        End Set
    End Property
    
    Public Property fix() As fixType
        Get
            Return Me.fixField
        End Get
        Set
            Me.fixField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property fixSpecified() As Boolean
        Get
            Return Me.fixFieldSpecified
        End Get
        Set
            Me.fixFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Held as a String even though the schema type is nonNegativeInteger. A count such as 7
    ''' arrives as the text "7", and callers must parse it. Because a String can be Nothing for an
    ''' absent element, no Specified flag is needed.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
    Public Property sat() As String
        Get
            Return Me.satField
        End Get
        Set
            Me.satField = value
        End Set
    End Property
    
    Public Property hdop() As Decimal
        Get
            Return Me.hdopField
        End Get
        Set
            Me.hdopField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property hdopSpecified() As Boolean
        Get
            Return Me.hdopFieldSpecified
        End Get
        Set
            Me.hdopFieldSpecified = value
        End Set
    End Property
    
    Public Property vdop() As Decimal
        Get
            Return Me.vdopField
        End Get
        Set
            Me.vdopField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property vdopSpecified() As Boolean
        Get
            Return Me.vdopFieldSpecified
        End Get
        Set
            Me.vdopFieldSpecified = value
        End Set
    End Property
    
    Public Property pdop() As Decimal
        Get
            Return Me.pdopField
        End Get
        Set
            Me.pdopField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property pdopSpecified() As Boolean
        Get
            Return Me.pdopFieldSpecified
        End Get
        Set
            Me.pdopFieldSpecified = value
        End Set
    End Property
    
    Public Property ageofdgpsdata() As Decimal
        Get
            Return Me.ageofdgpsdataField
        End Get
        Set
            Me.ageofdgpsdataField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ageofdgpsdataSpecified() As Boolean
        Get
            Return Me.ageofdgpsdataFieldSpecified
        End Get
        Set
            Me.ageofdgpsdataFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Like sat, the integer schema type is carried as a String, so Nothing marks an absent dgpsid.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property dgpsid() As String
        Get
            Return Me.dgpsidField
        End Get
        Set
            Me.dgpsidField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Collects unmodelled children of this waypoint, such as extension elements, so they survive a
    ''' read followed by a write.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlAnyElementAttribute()>  _
    Public Property Any() As Global.System.Xml.XmlElement()
        Get
            Return Me.anyField
        End Get
        Set
            Me.anyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' lat and lon have no Specified flag, so they are written for every waypoint; a waypoint
    ''' created without setting them is written at 0, 0.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property lat() As Decimal
        Get
            Return Me.latField
        End Get
        Set
            Me.latField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property lon() As Decimal
        Get
            Return Me.lonField
        End Get
        Set
            Me.lonField = value
        End Set
    End Property
End Class

''' <summary>
''' Used for each rte element under gpx. Apart from the rtept list, its members are optional
''' strings, and a Nothing value leaves that element out.
''' </summary>
<Global.System.SerializableAttribute(),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.topografix.com/GPX/1/0"),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")>  _
Public Class gpxRte
    
    Private nameField As String
    
    Private cmtField As String
    
    Private descField As String
    
    Private srcField As String
    
    Private urlField As String
    
    Private urlnameField As String
    
    ''' <summary>
    ''' Route number kept as text, with nonNegativeInteger as its schema type; nothing in these
    ''' classes parses it.
    ''' </summary>
    Private numberField As String
    
    Private anyField() As System.Xml.XmlElement
    
    Private rteptField() As gpxRteRtept
    
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    Public Property cmt() As String
        Get
            Return Me.cmtField
        End Get
        Set
            Me.cmtField = value
        End Set
    End Property
    
    Public Property desc() As String
        Get
            Return Me.descField
        End Get
        Set
            Me.descField = value
        End Set
    End Property
    
    Public Property src() As String
        Get
            Return Me.srcField
        End Get
        Set
            Me.srcField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI")>  _
    Public Property url() As String
        Get
            Return Me.urlField
        End Get
        Set
            Me.urlField = value
        End Set
    End Property
    
    Public Property urlname() As String
        Get
            Return Me.urlnameField
        End Get
        Set
            Me.urlnameField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
    Public Property number() As String
        Get
            Return Me.numberField
        End Get
        Set
            Me.numberField = value
        End Set
    End Property
    
    <Global.System.Xml.Serialization.XmlAnyElementAttribute()>  _
    Public Property Any() As Global.System.Xml.XmlElement()
        Get
            Return Me.anyField
        End Get
        Set
            Me.anyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' As with wpt on gpxType, each point becomes a direct rtept child of rte with no wrapper. The
    ''' array order is the route order on both read and write.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("rtept")>  _
    Public Property rtept() As gpxRteRtept()
        Get
            Return Me.rteptField
        End Get
        Set
            Me.rteptField = value
        End Set
    End Property
End Class

End Namespace
