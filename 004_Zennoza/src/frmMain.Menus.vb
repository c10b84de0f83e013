Option Strict Off
Option Explicit On

Imports Crownwood.DotNetMagic.Menus

Partial Public Class frmMain

    ''' <summary>
    ''' What a changed display unit concerns, as cPublic.DisplayChanged hands it to the points
    ''' (cPoint.DisplayChanged: 1 altitude, 2 distance, 3 speed, 4 bearing, 5 temperature).
    ''' </summary>
    Private Enum eItemPropertiesChanged
        Altitude = 1
        Distance = 2
        Speed = 3
        Bearing = 4
        Temperature = 5
        AreaValue = 6
    End Enum

    ' The menu builders take their images from the form's image list (Icons) under these names.
    Private ReadOnly Property ImageList() As ImageList
        Get
            Return Icons
        End Get
    End Property

    Private ReadOnly Property Images() As ImageList
        Get
            Return Icons
        End Get
    End Property

    Private ReadOnly Property imglMain() As ImageList
        Get
            Return Icons
        End Get
    End Property

    Private ReadOnly Property PopupMenuImages() As ImageList
        Get
            Return Icons
        End Get
    End Property

    ''' <summary>The area units (cPublic.CArea), which the class name cArea hides here.</summary>
    Private ReadOnly Property CArea() As cPublic.sMetricConversion()
        Get
            Return goPublic.CArea
        End Get
    End Property

    Private mDisplayMenu As MenuCommand

    ''' <summary>
    ''' The display units menu: one sub-menu each for altitude, distance, speed and area units and the
    ''' coordinate systems, which CreateDisplayMenus and CreateDisplayCrdSysMenu fill from the status bar's popups.
    ''' </summary>
    Private ReadOnly Property DisplayMenu() As MenuCommand
        Get
            If mDisplayMenu Is Nothing Then
                mDisplayMenu = New MenuCommand("")
                For Each Key As String In New String() {"mnudisplayaltitude", "mnudisplaydistance", "mnudisplayspeed", "mnudisplayareavalue", MySettings.MenuCommand_DisplayCoordSystem}
                    Dim mc As New MenuCommand("")
                    mc.Description = Key
                    mDisplayMenu.MenuCommands.Add(mc)
                Next
            End If
            Return mDisplayMenu
        End Get
    End Property

    ''' <summary>
    ''' The project's request commands that CreateRightClickEditMenu copies into the right-click edit
    ''' menu; this program makes none, so the menu gets none of them.
    ''' </summary>
    Private ReadOnly projectPopupMenu As New MenuCommand("")

    ''' <summary>SetInfoText() puts the status bar back to its ready text.</summary>
    Private Sub SetInfoText()
        goPublic.SetInfoText("", True)
    End Sub

    Private Sub SetInfoText(ByVal Text As String, Optional ByVal Reset As Boolean = False)
        goPublic.SetInfoText(Text, Reset)
    End Sub

End Class
