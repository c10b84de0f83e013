Imports System.Xml.Serialization

Namespace gpx10

	'''<remarks/>
	<Serializable(),
	 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42"),
	 System.Xml.Serialization.XmlType(Namespace:="http://www.topografix.com/GPX/1/0")>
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
