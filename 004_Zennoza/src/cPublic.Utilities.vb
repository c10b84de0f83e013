' Shared helpers for cPublic: converting between colours, fonts, booleans and their
' comma-separated string forms, clipboard copying of map coordinates, file writing and deletion,
' unique file naming, rounding to a step, Base64 image loading, a reversible numeric string
' encoding and finding the removable-drive Quo folder. Most helpers catch their own exceptions,
' report them through LogError with the current script and method names plus the offending input,
' and return a fallback value instead of throwing. ColorToRgbString/RgbStringToColor and
' FontToString/StringToFont are meant as round-trip pairs, as are
' StringValueEncrypt/StringValueDecrypt.
Imports DravaRex
Imports DravaRex.Connection
Imports DravaRex.SQLCommand

Imports System.IO
Imports Zennoza.frmMain
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.Web

Imports DravaRex.Common
Imports DravaRex.General
Imports VeldaRix
Imports QuareRo.Converter

Partial Public Class cPublic


    ''' <summary>
    ''' Backs GetRandomNumber; Random.Next treats its upper bound as exclusive.
    ''' </summary>
    Private Random As Random




    Public Function ConvertToBoolean(ByVal Value As String, Optional ByVal DefaultValue As Boolean = False) As Boolean
        ' CBool accepts "True"/"False" (any case) and numeric strings, where any nonzero number
        ' gives True; anything else throws and falls through to DefaultValue.
        Try
            Return CBool(Value)
        Catch ex As Exception
            LogError(Script.ClassName, Script.ActualSubName, "cPublic", "ConvertToBoolean", "General", ex.Message, Value, False)
        End Try

        Return DefaultValue
    End Function

    Public Function CopyCoordinateToClipboard(ByVal sX As String, ByVal sY As String) As Boolean
        Try
            ' With an empty sY only sX is copied, so a single preformatted value can be placed
            ' without a trailing comma.
            If sY <> "" Then
                ' Passing True keeps the text on the clipboard after the application exits.
                Clipboard.SetDataObject(sX & ", " & sY, True)
            Else
                Clipboard.SetDataObject(sX, True)
            End If

            Return True
        Catch ex As Exception
            LogError(Script.ClassName, Script.ActualSubName, "cPublic", "CopyCoordinateToClipboard", "General", ex.Message, sX & "," & sY, False)
            Return False
        End Try
    End Function

    Public Function CopyMouseDownCoordinateToClipboard() As Boolean
        Dim X As Double
        Dim Y As Double
        Dim sX As String = ""
        Dim sY As String = ""

        ' The mouse-down pixel is first mapped into the map's coordinate system, then formatted
        ' into display-system strings, so the clipboard gets what the user sees rather than
        ' internal units.
        MapScreenPixToXY(MouseInfo.DownXpix, MouseInfo.DownYpix, X, Y)
        WorldConverter.DisplayConvert(MapScreen.CrdSysId, MapScreen.DisplayCrdSysId, X, Y, sX, sY)
        Return CopyCoordinateToClipboard(sX, sY)
    End Function

    Public Function ColorToRgbString(ByVal Value As Color) As String
        Return Value.R.ToString & "," & Value.G.ToString & "," & Value.B.ToString
    End Function

    Public Function RgbStringToColor(ByVal Value As String) As Color
        Try
            Dim Temp() As String = Split(Value, ",", -1, CompareMethod.Text)

            ' Val yields 0 for non-numeric parts, so "a,10,20" becomes (0,10,20); fewer than three
            ' parts or a channel outside 0-255 throws and returns Black.
            Return Color.FromArgb(CInt(Val(Temp(0))), CInt(Val(Temp(1))), CInt(Val(Temp(2))))
        Catch ex As Exception
            LogError(Script.ClassName, Script.ActualSubName, "cPublic", "RgbStringToColor", "General", ex.Message, Value, False)
            Return System.Drawing.Color.Black
        End Try
    End Function

    Public Function UncompressToFolderEx(ByVal ZipPath As String, ByVal UnzipPath As String, ByRef ErrEx As Exception) As Boolean
        ' On failure ErrEx carries Zip.LastError so callers can report the cause; on success it is
        ' cleared to Nothing.
        If Zip.UnZip(ZipPath, UnzipPath) Then
            ErrEx = Nothing
            Return True
        Else
            ErrEx = Zip.LastError
            Return False
        End If
    End Function

    Public Function FontToString(ByVal f As Font) As String
        Dim FontName As String = f.Name
        ' Forcing a period keeps the size readable by Val in StringToFont, which only recognises
        ' "." as a decimal point; e.g. 9,75 on a comma locale becomes "9.75".
        Dim FontSize As String = f.Size.ToString.Replace(DecimalSeparator, ".")
        ' The style is stored as its integer flag value, so Bold|Italic round-trips as 3.
        Dim FontStyle As Integer = f.Style
        Return FontName & "," & FontSize & "," & FontStyle.ToString
    End Function

    Public Function StringToFont(ByVal Value As String) As Font
        Try
            Dim Temp() As String = Split(Value, ",", -1, CompareMethod.Text)

            Dim FontName As String = Temp(0)
            Dim FontSize As Single = CSng(Val(Temp(1)))
            Dim FontStyle As FontStyle = CType(CInt(Val(Temp(2))), FontStyle)

            Return New Font(FontName, FontSize, FontStyle)
        Catch ex As Exception
            LogError(Script.ClassName, Script.ActualSubName, "cPublic", "StringToFont", "General", ex.Message, Value, False)
            ' A malformed string falls back to the main form's font rather than returning Nothing.
            Return My.Forms.frmMain.Font
        End Try
    End Function

    Public Function NameToFileName(ByVal Value As String) As String
        Try
            ' Strips rather than replaces invalid characters, so on Windows "a/b:c" becomes "abc".
            For Each ch As Char In Path.GetInvalidFileNameChars
                Value = Value.Replace(CStr(ch), "")
            Next

            Return Value
        Catch ex As Exception
            LogError(Script.ClassName, Script.ActualSubName, "cPublic", "NameToFileName", "General", ex.Message, Value, False)
            Return Value
        End Try
    End Function

    Public Function DeleteFile(ByVal Path As String) As Boolean
        Try
            If System.IO.File.Exists(Path) Then
                System.IO.File.Delete(Path)
            End If

            ' A missing file also counts as success; False only means deletion itself failed.
            Return True
        Catch ex As Exception
            LogError(Script.ClassName, Script.ActualSubName, "cPublic", "DeleteFile", "General", ex.Message, Path, False)
            Return False
        End Try
    End Function

    Public Function ByteArrayToFile(ByVal Path As String, ByVal ByteArray As Byte()) As Boolean
        Try
            ' FileMode.Create overwrites and truncates an existing file; FileShare.Read lets other
            ' readers open it while writing.
            Using Stream As New System.IO.FileStream(Path, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.Read)

                Stream.Write(ByteArray, 0, ByteArray.Length)
                Stream.Flush()
                Stream.Close()
                Stream.Dispose()
            End Using

            Return True
        Catch ex As Exception
            LogError(Script.ClassName, Script.ActualSubName, "cPublic", "ByteArrayToFile", "General", ex.Message, Path, False)
            Return False
        End Try
    End Function

    Public Function PrepareFilePath(ByVal FilePath As String, ByVal FileName As String) As String
        ' FilePath is concatenated directly, so it must already end with a directory separator.
        Dim Path As String = FilePath & FileName

        Dim Idx As Integer = 1
        ' Appends an increasing suffix until the name is free: if "map.png" exists the next try is
        ' "map_2.png", then "map_3.png".
        Do While System.IO.File.Exists(Path)
            Idx += 1
            Path = FilePath & System.IO.Path.GetFileNameWithoutExtension(FileName) & "_" & Idx.ToString & System.IO.Path.GetExtension(FileName)
        Loop

        Return Path
    End Function

    Public Function RoundNumberDown(ByVal Value As Double, ByVal RoundValue As Double) As Double
        ' Floors to the step and then subtracts one more step: 17 with step 5 gives 15 - 5 = 10,
        ' and an exact 15 also gives 10; a step of zero yields NaN.
        Return (Math.Floor(Value / RoundValue) * RoundValue) - RoundValue
    End Function

    Public Function RoundNumberUp(ByVal Value As Double, ByVal RoundValue As Double) As Double
        ' Floors to the step and adds one: 17 with step 5 gives 15 + 5 = 20, and an exact 15 also
        ' gives 20.
        Return (Math.Floor(Value / RoundValue) * RoundValue) + RoundValue
    End Function

    Public Function Base64ToImage(ByVal Base64String As String) As Image
        Try
            ' Invalid Base64 throws FormatException here, which is logged and returns Nothing.
            Dim Data As Byte() = Convert.FromBase64String(Base64String)
            Dim Stream As New IO.MemoryStream(Data, 0, Data.Length)

            Stream.Write(Data, 0, Data.Length)

            Dim Result As Image = Image.FromStream(Stream)

            Return Result

        Catch ex As Exception
            LogError(Script.ClassName, Script.ActualSubName, "cPublic", "Base64ToImage", "General", ex.Message, Base64String, False)
            Return Nothing
        End Try
    End Function

    Public Function StringValueEncrypt(ByVal Value As String) As String
        Dim Result As String = ""

        For Each ch As Char In Value.ToCharArray
            ' Each character becomes its code plus 327, zero-padded to five digits: "A" (65)
            ' becomes "00392"; the largest code 65535 gives 65862, which still fits five digits.
            Result &= (AscW(ch) + 327).ToString.PadLeft(5, "0"c)
        Next

        Return Result
    End Function

    Public Function StringValueDecrypt(ByVal Value As String) As String
        Dim Result As String = ""

        ' Reads fixed five-digit groups, so Value's length must be a multiple of five or Substring
        ' throws; this method has no handler of its own.
        For x As Integer = 0 To Value.Length - 1 Step 5
            Result &= ChrW(CInt(Val(Value.Substring(x, 5)) - 327))
        Next

        Return Result
    End Function

    Public Function GetRandomNumber(ByVal MinVal As Integer, ByVal MaxVal As Integer) As Integer
        Return Random.Next(MinVal, MaxVal)
    End Function

    Public Function GetQuoMobileXTPath() As String
        Dim Drives() As String = Nothing

        Try
            ' Drive roots come back in the form "E:\", which the path concatenations below rely
            ' on.
            Drives = IO.Directory.GetLogicalDrives
        Catch ex As Exception
            LogError(Script.ClassName, Script.ActualSubName, "cPublic", "GetQuoMobileXTPath", "General", ex.Message, "", False)
            Return ""
        End Try

        If Drives Is Nothing Then
            LogError(Script.ClassName, Script.ActualSubName, "cPublic", "GetQuoMobileXTPath", "General", "Drives is Nothing", "", False)
            Return ""
        ElseIf Drives.Length < 1 Then
            LogError(Script.ClassName, Script.ActualSubName, "cPublic", "GetQuoMobileXTPath", "General", "No drives found", "", False)
            Return ""
        Else

            Try
                For x As Integer = 0 To Drives.Length - 1
                    Dim DriveInfo As IO.DriveInfo = Nothing

                    Try
                        ' A drive whose DriveInfo cannot be built is silently skipped rather than
                        ' aborting the scan.
                        DriveInfo = New IO.DriveInfo(Drives(x))
                    Catch ex As Exception

                    End Try

                    If DriveInfo IsNot Nothing Then
                        If DriveInfo.DriveType = IO.DriveType.Removable Then
                            ' The first removable drive holding a Quo\Settings folder wins,
                            ' returning e.g. "E:\Quo\"; later drives are not checked.
                            If IO.Directory.Exists(Drives(x) & "Quo\Settings") Then
                                Return Drives(x) & "Quo\"
                            End If
                        End If
                    End If
                Next

            Catch ex As Exception
                LogError(Script.ClassName, Script.ActualSubName, "cPublic", "GetQuoMobileXTPath", "General", ex.Message, "", False)
                Return ""
            End Try

        End If

        ' Reached when no removable drive matches, so callers must treat "" as not found.
        Return ""
    End Function

    Public Function GetQuoMobileXTRootPath() As String
        ' Removing "\Quo\" turns "E:\Quo\" into "E:"; when no drive is found the empty string
        ' passes through unchanged.
        Return GetQuoMobileXTPath.Replace("\Quo\", "")
    End Function


End Class
