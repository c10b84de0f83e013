' The names under which 004 reads the script's project-file signature, version, product name,
' history folder, window and message titles (cPublic.SaveProject/OpenProject/PrepareNew/PrepareOpen,
' cEdit, cMapObject, frmExplorer). Each hands back Name() or Build(), as in cScript.LogNames.vb;
' the project clipboard's marker and kinds (at the end) are fixed names.
Partial Public Class cScript

    ''' <summary>Written first in a project file; OpenProject compares its first three letters with QuoPrefix.</summary>
    Public Function strSignature() As String
        Return Name()
    End Function

    Public Function QuoPrefix() As String
        Return Name()
    End Function

    ''' <summary>Written after the signature; OpenProject reads it as the file's build (dots removed).</summary>
    Public Function strVersion() As String
        Return Build()
    End Function

    ''' <summary>The product's name in a new project's title and the project file filter.</summary>
    Public Function GetLanguageValue() As String
        Return Name()
    End Function

    ''' <summary>The program's sub-folder of the temporary folder (the undo history lies in its "history\").</summary>
    Public Function Folder() As String
        Return CleanName() & "\"
    End Function

    Public Function WindowTitle() As String
        Return Name()
    End Function

    ''' <summary>The caption of the explorer's delete confirmations.</summary>
    Public Function BANG() As String
        Return Name()
    End Function

    ''' <summary>
    ''' The explorer's project clipboard (frmExplorer CopyGroups/CopyPoints write it,
    ''' PasteMapObjectIntoProject reads it): the marker written first, then the type name of what
    ''' was copied, which the paste tells apart by these kinds (groups go in beside a group, layers
    ''' beside a layer, points into a map object, any other type as map objects). The kinds also
    ''' spell the key of the pasted object (frmExplorer.GetProjectObjectInfo reads its numbers).
    ''' </summary>
    Public Function CPROJ() As String
        Return IsProject()
    End Function

    Public Function IsProject() As String
        Return "cProject"
    End Function

    Public Function IsProjectGroup() As String
        Return "cGroup"
    End Function

    Public Function IsProjectLayer() As String
        Return "cLayer"
    End Function

    Public Function IsProjectMapObject() As String
        Return "cPoint"
    End Function

    Public Function IsProjectSegment() As String
        Return "cSegment"
    End Function

End Class
