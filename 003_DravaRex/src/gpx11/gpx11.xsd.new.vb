Namespace gpx11

''' <summary>
''' Root of a GPX 1.1 document (element gpx) for XmlSerializer. Elements are written in the order
''' the properties are declared, which is the order the GPX 1.1 schema asks for.
''' </summary>
<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.topografix.com/GPX/1/1"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("gpx", [Namespace]:="http://www.topografix.com/GPX/1/1", IsNullable:=false)>  _
Public Class gpxType
    
    ''' <summary>
    ''' Stays Nothing until set or read; while it is Nothing, no metadata element is written.
    ''' </summary>
    Private metadataField As metadataType
    
    ''' <summary>
    ''' Each array field of gpxType stays Nothing until it is assigned or filled by reading, so code
    ''' that loops over wpt, rte or trk has to check for Nothing first.
    ''' </summary>
    Private wptField() As wptType
    
    Private rteField() As rteType
    
    Private trkField() As trkType
    
    Private extensionsField As extensionsType
    
    Private versionField As String
    
    Private creatorField As String
    
    ''' <summary>
    ''' The schema fixes the version attribute at 1.1. Deserializing overwrites it with the file's own value.
    ''' </summary>
    Public Sub New()
        ' XmlSerializer runs this parameterless constructor before it reads any attribute, so a
        ' file with no version attribute still comes back as "1.1", and a new gpxType is written
        ' with version="1.1" without further steps.
        Me.versionField = "1.1"
    End Sub
    
    Public Property metadata() As metadataType
        Get
            Return Me.metadataField
        End Get
        Set
            Me.metadataField = value
        End Set
    End Property
    
    ''' <summary>
    ''' With XmlElement and no XmlArray, each array item is written as its own wpt child of gpx,
    ''' with no wrapping element: three points give three wpt siblings, and an array of Nothing
    ''' writes none.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("wpt")>  _
    Public Property wpt() As wptType()
        Get
            Return Me.wptField
        End Get
        Set
            Me.wptField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Routes are written after all waypoints; each rte element carries its own rtept points.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("rte")>  _
    Public Property rte() As rteType()
        Get
            Return Me.rteField
        End Get
        Set
            Me.rteField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Tracks come after the routes; each trk holds trkseg elements, and those hold the trkpt
    ''' points.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("trk")>  _
    Public Property trk() As trkType()
        Get
            Return Me.trkField
        End Get
        Set
            Me.trkField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The last child element of gpx, after every trk; a Nothing value leaves it out.
    ''' </summary>
    Public Property extensions() As extensionsType
        Get
            Return Me.extensionsField
        End Get
        Set
            Me.extensionsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Both attributes go on the gpx start tag, whatever place they have among the declared
    ''' properties; a Nothing version writes no version attribute.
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
    
    ''' <summary>
    ''' Nothing until set, and no creator attribute is written while it is Nothing.
    ''' </summary>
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
''' As in each class here, XmlType puts the child elements in the GPX 1.1 namespace. Elements of
''' another namespace that are not inside extensions are bound to no property when reading, and
''' XmlSerializer passes over them.
''' </summary>
<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.topografix.com/GPX/1/1")>  _
Public Class metadataType
    
    Private nameField As String
    
    Private descField As String
    
    Private linkField() As linkType
    
    ''' <summary>
    ''' A Date can't be Nothing, so timeFieldSpecified carries whether the file had a time element
    ''' and whether one is to be written.
    ''' </summary>
    Private timeField As Date
    
    Private timeFieldSpecified As Boolean
    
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
    
    ''' <summary>
    ''' Each link is written directly inside metadata, with text as a child element and href as an
    ''' attribute.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("link")>  _
    Public Property link() As linkType()
        Get
            Return Me.linkField
        End Get
        Set
            Me.linkField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Setting time alone writes nothing; timeSpecified must be True too. XmlSerializer writes the
    ''' Date as xs:dateTime: with a Z for Utc Kind, with the local offset for Local, and with no
    ''' zone for Unspecified.
    ''' </summary>
    Public Property time() As Date
        Get
            Return Me.timeField
        End Get
        Set
            Me.timeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlSerializer finds this flag by its name, the member name plus Specified, and sets it True
    ''' when the element is read. XmlIgnore keeps the flag itself out of the XML.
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
End Class

<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.topografix.com/GPX/1/1")>  _
Public Class linkType
    
    Private textField As String
    
    Private hrefField As String
    
    Public Property text() As String
        Get
            Return Me.textField
        End Get
        Set
            Me.textField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The anyURI data type leaves the value a plain String; it is written as it stands.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlAttributeAttribute(DataType:="anyURI")>  _
    Public Property href() As String
        Get
            Return Me.hrefField
        End Get
        Set
            Me.hrefField = value
        End Set
    End Property
End Class

''' <summary>
''' One waypoint, route point or track point. lat and lon are attributes and always written; ele,
''' time and fix only when their Specified flag is True.
''' </summary>
<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.topografix.com/GPX/1/1")>  _
Public Class wptType
    
    ''' <summary>
    ''' Decimal keeps the digits as written. "312.50" reads back with its two decimals and is
    ''' written as "312.50", with a point as separator whatever the current culture; lat and lon
    ''' behave the same way.
    ''' </summary>
    Private eleField As Decimal
    
    Private eleFieldSpecified As Boolean
    
    Private timeField As Date
    
    Private timeFieldSpecified As Boolean
    
    Private nameField As String
    
    Private cmtField As String
    
    Private descField As String
    
    Private symField As String
    
    Private fixField As fixType
    
    Private fixFieldSpecified As Boolean
    
    Private extensionsField As extensionsType
    
    ''' <summary>
    ''' lat and lon have no Specified flag, so a point that never gets them set is written with
    ''' lat="0" lon="0".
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
    ''' After reading, False means the point had no ele element, and ele is then 0, not a measured
    ''' height. Set it True together with ele before writing.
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
    ''' When False after reading, time holds Date's default value, not a time from the file.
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
    
    Public Property fix() As fixType
        Get
            Return Me.fixField
        End Get
        Set
            Me.fixField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Unlike lat and lon, fix keeps its value while this is False, but that value is not written.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property fixSpecified() As Boolean
        Get
            Return Me.fixFieldSpecified
        End Get
        Set
            Me.fixFieldSpecified = value
        End Set
    End Property
    
    Public Property extensions() As extensionsType
        Get
            Return Me.extensionsField
        End Get
        Set
            Me.extensionsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' These attributes go on whichever element the owner writes the point as: wpt, rtept or trkpt.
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

<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.topografix.com/GPX/1/1")>  _
Public Class rteType
    
    Private nameField As String
    
    Private cmtField As String
    
    Private descField As String
    
    Private extensionsField As extensionsType
    
    ''' <summary>
    ''' Route points use wptType, so they have the same fields and Specified flags as waypoints;
    ''' only their element name, rtept, differs.
    ''' </summary>
    Private rteptField() As wptType
    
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
    
    Public Property extensions() As extensionsType
        Get
            Return Me.extensionsField
        End Get
        Set
            Me.extensionsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Declared after extensions, so a route's extensions element is written before its rtept
    ''' elements; moving the property would move the output with it.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("rtept")>  _
    Public Property rtept() As wptType()
        Get
            Return Me.rteptField
        End Get
        Set
            Me.rteptField = value
        End Set
    End Property
End Class

<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.topografix.com/GPX/1/1")>  _
Public Class trkType
    
    Private nameField As String
    
    Private cmtField As String
    
    Private descField As String
    
    Private extensionsField As extensionsType
    
    ''' <summary>
    ''' A track's points sit only inside its segments, so a track whose trkseg is Nothing has no
    ''' points.
    ''' </summary>
    Private trksegField() As trksegType
    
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
    
    Public Property extensions() As extensionsType
        Get
            Return Me.extensionsField
        End Get
        Set
            Me.extensionsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written after the track's extensions, one trkseg element for each array item.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("trkseg")>  _
    Public Property trkseg() As trksegType()
        Get
            Return Me.trksegField
        End Get
        Set
            Me.trksegField = value
        End Set
    End Property
End Class

<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.topografix.com/GPX/1/1")>  _
Public Class trksegType
    
    Private trkptField() As wptType
    
    Private extensionsField As extensionsType
    
    ''' <summary>
    ''' Here the points come before the segment's extensions, the reverse of rteType and trkType,
    ''' which follows from declaration order.
    ''' </summary>
    <Global.System.Xml.Serialization.XmlElementAttribute("trkpt")>  _
    Public Property trkpt() As wptType()
        Get
            Return Me.trkptField
        End Get
        Set
            Me.trkptField = value
        End Set
    End Property
    
    Public Property extensions() As extensionsType
        Get
            Return Me.extensionsField
        End Get
        Set
            Me.extensionsField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds the elements of other namespaces that a GPX 1.1 extensions element carries, so they are
''' read and written back as they are.
''' </summary>
<Global.System.SerializableAttribute(),  _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.topografix.com/GPX/1/1")>  _
Public Class extensionsType
    
    ''' <summary>
    ''' With no other member to claim them, every child element of extensions lands here when
    ''' reading. Text or comment nodes directly inside extensions are not kept.
    ''' </summary>
    Private anyField() As System.Xml.XmlElement
    
    ''' <summary>
    ''' On writing, each XmlElement goes back out as a child of extensions with its own name,
    ''' namespace and attributes. A Nothing array on an extensionsType that is present still writes
    ''' an empty extensions element.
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
End Class

End Namespace
