Partial Class frmImport

    ''' <summary>
    ''' The export targets that frmExport returns in its Tag and keeps in Settings.LastExportType;
    ''' cPublic.PrepareExport carries them out.
    ''' </summary>
    Public Const EXPORTTYPEFILE As String = "Export.File"
    Public Const EXPORTTYPEGPX As String = "Export.Gps"
    Public Const EXPORTTYPEMOBILE As String = "Export.Mobile"

End Class
