Imports MimeKit

''' <summary>Offer and order from the export window's "others" menu, and customer 390's order import.</summary>
Public Class DocumentTests
    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so the folder and both paths are read again for
    ''' every test.
    ''' </summary>
    Private ReadOnly dir As String = AccessFolder()
    Private ReadOnly dat1 As String = dir & "bradato-dat1.mdb"
    Private ReadOnly dat2 As String = dir & "bradato-dat2.mdb"

    ''' <summary>
    ''' Brings each Fact to a logged-in IMAP session holding a message from FIRMA with the given
    ''' files attached. Only the licence serial and the files vary between Facts, and the serial
    ''' picks the customer-specific behaviour tested below. It seeds the user with salesman S1, the
    ''' attachment folder, all naming options set to "0", numbering patterns for NABIDKA and ORDR,
    ''' the object root, FIRMA, and two price-list items (one with a second code, one without).
    ''' </summary>
    Private Sub Prepare(serialNo As String, ParamArray files As String())
        Exec(dat2, "INSERT INTO [UZIV] ([UZIV ID],[SMAN ID]) VALUES ('JAN','S1')")
        Exec(dat2, "INSERT INTO [LICENCE] VALUES (0,?)", serialNo)
        ' The attachment folder is stored in Windows form with a trailing backslash.
        Exec(dat2, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[TEXT1]) VALUES ('jan','_OUTADRPRILOH',?)", dir.Replace("/", "\") & "prilohy\")
        For Each setting In {"_OUTPZF", "_OUTSZF", "_OUTPDATUM", "_OUTSDATUM", "_OUTPCJ", "_OUTSCJ", "_OUTMESIC", "_OUTROK"}
            Exec(dat2, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[TEXT1]) VALUES ('jan',?,'0')", setting)
        Next
        For Each doc In {"NABIDKA=N", "ORDR=O"}
            ' "NABIDKA=N" becomes KEY2 "NABIDKA", mask "N-*" and pattern "N-rrrr-0001"; ORDR gets
            ' the same with "O".
            Exec(dat1, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[KEY2],[TEXT1],[TEXT5]) VALUES ('_RANGE','0',?,?,?)",
                 doc.Split("="c)(0), doc.Split("="c)(1) & "-*", doc.Split("="c)(1) & "-rrrr-0001")
        Next
        ' KEY2 takes at most the first 32 characters of the folder path, without its trailing
        ' slash, while MEMO1 holds the whole root.
        Exec(dat2, "INSERT INTO [GENERAL] ([USERNAME],[KEY2],[MEMO1]) VALUES ('_ROOT_OBJECT',?,?)", Left(dir.TrimEnd("/"c), 32), dir.Replace("/", "\"))
        Exec(dat1, "INSERT INTO [KONTAKT] ([FIRMA ID],[EMAIL KON]) VALUES ('FIRMA','info@firma.cz')")
        Exec(dat1, "INSERT INTO [CENIK] VALUES ('MAT-100','CTO-100','Šroub M6','ks')")
        Exec(dat1, "INSERT INTO [CENIK] VALUES ('M-200',NULL,'Matice M6','ks')")
        Assert.True(Login(dir, "jan", ""))
        globalMainMode = EnumMainMode.IMAP
        Dim msg As New MimeMessage
        msg.From.Add(MailboxAddress.Parse("info@firma.cz"))
        msg.To.Add(MailboxAddress.Parse("jan@nase.cz"))
        msg.Subject = "Objednávka"
        Dim body As New BodyBuilder With {.TextBody = "viz příloha"}
        For Each f In files
            ' Attachment files are read from the "data" folder under the application path.
            body.Attachments.Add(Path.Combine(myFile.App_Path(False), "data", f))
        Next
        msg.Body = body.ToMessageBody()
        OneMailImap = msg
        Assert.True(New mailLoad().forIMAP())
    End Sub

    ''' <summary>
    ''' Wraps the query so that GROUP_CONCAT joins column x of every row with "#", then splits the
    ''' result back into an array. The query must name its column x, and its values must not contain
    ''' "#". A query with no rows yields NULL, which comes back as a single empty string.
    ''' </summary>
    Private Function Lines(db As String, sql As String) As String()
        Dim text = CStr(Scalar(db, "SELECT GROUP_CONCAT(x, '#') FROM (" & sql & ")"))
        Return If(text, "").Split("#"c)
    End Function

    <Fact>
    Public Sub OfferAndOrderGetNumbersAndCsvLines()
        Prepare("CZ-472-01", "polozky.csv")
        Dim year = DateTime.Now.Year
        Using boxes As New MessageBoxes, frm = OpenExportForm()
            frm.ContextMenuDoklady_Nabidka.PerformClick()
            frm.ContextMenuDoklady_PObj.PerformClick()
            Assert.Equal({"Conversion from string """" to type 'Double' is not valid.", "Doklad 'N-" & year & "-0001' byl vytvořen.",
                          "Conversion from string """" to type 'Double' is not valid.", "Doklad 'O-" & year & "-0001' byl vytvořen."}, boxes.Texts)
        End Using
        ' The offer and the order each receive the same two CSV lines, numbered 001 and 002.
        Assert.Equal({"001 A123 5.0 ks", "002 E55 12.0 m"}, Lines(dat1, "SELECT [POZICE] || ' ' || [MAT ID] || ' ' || [MNOZSTVI] || ' ' || [MJ] AS x FROM [NAB POL] WHERE [NABID ID]='N-" & year & "-0001' ORDER BY [POZICE]"))
        Assert.Equal({"001 A123 5.0 ks", "002 E55 12.0 m"}, Lines(dat1, "SELECT [POZICE] || ' ' || [MAT ID] || ' ' || [MNOZSTVI] || ' ' || [MJ] AS x FROM [ORDR POL] WHERE [ORDR ID]='O-" & year & "-0001' ORDER BY [POZICE]"))
        Assert.Equal("FIRMA|Objednávka|S1", Scalar(dat1, "SELECT [FIRMA ID] || '|' || [NAZEV NAB] || '|' || [SMAN2 ID] FROM [NABIDKA]"))
        Assert.Equal("FIRMA|S1", Scalar(dat1, "SELECT [FIRMA ID] || '|' || [SMAN2 ID] FROM [ORDR]"))
        ' One DELTA row is logged for each created document.
        Assert.Equal(2L, Scalar(dat2, "SELECT COUNT(*) FROM [DELTA] WHERE [FILE NAME] IN ('NABIDKA','ORDR')"))
        ' Customer 472: the offer's attachments go into its own folder; the order's into the attachment folder.
        Assert.True(System.IO.File.Exists(dir & "2_OBCHOD/POPTAVKY UC/N-" & year & "-0001/1_polozky.csv"))
        Assert.True(System.IO.File.Exists(dir & "prilohy/1_polozky.csv"))
    End Sub

    <Fact>
    Public Sub Customer390ImportsCsvThenAppendsTheXlsOfTheSameOrder()
        ' The CSV and the XLS carry the same order number, 4500123.
        Prepare("CZ-390-01", "po390.csv", "po390.xls")
        Dim ordr = "O-" & DateTime.Now.Year & "-0001"
        Using boxes As New MessageBoxes(DialogResult.Yes), frm = OpenExportForm()
            frm.ContextMenuDoklady_PObj.PerformClick()
            ' X999 is not in CENIK. It is reported here and stored as row 002 with no MAT ID, with
            ' the code kept in the line's name.
            Assert.Equal("Nenalezená čísla zboží v objednávce 4500123/[" & ordr & "]:" & vbNewLine & "002 - X999" & vbNewLine, boxes.Texts(0))
            ' The XLS names an order that already exists. Its lines are then appended to it as
            ' rows 004 and 005 instead of creating a second order.
            Assert.StartsWith("Již existuje přijatá objednávka '" & ordr & "' s číslem: '4500123'.", boxes.Texts(1))
            Assert.Equal("Export objednávky 4500123/[" & ordr & "] byl dokončen!", boxes.Texts(2))
            ' Four messages are expected in all; the last one is not checked by text.
            Assert.Equal(4, boxes.Texts.Count)
        End Using
        Assert.Equal("Obladex Obdazo GmbH.|4500123|" & CStr(New Date(2024, 3, 15)) & "|" & CStr(New Date(2024, 4, 1)),
                     Scalar(dat1, "SELECT [FIRMA ID] || '|' || [CIS OBJ] || '|' || ([DAT ORD] || '') || '|' || ([DAT POZAD] || '') FROM [ORDR]"))
        Assert.Equal({"001|1|MAT-100|Šroub M6|ks|5.0", "002|1||X999; Neznámé||1.0", "003|10||Poznámka k dodávce||1.0", "004|1|MAT-100|Šroub M6|ks|5.0", "005|1|M-200|Matice M6|ks|2.5"},
                     Lines(dat1, "SELECT [POZICE] || '|' || [TYP TISK POL] || '|' || IFNULL([MAT ID],'') || '|' || [NAZEV ORDR POL] || '|' || IFNULL([MJ],'') || '|' || [MNOZSTVI] AS x FROM [ORDR POL] ORDER BY [POZICE]"))
    End Sub

    <Fact>
    Public Sub Customer390ImportsACsvWithEmptyCellsAndNoDeliveryRow()
        ' Upper-case extension, no order date, an empty cell inside the line, no "Delivery Address" row.
        Prepare("CZ-390-01", "PO390B.CSV")
        Dim ordr = "O-" & DateTime.Now.Year & "-0001"
        Using boxes As New MessageBoxes, frm = OpenExportForm()
            frm.ContextMenuDoklady_PObj.PerformClick()
            Assert.Equal("Export objednávky 4500777/[" & ordr & "] byl dokončen!", boxes.Texts(0))
        End Using
        ' No order date in the file leaves DAT ORD NULL, while the delivery date is still read.
        Assert.Equal("4500777||" & CStr(New Date(2024, 4, 1)), Scalar(dat1, "SELECT [CIS OBJ] || '|' || IFNULL([DAT ORD],'') || '|' || ([DAT POZAD] || '') FROM [ORDR]"))
        ' The empty cell does not shift the columns: the single line keeps M-200 with quantity
        ' 4.0.
        Assert.Equal({"001|1|M-200|Matice M6|ks|4.0"},
                     Lines(dat1, "SELECT [POZICE] || '|' || [TYP TISK POL] || '|' || IFNULL([MAT ID],'') || '|' || [NAZEV ORDR POL] || '|' || IFNULL([MJ],'') || '|' || [MNOZSTVI] AS x FROM [ORDR POL] ORDER BY [POZICE]"))
    End Sub
End Class
