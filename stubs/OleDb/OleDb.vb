' STAND-IN for System.Data.OleDb (Mono's throws "not implemented", and neither SQL Server nor the
' Access engine exists here): the types and members PelmeDor calls, handed on to SQLite through
' Mono.Data.Sqlite. Compiled into PelmeDor when not building on Windows.
' Connection strings:
'   Access form "...;Data Source=<file>;..." opens <file> (e.g. bradato-dat1.mdb) as a SQLite file.
'   SQL-Server form "...;Server=<folder>;Database=<name>;..." opens the SQLite file <folder>/<name>.db.
'   The file must exist (see the README for making one from 002_PelmeDor/schema.sql).
' Rules: "?" markers are bound by position, parameter names are ignored; dates are stored as text
' "yyyy-MM-dd HH:mm:ss", so comparisons and ORDER BY follow time; booleans as 1 and 0.
' On the way the SQL gets: SELECT TOP n -> LIMIT n; NOW() and GETDATE() -> the local time in that
' text form; "+" next to a text literal -> "||"; in the Access form only, LIKE takes Access's
' wildcards (* or % any text, ? or _ one character, # one digit, [..] a character list), through
' SQLite's REGEXP operator, which hands the match to the user function AccessLike below.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        [Date] = 7
        VarChar = 200
        VarWChar = 202
    End Enum

    Public Class OleDbConnection
        Implements IDisposable

        Friend Sqlite As SqliteConnection
        Friend IsAccess As Boolean
        Public Property ConnectionString As String

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(AccessLike))
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Private Function Part(name As String) As String
            Dim m = Regex.Match(ConnectionString, "(^|;)\s*" & name & "\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
            Return If(m.Success, m.Groups(2).Value.Trim(), "")
        End Function

        Public Sub Open()
            Dim file As String = Part("Data Source")
            IsAccess = file <> ""
            If Not IsAccess Then file = IO.Path.Combine(Part("Server"), Part("Database") & ".db")
            file = file.Replace("\"c, IO.Path.DirectorySeparatorChar)
            If Not IO.File.Exists(file) Then Throw New OleDbException("Database file not found: " & file)
            Sqlite = New SqliteConnection("Data Source=" & file & ";Version=3")
            Sqlite.Open()
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property OleDbType As OleDbType
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = parameterName, .Value = value}
            Add(p)
            Return p
        End Function

        Public Overloads Function Add(parameterName As String, type As OleDbType) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = parameterName, .OleDbType = type}
            Add(p)
            Return p
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property Connection As OleDbConnection
        Public Property CommandText As String
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        ''' <summary>The SQLite form of CommandText, with "?" renamed @p0, @p1, ... in order.</summary>
        Friend Shared Function Translate(sql As String, isAccess As Boolean) As String
            Dim literals As New List(Of String)
            Dim masked As String = Regex.Replace(sql, "'(?:[^']|'')*'", Function(m)
                                                                            literals.Add(m.Value)
                                                                            Return ChrW(1) & (literals.Count - 1) & ChrW(1)
                                                                        End Function)
            Dim n As Integer = 0
            masked = Regex.Replace(masked, "\?", Function(m)
                                                    n += 1
                                                    Return "@p" & (n - 1)
                                                End Function)
            Dim top = Regex.Match(masked, "\bTOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
            ' Only the first TOP is rewritten, and its LIMIT is appended after the whole
            ' statement. "SELECT TOP 5 a FROM t;" loses "TOP 5 " and its trailing semicolon and
            ' becomes "SELECT a FROM t LIMIT 5". OleDb itself hands the SQL text to the provider
            ' unchanged.
            If top.Success Then masked = masked.Remove(top.Index, top.Length).TrimEnd().TrimEnd(";"c) & " LIMIT " & top.Groups(1).Value
            masked = Regex.Replace(masked, "\b(NOW|GETDATE)\s*\(\s*\)", "strftime('%Y-%m-%d %H:%M:%S','now','localtime')", RegexOptions.IgnoreCase)
            masked = Regex.Replace(masked, "\+(\s*\x01)", "||$1")
            masked = Regex.Replace(masked, "(\x01\d+\x01\s*)\+", "$1||")
            If isAccess Then masked = Regex.Replace(masked, "\bLIKE\b", "REGEXP", RegexOptions.IgnoreCase)
            Return Regex.Replace(masked, "\x01(\d+)\x01", Function(m) literals(CInt(m.Groups(1).Value)))
        End Function

        Private Function Prepare() As SqliteCommand
            Dim cmd As New SqliteCommand(Translate(CommandText, Connection.IsAccess), Connection.Sqlite)
            For i = 0 To Parameters.Count - 1
                ' A Value of Nothing is sent as SQL NULL here, and the OleDbType set on a
                ' parameter is never read, so only the value's runtime type decides how it is
                ' stored. OleDb instead converts to the declared OleDbType and fails at execution
                ' on a parameter left at Nothing rather than DBNull.Value.
                Dim v As Object = If(Parameters(i).Value, DBNull.Value)
                If TypeOf v Is DateTime Then v = CDate(v).ToString("yyyy-MM-dd HH:mm:ss")
                If TypeOf v Is Boolean Then v = If(CBool(v), 1, 0)
                cmd.Parameters.Add(New SqliteParameter("@p" & i, v))
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd = Prepare()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>Reads the whole result at once; the reader then needs no open statement.</summary>
        Public Function ExecuteReader() As OleDbDataReader
            Dim table As New DataTable
            Using cmd = Prepare(), r = cmd.ExecuteReader()
                For i = 0 To r.FieldCount - 1
                    Dim name As String = r.GetName(i)
                    ' A repeated column name gets its ordinal appended because DataTable refuses
                    ' duplicates, so a second "Id" at ordinal 3 becomes "Id3". OleDb's reader
                    ' reports the same name twice.
                    If table.Columns.Contains(name) Then name &= i
                    ' Every column is typed Object, so GetFieldType and GetDataTypeName report
                    ' Object whatever SQLite returned, unlike OleDb, which reports the provider's
                    ' column type.
                    table.Columns.Add(name, GetType(Object))
                Next
                While r.Read()
                    Dim values(r.FieldCount - 1) As Object
                    r.GetValues(values)
                    table.Rows.Add(values)
                End While
            End Using
            Return New OleDbDataReader(table)
        End Function

        ''' <summary>
        ''' This does nothing, whereas OleDb's command releases its provider resources on Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A DbDataReader over the result read into a DataTable.</summary>
    Public Class OleDbDataReader
        Inherits Common.DbDataReader
        Private ReadOnly r As DataTableReader

        Friend Sub New(table As DataTable)
            r = table.CreateDataReader()
        End Sub

        Public Overrides ReadOnly Property Depth As Integer = 0
        Public Overrides ReadOnly Property RecordsAffected As Integer = -1
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return r.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return r.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return r.IsClosed
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return r(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return r(name)
            End Get
        End Property
        Public Overrides Sub Close()
            r.Close()
        End Sub
        Public Overrides Function Read() As Boolean
            Return r.Read()
        End Function
        Public Overrides Function NextResult() As Boolean
            ' This always returns False: a batch of several SELECTs yields only its first result
            ' here, while OleDb's reader moves on to the next result set.
            Return False
        End Function
        Public Overrides Function GetBoolean(i As Integer) As Boolean
            Return r.GetBoolean(i)
        End Function
        Public Overrides Function GetByte(i As Integer) As Byte
            Return r.GetByte(i)
        End Function
        Public Overrides Function GetBytes(i As Integer, fieldOffset As Long, buffer() As Byte, bufferoffset As Integer, length As Integer) As Long
            Return r.GetBytes(i, fieldOffset, buffer, bufferoffset, length)
        End Function
        Public Overrides Function GetChar(i As Integer) As Char
            Return r.GetChar(i)
        End Function
        Public Overrides Function GetChars(i As Integer, fieldoffset As Long, buffer() As Char, bufferoffset As Integer, length As Integer) As Long
            Return r.GetChars(i, fieldoffset, buffer, bufferoffset, length)
        End Function
        Public Overrides Function GetDataTypeName(i As Integer) As String
            Return r.GetDataTypeName(i)
        End Function
        Public Overrides Function GetDateTime(i As Integer) As DateTime
            Return r.GetDateTime(i)
        End Function
        Public Overrides Function GetDecimal(i As Integer) As Decimal
            Return r.GetDecimal(i)
        End Function
        Public Overrides Function GetDouble(i As Integer) As Double
            Return r.GetDouble(i)
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return r.GetEnumerator()
        End Function
        Public Overrides Function GetFieldType(i As Integer) As Type
            Return r.GetFieldType(i)
        End Function
        Public Overrides Function GetFloat(i As Integer) As Single
            Return r.GetFloat(i)
        End Function
        Public Overrides Function GetGuid(i As Integer) As Guid
            Return r.GetGuid(i)
        End Function
        Public Overrides Function GetInt16(i As Integer) As Short
            Return r.GetInt16(i)
        End Function
        Public Overrides Function GetInt32(i As Integer) As Integer
            Return r.GetInt32(i)
        End Function
        Public Overrides Function GetInt64(i As Integer) As Long
            Return r.GetInt64(i)
        End Function
        Public Overrides Function GetName(i As Integer) As String
            Return r.GetName(i)
        End Function
        Public Overrides Function GetOrdinal(name As String) As Integer
            Return r.GetOrdinal(name)
        End Function
        Public Overrides Function GetString(i As Integer) As String
            Return r.GetString(i)
        End Function
        Public Overrides Function GetValue(i As Integer) As Object
            Return r.GetValue(i)
        End Function
        Public Overrides Function GetValues(values() As Object) As Integer
            Return r.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(i As Integer) As Boolean
            Return r.IsDBNull(i)
        End Function
    End Class

    ''' <summary>Access's Like as SQLite's REGEXP: regexp(pattern, value), case-insensitive.</summary>
    <SqliteFunction(Name:="regexp", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class AccessLike
        Inherits SqliteFunction

        Friend Shared Function ToRegex(pattern As String) As String
            Dim sb As New Text.StringBuilder("^")
            Dim i As Integer = 0
            While i < pattern.Length
                Dim c As Char = pattern(i)
                Select Case c
                    Case "*"c, "%"c : sb.Append(".*")
                    Case "?"c, "_"c : sb.Append(".")
                    Case "#"c : sb.Append("[0-9]")
                    Case "["c
                        Dim close As Integer = pattern.IndexOf("]"c, i + 1)
                        If close < 0 Then
                            sb.Append("\[")
                        Else
                            Dim list As String = pattern.Substring(i + 1, close - i - 1)
                            If list.StartsWith("!") Then list = "^" & list.Substring(1)
                            sb.Append("[" & list.Replace("\", "\\") & "]")
                            i = close
                        End If
                    Case Else : sb.Append(Regex.Escape(c.ToString()))
                End Select
                i += 1
            End While
            Return sb.Append("$").ToString()
        End Function

        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse args(1) Is Nothing OrElse TypeOf args(0) Is DBNull OrElse TypeOf args(1) Is DBNull Then Return DBNull.Value
            Return If(Regex.IsMatch(Convert.ToString(args(1)), ToRegex(Convert.ToString(args(0))), RegexOptions.IgnoreCase Or RegexOptions.Singleline), 1, 0)
        End Function
    End Class
End Namespace
