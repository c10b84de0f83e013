Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The strongly typed resources of My/Resources.resx, looked up by the resource manager
    ''' "Zennoza.Resources".
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Zennoza.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        ''' <summary>Text of the measure item in a line's popup menu (cSegment).</summary>
        Friend ReadOnly Property id04530() As String
            Get
                Return ResourceManager.GetString("id04530", resourceCulture)
            End Get
        End Property

        ''' <summary>Description of the point-properties item in a line's popup menu (cSegment).</summary>
        Friend ReadOnly Property id04531() As String
            Get
                Return ResourceManager.GetString("id04531", resourceCulture)
            End Get
        End Property

        ''' <summary>Text of the define-by-distance-and-bearing item in a line's popup menu (cSegment).</summary>
        Friend ReadOnly Property id04591() As String
            Get
                Return ResourceManager.GetString("id04591", resourceCulture)
            End Get
        End Property

        ''' <summary>Text of the define-by-coordinates item in a line's popup menu (cSegment).</summary>
        Friend ReadOnly Property id04592() As String
            Get
                Return ResourceManager.GetString("id04592", resourceCulture)
            End Get
        End Property

        ''' <summary>Text of the delete item in a line's popup menu (cSegment).</summary>
        Friend ReadOnly Property id04594() As String
            Get
                Return ResourceManager.GetString("id04594", resourceCulture)
            End Get
        End Property

        ''' <summary>A grid-reference text that the grid labels skip (cPublic.OSiGrid).</summary>
        Friend ReadOnly Property OSGridLegendRef() As String
            Get
                Return ResourceManager.GetString("OSGridLegendRef", resourceCulture)
            End Get
        End Property

        ''' <summary>Description of the add-points item (cSegment).</summary>
        Friend ReadOnly Property proc_Segment_ActiveMouseUp() As String
            Get
                Return ResourceManager.GetString("proc_Segment_ActiveMouseUp", resourceCulture)
            End Get
        End Property

        ''' <summary>Description of the end-marker item (cSegment).</summary>
        Friend ReadOnly Property proc_Segment_ActiveMouseUp0() As String
            Get
                Return ResourceManager.GetString("proc_Segment_ActiveMouseUp0", resourceCulture)
            End Get
        End Property

        ''' <summary>Description of the closest-points item (cSegment).</summary>
        Friend ReadOnly Property proc_Segment_ActiveMouseUp1() As String
            Get
                Return ResourceManager.GetString("proc_Segment_ActiveMouseUp1", resourceCulture)
            End Get
        End Property

        ''' <summary>Description of the snap item (cSegment).</summary>
        Friend ReadOnly Property proc_Segment_ActiveMouseUp2() As String
            Get
                Return ResourceManager.GetString("proc_Segment_ActiveMouseUp2", resourceCulture)
            End Get
        End Property

        ''' <summary>Description of the distance-and-bearing item (cSegment).</summary>
        Friend ReadOnly Property proc_Segment_ActiveMouseUp3() As String
            Get
                Return ResourceManager.GetString("proc_Segment_ActiveMouseUp3", resourceCulture)
            End Get
        End Property

        ''' <summary>Description of the coordinates item (cSegment).</summary>
        Friend ReadOnly Property proc_Segment_ActiveMouseUp4() As String
            Get
                Return ResourceManager.GetString("proc_Segment_ActiveMouseUp4", resourceCulture)
            End Get
        End Property

        ''' <summary>Description of the close-area item (cSegment).</summary>
        Friend ReadOnly Property proc_Segment_ActiveMouseUp6() As String
            Get
                Return ResourceManager.GetString("proc_Segment_ActiveMouseUp6", resourceCulture)
            End Get
        End Property

        ''' <summary>Description of the delete item (cSegment).</summary>
        Friend ReadOnly Property proc_Segment_ActiveMouseUp7() As String
            Get
                Return ResourceManager.GetString("proc_Segment_ActiveMouseUp7", resourceCulture)
            End Get
        End Property

        ''' <summary>Description of the add-to-profile item (cSegment).</summary>
        Friend ReadOnly Property proc_Segment_ActiveMouseUp8() As String
            Get
                Return ResourceManager.GetString("proc_Segment_ActiveMouseUp8", resourceCulture)
            End Get
        End Property

        ''' <summary>Description of the remove-from-profile item (cSegment).</summary>
        Friend ReadOnly Property proc_Segment_ActiveMouseUp9() As String
            Get
                Return ResourceManager.GetString("proc_Segment_ActiveMouseUp9", resourceCulture)
            End Get
        End Property

        ''' <summary>Title of the submenu of one selected object, before its name (cSegment).</summary>
        Friend ReadOnly Property PROJECT_SELECTED() As String
            Get
                Return ResourceManager.GetString("PROJECT_SELECTED", resourceCulture)
            End Get
        End Property

        ''' <summary>Name of the embedded tree image of a waypoint list (cWpts, GetEmbeddedResourceBytes).</summary>
        Friend ReadOnly Property WptsIcon_Filename() As String
            Get
                Return ResourceManager.GetString("WptsIcon_Filename", resourceCulture)
            End Get
        End Property

        ''' <summary>The image of the synchronise button (frmMXMapMobileTransfer).</summary>
        Friend ReadOnly Property sync() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sync", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
