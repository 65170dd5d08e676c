' Fills list boxes from path lists held in the shared configuration object PublicVars.cfgXML, then
' restores each list's stored selection index. Any exception is written to the log through Add
' instead of being raised.
Imports PrileRa
Imports PrileRa.logWrite

Module xml_settings
#Region "Load/Delete config"

    Sub SettingsLoad()
    End Sub

    Sub SettingsClose()
    End Sub

#End Region

#Region "Get values to listboxen"

    Public Sub Settings_BRADATOPath_GetToListBox(ByRef listBox As ListBox)
        Try
            Dim cMax As Integer
            Dim path As String
            Dim Inx As Integer

            ' Clearing first makes repeated calls replace the entries rather than append to them.
            listBox.Items.Clear()
            cMax = PublicVars.cfgXML.xml.BRADATO.Path.item.Count

            If cMax > 0 Then
                For i = 1 To cMax
                    ' The loop counts from 1, so i - 1 gives the zero-based item index; with cMax
                    ' 3 it reads items 0, 1 and 2.
                    path = PublicVars.cfgXML.xml.BRADATO.Path.item(i - 1)
                    listBox.Items.Add(path)
                Next
                Inx = PublicVars.cfgXML.xml.BRADATO.Path.Inx
                ' A stored index outside the filled range throws, and the Catch logs it while the
                ' added items remain.
                listBox.SelectedIndex = Val(Inx)
            End If
        Catch ex As Exception
            Add(EnumlogWriteType.error, ex.Message)
        End Try
    End Sub

    Public Sub Settings_BRADATOAttach_Paths_GetToListBox(ByRef listBox As ListBox)
        Try
            listBox.Items.Clear()
            If PublicVars.cfgXML.xml.BRADATO.AttachPaths.item.Count > 0 Then
                Dim cMax As Integer = PublicVars.cfgXML.xml.BRADATO.AttachPaths.item.Count
                Dim path As String
                For i = 1 To cMax
                    path = PublicVars.cfgXML.xml.BRADATO.AttachPaths.item(i - 1)
                    listBox.Items.Add(path)
                Next
                ' The selection is set only when at least one path exists, so an empty list is
                ' left with no selection.
                listBox.SelectedIndex = PublicVars.cfgXML.xml.BRADATO.AttachPaths.Inx
            End If
        Catch ex As Exception
            Add(EnumlogWriteType.error, ex.Message)
        End Try
    End Sub

#End Region

End Module
