Option Strict Off
Option Explicit On

''' <summary>
''' Fixed names and texts that cMapObject, cMapObjectTools, frmJumpToCoordinate and frmQuickDistance read
''' from the one cPublic instance (goPublic., g.) and that no other file declares.
''' </summary>
Partial Public Class cPublic

#Region "Map object texts"
    Public Const mcEmptyString As String = ""
    ''' <summary>Between the two neighbour names of a point inserted into a line.</summary>
    Public Const mcPointNameSeparator As String = "/"
    ''' <summary>The counter slot of a new object's default point name ("Pt@" gives Pt001, Pt002...), which
    ''' AfterEdit replaces by the point's number.</summary>
    Public Const mcParamPointsCount As String = "@"
    Public Const mcDecimalPoint As String = "."
    Public Const mcValueSeparator As String = ";"
    ''' <summary>PointsToString trims a trailing "#", so the item separator is "#".</summary>
    Public Const mcItemSeparator As String = "#"
    Public Const mcSeparatorReplacement As String = " "
    Public Const mcLineBreak As String = vbCrLf
    Public Const mcFont_MicrosoftSansSerif As String = "Microsoft Sans Serif"
    ''' <summary>Folder (under ApplicationDataFolder) and extension of the per-type preset files of map objects.</summary>
    Public Const mcFolder_MapObjects As String = "MapObjects\"
    Public Const mcExtension_PreConfigFile As String = ".cfg"
    ''' <summary>The system message that cMapObject.FindOnMap sends to the open windows.</summary>
    Public Const mcEventFindOnMap As String = "FindOnMap"

    ''' <summary>Language ids of the default property texts: Solid is the line style of StringToDashStyle (178),
    ''' No is the first yes/no value (188), None the "no labels" value that the drawing code tests (1209).</summary>
    Public Const mcLanguage_ValueSolid As Integer = 178
    Public Const mcLanguage_ValueNo As Integer = 188
    Public Const mcLanguage_ValueNone As Integer = 1209
    ''' <summary>Language id of the prefix of a new point's name (the text before the counter slot).</summary>
    Public Const mcLanguage_LabelPointAbbreviation As Integer = 836
#End Region

#Region "Drawing element of the GPX extensions (DrawingToXml / XmlToDrawing)"
    Public Const mcXmlDrawing As String = "Drawing"
    Public Const mcXmlAttributeVisible As String = "Visible"
    Public Const mcXmlAttributeShowPoints As String = "ShowPoints"
    Public Const mcXmlAttributePointWidth As String = "PointWidth"
    Public Const mcXmlAttributePointColor As String = "PointColor"
    Public Const mcXmlAttributePointTransparency As String = "PointTransparency"
    Public Const mcXmlAttributeShowLine As String = "ShowLine"
    Public Const mcXmlAttributeLineWidth As String = "LineWidth"
    Public Const mcXmlAttributeLineColor As String = "LineColor"
    Public Const mcXmlAttributeLineTransparency As String = "LineTransparency"
    Public Const mcXmlAttributeLineStyle As String = "LineStyle"
    Public Const mcXmlAttributeLineCapSize As String = "LineCapSize"
    Public Const mcXmlAttributeFillColor As String = "FillColor"
    Public Const mcXmlAttributeFillTransparency As String = "FillTransparency"
    Public Const mcXmlAttributeFillStyle As String = "FillStyle"
    Public Const mcXmlAttributeFillStyleColor As String = "FillStyleColor"
#End Region

#Region "Project node keys (cMapObjectTools: Type_group0_layer1_mapobject2_...)"
    Public Const ptGroupIndex As String = "_group"
    Public Const ptLayerIndex As String = "_layer"
    Public Const ptObjectIndex As String = "_mapobject"
    Public Const ptSegmentIndex As String = "_segment"
#End Region

#Region "Log texts"
    Public Const ERR_NOT_IMPLEMENTED As String = "NotImplemented"
    Public Const ERR_NOT_IMPLEMENTED_INT As String = "-1"
    Public Const ERR_EXCEPTION As String = "Exception"
    Public Const ERR_EXCEPTION_TEXT As String = "Exception caught"
#End Region

    ''' <summary>Coordinate system ids of cWorldConversion.MathConvert (Resources/CoordSys.xml).</summary>
    Public Enum KoordinatniIndexi
        WGS84 = 100
        SIRAD_Gauss_Kruger = 300
    End Enum

    ''' <summary>Texts that frmQuickDistance draws beside the cursor: language ids 3037 and 3038.</summary>
    Public ReadOnly Property Ln3037() As String
        Get
            Return GetLanguageValue(3037)
        End Get
    End Property
    Public ReadOnly Property Ln3038() As String
        Get
            Return GetLanguageValue(3038)
        End Get
    End Property

End Class
