' Matches the e-mail addresses listed in a ListView against the company table KONTAKT and the
' person table KON OSOBA over OLE DB, then writes the user's choices back. FindOnLoad fills each
' row's company id, person id and name (columns 2–4) from two searches. CheckLogicFill checks the
' checked rows before export. DoplneniDoBRADATO then handles one row at a time: it picks a case
' from which columns are filled, updates or inserts rows, and returns the ids by reference. Every
' change is recorded through Bradato.DeltaRec, and failures are logged, shown in a message box and
' reported as False.
Imports System.Data.OleDb
Imports PelmeDor.clsMainFunction

Public Class Kontakt


    ''' <summary>
    ''' Returns True only when at least one row is checked and every checked row has a company id
    ''' (column 2) or a new company name (column 5). Otherwise it names the first failing address in
    ''' a message and returns False. Any exception, such as a row with too few subitems, is logged,
    ''' shown, and also gives False.
    ''' </summary>
    Public Function CheckLogicFill(ByRef LVKontakt As ListView) As Boolean

        Try
            Dim myEmail As String
            Dim myFirma As String
            Dim myFirma_NAP As String
            Dim MakeOperation As Boolean = False

            ' This first pass only looks for any checked row, so an empty list or a list with
            ' nothing checked fails before any per-row check.
            For Each lr As ListViewItem In LVKontakt.Items
                If lr.Checked Then
                    MakeOperation = True
                    Exit For
                End If
            Next

            If Not (MakeOperation) Then
                MsgBox("Není označen žádný email k exportu!", MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
                Return False
            End If

            For Each itm As ListViewItem In LVKontakt.Items
                If itm.Checked Then
                    myEmail = itm.SubItems(1).Text
                    myFirma = itm.SubItems(2).Text
                    myFirma_NAP = itm.SubItems(5).Text

                    ' The row fails only when both columns are empty; a row with column 2 empty
                    ' and column 5 set to a new name passes.
                    If myIsNull(myFirma) And myIsNull(myFirma_NAP) Then
                        MsgBox("Pro email " & myEmail & " není vyplněna firma!", MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
                        Return False
                    End If
                End If
            Next

            Return True

        Catch ex As Exception
            PrileRa.logWrite.Add(PrileRa.EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' For each row, searches by that row's address, first in KONTAKT and then in KON OSOBA, and
    ''' writes the results into the same row. One command object is reused, and each reader is
    ''' closed before the next query runs. After the loop the first row is focused and selected, a
    ''' lone row is checked, and one message at the end covers every row that had several matches.
    ''' </summary>
    Public Sub FindOnLoad(ByRef frm As FrmExportEmail)

        Dim mySQL As String
        Dim Email As String
        ' Row index kept in step with the For Each, so Items(rcd) is always the current row lr.
        Dim rcd As Integer = 0
        Dim DBcmd As New OleDbCommand
        Dim reader As OleDbDataReader
        Dim myCounter As Integer = 0
        ' Shared across all rows; once any row keeps more than one match, the single message after
        ' the loop is shown.
        Dim Multi As Boolean = False

        Try
            For Each lr As ListViewItem In frm.LVKontakt.Items

                Email = lr.SubItems(1).Text
                Dim MultiEarlierRows As Boolean = Multi

                frm.LVKontakt.Items(rcd).SubItems(8).Text = "p."       ' platnost dat

                ' --- 1 krok KONTAKT ---
                mySQL = String.Format("SELECT [EMAIL KON], [FIRMA ID] 
                           FROM [KONTAKT]
                           WHERE ([EMAIL KON] Like '%{0}%'
                           OR [EMAIL TRF] Like '%{1}%')", SqlText(Email), SqlText(Email))

                ' The validity filter is appended after the parenthesised OR group, so it applies
                ' to both address columns. The '%...%' patterns match the address anywhere inside
                ' a stored value, and SqlText doubles any quote in it.
                If cfgXML.xml.FindKontaktPlatnost Then mySQL = mySQL & " AND [PLATNOST] = 1"

                DBcmd.Connection = Bradato.mDBSwitch(1)
                DBcmd.CommandText = mySQL
                reader = DBcmd.ExecuteReader

                ' With no company match, column 2 is emptied, so a value left from an earlier load
                ' does not survive.
                If Not reader.HasRows Then
                    frm.LVKontakt.Items(rcd).SubItems(2).Text = Nothing
                Else
                    myCounter = 0
                    Do While reader.Read()
                        myCounter = myCounter + 1
                        ' On the second row the id written by the first row is blanked and reading
                        ' stops. One match leaves that FIRMA ID, and two or more leave column 2
                        ' empty; for example, three matches give "" and set Multi.
                        If myCounter > 1 Then
                            Multi = True
                            frm.LVKontakt.Items(rcd).SubItems(2).Text = ""
                            Exit Do
                        End If
                        frm.LVKontakt.Items(rcd).SubItems(2).Text = reader.Item("FIRMA ID").ToString
                    Loop
                End If
                reader.Close()


                ' --- 2 krok KON OSOBA ---
                mySQL = String.Format("SELECT * FROM [KON OSOBA] 
                           WHERE ([EMAIL PERS] Like '%{0}%' 
                           OR [EMAIL TRO] Like '%{1}%' 
                           OR [EMAIL PRIVAT] Like '%{2}%')", SqlText(Email), SqlText(Email), SqlText(Email))

                If cfgXML.xml.FindKontaktPlatnost Then mySQL = mySQL & " AND [PLATNOST PERS] = 1"

                DBcmd.Connection = Bradato.mDBSwitch(1)
                DBcmd.CommandText = mySQL
                reader = DBcmd.ExecuteReader

                ' Step 2 runs even when step 1 found a company, so a person match overwrites
                ' column 2 with the person's company. With no person rows, whatever step 1 left
                ' stays.
                If reader.HasRows Then
                    myCounter = 0
                    Do While reader.Read()
                        myCounter = myCounter + 1
                        ' Same rule as step 1: a second matching person blanks company, person id
                        ' and name rather than keeping the first hit.
                        If myCounter > 1 Then
                            Multi = True
                            frm.LVKontakt.Items(rcd).SubItems(2).Text = ""
                            frm.LVKontakt.Items(rcd).SubItems(3).Text = ""
                            frm.LVKontakt.Items(rcd).SubItems(4).Text = ""
                            Exit Do
                        End If
                        frm.LVKontakt.Items(rcd).SubItems(2).Text = reader.Item("FIRMA ID").ToString
                        frm.LVKontakt.Items(rcd).SubItems(3).Text = reader.Item("PERS ID").ToString
                        ' The name column shows the surname first, then the first name, separated
                        ' by a space.
                        frm.LVKontakt.Items(rcd).SubItems(4).Text = reader.Item("PRIJMENI PERS").ToString & " " & reader.Item("JMENO PERS").ToString
                    Loop
                    ' A single person match clears a value set in step 1 for this row; one set for
                    ' an earlier row stays.
                    If myCounter = 1 Then Multi = MultiEarlierRows
                End If
                reader.Close()

                rcd = rcd + 1
            Next
            ' With an empty list, Items(0) raises an exception, which the Catch logs and shows.
            frm.LVKontakt.Items(0).Focused = True
            frm.LVKontakt.Items(0).Selected = True
            ' A single address is checked automatically so it can be exported without a click.
            If frm.LVKontakt.Items.Count = 1 Then frm.LVKontakt.Items(0).Checked = True
            If Multi Then MsgBox("Bylo nalezeno více firem nebo osob." & vbNewLine & "Vybete firmu a osobu ručně.", MsgBoxStyle.Information, "BRADATO Mail Icon")

        Catch ex As Exception
            PrileRa.logWrite.Add(PrileRa.EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        Finally
            DBcmd = Nothing
            reader = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Picks one of five cases from which of columns 2, 3, 5, 6 and 7 are filled. It returns the
    ''' company id in retFirmaID and the person id in retPersID, with -1 meaning no person. It
    ''' returns False when creating a new company fails or an exception occurs. When no case
    ''' matches, it returns True and leaves both by-ref values unchanged.
    ''' </summary>
    Public Function DoplneniDoBRADATO(ByRef retFirmaID As String, ByRef retPersID As Integer, item As ListViewItem) As Boolean

        Dim wEmail As String = item.SubItems(1).Text
        Dim wFirmaID As String = item.SubItems(2).Text
        Dim wPersID As String = item.SubItems(3).Text
        Dim wFirmaNAP As String = item.SubItems(5).Text
        Dim wPersonJmeno As String = item.SubItems(6).Text
        Dim wPersonPrijmeni As String = item.SubItems(7).Text
        Dim wPersonTitul As String = item.SubItems(8).Text
        Dim wPersonTelefon As String = item.SubItems(9).Text

        Dim mySQL As String
        Dim DBcmd As New OleDbCommand
        Dim DBcmdNQ As New OleDbCommand
        Dim reader As OleDbDataReader

        Dim Ret As Boolean = True

        Try
            ' Case 1: an existing company with no person and no new data. When
            ' MsgboxKonDoplneniEmail is True, nothing is read or asked and only the ids are
            ' returned. Otherwise the user is offered to fill an empty company address or to
            ' replace a different one.
            If Not (myIsNull(wFirmaID)) And myIsNull(wPersID) And myIsNull(wFirmaNAP) And myIsNull(wPersonJmeno) And myIsNull(wPersonPrijmeni) Then

                If Not cfgXML.xml.MsgboxKonDoplneniEmail Then
                    mySQL = "SELECT [KONTAKT].* FROM [KONTAKT] WHERE [KONTAKT].[FIRMA ID]='" & SqlText(wFirmaID) & "'"
                    DBcmd.Connection = Bradato.mDBSwitch(1)
                    DBcmd.CommandText = mySQL
                    reader = DBcmd.ExecuteReader

                    ' Each returned row gets its own prompt, and every UPDATE targets all rows
                    ' with that FIRMA ID.
                    Do While reader.Read()
                        If myIsNull(reader.Item("EMAIL KON").ToString) Then
                            If MsgBox("Přejete si zapsat email adresu '" & wEmail & "' kontaktu '" & wFirmaID & "' ?", vbInformation + vbYesNo, "BRADATO Dotaz...") = MsgBoxResult.Yes Then

                                DBcmdNQ.Connection = Bradato.mDBSwitch(1)
                                DBcmdNQ.CommandText = "UPDATE [KONTAKT] SET [EMAIL KON] = '" & SqlText(wEmail) & "' WHERE [FIRMA ID] = '" & SqlText(wFirmaID) & "'"
                                DBcmdNQ.ExecuteNonQuery()
                                ' Records the change with kind "U", keyed by the company id.
                                Bradato.DeltaRec("U", wFirmaID, "KONTAKT")

                            End If
                        Else
                            ' Both sides are upper-cased, so addresses differing only in letter
                            ' case count as equal and no prompt appears.
                            If UCase(reader.Item("EMAIL KON").ToString) <> UCase(wEmail) Then
                                If MsgBox("Přejete si přepsat stavající adresu '" & reader.Item("EMAIL KON").ToString & "' adresou '" & wEmail & "' ?",
                                    vbInformation + vbYesNo, "BRADATO Dotaz...") = MsgBoxResult.Yes Then

                                    DBcmdNQ.Connection = Bradato.mDBSwitch(1)
                                    DBcmdNQ.CommandText = "UPDATE [KONTAKT] SET [EMAIL KON] = '" & SqlText(wEmail) & "', [POZN KON] = ? WHERE [FIRMA ID] = '" & SqlText(wFirmaID) & "'"
                                    ' Joined here, so an empty (NULL) note still gets the old address.
                                    DBcmdNQ.Parameters.AddWithValue("@p1", reader.Item("POZN KON").ToString & vbNewLine & reader.Item("EMAIL KON").ToString)
                                    DBcmdNQ.ExecuteNonQuery()
                                    Bradato.DeltaRec("U", wFirmaID, "KONTAKT")

                                End If
                            End If
                        End If
                    Loop

                    ' The reader is opened and closed only inside this branch; when the setting
                    ' skips it, the Finally block just drops the references.
                    reader.Close()
                    DBcmd = Nothing
                    DBcmdNQ = Nothing
                End If

                retFirmaID = wFirmaID
                ' -1 tells the caller that the address was attached to the company, not to a
                ' person.
                retPersID = -1

            ElseIf Not (myIsNull(wFirmaID)) And Not (myIsNull(wPersID)) And myIsNull(wFirmaNAP) And myIsNull(wPersonJmeno) And myIsNull(wPersonPrijmeni) Then

                If Not cfgXML.xml.MsgboxKonDoplneniEmail Then
                    ' Case 2: existing company and person id; the same fill-or-replace logic runs
                    ' on the KON OSOBA row. The person id is concatenated unquoted through CInt,
                    ' so non-numeric text in column 3 throws and ends in the Catch.
                    mySQL = "SELECT [KON OSOBA].* FROM [KON OSOBA] WHERE [FIRMA ID]='" & SqlText(wFirmaID) & "' AND [PERS ID]=" & CInt(wPersID)
                    DBcmd.Connection = Bradato.mDBSwitch(1)
                    DBcmd.CommandText = mySQL
                    reader = DBcmd.ExecuteReader

                    Do While reader.Read()

                        If myIsNull(reader.Item("EMAIL PERS").ToString) Then

                            If MsgBox("Přejete si zapsat email adresu '" & wEmail & "' osobě '" & reader.Item("PRIJMENI PERS").ToString & "' ?",
                                vbInformation + vbYesNo, "BRADATO Dotaz...") = MsgBoxResult.Yes Then

                                DBcmdNQ.Connection = Bradato.mDBSwitch(1)
                                DBcmdNQ.CommandText = "UPDATE [KON OSOBA] SET [EMAIL PERS] = '" & SqlText(wEmail) & "' WHERE [FIRMA ID] = '" & SqlText(wFirmaID) & "' AND [PERS ID]=" & CInt(wPersID)
                                DBcmdNQ.ExecuteNonQuery()
                                ' The person's change is keyed by the id that Bradato.IDKonOsoba
                                ' builds from the company and person ids.
                                Bradato.DeltaRec("U", Bradato.IDKonOsoba(wFirmaID, wPersID), "KON OSOBA")

                            End If

                        Else
                            If UCase(reader.Item("EMAIL PERS").ToString) <> UCase(wEmail) Then
                                If MsgBox("Přejete si přepsat stavající adresu '" & reader.Item("EMAIL PERS").ToString & "' adresou '" & wEmail & "' ?",
                                    vbInformation + vbYesNo, "BRADATO Dotaz...") = MsgBoxResult.Yes Then

                                    DBcmdNQ.Connection = Bradato.mDBSwitch(1)
                                    DBcmdNQ.CommandText = "UPDATE [KON OSOBA] SET [EMAIL PERS] = '" & SqlText(wEmail) & "', [POZN PERS] = ? WHERE [FIRMA ID] = '" & SqlText(wFirmaID) & "' AND [PERS ID]=" & CInt(wPersID)
                                    ' As for the company, the old note and the replaced address
                                    ' are joined, so the old address is kept in the note.
                                    DBcmdNQ.Parameters.AddWithValue("@p1", reader.Item("POZN PERS").ToString & vbNewLine & reader.Item("EMAIL PERS").ToString)
                                    DBcmdNQ.ExecuteNonQuery()
                                    Bradato.DeltaRec("U", Bradato.IDKonOsoba(wFirmaID, wPersID), "KON OSOBA")

                                End If
                            End If
                        End If
                    Loop

                    reader.Close()
                    DBcmd = Nothing
                    DBcmdNQ = Nothing
                End If

                retFirmaID = wFirmaID
                ' CInt again, so column 3 must hold a whole number here.
                retPersID = CInt(wPersID)

            ElseIf Not (myIsNull(wFirmaID)) And myIsNull(wPersID) And myIsNull(wFirmaNAP) And (Not myIsNull(wPersonJmeno) Or Not myIsNull(wPersonPrijmeni)) Then

                ' Case 3: existing company, no person id, and a first name or surname given; a new
                ' person is created under that company, and retPersID receives the id it was
                ' given.
                Call DoplneniDoBRADATO_NewOsoba(wEmail, wFirmaID, retPersID, wPersonJmeno, wPersonPrijmeni, wPersonTitul, wPersonTelefon)
                retFirmaID = wFirmaID

            ElseIf myIsNull(wFirmaID) And myIsNull(wPersID) And Not myIsNull(wFirmaNAP) And (Not myIsNull(wPersonJmeno) Or Not myIsNull(wPersonPrijmeni)) Then

                ' Case 4: new company name together with a person name. The company row is created
                ' first, without e-mail or phone, so the person can be added under it; if that
                ' fails, no person is added and False is returned. Column 5 becomes the FIRMA ID and
                ' the person carries the e-mail.
                If Not DoplneniDoBRADATO_NewFirma("", wFirmaNAP, "") Then Return False
                Call DoplneniDoBRADATO_NewOsoba(wEmail, wFirmaNAP, retPersID, wPersonJmeno, wPersonPrijmeni, wPersonTitul, wPersonTelefon)
                retFirmaID = wFirmaNAP

            ElseIf myIsNull(wFirmaID) And myIsNull(wPersID) And Not myIsNull(wFirmaNAP) And myIsNull(wPersonJmeno) And myIsNull(wPersonPrijmeni) Then

                ' Case 5: only a new company name. The company row is created with the address and
                ' the phone from column 9. If a row with that id already exists, NewFirma still
                ' returns True and leaves the existing row unchanged.
                If Not DoplneniDoBRADATO_NewFirma(wEmail, wFirmaNAP, wPersonTelefon) Then Return False
                retFirmaID = wFirmaNAP
                retPersID = -1

            End If

        Catch ex As Exception
            PrileRa.logWrite.Add(PrileRa.EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
            Ret = False
        Finally
            DBcmd = Nothing
            DBcmdNQ = Nothing
            reader = Nothing
        End Try

        Return Ret

    End Function

    ''' <summary>
    ''' Inserts a KONTAKT row keyed by NewFirma only when no row with that FIRMA ID exists, binding
    ''' the three values by position. An existing row is left as it is and still gives True, so
    ''' callers can treat the company as present either way. False comes only from an exception.
    ''' </summary>
    Private Function DoplneniDoBRADATO_NewFirma(Email As String, NewFirma As String, NewTelefon As String) As Boolean

        Dim mySQL As String
        Dim DBcmd As OleDbCommand
        Dim DBcmdNQ As OleDbCommand
        Dim reader As OleDbDataReader

        Dim Ret As Boolean = True

        Try
            mySQL = "SELECT [KONTAKT].* FROM [KONTAKT] WHERE [KONTAKT].[FIRMA ID]='" & SqlText(NewFirma) & "';"
            DBcmd = New OleDbCommand(mySQL, Bradato.mDBSwitch(1))
            reader = DBcmd.ExecuteReader

            ' The existence reader stays open during the INSERT and is closed in Finally.
            If Not reader.HasRows Then

                DBcmdNQ = New OleDbCommand("INSERT INTO [KONTAKT] ([FIRMA ID],[EMAIL KON],[TEL KON]) VALUES (?,?,?)", Bradato.mDBSwitch(1))
                DBcmdNQ.Parameters.Clear()
                DBcmdNQ.Parameters.AddWithValue("@p1", NewFirma)
                DBcmdNQ.Parameters.AddWithValue("@p2", Email)
                DBcmdNQ.Parameters.AddWithValue("@p3", NewTelefon)
                DBcmdNQ.ExecuteNonQuery()
                Bradato.DeltaRec("A", NewFirma, "KONTAKT")

            End If

            DBcmd = Nothing

        Catch ex As Exception
            PrileRa.logWrite.Add(PrileRa.EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
            Ret = False
        Finally
            ' The check against Nothing covers an exception thrown before ExecuteReader returns.
            If reader IsNot Nothing Then reader.Close()
        End Try

        Return Ret

    End Function

    ''' <summary>
    ''' Inserts one KON OSOBA row under existFirma with the next person id for that company, then
    ''' records it with kind "A". Returns True, or False after logging and showing any exception.
    ''' </summary>
    Private Function DoplneniDoBRADATO_NewOsoba(Email As String, existFirma As String, ByRef newPersID As Integer,
                                            newJmeno As String, newPrijmeni As String, newTitul As String, newTelefon As String) As Boolean

        Dim DBcmdNQ As OleDbCommand

        Dim Ret As Boolean = True

        Try

            DBcmdNQ = New OleDbCommand("INSERT INTO [KON OSOBA] ([FIRMA ID],[EMAIL PERS],[PERS ID],[JMENO PERS],[PRIJMENI PERS],[TITUL PERS],[TEL PERS]) VALUES (?,?,?,?,?,?,?)", Bradato.mDBSwitch(1))

            ' The id is written to the by-ref argument before the INSERT runs, so the caller holds
            ' it even if the insert then fails.
            newPersID = Bradato.New_Count_Pers_ID(existFirma)

            ' Values bind to the ? markers by position.
            DBcmdNQ.Parameters.Clear()
            DBcmdNQ.Parameters.AddWithValue("@p1", existFirma)
            DBcmdNQ.Parameters.AddWithValue("@p2", Email)
            DBcmdNQ.Parameters.AddWithValue("@p3", newPersID)
            DBcmdNQ.Parameters.AddWithValue("@p4", newJmeno)
            DBcmdNQ.Parameters.AddWithValue("@p5", newPrijmeni)
            DBcmdNQ.Parameters.AddWithValue("@p6", newTitul)
            DBcmdNQ.Parameters.AddWithValue("@p7", newTelefon)
            DBcmdNQ.ExecuteNonQuery()
            ' The new id is converted to text because IDKonOsoba is given the person id as a
            ' string here, as it is in the update cases.
            Bradato.DeltaRec("A", Bradato.IDKonOsoba(existFirma, CStr(newPersID)), "KON OSOBA")

        Catch ex As Exception
            PrileRa.logWrite.Add(PrileRa.EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
            Ret = False
        End Try

        Return Ret

    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal; for example,
    ''' O'Neil becomes O''Neil. Statements that bind values with ? markers pass them unchanged
    ''' instead.
    ''' </summary>
    Private Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

End Class
