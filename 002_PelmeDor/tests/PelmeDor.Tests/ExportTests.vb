Imports MimeKit

''' <summary>
''' The export window and the export on an Access-form data folder, with a message loaded through
''' mailLoad.forIMAP as the IMAP mode does it.
''' </summary>
Public Class ExportTests
    Private ReadOnly dir As String = AccessFolder()
    Private ReadOnly dat1 As String = dir & "bradato-dat1.mdb"
    Private ReadOnly dat2 As String = dir & "bradato-dat2.mdb"
    ''' <summary>The data folder as the code joins paths: Windows form (MONO_IOMAP maps it).</summary>
    Private ReadOnly winDir As String = dir.Replace("/", "\")

    ''' <summary>
    ''' Seeds JAN with salesman S1 and a licence for customer 472. It also stores export settings:
    ''' JEDNANI types EMI and EMO, the attachment folder, monthly subfolders with every naming
    ''' option off, and HTML body saving through _OUTHTML. It adds the object root and FIRMA with
    ''' short ID FRM and person 1. Login then runs in IMAP mode.
    ''' </summary>
    Public Sub New()
        Exec(dat2, "INSERT INTO [UZIV] ([UZIV ID],[SMAN ID]) VALUES ('JAN','S1')")
        Exec(dat2, "INSERT INTO [LICENCE] VALUES (0,'CZ-472-01')")
        ' Each entry is split at "=", so values must not contain "=".
        For Each setting In {"_OUTTYPJED=EMI", "_OUTTYPJEDOUT=EMO", "_OUTADRPRILOH=" & winDir & "prilohy\", "_OUTPZF=0", "_OUTSZF=0",
                             "_OUTPDATUM=0", "_OUTSDATUM=0", "_OUTPCJ=0", "_OUTSCJ=0", "_OUTMESIC=1", "_OUTROK=0"}
            Exec(dat2, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[TEXT1]) VALUES ('jan',?,?)", setting.Split("="c)(0), setting.Split("="c)(1))
        Next
        Exec(dat2, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[LOG1]) VALUES ('jan','_OUTHTML',1)")
        Exec(dat2, "INSERT INTO [GENERAL] ([USERNAME],[KEY2],[MEMO1]) VALUES ('_ROOT_OBJECT',?,?)", Left(dir.TrimEnd("/"c), 32), winDir)
        Exec(dat1, "INSERT INTO [KONTAKT] ([FIRMA ID],[EMAIL KON],[SHORT ID]) VALUES ('FIRMA','info@firma.cz','FRM')")
        Exec(dat1, "INSERT INTO [KON OSOBA] ([FIRMA ID],[PERS ID],[JMENO PERS],[PRIJMENI PERS],[EMAIL PERS]) VALUES ('FIRMA',1,'Jana','Nová','jana@firma.cz')")
        Assert.True(Login(dir, "jan", ""))
        globalMainMode = EnumMainMode.IMAP
    End Sub

    ''' <summary>
    ''' The fixed date 2024-05-06 becomes DATUM JED "2024-05-06 00:00:00" at 354. The HTML body
    ''' refers to cid:logo1, which matches the linked logo.png. That logo and the PDF give the two
    ''' attachments, and the logo is marked inBody (checked at 342 and 343).
    ''' </summary>
    Public Shared Function Message(from As String, subject As String) As MimeMessage
        Dim msg As New MimeMessage
        msg.From.Add(MailboxAddress.Parse(from))
        msg.To.Add(MailboxAddress.Parse("jan@nase.cz"))
        msg.Subject = subject
        msg.Date = New DateTimeOffset(2024, 5, 6, 10, 15, 30, TimeSpan.Zero)
        Dim body As New BodyBuilder With {.TextBody = "Dobrý den," & vbCrLf & vbCrLf & "posíláme poptávku.", .HtmlBody = "<p>Poptávka</p><img src=""cid:logo1"">"}
        body.Attachments.Add("poptavka.pdf", System.Text.Encoding.ASCII.GetBytes("%PDF-1.4 test"))
        body.LinkedResources.Add("logo.png", New Byte() {1, 2, 3}).ContentId = "logo1"
        msg.Body = body.ToMessageBody()
        Return msg
    End Function

    ''' <summary>
    ''' OneMailImap has to be set before forIMAP runs, because forIMAP is the call that loads the
    ''' message.
    ''' </summary>
    Private Function Load(msg As MimeMessage) As Boolean
        OneMailImap = msg
        Return New mailLoad().forIMAP()
    End Function

    ''' <summary>
    ''' COUNT comes back from Scalar as an object and is converted so it can be compared with Long
    ''' literals.
    ''' </summary>
    Private Function Count(db As String, sql As String, ParamArray values As Object()) As Long
        Return CLng(Scalar(db, sql, values))
    End Function

    <Fact>
    Public Sub ExportWritesJednaniBodyAndAttachmentsThenADuplicateAddsTheUser()
        Assert.True(Load(Message("Jana Nová <jana@firma.cz>", "Poptávka 12")))
        Assert.Equal(2, GlobalMyMail.attachments.Count)
        Assert.True(GlobalMyMail.attachments.Single(Function(a) a.File = "logo.png").inBody)
        Using boxes As New MessageBoxes
            Dim frm = OpenExportForm()
            ' The sender is person 1's address, so the first row is checked and shows FIRMA,
            ' person 1 and the name surname first.
            Dim row = frm.LVKontakt.Items(0)
            Assert.True(row.Checked)
            Assert.Equal({"FIRMA", "1", "Nová Jana"}, {row.SubItems(2).Text, row.SubItems(3).Text, row.SubItems(4).Text})
            Assert.False(frm.LbDupl.Visible)
            frm.ButtonExport.PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
            Assert.Equal({"Zpráva byla exportována do jednání."}, boxes.Texts)
        End Using
        Assert.Equal(1L, Count(dat1, "SELECT COUNT(*) FROM [JEDNANI] WHERE [FIRMA ID]='FIRMA' AND [PERS ID]=1 AND [TYP JED]='EMI' AND [FLAG PRIJEM]=1 AND [TYP KANAL]='E' AND [TEMA JED]='Poptávka 12' AND [KDO JED]='S1' AND [DATUM JED]='2024-05-06 00:00:00'"))
        Assert.Contains("posíláme poptávku.", CStr(Scalar(dat1, "SELECT [ZAZNAM JED] FROM [JEDNANI]")))
        Dim encl As String = CStr(Scalar(dat1, "SELECT [ENCL JED] FROM [JEDNANI]"))
        ' ENCL JED lists the saved files separated by CRLF: the HTML body file with a numeric
        ' suffix, then the attachments numbered in order.
        Assert.Matches("^HTMLBODY-\d+\.html\r\n1_logo\.png\r\n2_poptavka\.pdf$", encl)
        ' With _OUTMESIC=1, the files go into a yyyyMM subfolder named after the current month,
        ' not the message's date.
        Dim month As String = DateTime.Now.ToString("yyyyMM")
        For Each f In encl.Split({vbCrLf}, StringSplitOptions.None)
            Assert.True(System.IO.File.Exists(dir & "prilohy/" & month & "/" & f), f)
        Next
        ' Each saved file gets an OBJECT row whose PATHNAME is relative to the root and uses
        ' backslashes.
        Assert.Equal(3L, Count(dat2, "SELECT COUNT(*) FROM [OBJECT] WHERE [TABLE ID]='JEDNANI' AND [PATHNAME] LIKE ?", "prilohy\" & month & "\%"))
        Assert.Equal(1L, Count(dat2, "SELECT COUNT(*) FROM [DELTA] WHERE [FILE NAME]='JEDNANI' AND [AKCE]='A'"))

        ' The same message again is a duplicate: the user joins SMAN JED instead of a new record.
        Exec(dat1, "UPDATE [JEDNANI] SET [SMAN JED]='S2'")
        Assert.True(Load(Message("Jana Nová <jana@firma.cz>", "Poptávka 12")))
        Using boxes As New MessageBoxes
            Dim frm = OpenExportForm()
            Assert.True(frm.LbDupl.Visible)
            frm.ButtonExport.PerformClick()
            ' For a duplicate, a different confirmation message is expected, and no second JEDNANI
            ' record is written (374).
            Assert.Equal({"Osoby na vědomí byly v RalriTix aktualizovány!"}, boxes.Texts)
        End Using
        Assert.Equal(1L, Count(dat1, "SELECT COUNT(*) FROM [JEDNANI]"))
        Assert.Equal("S2;S1", Scalar(dat1, "SELECT [SMAN JED] FROM [JEDNANI]"))
        ' The duplicate's update is logged as one DELTA "U" row.
        Assert.Equal(1L, Count(dat2, "SELECT COUNT(*) FROM [DELTA] WHERE [FILE NAME]='JEDNANI' AND [AKCE]='U'"))
    End Sub

    <Fact>
    Public Sub LoginWindowClosesOnceTheOutlookExportIsDone()
        ' The Outlook mode is given its message as an .eml file and its owner address through two
        ' environment variables.
        Dim file As String = dir & "open.eml"
        Message("Jana Nová <jana@firma.cz>", "Poptávka 7").WriteTo(file)
        Environment.SetEnvironmentVariable("PELMEDOR_OUTLOOK_MESSAGE", file)
        Environment.SetEnvironmentVariable("PELMEDOR_OUTLOOK_OWNER", "jan@nase.cz")
        Dim login As New FrmLogin
        login.SetMainMode(EnumMainMode.Outlook)
        login.Show()
        ' Adds the data folder to the path list and selects it, as a user would pick it.
        login.ListBoxBRADATOPath.SelectedIndex = login.ListBoxBRADATOPath.Items.Add(globalBRADATOPath)
        login.TextBoxUserName.Text = "jan"
        ' Registered before the login click, because the export form opens during that click and
        ' its button must be pressed once it is enabled.
        WhenUp(Of FrmExportEmail)(Sub(frm) frm.ButtonExport.PerformClick(), Function(frm) frm.ButtonExport.Enabled)
        Using boxes As New MessageBoxes
            login.ButtonLogin.PerformClick()
            Assert.Contains("Zpráva byla exportována do jednání.", boxes.Texts)
        End Using
        ' Once the export is done, the login window ends up disposed.
        Assert.True(login.IsDisposed)
    End Sub

    <Fact>
    Public Sub PictureAttachmentPaintsInTheExportWindow()
        Dim msg = Message("Jana Nová <jana@firma.cz>", "Logo")
        Dim body As New BodyBuilder With {.TextBody = "Logo"}
        ' A real 120 by 60 PNG replaces the body, so the attachment list has an image to paint.
        Using png As New Drawing.Bitmap(120, 60), data As New MemoryStream
            png.Save(data, Drawing.Imaging.ImageFormat.Png)
            body.Attachments.Add("logo.png", data.ToArray())
        End Using
        msg.Body = body.ToMessageBody()
        Assert.True(Load(msg))
        Dim errors As New List(Of Exception)
        ' Painting errors surface through Application.ThreadException, so they are collected and
        ' must be none. The handler is removed afterwards so that later tests are unaffected.
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception)
        AddHandler Application.ThreadException, handler
        Using boxes As New MessageBoxes, frm = OpenExportForm()
            frm.lvAttach.Refresh()
            Application.DoEvents()
        End Using
        RemoveHandler Application.ThreadException, handler
        Assert.Empty(errors)
    End Sub

    <Fact>
    Public Sub CompressedBodyIsOneLineWithoutTheSignatureInBothModes()
        ' The blacklist pattern removes everything from <sig> to </sig>.
        Exec(dat2, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[MEMO1]) VALUES ('jan','_BlackList','<sig>*</sig>')")
        Environment.SetEnvironmentVariable("PELMEDOR_OUTLOOK_OWNER", "jan@nase.cz")
        For Each mode In {EnumMainMode.IMAP, EnumMainMode.Outlook}
            globalMainMode = mode
            Dim msg = Message("Jana Nová <jana@firma.cz>", "Tělo " & mode.ToString())
            ' Lines end in LF only, and the signature spans two lines.
            msg.Body = New TextPart("plain") With {.Text = "Dobrý den," & vbLf & vbLf & "posíláme poptávku." & vbLf & "<sig>Jana" & vbLf & "Nová</sig>"}
            If mode = EnumMainMode.IMAP Then
                Assert.True(Load(msg))
            Else
                msg.WriteTo(dir & "body.eml")
                Environment.SetEnvironmentVariable("PELMEDOR_OUTLOOK_MESSAGE", dir & "body.eml")
                Assert.True(New mailLoad().forOutlook())
            End If
            Using boxes As New MessageBoxes
                Dim frm = OpenExportForm()
                frm.ChBoxFiltrBlaskListText.Checked = True
                frm.ChBoxManagCompress.Checked = True
                frm.ButtonExport.PerformClick()
            End Using
            ' The cutter drops the signature and compress joins the line breaks into single
            ' spaces, which leaves the trailing space.
            Assert.Equal("Dobrý den, posíláme poptávku. ", Scalar(dat1, "SELECT [ZAZNAM JED] FROM [JEDNANI] WHERE [TEMA JED]=?", "Tělo " & mode.ToString()))
        Next
    End Sub

    <Fact>
    Public Sub AttachmentsAreNamedAndFiledByTheSettings()
        ' Together these produce the FRM short ID plus the record ID as prefix and the current
        ' date as suffix. Files go into a year folder instead of a month folder.
        For Each setting In {"_OUTPZF=1", "_OUTPCJ=1", "_OUTSDATUM=1", "_OUTMESIC=0", "_OUTROK=1"}
            Exec(dat2, "UPDATE [GENERAL] SET [TEXT1]=? WHERE [KEY1]=?", setting.Split("="c)(1), setting.Split("="c)(0))
        Next
        Assert.True(Load(Message("jana@firma.cz", "Objednávka")))
        Dim other As String = NewFolder()
        Using boxes As New MessageBoxes, frm As New FrmExportEmail
            frm.LabelBRADATOPath.Text = globalBRADATOPath
            Call New mailLoadToForm().toForm(frm)
            ' HTML saving is off and the first attachment (the logo) is unchecked. Only the PDF is
            ' saved, and it keeps its position number 2.
            frm.ChBoxSaveHtml.Checked = False
            frm.lvAttach.Items(0).Checked = False
            ' With the attachment folder outside the root, PATHNAME is stored absolute, marked
            ' with "!" and written with backslashes.
            GlobalMyMail.attachPath = other
            Dim encl As String = Nothing
            Call New ObjectCreate(frm).Uloz("JEDNANI", "1234", "FIRMA", encl)
            Dim name As String = "FRM1234-2_poptavka-" & DateTime.Now.ToString("yyyyMMdd") & ".pdf"
            Assert.Equal(name, encl)
            Assert.True(System.IO.File.Exists(other & Year & "/" & name))
            Assert.Equal("!" & other.Replace("/", "\") & Year & "\" & name, Scalar(dat2, "SELECT [PATHNAME] FROM [OBJECT] WHERE [REC ID]='1234'"))
            ' Customer 472's offers go into one folder per offer, recorded as a whole.
            Dim enclOffer As String = Nothing
            ' Customer 472's offers go to a folder per offer under 2_OBCHOD, and encl stays
            ' Nothing.
            Call New ObjectCreate(frm).Uloz("NABIDKA", "N-1", "FIRMA", enclOffer)
            Assert.Null(enclOffer)
            Assert.True(System.IO.File.Exists(dir & "2_OBCHOD/POPTAVKY UC/N-1/FRMN-1-2_poptavka-" & DateTime.Now.ToString("yyyyMMdd") & ".pdf"))
            Assert.Equal(Path.Combine("2_OBCHOD\POPTAVKY UC\", "N-1", "*.*"), Scalar(dat2, "SELECT [PATHNAME] FROM [OBJECT] WHERE [REC ID]='N-1'"))
            ' Naming options never set: the plain name.
            Exec(dat2, "DELETE FROM [GENERAL] WHERE [KEY1] IN ('_OUTPZF','_OUTSZF','_OUTPDATUM','_OUTSDATUM','_OUTPCJ','_OUTSCJ')")
            encl = Nothing
            Call New ObjectCreate(frm).Uloz("JEDNANI", "1235", "FIRMA", encl)
            Assert.Equal("2_poptavka.pdf", encl)
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub AttachmentFolderListKeepsTheChosenFolderWhenOneIsDeleted()
        ' A settings file of its own, so the other tests keep theirs.
        cfgXML = New Settings(Of Settings_Mail_Icon.XmlSettings)(False, "attach")
        cfgXML.xml.BRADATO.AttachPaths.item.Clear()
        cfgXML.xml.BRADATO.AttachPaths.item.AddRange({"/a", "/b", "/c"})
        ' Index 2 selects "/c".
        cfgXML.xml.BRADATO.AttachPaths.Inx = 2
        Using frm As New FrmAttachConfig
            frm.Show()
            frm.LBAttachPaths.SelectedIndex = 0
            ' Deleting "/a", before the chosen entry, shifts Inx so that it still points at "/c".
            frm.ButtonPathDel.PerformClick()
            Assert.Equal("/c", cfgXML.xml.BRADATO.AttachPaths.item(cfgXML.xml.BRADATO.AttachPaths.Inx))
            frm.LBAttachPaths.SelectedIndex = 1
            ' The list is now "/b", "/c", so index 1 is the chosen "/c" itself. Deleting it sets
            ' Inx to -99.
            frm.ButtonPathDel.PerformClick()
            Assert.Equal(-99, cfgXML.xml.BRADATO.AttachPaths.Inx)
        End Using
    End Sub

    <Fact>
    Public Sub ExportWindowReportsWhatItCannotReach()
        Assert.True(Load(Message("Jana Nová <jana@firma.cz>", "Bez výběru")))
        Using boxes As New MessageBoxes, frm = OpenExportForm()
            ' Leaving the company box with no contact row focused.
            frm.LVKontakt.Items.Clear()
            ' The Leave handler is not public, so it is invoked through reflection. With no rows,
            ' it reports one message.
            frm.GetType().GetMethod("ComboExistFirmaID_Leave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {frm, EventArgs.Empty})
            Assert.Single(boxes.Texts)
            ' The object root with the database closed: one message and no root.
            Bradato.CloseDB()
            ' With the database closed, RootObject_Get returns "" and adds one message.
            Assert.Equal("", clsMainFunction.RootObject_Get(globalBRADATOPath))
            Assert.Equal(2, boxes.Texts.Count)
        End Using
    End Sub

    <Fact>
    Public Sub JednaniTakesHeaderAndTheSqlFormCapsTheBody()
        Dim sqlDir = SqlFolder()
        Exec(sqlDir & "company.db", "INSERT INTO [UZIV] ([UZIV ID],[SMAN ID]) VALUES ('JAN','S9')")
        For Each folder In {dir, sqlDir}
            Assert.True(Login(folder, "jan", ""))
            Dim fresh As New mailLoad()
            ' Fills the salesman for the logged-in user, which ends up in KDO JED (S9 on the SQL
            ' form).
            globalBRADATOSmanIDbyUser = Bradato.GetSmanIDbyUZIV(globalBRADATOLogedUserID)
            GlobalMyMail.mailHead = "Od: a@b.cz"
            GlobalMyMail.listMailPrijOdde = "x@y.cz;‡a@b.cz"
            Using frm As New FrmExportEmail
                frm.TxMailBody.Text = New String("x"c, 5000)
                frm.TxMailSubject.Text = New String("s"c, 120)
                frm.ChBoxSaveHeader.Checked = True
                frm.ChBoxFLAGREAD.Checked = True
                ' Passing -1 as the person leaves PERS ID NULL. Z1, M1 and O1 land in ZAKAZKA ID,
                ' MAKCE ID and OBLAST LIST.
                Assert.True(Jednani_New(frm, "FIRMA", -1, "EMI", "EMO", "Z1", "M1", "O1"))
            End Using
        Next
        Dim access As String = CStr(Scalar(dat1, "SELECT [ZAZNAM JED] FROM [JEDNANI]"))
        Assert.StartsWith("Od: a@b.cz" & vbCrLf & vbCrLf & "xxx", access)
        ' The Access form keeps everything: the 10-character header, two CRLFs and 5000 characters
        ' make 5014.
        Assert.Equal(5014, access.Length)
        Dim sql As String = CStr(Scalar(sqlDir & "company.db", "SELECT [ZAZNAM JED] FROM [JEDNANI]"))
        ' The SQL form caps the body at 4000 characters ending in " ...", and the subject at 100
        ' characters.
        Assert.Equal(4000, sql.Length)
        Assert.EndsWith("x ...", sql)
        Assert.Equal("1|FIRMA||Z1|M1|O1|EMI|1|E|100|1|x@y.cz;‡a@b.cz|S9", Scalar(sqlDir & "company.db",
            "SELECT [JEDNANI ID] || '|' || [FIRMA ID] || '|' || IFNULL([PERS ID],'') || '|' || [ZAKAZKA ID] || '|' || [MAKCE ID] || '|' || [OBLAST LIST] || '|' || [TYP JED] || '|' || [FLAG PRIJEM] || '|' || [TYP KANAL] || '|' || LENGTH([TEMA JED]) || '|' || [FLAG READ] || '|' || [VYROBCE LIST] || '|' || [KDO JED] FROM [JEDNANI]"))
    End Sub

    <Fact>
    Public Sub BodyFiltersCutBlacklistAndCompress()
        Exec(dat2, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[MEMO1]) VALUES ('jan','_BlackList','<sig>*</sig>')")
        Exec(dat2, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[MEMO1]) VALUES ('jan','_BlackList','Sent from phone')")
        ' "<sig>bye</sig>" and the literal "Sent from phone" are removed, leaving "Hello" + "end
        ' ".
        Assert.Equal("Helloend ", blacklistCutter("Hello<sig>bye</sig>end Sent from phone"))
        ' Runs of spaces and tabs become one space, ".." becomes "." and spaces at line ends are
        ' dropped. With the third argument True, the doubled CRLF stays as a single line break;
        ' without it, the lines are joined by a space.
        Assert.Equal("a b c.d" & vbCrLf & "e", Conv2Manag("a  b" & vbTab & vbTab & "c..d " & vbCrLf & vbCrLf & " e", 0, True))
        Assert.Equal("a b c.d e", Conv2Manag("a  b" & vbTab & vbTab & "c..d " & vbCrLf & vbCrLf & " e"))
        Assert.Equal("a b", Conv2Manag("a   b c", -3))
        Assert.Equal("", Conv2Manag(""))
        ' Blacklists are read per user; eva has none, so the text comes back unchanged.
        globalBRADATOLogedUserID = "eva"
        Assert.Equal("Hello<sig>x</sig>", blacklistCutter("Hello<sig>x</sig>"))
    End Sub
End Class
