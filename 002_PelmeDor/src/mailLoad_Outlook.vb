' Reads the current Outlook item in OneMailOutlook into GlobalMyMail, then marks that item as
' imported. getMailType decides direction by the configured method. getEmails reads
' GlobalMyMail.mailTypeInOut, so that value must be set first; it then collects either the
' sender's SMTP address or every recipient's. GetAttachments empties the temporary folder, saves
' each attachment there with its index as a prefix, and records whether the HTML body refers to
' it. Oznac sets the flag fields and saves the item.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Outlook
Imports PrileRa
Imports PelmeDor2

Class mailLoad_Outlook
    ''' <summary>
    ''' Mode 1 reads the sent-representing address property: a value means incoming, empty means
    ''' outgoing. Mode 3 treats a missing ReceivedByEntryID as outgoing. Any other configured value
    ''' returns the enum's default 0. An exception returns typeIN.
    ''' </summary>
    Function getMailType(ByRef oMailItem As MailItem) As PublicVars.EnumEmailTypeInOut
        Dim MailTypeInOut As PublicVars.EnumEmailTypeInOut
        Try
            Select Case cfgXML.xml.oMailItemOutOrIn
                Case 1
                    Dim PR_SENT_REPRESENTING_EMAIL_ADDRESS As String = "http://schemas.microsoft.com/mapi/proptag/0x007D001E"
                    Dim propertyAccessor As PropertyAccessor = oMailItem.PropertyAccessor
                    Dim strPR_SENT_REPRESENTING_EMAIL_ADDRESS As String = propertyAccessor.GetProperty(PR_SENT_REPRESENTING_EMAIL_ADDRESS)
                    If myIsNull(strPR_SENT_REPRESENTING_EMAIL_ADDRESS) Then
                        MailTypeInOut = PublicVars.EnumEmailTypeInOut.typeOUT
                    Else
                        MailTypeInOut = PublicVars.EnumEmailTypeInOut.typeIN
                    End If
                Case 3
                    If IsNothing(oMailItem.ReceivedByEntryID) Then
                        MailTypeInOut = PublicVars.EnumEmailTypeInOut.typeOUT
                    Else
                        MailTypeInOut = PublicVars.EnumEmailTypeInOut.typeIN
                    End If
            End Select

            getMailType = MailTypeInOut
        Catch ex As System.Exception
            logWrite.Add(EnumlogWriteType.Error, ex.Message)
            MsgBox(ex.Message, , "BRADATO Mail Icon")
            getMailType = PublicVars.EnumEmailTypeInOut.typeIN
        End Try
    End Function


    Sub getEmails()
        Dim emailAddress As String
        Dim myMailReceip As Recipient
        Try
            Select Case GlobalMyMail.mailTypeInOut
                Case PublicVars.EnumEmailTypeInOut.typeIN
                    'E-mail sender address
                    emailAddress = GetSenderAddress(OneMailOutlook)
                    ' Incoming mail records a single address, the sender's.
                    GlobalMyMail.mailEmailAddress.Add(emailAddress)
                Case PublicVars.EnumEmailTypeInOut.typeOUT
                    'E-mail adress CC a BCC
                    For Each myMailReceip In OneMailOutlook.Recipients
                        ' Every recipient with an SMTP address is added, CC and BCC included,
                        ' with no check for duplicates.
                        emailAddress = GetRecipientAddress(myMailReceip)
                        If emailAddress IsNot Nothing Then GlobalMyMail.mailEmailAddress.Add(emailAddress)

                    Next myMailReceip
            End Select

            ' Lets the form process pending window messages after the Outlook calls.
            System.Windows.Forms.Application.DoEvents()

        Catch ex As System.Exception
            logWrite.Add(EnumlogWriteType.Error, ex.Message)
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
    End Sub

    ''' <summary>
    ''' For Exchange senders ("EX"), user entries resolve through ExchangeUser.PrimarySmtpAddress,
    ''' and other entries through the PR_SMTP_ADDRESS property. TryCast yields Nothing when that
    ''' property is not a string. Non-Exchange senders return SenderEmailAddress unchanged. The
    ''' method returns Nothing when no address resolves and throws on a null mail.
    ''' </summary>
    Public Function GetSenderAddress(mail As MailItem) As String
        Const PR_SMTP_ADDRESS As String = "http://schemas.microsoft.com/mapi/proptag/0x39FE001E"

        If mail Is Nothing Then Throw New ArgumentNullException()
        If mail.SenderEmailType = "EX" Then
            Dim sender As AddressEntry = mail.Sender
            If sender IsNot Nothing Then
                If (sender.AddressEntryUserType = OlAddressEntryUserType.olExchangeUserAddressEntry) _
                    OrElse (sender.AddressEntryUserType = OlAddressEntryUserType.olExchangeRemoteUserAddressEntry) Then
                    Dim exchUser As ExchangeUser = sender.GetExchangeUser()
                    If exchUser IsNot Nothing Then Return exchUser.PrimarySmtpAddress
                    Return Nothing
                Else
                    Return TryCast(sender.PropertyAccessor.GetProperty(PR_SMTP_ADDRESS), String)
                End If
            End If
            Return Nothing
        Else
            Return mail.SenderEmailAddress
        End If
    End Function

    Public Function GetRecipientAddress(recip As Recipient) As String
        Const PR_SMTP_ADDRESS As String = "http://schemas.microsoft.com/mapi/proptag/0x39FE001E"
        Dim pa As PropertyAccessor = recip.PropertyAccessor

        ' GetProperty raises an error when the property is missing; such a recipient is left out.
        Try
            Return pa.GetProperty(PR_SMTP_ADDRESS)
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function


    Sub GetAttachments(attachPathTmp As String)
        Dim attachContentID As String
        Try
            Dim mailAttachment As Attachment

            Dim strAttName As String = Nothing
            Dim sAttInx As Short = 0
            Dim attachFilePath As String

            ' The folder is emptied before saving, so files left from an earlier mail cannot
            ' appear in this mail's list.
            myFile.CreateDeepFolder(attachPathTmp)
            myFile.FileDeleteAllInFolder(attachPathTmp)
            For Each mailAttachment In OneMailOutlook.Attachments
                Dim OneAttach As New globalMailAttach()
                strAttName = AttachmentLeafName(mailAttachment.FileName)
                sAttInx = mailAttachment.Index
                ' The index prefix keeps same-named attachments apart on disk; for example, index
                ' 2 "report.pdf" becomes "2_report.pdf". OneAttach.File keeps the plain name.
                attachFilePath = Path.Combine(attachPathTmp, sAttInx & "_" & strAttName)
                Try
                    ' A save failure is logged and shown, but the attachment is still added to the
                    ' list with its intended path.
                    mailAttachment.SaveAsFile(attachFilePath)
                Catch ex As System.Exception
                    logWrite.Add(EnumlogWriteType.Error, "uložení souboru z outlooku", ex.Message)
                    MsgBox(ex.Message, , "BRADATO Mail Icon")

                End Try
                OneAttach.File = strAttName
                OneAttach.FileInx = sAttInx
                OneAttach.FilePath = attachFilePath
                OneAttach.inBody = False
                OneAttach.Size = mailAttachment.Size
                Dim MyMailpa As PropertyAccessor = mailAttachment.PropertyAccessor
                ' GetProperty raises an error for an attachment without a content ID.
                Try
                    attachContentID = MyMailpa.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x3712001F")
                Catch ex As System.Exception
                    attachContentID = Nothing
                End Try
                'http://schemas.microsoft.com/mapi/proptag/0x3704001F (PR_ATTACH_FILENAME)
                'http://schemas.microsoft.com/mapi/proptag/0x3707001F (PR_ATTACH_LONG_FILENAME)
                'http://schemas.microsoft.com/mapi/proptag/0x3001001F (PR_DISPLAY_NAME)
                'http://schemas.microsoft.com/mapi/proptag/0x3712001F (PR_ATTACH_CONTENT_ID)
                If Not String.IsNullOrEmpty(attachContentID) Then
                    ' A non-empty content ID found anywhere in the HTML body, compared
                    ' case-insensitively, marks the attachment as shown inside the body.
                    If OneMailOutlook.HTMLBody.ToLower.Contains(attachContentID.ToLower) Then
                        OneAttach.inBody = True
                    End If
                End If
                GlobalMyMail.attachments.Add(OneAttach)
                mailAttachment = Nothing
            Next mailAttachment

            GC.Collect()

        Catch ex As System.Exception
            logWrite.Add(EnumlogWriteType.Error, ex.Message)
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the part after the last "\" or "/", so "..\a\b.txt" gives "b.txt" and the saved
    ''' file stays inside attachPathTmp. A bare "." or ".." becomes "". Null or empty input is
    ''' returned unchanged.
    ''' </summary>
    Private Function AttachmentLeafName(fileName As String) As String
        If String.IsNullOrEmpty(fileName) Then Return fileName
        Dim leaf As String = fileName.Substring(fileName.LastIndexOfAny({"\"c, "/"c}) + 1)
        If leaf = "." OrElse leaf = ".." Then leaf = ""
        Return leaf
    End Function
    ''' <summary>
    ''' An empty configured flag type shows a message and leaves the item untouched. "0" keeps the
    ''' current icon but still sets the request text, due date and billing field. A non-numeric
    ''' value makes CLng throw, which is caught and reported.
    ''' </summary>
    Sub Oznac()
        Try
            Dim flagType As String = PublicVars.Bradato.General_All1_Load("TEXT1", globalBRADATOLogedUserID, "_OUTTYPFLIM", "")
            If flagType = "" Then
                MsgBox("Není vybrán typ vlajky v konfiguraci pro MS Outlook! Tato zpráva nebude označena!",
                       MsgBoxStyle.Information, "BRADATO Export")
                Exit Sub
            Else
                If CLng(flagType) <> 0 Then OneMailOutlook.FlagIcon = CLng(flagType)
            End If
            OneMailOutlook.FlagRequest = "Importováno do RalriTix!"
            OneMailOutlook.FlagDueBy = Now
            ' BillingInformation receives the item's own EntryID. Save writes all the flag changes
            ' back to the item.
            OneMailOutlook.BillingInformation = OneMailOutlook.EntryID
            OneMailOutlook.Save()
        Catch ex As System.Exception
            logWrite.Add(EnumlogWriteType.Error, ex.Message)
            MsgBox("Chyba při označení emailu jako importovaný: " & ex.Message, vbExclamation, "BRADATO Mail Icon")
        End Try
    End Sub
End Class
