Imports PrileRa

''' <summary>
''' Lists the mailbox folders; a double-click leaves the chosen name in Tag and ends the dialog.
''' </summary>
Public Class FrmIMAPselectFolder
    Private Sub FrmIMAPselectFolder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            If Not (GlobalImapClient.OpenConnection(cfgXML, False)) Then
                Throw New OperationCanceledException("IMAP není připojen.")
            End If

            For Each folder In GlobalImapClient.ListFolders(Nothing)
                ListBox1.Items.Add(folder.ToString)
            Next

            GlobalImapClient.client.Disconnect(True)

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "BRADATO Mail Icon")
        End Try
        ' Outside the Try, so the cursor is restored after a failure too.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles ListBox1.DoubleClick
        If ListBox1.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Me.Tag = ListBox1.SelectedItem.ToString
        ' Ending the dialog by its result hides the form without disposing it, so Tag can still be
        ' read.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
