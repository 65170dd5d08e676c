''' <summary>Contacts found by e-mail and the five ways DoplneniDoBRADATO completes them.</summary>
Public Class ContactTests
    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so this folder and both file paths are read again
    ''' for every test. dat1 receives the contact tables here, and dat2 the user, licence and DELTA
    ''' rows.
    ''' </summary>
    Private ReadOnly dir As String = AccessFolder()
    Private ReadOnly dat1 As String = dir & "bradato-dat1.mdb"
    Private ReadOnly dat2 As String = dir & "bradato-dat2.mdb"

    ''' <summary>
    ''' Seeds one contact for each lookup case. FIRMA lists info@ in EMAIL KON, and JINA lists jana@
    ''' only in EMAIL TRF. PRAZDNA has no address at all, while DUP1 and DUP2 share one address.
    ''' FIRMA's person 1 also owns jana@. The login uses lower-case "jan" against the stored "JAN"
    ''' with no password set, and must succeed before any test body runs.
    ''' </summary>
    Public Sub New()
        Exec(dat2, "INSERT INTO [UZIV] ([UZIV ID]) VALUES ('JAN')")
        Exec(dat2, "INSERT INTO [LICENCE] VALUES (0,'X')")
        Exec(dat1, "INSERT INTO [KONTAKT] ([FIRMA ID],[EMAIL KON],[POZN KON]) VALUES ('FIRMA','info@firma.cz','pozn')")
        Exec(dat1, "INSERT INTO [KONTAKT] ([FIRMA ID],[EMAIL TRF]) VALUES ('JINA','jana@firma.cz')")
        Exec(dat1, "INSERT INTO [KONTAKT] ([FIRMA ID]) VALUES ('PRAZDNA')")
        Exec(dat1, "INSERT INTO [KONTAKT] ([FIRMA ID],[EMAIL KON]) VALUES ('DUP1','obchod@dup.cz')")
        Exec(dat1, "INSERT INTO [KONTAKT] ([FIRMA ID],[EMAIL KON]) VALUES ('DUP2','obchod@dup.cz')")
        Exec(dat1, "INSERT INTO [KON OSOBA] ([FIRMA ID],[PERS ID],[JMENO PERS],[PRIJMENI PERS],[EMAIL PERS],[POZN PERS]) VALUES ('FIRMA',1,'Jana','Nová','jana@firma.cz','p')")
        Exec(dat1, "INSERT INTO [KON OSOBA] ([FIRMA ID],[PERS ID],[PRIJMENI PERS]) VALUES ('PRAZDNA',1,'Bez')")
        Assert.True(Login(dir, "jan", ""))
    End Sub

    Private Shared Function Row(ParamArray columns As String()) As ListViewItem
        Dim item As New ListViewItem("0")
        For i = 1 To 9
            item.SubItems.Add(If(i <= columns.Length, columns(i - 1), ""))
        Next
        Return item
    End Function

    <Fact>
    Public Sub FindOnLoadMatchesCompanyPersonAndSeveral()
        Dim fresh As New mailLoad()
        GlobalMyMail.mailTypeInOut = EnumEmailTypeInOut.typeOUT
        ' Four cases in order: a company address, a person's address (also listed by JINA as EMAIL
        ' TRF), an unknown address, and an address shared by two companies.
        GlobalMyMail.mailEmailAddress.AddRange({"info@firma.cz", "jana@firma.cz", "nikdo@nic.cz", "obchod@dup.cz"})
        Using boxes As New MessageBoxes, frm As New FrmExportEmail
            Call New mailLoadToForm().toForm(frm)
            ' Joins subitem 2 (company) and subitem 3 (person) with "/", so that one array shows
            ' the match for each address in list order.
            Dim cells = frm.LVKontakt.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(2).Text & "/" & r.SubItems(3).Text).ToArray()
            ' The person's company wins over the company that lists the address.
            Assert.Equal({"FIRMA/", "FIRMA/1", "/", "/"}, cells)
            ' The person's name is shown surname first.
            Assert.Equal("Nová Jana", frm.LVKontakt.Items(1).SubItems(4).Text)
            ' Exactly one warning is expected, caused by the shared address, even though several
            ' rows are looked up.
            Assert.Equal({"Bylo nalezeno více firem nebo osob." & vbNewLine & "Vybete firmu a osobu ručně."}, boxes.Texts)
        End Using
        ' Several companies on an earlier row still warn when a later row finds one person.
        GlobalMyMail.mailEmailAddress.Clear()
        ' Same addresses in reverse order: the shared address comes first and the person second.
        GlobalMyMail.mailEmailAddress.AddRange({"obchod@dup.cz", "jana@firma.cz"})
        Using boxes As New MessageBoxes, frm As New FrmExportEmail
            Call New mailLoadToForm().toForm(frm)
            Assert.Equal(1, boxes.Texts.Count)
        End Using
    End Sub

    <Fact>
    Public Sub CompletionWritesAddressesCompaniesAndPersons()
        ' DoplneniDoBRADATO hands the chosen company and person back through firma and pers. As
        ' the asserts show, pers is -1 when only a company was written.
        Dim firma As String = Nothing, pers As Integer
        Using boxes As New MessageBoxes(DialogResult.Yes)
            Dim k As New Kontakt
            ' 1: an existing company gets the address, the old one goes to its note.
            Assert.True(k.DoplneniDoBRADATO(firma, pers, Row("x@prazdna.cz", "PRAZDNA")))
            ' FIRMA's old info@ is appended to the existing note "pozn" after a line break, as
            ' checked at 81.
            Assert.True(k.DoplneniDoBRADATO(firma, pers, Row("novy@firma.cz", "FIRMA")))
            Assert.Equal({"FIRMA", "-1"}, {firma, CStr(pers)})
            ' 2: an existing person likewise.
            Assert.True(k.DoplneniDoBRADATO(firma, pers, Row("jana2@firma.cz", "FIRMA", "1")))
            Assert.Equal(1, pers)
            ' 3: a new person under an existing company.
            Assert.True(k.DoplneniDoBRADATO(firma, pers, Row("petr@firma.cz", "FIRMA", "", "", "", "Petr", "Novák", "Ing.", "123")))
            Assert.Equal(2, pers)
            ' 4: a new company with a person, 5: a new company alone.
            Assert.True(k.DoplneniDoBRADATO(firma, pers, Row("eva@nova.cz", "", "", "", "NOVA", "Eva", "Malá", "", "")))
            Assert.Equal({"NOVA", "1"}, {firma, CStr(pers)})
            ' With no names given, the address and phone land on the new company row itself.
            Assert.True(k.DoplneniDoBRADATO(firma, pers, Row("info@jina.cz", "", "", "", "JINA2", "", "", "", "555")))
            Assert.Equal({"JINA2", "-1"}, {firma, CStr(pers)})
            ' A person's address written, then replaced; a company address replaced with no note yet.
            Assert.True(k.DoplneniDoBRADATO(firma, pers, Row("bez@prazdna.cz", "PRAZDNA", "1")))
            Assert.True(k.DoplneniDoBRADATO(firma, pers, Row("bez2@prazdna.cz", "PRAZDNA", "1")))
            Assert.True(k.DoplneniDoBRADATO(firma, pers, Row("nakup@dup.cz", "DUP1")))
            ' Six of the nine calls leave a message.
            Assert.Equal(6, boxes.Texts.Count)
        End Using
        Assert.Equal("bez2@prazdna.cz|" & vbNewLine & "bez@prazdna.cz", Scalar(dat1, "SELECT [EMAIL PERS] || '|' || [POZN PERS] FROM [KON OSOBA] WHERE [FIRMA ID]='PRAZDNA'"))
        Assert.Equal("nakup@dup.cz|" & vbNewLine & "obchod@dup.cz", Scalar(dat1, "SELECT [EMAIL KON] || '|' || [POZN KON] FROM [KONTAKT] WHERE [FIRMA ID]='DUP1'"))
        ' The three person updates come from the calls at 61, 72 and 73.
        Assert.Equal(3L, Scalar(dat2, "SELECT COUNT(*) FROM [DELTA] WHERE [AKCE]='U' AND [FILE NAME]='KON OSOBA'"))
        Assert.Equal("x@prazdna.cz", Scalar(dat1, "SELECT [EMAIL KON] FROM [KONTAKT] WHERE [FIRMA ID]='PRAZDNA'"))
        Assert.Equal("novy@firma.cz|pozn" & vbNewLine & "info@firma.cz", Scalar(dat1, "SELECT [EMAIL KON] || '|' || [POZN KON] FROM [KONTAKT] WHERE [FIRMA ID]='FIRMA'"))
        Assert.Equal("jana2@firma.cz|p" & vbNewLine & "jana@firma.cz", Scalar(dat1, "SELECT [EMAIL PERS] || '|' || [POZN PERS] FROM [KON OSOBA] WHERE [PERS ID]=1"))
        Assert.Equal("petr@firma.cz|Ing.|123", Scalar(dat1, "SELECT [EMAIL PERS] || '|' || [TITUL PERS] || '|' || [TEL PERS] FROM [KON OSOBA] WHERE [FIRMA ID]='FIRMA' AND [PERS ID]=2"))
        Assert.Equal(1L, Scalar(dat1, "SELECT COUNT(*) FROM [KONTAKT] WHERE [FIRMA ID]='NOVA' AND [EMAIL KON]=''"))
        Assert.Equal("eva@nova.cz", Scalar(dat1, "SELECT [EMAIL PERS] FROM [KON OSOBA] WHERE [FIRMA ID]='NOVA' AND [PERS ID]=1"))
        Assert.Equal("info@jina.cz|555", Scalar(dat1, "SELECT [EMAIL KON] || '|' || [TEL KON] FROM [KONTAKT] WHERE [FIRMA ID]='JINA2'"))
        ' Six updates in all: the three person updates plus the company updates at 57, 58 and 74.
        Assert.Equal(6L, Scalar(dat2, "SELECT COUNT(*) FROM [DELTA] WHERE [AKCE]='U'"))
        ' Four additions: the person at 64, the company and person at 67, and the company at 69.
        Assert.Equal(4L, Scalar(dat2, "SELECT COUNT(*) FROM [DELTA] WHERE [AKCE]='A'"))
    End Sub
End Class
