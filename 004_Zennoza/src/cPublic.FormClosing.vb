Option Strict Off
Option Explicit On

Imports System.IO

' Members of cPublic that frmMain calls when it closes (frmMain_FormClosing), and their counterparts.
Partial Public Class cPublic

    ''' <summary>On exit: the backups are deleted as the setting DeleteProjectsBakFilesOnExit says.</summary>
    Public Sub DeleteProjectsBackupFiles()
        DeleteProjectsBackupFiles(s240(56134))
    End Sub

    ''' <summary>
    ''' Writes the user maps to the file that OpenUserMaps reads: the "QUOUSERMAPS35" header, the
    ''' count, then each map in cUserMap.Save's format.
    ''' </summary>
    Public Sub SaveUserMaps()
        Try
            Using dbStream As New FileStream(ApplicationDataFolder & "\UserMaps.dat", FileMode.Create, FileAccess.Write, FileShare.Read)
                Using dbWriter As New BinaryWriter(dbStream)
                    dbWriter.Write("QUOUSERMAPS35")
                    dbWriter.Write(UserMaps.Count)
                    For Each Map As cUserMap In UserMaps
                        Map.Save(dbWriter)
                    Next
                End Using
            End Using
        Catch ex As Exception
            LogError(Script.ModuleName, Script.FunctionName, "cPublic", "SaveUserMaps", "", ex.Message, "", False)
        End Try
    End Sub

    ''' <summary>Releases the user maps' images and empties the list.</summary>
    Public Sub UnloadUserMaps()
        For Each Map As cUserMap In UserMaps
            Map.Dispose()
        Next
        UserMaps.Clear()
    End Sub

End Class
