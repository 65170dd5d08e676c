''' <summary>Outlook mode through the Outlook stand-in: the open message is an .eml file.</summary>
Public Class OutlookTests
    ''' <summary>
    ''' A fresh folder per test instance. The user and GENERAL rows below go into bradato-dat2.mdb.
    ''' </summary>
    Private ReadOnly dir As String = AccessFolder()
    Private ReadOnly dat2 As String = dir & "bradato-dat2.mdb"

    Public Sub New()
        Exec(dat2, "INSERT INTO [UZIV] ([UZIV ID]) VALUES ('JAN')")
        Exec(dat2, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[LOG1]) VALUES ('jan','_OUTSAVEHDR',1)")
        ' This flag-type value of 6 later shows up as FlagIcon=6 in the .flags file. Deleting the
        ' row makes Oznac warn instead of marking.
        Exec(dat2, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[TEXT1]) VALUES ('jan','_OUTTYPFLIM','6')")
        Assert.True(Login(dir, "jan", ""))
        globalMainMode = EnumMainMode.Outlook
        Environment.SetEnvironmentVariable("PELMEDOR_OUTLOOK_OWNER", "jan@nase.cz")
    End Sub

    ''' <summary>
    ''' Writes a uniquely named .eml file and points the environment variable at it. The path is
    ''' returned so the test can check the .flags file beside it.
    ''' </summary>
    Private Function Open(from As String, ParamArray cc As String()) As String
        Dim msg = ExportTests.Message(from, "Poptávka")
        msg.To.Add(MimeKit.MailboxAddress.Parse("petr@nase.cz"))
        For Each a In cc
            msg.Cc.Add(MimeKit.MailboxAddress.Parse(a))
        Next
        Dim file As String = dir & Guid.NewGuid().ToString("N") & ".eml"
        msg.WriteTo(file)
        Environment.SetEnvironmentVariable("PELMEDOR_OUTLOOK_MESSAGE", file)
        Return file
    End Function

    <Fact>
    Public Sub IncomingAndOutgoingByBothDirectionSettings()
        ' Both direction settings, 1 and 3, are expected to give identical results.
        For Each setting In {1, 3}
            cfgXML.xml.oMailItemOutOrIn = setting
            Open("Jana <jana@firma.cz>", "eva@x.cz")
            Assert.True(New mailLoad().forOutlook())
            Assert.Equal(EnumEmailTypeInOut.typeIN, GlobalMyMail.mailTypeInOut)
            Assert.Equal({"jana@firma.cz"}, GlobalMyMail.mailEmailAddress)
            Assert.Equal("Od: jana@firma.cz" & vbCrLf & vbCrLf & "Komu: jan@nase.cz; petr@nase.cz; " & vbCrLf & "Kopie: eva@x.cz; " & vbCrLf, GlobalMyMail.mailHead)
            ' Recipients come first, each followed by "; ", then ‡ and the sender.
            Assert.Equal("jan@nase.cz; petr@nase.cz;‡jana@firma.cz", GlobalMyMail.listMailPrijOdde)
            Assert.Contains("posíláme poptávku.", GlobalMyMail.MailBody)
            Assert.Equal("Poptávka", GlobalMyMail.mailSubject)
            Assert.Equal({"1_logo.png:True", "2_poptavka.pdf:False"}, GlobalMyMail.attachments.Select(Function(a) IO.Path.GetFileName(a.FilePath) & ":" & a.inBody))
            Assert.True(GlobalMyMail.attachments.All(Function(a) System.IO.File.Exists(a.FilePath)))

            Open("jan@nase.cz", "c@d.cz")
            Assert.True(New mailLoad().forOutlook())
            Assert.Equal(EnumEmailTypeInOut.typeOUT, GlobalMyMail.mailTypeInOut)
            ' For an outgoing message the addresses are the To recipients followed by the Cc ones.
            Assert.Equal({"jan@nase.cz", "petr@nase.cz", "c@d.cz"}, GlobalMyMail.mailEmailAddress)
        Next
    End Sub

    <Fact>
    Public Sub MarkedMessageIsSeenAsExportedAndNoFlagTypeLeavesItAlone()
        Dim file = Open("jana@firma.cz")
        Assert.True(New mailLoad().forOutlook())
        Call New mailLoad_Outlook().Oznac()
        Assert.Contains("FlagIcon=6", System.IO.File.ReadAllText(file & ".flags"))
        ' Loading a marked message asks whether to continue. The answer Yes lets forOutlook still
        ' return True.
        Using boxes As New MessageBoxes(DialogResult.Yes)
            Assert.True(New mailLoad().forOutlook())
            Assert.Equal({"Zpráva již byla exportována do BRADATO." & vbCrLf & "Chcete přesto pokračovat ?"}, boxes.Texts)
        End Using

        Exec(dat2, "DELETE FROM [GENERAL] WHERE [KEY1]='_OUTTYPFLIM'")
        file = Open("jana@firma.cz")
        Assert.True(New mailLoad().forOutlook())
        Using boxes As New MessageBoxes
            Call New mailLoad_Outlook().Oznac()
            Assert.Equal({"Není vybrán typ vlajky v konfiguraci pro MS Outlook! Tato zpráva nebude označena!"}, boxes.Texts)
        End Using
        ' With no flag type configured, Oznac writes no .flags file.
        Assert.False(System.IO.File.Exists(file & ".flags"))
    End Sub
End Class
