' STAND-IN for Outlook's interop assembly: Outlook is a host program that cannot run here.
' The "open message" is the .eml file named by the environment variable PELMEDOR_OUTLOOK_MESSAGE,
' read with MimeKit; without it (or without the file) no message is open. The mailbox owner's
' address is PELMEDOR_OUTLOOK_OWNER: a message from another sender is a received one (it has a
' ReceivedByEntryID and transport headers), a message from the owner is a sent one. A message
' carrying the draft header "X-Unsent: 1" was never saved: its EntryID is empty.
' Save() keeps BillingInformation, FlagIcon, FlagRequest and FlagDueBy in "<file>.flags" next to
' the message file, and loading reads them back. Body has CRLF line ends, as Outlook gives it.
Imports System.IO
Imports System.Linq

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlMailRecipientType
        olTo = 1
        olCC = 2
        olBCC = 3
    End Enum

    Public Enum OlAddressEntryUserType
        olExchangeUserAddressEntry = 0
        olExchangeRemoteUserAddressEntry = 5
        olSmtpAddressEntry = 30
    End Enum

    Public Class Application
        Public Function ActiveInspector() As Inspector
            Dim file As String = Environment.GetEnvironmentVariable("PELMEDOR_OUTLOOK_MESSAGE")
            If String.IsNullOrEmpty(file) OrElse Not IO.File.Exists(file) Then Return Nothing
            Return New Inspector With {.CurrentItem = New MailItem(file)}
        End Function
    End Class

    Public Class Inspector
        Public Property CurrentItem As Object
    End Class

    ''' <summary>Answers the MAPI property tags (as schema URLs) that were set for its item.</summary>
    Public Class PropertyAccessor
        Friend ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Function GetProperty(SchemaName As String) As Object
            Dim tag As String = SchemaName.Substring(SchemaName.LastIndexOf("/"c) + 1)
            If Values.ContainsKey(tag) Then Return Values(tag)
            Throw New Global.System.Runtime.InteropServices.COMException("The property """ & SchemaName & """ is unknown or cannot be found.")
        End Function
    End Class

    Public Class ExchangeUser
        Public Property PrimarySmtpAddress As String
    End Class

    Public Class AddressEntry
        Public Property AddressEntryUserType As OlAddressEntryUserType = OlAddressEntryUserType.olSmtpAddressEntry
        Public ReadOnly Property PropertyAccessor As New PropertyAccessor
        Public Function GetExchangeUser() As ExchangeUser
            ' This is always Nothing, even when AddressEntryUserType is set to an Exchange type.
            ' Outlook returns the ExchangeUser for Exchange address entries.
            Return Nothing
        End Function
    End Class

    Public Class Recipient
        Public Property Type As OlMailRecipientType
        Public ReadOnly Property PropertyAccessor As New PropertyAccessor
    End Class

    Public Class Attachment
        Private ReadOnly _entity As MimeKit.MimeEntity
        Public Property Index As Integer
        Public Property FileName As String
        Public Property Size As Integer
        Public ReadOnly Property PropertyAccessor As New PropertyAccessor

        Friend Sub New(entity As MimeKit.MimeEntity, index As Integer)
            _entity = entity
            Me.Index = index
            Dim part = TryCast(entity, MimeKit.MimePart)
            FileName = If(part IsNot Nothing, If(part.FileName, entity.ContentId & "." & entity.ContentType.MediaSubtype), "attached-message.eml")
            Using ms As New MemoryStream
                SaveTo(ms)
                Size = CInt(ms.Length)
            End Using
            ' As in Outlook, an attachment without a content ID lacks the property.
            If entity.ContentId IsNot Nothing Then PropertyAccessor.Values("0x3712001F") = entity.ContentId
        End Sub

        Private Sub SaveTo(stream As Stream)
            If TypeOf _entity Is MimeKit.MessagePart Then
                DirectCast(_entity, MimeKit.MessagePart).Message.WriteTo(stream)
            Else
                DirectCast(_entity, MimeKit.MimePart).Content.DecodeTo(stream)
            End If
        End Sub

        Public Sub SaveAsFile(Path As String)
            Using fs = File.Create(Path)
                SaveTo(fs)
            End Using
        End Sub
    End Class

    Public Class MailItem
        Private Const PR_SMTP_ADDRESS As String = "0x39FE001E"
        Private ReadOnly _file As String

        Public Property EntryID As String
        Public Property Subject As String
        Public Property Body As String
        Public Property HTMLBody As String
        Public Property ReceivedTime As DateTime
        Public Property SentOn As DateTime
        Public Property SenderEmailType As String = "SMTP"
        Public Property SenderEmailAddress As String
        Public Property Sender As New AddressEntry
        Public Property ReceivedByEntryID As String
        ''' <summary>
        ''' Recipients and Attachments are zero-based lists here, whereas Outlook's collections
        ''' start at index 1. Only each Attachment's Index counts from 1, as in Outlook.
        ''' </summary>
        Public ReadOnly Property Recipients As New List(Of Recipient)
        Public ReadOnly Property Attachments As New List(Of Attachment)
        Public ReadOnly Property PropertyAccessor As New PropertyAccessor
        Public Property BillingInformation As String = ""
        Public Property FlagIcon As Integer
        Public Property FlagRequest As String = ""
        Public Property FlagDueBy As DateTime

        Friend Sub New(messageFile As String)
            _file = messageFile
            Dim msg = MimeKit.MimeMessage.Load(messageFile)
            EntryID = If(msg.Headers("X-Unsent") = "1", "", If(msg.MessageId, Path.GetFullPath(messageFile)))
            Subject = If(msg.Subject, "")
            Body = If(msg.TextBody, "").Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            HTMLBody = If(msg.HtmlBody, "")
            ' Both times come from the message's Date header, so ReceivedTime is the sender's
            ' stamp, whereas Outlook records when the item was delivered.
            ReceivedTime = msg.Date.LocalDateTime
            SentOn = msg.Date.LocalDateTime
            SenderEmailAddress = msg.From.Mailboxes.Select(Function(m) m.Address).FirstOrDefault()
            Sender.PropertyAccessor.Values(PR_SMTP_ADDRESS) = SenderEmailAddress
            Dim owner As String = If(Environment.GetEnvironmentVariable("PELMEDOR_OUTLOOK_OWNER"), "")
            Dim received As Boolean = Not String.Equals(owner, SenderEmailAddress, StringComparison.OrdinalIgnoreCase)
            ReceivedByEntryID = If(received, "owner:" & owner, Nothing)
            PropertyAccessor.Values("0x007D001E") = If(received, msg.Headers.ToString(), "")
            AddRecipients(msg.To, OlMailRecipientType.olTo)
            AddRecipients(msg.Cc, OlMailRecipientType.olCC)
            AddRecipients(msg.Bcc, OlMailRecipientType.olBCC)
            For Each entity In msg.BodyParts
                Dim part = TryCast(entity, MimeKit.MimePart)
                If TypeOf entity Is MimeKit.MessagePart OrElse (part IsNot Nothing AndAlso (part.FileName IsNot Nothing OrElse (part.ContentId IsNot Nothing AndAlso Not TypeOf part Is MimeKit.TextPart))) Then
                    Attachments.Add(New Attachment(entity, Attachments.Count + 1))
                End If
            Next
            If IO.File.Exists(FlagsFile) Then
                Dim v = IO.File.ReadAllLines(FlagsFile).Select(Function(l) l.Split({"="c}, 2)).ToDictionary(Function(p) p(0), Function(p) p(1))
                BillingInformation = v("BillingInformation")
                FlagIcon = CInt(v("FlagIcon"))
                FlagRequest = v("FlagRequest")
                FlagDueBy = DateTime.Parse(v("FlagDueBy"), Globalization.CultureInfo.InvariantCulture)
            End If
        End Sub

        Private ReadOnly Property FlagsFile As String
            Get
                Return _file & ".flags"
            End Get
        End Property

        Private Sub AddRecipients(list As MimeKit.InternetAddressList, type As OlMailRecipientType)
            For Each m In list.Mailboxes
                Dim r As New Recipient With {.Type = type}
                r.PropertyAccessor.Values(PR_SMTP_ADDRESS) = m.Address
                Recipients.Add(r)
            Next
        End Sub

        ''' <summary>
        ''' Subject, Body and every other property are not written anywhere, so changes to them are
        ''' lost, whereas Outlook's Save stores the whole item.
        ''' </summary>
        Public Sub Save()
            IO.File.WriteAllLines(FlagsFile, {
                "BillingInformation=" & BillingInformation,
                "FlagIcon=" & FlagIcon,
                "FlagRequest=" & FlagRequest,
                "FlagDueBy=" & FlagDueBy.ToString("o", Globalization.CultureInfo.InvariantCulture)})
        End Sub
    End Class
End Namespace
