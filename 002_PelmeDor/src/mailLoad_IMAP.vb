' Saves the attachments of the current IMAP message into a temp folder and records each one in
' GlobalMyMail.attachments; MailMove separately moves the processed message to a configured
' folder. GetAttachments empties the folder first, so no earlier files remain. It reads
' GlobalMyMail.mailBodyHTML, which must be filled beforehand, to tell embedded images from real
' attachments.
Imports PrileRa
Imports MailKit.Net.Imap
Imports System.IO
Imports MimeKit

Class mailLoad_IMAP
    Public Sub GetAttachments(attachPathTmp As String)
        Dim ContentID As String

        Try
            Dim attachFileName As String = Nothing
            Dim attachFileInx As Int16 = 0
            Dim attachFilePath As String
            myFile.CreateDeepFolder(attachPathTmp)
            myFile.FileDeleteAllInFolder(attachPathTmp)
            ' Attached messages are written out whole; other parts, treated as MimePart, are saved
            ' only when they have a file name, so unnamed body text parts are skipped. The index
            ' counts saved parts only.
            For Each attachment As MimeEntity In OneMailImap.BodyParts
                Dim AttachCachRec As New globalMailAttach
                attachFilePath = String.Empty

                '=== Mail jako příloha
                If TypeOf attachment Is MimeKit.MessagePart Then
                    Dim attachFile As MimeKit.MessagePart = attachment
                    attachFileName = attachFile.ContentDisposition?.FileName

                    If (String.IsNullOrEmpty(attachFileName)) Then
                        attachFileName = "attached-message.eml"
                    End If
                    attachFileInx += 1
                    attachFilePath = getAttachFilePath(attachPathTmp, attachFileName, attachFileInx)

                    Try
                        Using stream As FileStream = File.Create(attachFilePath)
                            attachFile.Message.WriteTo(stream)
                        End Using
                    Catch ex As Exception
                        logWrite.Add(EnumlogWriteType.error, {ex.Message})
                        MsgBox(ex.Message, , "BRADATO Mail Icon")
                    End Try

                Else
                    '=== Soubor jako příloha
                    Dim attachFile As MimeKit.MimePart = attachment
                    If (attachFile.FileName IsNot Nothing) Then
                        attachFileName = attachFile.FileName
                        attachFileInx += 1
                        attachFilePath = getAttachFilePath(attachPathTmp, attachFileName, attachFileInx)

                        Try
                            Using stream As Stream = File.Create(attachFilePath)
                                ' DecodeTo writes the decoded bytes, undoing transfer encodings
                                ' such as base64.
                                attachFile.Content.DecodeTo(stream)
                            End Using
                        Catch ex As Exception
                            logWrite.Add(EnumlogWriteType.error, {ex.Message})
                            MsgBox(ex.Message, , "BRADATO Mail Icon")
                        End Try

                    End If
                End If
                ' Only parts given a path above are recorded, and their size is read back from the
                ' file on disk.
                If Not String.IsNullOrEmpty(attachFilePath) Then
                    AttachCachRec.File = attachFileName
                    AttachCachRec.FileInx = attachFileInx
                    AttachCachRec.FilePath = attachFilePath
                    AttachCachRec.inBody = False

                    Dim fileInfo As New FileInfo(attachFilePath)
                    AttachCachRec.Size = fileInfo.Length

                    '=== pokud je obraázek embeded v těle mailu
                    ContentID = ""
                    For Each header In attachment.Headers
                        If header.Field.Equals("Content-ID", StringComparison.OrdinalIgnoreCase) Then
                            ContentID = header.Value.ToString
                            ContentID = ContentID.Replace("<", "").Replace(">", "")
                            Exit For
                        End If
                    Next
                    '=== 
                    If Not String.IsNullOrEmpty(ContentID) Then
                        If Not GlobalMyMail.mailBodyHTML = Nothing Then
                            If GlobalMyMail.mailBodyHTML.Contains(ContentID) Then
                                AttachCachRec.inBody = True
                            End If
                        End If
                    End If
                    '== přidávám do seznamu atachů
                    GlobalMyMail.attachments.Add(AttachCachRec)
                End If

            Next
            GC.Collect()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, {ex.Message})
            MsgBox(ex.Message, , "BRADATO Mail Icon")
        End Try
    End Sub

    ''' <summary>
    ''' The index prefix keeps equal names apart: two "report.pdf" files saved 2nd and 5th become
    ''' "2_report.pdf" and "5_report.pdf".
    ''' </summary>
    Private Function getAttachFilePath(attachPathTmp As String, attachFile As String, attachFileInx As Int16) As String
        Return Path.Combine(attachPathTmp, attachFileInx & "_" & toFileName(attachFile))
    End Function

    ''' <summary>
    ''' Replaces each character not allowed in file names with an underscore, one for one, so
    ''' "re:port.pdf" becomes "re_port.pdf" on Windows.
    ''' </summary>
    Private Function toFileName(name As String) As String
        Dim chars As Char() = name.ToCharArray()
        Dim invalid As Char() = Path.GetInvalidFileNameChars()
        For i As Integer = 0 To chars.Length - 1
            If Array.IndexOf(invalid, chars(i)) >= 0 Then
                chars(i) = "_"c
            End If
        Next
        Return New String(chars)
    End Function

    ''' <summary>
    ''' Does nothing when no folderOut is configured; a failed move is logged with the folder name
    ''' and reported without stopping the caller.
    ''' </summary>
    Public Sub MailMove()
        Dim folderOut As String = String.Empty
        Try
            folderOut = PublicVars.cfgXML.xml.IMAP.folderOut
            If Not String.IsNullOrEmpty(folderOut) Then
                GlobalImapClient.MoveMessage(folderOut)
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, {ex.Message, folderOut})
            MsgBox("Chyba při přesunu emailu do 'Zpracované': " & ex.Message, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
        End Try
    End Sub
End Class
