' STAND-IN for Excel (a host program that cannot run here), found by CreateObject("Excel.application")
' through its ProgId. Only what obdazo calls: Workbooks.Open (an .xls through ExcelDataReader),
' Workbooks.OpenText (delimited text; with ConsecutiveDelimiter a run of delimiters counts as one;
' with Local numbers are read in the current culture), Cells(row, column letter or number).Value
' of the first sheet (numbers as Double, dates as Date, empty cells as Nothing),
' ActiveCell.SpecialCells(11).Row (xlCellTypeLastCell: the sheet's last row), and Quit.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Excel

    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks

        Public Function Cells(row As Integer, column As Object) As Range
            Dim col As Integer
            If TypeOf column Is String Then
                For Each c As Char In CStr(column).ToUpperInvariant()
                    col = col * 26 + (AscW(c) - AscW("A"c) + 1)
                Next
            Else
                col = CInt(column)
            End If
            Dim value As Object = Nothing
            If row >= 1 AndAlso row <= Workbooks.Rows.Count AndAlso col >= 1 AndAlso col <= Workbooks.Rows(row - 1).Length Then
                value = Workbooks.Rows(row - 1)(col - 1)
            End If
            Return New Range With {.Value = If(TypeOf value Is DBNull, Nothing, value)}
        End Function

        Public ReadOnly Property ActiveCell As Range
            Get
                Return New Range With {.Row = 1, .LastRow = Workbooks.Rows.Count}
            End Get
        End Property

        Public Sub Quit()
            Workbooks.Rows.Clear()
        End Sub
    End Class

    Public Class Range
        Public Property Value As Object
        Public Property Row As Integer
        Friend LastRow As Integer

        ''' <summary>Only type 11, xlCellTypeLastCell: the cell in the sheet's last row.</summary>
        Public Function SpecialCells(Type As Integer) As Range
            Return New Range With {.Row = LastRow, .LastRow = LastRow}
        End Function
    End Class

    Public Class Workbooks
        ''' <summary>The first sheet of the workbook opened last, row by row.</summary>
        Friend ReadOnly Rows As New List(Of Object())

        Public Sub Open(Filename As String)
            Rows.Clear()
            Using stream = File.OpenRead(Filename), reader = ExcelDataReader.ExcelReaderFactory.CreateReader(stream)
                While reader.Read()
                    Rows.Add(Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader.GetValue(i)).ToArray())
                End While
            End Using
        End Sub

        ''' <summary>
        ''' DataType 1 is delimited text, TextQualifier 1 the double quote; the delimiters are the
        ''' flags Tab, Semicolon and Comma.
        ''' </summary>
        Public Sub OpenText(Filename As String, Optional DataType As Integer = 1, Optional TextQualifier As Integer = 1,
                            Optional ConsecutiveDelimiter As Boolean = False, Optional Tab As Boolean = False,
                            Optional Semicolon As Boolean = False, Optional Comma As Boolean = False, Optional Local As Boolean = False)
            Rows.Clear()
            Dim delimiters As New List(Of Char)
            If Tab Then delimiters.Add(ControlChars.Tab)
            If Semicolon Then delimiters.Add(";"c)
            If Comma Then delimiters.Add(","c)
            Dim culture = If(Local, CultureInfo.CurrentCulture, CultureInfo.InvariantCulture)
            For Each line In File.ReadAllLines(Filename)
                Dim raw = line.Split(delimiters.ToArray())
                ' A run of delimiters counts as one: the empty fields inside it are dropped.
                If ConsecutiveDelimiter Then raw = raw.Take(1).Concat(raw.Skip(1).Where(Function(f) f <> "")).ToArray()
                Rows.Add(raw.Select(Function(text) Cell(text, TextQualifier = 1, culture)).ToArray())
            Next
        End Sub

        Private Shared Function Cell(text As String, quoted As Boolean, culture As CultureInfo) As Object
            If quoted AndAlso text.Length >= 2 AndAlso text.StartsWith("""") AndAlso text.EndsWith("""") Then text = text.Substring(1, text.Length - 2)
            Dim number As Double
            If text = "" Then Return Nothing
            If Double.TryParse(text, NumberStyles.Float, culture, number) Then Return number
            Return text
        End Function
    End Class
End Namespace
