''' <summary>
''' Last step of clsMainFunction.FixFilePath.
''' </summary>
Public Module FileNameHelper
    ''' <summary>
    ''' Leaves a plain ASCII file name: periods stray in the name are removed and the extension is
    ''' kept; any character outside printable ASCII becomes "_", e.g. "zá.loha.pdf" gives
    ''' "z_loha.pdf".
    ''' </summary>
    Public Function ToSafeAsciiFileName(fileName As String) As String
        If String.IsNullOrEmpty(fileName) Then Return fileName
        Dim ext As String = IO.Path.GetExtension(fileName)
        Dim name As String = fileName.Substring(0, fileName.Length - ext.Length).Replace(".", "")
        Dim safe = Function(s As String) New String(s.Select(Function(c) If(c >= " "c AndAlso c <= "~"c, c, "_"c)).ToArray())
        Return safe(name) & safe(ext)
    End Function
End Module
