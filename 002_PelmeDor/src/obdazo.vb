' Imports purchase orders from spreadsheet attachments into the order tables. POBJ walks the
' attachment list of the given export form and passes each .xls or .csv file to POBJ_Make_Ordr.
' That method opens the file in Excel through late-bound COM and reads the order number, the dates
' and the start of the item rows from fixed cells. It then writes a new [ORDR] header or, if the
' user agrees, appends to the newest order with the same number. Each following sheet row becomes
' an [ORDR POL] line, with articles looked up in [CENIK]. All cell reads go through
' getValueFromCell, and releaseObject shuts Excel down afterwards.
Imports PrileRa
Imports System.IO
Imports System.Runtime.InteropServices

Public Class obdazo
    ''' <summary>
    ''' The form whose lvAttach items name the files to import.
    ''' </summary>
    Private _frm As FrmExportEmail
    Public Sub New(ByRef pfrm As FrmExportEmail)
        _frm = pfrm
    End Sub
    Public Sub Dispose()
        Finalize()
        GC.SuppressFinalize(Me)
    End Sub
    Public Sub POBJ()
        ' Lets pending window messages be processed before the import blocks the UI thread.
        System.Windows.Forms.Application.DoEvents()
        Try
            Dim boXLS As Boolean = False
            Dim intCount As Integer = 0
            Dim strFile As String

            'Process all attached files
            For Each LvItem As ListViewItem In _frm.lvAttach.Items
                'XLS
                strFile = Path.Combine(PublicVars.GlobalMyMail.attachPathTmp, CStr(LvItem.Tag))
                ' Like matches the whole name, so "*.xls" does not match a .xlsx file; the case of
                ' the extension does not matter.
                If LCase(strFile) Like "*.xls" Or LCase(strFile) Like "*.csv" Then
                    ' The flag chooses how Excel opens the file, which column holds the ORDER NO.
                    ' label, how dates are read and which firm name is stored.
                    boXLS = LCase(strFile) Like "*.xls"
                    intCount += 1
                    ' Clears attributes such as read-only on the temporary copy before Excel opens
                    ' it.
                    File.SetAttributes(strFile, FileAttributes.Normal)
                    POBJ_Make_Ordr(strFile, boXLS)
                End If
            Next
            If intCount = 0 Then PublicModule.MsgBox("Nebyla nalezena příloha XLS/CSV určená k importu!", MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
        Catch ex As Exception
            ' Errors inside POBJ_Make_Ordr's Try are reported there, and the loop moves on to the
            ' next file. Other errors end the whole loop here, such as a failure in SetAttributes
            ' or in creating the Excel object.
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            PublicModule.MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub POBJ_Make_Ordr(strFile As String, boXLS As Boolean)
        ' A new Excel instance is created for each file, outside the Try; every path out of the
        ' method releases it.
        Dim oApp As Object = CreateObject("Excel.application")
        Dim intLn As Integer
        Dim strcol As String
        Dim strCisObj As String
        Dim strORDRID As String = ""
        Dim dat1, dat2 As String
        Dim boNewORDR As Boolean
        Dim strCtoID, strMatID As String
        Dim intPOSITION As Integer
        Dim POS As String
        Dim vMatID As Object = DBNull.Value
        Dim strMatTXT As String = ""
        Dim vMatTXT As Object = DBNull.Value
        Dim MJ As Object
        Dim dbMNOZST As Double
        Dim fC, fC_NOKC As Double
        Dim boTXT As Boolean
        Dim boRECADD As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim dtrd As OleDb.OleDbDataReader

        Dim strErr As String = ""

        Try

            ' Holds the last used line position; a new order starts at 0, so its first line is
            ' 001.
            intPOSITION = 0

            If boXLS Then
                oApp.Workbooks.Open(strFile)
            Else
                ' The CSV is opened as delimited text split on semicolons, using the regional
                ' settings. An empty field keeps its column, so the fixed columns below stay in
                ' place.
                oApp.Workbooks.OpenText(Filename:=strFile, DataType:=1, TextQualifier:=1, ConsecutiveDelimiter:=False, Tab:=False, Semicolon:=True, Comma:=False, Local:=True)
            End If

            'Hledám buňku začátku radky
            strcol = IIf(boXLS, "H", "I")
            For intLn = 1 To 20
                If UCase(getValueFromCell(oApp, intLn, strcol)).Equals("ORDER NO.") Then
                    Exit For
                End If
            Next

            'Načtu číslo PObjednávky
            If Not UCase(getValueFromCell(oApp, intLn, strcol)).Equals("ORDER NO.") Then
                releaseObject(oApp)
                Throw New Exception("Objednávka neobsahuje ORDER NO. !")
            End If

            'číslo objednávky
            strCisObj = getValueFromCell(oApp, intLn, "K")
            ' The order number sits in column K of the label row. The order date is two rows below
            ' it in K, and the requested date is eleven rows below in column E.
            If strCisObj = "" Then
                releaseObject(oApp)
                Throw New Exception("Objednávka neobsahuje číslo objednávky !")
            End If
            'datum objednávky 
            dat1 = getValueFromCell(oApp, intLn + 2, "K")
            'datum požadavek objednávky 
            dat2 = getValueFromCell(oApp, intLn + 11, "E")
            If Not boXLS Then
                'prevod datumu pokud nepřišel v MS XLS
                ' An empty cell stays empty and is stored as a null date.
                If dat1 <> "" Then dat1 = DateSerial(Left(dat1, 4), Mid(dat1, 5, 2), Mid(dat1, 7, 2))
                ' CSV dates arrive as digit strings, read as four characters of year, two of month
                ' and two of day. The built date is stored back into the string variable as text.
                If dat2 <> "" Then dat2 = DateSerial(Left(dat2, 4), Mid(dat2, 5, 2), Mid(dat2, 7, 2))
            End If

            'ted vyhledam řádek začátku pol
            For intLn = 28 To 31
                ' The item header is looked for only in rows 28 to 31 of column B; without a match
                ' intLn ends at 32, and the check below fails.
                If UCase(getValueFromCell(oApp, intLn, "B")) Like "ARTICLE NUMBER*" Then
                    Exit For
                End If
            Next

            If Not UCase(getValueFromCell(oApp, intLn, "B")) Like "ARTICLE NUMBER*" Then
                releaseObject(oApp)
                Throw New Exception("Objednávka neobsahuje řádky !")
            End If


            ' Sorting descending and reading only the first row picks the highest [ORDR ID] with
            ' this order number.
            cmd = New OleDb.OleDbCommand("SELECT [ORDR ID] FROM [ORDR] WHERE [CIS OBJ]=? ORDER BY [ORDR ID] DESC", PublicVars.Bradato.mDBSwitch(1))
            cmd.Parameters.AddWithValue("@p1", strCisObj)
            dtrd = cmd.ExecuteReader()
            If dtrd.HasRows Then
                dtrd.Read()
                'Již existuje objednávka se stejným číslem, přidat nebo vytvořit novou ?
                strORDRID = dtrd.Item("ORDR ID").ToString
                dtrd.Close()
                cmd.Dispose()
                Dim strCapMSG As String = "Již existuje přijatá objednávka '" & strORDRID & "' s číslem: '" & strCisObj & "'."
                strCapMSG &= vbNewLine & "Přejete si:"
                strCapMSG &= vbNewLine & "přidat řádky k této (ANO)"
                strCapMSG &= vbNewLine & "vytvořit novou (NE)?"
                ' Yes appends lines to that order, No creates a new order, and Cancel releases
                ' Excel and leaves without writing anything.
                Select Case PublicModule.MsgBox(strCapMSG, MsgBoxStyle.YesNoCancel + _
                                          MsgBoxStyle.Question, "BRADATO dotaz ...")
                    Case MsgBoxResult.Yes
                        'nactu posledni poradi radky
                        cmd = New OleDb.OleDbCommand("SELECT [POZICE] FROM [ORDR POL] WHERE [ORDR ID]=? ORDER BY [POZICE] DESC", PublicVars.Bradato.mDBSwitch(1))
                        cmd.Parameters.AddWithValue("@p1", strORDRID)
                        dtrd = cmd.ExecuteReader()

                        If dtrd.HasRows Then
                            dtrd.Read()
                            ' The highest existing position becomes the counter, so new lines
                            ' follow it: a last position "007" makes the next "008".
                            intPOSITION = Convert.ToInt32(dtrd.Item("POZICE").ToString)
                        Else
                            'prazdna - nula
                            intPOSITION = 0
                        End If
                        dtrd.Close()
                        cmd.Dispose()
                        boNewORDR = False
                    Case MsgBoxResult.No
                        boNewORDR = True
                    Case MsgBoxResult.Cancel
                        releaseObject(oApp)
                        Exit Sub
                End Select
            Else
                dtrd.Close()
                cmd.Dispose()
                boNewORDR = True
            End If

            If boNewORDR Then
                strORDRID = PublicVars.Bradato.New_Like_ID("ORDR", 1, "ORDR ID", 12)
                ' An empty ID stops the import before anything is written.
                If String.IsNullOrEmpty(strORDRID) Then Throw New Exception("Nepodařilo se vygenerovat nové číslo objednávky.")

                'Založím hlavičku
                cmd = New OleDb.OleDbCommand
                cmd.Connection = PublicVars.Bradato.mDBSwitch(1)
                cmd.CommandText = "INSERT INTO [ORDR] ([ORDR ID],[FIRMA ID],[CIS OBJ],[DAT ORD],[DAT POZAD],[POZN ORD],[SMAN2 ID])" & vbNewLine & _
                                              "                                              VALUES(?,?,?,?,?,?,?)"
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@p1", strORDRID)
                ' The firm column gets one of two fixed names, chosen only by the file type.
                If boXLS Then
                    cmd.Parameters.AddWithValue("@p2", "OBDAZO MALTA LIMITED.")
                Else
                    cmd.Parameters.AddWithValue("@p2", "Obladex Obdazo GmbH.")
                End If
                cmd.Parameters.AddWithValue("@p3", strCisObj)
                If dat1 = "" Then
                    cmd.Parameters.AddWithValue("@p4", DBNull.Value)
                Else
                    cmd.Parameters.AddWithValue("@p4", dat1)
                End If
                If dat2 = "" Then
                    cmd.Parameters.AddWithValue("@p5", DBNull.Value)
                Else
                    cmd.Parameters.AddWithValue("@p5", dat2)
                End If
                ' The note records the source file name and the current date and time.
                cmd.Parameters.AddWithValue("@p6", "Importováno ze souboru: '" & Path.GetFileName(strFile) & "' dne " & Now)
                cmd.Parameters.AddWithValue("@p7", PublicVars.globalBRADATOSmanIDbyUser)
                cmd.ExecuteNonQuery()
                cmd.Dispose()
                PublicVars.Bradato.DeltaRec("U", strORDRID, "ORDR")
            Else
                ' DeltaRec is called the same way for new and existing orders.
                PublicVars.Bradato.DeltaRec("U", strORDRID, "ORDR")
            End If

' Each pass reads the row after the previous one, up to a row with empty column A whose column D
' starts with "Delivery Address", or up to the sheet's last used row.
            Dim intLastLn As Integer = oApp.ActiveCell.SpecialCells(11).Row ' 11 = xlCellTypeLastCell
NextRow:

            ' intLn starts on the item header row, so the first pass reads the row below it.
            intLn = intLn + 1
            If intLn > intLastLn Then GoTo Done
            strCtoID = getValueFromCell(oApp, intLn, "A")
            strMatID = getValueFromCell(oApp, intLn, "B")
            strMatTXT = getValueFromCell(oApp, intLn, "D")
            dbMNOZST = 0
            fC = 0
            fC_NOKC = 0
            MJ = DBNull.Value

            ' A row with empty A and empty D is skipped without using a position: boRECADD is
            ' False, so Consumed inserts nothing and jumps back to NextRow.
            If strCtoID = "" And strMatTXT = "" Then
                boRECADD = False
                GoTo Consumed
            End If
            If strCtoID = "" And strMatTXT Like "Delivery Address*" Then
                boRECADD = False
                GoTo Done
            End If

            boRECADD = True
            intPOSITION += 1
            ' Positions are zero-padded to three digits: 12 becomes "012".
            POS = Format(intPOSITION, "000")

            If strCtoID = "" And strMatTXT <> "" Then
                ' A row with only a description becomes a text line: no material, quantity 1, line
                ' type 10.
                boTXT = True
                vMatID = DBNull.Value
                vMatTXT = strMatTXT
                dbMNOZST = 1
            Else
                boTXT = False
                Dim strMNOZST As String = getValueFromCell(oApp, intLn, "J")
                If String.IsNullOrEmpty(strMNOZST) Then
                    dbMNOZST = 0
                Else
                    ' The quantity comes from column J. A value that cannot be converted throws,
                    ' which ends this file's import at the Catch; lines inserted before it stay.
                    dbMNOZST = Convert.ToDouble(strMNOZST)
                End If
                'Doplníme [cislo zbozi] objednavky podle [cisla produktu] z ciselníku

                cmd = New OleDb.OleDbCommand("SELECT [MAT ID], [NAZEV MAT], [MJ] FROM CENIK WHERE [CTO ID]=?", PublicVars.Bradato.mDBSwitch(1))
                ' The column B value is looked up first as [CTO ID] and, if nothing is found, as
                ' [MAT ID].
                cmd.Parameters.AddWithValue("@p1", strMatID)
                dtrd = cmd.ExecuteReader()

                If Not dtrd.HasRows Then
                    dtrd.Close()
                    cmd.Dispose()
                    cmd = New OleDb.OleDbCommand("SELECT [MAT ID], [NAZEV MAT], [MJ] FROM CENIK WHERE [MAT ID]=?", PublicVars.Bradato.mDBSwitch(1))
                    cmd.Parameters.AddWithValue("@p1", strMatID)
                    dtrd = cmd.ExecuteReader()
                End If

                If dtrd.HasRows Then
                    dtrd.Read()
                    vMatID = dtrd.Item("MAT ID").ToString
                    vMatTXT = dtrd.Item("NAZEV MAT").ToString
                    MJ = dtrd.Item("MJ").ToString
                Else
                    ' An article missing from [CENIK] is recorded with its position for the final
                    ' message. Its description joins the article number and the column D text, and
                    ' its unit stays null.
                    strErr &= POS & " - " & strMatID & vbNewLine
                    vMatID = DBNull.Value
                    vMatTXT = strMatID & "; " & strMatTXT
                End If
                dtrd.Close()
                cmd.Dispose()
            End If

Consumed:
            If boRECADD Then

                cmd = New OleDb.OleDbCommand
                cmd.Connection = PublicVars.Bradato.mDBSwitch(1)
                cmd.CommandText = "INSERT INTO [ORDR POL] ([ORDR ID],[POZICE],[TYP TISK POL],[MAT ID],[NAZEV ORDR POL],[MJ],[MNOZSTVI],[CENA POZAD],[CENA POTVRZ],[CENA NOKC])" & vbNewLine & _
                                              "                                              VALUES(?,?,?,?,?,?,?,?,?,?)"
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@p1", strORDRID)
                cmd.Parameters.AddWithValue("@p2", POS)
                ' Line type 10 marks text lines and 1 marks article lines.
                cmd.Parameters.AddWithValue("@p3", IIf(boTXT, 10, 1))
                cmd.Parameters.AddWithValue("@p4", vMatID)
                cmd.Parameters.AddWithValue("@p5", vMatTXT)
                cmd.Parameters.AddWithValue("@p6", MJ)
                If String.IsNullOrEmpty(dbMNOZST) Then
                    cmd.Parameters.AddWithValue("@p7", 0)
                Else
                    cmd.Parameters.AddWithValue("@p7", dbMNOZST)
                End If
                ' fC and fC_NOKC are reset to 0 for each row and not read from the sheet, so all
                ' three price columns get 0.
                cmd.Parameters.AddWithValue("@p8", fC)
                cmd.Parameters.AddWithValue("@p9", fC)
                cmd.Parameters.AddWithValue("@p10", fC_NOKC)
                cmd.ExecuteNonQuery()
                cmd.Dispose()
            End If
            GoTo NextRow
Done:
            ' The final message lists the unmatched articles, or confirms that the import
            ' finished.
            If Len(strErr) > 0 Then
                'Zobrazit hlášku pokud jsou zboží, která se nenašla v číselníku
                PublicModule.MsgBox("Nenalezená čísla zboží v objednávce " & strCisObj & "/[" & strORDRID & "]:" & vbNewLine & strErr, MsgBoxStyle.Information, "BRADATO Mail Icon")
            Else
                PublicModule.MsgBox("Export objednávky " & strCisObj & "/[" & strORDRID & "] byl dokončen!", MsgBoxStyle.Information, "BRADATO Mail Icon")
            End If

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message, Path.GetFileName(strFile))
            PublicModule.MsgBox(ex.Message & vbNewLine & vbNewLine & Path.GetFileName(strFile), MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
        End Try
        ' Reached after success or a caught error; the Cancel path and the early throws release
        ' Excel before leaving.
        releaseObject(oApp)
    End Sub

    ''' <summary>
    ''' Reads a cell's Value late-bound, given a row number and a column letter. An empty cell gives
    ''' Nothing, which becomes "". Any error is logged and also returns "", so callers treat a
    ''' failed read like an empty cell.
    ''' </summary>
    Private Function getValueFromCell(ApExcel As Object, RowIndex As Object, ColIndex As Object) As String
        Dim returnStr As String = ""
        Try
            returnStr = ApExcel.Cells(RowIndex, ColIndex).Value '>Dates Get converted
            If IsNothing(returnStr) Then returnStr = ""
            returnStr = Trim(returnStr)
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message, RowIndex, ColIndex)
        End Try

        Return returnStr

    End Function

    ''' <summary>
    ''' Quits Excel and drops the COM reference. The forced collection in Finally runs even if Quit
    ''' fails, so leftover wrappers can be finalized and the Excel process can end.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            obj.Quit()
            Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub


End Class
