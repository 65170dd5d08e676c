' Creates a document record with its item lines in the database from the e-mail export form.
' CheckFirst validates the form's contact list and passes each checked contact to
' Kontakt.DoplneniDoBRADATO. pObj or Nabidka then takes a new ID, inserts the header row into ORDR
' or NABIDKA, records it with DeltaRec, calls ObjC.Uloz and writes the CSV items through addPol.
' pObjObdazo instead hands the form to obdazo.POBJ. The constructor sets the wait cursor, which
' Dispose restores. pObjObdazo, pObj, Nabidka, CheckFirst and addPol each log and show their own
' errors and return False.
Imports System.Windows.Forms
Imports PrileRa

Public Class Doklady
    Private _frm As FrmExportEmail
    ''' <summary>
    ''' No statement in this class assigns retFirmaID or retPersID directly; they appear only as
    ''' arguments to kontakt.DoplneniDoBRADATO in CheckFirst. pObj and Nabidka insert them as they
    ''' stand.
    ''' </summary>
    Private retFirmaID, retPersID, newDokladID As String
    Private ObjC As ObjectCreate

    ''' <summary>
    ''' If ObjectCreate throws, the error is logged and shown, ObjC stays Nothing and the form keeps
    ''' the wait cursor.
    ''' </summary>
    Public Sub New(ByRef pfrm As FrmExportEmail)

        Try
            _frm = pfrm
            _frm.Cursor = Cursors.WaitCursor

            ObjC = New ObjectCreate(_frm)
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
        End Try
    End Sub

    ''' <summary>
    ''' Restores the cursor the constructor set; until this runs, the form shows the wait cursor.
    ''' </summary>
    Public Sub Dispose()
        Finalize()
        GC.SuppressFinalize(Me)
        _frm.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Holds Nothing until pObj or Nabidka has inserted its header row.
    ''' </summary>
    Public ReadOnly Property getDokladID()
        Get
            Return newDokladID
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when POBJ finishes without an exception. It does not touch ObjC,
    ''' newDokladID or the contact IDs.
    ''' </summary>
    Public Function pObjObdazo() As Boolean

        Try
            Dim _obdazo As New obdazo(_frm)
            _obdazo.POBJ()
            _obdazo.Dispose()
            Return True
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
        Return False
    End Function
    Public Function pObj() As Boolean
        Dim doklad_ID As String
        Dim cmd As OleDb.OleDbCommand
        Dim _OK As Boolean = False

        Try
            ' An empty or Nothing ID stops the method before anything is written. The throw lands
            ' in this method's own catch, so the user sees the message and the result is False.
            doklad_ID = PublicVars.Bradato.New_Like_ID("ORDR", 1, "ORDR ID", 12)

            If String.IsNullOrEmpty(doklad_ID) Then Throw New Exception("Nepodařilo se vygenerovat nové číslo dokladu.")

            cmd = New OleDb.OleDbCommand
            cmd.Connection = PublicVars.Bradato.mDBSwitch(1)

            ' OleDb binds ? placeholders by position, not by name, so the parameters must be added
            ' in exactly the listed column order. The @p names play no part.
            cmd.CommandText = "INSERT INTO [ORDR] ([ORDR ID],[FIRMA ID],[PERS ID],[DAT ORD],[POZN ORD],[SMAN ID],[SMAN2 ID])
                                              VALUES(?,?,?,?,?,?,?)"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@p1", doklad_ID)
            cmd.Parameters.AddWithValue("@p2", retFirmaID)
            cmd.Parameters.AddWithValue("@p3", retPersID)
            ' The order date is typed explicitly as Date, while the note at @p5 embeds Now as text
            ' in the current culture's format.
            cmd.Parameters.Add("@p4", OleDb.OleDbType.Date).Value = Date.Now
            cmd.Parameters.AddWithValue("@p5", "Importováno z emailu dne " & Now)
            cmd.Parameters.AddWithValue("@p6", PublicVars.Bradato.GetSmanFromKontakt(retFirmaID, PublicVars.globalBRADATOSmanIDbyUser))
            cmd.Parameters.AddWithValue("@p7", PublicVars.globalBRADATOSmanIDbyUser)
            cmd.ExecuteNonQuery()
            cmd.Dispose()

            PublicVars.Bradato.DeltaRec("A", doklad_ID, "ORDR")
            ' This is set before the item lines are written. addPol shows its own errors, and a
            ' failed line gives a False result.
            newDokladID = doklad_ID
            Dim _poznMaterial As String = ""
            ObjC.Uloz("ORDR", doklad_ID, retFirmaID, _poznMaterial)
            ' _OK becomes True only if addPol succeeds. An exception in Uloz skips addPol, but the
            ' header row stays inserted.
            _OK = addPol("ORDR", doklad_ID)

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
        End Try
        Return _OK
    End Function
    ''' <summary>
    ''' Follows the same flow as pObj but for NABIDKA. The current date goes to TISK NAB, and the
    ''' form's mail subject becomes NAZEV NAB as an eighth positional parameter.
    ''' </summary>
    Public Function Nabidka() As Boolean
        Dim doklad_ID As String
        Dim cmd As OleDb.OleDbCommand
        Dim _OK As Boolean = False

        Try
            doklad_ID = PublicVars.Bradato.New_Like_ID("NABIDKA", 1, "NABID ID", 12)

            If String.IsNullOrEmpty(doklad_ID) Then
                Throw New Exception("Nepodařilo se vygenerovat nové číslo dokladu.")
            End If

            cmd = New OleDb.OleDbCommand
            cmd.Connection = PublicVars.Bradato.mDBSwitch(1)
            cmd.CommandText = "INSERT INTO [NABIDKA] ([NABID ID],[FIRMA ID],[PERS ID],[TISK NAB],[POZN NAB],[SMAN ID],[SMAN2 ID],[NAZEV NAB])
                                              VALUES(?,?,?,?,?,?,?,?)"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@p1", doklad_ID)
            cmd.Parameters.AddWithValue("@p2", retFirmaID)
            cmd.Parameters.AddWithValue("@p3", retPersID)
            cmd.Parameters.Add("@p4", OleDb.OleDbType.Date).Value = Date.Now
            cmd.Parameters.AddWithValue("@p5", "Importováno z emailu dne " & Now)
            cmd.Parameters.AddWithValue("@p6", PublicVars.Bradato.GetSmanFromKontakt(retFirmaID, PublicVars.globalBRADATOSmanIDbyUser))
            cmd.Parameters.AddWithValue("@p7", PublicVars.globalBRADATOSmanIDbyUser)
            cmd.Parameters.AddWithValue("@p8", _frm.TxMailSubject.Text)
            cmd.ExecuteNonQuery()
            cmd.Dispose()

            PublicVars.Bradato.DeltaRec("A", doklad_ID, "NABIDKA")
            newDokladID = doklad_ID

            Dim _poznMaterial As String = ""
            ObjC.Uloz("NABIDKA", doklad_ID, retFirmaID, _poznMaterial)
            _OK = addPol("NABIDKA", doklad_ID)

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
        End Try
        Return _OK
    End Function

    ''' <summary>
    ''' If CheckLogicFill rejects the list, no contact is processed, and Exit Function returns False
    ''' because the result was never assigned. Unchecked rows are skipped. The first checked row
    ''' that DoplneniDoBRADATO rejects stops the loop, and the rows handled before it are not
    ''' undone. With no checked rows, the result is True.
    ''' </summary>
    Public Function CheckFirst() As Boolean
        Dim retVal As Boolean = False
        Dim kontakt As New Kontakt
        Try

            If Not kontakt.CheckLogicFill(_frm.LVKontakt) Then Exit Function
            For Each it As ListViewItem In _frm.LVKontakt.Items
                If it.Checked AndAlso Not kontakt.DoplneniDoBRADATO(retFirmaID, retPersID, it) Then Exit Function
            Next
            retVal = True
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
        End Try
        CheckFirst = retVal
    End Function

    ''' <summary>
    ''' Writes one row per CSV item, numbering positions from 1 as three-digit text: the first item
    ''' gets 001 and the twelfth gets 012. An empty list writes nothing and still returns True. One
    ''' command object is reused, with its parameters cleared before each row.
    ''' </summary>
    Private Function addPol(ByVal pTableID As String, ByVal pDokladID As String) As Boolean
        ' Int16 limits the count. After the 32767th row, poz += 1 overflows and throws, and the
        ' catch returns False while the earlier rows stay inserted.
        Dim poz As Int16 = 1
        Dim cmd As OleDb.OleDbCommand

        Try
            Dim lstcsv As List(Of globalCSVPol) = ObjC.getCSVpol()
            If lstcsv.Count > 0 Then
                cmd = New OleDb.OleDbCommand
                cmd.Connection = PublicVars.Bradato.mDBSwitch(1)
                ' Only NABIDKA and ORDR get a statement, and both item tables take the same five
                ' positional values.
                Select Case pTableID
                    Case "NABIDKA"
                        cmd.CommandText = "INSERT INTO [NAB POL] ([NABID ID],[POZICE],[MAT ID],[MNOZSTVI],[MJ])
                                              VALUES(?,?,?,?,?)"
                    Case "ORDR"
                        cmd.CommandText = "INSERT INTO [ORDR POL] ([ORDR ID],[POZICE],[MAT ID],[MNOZSTVI],[MJ])
                                              VALUES(?,?,?,?,?)"
                End Select
                For Each _csv As globalCSVPol In lstcsv
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@p1", pDokladID)
                    cmd.Parameters.AddWithValue("@p2", poz.ToString("000"))
                    cmd.Parameters.AddWithValue("@p3", _csv.MatID)
                    cmd.Parameters.AddWithValue("@p4", _csv.MN)
                    cmd.Parameters.AddWithValue("@p5", _csv.MJ)
                    cmd.ExecuteNonQuery()
                    poz += 1
                Next

                cmd.Dispose()
            End If
            Return True
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
        End Try
        Return False
    End Function
End Class
