' Login dialog for a mail tool that opens a BRADATO database and then starts an Outlook or IMAP
' workflow. Load migrates and reads per-user XML settings, fills the saved path list and, if
' enabled, the stored credentials, and may start an auto-login countdown. Any user interaction
' stops the countdown through TimerAutoReset. ButtonLogin_Click validates the selected path,
' connects, checks the user, saves settings and opens the mode-specific child dialog. The form's
' Closing handler closes the shared Bradato connection.
Imports PrileRa
Imports PrileRa.Extensions
Imports PrileRa.Settings_Mail_Icon

Public Class FrmLogin
    ''' <summary>
    ''' Stores the mode in the shared globalMainMode, which Load reads for the caption and
    ''' ButtonLogin_Click reads to choose the workflow, so it must be called before the form is
    ''' shown.
    ''' </summary>
    Public Sub SetMainMode(value As EnumMainMode)
        globalMainMode = value
    End Sub
    ''' <summary>
    ''' Seconds left in the auto-login countdown. It is decremented by each timer tick and reset
    ''' whenever auto-login is toggled.
    ''' </summary>
    Private AutoLoginInt As Integer
    Private Sub LoginForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The migration runs before the settings object is built, so the settings are read in
            ' their migrated form.
            Dim migration As New xml_migration
            migration.make()
            Dim userName As String = System.Environment.UserName
            ' The Windows user name selects the per-user settings. Spaces become underscores, so
            ' "Office User" becomes "Office_User".
            userName = userName.RemoveBadChar()
            userName = Replace(userName, " ", "_")
            cfgXML = New Settings(Of XmlSettings)(False, userName)
            xml_settings.Settings_BRADATOPath_GetToListBox(ListBoxBRADATOPath)
            ' The text boxes are filled only when saving was enabled. Otherwise auto-login would
            ' submit empty fields.
            CheckBoxSaveNameAndPass.Checked = cfgXML.xml.SaveUserAndPass
            If CheckBoxSaveNameAndPass.Checked = True Then
                TextBoxUserName.Text = cfgXML.xml.BRADATO.UserNameDecrypt
                TextBoxPassword.Text = cfgXML.xml.BRADATO.PasswordDecrypt
            End If
            CheckBoxAutoLogin.Checked = cfgXML.xml.AutoLogin
            TimerAutoLogin.Enabled = CheckBoxAutoLogin.Checked
            ' One extra second is added because each tick decrements before it displays. With
            ' AutoLoginTime 5 the value starts at 6, the first tick shows 5, and login fires on
            ' the sixth tick.
            AutoLoginInt = Int(cfgXML.xml.AutoLoginTime) + 1
            Select Case globalMainMode
                Case EnumMainMode.Outlook
                    Label3.Text = "Outlook"
                Case EnumMainMode.IMAP
                    Label3.Text = "IMAP"
            End Select
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub TimerAutoLogin_Tick(sender As Object, e As EventArgs) Handles TimerAutoLogin.Tick
        Try
            ' The interval is forced to one second on every tick. The first tick therefore uses
            ' whatever interval the timer was designed with.
            TimerAutoLogin.Interval = 1000
            AutoLoginInt = AutoLoginInt - 1
            ButtonLogin.Text = "Přihlásit (" & CStr(AutoLoginInt) & ")"
            System.Windows.Forms.Application.DoEvents()

            If AutoLoginInt <= 0 Then
                ' The timer is stopped before the login call. The login opens modal dialogs, and a
                ' running timer could otherwise fire again during them.
                TimerAutoReset()
                ButtonLogin_Click(sender, e)
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    ''' <summary>
    ''' Stops the countdown and restores the plain button caption. It is called from every user
    ''' interaction, so touching the form cancels auto-login.
    ''' </summary>
    Public Sub TimerAutoReset()
        Try
            TimerAutoLogin.Enabled = False
            ButtonLogin.Text = "Přihlásit"
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub ButtonBRADATOPathAdd_Click(sender As Object, e As EventArgs) Handles ButtonBRADATOPathAdd.Click
        Try
            TimerAutoReset()
            FolderBrowserDialogBRADATOPath.Description = "Vyberte platnou cestu k BRADATO datum." & vbCrLf &
                "(bradato.ini nebo bradato-dat1.mdb)" & vbCrLf &
                "(při kliknutí na tlačítko 'Zrušit' lze zadat cestu ručně)"
            FolderBrowserDialogBRADATOPath.ShowNewFolderButton = False
            FolderBrowserDialogBRADATOPath.RootFolder = Environment.SpecialFolder.MyComputer
            FolderBrowserDialogBRADATOPath.ShowDialog()
            Dim bradatoPathSelected As String = FolderBrowserDialogBRADATOPath.SelectedPath
            ' The folder dialog leaves SelectedPath empty when cancelled, so the user is offered a
            ' typed path instead.
            If String.IsNullOrEmpty(bradatoPathSelected) Then
                If MsgBox("Nevybraly jste žádnou cestu. Chcete zadat cestu ručně?",
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo, "BRADATO Mail Icon") = MsgBoxResult.Yes Then
                    bradatoPathSelected = InputBox("Zadejte platnou cestu k BRADATO datum." & vbCrLf & "(bradato.ini nebo bradato-dat1.mdb)")
                End If
            End If

            ' A folder counts as valid if either marker file is present.
            If IO.File.Exists(IO.Path.Combine(bradatoPathSelected, "bradato-dat1.mdb")) = True Or
               IO.File.Exists(IO.Path.Combine(bradatoPathSelected, "bradato.ini")) Then
                ' A trailing backslash is appended so that every stored entry has the same form.
                If bradatoPathSelected.EndsWith("\") = False Then
                    bradatoPathSelected = bradatoPathSelected & "\"
                End If
                cfgXML.xml.BRADATO.Path.item.Add(bradatoPathSelected)
                ' The stored selection index is reset to the first entry. The list is then
                ' reloaded from settings, so it matches the saved item order.
                cfgXML.xml.BRADATO.Path.Inx = 0
                cfgXML.Save()
                xml_settings.Settings_BRADATOPath_GetToListBox(ListBoxBRADATOPath)
            Else
                MsgBox("Nejedná se platnou cestu k BRADATO." & vbCrLf &
                       "Nebyl nalezen bradato.ini nebo bradato-dat1.mdb.",
                       MsgBoxStyle.Exclamation,
                       "BRADATO Mail Icon")
            End If
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try

    End Sub
    Private Sub ButtonLogin_Click(sender As Object, e As EventArgs) Handles ButtonLogin.Click
        Try
            ' The outer Try has an empty Finally. Its only role is that Exit Try leaves the inner
            ' block and still reaches the cleanup lines after it, which re-enable the form in
            ' every outcome, including exceptions caught by the inner Catch.
            Try
                TimerAutoLogin.Enabled = False
                ' The whole form is disabled while connecting, which blocks repeat clicks and
                ' Enter presses during the attempt.
                Me.Enabled = False
                Me.Cursor = Cursors.WaitCursor
                ButtonCancel.Enabled = False
                If ListBoxBRADATOPath.Items.Count = 0 Or clsMainFunction.myIsNull(ListBoxBRADATOPath.SelectedItem) Then
                    MsgBox("Není vybraná cesta k BRADATO", MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
                    Exit Try
                End If
                Dim xPath As String = CStr(ListBoxBRADATOPath.SelectedItem)

                If System.IO.Directory.Exists(xPath) = True Then
                    ' A connection left from an earlier failed attempt is closed first.
                    If Bradato IsNot Nothing Then Bradato.CloseDB()
                    Bradato = New clsBRADATO
                    ' CurrDB and CheckUziv report success as True. Any False result shows a
                    ' message and leaves the form open for another try.
                    If Bradato.CurrDB(xPath) = True Then
                        If Bradato.CheckUziv(TextBoxUserName.Text, TextBoxPassword.Text) = True Then
                            globalBRADATOLogedUserID = TextBoxUserName.Text
                            globalBRADATOPath = CStr(ListBoxBRADATOPath.SelectedItem)
                            ' The value is loaded for the logged-in user and converted to an
                            ' integer for MainHID. A failed conversion is caught and reported by
                            ' the inner Catch.
                            Bradato.MainHID = CInt(Bradato.General_All1_Load("INT1", globalBRADATOLogedUserID, "_ACTIVEHDR", 0))
                            ' Credentials are written only after a successful login. When saving
                            ' is off, they are cleared here so that nothing stale remains for the
                            ' next start.
                            If CheckBoxSaveNameAndPass.Checked = True Then
                                cfgXML.xml.SaveUserAndPass = True
                                cfgXML.xml.BRADATO.UserNameDecrypt = TextBoxUserName.Text
                                cfgXML.xml.BRADATO.PasswordDecrypt = TextBoxPassword.Text
                            Else
                                cfgXML.xml.SaveUserAndPass = False
                                cfgXML.xml.BRADATO.UserNameDecrypt = ""
                                cfgXML.xml.BRADATO.PasswordDecrypt = ""
                            End If
                            cfgXML.Save()
                            ProgressBar1.Visible = True
                            Select Case globalMainMode
                                Case EnumMainMode.Outlook
                                    If New mailLoad().forOutlook = False Then
                                        ' The throw reuses the inner Catch, which logs and shows
                                        ' the message and then falls through to the cleanup lines.
                                        Throw New Exception("Chyba při načítání emailu.")
                                    End If
                                    Dim exportEmailForm As New FrmExportEmail
                                    exportEmailForm.ShowDialog()
                                Case EnumMainMode.IMAP
                                    ' An incomplete IMAP configuration opens the settings dialog
                                    ' and leaves the login form open, so the user must log in
                                    ' again after fixing it.
                                    If GlobalImapClient.checkCfg(cfgXML) = False Then
                                        ButtonSettings_Click(sender, e)
                                        Exit Try
                                    End If
                                    Dim imapSelectMailForm As New FrmIMAPselectMail
                                    imapSelectMailForm.ShowDialog()
                            End Select
                            ' Close runs only after the child dialog has returned. The Closing
                            ' handler then closes the Bradato database, so the child windows must
                            ' be finished with it by then. The form is enabled first, because Mono
                            ' ignores Close on a disabled form.
                            Me.Enabled = True
                            Close()
                        Else
                            MsgBox("Nesprávně zadán název uživatele nebo heslo!", MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
                        End If
                    Else
                        logWrite.Add(EnumlogWriteType.error, "Nepodařilo se připojit k bradato:", xPath, "exit path: " & IO.File.Exists(xPath))
                        MsgBox("Nepodařilo se připojit k bradato:  " & xPath, MsgBoxStyle.Exclamation, "BRADATO Mail Icon")
                    End If
                Else
                    MsgBox("Cesta: " & xPath & " Neexistuje.", MsgBoxStyle.Information, "BRADATO Mail Icon")
                End If
            Catch ex As Exception
                logWrite.Add(EnumlogWriteType.error, ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, "BRADATO Mail Icon")
            End Try
        Finally

        End Try
        ButtonCancel.Enabled = True
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        ProgressBar1.Visible = False
    End Sub
    Private Sub ListBoxBRADATOPath_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxBRADATOPath.SelectedIndexChanged
        Try
            TimerAutoReset()
            ' The index is saved on every change, so the next Load restores the same selection.
            cfgXML.xml.BRADATO.Path.Inx = ListBoxBRADATOPath.SelectedIndex
            cfgXML.Save()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub ListBoxBRADATOPath_KeyUp(sender As Object, e As KeyEventArgs) Handles ListBoxBRADATOPath.KeyUp
        Try
            Select Case e.KeyCode
                Case Keys.Delete
                    If ListBoxBRADATOPath.Items.Count > 0 Then
                        If MsgBox("Smazat vybranou položku?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "BRADATO Mail Icon") = MsgBoxResult.Yes Then
                            ' The entry is removed by its list index, which relies on the list box
                            ' order matching the stored item order. That match holds because the
                            ' list is always refilled from settings.
                            cfgXML.xml.BRADATO.Path.item.RemoveAt(ListBoxBRADATOPath.SelectedIndex)
                            cfgXML.Save()
                            xml_settings.Settings_BRADATOPath_GetToListBox(ListBoxBRADATOPath)
                        End If
                    End If
            End Select
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub CheckBoxAutoLogin_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAutoLogin.CheckedChanged
        Try
            ' Auto-login needs the credentials to be filled at the next start, so enabling it also
            ' turns on saving. The flag itself is persisted only after the next successful login.
            If CheckBoxSaveNameAndPass.Checked = False And CheckBoxAutoLogin.Checked = True Then
                CheckBoxSaveNameAndPass.Checked = True
            End If
            cfgXML.xml.AutoLogin = CheckBoxAutoLogin.Checked
            cfgXML.Save()
            TimerAutoReset()
            ' The countdown starts again from the full time.
            AutoLoginInt = Int(cfgXML.xml.AutoLoginTime) + 1
            TimerAutoLogin.Enabled = CheckBoxAutoLogin.Checked
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub TextBoxUserName_Click(sender As Object, e As EventArgs) Handles TextBoxUserName.Click
        Try
            TimerAutoReset()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub TextBoxPassword_Click(sender As Object, e As EventArgs) Handles TextBoxPassword.Click
        Try
            TimerAutoReset()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub
    Private Sub FrmLogin_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' This handler runs for every close path, including Cancel and the Close after a
        ' successful login, so the connection is released once here.
        If IsNothing(Bradato) = False Then
            Bradato.CloseDB()
            Bradato = Nothing
        End If
    End Sub
    Private Sub TextBoxPassword_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBoxPassword.KeyDown
        ' Enter in the password box submits the form, and Enter in the user name box only moves
        ' focus to the password box.
        If e.KeyCode = Keys.Enter Then
            ButtonLogin_Click(sender, e)
        End If
    End Sub
    Private Sub TextBoxUserName_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBoxUserName.KeyDown
        If e.KeyCode = Keys.Enter Then
            TextBoxPassword.Select()
        End If
    End Sub
    Private Sub ButtonSettings_Click(sender As Object, e As EventArgs) Handles ButtonSettings.Click
        Try
            ' The countdown is stopped but the button caption is left as it is. This handler is
            ' also called from the IMAP branch of the login when the configuration check fails.
            TimerAutoLogin.Enabled = False
            Dim settingsForm As New FrmSettings
            settingsForm.ShowDialog()
        Catch ex As Exception
            logWrite.Add(EnumlogWriteType.error, ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "BRADATO Mail Icon")
        End Try
    End Sub
End Class
