Namespace gpx10

''' <summary>
''' One route point. Elements that no property maps (magvar, fix, hdop and the rest) go to Any
''' and are written back, after the mapped ones.
''' </summary>
<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.topografix.com/GPX/1/0")>  _
Public Class gpxRteRtept
    
    ''' <summary>
    ''' Decimal, like lat and lon, keeps the digits of the GPX text exactly instead of rounding them
    ''' to binary as Double would.
    ''' </summary>
    Private eleField As Decimal
    
    ''' <summary>
    ''' This flag pairs with eleField through the eleSpecified property. XmlSerializer writes ele
    ''' only while the flag is True and sets it True when it reads an ele element, so a point
    ''' without an altitude can be told apart from one at altitude 0.
    ''' </summary>
    Private eleFieldSpecified As Boolean
    
    ''' <summary>
    ''' When timeSpecified is False, no time element is written, and reading a point without one
    ''' leaves this field at the default Date value.
    ''' </summary>
    Private timeField As Date
    
    Private timeFieldSpecified As Boolean
    
    Private nameField As String
    
    Private cmtField As String
    
    Private descField As String
    
    Private symField As String
    
    Private anyField() As System.Xml.XmlElement
    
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
    ''' XmlIgnore keeps the flag itself out of the XML. The serializer still finds it by the
    ''' ele-plus-Specified naming, so renaming either property breaks the pairing.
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
    
    ''' <summary>
    ''' This is the same pairing as eleSpecified, for time.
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
    
    ''' <summary>
    ''' A name left at Nothing is omitted when writing, as are cmt, desc and sym; an empty string is
    ''' written as an empty element instead.
    ''' </summary>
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
    
    Public Property sym() As String
        Get
            Return Me.symField
        End Get
        Set
            Me.symField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlAnyElement with no name takes every unmapped child element, whatever its namespace.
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
    ''' lat is written as an attribute of rtept, not as a child element. It has no Specified flag,
    ''' so it is always written, as 0 when never set; the same holds for lon.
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
''' One track; its segments are written as repeated trkseg elements.
''' </summary>
<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.topografix.com/GPX/1/0")>  _
Public Class gpxTrk
    
    ''' <summary>
    ''' A track has no coordinates of its own; its points live in the segments.
    ''' </summary>
    Private nameField As String
    
    Private cmtField As String
    
    Private descField As String
    
    Private anyField() As System.Xml.XmlElement
    
    Private trksegField() As gpxTrkTrkseg
    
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
    
    ''' <summary>
    ''' This collects unmapped children of trk itself. Elements inside segments or points land in
    ''' those classes' own Any arrays, not here.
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
    ''' No wrapper element surrounds the segments. Array order is file order, and an array left at
    ''' Nothing writes no trkseg at all.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("trkseg")>  _
    Public Property trkseg() As gpxTrkTrkseg()
        Get
            Return Me.trksegField
        End Get
        Set
            Me.trksegField = value
        End Set
    End Property
End Class

''' <summary>
''' Each instance is one track segment, holding only its points, as repeated trkpt elements.
''' AnonymousType, as on the other classes, means the type is matched by where it appears rather
''' than by a named schema type.
''' </summary>
<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.topografix.com/GPX/1/0")>  _
Public Class gpxTrkTrkseg
    
    Private trkptField() As gpxTrkTrksegTrkpt
    
    ''' <summary>
    ''' Array order is the order in which the points appear in the file and the order in which they
    ''' are written back.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("trkpt")>  _
    Public Property trkpt() As gpxTrkTrksegTrkpt()
        Get
            Return Me.trkptField
        End Get
        Set
            Me.trkptField = value
        End Set
    End Property
End Class

''' <summary>
''' One track point. As in gpxRteRtept, unmapped elements (course, speed, ...) go to Any.
''' </summary>
<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.topografix.com/GPX/1/0")>  _
Public Class gpxTrkTrksegTrkpt
    
    ''' <summary>
    ''' These fields match gpxRteRtept member for member, but in a separate type, so a route point
    ''' cannot be put into a track segment without copying each property across.
    ''' </summary>
    Private eleField As Decimal
    
    ''' <summary>
    ''' As in gpxRteRtept, ele is written only while this flag is True.
    ''' </summary>
    Private eleFieldSpecified As Boolean
    
    Private timeField As Date
    
    ''' <summary>
    ''' This flag must be set True along with time, or the timestamp is dropped when writing.
    ''' </summary>
    Private timeFieldSpecified As Boolean
    
    Private nameField As String
    
    Private cmtField As String
    
    Private descField As String
    
    Private symField As String
    
    Private anyField() As System.Xml.XmlElement
    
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
    
    Public Property sym() As String
        Get
            Return Me.symField
        End Get
        Set
            Me.symField = value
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
    ''' lat and lon are attributes with no Specified flag, so a point built without them is written
    ''' at 0, 0.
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

End Namespace
