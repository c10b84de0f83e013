Partial Public Class cPublic

  ' Application

  ' Administrator

  ' Redirect

  ' Holds the active script

#Region "Administrator"

  Public Sub CheckNetworkActivationMode()

    'Declare variables
    Dim ActivationtFilePath As String
    Dim LocalFileFolder As String

    'Disable mode
    NetworkActivationMode = False
    NetworkActivationFile = ""
    NetworkActivationStatus = ""

    Try

      'Assign file paths
      ActivationtFilePath = "C:\Quo\Activation.txt"
      LocalFileFolder = ApplicationFolder() & "\Data"

      'Move the activation file to the local folder
      If System.IO.File.Exists(ActivationtFilePath) = True And System.IO.File.Exists(LocalFileFolder) = False Then
        ' The copy runs before the delete, so if the copy throws, the Catch is reached and the
        ' original file stays in place.
        System.IO.File.Copy(ActivationtFilePath, LocalFileFolder) 'Copy the activation file to the local folder
        System.IO.File.Delete(ActivationtFilePath) 'Remove the global activation folder
      End If

      'Read the local activation file
      If System.IO.File.Exists(LocalFileFolder) = True Then

        'Get the network activation folder
        Dim f1 As New System.IO.StreamReader(LocalFileFolder)
        ' The first line is a folder path with or without a trailing backslash, e.g. "S:\Quo\" or
        ' "S:\Quo" both give "S:\Quo\Activation.txt". An empty file makes ReadLine return Nothing,
        ' which throws and is handled by the Catch.
        NetworkActivationFile = f1.ReadLine.TrimEnd("\") & "\Activation.txt" 'Add the activation file name to the path
        f1.Close()
        f1.Dispose()

        'Activate if the activation file exists
        If NetworkActivationFile <> "" Then
          ' The mode is only enabled if the shared activation file can be found when this runs.
          If System.IO.File.Exists(NetworkActivationFile) = True Then
            NetworkActivationMode = True
          End If
        End If

      End If

    Catch ex As Exception

      LogError(Script.MsgTitleMsg, Script.MsgIconError, "cPublic.vb", "CheckNetworkActivationMode", "", ex.Message, "", False)
      ' Reset everything so that a failure part way through never leaves the mode enabled.
      NetworkActivationMode = False
      NetworkActivationFile = ""
      NetworkActivationStatus = ""

    End Try

  End Sub

#End Region

#Region "Folder Redirection"

  Public Sub CheckRedirect()

    'Read a file that contains redirected folders. An older technique for enabling Administrator mode. It can still be used to redirect folders to the Data folder

    'Disable redirection
    RedirectEnabled = False
    RedirectMapsFolder = ""
    RedirectDataFolder = ""
    RedirectPluginsFolder = ""
    RedirectAppDataFolder = ""
    RedirectTempFolder = ""

    Try

      'Declare variables
      Dim RedirectFilePath As String

      'File path
      RedirectFilePath = ApplicationFolder() & "\Data\Redirect.txt"

      'Read redirection file
      If System.IO.File.Exists(RedirectFilePath) = True Then

        'Get redirected folders
        Using f1 As New System.IO.StreamReader(RedirectFilePath)
        ' The file must hold five lines in this fixed order: maps, data, plugins, appdata, temp.
        ' "%APPLICATION%" is replaced by the startup folder, e.g. "%APPLICATION%\Maps" becomes the
        ' startup folder plus "\Maps". A file with fewer lines makes ReadLine return Nothing,
        ' which throws and leaves redirection off.
        RedirectMapsFolder = f1.ReadLine.Replace("%APPLICATION%", ApplicationFolder())
        RedirectDataFolder = f1.ReadLine.Replace("%APPLICATION%", ApplicationFolder())
        RedirectPluginsFolder = f1.ReadLine.Replace("%APPLICATION%", ApplicationFolder())
        RedirectAppDataFolder = f1.ReadLine.Replace("%APPLICATION%", ApplicationFolder())
        RedirectTempFolder = f1.ReadLine.Replace("%APPLICATION%", ApplicationFolder())
        f1.Close()
        f1.Dispose()
        End Using

        'Enable redirection
        RedirectEnabled = True

        'Disable if a path is not specified
        If RedirectMapsFolder = "" Or Not System.IO.Directory.Exists(RedirectMapsFolder) Then RedirectEnabled = False
        ' Every one of the five folders must be given and must already exist. One missing folder
        ' turns off all redirection, not just that folder.
        If RedirectDataFolder = "" Or Not System.IO.Directory.Exists(RedirectDataFolder) Then RedirectEnabled = False
        If RedirectPluginsFolder = "" Or Not System.IO.Directory.Exists(RedirectPluginsFolder) Then RedirectEnabled = False
        If RedirectAppDataFolder = "" Or Not System.IO.Directory.Exists(RedirectAppDataFolder) Then RedirectEnabled = False
        If RedirectTempFolder = "" Or Not System.IO.Directory.Exists(RedirectTempFolder) Then RedirectEnabled = False

      End If

    Catch ex As Exception

      LogError(Script.MsgTitleMsg, Script.MsgIconError, "cPublic.vb", "CheckRedirect", "", ex.Message, "", False)
      ' Reset all paths so a partial read never leaves some folders redirected.
      RedirectEnabled = False
      RedirectMapsFolder = ""
      RedirectDataFolder = ""
      RedirectPluginsFolder = ""
      RedirectAppDataFolder = ""
      RedirectTempFolder = ""

    End Try

  End Sub

#End Region

#Region "Application Folder"

  Public Function ApplicationFolder() As String

    ' StartupPath has no trailing backslash, so callers append "\Data" and similar names.
    Return System.Windows.Forms.Application.StartupPath

  End Function

#End Region

#Region "AppDataFolder"

  Public Sub CleanStart()

    'Cleans the AppData folder

    'Confirm
    Dim Result = System.Windows.Forms.MessageBox.Show("Are you sure you want to clean the application data folder?", Script.MsgTitleMsg + " - Clean Start", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button1)
    ' Any answer other than Yes, including closing the box, cancels.
    If Result <> Windows.Forms.DialogResult.Yes Then Exit Sub

    'Cannot clean the AppData folder if another session is using the database
    If ApplicationLocked() Then Exit Sub

    'Get the AppData folder
    Dim FolderPath As String = ApplicationDataFolder()

    Try

      'Check if the folder exists
      If System.IO.Directory.Exists(FolderPath) Then

        'Erase files
        Dim Files() As String = System.IO.Directory.GetFiles(FolderPath, "*.*")
        For i As Integer = 0 To Files.Length - 1
          Select Case System.IO.Path.GetExtension(Files(i)).ToUpper()
            ' XML files are kept. Every other file in the top level of the folder is deleted, and
            ' subfolders are not touched.
            Case ".XML"
            Case Else
              ' A failure on one file ends the loop, so the remaining files are left in place.
              System.IO.File.Delete(Files(i))
          End Select
        Next

      End If

    Catch ex As Exception

      System.Windows.Forms.MessageBox.Show(ex.Message, Script.MsgTitleMsg + " - Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)

    End Try

  End Sub

  Public Sub ClearApplicationDataFiles(ByVal Source As String)

    'Get folder
    Dim MyAppDataDirectory As String = ApplicationDataFolder()

    'Clean folder
    Try

      'Check if the folder exists
      If System.IO.Directory.Exists(MyAppDataDirectory) Then

        'Erase files
        Dim Files() As String = System.IO.Directory.GetFiles(MyAppDataDirectory, "*.*")
        For i As Integer = 0 To Files.Length - 1
          Select Case System.IO.Path.GetFileName(Files(i)).ToUpper()
            ' The name is upper-cased, so matching ignores case. Only these named files are
            ' removed.
            Case "ZENNOZA.DB", "CUSTOM.DB", "GEODETIC.DB", "GEODETIF.DB", "GEODETM.DB", "GEODETO.DB", "LICENCE.XML", "INSTALLATION.XML", "TEMP.DB", "SAFETY.XML", "UPDATE.DB", "ANALYTICS.DB", "SYSTEM.NUMERIC.TXT", "SYSTEM.CHARACTER.TXT", "SYSTEM.ORIGIN.TXT", "SYSTEM.TIMESTAMP.TXT"
              ' Each file has its own Try, so one locked file shows a message but the rest are
              ' still deleted.
              Try
                System.IO.File.Delete(Files(i))
              Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message & " Could not delete the file: " & Files(i), Script.MsgTitleMsg + " (" + Source + ")", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
              End Try
          End Select
        Next

      End If

    Catch ex As Exception

      System.Windows.Forms.MessageBox.Show(ex.Message, Script.MsgTitleMsg + " (" + Source + ")", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)

    End Try

  End Sub

  Public Sub Restart()

    'Restart

    'Create the restart file
    If Not CreateRestartFile() Then Exit Sub
    ' Set only after the marker file is written. If writing fails, there is no restart and the
    ' flag is left as it was.
    ApplicationRestarting = True

    'Restart the application
    System.Windows.Forms.Application.Restart()

  End Sub

  ''' <summary>
  ''' Administrator mode takes priority over redirection, and redirection over the default. The
  ''' trailing backslash is trimmed so callers can append "\name", e.g. "D:\Data\" becomes
  ''' "D:\Data".
  ''' </summary>
  Public Function ApplicationDataFolder() As String

    'Administrator mode
    If AdministratorMode = True And AdministratorAppDataFolder <> "" Then Return AdministratorAppDataFolder.TrimEnd("\")

    'Folder redirection
    If RedirectEnabled = True And RedirectAppDataFolder <> "" Then Return RedirectAppDataFolder.TrimEnd("\")

    'default
    Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\" + Script.ApplicationDataFolder

  End Function

  ''' <summary>
  ''' Ignores administrator mode and redirection.
  ''' </summary>
  Public Function ApplicationDataFolderRoot() As String

    'Return application data folder, ignoring redirection and administrative settings

    'Returns the application data folder
    Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

  End Function

  ''' <summary>
  ''' The result always ends with a single backslash, like GetTempPath, e.g. "D:\Temp\\" becomes
  ''' "D:\Temp\".
  ''' </summary>
  Public Function TemporaryFolder() As String

    'Redirection
    If RedirectEnabled = True And RedirectTempFolder <> "" Then Return RedirectTempFolder.TrimEnd("\") & "\"

    'Return the .Net temporary folder
    Return System.IO.Path.GetTempPath

  End Function

#End Region

#Region "Documents Folder"

  Public Function DocumentsFolder() As String

    Return Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\" + Script.ApplicationDataFolder

  End Function

  Public Function DocumentsFolderRoot() As String

    Return Environment.GetFolderPath(Environment.SpecialFolder.Personal)

  End Function

#End Region

#Region "Public Data Folder"

  Public Function CommonApplicationDataFolder() As String

    Return System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)

  End Function

#End Region

#Region "Forms"

  Public Function GetMainForm() As System.Windows.Forms.Form

    Return My.Forms.frmMain

  End Function

  Public Function GetMapPicBox() As System.Windows.Forms.PictureBox

    Return My.Forms.frmMain.picMap

  End Function

#End Region

#Region "Lock File"

  Function CreateRestartFile() As Boolean

    'Indicates that the application is restarting
 
    'Declare variables
    Dim RestartFilePath As String = ""

    'get folder
    Try
      ' The marker follows the same administrator and redirect settings as ApplicationDataFolder.
      RestartFilePath = ApplicationDataFolder() & "\Restart.data"
    Catch ex As Exception
      LogError(Script.MsgTitleMsg, Script.MsgIconError, "cPublic.vb", "CreateRestartFile", "", ex.Message, RestartFilePath, False)
      Return False
    End Try

    'Delete existing file
    Try
      ' A failed delete is ignored because the writer below opens with append off and overwrites
      ' the file anyway.
      If System.IO.File.Exists(RestartFilePath) Then System.IO.File.Delete(RestartFilePath)
    Catch ex As Exception
    End Try

    'Create the restart file
    Try

      Dim Sreader As System.IO.TextWriter = New System.IO.StreamWriter(RestartFilePath, False)

      ' The file holds only this fixed text.
      Sreader.Write("Zennoza")
      Sreader.Flush()
      Sreader.Close()

      'Success
      Return True

    Catch ex As Exception
      LogError(Script.MsgTitleMsg, Script.MsgIconWarning, "cPublic.vb", "CreateRestartFile", "Could not create the restart file.", ex.Message, "", False)
    End Try

    'Must have failed
    Return False

  End Function

#End Region

End Class
