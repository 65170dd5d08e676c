' Lists recent messages from the configured IMAP folder and passes a double-clicked one to an
' export dialog. Load prepares the list and hides the login form, and Shown then fills the list
' through MailReload. MailReload connects through the shared GlobalImapClient, selects the folder
' from cfgXML and adds one row per message summary, keeping the message index in the row's Tag. A
' double-click reads that Tag, fetches the message into the shared OneMailImap, runs mailLoad and,
' if it succeeds, strikes the row through and opens FrmExportEmail. LoadingShow shows or hides a
' centred overlay label around these steps.
Option Strict Off
Imports PelmeDor2
Imports MimeKit
Imports MailKit
Imports PrileRa

Public Class FrmIMAPselectMail
    Private Sub FrmIMAPselectMail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ListView1.FullRowSelect = True
            ListView1.GridLines = True
            Label2.Text = "/" & cfgXML.xml.IMAP.folder
            LoadingShow(True)
            Application.OpenForms("FrmLogin").Visible = False
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "BRADATO Mail Icon")
        End Try
    End Sub

    Private Sub FrmIMAPselectMail_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            MailReload()

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "BRADATO Mail Icon")
        End Try
    End Sub

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        Try
            ' Option Strict Off lets the Object Tag convert implicitly to String here. With no
            ' selected row, SelectedItems(0) throws and the Catch below reports it.
            Dim mailIndex As String = ListView1.SelectedItems(0).Tag
            Dim index As Short = ListView1.SelectedItems(0).Index
            ' Strikeout is set on a row only after it has been processed, so it asks for
            ' confirmation before processing that message again. Reloading clears the list, which
            ' removes these marks.
            If ListView1.SelectedItems(0).Font.Strikeout Then
                If MsgBox("Tento email již byl zpracován. Načíst znovu?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "BRADATO Mail Icon") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            ' MailReload leaves an empty Tag on rows whose sender is missing.
            If String.IsNullOrEmpty(mailIndex) Then
                MsgBox("Tento email nelze zpracovat!", MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
                Exit Sub
            End If
            LoadingShow(True)
            ' The message is stored in OneMailImap before mailLoad runs.
            OneMailImap = GlobalImapClient.GetMessage(CInt(mailIndex))
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()
            With New mailLoad
                If Not (.forIMAP) Then
                    Throw New Exception("Chyba při načítání emailu.")
                End If
            End With

            ListView1.Items(index).Font = New Font(ListView1.Font, FontStyle.Strikeout)
            ListView1.Items(index).ForeColor = Color.Gray

            With New FrmExportEmail
                .ShowDialog()
            End With
            Me.Cursor = Cursors.Default

            ' When SelectOpen is false, the dialog closes after one export. Otherwise it stays
            ' open so another message can be chosen.
            If Not (cfgXML.xml.IMAP.SelectOpen) Then
                Me.DialogResult = DialogResult.OK
            End If
            LoadingShow(False)

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            LoadingShow(False)
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub

    Private Sub ButtonReload_Click(sender As Object, e As EventArgs) Handles ButtonReload.Click
        MailReload()
    End Sub

    Private Sub MailReload()
        Dim MailCountReadToShow As Integer = 50
        Try
            LoadingShow(True)
            ListView1.Items.Clear()
            Application.DoEvents()
            If Not (GlobalImapClient.OpenConnection(cfgXML, False)) Then
                Throw New OperationCanceledException("IMAP není připojen.")
            End If
            Dim folder As String = cfgXML.xml.IMAP.folder
            GlobalImapClient.SelectMailbox(folder)
            Application.DoEvents()
            Dim allCount As Long = GlobalImapClient.GetMessageCount

            If allCount = 0 Then
                Label1.Text = "žádná nová pošta  /  0 - 0 z 0"
                MailCountReadToShow = 0
            Else
                ' With 120 messages, this reads "70 - 120 z 120". With 30 messages, 30 - 50 is
                ' negative, so the lower bound becomes 1.
                Label1.Text = IIf(allCount - MailCountReadToShow < 0, 1, allCount - MailCountReadToShow) & " - " & allCount & " z " & allCount
                ' With 30 messages, the count drops from 50 to 29 before GetMessages is called.
                If MailCountReadToShow > allCount Then MailCountReadToShow = allCount - 1
            End If
            Dim messages As IList(Of IMessageSummary) = GlobalImapClient.GetMessages(0, MailCountReadToShow)
            ' Rows are ordered newest first by date, not by server order.
            For Each summary In messages.OrderByDescending(Function(x) x.Date)
                Dim row As New ListViewItem(String.Empty)
                row.Text = summary.Date.ToString("dd.MM.yyyy HH:mm:ss")
                ' The index stored here is the value GetMessage receives on double-click.
                row.Tag = summary.Index
                If summary.Envelope.From IsNot Nothing Then
                    row.SubItems.Add(summary.Envelope.From.ToString)
                Else
                    row.SubItems.Add(String.Empty)
                    row.Tag = String.Empty
                End If

                row.SubItems.Add(summary.NormalizedSubject)
                ListView1.Items.Add(row)
            Next
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "BRADATO Mail Icon")
        End Try
        LoadingShow(False)
    End Sub

    Private Sub LoadingShow(flag As Boolean)
        Try
            If flag = False Then
                LLoading.Visible = False
            Else
                LLoading.AutoSize = True
                LLoading.BackColor = Color.FromArgb(128, 230, 230, 230)
                LLoading.Padding = New Padding(80, 20, 80, 20)
                ' The label is centred on the form after AutoSize and padding have set its size.
                LLoading.Top = (Me.Height / 2) - (LLoading.Height / 2)
                LLoading.Left = (Me.Width / 2) - (LLoading.Width / 2)
                LLoading.Visible = True
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "BRADATO Mail Icon")
        End Try
    End Sub
End Class
