' Converts an older Settings.xml next to the application into the current settings format, then
' renames the old file so that a later call finds nothing to convert. make checks for the file and
' calls makeNewFile. makeNewFile reads each settings block from the XML, copies its values into a
' new Settings object named after the block and saves it. Errors are logged and shown with the
' failing method's name, and any failure leaves the old file in place for another attempt.
Imports PrileRa
Imports PrileRa.Extensions

Public Class xml_migration
    Public Sub make()
        Try
            ' Example: a successful run renames Settings.xml in the application folder to
            ' Settings.xml.migrate, and File.Exists is False on the next call.
            Dim oldSettingsFile As String = IO.Path.Combine(myFile.App_Path(False), "Settings.xml")
            If IO.File.Exists(oldSettingsFile) Then
                If makeNewFile(oldSettingsFile) Then
                    myFile.FileRename(oldSettingsFile, oldSettingsFile & ".migrate")
                End If 'makeNewFile
            End If 'IO.File.Exists
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox("xml_migration.make" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "BRADATO Mail Icon")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True once every child has been saved, even when there are none. A failure part-way
    ''' returns False, but the children before it have already been saved.
    ''' </summary>
    Private Function makeNewFile(ByVal oldFile As String) As Boolean
        Try
            Dim _result As Settings(Of Settings_Mail_Icon.XmlSettings) = Nothing
            Dim _helper As New xmlHelper
            'nacteni xml do promenne
            Dim oXml As New Xml.XmlDocument
            oXml.Load(oldFile)

            '----jmeno
            Dim _Nodes As Xml.XmlNode = oXml.FirstChild.NextSibling
            For Each child As Xml.XmlNode In _Nodes.ChildNodes
                Console.WriteLine(child.Name)
                ' Each child gets its own Settings object, named by the child's element name and
                ' saved before the loop moves to the next child.
                _result = New Settings(Of Settings_Mail_Icon.XmlSettings)(True, child.Name)

                _result.xml.BRADATO.UserNameDecrypt = _helper.findNodeValue(Of String)(child, "BRADATOUserName").myDecrypt
                _result.xml.BRADATO.PasswordDecrypt = _helper.findNodeValue(Of String)(child, "BRADATOPassword").myDecrypt
                ' Inx is read as an attribute of BRADATOPath, while its items come from the child
                ' nodes. Items are added in document order.
                _result.xml.BRADATO.Path.Inx = _helper.findAttribute(Of Integer)(child, "BRADATOPath", "Inx")
                Dim _nodeList As Xml.XmlNodeList = _helper.findNodeItem(child, "BRADATOPath")
                If _nodeList IsNot Nothing Then
                    For Each children As Xml.XmlNode In _nodeList
                        _result.xml.BRADATO.Path.item.Add(children.InnerText)
                    Next
                End If

                _result.xml.BRADATO.AttachPaths.Inx = _helper.findAttribute(Of Integer)(child, "BRADATOAttachPaths", "Inx")
                _nodeList = _helper.findNodeItem(child, "BRADATOAttachPaths")
                If _nodeList IsNot Nothing Then
                    For Each children As Xml.XmlNode In _nodeList
                        _result.xml.BRADATO.AttachPaths.item.Add(children.InnerText)
                    Next
                End If

                _result.xml.AutoUncheckEmbeddedAttach = _helper.findNodeValue(Of Boolean)(child, "AutoUncheckEmbeddedAttach")
                _result.xml.DefaultValueFLAGREAD = _helper.findNodeValue(Of Boolean)(child, "DefaultValueFLAGREAD")
                _result.xml.ComboZakazkaSourceHotovo = _helper.findNodeValue(Of Boolean)(child, "ComboZakazkaSourceHotovo")
                _result.xml.SaveUserAndPass = _helper.findNodeValue(Of Boolean)(child, "SaveUserAndPass")

                _result.xml.AutoLogin = _helper.findNodeValue(Of Boolean)(child, "AutoLogin")
                _result.xml.AutoLoginTime = _helper.findNodeValue(Of Integer)(child, "AutoLoginTime")
                _result.xml.MsgboxKonDoplneniEmail = _helper.findNodeValue(Of Boolean)(child, "MsgboxKonDoplneniEmail")

                _result.xml.oMailItemOutOrIn = _helper.findNodeValue(Of Integer)(child, "oMailItemOutOrIn")
                _result.xml.FindKontaktPlatnost = _helper.findNodeValue(Of Boolean)(child, "FindKontaktPlatnost")

                _result.xml.IMAP.server = _helper.findNodeValue(Of String)(child, "IMAPserver")
                ' The port is read as text and converted with CInt. A non-numeric value throws,
                ' which stops the whole migration and keeps the old file for another attempt.
                _result.xml.IMAP.port = CInt(_helper.findNodeValue(Of String)(child, "IMAPport"))
                _result.xml.IMAP.userDecrypt = _helper.findNodeValue(Of String)(child, "IMAPuser").myDecrypt()
                _result.xml.IMAP.passDecrypt = _helper.findNodeValue(Of String)(child, "IMAPpass").myDecrypt()
                _result.xml.IMAP.folder = _helper.findNodeValue(Of String)(child, "IMAPfolder")
                _result.xml.IMAP.folderOut = _helper.findNodeValue(Of String)(child, "IMAPfolderOut")
                _result.xml.IMAP.addressOut = _helper.findNodeValue(Of String)(child, "IMAPaddressOut")

                ' The XML node name here is ImapSelectOpen, spelled differently from the
                ' IMAP-prefixed names above, so a lookup under another spelling would not find it.
                _result.xml.IMAP.SelectOpen = _helper.findNodeValue(Of Boolean)(child, "ImapSelectOpen")
                _result.Save()

            Next

            Return True
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox("xml_migration.makeNewFile" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "BRADATO Mail Icon")
        End Try
        Return False
    End Function

End Class
