' Stores e-mails from the export form as JEDNANI rows and prepares text for them. Jednani_New
' takes a new ID, binds sixteen positional values from the form and the shared GlobalMyMail state,
' saves an object through ObjectCreate, inserts the row and then records it with DeltaRec.
' ZjistiDuplicitu uses the same send date and form subject to find an existing row. It sets the
' shared DuplJednaniId, which drives the form's duplicate label. blacklistCutter and Conv2Manag
' are text helpers: one strips the user's blacklisted fragments, the other collapses repeated
' whitespace and punctuation.
Imports PrileRa


Module ExportModules

    ''' <summary>
    ''' Returns True only after both the insert and DeltaRec succeed; any exception is logged, shown
    ''' in a message box and leaves the result False.
    ''' </summary>
    Function Jednani_New(ByRef Frm As FrmExportEmail, ByVal FirmaID As String, ByVal PersID As Integer,
                         ByVal typEmailIN As String, ByVal typEmailOUT As String, ByVal ZakazkaID As String, ByVal MAkce As String, ByVal OblastID As String) As Boolean

        Dim NewID As Long, ObjectID As String = Nothing

        Jednani_New = False

        Dim myCMD As New OleDb.OleDbCommand

        Try
            myCMD.Connection = Bradato.mDBSwitch(1)
            ' OleDb binds each ? by position, not by the @p names, so the parameters below must be
            ' added in exactly this column order.
            myCMD.CommandText = "INSERT INTO [JEDNANI] ([JEDNANI ID],[FIRMA ID],[PERS ID],[DATUM JED],[ZAKAZKA ID],[MAKCE ID],[KDO JED],[TYP JED],[FLAG PRIJEM],[TYP KANAL],[TEMA JED],[ZAZNAM JED],[VYROBCE LIST],[ENCL JED],[FLAG READ],[OBLAST LIST])" & vbCrLf &
                "                               VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

            NewID = Bradato.New_Count_ID("JEDNANI", "[JEDNANI ID]")
            If NewID = 0 Then
                Throw New Exception("Nepodařilo se vygenerovat nové číslo jednání.")
            End If

            '@p1–2: NewID as string, FirmaID string
            '@p3: PERSID (null if nonexisting identity)
            '@p4: Date
            myCMD.Parameters.Clear()
            myCMD.Parameters.AddWithValue("@p1", CStr(NewID))
            myCMD.Parameters.AddWithValue("@p2", FirmaID)
            ' Any negative PersID, not only -1, is stored as NULL.
            If PersID > -1 Then myCMD.Parameters.AddWithValue("@p3", PersID) Else myCMD.Parameters.AddWithValue("@p3", DBNull.Value)
            myCMD.Parameters.Add("@p4", OleDb.OleDbType.Date).Value = GlobalMyMail.EmailDatSend
            ' A Nothing value becomes database NULL; @p6, @p14 and @p16 follow the same rule.
            myCMD.Parameters.AddWithValue("@p5", IIf(IsNothing(ZakazkaID), DBNull.Value, ZakazkaID))
            myCMD.Parameters.AddWithValue("@p6", IIf(IsNothing(MAkce), DBNull.Value, MAkce))
            myCMD.Parameters.AddWithValue("@p7", globalBRADATOSmanIDbyUser)
            '@p8: username + code
            '@p9: flag "Prijem"
            If GlobalMyMail.mailTypeInOut = EnumEmailTypeInOut.typeIN Then
                ' Only incoming mail gets typEmailIN and FLAG PRIJEM True; every other direction
                ' gets typEmailOUT and False.
                myCMD.Parameters.AddWithValue("@p8", typEmailIN)
                myCMD.Parameters.AddWithValue("@p9", True)
            Else
                myCMD.Parameters.AddWithValue("@p8", typEmailOUT)
                myCMD.Parameters.AddWithValue("@p9", False)
            End If
            myCMD.Parameters.AddWithValue("@p10", "E")

            '@p11: Caption = subject
            If clsMainFunction.myIsNull(Frm.TxMailSubject.Text) = False Then myCMD.Parameters.AddWithValue("@p11", Left(Frm.TxMailSubject.Text, 100)) Else myCMD.Parameters.AddWithValue("@p11", String.Empty)

            '@p12: Body

            'check size
            If clsMainFunction.myIsNull(Frm.TxMailBody.Text) = False Then

                'add header if checkbox checked
                If Frm.ChBoxSaveHeader.Checked = True Then Frm.TxMailBody.Text = GlobalMyMail.mailHead & vbCrLf & vbCrLf & Frm.TxMailBody.Text

                'check size of body
                If Bradato.isSQL = True Then
                    ' On an SQL backend the body is capped at 4000 characters: a 5000-character
                    ' body keeps 3996 characters plus ' ...', exactly 4000. A ticked header box
                    ' has already written GlobalMyMail.mailHead into the form's text box, so the
                    ' header counts toward the cap and stays in the box.
                    If Len(Frm.TxMailBody.Text) > 4000 Then
                        myCMD.Parameters.AddWithValue("@p12", (Left(Frm.TxMailBody.Text, 3996) & " ..."))
                    Else
                        myCMD.Parameters.AddWithValue("@p12", Frm.TxMailBody.Text)
                    End If
                Else
                    myCMD.Parameters.AddWithValue("@p12", Frm.TxMailBody.Text)
                End If

            Else
                myCMD.Parameters.AddWithValue("@p12", String.Empty)
            End If

            '@p13: headerTo
            myCMD.Parameters.AddWithValue("@p13", GlobalMyMail.listMailPrijOdde)

            'vytvoření objectID
            Dim objC As New ObjectCreate(Frm)
            ' The object is saved before the insert, keyed by the new ID and the firm; if ObjectID
            ' is still Nothing afterwards, ENCL JED is stored as NULL.
            objC.Uloz("JEDNANI", CStr(NewID), FirmaID, ObjectID)
            myCMD.Parameters.AddWithValue("@p14", IIf(IsNothing(ObjectID), DBNull.Value, ObjectID))

            '@p15: readFlag
            'flag read ?
            myCMD.Parameters.AddWithValue("@p15", Frm.ChBoxFLAGREAD.Checked)

            '@p16: OblastID
            myCMD.Parameters.AddWithValue("@p16", IIf(IsNothing(OblastID), DBNull.Value, OblastID))

            myCMD.ExecuteNonQuery()

            Bradato.DeltaRec("A", NewID, "JEDNANI")

            Jednani_New = True

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
        myCMD = Nothing
    End Function


    ''' <summary>
    ''' Rows are applied in turn, each to the text left by the previous one; a row without '*' is
    ''' removed literally, a row with '*' marks a span to remove.
    ''' </summary>
    Public Function blacklistCutter(ByVal origText) As String
        '-----------------------------------------------------------------------------------------------------------------
        'Zkraceni vstuniho textu odebranim prstu z vyjmuteho blacklistu uzivatele
        'Vstup: original text
        'Vystup: finalni zkraceny text
        '-----------------------------------------------------------------------------------------------------------------
        Dim tmpReplace As String, cutText As String
        Dim arrShort As Object
        Dim indexOpen As Long, indexClose As Long

        ' If an exception occurs the result stays empty, because the function value is set only
        ' after all rows are read.
        blacklistCutter = ""

        Try
            Dim mydtr As OleDb.OleDbDataReader
            Dim mydcm As New OleDb.OleDbCommand("SELECT MEMO1 FROM [GENERAL] WHERE USERNAME = ? AND KEY1 = '_BlackList'",
                                                    Bradato.mDBSwitch(2))
            mydcm.Parameters.AddWithValue("@p1", globalBRADATOLogedUserID)
            mydtr = mydcm.ExecuteReader

            If mydtr.HasRows = True Then
                tmpReplace = origText
                While mydtr.Read
                    cutText = mydtr.Item("MEMO1").ToString

                    If InStr(cutText, "*") <> 0 Then

                        arrShort = Split(cutText, "*")

                        ' Only the first and last pieces locate the span; any pieces between inner
                        ' '*' are ignored.
                        indexOpen = InStr(tmpReplace, arrShort(0))
                        ' The end points just past the last occurrence of the last piece, counting
                        ' a length of 0 or 1 as 1. Example: text 'A [x] B' with row '[*]' gives
                        ' open 3 and close 5 + 1 = 6, so Mid takes 3 characters, '[x]', leaving 'A
                        ' B'.
                        indexClose = InStrRev(tmpReplace, arrShort(UBound(arrShort))) + IIf(Len(arrShort(UBound(arrShort))) > 1, Len(arrShort(UBound(arrShort))), 1)

                        ' When a piece is missing or the pieces are out of order, cutText keeps
                        ' the raw row, '*' included, and only that literal text is removed.
                        If indexOpen > 0 And indexClose > 0 And indexOpen < indexClose Then


                            cutText = Mid(tmpReplace, indexOpen, indexClose - indexOpen)
                        End If
                    End If

                    ' Replace removes every occurrence of the text, not only the one that was
                    ' located.
                    tmpReplace = Replace(tmpReplace, cutText, "")
                End While
                blacklistCutter = tmpReplace
            Else
                blacklistCutter = origText
            End If
            mydtr.Close()

            mydcm = Nothing

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Null input per myIsNull gives an empty string; other text is collapsed pass by pass and then
    ''' optionally cut.
    ''' </summary>
    Function Conv2Manag(InputStr As String, Optional ByVal CharCutNo As Integer = 0, Optional ByVal keepPara As Boolean = False) As String
        Dim result As String

        result = ""

        Try
            If clsMainFunction.myIsNull(InputStr) = True Then
                result = ""
            Else

                Dim tmpTxt As String, passCount As Integer = 0

                result = InputStr
                '---smazat  vicenasobne mezery ve vstupnim textu             
                Do
                    ' Passes repeat until one no longer shortens the text or 10000 passes are
                    ' done: 'a    b' becomes 'a  b', then 'a b', and the third pass ends the loop.
                    passCount = passCount + 1
                    tmpTxt = result
                    result = Replace(result, vbTab, " ")
                    result = Replace(result, "  ", " ")
                    result = Replace(result, "..", ".")
                    result = Replace(result, "==", "=")
                    result = Replace(result, "--", "-")
                    ' With keepPara False every CRLF has already become a space, so the three CRLF
                    ' rules below only matter when keepPara is True.
                    If keepPara = False Then result = Replace(result, vbCrLf, " ")
                    result = Replace(result, vbCrLf & vbCrLf, vbCrLf)
                    result = Replace(result, " " & vbCrLf, vbCrLf)
                    result = Replace(result, vbCrLf & " ", vbCrLf)

                Loop Until Len(result) >= Len(tmpTxt) Or passCount >= 10000
                ' The sign of CharCutNo is ignored: 5 or -5 keeps five characters, and 0 keeps all
                ' of them.
                If Math.Abs(CharCutNo) > 0 Then result = Left(result, Math.Abs(CharCutNo))

            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
        End Try

        Return result
    End Function


    ''' <summary>
    ''' DuplJednaniId is reset first and the form update at LV runs on every path, so outgoing mail,
    ''' an empty firm or an exception raised before a row is found leaves the label hidden and the
    ''' ignore box disabled.
    ''' </summary>
    Sub ZjistiDuplicitu(ByRef frm As FrmExportEmail)
        '-----------------------------------------------------------------------------------------------------------------
        'Popis: zjisteni duplicity jednani
        'Vstup: frm = formular, ve kterem je listview s adresami
        'Vystup:
        '-----------------------------------------------------------------------------------------------------------------
        Dim DuplicityID As String = ""
        Dim SQLDupl As String = ""
        DuplJednaniId = 0
        Try

            ' Needs a focused item; with none, the resulting exception is shown and no duplicate
            ' is reported.
            Dim VybranyItem As ListViewItem = frm.LVKontakt.Items.Item(frm.LVKontakt.FocusedItem.Index)

            'pokud jde o odeslany mail, neni duplicita definovana
            If GlobalMyMail.mailTypeInOut = EnumEmailTypeInOut.typeOUT = True Or clsMainFunction.myIsNull(VybranyItem.SubItems(2).Text) = True Then GoTo LV
            '---overeni, zda se v datech (v listview) kandiduje na ulozeni shodny kontakt v historii
            'FirmaId se musí rovnat, 
            DuplicityID = "SELECT [JEDNANI ID] FROM JEDNANI WHERE"
            DuplicityID = DuplicityID & " [FIRMA ID] = ?"

            'SOFT: pokud existuje osoba, musi se rovnat ID osob
            If clsMainFunction.myIsNull(VybranyItem.SubItems(3).Text) = False Then DuplicityID = DuplicityID & " AND [PERS ID] = " & CInt(VybranyItem.SubItems(3).Text)

            'datum@cas musi byt shodne s casovym rozmezim plus minus jedna minuta
            'temata musi byt shodne (ošetřit znakem *)
            SQLDupl = " AND [DATUM JED] >= ? AND [DATUM JED] <= ? AND [TEMA JED] like ?"

            ' The person ID is written into the SQL as an integer rather than bound, so the ?
            ' marks stay firm, start, end and subject in that order; a non-numeric value makes
            ' CInt throw.
            Dim CmdSearch As New OleDb.OleDbCommand(DuplicityID & SQLDupl, Bradato.mDBSwitch(1))

            CmdSearch.Parameters.AddWithValue("@p0", VybranyItem.SubItems(2).Text)

            'casove rozmezi plus minus jedna minuta
            CmdSearch.Parameters.Add("@p1", OleDb.OleDbType.Date).Value = GlobalMyMail.EmailDatSend.AddMinutes(-1)
            ' Example: a send time of 10:00:30 searches from 09:59:30 to 10:01:30, with both ends
            ' included.
            CmdSearch.Parameters.Add("@p2", OleDb.OleDbType.Date).Value = GlobalMyMail.EmailDatSend.AddMinutes(1)

            ' The subject itself is the LIKE pattern, so any wildcard characters already in it
            ' also act as wildcards.
            CmdSearch.Parameters.Add("@p3", OleDb.OleDbType.VarChar).Value = frm.TxMailSubject.Text.Replace("'", "*")

            Dim readerSearch As OleDb.OleDbDataReader = CmdSearch.ExecuteReader

            If readerSearch.HasRows Then
                Do While readerSearch.Read
                    DuplJednaniId = readerSearch("JEDNANI ID").ToString
                    Exit Do
                Loop
            End If

            CmdSearch = Nothing
            readerSearch.Close()
            readerSearch = Nothing
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
LV:
        ' Any ID above 0 counts as a duplicate, and the ignore box is enabled only while the label
        ' is shown.
        frm.LbDupl.Visible = DuplJednaniId > 0
        frm.ToolTipGeneral.SetToolTip(frm.LbDupl, "Duplicitní jednání: " & DuplJednaniId)

        frm.ChIgnorDupl.Enabled = frm.LbDupl.Visible
    End Sub


End Module
