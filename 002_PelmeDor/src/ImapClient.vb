Imports MailKit
Imports MailKit.Net.Imap
Imports MailKit.Security
Imports PrileRa

Namespace Global.PelmeDor2
    ''' <summary>
    ''' The program's IMAP connection (PublicVars.GlobalImapClient): one MailKit client, the folder
    ''' opened by SelectMailbox and the index of the message last taken by GetMessage.
    ''' </summary>
    Public Class ImapClient
        Public Property client As MailKit.Net.Imap.ImapClient
        Private _folder As IMailFolder
        Private _lastIndex As Integer = -1

        ''' <summary>True when server, port, user, password and folder are filled.</summary>
        Public Function checkCfg(cfg As Settings(Of Settings_Mail_Icon.XmlSettings)) As Boolean
            Dim imap = cfg.xml.IMAP
            Return Not (String.IsNullOrEmpty(imap.server) OrElse imap.port <= 0 OrElse String.IsNullOrEmpty(imap.userDecrypt) _
                OrElse String.IsNullOrEmpty(imap.passDecrypt) OrElse String.IsNullOrEmpty(imap.folder))
        End Function

        ''' <summary>
        ''' Connects and logs in with the IMAP settings. renew = False reuses a connection that is
        ''' still open and logged in (the message list and folder picker); renew = True always
        ''' connects afresh, so the settings dialog's test uses the settings as they are now.
        ''' </summary>
        Public Function OpenConnection(cfg As Settings(Of Settings_Mail_Icon.XmlSettings), renew As Boolean) As Boolean
            Dim imap = cfg.xml.IMAP
            Try
                If client IsNot Nothing AndAlso client.IsConnected AndAlso client.IsAuthenticated AndAlso Not renew Then Return True
                If client IsNot Nothing Then
                    If client.IsConnected Then client.Disconnect(True)
                    client.Dispose()
                End If
                If imap.Logger Then
                    myFile.CreateDeepFolder(IO.Path.Combine(myFile.App_Path(False), "logs"))
                    client = New MailKit.Net.Imap.ImapClient(New ProtocolLogger(IO.Path.Combine(myFile.App_Path(False), "logs", "imap.log")))
                Else
                    client = New MailKit.Net.Imap.ImapClient()
                End If
                client.Connect(imap.server, imap.port, SecureSocketOptions.Auto)
                client.Authenticate(imap.userDecrypt, imap.passDecrypt)
                Return True
            Catch ex As Exception
                logWrite.Add(EnumlogWriteType.error, ex.Message, imap.server, imap.port)
                MsgBox("IMAP: " & ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
                Return False
            End Try
        End Function

        ''' <summary>Opens the folder read-write, since a message is moved out of it later.</summary>
        Public Sub SelectMailbox(folder As String)
            _folder = client.GetFolder(folder)
            _folder.Open(FolderAccess.ReadWrite)
        End Sub

        Public Function GetMessageCount() As Integer
            Return _folder.Count
        End Function

        ''' <summary>
        ''' Summaries of the messages from fromNewest to toNewest places behind the newest one, both
        ''' counted: (0, 50) gives the newest 51, (0, 29) of 30 messages gives all 30.
        ''' </summary>
        Public Function GetMessages(fromNewest As Integer, toNewest As Integer) As IList(Of IMessageSummary)
            Dim last As Integer = _folder.Count - 1 - fromNewest
            If last < 0 Then Return New List(Of IMessageSummary)
            Dim first As Integer = Math.Max(0, _folder.Count - 1 - toNewest)
            Return _folder.Fetch(first, last, MessageSummaryItems.Envelope Or MessageSummaryItems.InternalDate)
        End Function

        Public Function GetMessage(index As Integer) As MimeKit.MimeMessage
            _lastIndex = index
            Return _folder.GetMessage(index)
        End Function

        ''' <summary>Moves the message last taken by GetMessage into the folder.</summary>
        Public Sub MoveMessage(folder As String)
            _folder.MoveTo(_lastIndex, client.GetFolder(folder))
        End Sub

        ''' <summary>Every folder below parent, or below the personal namespace when Nothing.</summary>
        Public Function ListFolders(parent As IMailFolder) As IList(Of IMailFolder)
            If parent Is Nothing Then Return client.GetFolders(client.PersonalNamespaces(0), False)
            Return parent.GetSubfolders(False).SelectMany(Function(f) {f}.Concat(ListFolders(f))).ToList()
        End Function

        Public Function PrintSslConnectionInfo() As String
            If Not client.IsSecure Then Return "Spojení není šifrováno (" & client.SslProtocol.ToString() & ")."
            Return String.Join(vbCrLf, {
                "Protocol: " & client.SslProtocol.ToString(),
                "Cipher: " & client.SslCipherAlgorithm.ToString() & " (" & client.SslCipherStrength & " bit)",
                "Hash: " & client.SslHashAlgorithm.ToString() & " (" & client.SslHashStrength & " bit)",
                "Key exchange: " & client.SslKeyExchangeAlgorithm.ToString() & " (" & client.SslKeyExchangeStrength & " bit)"})
        End Function

        Public Function Capabilities() As String
            Return "Capabilities: " & client.Capabilities.ToString() & vbCrLf &
                "Authentication: " & String.Join(", ", client.AuthenticationMechanisms) & vbCrLf &
                "Internationalization level: " & client.InternationalizationLevel & vbCrLf &
                "Threading: " & String.Join(", ", client.ThreadingAlgorithms)
        End Function
    End Class
End Namespace
