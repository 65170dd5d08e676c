Imports System.Data.OleDb
Imports System.Text

Imports PelmeDor.PublicModule
Imports PelmeDor.PublicVars

Public Class clsMainFunction

    ''' -------------------------------------------
    ''' Main utility component routine for Mail Library to use
    ''' -------------------------------------------

    Public Shared Function myIsNull(ByVal CheckValue As Object) As Boolean
        ' When SQL server has a null, it is type DBNull.  This function returns a true if
        ' the incoming value is either Nothing or DBNull.
        myIsNull = True
        ' DBNull must be tested first, because converting DBNull to String in the later checks
        ' raises an error.
        If IsDBNull(CheckValue) Then Exit Function
        If String.IsNullOrEmpty(CheckValue) = True Then Exit Function
        If CheckValue = "" Then Exit Function
        If CheckValue = Nothing Then Exit Function
        myIsNull = False
    End Function

    Public Shared Function FixFilePath(ByVal FileName) As String
        ' cleanup file name, remove any invalid characters
        ' 11/10/10 added e-mail reserved delimited characters

        On Error Resume Next
        FileName = Replace(FileName, "/", "")
        FileName = Replace(FileName, "\", "")
        FileName = Replace(FileName, ":", "")
        FileName = Replace(FileName, "*", "")
        FileName = Replace(FileName, "?", "")
        FileName = Replace(FileName, "<", "")
        FileName = Replace(FileName, ">", "")
        FileName = Replace(FileName, "|", "")
        FileName = Replace(FileName, """", "")   'EMAIL
        FileName = Replace(FileName, " ", "")   'EMAIL
        FileName = Replace(FileName, "!", "")   'EMAIL 
        ' Brackets and commas become underscores, while the characters above are removed outright.
        ' For example, "Bid (v2), final.pdf" becomes "Bid_v2__final.pdf" before the helpers run.
        FileName = Replace(FileName, "(", "_")   'EMAIL
        FileName = Replace(FileName, ")", "_")   'EMAIL 
        FileName = Replace(FileName, ",", "_")   'EMAIL 

        ' Accents are stripped before the final helper runs, so "café" keeps its base letter and
        ' becomes "cafe".
        FileName = RemoveAccentMarks(FileName)
        FileName = FileNameHelper.ToSafeAsciiFileName(FileName) ' <- safety net for the AutoCad driver, also removes periods inadvertantly inserted into filenames that were originally accented letters.

        Return FileName
    End Function
    Private Shared Function RemoveAccentMarks(s As String) As String
        ' FormD splits a letter such as "é" into "e" plus a combining mark. The marks are dropped
        ' here, and FormC then recombines whatever is left.
        Dim formC As String = s.Normalize(NormalizationForm.FormD)
        Dim sb As New StringBuilder()

        Dim ch As Char
        For i As Integer = 0 To formC.Length - 1
            ch = formC(i)
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(ch) <> Globalization.UnicodeCategory.NonSpacingMark Then
                sb.Append(ch)
            End If
        Next
        Return sb.ToString().Normalize(NormalizationForm.FormC)
    End Function
    Public Shared Function RootObject_Get(ByVal BRADATOPath As String)
        ' purpose is to get the ROOT OBJECT for this programs own environment, it is saved in
        ' GENERAL table with UserName = "_ROOT_OBJECT" and KEY2 is the file name in lower case,
        ' memo1 contains the captured NDSPath
        On Error GoTo ErrorTrap
        Dim NDSPathLook As String, strSQL As String, RootObject As String
        ' validation - limit path length to just before the file name.
        ' DO NOT end the file name with \ in the database field because then the captured value has a \ too.
        NDSPathLook = Left(BRADATOPath, Len(BRADATOPath) - 1)
        strSQL = "SELECT [MEMO1] FROM [GENERAL] WHERE [USERNAME]='_ROOT_OBJECT' AND [KEY2]=?"
        Dim cmdFind As OleDbCommand = New OleDbCommand(strSQL, Bradato.mDBSwitch(2))
        ' OleDb binds parameters by position, so the name is ignored. The key is the path minus
        ' its last character, cut to 32 characters, so "C:\Tools\Mail\" is looked up as
        ' "C:\Tools\Mail".
        cmdFind.Parameters.AddWithValue("@KEY2", Left(NDSPathLook, 32))
        Dim drFind As OleDbDataReader = cmdFind.ExecuteReader()
        RootObject = ""
        ' If several rows match, the last one read wins. If none match, the result stays "".
        Do While drFind.Read
            RootObject = drFind.Item("MEMO1").ToString
        Loop
        drFind.Close()
        cmdFind = Nothing
        If Not myIsNull(RootObject) Then
            RootObject = Trim(Left(RootObject, 100))
        End If
        RootObject_Get = RootObject
        Exit Function
ErrorTrap:
        MsgBox(Err.Number & ", " & Err.Description, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        RootObject_Get = ""
    End Function

End Class
