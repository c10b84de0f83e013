Partial Class frmInstall

    ''' <summary>
    ''' The TYPE_INSTALL_COMPONENTS run: each checked item is copied from its source on this
    ''' machine to its destination (FILE_DELETE items are deleted there instead), with the same
    ''' statuses, cancel request and closing result as Download.
    ''' </summary>
    Public Sub Copy()
        ' Every control change goes through Invoke so that it runs on the thread that owns the
        ' form. Hiding the ControlBox leaves two ways to end the run: the cancel prompt below or
        ' the final Close.
        Invoke(New MethodInvoker(
            Sub()
                Me.Cursor = Cursors.WaitCursor
                Me.ControlBox = False

                ProgressAll.Minimum = 0
                ' The bar counts items and is set to x + 1 after each one. With 3 items it reads
                ' 1, 2, then 3, which is Maximum.
                ProgressAll.Maximum = ScriptData.Count
                ProgressAll.Value = 0
            End Sub))

        Dim Result As DialogResult = Windows.Forms.DialogResult.None
        ' The same variable is reused for the ScriptData items and afterwards for the queued
        ' ProcessData items.
        Dim i As New cScript.sScriptData
        Dim iErrorCount As Integer = 0
        For x As Integer = 0 To ScriptData.Count - 1
            i = ScriptData.Item(x)

            lstResult_UpdateItemStatus(x, Host.GetText(1054), False)
            ' The checks run in order: unchecked items, then deletions, then a missing
            ' destination, then the folder check. An item that fails CheckFileExists gets the same
            ' 1070 status as an unchecked one and is not counted as an error.
            If i.Install = False Then
                lstResult_UpdateItemStatus(x, Host.GetText(1070), False)
            ElseIf i.Action = cScript.FILE_DELETE Then
                Invoke(New MethodInvoker(Sub() lbInfo.Text = Host.GetText(1056, i.Name)))
                Invoke(New MethodInvoker(AddressOf lbInfo.Refresh))
                Try
                    ' A failure in SetFileProperties or in Delete lands in the same catch. Either
                    ' one logs the destination, counts one error and marks the item 1069.
                    SetFileProperties(i.Destination)
                    System.IO.File.Delete(i.Destination)
                    lstResult_UpdateItemStatus(x, Host.GetText(1068), False)
                Catch ex As Exception
                    Host.LogMessage(Host.Info.Name, Host.Info.Version, "frmInstall", "Copy", "Error", ex.Message, i.Destination, False)
                    iErrorCount += 1
                    lstResult_UpdateItemStatus(x, Host.GetText(1069), True)
                End Try
            ElseIf CheckFileExists(i.Destination) = False Then
                lstResult_UpdateItemStatus(x, Host.GetText(1070), False)
            ElseIf CheckDestinationFolder(i.Destination) = False Then
                iErrorCount += 1
                lstResult_UpdateItemStatus(x, Host.GetText(1069), True)
            Else
                Invoke(New MethodInvoker(Sub() lbInfo.Text = Host.GetText(1056, i.Name)))
                Invoke(New MethodInvoker(AddressOf lbInfo.Refresh))
                Try
                    ' Passing True overwrites an existing destination file. Its properties are
                    ' then set with the current time.
                    System.IO.File.Copy(i.Source, i.Destination, True)
                    SetFileProperties(i.Destination, Now())
                    lstResult_UpdateItemStatus(x, Host.GetText(1068), False)
                    ' Only items that copied without error are queued. They are started after the
                    ' whole list has been processed, not at once.
                    If i.Action = cScript.ACTION_RUN_FILE Then
                        ProcessData.Add(i)
                    End If
                Catch ex As Exception
                    Host.LogMessage(Host.Info.Name, Host.Info.Version, "frmInstall", "Copy", "Error", ex.Message, i.Source, False)
                    iErrorCount += 1
                    lstResult_UpdateItemStatus(x, Host.GetText(1069), True)
                End Try
            End If

            ' The cancel request is checked only between items, so the current item always
            ' finishes first. The flag is cleared before asking, so answering No carries on, and a
            ' later request asks again.
            If _bCancelRequest = True Then
                _bCancelRequest = False
                Result = Invoke(New Func(Of DialogResult)(Function() MessageBox.Show(Host.GetText(1061),
                                         Host.Info.Name + Host.GetText(1060), MessageBoxButtons.YesNo, MessageBoxIcon.Question)))
                ' On Yes the sub returns before any queued file runs and before _bInstallRunning
                ' is cleared.
                If Result = Windows.Forms.DialogResult.Yes Then
                    _Result = Windows.Forms.DialogResult.Cancel
                    Invoke(New MethodInvoker(AddressOf Close))
                    Exit Sub
                End If
            End If

            Invoke(New MethodInvoker(Sub() ProgressAll.Value = x + 1))
            Invoke(New MethodInvoker(AddressOf ProgressAll.Refresh))
        Next

        For x As Integer = 0 To ProcessData.Count - 1
            i = ProcessData.Item(x)
            ' Process.Start can return Nothing when no new process is started. WaitForExit makes
            ' the queued files run one after another, and the closing message waits until all of
            ' them have exited.
            Dim p As Process = Process.Start(i.Destination)
            If p IsNot Nothing Then p.WaitForExit()
        Next

        _bInstallRunning = False
        _bCancelRequest = False

        Invoke(New MethodInvoker(
            Sub()
                btnCancel.Enabled = False
                lbInfo.Text = Host.GetText(1071)
                Me.Cursor = Cursors.Default
            End Sub))
        ' A single failed item is enough to make the result Cancel and show warning 1064. Only a
        ' run with no errors gives OK.
        If iErrorCount < 1 Then
            _Result = Windows.Forms.DialogResult.OK
            Invoke(New MethodInvoker(Sub() MessageBox.Show(Host.GetText(1063), Host.Info.Name + Host.GetText(1060), MessageBoxButtons.OK, MessageBoxIcon.Information)))
        Else
            _Result = Windows.Forms.DialogResult.Cancel
            Invoke(New MethodInvoker(Sub() MessageBox.Show(Host.GetText(1064), Host.Info.Name + Host.GetText(1060), MessageBoxButtons.OK, MessageBoxIcon.Warning)))
        End If

        ' Close comes after the message box, because MessageBox.Show blocks inside Invoke until
        ' the user dismisses it.
        Invoke(New MethodInvoker(AddressOf Close))
    End Sub

End Class
