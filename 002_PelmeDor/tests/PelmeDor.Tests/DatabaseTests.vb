''' <summary>
''' Checks login and ID numbering on the two data-folder forms: the Access form, which splits data
''' between bradato-dat1.mdb and bradato-dat2.mdb, and the SQL form, which keeps everything in
''' company.db. Each Fact seeds tables through Exec, calls Login, then reads what the login left on
''' Bradato (isSQL, MainCustomID, MainHID) or asks its numbering functions New_Count_ID and
''' New_Like_ID for the next ID. Login has to come first, and the numbering tests insert RANGE,
''' GENERAL or data rows between calls to show how each row changes the next number. When only
''' another satellite owns a range, the numbering call throws an Exception whose message is meant
''' for the user.
''' </summary>
Public Class DatabaseTests
    <Fact>
    Public Sub LoginOnAccessFormWithLegacyPasswords()
        Dim dir = AccessFolder()
        ' JAN's password is stored only in the legacy form. EVA has none, so her empty password is
        ' accepted at 104.
        Exec(dir & "bradato-dat2.mdb", "INSERT INTO [UZIV] ([UZIV ID],[UZIV X],[SMAN ID]) VALUES (?,?,?)", "JAN", Legacy("heslo"), "S1")
        Exec(dir & "bradato-dat2.mdb", "INSERT INTO [UZIV] ([UZIV ID],[UZIV X],[SMAN ID]) VALUES (?,?,?)", "EVA", Nothing, "S2")
        ' The licence serial "CZ-472-01" yields MainCustomID 472, the middle part, as asserted at
        ' 101.
        Exec(dir & "bradato-dat2.mdb", "INSERT INTO [LICENCE] VALUES (?,?)", 3, "CZ-472-01")
        Assert.True(Login(dir, "jan", "heslo"))
        Assert.False(Bradato.isSQL)
        Assert.Equal(472, Bradato.MainCustomID)
        ' "jan" finds the row stored as "JAN", so the user lookup ignores case.
        Assert.Equal("S1", Bradato.GetSmanIDbyUZIV("jan"))
        Assert.False(Login(dir, "jan", "spatne"))
        Assert.True(Login(dir, "eva", ""))
        Assert.False(Login(dir, "nikdo", ""))
    End Sub

    <Fact>
    Public Sub LoginOnSqlFormWithSha256()
        Dim dir = SqlFolder()
        ' Both hash forms are stored. On the SQL form only the SHA-256 one is accepted, so the
        ' legacy password "stare" fails at 119.
        Exec(dir & "company.db", "INSERT INTO [UZIV] ([UZIV ID],[UZIV X],[UZIV X SHA256]) VALUES (?,?,?)", "JAN", Legacy("stare"), Sha256("heslo"))
        ' The user's _ACTIVEHDR row gives MainHID its INT1 value, 7. General_All1_Load reads the
        ' named column from that row and returns the default "def" when the key is missing.
        Exec(dir & "company.db", "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[INT1],[TEXT1]) VALUES (?,?,?,?)", "jan", "_ACTIVEHDR", 7, "x")
        Assert.True(Login(dir, "JAN", "heslo"))
        Assert.True(Bradato.isSQL)
        Assert.Equal(7, Bradato.MainHID)
        ' The SQL folder has no licence row, and MainCustomID is 0.
        Assert.Equal(0, Bradato.MainCustomID)
        Assert.Equal("x", Bradato.General_All1_Load("TEXT1", "jan", "_ACTIVEHDR", "def"))
        Assert.Equal("def", Bradato.General_All1_Load("TEXT1", "jan", "_MISSING", "def"))
        Assert.False(Login(dir, "JAN", "stare"))
    End Sub

    <Fact>
    Public Sub FolderWithoutDataIsRefused()
        Using boxes As New MessageBoxes
            Assert.False(Login(NewFolder(), "jan", "x"))
            ' Exactly one message is expected, and it names the missing S4S data.
            Assert.Contains("data S4S", boxes.Texts.Single())
        End Using
    End Sub

    <Fact>
    Public Sub NewCountIdFollowsTheSatelliteRange()
        Dim dir = AccessFolder()
        Dim dat1 = dir & "bradato-dat1.mdb", dat2 = dir & "bradato-dat2.mdb"
        Exec(dat2, "INSERT INTO [UZIV] ([UZIV ID]) VALUES (?)", "JAN")
        Exec(dat2, "INSERT INTO [LICENCE] VALUES (?,?)", 3, "X")
        Exec(dat1, "INSERT INTO [JEDNANI] ([JEDNANI ID]) VALUES (7)")
        Exec(dat1, "INSERT INTO [JEDNANI] ([JEDNANI ID]) VALUES (150)")
        Assert.True(Login(dir, "jan", ""))
        ' With no RANGE rows, the next ID is the maximum plus one: the maximum of 7 and 150 is
        ' 150, giving "151". It is returned as a string, and an unknown table gives "".
        Assert.Equal("151", Bradato.New_Count_ID("JEDNANI", "[JEDNANI ID]"))
        Assert.Equal("", Bradato.New_Count_ID("OTHER", "[X]"))
        ' With its own range 100 to 149 and no ID inside it, satellite 3 starts at KEY FROM plus
        ' one, giving "101". Rows 7 and 150 lie outside the range and are ignored.
        Exec(dat2, "INSERT INTO [RANGE] ([SAT ID],[FILE NAME],[KEY FROM],[KEY TO]) VALUES (3,'JEDNANI',100,149)")
        Assert.Equal("101", Bradato.New_Count_ID("JEDNANI", "[JEDNANI ID]"))
        Exec(dat2, "INSERT INTO [RANGE] ([SAT ID],[FILE NAME],[KEY FROM],[KEY TO]) VALUES (5,'OBJECT',1,99)")
        ' Only another satellite's range: the caller gets the message for the user.
        Assert.Contains("číselnou řadu", Assert.Throws(Of Exception)(Function() Bradato.New_Count_ID("OBJECT", "[OBJECT ID]")).Message)
    End Sub

    <Fact>
    Public Sub NewLikeIdStartsTheYearAfterAnOldNumberAndInASatelliteRange()
        Dim dir = AccessFolder()
        Dim dat1 = dir & "bradato-dat1.mdb", dat2 = dir & "bradato-dat2.mdb"
        ' The first number of the current year under the N-rrrr-0001 pattern that the GENERAL
        ' _RANGE row supplies for NABIDKA. TEXT1 "N-*" is the mask that existing IDs must match.
        Dim first = "N-" & Year & "-0001"
        Exec(dat2, "INSERT INTO [UZIV] ([UZIV ID]) VALUES (?)", "JAN")
        Exec(dat1, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[KEY2],[TEXT1],[TEXT5]) VALUES ('_RANGE','0','NABIDKA','N-*','N-rrrr-0001')")
        ' This existing number is from an older year, so numbering restarts at 0001 in the current
        ' year.
        Exec(dat1, "INSERT INTO [NABIDKA] ([NABID ID]) VALUES ('N-2020-0042')")
        Exec(dat2, "INSERT INTO [LICENCE] VALUES (0,'X')")
        Assert.True(Login(dir, "jan", ""))
        Assert.Equal(first, Bradato.New_Like_ID("NABIDKA", 1, "NABID ID", 12))
        ' Satellite 3 without RANGE rows numbers as satellite 0.
        Exec(dat2, "UPDATE [LICENCE] SET [SAT ID]=3")
        Assert.True(Login(dir, "jan", ""))
        Assert.Equal(first, Bradato.New_Like_ID("NABIDKA", 1, "NABID ID", 12))
        ' Its own range: an old number in it, then an empty range, with and without the year pattern.
        Exec(dat2, "INSERT INTO [RANGE] ([SAT ID],[FILE NAME],[KEY LIKE]) VALUES (3,'NABIDKA','N-')")
        Assert.True(Login(dir, "jan", ""))
        Assert.Equal(first, Bradato.New_Like_ID("NABIDKA", 1, "NABID ID", 12))
        Exec(dat1, "DELETE FROM [NABIDKA]")
        Assert.Equal(first, Bradato.New_Like_ID("NABIDKA", 1, "NABID ID", 12))
        Exec(dat1, "UPDATE [GENERAL] SET [TEXT5]=NULL")
        ' Without the TEXT5 year pattern, the result is the range's prefix followed by a
        ' zero-padded counter.
        Assert.Equal("N-000000001", Bradato.New_Like_ID("NABIDKA", 1, "NABID ID", 12))
        ' Only another satellite's range: the caller gets the message for the user.
        Exec(dat2, "UPDATE [RANGE] SET [SAT ID]=5")
        Assert.Contains("číselnou řadu", Assert.Throws(Of Exception)(Function() Bradato.New_Like_ID("NABIDKA", 1, "NABID ID", 12)).Message)
    End Sub

    <Fact>
    Public Sub NewLikeIdStartsFromTheYearPatternAndContinues()
        ' The same scenario runs on both forms. The SQL form plays both database roles through
        ' company.db, chosen by whether that file exists.
        For Each folder In {AccessFolder(), SqlFolder()}
            Dim db1 = If(IO.File.Exists(folder & "company.db"), folder & "company.db", folder & "bradato-dat1.mdb")
            Dim db2 = If(IO.File.Exists(folder & "company.db"), folder & "company.db", folder & "bradato-dat2.mdb")
            Exec(db2, "INSERT INTO [UZIV] ([UZIV ID]) VALUES (?)", "JAN")
            Exec(db1, "INSERT INTO [GENERAL] ([USERNAME],[KEY1],[KEY2],[TEXT1],[TEXT5]) VALUES ('_RANGE','0','NABIDKA','N-*','N-rrrr-0001')")
            ' "X-1" does not match the N-* mask, so it does not affect numbering.
            Exec(db1, "INSERT INTO [NABIDKA] ([NABID ID]) VALUES ('X-1')")
            Assert.True(Login(folder, "jan", ""))
            Dim first As String = Bradato.New_Like_ID("NABIDKA", 1, "NABID ID", 12)
            Assert.Equal("N-" & Year & "-0001", first)
            ' Storing the first number makes the next call continue at 0002.
            Exec(db1, "INSERT INTO [NABIDKA] ([NABID ID]) VALUES (?)", first)
            Assert.Equal("N-" & Year & "-0002", Bradato.New_Like_ID("NABIDKA", 1, "NABID ID", 12))
            Assert.Equal("", Bradato.New_Like_ID("OTHER", 1, "X", 12))
        Next
    End Sub
End Class
