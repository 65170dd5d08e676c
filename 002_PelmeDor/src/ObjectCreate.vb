' Saves an exported mail's HTML body and its checked attachments to disk, and records each saved
' file as a row in the OBJECT table, linked to a table ID and a document ID. Uloz reads the
' per-user naming options and builds an optional year or year-month subfolder. For each attachment
' ticked in the form's list, it copies the file from GlobalMyMail.attachPathTmp under a name built
' by Attach_PrefixSuffix, registers it through addOBJECT and appends the name to the caller's
' enclosure list. When MainCustomID is "472" and the table is NABIDKA, attachments go to a
' per-document folder under the root path instead, and one wildcard OBJECT row stands for that
' folder. getCSVpol separately parses ticked CSV attachments into item rows.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports PrileRa

Public Class ObjectCreate
    ''' <summary>
    ''' Set once by the constructor. Every method reads its checkboxes and the lvAttach list, so the
    ''' form must stay alive while this object is used.
    ''' </summary>
    Private _frm As FrmExportEmail

    Public Sub New(pfrm As FrmExportEmail)
        _frm = pfrm
    End Sub

    ''' <summary>
    ''' pEnclJed is ByRef and accumulates names: each saved file name is appended after a CRLF, or
    ''' becomes the whole value when it is empty. A failure on one attachment is logged and skips
    ''' only that file. Any other failure shows a message box and ends the method.
    ''' </summary>
    Public Sub Uloz(pTableID As String, pDokladID As String, pFirmaID As String, ByRef pEnclJed As String)

        Dim strFullName As String = ""
        Dim strFileName As String
        Dim strDestFileName As String

        Try

            ' The root path against which addOBJECT turns stored file paths into relative ones.
            Dim pBRADATOPath As String = RootObject_Get(_frm.LabelBRADATOPath.Text)
            ' The options are loaded as text for the logged-in user and later passed through
            ' CBool. Each stored value must therefore convert to Boolean, such as "True", "False"
            ' or a number.
            Dim PZF = PublicVars.Bradato.General_All1_Load("TEXT1", PublicVars.globalBRADATOLogedUserID, "_OUTPZF", False)
            Dim SZF = PublicVars.Bradato.General_All1_Load("TEXT1", PublicVars.globalBRADATOLogedUserID, "_OUTSZF", False)
            Dim PDATUM = PublicVars.Bradato.General_All1_Load("TEXT1", PublicVars.globalBRADATOLogedUserID, "_OUTPDATUM", False)
            Dim SDATUM = PublicVars.Bradato.General_All1_Load("TEXT1", PublicVars.globalBRADATOLogedUserID, "_OUTSDATUM", False)
            Dim PCJ = PublicVars.Bradato.General_All1_Load("TEXT1", PublicVars.globalBRADATOLogedUserID, "_OUTPCJ", False)
            Dim SCJ = PublicVars.Bradato.General_All1_Load("TEXT1", PublicVars.globalBRADATOLogedUserID, "_OUTSCJ", False)
            Dim MESIC = PublicVars.Bradato.General_All1_Load("TEXT1", PublicVars.globalBRADATOLogedUserID, "_OUTMESIC", False)
            Dim ROK = PublicVars.Bradato.General_All1_Load("TEXT1", PublicVars.globalBRADATOLogedUserID, "_OUTROK", False)
            Dim PCut = CBool(PublicVars.Bradato.General_All1_Load("LOG1", PublicVars.globalBRADATOLogedUserID, "_PRILCUT", False))
            Dim MesicRok As String = ""
            ' MESIC wins over ROK. MESIC gives a "yyyyMM\" folder, ROK alone gives "yyyy\", and
            ' neither gives "", so files land directly in pAttachPath.
            If CBool(MESIC) Then
                MesicRok = DateTime.Now.ToString("yyyyMM") & "\"  '\201812\
            ElseIf CBool(ROK) Then
                MesicRok = DateTime.Now.ToString("yyyy") & "\"  '\2018\
            End If

            ' Slashes are normalised and a trailing backslash is forced, because the per-file
            ' branch builds paths by plain concatenation of pAttachPath, MesicRok and the name.
            Dim pAttachPath As String = Replace(GlobalMyMail.attachPath, "/", "\")
            If Right(pAttachPath, 1) <> "\" Then pAttachPath = pAttachPath & "\"

            If _frm.ChBoxSaveHtml.Checked Then

                ' Exit Try leaves the whole outer Try block. If this folder cannot be created, no
                ' attachment is saved either, not only the HTML body.
                If Not myFile.CreateDeepFolder(pAttachPath & MesicRok) Then
                    MsgBox("Nebylo možné vytvořit adresář!", MsgBoxStyle.Critical, "BRADATO Export Chyba...")
                    Exit Try
                End If

                ' The timestamp runs down to milliseconds, so repeated exports get distinct HTML
                ' file names.
                strFileName = "HTMLBODY-" & DateTime.Now.ToString("yyyyMMddhhmmssfff") & ".html"
                strDestFileName = Path.Combine(pAttachPath, MesicRok, strFileName)

                Dim NewHtml As New StreamWriter(strDestFileName)
                NewHtml.Write(GlobalMyMail.mailBodyHTML)
                NewHtml.Close()

                ' The full path is passed; addOBJECT stores it relative to pBRADATOPath when it
                ' lies below it.
                addOBJECT(pTableID, pDokladID, strDestFileName, pBRADATOPath, strFileName)

                ' The HTML file is listed in pEnclJed first, before any attachment names.
                If String.IsNullOrEmpty(pEnclJed) Then
                    pEnclJed = strFileName
                Else
                    pEnclJed = pEnclJed & vbCrLf & strFileName
                End If
            End If

            ' zákazník 472 a nabídka:
            ' přílohy do složky 2_OBCHOD\POPTAVKY UC\číslo
            ' ostatní do souborů pAttachPath & mesicrok (yyyy, yyyymm, nebo nic)
            If (PublicVars.Bradato.MainCustomID = "472") And (pTableID = "NABIDKA") Then
                ' This path is relative to pBRADATOPath. The subfolder is the document ID made
                ' file-safe by FixFilePath.
                Dim SGE_UCpath = "2_OBCHOD\POPTAVKY UC\"
                Dim CJ_UCpath = FixFilePath(pDokladID)
                ' The return value is ignored here. If the folder is missing, each FileCopy below
                ' fails and is logged per file.
                myFile.CreateDeepFolder(Path.Combine(pBRADATOPath, SGE_UCpath, CJ_UCpath))
                ' pflagWithFixFCesta is False, so the relative path with a "*.*" wildcard is
                ' stored as given, and NAZEV OBJ is empty. This branch writes one row for the
                ' folder, not one per file, and never updates pEnclJed.
                addOBJECT(pTableID, pDokladID, Path.Combine(SGE_UCpath, CJ_UCpath, "*.*"), pBRADATOPath, "", False)
                For Each SourceFileName In getAttachListOK(_frm)

                    Try
                        strFullName = FixFilePath(SourceFileName)

                        ' The date options still flow into the name here, but MesicRok is not used
                        ' for this destination folder.
                        strFileName = Attach_PrefixSuffix(pDokladID, strFullName, pFirmaID, PZF, SZF, PDATUM, SDATUM,
                                                          PCJ, SCJ, MESIC, ROK, PCut)
                        FileCopy(
                            Path.Combine(GlobalMyMail.attachPathTmp, SourceFileName),
                            Path.Combine(pBRADATOPath, SGE_UCpath, CJ_UCpath, strFileName))

                    Catch ex As Exception
                        logWrite.Add(EnumlogWriteType.Error, ex.Message, "For i = 1 To Frm.lvAttach.Items.Count ...", pAttachPath, MesicRok, strFullName)
                    End Try
                Next

            Else
                ' ostatní typy dle konfigurace
                For Each SourceFileName In getAttachListOK(_frm)

                    Try

                        ' The copy source below still uses the unmodified SourceFileName in the
                        ' temporary folder. The fixed name only feeds the destination name and the
                        ' NAZEV OBJ column.
                        strFullName = FixFilePath(SourceFileName)

                        strFileName = Attach_PrefixSuffix(pDokladID, strFullName, pFirmaID, PZF, SZF, PDATUM, SDATUM,
                                                          PCJ, SCJ, MESIC, ROK, PCut)

                        strDestFileName = pAttachPath & MesicRok & strFileName

                        ' Creation is repeated for every file. On failure, only this file is
                        ' skipped, after a message box.
                        If Not myFile.CreateDeepFolder(pAttachPath & MesicRok) Then
                            MsgBox("Nebylo možné vytvořit adresář!", MsgBoxStyle.Critical, "BRADATO Export Chyba...")
                            Continue For
                        End If

                        FileCopy(
                            Path.Combine(GlobalMyMail.attachPathTmp, SourceFileName),
                            strDestFileName)

                        ' The absolute destination path is passed, and addOBJECT strips the root
                        ' prefix from it when it can.
                        addOBJECT(pTableID, pDokladID, strDestFileName, pBRADATOPath, strFullName)

                        If String.IsNullOrEmpty(pEnclJed) Then
                            pEnclJed = strFileName
                        Else
                            pEnclJed = pEnclJed & vbCrLf & strFileName
                        End If
                    Catch ex As Exception
                        logWrite.Add(EnumlogWriteType.Error, ex.Message, "For i = 1 To Frm.lvAttach.Items.Count ...", pAttachPath, MesicRok, strFullName)
                    End Try

                Next
            End If

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.Error, ex.Message)
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try

    End Sub

    ''' <summary>
    ''' Returns one entry per CSV line of the form word;digits;word, exactly three fields. For
    ''' example, "A12;5;ks" gives MatID "A12", MN "5", MJ "ks". "A12;5.5;ks" is silently skipped
    ''' because the middle field allows only digits, and "A;;B" is accepted with an empty MN.
    ''' </summary>
    Function getCSVpol() As List(Of globalCSVPol)
        Dim csvPolList As New List(Of globalCSVPol)
        Try
            For Each SourceFileName In getAttachListOK(_frm, True)
                ' The extension test is case-insensitive through ToUpper. Files with other
                ' extensions are ignored entirely.
                If SourceFileName.ToUpper.EndsWith(".CSV") Then
                    Dim CSVallLines = File.ReadAllLines(Path.Combine(GlobalMyMail.attachPathTmp, SourceFileName))
                    For Each RadekCSV As String In CSVallLines
                        If Regex.Match(RadekCSV, "^(\w*[;][0-9]*[;]\w*)$").Success Then
                            Try
                                Dim CSVrad As New globalCSVPol
                                CSVrad.MatID = RadekCSV.Split(";")(0)
                                CSVrad.MN = RadekCSV.Split(";")(1)
                                CSVrad.MJ = RadekCSV.Split(";")(2)
                                csvPolList.Add(CSVrad)
                            Catch ex As Exception
                                logWrite.Add(EnumlogWriteType.Error, ex.Message, "chyba na řádku", SourceFileName,
                                       RadekCSV)
                                MsgBox(ex.Message, , "BRADATO Mail Icon")
                            End Try
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.Error, ex.Message)
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
        Return csvPolList
    End Function


    ''' <summary>
    ''' Returns the Tag of each checked lvAttach item, in list order. Callers combine the Tag with
    ''' attachPathTmp, so it holds the file name inside that folder. The list is empty when
    ''' ChBoxSaveAttach is unchecked, which also makes getCSVpol return nothing.
    ''' </summary>
    Private Function getAttachListOK(pFrm As FrmExportEmail, Optional FlagFull As Boolean = False) As List(Of String)
        Dim strAll As New List(Of String)
        Try
            ' soubory
            If pFrm.ChBoxSaveAttach.Checked Then
                Dim ItemCount As Integer = pFrm.lvAttach.Items.Count

                For i = 1 To ItemCount
                    If pFrm.lvAttach.Items(i - 1).Checked Then
                        strAll.Add(pFrm.lvAttach.Items(i - 1).Tag)
                    End If
                Next
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.Error, ex.Message)
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
        Return strAll
    End Function

    ''' <summary>
    ''' Takes a fresh ID from New_Count_ID, inserts one OBJECT row, then calls DeltaRec with the
    ''' same ID. With the fix flag set, a path under the root is stored with the root stripped,
    ''' compared case-insensitively. For root "D:\Data\", "D:\Data\Mail\a.pdf" becomes "Mail\a.pdf".
    ''' Paths outside the root, or any path when the root is null, are stored with a "!" prefix,
    ''' such as "!E:\x.pdf".
    ''' </summary>
    Private Sub addOBJECT(pTableID As String, pDokladID As String, pFCesta As String, pRootObject As String,
                          pFileName As String, Optional pflagWithFixFCesta As Boolean = True)
        Dim lngID As Long

        Dim mCMD As New OleDb.OleDbCommand
        Try
            lngID = PublicVars.Bradato.New_Count_ID("OBJECT", "[OBJECT ID]")
            mCMD.Connection = PublicVars.Bradato.mDBSwitch(2)
            mCMD.CommandText = "INSERT INTO [OBJECT] ([OBJECT ID], [TABLE ID], [REC ID], [USER NAME], [PATHNAME], [POZN], [NAZEV OBJ], [DATE ZMENA], [PC NAME])" & vbCrLf &
                               "                                            VALUES (?,?,?,?,?,?,?,?,?)"
            ' OleDb binds "?" placeholders by position, so the order of the Add calls must match
            ' the column list. The parameter names do not matter.
            mCMD.Parameters.Clear()
            mCMD.Parameters.AddWithValue("@p1", CStr(lngID))
            mCMD.Parameters.AddWithValue("@p2", pTableID)
            mCMD.Parameters.AddWithValue("@p3", pDokladID)
            mCMD.Parameters.AddWithValue("@p4", PublicVars.globalBRADATOLogedUserID)
            If pflagWithFixFCesta Then
                If myIsNull(pRootObject) Then
                    pFCesta = "!" & pFCesta
                ElseIf UCase(pFCesta).StartsWith(UCase(pRootObject)) Then
                    pFCesta = Mid(pFCesta, Len(pRootObject) + 1)
                Else
                    pFCesta = "!" & pFCesta
                End If
            End If

            mCMD.Parameters.AddWithValue("@p5", pFCesta)
            mCMD.Parameters.AddWithValue("@p6", "Uložena z emailu.")
            ' Only the last 50 characters are kept. Long names lose their beginning but keep the
            ' extension.
            mCMD.Parameters.AddWithValue("@p7", Right(pFileName, 50))
            mCMD.Parameters.Add("@p8", OleDb.OleDbType.Date).Value = DateTime.Now
            mCMD.Parameters.AddWithValue("@p9", Environment.MachineName)

            mCMD.ExecuteNonQuery()

            ' Reached only after ExecuteNonQuery succeeds. A failed insert skips this call.
            PublicVars.Bradato.DeltaRec("A", lngID, "OBJECT")
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.Error, ex.Message)
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
    End Sub


    ''' <summary>
    ''' Builds prefix + "-" + base name + "-" + suffix + extension, where each dash appears only if
    ''' its part is non-empty. Prefix and suffix are each made of the company part, then the date,
    ''' then the document ID, as enabled by their flags. For example, with PZF and PCJ on, SHORT ID
    ''' "ABC", document "N15" and file "offer.pdf", the result is "ABCN15-offer.pdf". Returns ""
    ''' after an error.
    ''' </summary>
    Private Function Attach_PrefixSuffix(ByVal strCJ As String, ByVal strFName As String, ByVal strFirma As String,
                                         ByVal PZF As String, ByVal SZF As String,
                                         ByVal PDATUM As String, ByVal SDATUM As String,
                                         ByVal PCJ As String, ByVal SCJ As String,
                                         ByVal MESIC As String, ByVal ROK As String,
                                         ByVal PCUT As Boolean) As String ' - > strDestFileName
        Dim strName As String
        Dim strPref As String = "" ' prefix
        Dim strSuf As String = "" ' sufix
        Dim strSQL As String
        Dim strShortID As String = ""

        Try
            ' rozdělit fname na narvy pro zpracování
            strName = System.IO.Path.GetFileNameWithoutExtension(strFName)
            Dim strExtension As String = System.IO.Path.GetExtension(strFName)
            ' With PCUT on, the base name is cut to 64 characters. The extension is kept in full.
            If PCUT Then
                If myIsNull(strName) Then
                    strName = ""
                Else
                    strName = Left(strName, 64)
                End If
            End If
            ' načti zkratku firmy
            strSQL = "SELECT [KONTAKT].[SHORT ID] FROM [KONTAKT] WHERE [KONTAKT].[FIRMA ID]=?;"
            Dim mC As New OleDb.OleDbCommand(strSQL, PublicVars.Bradato.mDBSwitch(1))
            mC.Parameters.AddWithValue("@p1", If(strFirma, ""))
            Dim mCmdRead As OleDb.OleDbDataReader = mC.ExecuteReader
            ' If several KONTAKT rows match, the last one read wins. With no match, strShortID
            ' stays "".
            Do While mCmdRead.Read
                If IsDBNull(mCmdRead.Item("SHORT ID").ToString) Then
                    strShortID = ""
                Else
                    strShortID = mCmdRead.Item("SHORT ID").ToString
                End If
            Loop
            mCmdRead.Close()
            mC = Nothing

            ' The company part is added only when strFirma is non-empty. It is the SHORT ID, or
            ' else the first four characters of the file-safe company ID.
            If CBool(PZF) Then
                If Not (myIsNull(strFirma) Or strFirma = "") Then
                    If myIsNull(strShortID) Or strShortID = "" Then
                        strPref = strPref & Left(FixFilePath(strFirma), 4)
                    Else
                        strPref = strPref & strShortID
                    End If
                End If
            End If
            If CBool(PDATUM) Then
                strPref = strPref & DateTime.Now.ToString("yyyyMMdd")
            End If
            If CBool(PCJ) Then
                strPref = strPref & strCJ
            End If

            If CBool(SZF) Then
                If Not (myIsNull(strFirma) Or strFirma = "") Then
                    If myIsNull(strShortID) Or strShortID = "" Then
                        strSuf = strSuf & Left(FixFilePath(strFirma), 4)
                    Else
                        strSuf = strSuf & strShortID
                    End If
                End If
            End If
            If CBool(SDATUM) Then
                strSuf = strSuf & DateTime.Now.ToString("yyyyMMdd")
            End If
            If CBool(SCJ) Then
                strSuf = strSuf & strCJ
            End If

            'pomocne podtrzeni

            If strPref <> "" Then
                ' The dashes are added last, so an empty prefix or suffix leaves no stray
                ' separator.
                strPref = strPref & "-"
            End If
            If strSuf <> "" Then
                strSuf = "-" & strSuf
            End If

            'slozeni do celku
            Attach_PrefixSuffix = strPref & strName & strSuf & strExtension

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.Error, ex.Message)
            MsgBox(ex.Message, , "BRADATO Mail Icon")
            Attach_PrefixSuffix = ""
        End Try

    End Function

End Class
