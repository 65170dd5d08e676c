Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' Data folders made from the shipped schema, in either form, and the program's login on them.
''' </summary>
Public Module TestData
    Public ReadOnly Year As String = DateTime.Now.ToString("yyyy")

    Public Function NewFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "pelmedor-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        Return dir & "/"
    End Function

    Public Sub CreateDb(file As String)
        Exec(file, IO.File.ReadAllText(Path.Combine(myFile.App_Path(False), "schema.sql")))
    End Sub

    Private Function Command(c As SqliteConnection, sql As String, values As Object()) As SqliteCommand
        Dim n As Integer = -1
        Dim cmd As New SqliteCommand(Regex.Replace(sql, "\?", Function(m)
                                                                  n += 1
                                                                  Return "@v" & n
                                                              End Function), c)
        For i = 0 To values.Length - 1
            cmd.Parameters.Add(New SqliteParameter("@v" & i, If(values(i), DBNull.Value)))
        Next
        Return cmd
    End Function

    Public Sub Exec(file As String, sql As String, ParamArray values As Object())
        Using c As New SqliteConnection("Data Source=" & file & ";Version=3")
            c.Open()
            Command(c, sql, values).ExecuteNonQuery()
        End Using
    End Sub

    Public Function Scalar(file As String, sql As String, ParamArray values As Object()) As Object
        Using c As New SqliteConnection("Data Source=" & file & ";Version=3")
            c.Open()
            Return Command(c, sql, values).ExecuteScalar()
        End Using
    End Function

    ''' <summary>Access form: bradato-dat1.mdb and bradato-dat2.mdb, both from the schema.</summary>
    Public Function AccessFolder() As String
        Dim dir = NewFolder()
        CreateDb(dir & "bradato-dat1.mdb")
        CreateDb(dir & "bradato-dat2.mdb")
        Return dir
    End Function

    ''' <summary>SQL-Server form: bradato.ini naming the folder as server and "company" as database.</summary>
    Public Function SqlFolder() As String
        Dim dir = NewFolder()
        IO.File.WriteAllText(dir & "bradato.ini", "[MSSQL]" & vbCrLf & "SERVER_NAME=" & dir & vbCrLf & "DATABASE_NAME=company" & vbCrLf)
        CreateDb(dir & "company.db")
        Return dir
    End Function

    Public Function Sha256(text As String) As String
        Using h = Security.Cryptography.SHA256.Create()
            Return String.Concat(h.ComputeHash(System.Text.Encoding.UTF8.GetBytes(text)).Select(Function(b) b.ToString("x2")))
        End Using
    End Function

    ''' <summary>The legacy stored form read by myDecrypt.</summary>
    Public Function Legacy(text As String) As String
        Return String.Join("-", System.Text.Encoding.UTF8.GetBytes(text).Select(Function(b) (b Xor &H5A).ToString("X2")))
    End Function

    ''' <summary>As FrmLogin does it: the folder as listed (ending in "\"), CurrDB, CheckUziv.</summary>
    Public Function Login(folder As String, user As String, pass As String) As Boolean
        cfgXML = New Settings(Of Settings_Mail_Icon.XmlSettings)(False, "tests")
        Bradato = New clsBRADATO
        Dim listed As String = folder.TrimEnd("/"c) & "\"
        If Not Bradato.CurrDB(listed) Then Return False
        If Not Bradato.CheckUziv(user, pass) Then Return False
        globalBRADATOLogedUserID = user
        globalBRADATOPath = listed
        Bradato.MainHID = CInt(Bradato.General_All1_Load("INT1", globalBRADATOLogedUserID, "_ACTIVEHDR", 0))
        Return True
    End Function

    ''' <summary>
    ''' Acts on a window of type T once it is up and ready, from a timer on the test's thread (it
    ''' ticks in the modal loops the program runs). The timer stops before the action, which may
    ''' open a modal window of its own.
    ''' </summary>
    Public Sub WhenUp(Of T As Form)(action As Action(Of T), Optional ready As Func(Of T, Boolean) = Nothing)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing OrElse (ready IsNot Nothing AndAlso Not ready(f)) Then Return
                                   timer.Dispose()
                                   action(f)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Shows the export window as the program does, after the windows it hides.</summary>
    Public Function OpenExportForm() As FrmExportEmail
        For Each name In {"FrmLogin", "FrmIMAPselectMail"}
            If Application.OpenForms(name) Is Nothing Then
                Dim opener As New Form With {.Name = name}
                opener.Show()
            End If
        Next
        Dim frm As New FrmExportEmail
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function
End Module
