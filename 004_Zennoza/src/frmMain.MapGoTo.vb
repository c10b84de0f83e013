Imports Crownwood.DotNetMagic.Menus

Partial Public Class frmMain

    ''' <summary>
    ''' The images of the map's right-click menu (cPublic.CreateMainRightClickMenu), by key: the
    ''' form's main image list, made empty on first use where the designer makes none.
    ''' </summary>
    Public ReadOnly Property Icons As ImageList
        Get
            If ilstMain Is Nothing Then ilstMain = New ImageList
            Return ilstMain
        End Get
    End Property

    ''' <summary>
    ''' The first command of the map's right-click menu: go to a coordinate, which
    ''' cPublic.OnMainPopupMenuClick carries out as "JumpToCoordinate".
    ''' </summary>
    Public Function mnuPublicMapGoTo() As MenuCommand
        Dim mc As New MenuCommand(goPublic.GetLanguageValue("JumpToCoordinate"), AddressOf goPublic.OnMainPopupMenuClick)
        mc.Description = "JumpToCoordinate"
        Return mc
    End Function

End Class
