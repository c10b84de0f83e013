''' <summary>
''' Exports a list of project objects to a UTF-8 delimited text file chosen by the caller. Init must
''' run first: it stores the objects and path and sets the form's captions from language lookups.
''' Finish calls FinishExport, which takes the delimiter from the radio buttons, creates the file
''' and optionally writes a header line. It then hands each object, by its runtime type name, to
''' that object's own export routine while advancing the shared progress bar, and finally restores
''' the toolbar and cursor. The form closes only when the export reports success.
''' </summary>
Public Class frmExportTextDelimited

    ''' <summary>
    ''' Set only by Init; FinishExport reads Count before any check, so Init has to run before
    ''' Finish is clicked.
    ''' </summary>
    Private mProjectObjects As ArrayList = Nothing
    ''' <summary>
    ''' The file name part feeds the window title, and FileMode.Create overwrites any existing file
    ''' at this path.
    ''' </summary>
    Private mDestinationFile As String = ""

    Public Sub New()
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub ActivateLanguageSupport()
        ' The title takes only the file name of the destination, so Init assigns mDestinationFile
        ' before calling this.
        Me.Text = goPublic.GetLanguageValue(444, IO.Path.GetFileName(mDestinationFile))
        Me.btnFinish.Text = goPublic.GetLanguageValue(400)
        Me.btnCancel.Text = goPublic.GetLanguageValue(374)
        Me.gbDelimiterExportOptions.Text = goPublic.GetLanguageValue(414)
        Me.rbD1.Text = goPublic.GetLanguageValue(403)
        Me.rbD2.Text = goPublic.GetLanguageValue(404)
        Me.rbD3.Text = goPublic.GetLanguageValue(405)
        Me.rbD4.Text = goPublic.GetLanguageValue(406)
        Me.rbD5.Text = goPublic.GetLanguageValue(407)
        Me.chkHeader.Text = goPublic.GetLanguageValue(408)

    End Sub

    Public Sub Init(ByVal ProjectObjects As ArrayList, ByVal DestinationFile As String)
        mProjectObjects = ProjectObjects
        mDestinationFile = DestinationFile
        ActivateLanguageSupport()
    End Sub

    Private Function GetDelimiter() As String
        ' Tab is used when no option is checked. When rbD5 is checked, the typed text is used as
        ' it stands, so it can be several characters long or empty.
        Dim tmp As String = vbTab
        If rbD1.Checked Then tmp = vbTab
        If rbD2.Checked Then tmp = ";"
        If rbD3.Checked Then tmp = ","
        If rbD4.Checked Then tmp = " "
        If rbD5.Checked Then tmp = txtOther.Text
        Return tmp
    End Function

    Private Function FinishExport() As Boolean
        frmMain.Cursor = Cursors.WaitCursor

        'uppdatera verktygsraden med info om åtgärden
        goPublic.SetInfoText(goPublic.GetLanguageValue(434))
        ' The maximum is Count - 1 because the loop assigns the index i to the bar. For example, 5
        ' objects give a range of 0 to 4.
        goPublic.SetProgressBar(0, mProjectObjects.Count - 1)

        Dim tmpResult As Boolean = False

        Dim tmpDelimiter As String = GetDelimiter()
        ' This can only happen when rbD5 is checked and txtOther is empty. The result stays False,
        ' so the form stays open for correction.
        If tmpDelimiter = "" Then
            MessageBox.Show(goPublic.GetLanguageValue(445), goPublic.Script.Script & goPublic.GetLanguageValue(436), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            tmpResult = False

        Else
            Dim fs As IO.FileStream = Nothing
            Dim swa As IO.StreamWriter = Nothing
            Try
                fs = New IO.FileStream(mDestinationFile, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                swa = New IO.StreamWriter(fs, System.Text.Encoding.UTF8)
                swa.AutoFlush = True

            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Script, goPublic.Script.SubName, "frmExportTextDelimited", "FinishExport", "Create file", ex.Message, "", True)
                tmpResult = False
                ' Skips all writing but still passes through the progress, info text and cursor
                ' reset below. The result stays False.
                GoTo CloseObjects
            End Try

            ' The header text is chosen from the first object's type only. For example, a list
            ' starting with a cGroup gets header 446 even if layers follow.
            If chkHeader.Checked And mProjectObjects.Count > 0 Then
                'Write Headers
                ' GaussKrugerGermany ; DefinedBy-User ; de-DE-BerlinBonn

                Dim tmpAreaSystem As String = ""
                Dim tmpAreaSystemVariant As String = ""
                ' The lookup key joins the display coordinate system id and the language setting.
                ' For example, id 3 and language "de" give "AreaSystem3-de". The two strings then
                ' fill the first two placeholders of the header text.
                goPublic.GetCoordSysName("AreaSystem" & goPublic.MapScreen.DisplayCrdSysId.ToString & "-" & goPublic.Settings.Language, tmpAreaSystem, tmpAreaSystemVariant)
                Dim tmpLine As String = ""
                Select Case mProjectObjects.Item(0).GetType.Name
                    Case "cGroup"
                        tmpLine = goPublic.GetLanguageValue(446, tmpAreaSystem, tmpAreaSystemVariant, , , , , tmpDelimiter)
                    Case "cLayer"
                        tmpLine = goPublic.GetLanguageValue(447, tmpAreaSystem, tmpAreaSystemVariant, , , , , tmpDelimiter)
                    Case "cPoint"
                        tmpLine = goPublic.GetLanguageValue(449, tmpAreaSystem, tmpAreaSystemVariant, , , , , tmpDelimiter)
                    Case Else
                        tmpLine = goPublic.GetLanguageValue(448, tmpAreaSystem, tmpAreaSystemVariant, , , , , tmpDelimiter)
                End Select

                swa.WriteLine(tmpLine)
            End If

            Dim ocGroup As cGroup = Nothing
            Dim ocLayer As cLayer = Nothing
            Dim ocMapObject As cMapObject = Nothing
            Dim ocPoint As cPoint = Nothing
            For i As Integer = 0 To mProjectObjects.Count - 1
                ' Matching is on the exact type name, so any type not named here falls through to
                ' Case Else and is treated as a cMapObject.
                Select Case mProjectObjects.Item(i).GetType.Name
                    Case "cGroup"
                        ocGroup = mProjectObjects.Item(i)
                        If ocGroup.Copyright < 1 Then ocGroup.ExportDelimitedText(swa, tmpDelimiter)
                    Case "cLayer"
                        ocLayer = mProjectObjects.Item(i)
                        If ocLayer.Copyright < 1 Then ocLayer.ExportDelimitedText(swa, tmpDelimiter, "")

                    Case "cPoint"
                        ocPoint = mProjectObjects.Item(i)
                        swa.WriteLine(ocPoint.ConvertToTextLine(tmpDelimiter))

                    Case Else
                        ocMapObject = mProjectObjects.Item(i)
                        If ocMapObject.IsSegment Then
                            If ocMapObject.Copyright < 1 And ocMapObject.IsGhost = False Then ocMapObject.ExportDelimitedText(swa, tmpDelimiter, "", "", "")
                        Else
                            If ocMapObject.Copyright < 1 And ocMapObject.IsGhost = False Then ocMapObject.ExportDelimitedText(swa, tmpDelimiter, "", "", "")
                        End If
                End Select
                goPublic.Progress.Value = i
            Next
            Try
                ' The writer is closed before its underlying stream. A failure here is only logged
                ' and does not change the result.
                swa.Close()
                swa.Dispose()
                fs.Close()
                fs.Dispose()

            Catch ex As Exception
                goPublic.LogError(goPublic.Script.Script, goPublic.Script.SubName, "frmExportTextDelimited", "FinishExport", "Close file", ex.Message, "", False)
            End Try
            tmpResult = True
        End If

' Reached both after a normal export and from the file-creation failure path.
CloseObjects:

        'anpassa progressbar
        goPublic.SetProgressBar(0, 0, 0, True)
        'återställ verktygsraden om aktiv
        goPublic.SetInfoText("", True)

        frmMain.Cursor = Cursors.Default
        Return tmpResult
    End Function


    Private Sub frmExportDBF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        goPublic.PrepareFixedSizeFormAutoScroll(Me)
    End Sub

    Private Sub frmExportDBF_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes the form without exporting.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub txtOther_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOther.TextChanged
        ' Typing a custom delimiter selects the custom option, so GetDelimiter uses the typed
        ' text.
        rbD5.Checked = True
    End Sub

    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        ' On failure the form stays open so the user can change the options and try again.
        If FinishExport() Then
            Me.Close()

        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
