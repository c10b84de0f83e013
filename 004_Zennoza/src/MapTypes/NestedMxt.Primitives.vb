Imports System.IO

Namespace Global.MapTypes

    Partial Friend Class NestedMxt

        ' Hidden strings of this class (a tile's activation keys, the navigator source name, the
        ' tile-file extension, the tree-node key part and tag, the log names). Their text stands
        ' nowhere in the program's files and nothing decodes it: each is an empty string.
        Private Shared ReadOnly ClqTeTfECWEd2ciBgun_Data As String = ""
        Private Shared ReadOnly ClqTeTfECWEd2ciBgun_Label As String = ""
        Private Shared ReadOnly ClqTeTfECWEd2ciBgun_Cat As String = ""
        Private Shared ReadOnly ClqTeTfECWEd2ciBgun_Navigator As String = ""
        Private Shared ReadOnly ClqTeTfECWEd2ciBgun_X As String = ""
        Private Shared ReadOnly ClqTeTfECWEd2ciBgun_Qxd As String = ""
        Private Shared ReadOnly ClqTeTfECWEd2ciBgun_Key As String = ""
        Private Shared ReadOnly ClqTeTfECWEd2ciBgun_MapTile As String = ""

        Partial Private Class MapTile

            ' The Int32 that heads each primitive of a data block.
            Private Enum PrimitiveType
                Invalid = 0
                RawBitmap = 1
                LineList = 2
                Polygon = 3
                PolyPolygon = 4
                Text = 5
                RAWBitmapEx = 6
                PluginData = 7
            End Enum

            ' A primitive's own data follows the label and style id that Primitive reads, in the
            ' order of its fields: a point is two Doubles (X, Y), bounds are four Doubles (left,
            ' bottom, right, top, as in the tile header), a point list is an Int32 count and the
            ' points.
            Private Shared Function ReadPoint(ByVal a As BinaryReader) As MapPoint
                Dim x As Double = a.ReadDouble
                Return New MapPoint(x, a.ReadDouble)
            End Function

            Private Shared Function ReadBounds(ByVal a As BinaryReader) As MapBounds
                Return New MapBounds(a.ReadDouble, a.ReadDouble, a.ReadDouble, a.ReadDouble)
            End Function

            Private Shared Function ReadPoints(ByVal a As BinaryReader) As List(Of MapPoint)
                Dim n As Integer = a.ReadInt32
                Dim li As New List(Of MapPoint)(Math.Max(n, 0))
                For i As Integer = 1 To n
                    li.Add(ReadPoint(a))
                Next
                Return li
            End Function

            Partial Private Class RawBitmapPrimitive
                Sub New(ByRef a As BinaryReader)
                    MyBase.New(a)
                    position = ReadPoint(a)
                End Sub
            End Class

            Partial Private Class LinePrimitive
                Sub New(ByRef a As BinaryReader)
                    MyBase.New(a)
                    lineBounds = ReadBounds(a)
                    points = ReadPoints(a)
                End Sub
            End Class

            Partial Private Class PolygonPrimitive
                Sub New(ByRef a As BinaryReader)
                    MyBase.New(a)
                    polygonBounds = ReadBounds(a)
                    points = ReadPoints(a)
                End Sub
            End Class

            Partial Private Class PolyPolygonPrimitive
                Sub New(ByRef a As BinaryReader)
                    MyBase.New(a)
                    polyBounds = ReadBounds(a)
                    outerPoints = ReadPoints(a)
                    holes = New List(Of List(Of MapPoint))
                    Dim n As Integer = a.ReadInt32
                    For i As Integer = 1 To n
                        holes.Add(ReadPoints(a))
                    Next
                End Sub
            End Class

            Partial Private Class TextPrimitive
                Sub New(ByRef a As BinaryReader)
                    MyBase.New(a)
                    position = ReadPoint(a)
                    alignment = a.ReadInt32
                    fontHeight = a.ReadDouble
                    angle = a.ReadDouble
                    text = a.ReadString
                End Sub
            End Class

            Partial Private Class RotatedBitmapPrimitive
                Sub New(ByRef a As BinaryReader)
                    MyBase.New(a)
                    position = ReadPoint(a)
                    angle = a.ReadDouble
                End Sub
            End Class

        End Class

    End Class

End Namespace
