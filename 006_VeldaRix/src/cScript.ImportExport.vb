' Members of cScript that 004's import and export read (cPublic.GpxFileExport's GPX header, frmImport,
' frmImportShape's and frmImportFromQmxt's log and message captions), under the names it reads them by.
Partial Public Class cScript

    ''' <summary>The program named in the description of a GPX file that 004 writes.</summary>
    Public Function GetLocalCopyOfGpx_gpx() As String
        Return Name()
    End Function

    ''' <summary>The text of the GPX file's link (metadata/link/text); the link goes to Link.</summary>
    Public Function AppFirstLetter() As String
        Return Name()
    End Function

    ''' <summary>The address of the GPX file's link (metadata/link/href).</summary>
    Public Function Link() As String
        Return CompanyUrl()
    End Function

    ''' <summary>004's File > Import offers the old (1.x) project files (frmImport's rbQuo1x); 004 converts them (cQuo1x).</summary>
    Public Function SimulatedJoystick() As Boolean
        Return True
    End Function

    ''' <summary>Caption and log names of frmImportShape (strProductName, strProcName) and frmImportFromQmxt (ThisName, ThisMethod).</summary>
    Public Function strProductName() As String
        Return Name()
    End Function

    Public Function strProcName() As String
        Return Build()
    End Function

    Public Function ThisName() As String
        Return Name()
    End Function

    Public Function ThisMethod() As String
        Return Build()
    End Function

End Class
