' Loads one email into the shared PublicVars.GlobalMyMail, either the open Outlook message or a
' MailKit message from IMAP, and mailLoadToForm then copies that data into the export form. Both
' loaders work in the same order. They decide incoming or outgoing, collect the counterpart
' addresses, and build the header and recipient texts with setHeader and setPrijemce. They then
' read body, subject and date and save attachments to a per-machine, per-user temp folder. Errors
' are logged and shown in a message box instead of being raised.
Imports PrileRa
Imports MailKit.Net.Imap
Imports MailKit.Search
Imports MimeKit
Imports System.IO
Imports System.Net.Mail

Public Class mailLoad
    Public Sub New()
        ' Each new mailLoad starts from a fresh globalMail, so the text setHeader and setPrijemce
        ' append with &= builds on that object and not on an earlier message.
        PublicVars.GlobalMyMail = New globalMail
    End Sub
    '--------------------------------------------------------------------------------------------------------------------------------
    '---------------------- nactení emailu Z Outlooku -----------------------------------------------------------------------------------------
    '--------------------------------------------------------------------------------------------------------------------------------
    Public Function forOutlook() As Boolean
        ' Returns True only when the whole load succeeds. Three checks below end the process with
        ' Environment.Exit(0): no message is open, the message has no EntryID because it is still
        ' being written, or the user declines to export again.
        forOutlook = False
        Dim oApp As Microsoft.Office.Interop.Outlook.Application = New Microsoft.Office.Interop.Outlook.Application
        Dim oInsp As Microsoft.Office.Interop.Outlook.Inspector
        Try
            oInsp = oApp.ActiveInspector()
            If IsNothing(oInsp) Then
                MsgBox("Není otevřena žádná zpráva.", MsgBoxStyle.Information, "BRADATO upozornění")
                Environment.Exit(0)
            End If
            OneMailOutlook = oInsp.CurrentItem
            If clsMainFunction.myIsNull(OneMailOutlook.EntryID) Or OneMailOutlook.EntryID = "" Then
                MsgBox("Zprávu není možné exportovat v rozepsaném stavu.", MsgBoxStyle.Information, "BRADATO upozornění")
                Environment.Exit(0)
            End If
            ' A message whose BillingInformation equals its own EntryID counts as already
            ' exported; No is the default button, so pressing Enter also exits.
            If OneMailOutlook.BillingInformation = OneMailOutlook.EntryID Then
                If MsgBox("Zpráva již byla exportována do BRADATO." & vbCrLf & "Chcete přesto pokračovat ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Export zprávy") = MsgBoxResult.No Then
                    Environment.Exit(0)
                End If
            End If
            ' Set before the rest because the date choice further down reads it.
            GlobalMyMail.mailTypeInOut = New mailLoad_Outlook().getMailType(OneMailOutlook)  'zjištění zda jde o příchozí/odchozí email
            Call New mailLoad_Outlook().getEmails()
            '--- plnění globalMyMail
            Call setHeader()
            Call setPrijemce()
            ' Reading Body can throw; instead of failing the load, mailBody_Error is set, and
            ' toForm then shows the HTML body in a disabled box.
            Try
                GlobalMyMail.MailBody = OneMailOutlook.Body
            Catch ex As Exception
                GlobalMyMail.mailBody_Error = True
            End Try
            GlobalMyMail.mailBodyHTML = OneMailOutlook.HTMLBody
            GlobalMyMail.mailSubject = OneMailOutlook.Subject
            ' Incoming mail is dated by when it arrived, outgoing mail by when it was sent.
            If GlobalMyMail.mailTypeInOut = PublicVars.EnumEmailTypeInOut.typeIN Then
                GlobalMyMail.EmailDatSend = OneMailOutlook.ReceivedTime
            Else
                GlobalMyMail.EmailDatSend = OneMailOutlook.SentOn
            End If
            GlobalMyMail.attachPathTmp = getAttachPathTmp()
            Call New mailLoad_Outlook().GetAttachments(GlobalMyMail.attachPathTmp)
            '---
            globalBRADATOSmanIDbyUser = Bradato.GetSmanIDbyUZIV(globalBRADATOLogedUserID)
            forOutlook = True
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, {ex.Message})
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        Finally
            oInsp = Nothing
            oApp = Nothing
        End Try
        Return forOutlook
    End Function
    '--------------------------------------------------------------------------------------------------------------------------------
    '---------------------- nactení emailu z IMAP -------------------------------------------------------------------------------------------
    '--------------------------------------------------------------------------------------------------------------------------------
    Public Function forIMAP() As Boolean
        ' Gives the same outcome as forOutlook, True only on full success, but nothing here asks
        ' the user or ends the process.
        forIMAP = False

        Try
            Dim address As String = cfgXML.xml.IMAP.addressOut
            If Not String.IsNullOrEmpty(address) AndAlso address.Contains(OneMailImap.From.Mailboxes.FirstOrDefault.Address) Then
                GlobalMyMail.mailTypeInOut = PublicVars.EnumEmailTypeInOut.typeOUT
            Else
                GlobalMyMail.mailTypeInOut = PublicVars.EnumEmailTypeInOut.typeIN
            End If

            ' Incoming mail offers only the sender as a contact candidate; outgoing mail offers
            ' every To address and then every Cc address.
            Select Case GlobalMyMail.mailTypeInOut
                Case PublicVars.EnumEmailTypeInOut.typeIN
                    GlobalMyMail.mailEmailAddress.Add(OneMailImap.From.Mailboxes.FirstOrDefault.Address)
                Case PublicVars.EnumEmailTypeInOut.typeOUT
                    For Each recipient As MailAddress In OneMailImap.To.Mailboxes
                        GlobalMyMail.mailEmailAddress.Add(recipient.Address)
                    Next
                    For Each recipient As MailAddress In OneMailImap.Cc.Mailboxes
                        GlobalMyMail.mailEmailAddress.Add(recipient.Address)
                    Next
            End Select
            '--- plnění globalMyMail
            Call setHeader()
            Call setPrijemce()
            ' Plain text wins, and the HTML body is used only when the text body is missing or
            ' empty, so MailBody may then hold markup. The line-end step turns "a\r\nb\nc" into
            ' "a\r\nb\r\nc" without doubling the existing CR, and ?. leaves a body that is still
            ' Nothing as Nothing.
            Try
                GlobalMyMail.MailBody = OneMailImap.TextBody
                If String.IsNullOrEmpty(GlobalMyMail.MailBody) Then
                    GlobalMyMail.MailBody = OneMailImap.HtmlBody
                End If
                ' Line ends become CRLF, as Outlook gives them and as the body filters expect.
                GlobalMyMail.MailBody = GlobalMyMail.MailBody?.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            Catch ex As Exception
                GlobalMyMail.mailBody_Error = True
            End Try
            ' Must be filled before GetAttachments, which looks up each part's Content-ID in this
            ' HTML to mark embedded images.
            GlobalMyMail.mailBodyHTML = OneMailImap.HtmlBody
            GlobalMyMail.mailSubject = OneMailImap.Subject
            ' Only the calendar date is kept and the time becomes midnight, while the Outlook path
            ' keeps the full time.
            GlobalMyMail.EmailDatSend = OneMailImap.Date.Date
            GlobalMyMail.attachPathTmp = getAttachPathTmp()
            Call New mailLoad_IMAP().GetAttachments(GlobalMyMail.attachPathTmp)
            '---
            globalBRADATOSmanIDbyUser = Bradato.GetSmanIDbyUZIV(globalBRADATOLogedUserID)
            forIMAP = True
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, {ex.Message})
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
        Return forIMAP
    End Function
    '--------------------------------------------------------------------------------------------------------------------------------
    '---------------------- plnění mailové hlavičky -----------------------------------------------------------------------------------------
    '--------------------------------------------------------------------------------------------------------------------------------
    Private Sub setHeader()
        ' Appends three lines to mailHead. Addresses are joined with "; " and keep the trailing
        ' separator, and the sender already ends in CRLF, so a blank line follows it. With sender
        ' s@x, To a@x and b@x and no Cc, the lines are "Od: s@x", an empty line, "Komu: a@x; b@x;
        ' " and "Kopie: ".
        Try
            Dim MailSender As String = ""
            Dim recipientTO As String = ""
            Dim recipientCC As String = ""
            ' In Outlook mode, recipients of other types such as BCC are left out of the header.
            Select Case globalMainMode
                Case EnumMainMode.Outlook
                    For Each recipient As Microsoft.Office.Interop.Outlook.Recipient In OneMailOutlook.Recipients
                        Select Case recipient.Type
                            Case Microsoft.Office.Interop.Outlook.OlMailRecipientType.olTo
                                recipientTO = recipientTO & New mailLoad_Outlook().GetRecipientAddress(recipient) & "; "
                            Case Microsoft.Office.Interop.Outlook.OlMailRecipientType.olCC
                                recipientCC = recipientCC & New mailLoad_Outlook().GetRecipientAddress(recipient) & "; "
                        End Select
                    Next
                    MailSender = New mailLoad_Outlook().GetSenderAddress(OneMailOutlook) & vbCrLf
                Case EnumMainMode.IMAP
                    For Each recipient As MailAddress In OneMailImap.To.Mailboxes
                        recipientTO = recipientTO & recipient.Address & "; "
                    Next
                    For Each recipient As MailAddress In OneMailImap.Cc.Mailboxes
                        recipientCC = recipientCC & recipient.Address & "; "
                    Next
                    MailSender = OneMailImap.From.Mailboxes.FirstOrDefault.Address & vbCrLf
            End Select

            GlobalMyMail.mailHead &= "Od: " & MailSender & vbCrLf
            GlobalMyMail.mailHead &= "Komu: " & recipientTO & vbCrLf
            GlobalMyMail.mailHead &= "Kopie: " & recipientCC & vbCrLf

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, {ex.Message})
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
    End Sub
    '--------------------------------------------------------------------------------------------------------------------------------
    '---------------------- plnění příjemců pokud patří do BRADATO -----------------------------------------------------------------------------------------
    '--------------------------------------------------------------------------------------------------------------------------------
    Private Sub setPrijemce()
        ' Fills listMailPrijOdde only when the Bradato.General_All1_Load call for "_OUTSAVEHDR"
        ' returns True. To a@x and b@x with sender s@x give "a@x; b@x;‡s@x", because RTrim drops
        ' the last space; with no To addresses the result is "‡‡s@x". Cc addresses are not
        ' included here, unlike in setHeader.
        Try
            If Bradato.General_All1_Load("LOG1", globalBRADATOLogedUserID, "_OUTSAVEHDR", 0) Then   'ukládám jemné příjemce
                Select Case globalMainMode
                    Case EnumMainMode.Outlook
                        For Each recipient As Microsoft.Office.Interop.Outlook.Recipient In OneMailOutlook.Recipients
                            Select Case recipient.Type
                                Case Microsoft.Office.Interop.Outlook.OlMailRecipientType.olTo   'odeslané na adresu
                                    GlobalMyMail.listMailPrijOdde &= New mailLoad_Outlook().GetRecipientAddress(recipient) & "; "
                            End Select
                        Next
                        If Not String.IsNullOrWhiteSpace(GlobalMyMail.listMailPrijOdde) Then
                            GlobalMyMail.listMailPrijOdde = RTrim(GlobalMyMail.listMailPrijOdde) & "‡"  'uzaviram do jemných závorek aby se odlišil příjemce od odesílatele
                        Else
                            GlobalMyMail.listMailPrijOdde = "‡‡"
                        End If
                        GlobalMyMail.listMailPrijOdde &= New mailLoad_Outlook().GetSenderAddress(OneMailOutlook) 'přidávám odesílatele
                    Case EnumMainMode.IMAP
                        For Each recipient As MailAddress In OneMailImap.To.Mailboxes
                            GlobalMyMail.listMailPrijOdde &= recipient.Address & "; "
                        Next
                        If Not String.IsNullOrWhiteSpace(GlobalMyMail.listMailPrijOdde) Then
                            GlobalMyMail.listMailPrijOdde = RTrim(GlobalMyMail.listMailPrijOdde) & "‡"  'uzaviram do jemných závorek aby se odlišil příjemce od odesílatele
                        Else
                            GlobalMyMail.listMailPrijOdde = "‡‡"
                        End If
                        GlobalMyMail.listMailPrijOdde &= OneMailImap.From.Mailboxes.FirstOrDefault.Address 'přidávám odesílatele
                End Select
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, {ex.Message})
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
    End Sub
    '--------------------------------------------------------------------------------------------------------------------------------
    '---------------------- Zapamatování dočasné cesty pro uložení příloh -----------------------------------------------------------------------------------------
    '--------------------------------------------------------------------------------------------------------------------------------
    Private Function getAttachPathTmp() As String
        ' Gives <application path>\attach_tmp\<computer name>\first_last for user first.last, so
        ' each machine and user get their own folder.
        Dim pathAndDirectory As String = Path.Combine(myFile.App_Path(False), "attach_tmp", My.Computer.Name, Environment.UserName.Replace(".", "_"))
        Return pathAndDirectory
    End Function
End Class


Public Class mailLoadToForm
    ''' <summary>
    ''' Expects a loader to have filled GlobalMyMail. The address rows are put into LVKontakt before
    ''' Kontakt.FindOnLoad is called with the form.
    ''' </summary>
    Sub toForm(ByRef frm As FrmExportEmail)
        Try
            Select Case GlobalMyMail.mailTypeInOut
                Case PublicVars.EnumEmailTypeInOut.typeIN
                    frm.LabelINOUT.Text = "Příchozí"
                Case PublicVars.EnumEmailTypeInOut.typeOUT
                    frm.LabelINOUT.Text = "Odchozí"
            End Select
            setMailsToLVKontakt(frm.LVKontakt)
            Call New Kontakt().FindOnLoad(frm)  'vyhledá zda adresa patří kontaktu

            If Not GlobalMyMail.mailBody_Error Then
                ' Collapses double line breaks in a single pass: "a\r\n\r\nb" becomes "a\r\nb",
                ' but three in a row become two, because replaced text is not scanned again.
                GlobalMyMail.MailBody = GlobalMyMail.MailBody.Replace(vbCrLf & vbCrLf, vbCrLf)
                frm.mailBodyEdit()
            Else
                ' When the plain body could not be read, the HTML source is shown instead and the
                ' box is locked against editing.
                frm.TxMailBody.Text = GlobalMyMail.mailBodyHTML
                frm.TxMailBody.Enabled = False
            End If
            frm.TxMailSubject.Text = GlobalMyMail.mailSubject
            frm.SetAttachPath()
            GetAttachTolv(frm.lvAttach, frm.ilAttach, GlobalMyMail.attachPathTmp)
            ' Attachment saving is pre-ticked when at least one attachment was recorded.
            If GlobalMyMail.attachments.Count > 0 Then
                frm.ChBoxSaveAttach.Checked = True
            End If

            frm.ButtonExport.Enabled = True
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, {ex.Message})
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub setMailsToLVKontakt(ByRef LVKontakt As ListView)
        ' Rows are addressed by Irow as their position, so LVKontakt is expected to start empty.
        ' Each row's text is its index, its first subitem is the address, and eight empty subitems
        ' reserve the contact columns. Incoming mail gives a single row, and First throws on an
        ' empty address list, which lands in the Catch.
        Dim Irow As Integer = 0
        Try
            Select Case GlobalMyMail.mailTypeInOut
                Case PublicVars.EnumEmailTypeInOut.typeIN
                    LVKontakt.Items.Add(Irow)
                    LVKontakt.Items.Item(Irow).Checked = False
                    LVKontakt.Items.Item(Irow).SubItems.Add(GlobalMyMail.mailEmailAddress.First)
                    LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)         'sloupce kontaktu
                    LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                    LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                    LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                    LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                    LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                    LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                    LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                Case PublicVars.EnumEmailTypeInOut.typeOUT
                    For Each OneAddress As String In GlobalMyMail.mailEmailAddress
                        LVKontakt.Items.Add(Irow)
                        LVKontakt.Items.Item(Irow).Checked = False
                        LVKontakt.Items.Item(Irow).SubItems.Add(OneAddress)
                        LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)         'sloupce kontaktu
                        LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                        LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                        LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                        LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                        LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                        LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                        LVKontakt.Items.Item(Irow).SubItems.Add(vbNullString)
                        Irow += 1
                    Next
            End Select
            Application.DoEvents()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, {ex.Message})
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub GetAttachTolv(ByRef lvAttach As ListView, ByRef ilAttach As ImageList, attachPathTmp As String)
        ' ImageIndex is set to the item's own index, so exactly one image per attachment has to be
        ' added in the same order as the items.
        Dim lvItemi As Integer = 0
        Try
            For Each attachment As globalMailAttach In GlobalMyMail.attachments
                Application.DoEvents()
                'nacítání ikony
                Try
                    ' The extension is upper-cased and has no dot, so "photo.Jpg" gives "JPG".
                    ' Only JPG, BMP and PNG get an 80×80 thumbnail of the saved file; other types,
                    ' including JPEG, use the associated or default icon.
                    Dim ext As String = UCase(Path.GetExtension(attachment.File)).Replace(".", "")
                    '=== obrázky
                    If ext = "JPG" OrElse ext = "BMP" OrElse ext = "PNG" Then
                        Dim img As Image = Image.FromFile(attachment.FilePath)
                        Dim img_small As Image = img.GetThumbnailImage(80, 80, Nothing, Nothing)
                        ' The list keeps the thumbnail and draws it later, so only the full image
                        ' is disposed.
                        ilAttach.Images.Add(attachment.File, img_small)
                        img.Dispose()
                        GoTo AddListItem
                    End If
                    '=== přípony pres priradenou ikonu
                    Dim ikona As Icon = My.Resources.if_file_173011
                    Try
                        ikona = System.Drawing.Icon.ExtractAssociatedIcon(attachment.FilePath)
                    Catch exICO As Exception
                    End Try
                    ilAttach.Images.Add(attachment.File, ikona)
                    ikona.Dispose()
                Catch ex As Exception
                    logWrite.Add(EnumlogWriteType.error, {"načtení ikony", ex.Message})
                    ' The plain icon keeps the image indexes in step with the items.
                    ilAttach.Images.Add(attachment.File, My.Resources.if_file_173011)
                End Try
AddListItem:
                ' The item shows the shortened name, and its tag "FileInx_File", such as
                ' "3_report.pdf", matches the name saved by mailLoad_IMAP unless characters were
                ' replaced there.
                lvAttach.Items.Add(AttacheNameShort(attachment.File))
                lvItemi = lvAttach.Items.Count - 1
                lvAttach.Items.Item(lvItemi).Checked = True
                lvAttach.Items.Item(lvItemi).ImageIndex = lvItemi
                lvAttach.Items.Item(lvItemi).Tag = attachment.FileInx & "_" & attachment.File
                lvAttach.Items.Item(lvItemi).ToolTipText = attachment.File & " (" & AttacheSize(attachment.Size) & ")"
                '====
                If cfgXML.xml.AutoUncheckEmbeddedAttach Then
                    If attachment.inBody Then
                        lvAttach.Items.Item(lvItemi).Checked = False
                    End If
                End If
                attachment = Nothing
            Next
            GC.Collect()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, {ex.Message})
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Names over 20 characters keep their first 15 and last 6 characters around "...", so a
    ''' 25-character name becomes 24 and an extension of up to six characters with its dot stays
    ''' visible.
    ''' </summary>
    Private Function AttacheNameShort(name As String) As String
        Try
            If name.Length > 20 Then
                AttacheNameShort = Left(name, 15) & "..." & Right(name, 6)
            Else
                AttacheNameShort = name
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, {ex.Message})
            AttacheNameShort = name
        End Try
    End Function
    ''' <summary>
    ''' Picks the unit by floor of log base 1024. For 1536 bytes, place is 1 and 1536/1024 = 1.5,
    ''' giving "1.5KB" with the current culture's decimal separator. A size that rounds to 0 bytes
    ''' makes the Int32 conversion throw, and the Catch then returns "0B".
    ''' </summary>
    Private Function AttacheSize(Size As Double) As String
        Dim sizeList As String() = {"B", "KB", "MB", "GB", "TB", "PB", "EB"}
        Try
            If Size = 0 Then
                AttacheSize = "0" & sizeList(0)
            Else
                Dim bytes As Long = Math.Abs(Size)
                Dim place As Integer = Convert.ToInt32(Math.Floor(Math.Log(bytes, 1024)))
                Dim num As Double = Math.Round(bytes / Math.Pow(1024, place), 1)
                AttacheSize = (Math.Sign(Size) * num).ToString() + sizeList(place)
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, {ex.Message})
            AttacheSize = "0" & sizeList(0)
        End Try
    End Function

End Class
