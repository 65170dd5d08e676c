' Lets the user keep a list of attachment folders in cfgXML and choose one of them or the default.
' Every change edits cfgXML.xml.BRADATO.AttachPaths, saves it at once and refills LBAttachPaths.
' The list box index is used directly as the index into AttachPaths.item, so the list box must
' show the items in their stored order. The choice is held in Inx, where -99 means the default,
' and making a choice sets DialogResult to OK.
Imports PrileRa
Public Class FrmAttachConfig
    Inherits FrmTemp

    Private Sub FrmAttachConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = My.Resources._1449845639_Send
            xml_settings.Settings_BRADATOAttach_Paths_GetToListBox(LBAttachPaths)
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.Close()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub

    Private Sub ButtonPathAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPathAdd.Click
        Try
            FolderBrowserDialog.RootFolder = Environment.SpecialFolder.MyComputer
            ' The browser opens at globalBRADATOPath under My Computer and cannot create folders;
            ' the chosen folder is appended even if it is already listed.
            FolderBrowserDialog.SelectedPath = globalBRADATOPath
            FolderBrowserDialog.ShowNewFolderButton = False

            Dim result As DialogResult = FolderBrowserDialog.ShowDialog()

            If result = DialogResult.OK Then
                cfgXML.xml.BRADATO.AttachPaths.item.Add(FolderBrowserDialog.SelectedPath)
                cfgXML.Save()
                xml_settings.Settings_BRADATOAttach_Paths_GetToListBox(LBAttachPaths)
            End If

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub

    Private Sub ButtonPathDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPathDel.Click
        Try
            ' With nothing selected only a message appears, and the configuration is left
            ' untouched.
            If LBAttachPaths.SelectedIndex >= 0 Then
                cfgXML.xml.BRADATO.AttachPaths.item.RemoveAt(LBAttachPaths.SelectedIndex)
                ' The chosen index keeps naming the same folder; a deleted choice falls back to the default.
                With cfgXML.xml.BRADATO.AttachPaths
                    ' Example: with four folders and Inx 2, deleting folder 1 makes Inx 1,
                    ' deleting folder 2 sets -99, and deleting folder 3 leaves 2.
                    If .Inx = LBAttachPaths.SelectedIndex Then .Inx = -99 Else If .Inx > LBAttachPaths.SelectedIndex Then .Inx -= 1
                End With
                cfgXML.Save()
                xml_settings.Settings_BRADATOAttach_Paths_GetToListBox(LBAttachPaths)
            Else
                MsgBox("Není žádná položka.", MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub

    Private Sub ButtonPathDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPathDefault.Click
        Try
            cfgXML.xml.BRADATO.AttachPaths.Inx = -99
            cfgXML.Save()
            ' Setting DialogResult closes the form when it was opened with ShowDialog and tells
            ' the caller that a choice was made.
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub

    Private Sub LBAttachPaths_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBAttachPaths.DoubleClick
        Try
            ' A double-click with no selection chooses the default, -99.
            cfgXML.xml.BRADATO.AttachPaths.Inx = If(LBAttachPaths.SelectedIndex < 0, -99, LBAttachPaths.SelectedIndex)
            cfgXML.Save()
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub

End Class
