''' <summary>
''' Asks about a point that is being added to a waypoint object (cWpts.AddPoint, when the
''' preference ShowNewWaypointWindow is on): its properties can be set before it is added. OK
''' adds it, Cancel drops it.
''' </summary>
Public Class frmNewWaypoint

    ''' <summary>The waypoint object that gets the point.</summary>
    Public Wpts As cWpts = Nothing
    ''' <summary>The new point, edited in place.</summary>
    Public Point As cPoint = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmNewWaypoint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        btnOK.Text = goPublic.GetLanguageValue(384, "", "", "", "", "", "", "")
        btnCancel.Text = goPublic.GetLanguageValue(374, "", "", "", "", "", "", "")
        If Wpts IsNot Nothing Then Me.Text = Wpts.Name
        propPoint.SelectedObject = Point
    End Sub

End Class
