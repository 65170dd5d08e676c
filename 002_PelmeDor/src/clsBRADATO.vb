Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports PrileRa

''' <summary>
''' Data access for the S4S data: CurrDB opens either one SQL Server database or a pair of Access
''' files, and it has to succeed before any other method, because every query takes its connection
''' from mDBSwitch. The other methods read users, settings and contacts, and they generate new
''' document numbers, either numeric (New_Count_ID) or patterned text (New_Like_ID). Both generators
''' are limited by the satellite's range in the RANGE table.
''' </summary>
<Runtime.InteropServices.Guid("B3F4FFCC-13E8-4200-990B-7BABD70EEE3E")> Public Class clsBRADATO
    ''' <summary>
    ''' 0 until CurrDB picks a back end, 1 for SQL Server (bradato.ini found), 2 for the two Access
    ''' files; mDBSwitch and isSQL branch on it.
    ''' </summary>
    Private mDBBackEnd As Integer = 0
    ''' <summary>
    ''' With SQL Server this is the single database; with Access it is bradato-dat1.mdb.
    ''' </summary>
    Private mDB1 As OleDbConnection
    ''' <summary>
    ''' Opened only for Access, as bradato-dat2.mdb. With SQL Server it stays Nothing, and
    ''' mDBSwitch(2) returns mDB1 instead.
    ''' </summary>
    Private mDB2 As OleDbConnection
    ' The database accounts come from the program's settings (PelmeDor.exe.config).
    Private MSSQLuser = Configuration.ConfigurationManager.AppSettings("MSSQLuser")
    Private MSSQLpass = Configuration.ConfigurationManager.AppSettings("MSSQLpass")
    Private MDWuser = Configuration.ConfigurationManager.AppSettings("MDWuser")
    Private MDWpass = Configuration.ConfigurationManager.AppSettings("MDWpass")

    ''' <summary>
    ''' Satellite number loaded from LICENCE by LoadSateliteAndCustomID. It is written into DELTA
    ''' rows and into the RANGE queries, and 0 makes both ID generators skip ranges and number from
    ''' the whole table.
    ''' </summary>
    Private Property SatID As Integer
        Get
            If String.IsNullOrEmpty(propertySatID) Then
                propertySatID = 1
            End If
            Return propertySatID
        End Get
        Set(value As Integer)
            propertySatID = value
        End Set
    End Property

    ''' <summary>
    ''' Taken from the three-digit middle group of the LICENCE serial number, e.g. "AB-017-XY" gives
    ''' 17.
    ''' </summary>
    Public Property MainCustomID As Integer
        Get
            If String.IsNullOrEmpty(propertyMainCustomID) Then
                propertyMainCustomID = "000"
            End If
            Return propertyMainCustomID
        End Get
        Set(value As Integer)
            propertyMainCustomID = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class assigns it. New_Like_ID reads it through PublicVars.Bradato as KEY1 of
    ''' the GENERAL row that holds the numbering prefix.
    ''' </summary>
    Public Property MainHID As Integer
        Get
            Return propertyMainHID
        End Get
        Set(value As Integer)
            propertyMainHID = value
        End Set
    End Property

    ''' <summary>
    ''' Derived from mDBBackEnd alone; the setter ignores its value. It picks the SQL dialect:
    ''' GETDATE or NOW, CASE or iif, and whether myDMax translates the wildcards.
    ''' </summary>
    Public Property isSQL As Boolean
        Get
            Return mDBBackEnd = 1
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Private propertySatID As Integer
    Private propertyMainCustomID As Integer
    Private propertyMainHID As Integer
    Sub New()

    End Sub

    ''' <summary>
    ''' S4SPath is joined to file names without a separator, so it must end with one. bradato.ini
    ''' wins over the Access files when both exist. On success the LICENCE data is loaded; any
    ''' failure is logged, shown in a message box and returned as False.
    ''' </summary>
    Public Function CurrDB(S4SPath As String) As Boolean
        Dim cny As String
        Dim srv = ""
        Dim dbn = ""
        Try
            If IO.File.Exists(S4SPath & "bradato.ini") Then
                mDBBackEnd = 1
                Dim S4SIni As New PrileRa.IniFile(S4SPath & "bradato.ini")
                srv = S4SIni.Read("MSSQL", "SERVER_NAME", "")
                dbn = S4SIni.Read("MSSQL", "DATABASE_NAME", "")
                ' The credentials are the app-setting fields above; only server and database come
                ' from the ini file.
                cny = String.Format("Provider=SQLNCLI;Server={0};Database={1};Uid={2};Pwd={3};", srv, dbn, MSSQLuser, MSSQLpass)
                mDB1 = New OleDbConnection(cny)
                mDB1.Open()
            ElseIf IO.File.Exists(S4SPath & "bradato-dat1.mdb") Then
                mDBBackEnd = 2
                ' The format joins "bradato-dat1.", "" and "mdb" into bradato-dat1.mdb. Both
                ' Access files open through the workgroup file bradato-syst.mdw with the MDW
                ' account.
                cny = String.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0}{1}mdb;Jet OLEDB:System database ={2};User ID={3};Password={4}", S4SPath & "bradato-dat1.", "", S4SPath & "bradato-syst.mdw", MDWuser, MDWpass)
                mDB1 = New OleDbConnection(cny)
                mDB1.Open()
                cny = String.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0}{1}mdb;Jet OLEDB:System database ={2};User ID={3};Password={4}", S4SPath & "bradato-dat2.", "", S4SPath & "bradato-syst.mdw", MDWuser, MDWpass)
                mDB2 = New OleDbConnection(cny)
                ' From here on both Access files are open, so mDBSwitch can serve either file
                ' number.
                mDB2.Open()
            Else
                ' Neither back end was found; the exception is caught below like any other
                ' failure.
                Throw New Exception("V cílové cestě nejsou data S4S. " & S4SPath)
            End If

            ' Queries mDBSwitch(2), which is mDB1 for SQL Server and mDB2 for Access, so it must
            ' run after the connections are open.
            LoadSateliteAndCustomID()

            Return True
        Catch ex As Exception
            ' The log records whether S4SPath itself exists and which back end was reached, which
            ' tells a wrong path apart from a failed connection.
            logWrite.Add(EnumlogWriteType.error, "CurrDB", "path: " & S4SPath, "exist: " & IO.File.Exists(S4SPath), "isini: " & mDBBackEnd, srv, dbn, ex.Message)
            MsgBox("CurrDB: " & ex.Message, MsgBoxStyle.OkOnly, "S4S Mail Icon")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Setting the fields to Nothing lets a second call pass over them. mDBBackEnd keeps its value,
    ''' so afterwards mDBSwitch hands out Nothing until CurrDB opens new connections.
    ''' </summary>
    Public Sub CloseDB()
        Try
            If Not IsNothing(mDB1) Then
                mDB1.Close()
                mDB1 = Nothing
            End If
            If Not IsNothing(mDB2) Then
                mDB2.Close()
                mDB2 = Nothing
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox("CloseDB: " & ex.Message, MsgBoxStyle.OkOnly, "S4S Mail Icon")
        End Try
    End Sub

    ''' <summary>
    ''' BackEnd names the data file. With SQL Server every number gives mDB1; with Access, 1 gives
    ''' mDB1 and 2 gives mDB2. Any other number, or a call before CurrDB, falls through to Nothing,
    ''' and a command run on that connection fails in the caller.
    ''' </summary>
    Public Function mDBSwitch(BackEnd As Integer) As OleDbConnection
        Try
            Select Case mDBBackEnd
                Case 1
                    Return mDB1
                Case 2
                    Select Case BackEnd
                        Case 1
                            Return mDB1
                        Case 2
                            Return mDB2
                    End Select
            End Select
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox("mDBSwitch: " & ex.Message, MsgBoxStyle.OkOnly, "S4S Mail Icon")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes one change record into DELTA: the satellite, the action, the key (used for both OLD
    ''' KEY and NEW KEY), the table name, the server time and the logged-in user. Failures are only
    ''' logged, so the caller cannot tell whether the row was written.
    ''' </summary>
    Public Sub DeltaRec(_mode As String, _ID As String, _Table As String)
        Dim cny = ""
        Try
            cny = "INSERT INTO [DELTA]"
            cny &= " ([SAT ID]"
            cny &= " ,[AKCE]"
            cny &= " ,[OLD KEY]"
            cny &= " ,[NEW KEY]"
            cny &= " ,[FILE NAME]"
            cny &= " ,[DATE ZMENA]"
            cny &= " ,[NAMEUSER]"
            cny &= " )"
            cny &= " VALUES("
            ' SatID is inlined as a number; the other values go through ? placeholders.
            cny &= " " & SatID
            cny &= " ,?"
            cny &= " ,?"
            cny &= " ,?"
            cny &= " ,?"
            ' The timestamp comes from the database server, in the dialect of the back end.
            If isSQL Then
                cny &= " ,GETDATE()"
            Else
                cny &= " ,NOW()"
            End If

            cny &= " ,?"
            cny &= " )"

            Dim cmd As New OleDbCommand
            ' DELTA is in the second Access file; with SQL Server this is the one database.
            cmd.Connection = mDBSwitch(2)
            cmd.CommandText = cny
            ' OleDb binds ? placeholders by position and ignores the names. These five
            ' AddWithValue calls must therefore stay in the order of the ? marks: AKCE, OLD KEY,
            ' NEW KEY, FILE NAME, NAMEUSER. Nothing arguments are sent as "".
            cmd.Parameters.AddWithValue("@AKCE", If(_mode, ""))
            cmd.Parameters.AddWithValue("@OLDKEY", If(_ID, ""))
            cmd.Parameters.AddWithValue("@NEWKEY", If(_ID, ""))
            cmd.Parameters.AddWithValue("@FILENAME", If(_Table, ""))
            cmd.Parameters.AddWithValue("@NAMEUSER", If(PublicVars.globalBRADATOLogedUserID, ""))
            cmd.ExecuteNonQuery()
            cmd = Nothing
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message, cny)
        End Try
    End Sub

    ''' <summary>
    ''' Next numeric key for SCHEDULE, UKOLY and JEDNANI (file 1) or OBJECT (file 2); any other
    ''' table returns "". The result is the highest existing key plus one. It is taken from the
    ''' whole table when SatID is 0 or RANGE has no row for the table, otherwise from within the
    ''' satellite's KEY FROM to KEY TO range. Example: a range 1000–1999 holding up to 1042 gives
    ''' "1043"; an empty range gives "1001". Errors are logged and rethrown.
    ''' </summary>
    Public Function New_Count_ID(TableName As String, Field As String) As String
        Dim sel As String
        Dim new_ID As String = Nothing
        Dim rngFrom As Long = 0
        Dim rngTo As Long = 0
        Dim cmd As New OleDbCommand

        Dim reader As OleDbDataReader

        Dim DBname As Integer = 1
        ' tatabulka        DTABASE              synchro   test
        'SCHEDULE          1                    Schedule  ScheduleByEvent
        'Objects           2                    Schedule  ObjectByEvent
        'UKOLY + JEDNANI   1                    Schedule  ScheduleByEvent
        '------------------------------------------------------------------
        Select Case TableName
            Case "SCHEDULE"
                DBname = 1
            Case "UKOLY"
                DBname = 1
            Case "JEDNANI"
                DBname = 1
            Case "OBJECT"
                DBname = 2
            Case Else
                Return ""
        End Select

        Try
            ' Brackets are stripped, so a field passed with or without them ends up wrapped
            ' exactly once in the SQL below.
            Field = Field.Replace("[", "").Replace("]", "")

            'Pokud není žádný záznam v tabulce LICENCE pro tuto lokalitu, tak se předpokládá nastavení pro lokalitu 0. Neberou se v úvahu vůbec rozsahy a postupuje se standardně.
            If SatID = 0 Then
                cmd.Connection = mDBSwitch(DBname)
                ' max() yields one row even on an empty table, holding NULL, whose ToString is "".
                cmd.CommandText = "SELECT TOP 1 max([" & Field & "]) AS maxCALID FROM [" & TableName & "]"
                reader = cmd.ExecuteReader
                While reader.Read
                    new_ID = reader("maxCALID").ToString
                End While
                reader.Close()
            Else
                ' SatOK marks this satellite's rows with 1, and the ORDER BY puts those rows
                ' first, so the first row read decides.
                If Not isSQL Then
                    sel = "SELECT RANGE.*, iif([SAT ID] = " & SatID & ",1,0) AS SatOK"
                    sel = sel & " FROM RANGE WHERE [FILE NAME] = '" & TableName & "'"
                    sel = sel & " ORDER BY iif([SAT ID] = " & SatID & ",1,2);"
                Else
                    sel = "SELECT RANGE.*, CASE WHEN [SAT ID] = " & SatID & " THEN 1 ELSE 0 END AS SatOK"
                    sel = sel & " FROM RANGE"
                    sel = sel & " WHERE [FILE NAME] = '" & TableName & "'"
                    sel = sel & " ORDER BY CASE WHEN [SAT ID] = " & SatID & " THEN 1 ELSE 2 END"
                End If

                cmd.Connection = mDBSwitch(2)
                cmd.CommandText = sel
                reader = cmd.ExecuteReader
                ' No satellite has a range for this table, so the number comes from the whole
                ' table, as for satellite 0.
                If Not reader.HasRows Then
                    'Pokud není žádný záznam v tabulce RANGE pro tuto lokalitu, tak se předpokládá nastavení pro lokalitu 0. Neberou se v úvahu vůbec rozsahy a postupuje se standardně.
                    reader.Close()
                    cmd.Connection = mDBSwitch(DBname)
                    cmd.CommandText = "SELECT TOP 1 max([" & Field & "]) AS maxCALID FROM [" & TableName & "]"
                    reader = cmd.ExecuteReader
                    While reader.Read
                        new_ID = reader("maxCALID").ToString
                    End While
                    reader.Close()
                Else
                    ' Nalezne první vhodný rozsah podle prioritního umístění a pokud nevyhovuje žádný, tak se vezme první.
                    While reader.Read
                        ' Only the first row is read. Because this satellite's rows sort first,
                        ' SatOK = 0 there means only other satellites have ranges for this table,
                        ' so no number is issued.
                        If reader("SatOK") = 0 Then
                            reader.Close()
                            Throw New Exception("Pro tento typ dokladu nemáte v této lokalitě přidělenu žádnou číselnou řadu. Nelze tedy generovat nové číslo dokladu.")
                        Else
                            ' The text values are converted implicitly to Long for the BETWEEN
                            ' below.
                            rngFrom = reader("KEY FROM").ToString
                            rngTo = reader("KEY TO").ToString()
                        End If
                        Exit While
                        'Stačí první záznam vyhovující lokalitě
                    End While
                    reader.Close()
                    'Nyní s povedemým rozsahem se hledá MinID
                    sel = "SELECT TOP 1 max([" & Field & "]) AS maxCALID"
                    sel = sel & " FROM [" & TableName & "]"
                    ' BETWEEN includes both ends, so KEY TO itself can be the current maximum.
                    sel = sel & " WHERE [" & Field & "]  BETWEEN " & rngFrom.ToString & " AND " & rngTo.ToString

                    cmd.Connection = mDBSwitch(DBname)
                    cmd.CommandText = sel
                    reader = cmd.ExecuteReader
                    While reader.Read
                        new_ID = reader("maxCALID").ToString
                    End While
                    reader.Close()
                End If
                cmd = Nothing
            End If

            ' If clsMainFunction.myIsNull holds for the maximum (no row, or a NULL max), numbering
            ' starts after rngFrom. rngFrom stays 0 when no range was used, so an empty table
            ' gives "1".
            If clsMainFunction.myIsNull(new_ID) Then
                new_ID = Convert.ToDecimal(rngFrom) + 1
            Else
                ' Decimal arithmetic, then implicit conversion back to text: "1042" becomes
                ' "1043".
                new_ID = Convert.ToDecimal(new_ID) + 1
            End If

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message, TableName, Field)
            ' The caller shows the message (e.g. no number range for this satellite) and stops.
            Throw
        Finally
            cmd = Nothing
            reader = Nothing
        End Try
        Return new_ID
    End Function

    ''' <summary>
    ''' Next text document number for NABIDKA or ORDR; other tables return "". The prefix (TEXT1
    ''' without its last character) and an optional year pattern (TEXT5) come from the GENERAL row
    ''' for MainHID. NewID increments the highest existing ID that matches the prefix, and with a
    ''' satellite range also the range's KEY LIKE prefix. When no such ID exists, the first ID comes
    ''' from the pattern with the current year, or from the prefix padded with zeros.
    ''' pFromTableDBnumber picks the file of the document table. Errors are logged and rethrown.
    ''' </summary>
    Public Function New_Like_ID(pTableName As String, pFromTableDBnumber As Integer, pField As String, plenMax As Integer) As String
        Dim dfID = ""
        Dim maxID = ""
        Dim new_ID = ""
        Dim maxLike As String = ""
        Dim maxID_Like = ""
        Dim sel As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim DBname As Integer = 1
        ' tatabulka        DTABASE              synchro   test
        'NABIDKA         2
        'ORDR            2
        '----------------------------------------------------------------------
        Select Case pTableName
            Case "NABIDKA"
                DBname = 2
            Case "ORDR"
                DBname = 2
            Case Else
                Return ""
        End Select

        Try
            'Načtení přednastaveného pole pro daný typ dokladu, počátku řady (dfID) a vzoru rozsahu (maxID_Like)
            sel = "SELECT [TEXT1], [TEXT5]  
                   FROM [GENERAL]
                   WHERE [USERNAME]='_RANGE' AND [KEY1]='" & PublicVars.Bradato.MainHID & "' AND [KEY2]='" & pTableName & "'"

            ' GENERAL is read from file 1 of the shared PublicVars.Bradato instance.
            cmd = New OleDbCommand(sel, PublicVars.Bradato.mDBSwitch(1))
            reader = cmd.ExecuteReader
            ' Without a GENERAL row, dfID and maxID_Like both stay "", so the LIKE filters below
            ' match every non-NULL ID.
            If reader.HasRows Then
                reader.Read()
                dfID = reader("TEXT1").ToString
                maxID_Like = reader("TEXT5").ToString
            End If
            reader.Close()
            cmd.Dispose()

            If String.IsNullOrEmpty(dfID) Then
                dfID = ""
            Else
                ' The last character of TEXT1 is cut off: "NAB" becomes "NA".
                dfID = Left(dfID, Len(dfID) - 1)
            End If

            'Načtení posledního ID z tabulky základní rozsah pro danou lokalitu dle: maxID_Like (m.roky_r)
            If SatID = 0 Then
                ' Pokud není žádný záznam v tabulce LICENCE pro tuto lokalitu, tak se předpokládá nastavení pro lokalitu 0. Neberou se v úvahu vůbec rozsahy a postupuje se standardně.
                maxLike = myDMax(pTableName, pFromTableDBnumber, pField, "[" & pField & "] Like '" & dfID & "*'")
                ' No ID starts with the prefix yet, so this is the first number of the series.
                If String.IsNullOrEmpty(maxLike) Then ' maxID_Like = dfID: nebyl nalezen doklad se shodným začátkem
                    If String.IsNullOrEmpty(maxID_Like) Then ' maxID_Like = dfID:  ID vzor počátku s číslem roku byl prázdný
                        ' The prefix is padded with zeros to plenMax - 1 characters and then
                        ' incremented: dfID "NA" with plenMax 8 gives "NA00000" and then
                        ' "NA00001".
                        new_ID = NewID(Left(dfID & StrDup(plenMax, "0"), plenMax - 1), plenMax - 1)
                    Else
                        ' With a year pattern, the first ID is the pattern with its r placeholders
                        ' filled from the current year.
                        new_ID = New_Like_ID_ID1inYear_rrrr(maxID_Like)
                    End If
                Else ' Byl nastaven rozsah v GENERAL a v Command a máme z něj maxID
                    If String.IsNullOrEmpty(maxID_Like) Then ' neplatí
                        ' With no year pattern, the highest prefixed ID is simply incremented.
                        new_ID = NewID(maxLike, plenMax)
                    Else
                        ' The mask turns the pattern's digits into # and fills in the year, e.g.
                        ' "NArr0001" becomes "NA", two year digits and "####". In Like, # accepts
                        ' one digit per place, so a match means the highest ID already belongs to
                        ' this year's series.
                        Dim maxLike_vzor As String = New_Like_ID_maxID_Like_Make(maxID_Like)
                        If maxLike Like maxLike_vzor Then ' maxID_Like
                            new_ID = NewID(maxLike, plenMax)
                        Else ' zvoleny VZOR nevyhovel k začátku existujícího ID, pokračujeme dle pravidla: dfID Like maxLike_vzor; (m.dfID Like m.maxLike_vzor)
                            ' The highest ID belongs to another year, so look for this year's
                            ' series instead, and start it afresh when it is empty.
                            maxID = myDMax(pTableName, pFromTableDBnumber, pField, "[" & pField & "] Like '" & maxLike_vzor & "*'")
                            If clsMainFunction.myIsNull(maxID) Then
                                new_ID = New_Like_ID_ID1inYear_rrrr(maxID_Like)
                            Else
                                new_ID = NewID(maxID, plenMax)
                            End If
                        End If
                    End If
                End If

            Else
                'Načtení Nastavení rozsahů v tabulce RANGE pro danou lokalitu
                If Not isSQL Then
                    ' The same RANGE lookup as in New_Count_ID, with the same SatOK flag and
                    ' ordering.
                    sel = "SELECT RANGE.*, iif([SAT ID] = " & SatID & ",1,0) AS SatOK"
                    sel = sel & " FROM RANGE WHERE [FILE NAME] = '" & pTableName & "'"
                    sel = sel & " ORDER BY iif([SAT ID] = " & SatID & ",1,2);"
                Else
                    sel = "SELECT RANGE.*, CASE WHEN [SAT ID] = " & SatID & " THEN 1 ELSE 0 END AS SatOK"
                    sel = sel & " FROM RANGE"
                    sel = sel & " WHERE [FILE NAME] = '" & pTableName & "'"
                    sel = sel & " ORDER BY CASE WHEN [SAT ID] = " & SatID & " THEN 1 ELSE 2 END"
                End If

                cmd.Connection = mDBSwitch(2)
                cmd.CommandText = sel
                reader = cmd.ExecuteReader

                If Not reader.HasRows Then
                    'Pokud není žádný záznam v tabulce RANGE pro tuto lokalitu, tak se předpokládá nastavení pro lokalitu 0. Neberou se v úvahu vůbec rozsahy a postupuje se standardně.
                    ' Nebyly nastaveny rozsahy pro lokalitu v Command
                    reader.Close()
                    ' No satellite has a range for this table, so the rules of the satellite-0
                    ' branch apply unchanged.
                    maxLike = myDMax(pTableName, pFromTableDBnumber, pField, "[" & pField & "] Like '" & dfID & "*'")
                    ' Nové číslo podle stejných pravidel jako pro lokalitu 0 výše.
                    If String.IsNullOrEmpty(maxLike) Then
                        ' The same choice as above: the first ID comes from the padded prefix, or
                        ' from the year pattern.
                        new_ID = If(String.IsNullOrEmpty(maxID_Like), NewID(Left(dfID & StrDup(plenMax, "0"), plenMax - 1), plenMax - 1), New_Like_ID_ID1inYear_rrrr(maxID_Like))
                    ElseIf String.IsNullOrEmpty(maxID_Like) OrElse maxLike Like New_Like_ID_maxID_Like_Make(maxID_Like) Then
                        new_ID = NewID(maxLike, plenMax)
                    Else
                        ' Otherwise this year's highest ID is incremented, or the year's first ID
                        ' is built when there is none.
                        maxID = myDMax(pTableName, pFromTableDBnumber, pField, "[" & pField & "] Like '" & New_Like_ID_maxID_Like_Make(maxID_Like) & "*'")
                        new_ID = If(clsMainFunction.myIsNull(maxID), New_Like_ID_ID1inYear_rrrr(maxID_Like), NewID(maxID, plenMax))
                    End If
                Else
                    ' Nalezne první vhodný rozsah podle prioritního umístění a pokud nevyhovuje žádný, tak se vezme první.
                    ' Byl nastaven rozsah v Command
                    While reader.Read
                        ' As in New_Count_ID, a first row of another satellite means this
                        ' satellite has no series.
                        If reader("SatOK") = 0 Then
                            reader.Close()
                            Throw New Exception("Pro tento typ dokladu nemáte v této lokalitě přidělenu žádnou číselnou řadu. Nelze tedy generovat nové číslo dokladu.")
                        Else
                            ' KEY LIKE is the satellite's prefix; the new ID must start with both
                            ' it and dfID.
                            maxLike = reader("KEY LIKE").ToString
                        End If
                        Exit While
                        'Stačí první záznam vyhovující lokalitě
                    End While
                    reader.Close()

                    'Nyní s povedemým rozsahem + daní počáteční sekci ID se hledá posledního ID dokladu v Command
                    'Načtení posledního ID z rozsahu, nebo z příslušného roku
                    maxID = myDMax(pTableName, pFromTableDBnumber, pField, "[" & pField & "]  Like '" & dfID & "*' AND [" & pField & "] Like '" & maxLike & "*'")
                    ' Nothing in the range yet, so the padded range prefix or the year pattern
                    ' gives the first number.
                    If String.IsNullOrEmpty(maxID) Then ' v rozsahu zatím není žádný doklad: první číslo rozsahu
                        If String.IsNullOrEmpty(maxID_Like) Then ' maxID_Like = dfID
                            ' Like the satellite-0 case, but padding the range prefix: "NA5" with
                            ' plenMax 8 gives "NA50000" and then "NA50001".
                            new_ID = NewID(Left(maxLike & StrDup(plenMax, "0"), plenMax - 1), plenMax - 1)
                        Else
                            new_ID = New_Like_ID_ID1inYear_rrrr(maxID_Like)
                        End If
                    Else
                        ' Without a pattern, the range's highest ID is incremented.
                        If String.IsNullOrEmpty(maxID_Like) Then ' maxID_Like = dfID
                            new_ID = NewID(maxID, plenMax)
                        Else
                            Dim maxLike_vzor As String = New_Like_ID_maxID_Like_Make(maxID_Like)
                            ' The highest ID fits both this year's mask and the range prefix, so
                            ' it is incremented.
                            If maxID Like maxLike_vzor Then ' maxID_Like
                                new_ID = NewID(maxID, plenMax)
                            Else ' zvoleny VZOR nevyhovel k začátku existujícího ID, pokračujeme dle pravidla: dfID Like maxLike_vzor; (m.dfID Like m.maxLike_vzor)
                                ' new_ID first holds this year's highest ID inside the range. It
                                ' is then replaced by the year's first ID when none exists, or
                                ' else by its successor.
                                new_ID = myDMax(pTableName, pFromTableDBnumber, pField, "[" & pField & "] Like '" & maxLike_vzor & "*' AND [" & pField & "] LIKE '" & maxLike & "*'")
                                If clsMainFunction.myIsNull(new_ID) Then
                                    new_ID = New_Like_ID_ID1inYear_rrrr(maxID_Like)
                                    If maxID_Like Like maxLike Then
                                        maxID = maxID_Like
                                    Else
                                        maxID = NewID(new_ID, plenMax)
                                    End If
                                Else
                                    new_ID = NewID(new_ID, plenMax)
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message, pTableName, pField, plenMax)
            ' The caller shows the message and makes no document.
            Throw
        End Try
        Return new_ID
    End Function

    ''' <summary>
    ''' Fills the first year placeholder from the current year: "rrrr" gets four digits, "rrr" the
    ''' last three, "rr" two and "r" one. Longer forms are tried first and each Replace changes only
    ''' the first occurrence, so the shorter searches never eat into "rrrr". Any r still left gets
    ''' the next substitution: "rrr-r" fills the three and then the single r. Empty or Nothing input
    ''' comes back unchanged.
    ''' </summary>
    Private Function New_Like_ID_ID1inYear_rrrr(ID1inYear As String)
        Dim year_rrrr = New DateTime(DateTime.Now.Year, 1, 1)
        If Not String.IsNullOrEmpty(ID1inYear) Then
            ID1inYear = Replace(ID1inYear, "rrrr", Format(year_rrrr, "yyyy"), 1, 1)
            ID1inYear = Replace(ID1inYear, "rrr", Right(Format(year_rrrr, "yyyy"), 3), 1, 1)
            ID1inYear = Replace(ID1inYear, "rr", Right(Format(year_rrrr, "yyyy"), 2), 1, 1)
            ID1inYear = Replace(ID1inYear, "r", Right(Format(year_rrrr, "yyyy"), 1), 1, 1)
        End If
        Return ID1inYear
    End Function

    ''' <summary>
    ''' Builds a Like mask from a year pattern: every character IsNumeric accepts (the digits)
    ''' becomes #, and then the placeholders get the year. Masking first keeps the year digits
    ''' literal, so "NArr0001" yields "NA", the year digits and "####", which matches only this
    ''' year's IDs.
    ''' </summary>
    Private Function New_Like_ID_maxID_Like_Make(ID1inYear As String)
        Dim maxID_Like = ID1inYear
        ' Mid used as a statement overwrites one character in place, so the length never changes
        ' and i stays aligned.
        For i = 1 To Len(maxID_Like)
            If IsNumeric(Mid(maxID_Like, i, 1)) Then
                Mid(maxID_Like, i, 1) = "#"
            End If
        Next
        maxID_Like = New_Like_ID_ID1inYear_rrrr(maxID_Like)
        Return maxID_Like
    End Function

    ''' <summary>
    ''' Returns the highest value of pField among rows matching pWhere, as text, or "" when nothing
    ''' matches. "Highest" follows the column's sort order: text IDs compare character by character,
    ''' so only zero-padded numbers of equal width sort as numbers. The connection comes from the
    ''' shared PublicVars.Bradato.
    ''' </summary>
    Private Function myDMax(pTableName As String, pFromTableDBnumber As Integer, ByRef pField As String, ByRef pWhere As String)
        Dim sMaxID = "SELECT top 1 [" & pField & "] FROM [" & pTableName & "]"
        sMaxID &= " WHERE "
        If isSQL Then
            ' pWhere is written with Access wildcards. For SQL Server, * becomes % and # becomes
            ' _, which matches any single character, not only a digit.
            sMaxID &= pWhere.Replace("#", "_").Replace("*", "%")
        Else
            sMaxID &= pWhere
        End If
        sMaxID &= " ORDER BY [" & pField & "] DESC"

        Dim cms = New OleDbCommand(sMaxID, PublicVars.Bradato.mDBSwitch(pFromTableDBnumber))
        Dim rds = cms.ExecuteReader
        If rds.HasRows Then
            rds.Read()
            myDMax = rds.Item(pField).ToString
        Else
            myDMax = ""
        End If
        rds.Close()
        cms.Dispose()
    End Function

    ''' <summary>
    ''' Increments the trailing digits of OldID and keeps their width: "NA0042" gives "NA0043",
    ''' "0099" gives "0100". Only the last nine digits count as the number. Without trailing digits,
    ''' the last character's code is raised by one, so "AB" gives "AC". Empty input gives 1 padded
    ''' to MAXLEN, e.g. "001" for MAXLEN 3. A carry past the width, or a control or non-ASCII last
    ''' character, goes to NewID_ErrNID.
    ''' </summary>
    Private Function NewID(OldID, MAXLEN) As String
        Dim i, Delka As Integer
        Dim NewSuffix As String
        Dim digits As String

        NewID = ""

        Try
            If String.IsNullOrEmpty(OldID) Then
                ' pokud jde o prazdny retezec, pak je cislo 1 bez kontroly duplicit
                NewID = Format(1, StrDup(MAXLEN, "0"))
            ElseIf OldID = "" Then
                NewID = Format(1, StrDup(MAXLEN, "0"))
            Else
                '**** vstup cislo
                Try
                    'vyhleda v retezci prvni vyskyt cisla
                    digits = "0123456789"
                    i = Len(OldID)
                    ' i walks left from the end while the character is a digit; it stops at the
                    ' start of the string or after nine digits.
                    While InStr(1, digits, Mid(OldID, i, 1)) > 0
                        i = i - 1
                        If i = 0 Then Exit While
                        ' 2010-07-16 -  sekuvacka pro cisla delsi nez 9 znaků
                        If (Len(OldID) - i) = 9 Then Exit While
                    End While
                    'pokud nenasel zadne cislo vraci prazdny retezec
                    If i = Len(OldID) Then
                        ' 2012-01-27: Upraven kód pro problém v exe S4S a "Mobilní Úkol"
                        '    V DB se tam objevilo číslo položek "#1" a při pokusu založení nové položky neprojítka do ErrNID
                        If Right(OldID, 1) <= " " Or Right(OldID, 1) >= Chr(128) Then Return NewID_ErrNID(OldID, MAXLEN)
                        ' No trailing digit, so the last character becomes the next character
                        ' code: "NA" gives "NB".
                        NewID = Left(OldID, i - 1) & Chr(Asc(Right(OldID, 1)) + 1)
                    Else
                        Try
                            ' Pokud je správně nastavený MAxLEN
                            'pokud obsahuje v zakladnim cisle vice nez 9 mist
                            'pak uvazuju za posledních 9 míst jako vzestupné číslo a vše před tím za pevné
                            If (Len(OldID) - i) > 9 Then i = Len(OldID) - 9
                            Delka = Len(OldID) - i
                            ' At most nine digits, so CLng cannot overflow; Format keeps the
                            ' leading zeros.
                            NewSuffix = Format(CLng(Right(OldID, Delka)) + 1, StrDup(Delka, "0"))
                            ' i = 0 means the whole string was digits, so there is no prefix.
                            NewID = IIf(i = 0, "", Left(OldID, i)) & NewSuffix
                        Catch ex As Exception
                            Return NewID_ErrNID(OldID, MAXLEN)
                        End Try

                        '*** kontrola na duplicitu a přebití délky
                        If Len(NewID) > Len(OldID) Then Return NewID_ErrNID(OldID, MAXLEN)
                        Return NewID
                    End If
                Catch ex As Exception
                    Return NewID_ErrNID(OldID, MAXLEN)
                End Try
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message, OldID, MAXLEN)
        End Try
        Return NewID
    End Function

    ''' <summary>
    ''' Fallback when plain incrementing cannot be used; it always warns the user first. At full
    ''' length MAXLEN, the last two characters are treated as a two-byte number and raised by one:
    ''' "A9" (codes 65, 57) becomes "A:" (65, 58). Shorter IDs just get "a" appended, so "A9" with
    ''' MAXLEN 5 gives "A9a".
    ''' </summary>
    Private Function NewID_ErrNID(OldID, MAXLEN) As String
        Dim intID As Integer
        NewID_ErrNID = ""
        Try
            MsgBox("Při generování nového čísla jsem narazil na nekonzistentní posloupnost. Zamyslete se prosím nad Vámi odstartovanou číselnou řadou. (001, 002, ... je OK; 1,2,3 ... 9,10 nelze generovat)", MsgBoxStyle.Exclamation, "S4S Varování")
            If Len(OldID) = MAXLEN Then
                intID = 256 * Asc(Right(OldID, 2)) + Asc(Right(OldID, 1)) + 1
                NewID_ErrNID = Left(OldID, Len(OldID) - 2) & Chr(intID \ 256) & Chr(intID Mod 256)
            Else
                NewID_ErrNID = OldID & "a"
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message, OldID, MAXLEN)
        End Try
        Return NewID_ErrNID
    End Function

    ''' <summary>
    ''' Reads the first LICENCE row from file 2. SatID is left unchanged when SAT ID is empty, and
    ''' MainCustomID is set only when the serial number has a three-digit group between dashes.
    ''' </summary>
    Private Sub LoadSateliteAndCustomID()
        Dim cmd As OleDbCommand
        Try
            cmd = New OleDbCommand("SELECT TOP 1 [SAT ID],[SERIAL NO] FROM [LICENCE]", mDBSwitch(2))
            Dim reader As OleDbDataReader = cmd.ExecuteReader()
            While reader.Read
                If reader.HasRows Then
                    If Not String.IsNullOrEmpty(reader("SAT ID").ToString) Then
                        SatID = CInt(reader("SAT ID").ToString)
                    End If
                    Dim serialNo = reader("SERIAL NO").ToString
                    'Z důvodu možné duplicity pole tabulky UZIV na označení ZPRACOVAL Backend Backup používá jako unikátní pole [UZIV X].
                    'Z toho důvodu se zde kontroluje a inicializuje CustomID link na MAIN s cílem linetě identifikovat MAIN v logu.
                    If serialNo Like "*-###-*" Then
                        ' The second dash-separated part is the number: "AB-017-XY" gives 17.
                        MainCustomID = CInt(Split(serialNo, "-")(1))
                    End If

                End If
            End While
            reader.Close()
            cmd = Nothing
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True only when UserID is found in UZIV and the password matches. If any user in the table
    ''' has a SHA256 hash, hashes are compared as hex without regard to case. Otherwise the stored
    ''' UZIV X is decrypted with myDecrypt and compared, and an empty password passes only where the
    ''' stored value is empty too. Errors are logged and give False.
    ''' </summary>
    Public Function CheckUziv(UserID As String, Password As String) As Boolean
        Dim cny As String
        Dim uziv As String = Nothing
        Dim ret As Boolean = False
        Try
            cny = "SELECT [UZIV].* FROM [UZIV] WHERE [UZIV].[UZIV ID]=?;"
            Dim cmd As New OleDbCommand(cny, mDBSwitch(2))
            cmd.Parameters.AddWithValue("@UZIVID", If(UserID, ""))
            Dim reader As OleDbDataReader = cmd.ExecuteReader
            While reader.Read
                uziv = reader("UZIV X").ToString
                UserID = reader("UZIV ID").ToString
                ' The hashing mode is a property of the whole UZIV table, as UzivIsCryptSha256
                ' decides it, not of this row.
                If UzivIsCryptSha256() Then
                    Dim uzivHash As String = reader("UZIV X SHA256").ToString()
                    Dim passwordHash As String = ComputeSha256Hash(Password)
                    ret = uzivHash.Equals(passwordHash, StringComparison.OrdinalIgnoreCase)
                Else
                    If clsMainFunction.myIsNull(Password) Then
                        If clsMainFunction.myIsNull(uziv) Then ret = True
                    Else
                        ret = Password = PrileRa.Extensions.Strings.myDecrypt(uziv)
                    End If
                End If
            End While
            reader.Close()
            cmd = Nothing
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' True as soon as one user has a non-NULL UZIV X SHA256 value, which switches CheckUziv to
    ''' hash comparison for every user.
    ''' </summary>
    Public Function UzivIsCryptSha256() As Boolean
        Dim cny = "SELECT [UZIV ID] FROM [UZIV] WHERE Not [UZIV X SHA256] Is Null"
        Dim cmd = New OleDbCommand(cny, mDBSwitch(2))
        Dim rds = cmd.ExecuteReader
        If rds.HasRows Then
            rds.Close()
            cmd = Nothing
            Return True
        End If
        rds.Close()
        cmd = Nothing
        Return False
    End Function

    ''' <summary>
    ''' SHA-256 of the UTF-8 bytes, as 64 lowercase hex characters: the form CheckUziv compares with
    ''' UZIV X SHA256.
    ''' </summary>
    Private Function ComputeSha256Hash(ByVal rawData As String) As String
        Using sha256Hash As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
            ' Computes the hash data From the input string And returns an array of bytes.
            Dim bytes As Byte() = sha256Hash.ComputeHash(System.Text.Encoding.UTF8.GetBytes(rawData))

            ' Converts the byte array To a string.
            Dim builder As New System.Text.StringBuilder()
            For Each b As Byte In bytes
                builder.Append(b.ToString("x2"))
            Next
            Return builder.ToString()
        End Using
    End Function

    ''' <summary>
    ''' Reads column P_Field of GENERAL for USERNAME P_User and KEY1 P_Key1, from file 2. P_Field is
    ''' placed inside brackets as a column name, so it must name a real column. With several
    ''' matching rows the last one read wins. No row, or NULL, keeps P_Default, which is returned as
    ''' text, e.g. 0 as "0".
    ''' </summary>
    Public Function General_All1_Load(P_Field As String, P_User As String, P_Key1 As String, P_Default As Object) As String
        Dim cnyLoad As String
        Dim ret As Object = Nothing
        Try
            cnyLoad = "SELECT [" & P_Field & "] as RET FROM [GENERAL] WHERE [USERNAME]=? AND [KEY1]=?"
            Dim cmd = New OleDbCommand(cnyLoad, mDBSwitch(2))
            cmd.Parameters.AddWithValue("@USERNAME", If(P_User, ""))
            cmd.Parameters.AddWithValue("@KEY1", If(P_Key1, ""))
            Dim reader As OleDbDataReader = cmd.ExecuteReader
            ret = P_Default
            While reader.Read
                ' An empty (NULL) field keeps the default.
                If Not IsDBNull(reader("RET")) Then ret = reader("RET").ToString
            End While
            reader.Close()
            cmd = Nothing
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, P_Field, P_User, P_Key1, P_Default, ex.Message)
            MsgBox("General_All1_Load: " & ex.Message, MsgBoxStyle.OkOnly, "S4S Mail Icon")
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Fixed-width contact key: Firma is padded with spaces or cut to 50 characters, and PersID
    ''' follows. "F1" and "3" give "F1", 48 spaces, then "3". Returns "" when
    ''' clsMainFunction.myIsNull holds for either part.
    ''' </summary>
    Public Function IDKonOsoba(Firma As String, PersID As String) As String
        On Error Resume Next

        If clsMainFunction.myIsNull(Firma) Or clsMainFunction.myIsNull(PersID) Then Return ""
        Return Left(Firma & StrDup(50, " "), 50) & PersID
    End Function

    ''' <summary>
    ''' Next PERS ID within one company in KON OSOBA (file 1): the highest plus one, 1 when the
    ''' company has none, and -99 for an empty company ID. Errors are logged, and the value reached
    ''' so far (1 if nothing was read) is returned.
    ''' </summary>
    Public Function New_Count_Pers_ID(strFirma As String) As Integer
        Dim sel As String
        Dim new_ID As Integer = 1

        If clsMainFunction.myIsNull(strFirma) Then Return -99

        Try
            ' Filtering on one FIRMA ID makes that sort key a tie, so PERS ID DESC puts the
            ' highest first.
            sel = "SELECT TOP 1 [PERS ID] FROM [KON OSOBA] WHERE [FIRMA ID] = ? ORDER BY [FIRMA ID], [PERS ID] DESC"

            Dim cmd As New OleDbCommand(sel, mDBSwitch(1))
            cmd.Parameters.AddWithValue("@FIRMAID", If(strFirma, ""))
            Dim reader As OleDbDataReader = cmd.ExecuteReader
            While reader.Read
                new_ID = reader("PERS ID") + 1
            End While
            reader.Close()
            cmd = Nothing
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
        End Try

        Return new_ID
    End Function

    ''' <summary>
    ''' SMAN ID of the user from UZIV in file 2, or "" when the user is not found or the query
    ''' fails.
    ''' </summary>
    Public Function GetSmanIDbyUZIV(UzivID As String) As String
        Dim cnyLoad As String
        Dim ret As String = ""
        Try
            cnyLoad = "SELECT TOP 1 [SMAN ID] FROM [UZIV] WHERE [UZIV ID] = ?"
            Dim cmd = New OleDbCommand(cnyLoad, mDBSwitch(2))
            cmd.Parameters.AddWithValue("@UZIVID", If(UzivID, ""))
            Dim reader As OleDbDataReader = cmd.ExecuteReader
            While reader.Read
                ret = reader("SMAN ID").ToString
            End While
            reader.Close()
            cmd = Nothing
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Salesperson for a company. Only when the GENERAL flag LOG1 for _ALL/_ORDR_CFG1 is true is
    ''' KONTAKT's SMAN ID used; otherwise, or when that value is empty, defVal is returned.
    ''' </summary>
    Public Function GetSmanFromKontakt(FirmaID As String, defVal As String) As String
        Dim cnyLoad As String
        Dim ret As String = ""

        Try
            ' If converts the loaded text to Boolean. The default 0 comes back as "0" and so
            ' counts as False, which leaves the setting off when the row is missing.
            If PublicVars.Bradato.General_All1_Load("LOG1", "_ALL", "_ORDR_CFG1", 0) Then
                cnyLoad = "SELECT TOP 1 [SMAN ID] FROM [KONTAKT] WHERE [FIRMA ID] = ?"
                Dim cmd = New OleDbCommand(cnyLoad, mDBSwitch(1))
                cmd.Parameters.AddWithValue("@FIRMAID", If(FirmaID, ""))
                Dim reader As OleDbDataReader = cmd.ExecuteReader
                While reader.Read
                    ret = reader("SMAN ID").ToString
                    ' Only the first entry of a ;-separated list is kept: "JN;PK" gives "JN".
                    ret = Split(ret, ";")(0)
                End While
                reader.Close()
                cmd = Nothing
                If String.IsNullOrEmpty(ret) Then
                    ret = defVal
                End If
            Else
                ret = defVal
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
        End Try
        Return ret
    End Function

End Class
