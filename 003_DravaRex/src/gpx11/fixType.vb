Imports System.Xml.Serialization

Namespace gpx11

	'''<remarks/>
	<System.Xml.Serialization.XmlType(Namespace:="http://www.topografix.com/GPX/1/1")>
	Public Enum fixType As Integer

		'''<remarks/>
		none

		'''<remarks/>
		<System.Xml.Serialization.XmlEnumAttribute("2d")>
		Item2d

		'''<remarks/>
		<System.Xml.Serialization.XmlEnumAttribute("3d")>
		Item3d

		'''<remarks/>
		<System.Xml.Serialization.XmlEnumAttribute("dgps")>
		Dgps

		'''<remarks/>
		<System.Xml.Serialization.XmlEnumAttribute("pps")>
		Pps
	End Enum
End Namespace
