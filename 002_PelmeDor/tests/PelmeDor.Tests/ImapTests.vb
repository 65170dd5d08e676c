Imports MailKit
Imports MimeKit

''' <summary>
''' IMAP mode against the local server that test.sh starts (stubs/imap/dovecot.sh: 127.0.0.1:11143,
''' user test, password heslo). Each test works in folders of its own.
''' </summary>
Public Class ImapTests
    ''' <summary>
    ''' Each test gets a fresh folder holding both database files, so rows inserted here never reach
    ''' another test.
    ''' </summary>
    Private ReadOnly dir As String = AccessFolder()
    ''' <summary>
    ''' The first six hex characters of a new GUID are appended to every mailbox name. This keeps
    ''' folders from earlier runs, or from other tests on the same server, apart.
    ''' </summary>
    Private ReadOnly tag As String = Guid.NewGuid().ToString("N").Substring(0, 6)
    ''' <summary>
    ''' A separate MailKit connection that only creates and inspects folders. Its state is
    ''' independent of GlobalImapClient, the object under test.
    ''' </summary>
    Private ReadOnly admin As New MailKit.Net.Imap.ImapClient

    ''' <summary>
    ''' Order matters. The configuration must point at the server and the tagged folders before
    ''' anything connects. The admin client creates both folders before the test runs.
    ''' GlobalImapClient is replaced last, so each test starts with an unconnected program client.
    ''' </summary>
    Public Sub New()
        ' The row is stored as JAN while Login below passes jan. The assertion therefore requires
        ' CheckUziv to accept that pair.
        Exec(dir & "bradato-dat2.mdb", "INSERT INTO [UZIV] ([UZIV ID]) VALUES ('JAN')")
        Assert.True(Login(dir, "jan", ""))
        globalMainMode = EnumMainMode.IMAP
        With cfgXML.xml.IMAP
            .server = "127.0.0.1"
            .port = 11143
            .userDecrypt = "test"
            .passDecrypt = "heslo"
            .folder = "in" & tag
            .folderOut = "done" & tag
        End With
        ' SecureSocketOptions.None gives a plain connection. This is why the test below expects
        ' the unencrypted-connection text.
        admin.Connect("127.0.0.1", 11143, Security.SecureSocketOptions.None)
        admin.Authenticate("test", "heslo")
        Folder("in" & tag)
        Folder("done" & tag)
        GlobalImapClient = New PelmeDor2.ImapClient
    End Sub

    ''' <summary>
    ''' Looks only at direct children of the first personal namespace root and matches the name
    ''' exactly. It creates the folder when it is absent, so calling it again for the same name
    ''' returns the existing folder.
    ''' </summary>
    Private Function Folder(name As String) As IMailFolder
        Dim root = admin.GetFolder(admin.PersonalNamespaces(0))
        Return If(root.GetSubfolders().FirstOrDefault(Function(f) f.Name = name), root.Create(name, True))
    End Function

    ''' <summary>
    ''' Messages are appended in argument order, so index 0 in the folder is the first message
    ''' passed.
    ''' </summary>
    Private Sub Append(name As String, ParamArray messages As MimeMessage())
        Dim f = Folder(name)
        For Each m In messages
            f.Append(m)
        Next
    End Sub

    ''' <summary>
    ''' Message i is dated 1 Jan 2024 plus i hours (i=120 gives 5 Jan 00:00), so a larger i is
    ''' always newer. The list test depends on this when it checks newest-first order.
    ''' </summary>
    Private Shared Function Numbered(i As Integer) As MimeMessage
        Dim m As New MimeMessage
        m.From.Add(MailboxAddress.Parse("a" & i & "@x.cz"))
        m.To.Add(MailboxAddress.Parse("jan@nase.cz"))
        m.Subject = "Re: zprava " & i
        m.Date = New DateTimeOffset(2024, 1, 1, 0, 0, 0, TimeSpan.Zero).AddHours(i)
        m.Body = New TextPart("plain") With {.Text = "text " & i}
        Return m
    End Function

    <Fact>
    Public Sub ConnectionFoldersAndServerInformation()
        Assert.True(GlobalImapClient.checkCfg(cfgXML))
        Assert.True(GlobalImapClient.OpenConnection(cfgXML, False))
        ' OpenConnection with False keeps the existing client, as the Same check shows. True
        ' builds a new one.
        Dim first = GlobalImapClient.client
        Assert.True(GlobalImapClient.OpenConnection(cfgXML, False))
        Assert.Same(first, GlobalImapClient.client)
        Assert.True(GlobalImapClient.OpenConnection(cfgXML, True))
        Assert.NotSame(first, GlobalImapClient.client)
        Assert.Contains("IMAP4rev1", GlobalImapClient.Capabilities())
        Assert.StartsWith("Spojení není šifrováno", GlobalImapClient.PrintSslConnectionInfo())
        Folder("in" & tag).Create("sub", True)
        ' ListFolders(Nothing) returns nested folders too, shown as their full path with "/", so
        ' the new "sub" appears under the tagged folder.
        Dim names = GlobalImapClient.ListFolders(Nothing).Select(Function(f) f.ToString()).ToList()
        Assert.Contains("INBOX", names)
        Assert.Contains("in" & tag & "/sub", names)
        ' With a wrong password the connect fails and exactly one message box is raised.
        ' MessageBoxes answers it so the test does not block.
        cfgXML.xml.IMAP.passDecrypt = "spatne"
        Using boxes As New MessageBoxes
            Assert.False(GlobalImapClient.OpenConnection(cfgXML, True))
            Assert.Single(boxes.Texts)
        End Using
        ' An empty incoming folder name alone is enough for checkCfg to reject the configuration.
        cfgXML.xml.IMAP.folder = ""
        Assert.False(GlobalImapClient.checkCfg(cfgXML))
    End Sub

    <Fact>
    Public Sub MessageListShowsTheNewestNewestFirst()
        ' A window named FrmLogin is open, as in OpenExportForm, before the list window is
        ' created.
        Dim opener As New Form With {.Name = "FrmLogin"}
        opener.Show()
        For Each n In {0, 30, 50, 120}
            ' Each count gets its own folder. For n=0 the range is empty, so Folder only creates
            ' an empty mailbox.
            Append("n" & n & tag, Enumerable.Range(1, n).Select(AddressOf Numbered).ToArray())
            cfgXML.xml.IMAP.folder = "n" & n & tag
            Using boxes As New MessageBoxes, list As New FrmIMAPselectMail
                list.Show()
                ' DoEvents lets the window's load handling fill the label and list before they are
                ' read.
                Application.DoEvents()
                Dim label = CType(list.Controls.Find("Label1", True)(0), Label).Text
                Dim view = CType(list.Controls.Find("ListView1", True)(0), ListView)
                Select Case n
                    Case 0
                        Assert.Equal("žádná nová pošta  /  0 - 0 z 0", label)
                        Assert.Equal(0, view.Items.Count)
                    Case 30
                        Assert.Equal("1 - 30 z 30", label)
                        Assert.Equal(30, view.Items.Count)
                    Case 50
                        Assert.Equal("0 - 50 z 50", label)
                        Assert.Equal(50, view.Items.Count)
                    ' Of 120 messages only 51 are listed, from 120 down to 70 (120 − 70 + 1 = 51).
                    ' The newest is first.
                    Case 120
                        Assert.Equal("70 - 120 z 120", label)
                        Assert.Equal(51, view.Items.Count)
                        ' SubItems(2) holds the subject without "Re: ". Tag holds the zero-based
                        ' server index, so message 120 carries "119".
                        Assert.Equal("zprava 120", view.Items(0).SubItems(2).Text)
                        Assert.Equal("119", CStr(view.Items(0).Tag))
                        Assert.Equal("zprava 70", view.Items(50).SubItems(2).Text)
                End Select
                Assert.Empty(boxes.Texts)
            End Using
        Next
        opener.Dispose()
    End Sub

    <Fact>
    Public Sub SettingsDialogAndFolderPickerLeaveTheirOwnersUsable()
        Dim login As New FrmLogin
        login.SetMainMode(EnumMainMode.IMAP)
        login.Show()
        Dim settingsEnabled As Boolean, picked As String = Nothing
        ' Both WhenUp timers must be registered before the modal windows open. The picker's timer
        ' is added inside the settings action, just before the button that opens the picker.
        WhenUp(Of FrmSettings)(
            Sub(settings)
                settings.txIMAPserver.Text = "127.0.0.1"
                settings.txIMAPport.Text = "11143"
                settings.txIMAPlogin.Text = "test"
                settings.txIMAPpass.Text = "heslo"
                WhenUp(Of FrmIMAPselectFolder)(
                    Sub(picker)
                        picker.ListBox1.SelectedItem = "done" & tag
                        ' OnDoubleClick is protected, so it is invoked through reflection to act
                        ' as a user's double-click on the chosen folder.
                        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(picker.ListBox1, {EventArgs.Empty})
                    End Sub)
                settings.btnIMAPfolderOutSet.PerformClick()
                ' Read after the picker has closed: the settings window must be enabled again and
                ' hold the picked folder.
                settingsEnabled = settings.Enabled
                picked = settings.txIMAPfolderOut.Text
                settings.ButtonSave.PerformClick()
                ' A greyed window ignores the click: end it, so the test fails rather than hangs.
                If settings.Visible Then settings.DialogResult = DialogResult.Cancel
            End Sub)
        ' PerformClick returns only when the settings dialog closes. The timer actions above run
        ' inside its modal loop.
        login.ButtonSettings.PerformClick()
        Assert.True(settingsEnabled)
        Assert.Equal("done" & tag, picked)
        Assert.True(login.Enabled)
        Assert.Equal("done" & tag, cfgXML.xml.IMAP.folderOut)
        login.Dispose()
    End Sub

    <Fact>
    Public Sub LoadsIncomingAndOutgoingMessagesThenMovesThem()
        Dim incoming = ExportTests.Message("Jana <jana@firma.cz>", "Poptávka")
        Dim mixed = CType(incoming.Body, Multipart)
        ' A message/rfc822 part wrapping Numbered(1) is added, and it is expected as the third
        ' attachment.
        mixed.Add(New MessagePart With {.Message = Numbered(1)})
        Dim outgoing = ExportTests.Message("jan@nase.cz", "Nabídka")
        outgoing.Cc.Add(MailboxAddress.Parse("c@d.cz"))
        Append("in" & tag, incoming, outgoing)
        cfgXML.xml.IMAP.addressOut = "jan@nase.cz; obchod@nase.cz"
        Assert.True(GlobalImapClient.OpenConnection(cfgXML, False))
        GlobalImapClient.SelectMailbox(cfgXML.xml.IMAP.folder)
        Assert.Equal(2, GlobalImapClient.GetMessageCount())

        ' Index 0 is the incoming message, since it was appended first.
        OneMailImap = GlobalImapClient.GetMessage(0)
        Assert.True(New mailLoad().forIMAP())
        Assert.Equal(EnumEmailTypeInOut.typeIN, GlobalMyMail.mailTypeInOut)
        Assert.Equal({"jana@firma.cz"}, GlobalMyMail.mailEmailAddress)
        Assert.Equal("Od: jana@firma.cz" & vbCrLf & vbCrLf & "Komu: jan@nase.cz; " & vbCrLf & "Kopie: " & vbCrLf, GlobalMyMail.mailHead)
        Assert.Contains("posíláme poptávku.", GlobalMyMail.MailBody)
        ' Attachments are numbered in order. Only the logo is marked as part of the body.
        Assert.Equal({"1_logo.png:True", "2_poptavka.pdf:False", "3_attached-message.eml:False"},
                     GlobalMyMail.attachments.Select(Function(a) System.IO.Path.GetFileName(a.FilePath) & ":" & a.inBody))
        Assert.Equal("Re: zprava 1", MimeMessage.Load(GlobalMyMail.attachments(2).FilePath).Subject)
        Call New mailLoad_IMAP().MailMove()
        Dim done = Folder("done" & tag)
        ' Status asks the server for the current count, so done.Count reflects the move.
        done.Status(StatusItems.Count)
        Assert.Equal(1, done.Count)

        ' After the first move the outgoing message is now at index 0.
        GlobalImapClient.SelectMailbox(cfgXML.xml.IMAP.folder)
        OneMailImap = GlobalImapClient.GetMessage(0)
        Assert.True(New mailLoad().forIMAP())
        Assert.Equal(EnumEmailTypeInOut.typeOUT, GlobalMyMail.mailTypeInOut)
        Assert.Equal({"jan@nase.cz", "c@d.cz"}, GlobalMyMail.mailEmailAddress)
        ' With no target folder, the count after MailMove is asserted to stay at one message.
        cfgXML.xml.IMAP.folderOut = ""
        Call New mailLoad_IMAP().MailMove()
        Assert.Equal(1, GlobalImapClient.GetMessageCount())
    End Sub
End Class
