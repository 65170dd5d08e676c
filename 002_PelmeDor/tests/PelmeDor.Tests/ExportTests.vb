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

    Public Sub New()
        Exec(dat2, "INSERT INTO [UZIV] ([UZIV ID],[SMAN ID]) VALUES ('JAN','S1')")
        Exec(dat2, "INSERT INTO [LICENCE] VALUES (0,'CZ-472-01')")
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

    Private Function Load(msg As MimeMessage) As Boolean
        OneMailImap = msg
        Return New mailLoad().forIMAP()
    End Function

    ''' <summary>Shows the export window as the program does, after the windows it hides.</summary>
    Private Function OpenExportForm() As FrmExportEmail
        For Each name In {"FrmLogin", "FrmIMAPselectMail"}
            If Application.OpenForms(name) Is Nothing Then
                Dim opener As New Form With {.Name = name}
                opener.Show()
            End If
        Next
        Dim frm As New FrmExportEmail
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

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
        Assert.Matches("^HTMLBODY-\d+\.html\r\n1_logo\.png\r\n2_poptavka\.pdf$", encl)
        Dim month As String = DateTime.Now.ToString("yyyyMM")
        For Each f In encl.Split({vbCrLf}, StringSplitOptions.None)
            Assert.True(System.IO.File.Exists(dir & "prilohy/" & month & "/" & f), f)
        Next
        Assert.Equal(3L, Count(dat2, "SELECT COUNT(*) FROM [OBJECT] WHERE [TABLE ID]='JEDNANI' AND [PATHNAME] LIKE ?", "prilohy\" & month & "\%"))
        Assert.Equal(1L, Count(dat2, "SELECT COUNT(*) FROM [DELTA] WHERE [FILE NAME]='JEDNANI' AND [AKCE]='A'"))

        ' The same message again is a duplicate: the user joins SMAN JED instead of a new record.
        Exec(dat1, "UPDATE [JEDNANI] SET [SMAN JED]='S2'")
        Assert.True(Load(Message("Jana Nová <jana@firma.cz>", "Poptávka 12")))
        Using boxes As New MessageBoxes
            Dim frm = OpenExportForm()
            Assert.True(frm.LbDupl.Visible)
            frm.ButtonExport.PerformClick()
            Assert.Equal({"Osoby na vědomí byly v RalriTix aktualizovány!"}, boxes.Texts)
        End Using
        Assert.Equal(1L, Count(dat1, "SELECT COUNT(*) FROM [JEDNANI]"))
        Assert.Equal("S2;S1", Scalar(dat1, "SELECT [SMAN JED] FROM [JEDNANI]"))
        Assert.Equal(1L, Count(dat2, "SELECT COUNT(*) FROM [DELTA] WHERE [FILE NAME]='JEDNANI' AND [AKCE]='U'"))
    End Sub
End Class
