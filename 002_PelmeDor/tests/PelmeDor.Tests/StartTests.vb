<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    <Fact>
    Public Sub ModeComesFromTheArguments()
        ' Only "IMAP" selects IMAP mode. An empty argument list or any other word falls back to
        ' Outlook.
        Assert.Equal(EnumMainMode.IMAP, Program.ModeFromArgs({"IMAP"}))
        Assert.Equal(EnumMainMode.Outlook, Program.ModeFromArgs({}))
        Assert.Equal(EnumMainMode.Outlook, Program.ModeFromArgs({"other"}))
    End Sub

    <Fact>
    Public Sub FixFilePathLeavesPlainAscii()
        ' The expected results show diacritics reduced to base letters (í, č, ó, ź). Spaces and
        ' punctuation become "_" or vanish, and the extension dot is kept.
        Assert.Equal("Nabidka_v2__c1.pdf", clsMainFunction.FixFilePath("Nabídka (v2), č.1.pdf"))
        ' Ł is not reduced to a letter but becomes "_". Square brackets are kept.
        Assert.Equal("_odz[plan].txt", clsMainFunction.FixFilePath("Łódź [plán].txt"))
        ' The characters ':', '*' and '?' are dropped outright.
        Assert.Equal("abc.msg", clsMainFunction.FixFilePath("a:b*c?.msg"))
    End Sub

    <Fact>
    Public Sub MigrationSplitsOldSettingsPerUser()
        Dim dir As String = myFile.App_Path(False)
        Dim old As String = Path.Combine(dir, "Settings.xml")
        ' Earlier outputs are deleted first, so the assertions only see files written by this run.
        For Each f In {"Settings-jan.xml", "Settings-eva.xml", "Settings.xml.migrate"}
            File.Delete(Path.Combine(dir, f))
        Next
        ' One combined file holds an element per user. eva has only paths and a port, so its other
        ' settings must come from defaults.
        File.WriteAllText(old,
            "<?xml version=""1.0""?><Settings>" &
            "<jan><BRADATOUserName>30-3B-34</BRADATOUserName><BRADATOPassword>2E-3B-30-34-3F</BRADATOPassword>" &
            "<BRADATOPath Inx=""1""><item>/data/a/</item><item>/data/b/</item></BRADATOPath>" &
            "<BRADATOAttachPaths Inx=""0""><item>/attach/</item></BRADATOAttachPaths>" &
            "<AutoLogin>true</AutoLogin><AutoLoginTime>7</AutoLoginTime><oMailItemOutOrIn>1</oMailItemOutOrIn>" &
            "<IMAPserver>imap.x</IMAPserver><IMAPport>143</IMAPport><IMAPuser>30-3B-34</IMAPuser><IMAPpass>2E-3B-30-34-3F</IMAPpass>" &
            "<IMAPfolder>INBOX</IMAPfolder><IMAPfolderOut>Done</IMAPfolderOut><ImapSelectOpen>true</ImapSelectOpen></jan>" &
            "<eva><BRADATOPath Inx=""0""><item>/data/e/</item></BRADATOPath><BRADATOAttachPaths Inx=""-1""/><IMAPport>993</IMAPport></eva>" &
            "</Settings>")

        Call New xml_migration().make()

        ' Migration removes the old file and leaves a copy with the .migrate suffix.
        Assert.False(File.Exists(old))
        Assert.True(File.Exists(old & ".migrate"))
        Dim jan As New Settings(Of Settings_Mail_Icon.XmlSettings)(False, "jan")
        Assert.Equal("jan", jan.xml.BRADATO.UserNameDecrypt)
        Assert.Equal("tajne", jan.xml.BRADATO.PasswordDecrypt)
        Assert.Equal({"/data/a/", "/data/b/"}, jan.xml.BRADATO.Path.item)
        Assert.Equal(1, jan.xml.BRADATO.Path.Inx)
        Assert.Equal(7, jan.xml.AutoLoginTime)
        Assert.Equal(143, jan.xml.IMAP.port)
        Assert.Equal("tajne", jan.xml.IMAP.passDecrypt)
        Assert.True(jan.xml.IMAP.SelectOpen)
        ' The False in the constructor and the user names read back the per-user files that
        ' migration wrote.
        Dim eva As New Settings(Of Settings_Mail_Icon.XmlSettings)(False, "eva")
        Assert.Equal({"/data/e/"}, eva.xml.BRADATO.Path.item)
        ' AutoLogin is absent for eva, so it stays false after migration.
        Assert.False(eva.xml.AutoLogin)
    End Sub

    <Fact>
    Public Sub LoginListShowsSavedDataFoldersWithSelection()
        ' A separate settings name keeps this list's paths out of the other tests' settings.
        cfgXML = New Settings(Of Settings_Mail_Icon.XmlSettings)(False, "listbox")
        cfgXML.xml.BRADATO.Path.item.Clear()
        cfgXML.xml.BRADATO.Path.item.AddRange({"/d/1/", "/d/2/"})
        cfgXML.xml.BRADATO.Path.Inx = 1
        Using box As New ListBox
            ' The list is filled from the path items, and the item at Inx is selected (Inx 1
            ' selects "/d/2/").
            xml_settings.Settings_BRADATOPath_GetToListBox(box)
            Assert.Equal(2, box.Items.Count)
            Assert.Equal("/d/2/", box.SelectedItem)
        End Using
    End Sub
End Class
