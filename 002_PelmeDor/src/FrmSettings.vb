' A settings dialog that copies the shared configuration object into its controls when it loads,
' writes the controls back and saves when Save is clicked, and then closes with an OK result. The
' two folder buttons first put the typed server, port, login and password into the same shared
' object and then open a folder picker, so those entries stay in memory even if Save is never
' clicked. The provider buttons fill in server and port after a yes/no question. The test button
' opens the global IMAP client with the shared configuration, shows its TLS and capability
' details, and then disconnects.
Imports PrileRa
Imports PelmeDor2

Public Class FrmSettings


    'Načtení formuláře
    Private Sub FrmSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'načtení hodnot ffpřmuláře
            With PublicVars.cfgXML.xml

                txIMAPserver.Text = .IMAP.server
                txIMAPport.Text = .IMAP.port
                ChBoxImapLogger.Checked = .IMAP.Logger

                txIMAPlogin.Text = .IMAP.userDecrypt
                txIMAPpass.Text = .IMAP.passDecrypt
                txIMAPfolder.Text = .IMAP.folder
                txIMAPfolderOut.Text = .IMAP.folderOut
                txIMAPaddressOut.Text = .IMAP.addressOut

                Me.ChBoxAutoLogin.Checked = .AutoLogin
                Me.NumUDAutoLoginTime.Value = .AutoLoginTime
                Me.ChBoxAutoUncheckEmbeddedAttach.Checked = .AutoUncheckEmbeddedAttach

                Me.ChBoxDefaultValueFLAGREAD.Checked = .DefaultValueFLAGREAD
                Me.ChBoxComboZakazkaSourceHotovo.Checked = .ComboZakazkaSourceHotovo

                Me.ChBoxMsgboxKonDoplneniEmail.Checked = .MsgboxKonDoplneniEmail

                ' Only the values 1 and 3 select a radio button; any other stored value leaves
                ' both buttons as the designer set them.
                Select Case .oMailItemOutOrIn
                    Case 1
                        Me.RadioGroupBoxoMailItemOutOrIn_v1.Checked = True
                    Case 3
                        Me.RadioGroupBoxoMailItemOutOrIn_v3.Checked = True
                End Select
                Me.ChBoxFindKontaktPlatnost.Checked = .FindKontaktPlatnost
                Me.ChBoxImapSelectOpen.Checked = .IMAP.SelectOpen

            End With

            ' The group that does not apply to the current main mode is disabled so that it cannot
            ' be edited.
            Select Case globalMainMode
                Case EnumMainMode.Outlook
                    GroupBox2.Enabled = False
                Case EnumMainMode.IMAP
                    GroupBoxoMailItemOutOrIn.Enabled = False
            End Select


        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try

    End Sub
    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click
        Try
            'uložení do cfg
            With PublicVars.cfgXML.xml

                .IMAP.server = txIMAPserver.Text
                ' CInt throws on a port that is not a number. The catch then reports it, nothing
                ' is saved and the dialog stays open, but the server field assigned just before
                ' has already changed in memory.
                .IMAP.port = CInt(txIMAPport.Text)
                .IMAP.Logger = ChBoxImapLogger.Checked
                .IMAP.userDecrypt = txIMAPlogin.Text
                .IMAP.passDecrypt = txIMAPpass.Text

                ' An empty folder falls back to INBOX, and the text box is updated too, so the
                ' user sees the value that was stored.
                If String.IsNullOrEmpty(txIMAPfolder.Text) Then txIMAPfolder.Text = "INBOX"
                .IMAP.folder = txIMAPfolder.Text

                .IMAP.folderOut = txIMAPfolderOut.Text
                .IMAP.addressOut = txIMAPaddressOut.Text

                .AutoLogin = Me.ChBoxAutoLogin.Checked
                .AutoLoginTime = Convert.ToInt32(Me.NumUDAutoLoginTime.Value)
                .AutoUncheckEmbeddedAttach = Me.ChBoxAutoUncheckEmbeddedAttach.Checked
                .DefaultValueFLAGREAD = Me.ChBoxDefaultValueFLAGREAD.Checked
                .ComboZakazkaSourceHotovo = Me.ChBoxComboZakazkaSourceHotovo.Checked
                .MsgboxKonDoplneniEmail = Me.ChBoxMsgboxKonDoplneniEmail.Checked

                ' If neither radio button is checked, the stored value is left unchanged.
                If Me.RadioGroupBoxoMailItemOutOrIn_v1.Checked Then .oMailItemOutOrIn = 1
                If Me.RadioGroupBoxoMailItemOutOrIn_v3.Checked Then .oMailItemOutOrIn = 3

                .FindKontaktPlatnost = Me.ChBoxFindKontaktPlatnost.Checked
                .IMAP.SelectOpen = Me.ChBoxImapSelectOpen.Checked

            End With
            ' Saving happens only after every field is assigned, and DialogResult is set only when
            ' no exception occurred, so a failed save keeps the dialog open.
            PublicVars.cfgXML.Save() 'uložení cfg

            'zavření
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try


    End Sub

    Private Sub btnIMAPfolderSet_Click(sender As Object, e As EventArgs) Handles btnIMAPfolderSet.Click
        Try
            'načtení aktuálne nastavení
            With PublicVars.cfgXML.xml

                ' The picker is created without arguments, so the current connection entries are
                ' placed in the shared configuration before it opens.
                .IMAP.server = txIMAPserver.Text
                .IMAP.port = CInt(txIMAPport.Text)

                .IMAP.userDecrypt = txIMAPlogin.Text
                .IMAP.passDecrypt = txIMAPpass.Text
            End With

            Dim lFrm As New FrmIMAPselectFolder
            lFrm.ShowDialog()

            ' Tag is read however the picker was closed, so whatever it holds replaces the folder
            ' text.
            txIMAPfolder.Text = CStr(lFrm.Tag)
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            lFrm.Dispose()

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try

    End Sub

    Private Sub btnIMAPfolderOutSet_Click(sender As Object, e As EventArgs) Handles btnIMAPfolderOutSet.Click
        Try
            'načtení aktuálne nastavení
            With PublicVars.cfgXML.xml

                .IMAP.server = txIMAPserver.Text
                .IMAP.port = CInt(txIMAPport.Text)
                .IMAP.userDecrypt = txIMAPlogin.Text
                .IMAP.passDecrypt = txIMAPpass.Text
            End With

            Dim lFrm As New FrmIMAPselectFolder
            lFrm.ShowDialog()

            ' This works the same way as the input folder button, but it fills the output folder
            ' field.
            txIMAPfolderOut.Text = CStr(lFrm.Tag)
            lFrm.Dispose()

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub

    ''' <summary>
    ''' Clearing this leaves the output folder empty, and Save stores it that way.
    ''' </summary>
    Private Sub btnIMAPfolderOutDel_Click(sender As Object, e As EventArgs) Handles btnIMAPfolderOutDel.Click
        txIMAPfolderOut.Text = String.Empty

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ImapHelp("gmail")
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ImapHelp("365")
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ImapHelp("seznam")
    End Sub

    ''' <summary>
    ''' The confirmation is asked before the provider is checked, so an unknown provider name still
    ''' asks and then changes nothing.
    ''' </summary>
    Private Sub ImapHelp(provider As String)
        'varování
        If MsgBox("Změnit nastavení?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "BRADATO Mail Icon") = MsgBoxResult.No Then
            Exit Sub
        End If

        Select Case provider
            Case "gmail"
                txIMAPserver.Text = "imap.gmail.com"
                txIMAPport.Text = "993"
            Case "365"
                'Office365
                txIMAPserver.Text = "outlook.office365.com"
                txIMAPport.Text = "993"
            Case "seznam"
                'https://o.seznam.cz/pristupy-k-posite/jak-nastavit-cteni-posty-z-cizich-uctu/
                txIMAPserver.Text = "imap.seznam.cz"
                txIMAPport.Text = "993"
            Case Else

        End Select

    End Sub

    Private Sub btnIMAPtests_Click(sender As Object, e As EventArgs) Handles btnIMAPtests.Click

        Try
            ' This uses the stored configuration, not the text boxes, so unsaved edits are only
            ' used if a folder button has already copied them in.
            GlobalImapClient.OpenConnection(PublicVars.cfgXML, True)

            MessageBox.Show(GlobalImapClient.PrintSslConnectionInfo(), "SslConnectionInfo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            MessageBox.Show(GlobalImapClient.Capabilities(), "Capabilities", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        Finally
            ' The disconnect runs whether the test succeeded or failed.
            GlobalImapClient.client.Disconnect(True)
        End Try

    End Sub
End Class
